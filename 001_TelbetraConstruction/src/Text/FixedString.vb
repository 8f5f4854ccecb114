' Implements an immutable string of fixed length: construction cuts a longer value or right-pads a
' shorter one with Padding until Value has exactly the requested length. Every editing method
' builds a new FixedString instead of changing this one, which is why Clone can return the same
' instance. Equality, ordering and hash codes all use current-culture string comparison, so they
' agree with one another. Conversions to and from String let it stand in for a plain string, and
' the widening one keeps the source length.
Imports System
Imports System.Collections
Imports System.Collections.Generic
Imports System.Globalization
Imports System.Text

Namespace Text
  Public NotInheritable Class FixedString
    Implements IComparable, IComparable(Of FixedString), ISimpleCloneable(Of FixedString), IEnumerable(Of Char)
    Implements IEquatable(Of FixedString)

#Region "Fields"

    ''' <summary>
    ''' Zero-length instance; Space below is a single space of length one.
    ''' </summary>
    Public Shared ReadOnly Empty As New FixedString(0)
    Public Shared ReadOnly Space As New FixedString(1, " ")

#End Region

#Region "Ctor"

    ''' <summary>
    ''' Re-fixes another FixedString's text to a new length; for example, length 2 from "abcd" gives
    ''' "ab".
    ''' </summary>
    Public Sub New(length As Integer, value As FixedString)
      If (value Is Nothing) Then
        Throw New ArgumentNullException("value")
      End If

      Me.Initialize(length, value.Value)
    End Sub
    ''' <summary>
    ''' A null value is rejected in PreInitialize with ArgumentNullException.
    ''' </summary>
    Public Sub New(length As Integer, value As String)
      Me.Initialize(length, value)
    End Sub
    Public Sub New(length As Integer, value As Char())
      If (value Is Nothing) Then
        Throw New ArgumentNullException("value")
      End If

      Me.Initialize(length, value)
    End Sub
    Public Sub New(length As Integer)
      Me.Initialize(length, String.Empty)
    End Sub
    ''' <summary>
    ''' Shared checks for both Initialize overloads; it also chooses Padding before any padding is
    ''' built.
    ''' </summary>
    Private Sub PreInitialize(length As Integer, value As Object)
      If (value Is Nothing) Then
        Throw New ArgumentNullException("value")
      End If
      If (length < 0) Then
        Throw New ArgumentOutOfRangeException("length")
      End If

      ' Crate value padding char
      If (length > 1) Then
        Me.Padding = " "c
      Else
        ' For lengths 0 and 1, Padding is the zero character, so New FixedString(1, "") holds one
        ' Chr(0) rather than a space.
        Me.Padding = Nothing
      End If
    End Sub
    ''' <summary>
    ''' Example: length 5 with "ab" gives "ab" followed by three padding spaces, and length 2 with
    ''' "abcd" gives "ab".
    ''' </summary>
    Private Sub Initialize(length As Integer, value As String)
      Me.PreInitialize(length, value)

      ' If length equals value length use value otherwise
      ' create string from value and padding char
      If (value.Length = length) Then
        Me.Value = value
      ElseIf (value.Length > length) Then
        Me.Value = value.Substring(0, length)
      Else
        Dim padCount As Integer = length - value.Length
        Dim buffer As New StringBuilder(value, length)
        buffer.Append(New String(Me.Padding, padCount))

        Me.Value = buffer.ToString()
      End If
    End Sub
    ''' <summary>
    ''' Same cut-or-pad rule as the String overload, applied to a character array.
    ''' </summary>
    Private Sub Initialize(length As Integer, value As Char())
      Me.PreInitialize(length, value)

      ' If length equals value length use value otherwise
      ' create string from value and padding char
      If (value.Length = length) Then
        Me.Value = New String(value)
      ElseIf (value.Length > length) Then
        Me.Value = New String(value, 0, length)
      Else
        Dim padCount As Integer = length - value.Length
        Dim buffer As New StringBuilder(length)
        buffer.Append(value)
        buffer.Append(New String(Me.Padding, padCount))

        Me.Value = buffer.ToString()
      End If
    End Sub

#End Region

#Region "Properties"

    Private m_Value As String = String.Empty
    Public Property Value As String
      Get
        Return Me.m_Value
      End Get
      Private Set(value As String)
        If (value Is Nothing) Then
          Throw New ArgumentNullException("value")
        End If

        Me.m_Value = value
      End Set
    End Property

    Private m_Padding As Char = Nothing
    Public Property Padding() As Char
      Get
        Return Me.m_Padding
      End Get
      Private Set(value As Char)
        Me.m_Padding = value
      End Set
    End Property
    ''' <summary>
    ''' Always equals the length given at construction, because Value is set only by Initialize.
    ''' </summary>
    Public ReadOnly Property Length() As Integer
      Get
        Return Me.Value.Length()
      End Get
    End Property
    ''' <summary>
    ''' Zero-based; an index outside 0 to Length - 1 throws from the underlying string.
    ''' </summary>
    Default Public ReadOnly Property Item(index As Integer) As Char
      Get
        Return Me.Value(index)
      End Get
    End Property

#End Region

#Region "Methods"

    ''' <summary>
    ''' A Nothing argument sorts this instance after it (returns 1), and an object of any other type
    ''' throws ArgumentException.
    ''' </summary>
    Public Function CompareTo(obj As Object) As Integer Implements IComparable.CompareTo
      Dim i As Integer = Nothing
      If (obj Is Nothing) Then
        i = 1
      ElseIf (Me Is obj) Then
        i = 0
      Else
        Dim other As FixedString = TryCast(obj, FixedString)
        If (other Is Nothing) Then
          Throw New ArgumentException(String.Format(CultureInfo.InvariantCulture, "Type mismatch. Expected: '{0}' Actual: '{1}'", New Object() {Me.GetType.ToString, obj.GetType.ToString}))
        End If
        i = String.Compare(Me.Value, other.Value, StringComparison.CurrentCulture)
      End If
      Return i
    End Function
    Public Function CompareTo(other As FixedString) As Integer Implements IComparable(Of FixedString).CompareTo
      Dim i As Integer = Nothing
      If (other Is Nothing) Then
        i = 1
      ElseIf (Me Is other) Then
        i = 0
      Else
        i = String.Compare(Me.Value, other.Value, StringComparison.CurrentCulture)
      End If
      Return i
    End Function
    ''' <summary>
    ''' Culture-sensitive, which matches GetHashCode, since that hashes with
    ''' StringComparer.CurrentCulture.
    ''' </summary>
    Public Overrides Function Equals(obj As Object) As Boolean
      Dim oTarget As FixedString = TryCast(obj, FixedString)
      If (oTarget Is Nothing) Then
        Return False
      End If

      Return String.Equals(Me.Value, oTarget.Value, StringComparison.CurrentCulture)
    End Function
    Public Overloads Function Equals(other As FixedString) As Boolean Implements IEquatable(Of FixedString).Equals
      If (other Is Nothing) Then
        Return False
      End If

      Return String.Equals(Me.Value, other.Value, StringComparison.CurrentCulture)
    End Function
    ''' <summary>
    ''' Lets the caller choose the comparison, for example StringComparison.Ordinal, instead of the
    ''' current culture used by the other Equals overloads.
    ''' </summary>
    Public Overloads Function Equals(value As FixedString, comparisonType As StringComparison) As Boolean
      If (value Is Nothing) Then
        Return False
      End If
      Return String.Equals(Me.Value, value.Value, comparisonType)
    End Function
    Public Function GetEnumerator() As IEnumerator(Of Char) Implements IEnumerable(Of Char).GetEnumerator
      Return Me.Value.GetEnumerator()
    End Function
    Private Function System_Collections_IEnumerable_GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
      Return Me.Value.GetEnumerator()
    End Function
    Public Overrides Function GetHashCode() As Integer
      Return StringComparer.CurrentCulture.GetHashCode(Me.Value)
    End Function
    ''' <summary>
    ''' The result grows to fit the inserted text; for example, "ab  " with "X" inserted at 1
    ''' becomes "aXb  " of length 5.
    ''' </summary>
    Public Function Insert(startIndex As Integer, value As String) As FixedString
      Dim content As String = Me.Value.Insert(startIndex, value)
      Return New FixedString(content.Length, content)
    End Function
    ''' <summary>
    ''' Remove keeps the original Length, so removed characters are made up with padding; for
    ''' example, "abcd" with Remove(1, 2) gives "ad" plus two spaces.
    ''' </summary>
    Public Function Remove(startIndex As Integer) As FixedString
      Return New FixedString(Me.Length, Me.Value.Remove(startIndex))
    End Function
    Public Function Remove(startIndex As Integer, count As Integer) As FixedString
      Return New FixedString(Me.Length, Me.Value.Remove(startIndex, count))
    End Function
    ''' <summary>
    ''' Replacements also keep Length, so longer text is cut back; for example, length 4 "abcd" with
    ''' "b" replaced by "XYZ" gives "aXYZ".
    ''' </summary>
    Public Function Replace(oldValue As Char, newValue As Char) As FixedString
      Return New FixedString(Me.Length, Me.Value.Replace(oldValue, newValue))
    End Function
    Public Function Replace(oldValue As String, newValue As String) As FixedString
      Return New FixedString(Me.Length, Me.Value.Replace(oldValue, newValue))
    End Function
    ''' <summary>
    ''' startIndex is one-based as in the Mid statement, which overwrites at most length characters
    ''' and never changes the string's length; for example, "abcd" with (2, 2, "XYZ") gives "aXYd".
    ''' </summary>
    Public Function Replace(startIndex As Integer, length As Integer, newValue As String) As FixedString
      Dim content = Me.Value
      Mid$(content, startIndex, length) = newValue

      Return New FixedString(Me.Length, content)
    End Function
    Public Function ToCharArray() As Char()
      Return Me.Value.ToCharArray()
    End Function
    Public Function ToCharArray(startIndex As Integer, length As Integer) As Char()
      Return Me.Value.ToCharArray(startIndex, length)
    End Function
    Public Overrides Function ToString() As String
      Return Me.Value
    End Function
    ''' <summary>
    ''' String.ToString(IFormatProvider) returns the same text, so the provider has no effect.
    ''' </summary>
    Public Overloads Function ToString(provider As IFormatProvider) As String
      Return Me.Value.ToString(provider)
    End Function

#End Region

#Region "ISimpleCloneable"

    ''' <summary>
    ''' Returning the same instance is enough because no public member changes Value after
    ''' construction.
    ''' </summary>
    Public Function Clone() As FixedString Implements ISimpleCloneable(Of FixedString).Clone
      Return Me
    End Function

#End Region

#Region "Operators"

    ''' <summary>
    ''' Two Nothing operands are equal, but Nothing and an empty FixedString are not, because
    ''' String.Equals treats a null string and "" as different.
    ''' </summary>
    Public Shared Operator =(first As FixedString, second As FixedString) As Boolean
      Dim firstValue As String = Nothing
      Dim secondValue As String = Nothing

      If Object.ReferenceEquals(first, second) Then
        Return True
      End If

      If Not Object.ReferenceEquals(first, Nothing) Then
        firstValue = first.Value
      End If

      If Not Object.ReferenceEquals(second, Nothing) Then
        secondValue = second.Value
      End If

      Return String.Equals(firstValue, secondValue, StringComparison.CurrentCulture)
    End Operator
    ''' <summary>
    ''' Object.Equals returns True for the same reference and False when only one side is Nothing;
    ''' otherwise it calls the Equals override. The result is therefore exactly the negation of =.
    ''' </summary>
    Public Shared Operator <>(first As FixedString, second As FixedString) As Boolean
      Return Not Object.Equals(first, second)
    End Operator
    ''' <summary>
    ''' CStr goes through the narrowing conversion, so a Nothing operand becomes a null string,
    ''' which String.Compare orders before any non-null string.
    ''' </summary>
    Public Shared Operator <(first As FixedString, second As FixedString) As Boolean
      Return String.Compare(CStr(first), CStr(second), StringComparison.CurrentCulture) < 0
    End Operator
    Public Shared Operator >(first As FixedString, second As FixedString) As Boolean
      Return String.Compare(CStr(first), CStr(second), StringComparison.CurrentCulture) > 0
    End Operator
    Public Shared Operator <=(first As FixedString, second As FixedString) As Boolean
      Return String.Compare(CStr(first), CStr(second), StringComparison.CurrentCulture) <= 0
    End Operator
    Public Shared Operator >=(first As FixedString, second As FixedString) As Boolean
      Return String.Compare(CStr(first), CStr(second), StringComparison.CurrentCulture) >= 0
    End Operator
    Public Shared Narrowing Operator CType(value As FixedString) As String
      Dim result As String = Nothing
      If (value IsNot Nothing) Then
        result = value.Value
      End If

      Return result
    End Operator
    ''' <summary>
    ''' The new instance takes the string's own length, so nothing is padded or cut; Nothing
    ''' converts to Nothing.
    ''' </summary>
    Public Shared Widening Operator CType(value As String) As FixedString
      Dim result As FixedString = Nothing
      If (value IsNot Nothing) Then
        result = New FixedString(value.Length, value)
      End If

      Return result
    End Operator

#End Region
  End Class
End Namespace
