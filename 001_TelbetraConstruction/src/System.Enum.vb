' Adds GetStringValue to every enum, returning the text of the StringValueAttribute on the enum
' value's declared field.
Imports System
Imports System.Reflection

Public Module ExtensionMethods
    <System.Runtime.CompilerServices.Extension()> _
    Public Function GetStringValue(ByVal instance As [Enum]) As String
        Dim attribute() As StringValueAttribute = TryCast(instance.[GetType]().GetField(instance.ToString()).
            GetCustomAttributes(GetType(StringValueAttribute), False), StringValueAttribute())

        Dim value As String = String.Empty

        ' When the field carries no such attribute, an empty string is returned. Otherwise the
        ' first attribute found is used.
        If attribute.Length > 0 Then
            value = attribute(0).Value
        End If

        Return value
    End Function
End Module
