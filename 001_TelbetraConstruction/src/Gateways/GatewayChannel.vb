Imports System.Globalization
Imports System.IO
Imports System.Net
Imports System.Reflection
Imports System.Text
Imports System.Xml.Linq
Imports Telbetra.Framework.Exchange
Imports Telbetra.Framework.Ipc.Services

Namespace Gateways
    ''' <summary>
    ''' Carries one gateway call to the application server: the request's public properties go out
    ''' as XML (POST to &lt;address&gt;&lt;gateway&gt;/&lt;operation&gt;), and the reply's elements fill the
    ''' result's properties of the same names. A fault reply is thrown as ExchangeException with the
    ''' server's errors in an inner ServiceException.
    ''' </summary>
    Public NotInheritable Class GatewayChannel

        Private ReadOnly m_Address As String
        Private ReadOnly m_Logger As IGatewayLogger

        Public Sub New(address As String, logger As IGatewayLogger)
            ' The slash is added only when missing; address must not be Nothing, since EndsWith is
            ' called on it.
            m_Address = If(address.EndsWith("/"), address, address & "/")
            m_Logger = logger
        End Sub

        ''' <summary>
        ''' Serializes the request, posts it, parses the whole reply, raises a Fault reply as an
        ''' exception and otherwise maps the reply onto a new TResult.
        ''' </summary>
        Public Function [Call](Of TResult As New)(gateway As String, operation As String, request As Object) As TResult
            ' The request is serialized under the root "Request" before any network work, so a
            ' request that cannot be serialized fails before any call is made.
            Dim body As Byte() = Encoding.UTF8.GetBytes(ToXml("Request", request).ToString(SaveOptions.DisableFormatting))
            Dim reply As XElement

            If m_Logger IsNot Nothing AndAlso m_Logger.IsLoggingEnabled Then
                m_Logger.Log("Gateway " & gateway & "." & operation)
            End If

            Try
                Dim web As HttpWebRequest = DirectCast(WebRequest.Create(m_Address & gateway & "/" & operation), HttpWebRequest)
                web.Method = "POST"
                web.ContentType = "text/xml; charset=utf-8"
                ' Clearing the proxy sends the call straight to the server, bypassing any proxy
                ' set for the machine.
                web.Proxy = Nothing
                ' The request stream has to be closed before GetResponse so that the body is
                ' complete.
                Using stream As Stream = web.GetRequestStream()
                    stream.Write(body, 0, body.Length)
                End Using
                ' An HTTP error status surfaces here as WebException and is wrapped below; a reply
                ' that is not XML throws from XElement.Load and is not caught.
                Using response As WebResponse = web.GetResponse(), stream As Stream = response.GetResponseStream()
                    reply = XElement.Load(stream)
                End Using
            Catch ex As WebException
                ' The outer message is prefixed with gateway and operation, e.g.
                ' "StdGlas.GetGlasPreis: ...", and the WebException travels inside the
                ' ServiceException.
                Throw New ExchangeException(gateway & "." & operation & ": " & ex.Message, New ServiceException(ex.Message, gateway, ex))
            End Try

            ' Only the local name is tested, so a Fault root in any XML namespace counts.
            If reply.Name.LocalName = "Fault" Then
                ' Each Error child becomes one line, so errors "A" and "B" give "A" and "B"
                ' separated by a line break; a Fault without Error children gives an empty
                ' message.
                Dim message As String = String.Join(Environment.NewLine, reply.Elements("Error").Select(Function(e) e.Value))
                Throw New ExchangeException(message, New ServiceException(message, gateway, Nothing))
            End If

            Return DirectCast(FromXml(reply, GetType(TResult)), TResult)
        End Function

        ''' <summary>
        ''' The order of the tests matters: Byte() is also an array and String has public
        ''' properties, so both must be caught before the general branches.
        ''' </summary>
        Private Shared Function ToXml(name As String, value As Object) As XElement
            Dim element As New XElement(name)
            If value Is Nothing Then
                Return element
            End If
            ' GetType on a boxed Nullable returns the underlying type, so an Integer? holding 5 is
            ' written like an Integer.
            Dim type As Type = value.GetType()
            If IsScalar(type) Then
                ' IntPtr goes out as an Int64 decimal, so a handle of &H1A2B becomes "6699"; the
                ' invariant culture keeps 4.5 as "4.5" on any machine.
                element.Value = Convert.ToString(If(TypeOf value Is IntPtr, CType(value, IntPtr).ToInt64(), value), CultureInfo.InvariantCulture)
            ElseIf type Is GetType(Byte()) Then
                element.Value = Convert.ToBase64String(DirectCast(value, Byte()))
            ElseIf type.IsArray Then
                ' Each entry is wrapped in "Item" in array order; a Nothing entry becomes an empty
                ' Item.
                For Each item As Object In DirectCast(value, Array)
                    element.Add(ToXml("Item", item))
                Next
            ElseIf type.GetProperties(BindingFlags.Public Or BindingFlags.Instance).Length = 0 Then
                element.Value = value.ToString()
            Else
                For Each prop As PropertyInfo In type.GetProperties(BindingFlags.Public Or BindingFlags.Instance)
                    ' Indexed properties are skipped because they cannot be read without an index.
                    If prop.CanRead AndAlso prop.GetIndexParameters().Length = 0 Then
                        Dim item As Object = prop.GetValue(value, Nothing)
                        ' Nothing values are left out, so the server sees the element missing
                        ' rather than empty.
                        If item IsNot Nothing Then
                            element.Add(ToXml(prop.Name, item))
                        End If
                    End If
                Next
            End If
            Return element
        End Function

        Private Shared Function FromXml(element As XElement, type As Type) As Object
            Dim plain As Type = If(Nullable.GetUnderlyingType(type), type)
            If plain Is GetType(String) Then
                ' An empty element yields "", while a missing element leaves the property unset.
                Return element.Value
            ElseIf IsScalar(plain) Then
                ' Empty text gives Nothing; for a value-type property SetValue then stores the
                ' type's default, such as False or 0.
                If element.Value.Length = 0 Then
                    Return Nothing
                End If
                ' The invariant culture makes "4.5" read as 4.5 for a Double, and "True" reads as
                ' True for a Boolean.
                Return Convert.ChangeType(element.Value, plain, CultureInfo.InvariantCulture)
            ElseIf plain Is GetType(Byte()) Then
                Return Convert.FromBase64String(element.Value)
            ElseIf plain.IsArray Then
                ' Only children named "Item" count, and the array keeps their order.
                Dim items As List(Of XElement) = element.Elements("Item").ToList()
                Dim list As Array = Array.CreateInstance(plain.GetElementType(), items.Count)
                For i As Integer = 0 To items.Count - 1
                    list.SetValue(FromXml(items(i), plain.GetElementType()), i)
                Next
                Return list
            End If
            ' A value written as plain text (an id) is made with the constructor that takes it.
            Dim constructor As ConstructorInfo = plain.GetConstructors().FirstOrDefault(Function(c) c.GetParameters().Length = 1 AndAlso IsScalar(c.GetParameters()(0).ParameterType))
            ' Text-only content goes to a public constructor with one scalar parameter, if the
            ' type has one; otherwise the object is built property by property.
            If Not element.HasElements AndAlso element.Value.Length > 0 AndAlso constructor IsNot Nothing Then
                Return constructor.Invoke({Convert.ChangeType(element.Value, constructor.GetParameters()(0).ParameterType, CultureInfo.InvariantCulture)})
            End If
            ' Passing True allows a non-public parameterless constructor; a type with no
            ' parameterless constructor throws here.
            Dim value As Object = Activator.CreateInstance(plain, True)
            ' Children are matched to properties by local name, inherited properties included;
            ' unknown children are ignored, and absent ones leave their property at its initial
            ' value.
            For Each child As XElement In element.Elements()
                Dim prop As PropertyInfo = plain.GetProperty(child.Name.LocalName, BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Instance)
                If prop IsNot Nothing AndAlso prop.CanWrite Then
                    prop.SetValue(value, FromXml(child, prop.PropertyType), Nothing)
                End If
            Next
            Return value
        End Function

        ''' <summary>
        ''' Primitives include Boolean, Char, the integer types, Single, Double and IntPtr; String,
        ''' Decimal and DateTime are added so that they also travel as plain text.
        ''' </summary>
        Private Shared Function IsScalar(type As Type) As Boolean
            Return type.IsPrimitive OrElse type Is GetType(String) OrElse type Is GetType(Decimal) OrElse type Is GetType(DateTime) OrElse type Is GetType(IntPtr)
        End Function

    End Class
End Namespace
