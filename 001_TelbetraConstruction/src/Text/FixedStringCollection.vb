' Implements a list of FixedString values whose count is set once in the constructor and whose
' elements all share ElementLength. The size-changing members of IList and ICollection are private
' and throw NotSupportedException, so they can only be reached through an interface reference and
' never change the count. Elements can only be replaced through the indexer, which re-fixes each
' value to ElementLength.
Imports System
Imports System.Collections
Imports System.Collections.Generic

Namespace Text
  Public NotInheritable Class FixedStringCollection
    Implements IList(Of FixedString), ISimpleCloneable(Of FixedStringCollection)

#Region "Ctors"

    ''' <summary>
    ''' upperBound is inclusive: 0 creates one blank element and 4 creates five, while a negative
    ''' value throws.
    ''' </summary>
    Public Sub New(upperBound As Integer, elementLength As Integer)
      If (upperBound < 0) Then
        Throw New ArgumentOutOfRangeException("upperBound")
      End If

      Me.ElementLength = elementLength

      Me.Strings = New FixedString(upperBound) {}
      For i = 0 To upperBound
        Me.Strings(i) = New FixedString(Me.ElementLength)
      Next i
    End Sub

#End Region

#Region "Properties"

    Private m_ElementLength As Integer
    Public Property ElementLength() As Integer
      Get
        Return Me.m_ElementLength
      End Get
      Private Set(value As Integer)
        If (value < 0) Then
          Throw New ArgumentOutOfRangeException("value")
        End If
        Me.m_ElementLength = value
      End Set
    End Property

    Private m_Strings As FixedString()
    Private Property Strings As FixedString()
      Get
        Return Me.m_Strings
      End Get
      Set(value As FixedString())
        Me.m_Strings = value
      End Set
    End Property

#End Region

#Region "IList(Of FixedString)"

    Private Sub Add(item As FixedString) Implements ICollection(Of FixedString).Add
      Throw New NotSupportedException
    End Sub
    ''' <summary>
    ''' Matches by reference, not by text. Because the setter stores a new instance, an item just
    ''' assigned is not found; only instances read back from the collection are.
    ''' </summary>
    Public Function IndexOf(item As FixedString) As Integer Implements IList(Of FixedString).IndexOf
      Dim result As Integer = -1
      For i = 0 To Me.Count - 1
        If (Object.ReferenceEquals(Me(i), item)) Then
          result = i
          Exit For
        End If
      Next i
      Return result
    End Function
    Private Sub Insert(index As Integer, item As FixedString) Implements IList(Of FixedString).Insert
      Throw New NotSupportedException
    End Sub
    Private Sub RemoveAt(index As Integer) Implements IList(Of FixedString).RemoveAt
      Throw New NotSupportedException
    End Sub
    Default Public Property Item(index As Integer) As FixedString Implements IList(Of FixedString).Item
      Get
        Return Me.Strings(index)
      End Get
      Set(value As FixedString)
        If (value Is Nothing) Then
          Throw New ArgumentNullException("value")
        End If

        ' Copies the text into a new instance fitted to ElementLength, so the caller's own
        ' instance is never stored.
        Me.Strings(index) = New FixedString(Me.ElementLength, value.ToString())
      End Set
    End Property

#End Region

#Region "ICollection(Of FixedString)"

    Private Sub Clear() Implements ICollection(Of FixedString).Clear
      Throw New NotSupportedException
    End Sub
    ''' <summary>
    ''' Compares by text through the = operator; since every slot holds a non-Nothing instance,
    ''' Contains(Nothing) returns False.
    ''' </summary>
    Public Function Contains(item As FixedString) As Boolean Implements ICollection(Of FixedString).Contains
      For Each str As FixedString In Me.Strings
        If str = item Then
          Return True
        End If
      Next str

      Return False
    End Function
    ''' <summary>
    ''' Copies the element references, not new instances.
    ''' </summary>
    Public Sub CopyTo(array() As FixedString, arrayIndex As Integer) Implements ICollection(Of FixedString).CopyTo
      Me.Strings.CopyTo(array, arrayIndex)
    End Sub
    Public ReadOnly Property Count As Integer Implements ICollection(Of FixedString).Count
      Get
        Return Me.Strings.Length
      End Get
    End Property
    Public ReadOnly Property UpperBound As Integer
      Get
        Return Me.Strings.Length - 1
      End Get
    End Property
    ''' <summary>
    ''' Reports the backing array's IsReadOnly, which is False for a .NET array; indexer assignment
    ''' is allowed even though the count is fixed.
    ''' </summary>
    Public ReadOnly Property IsReadOnly As Boolean Implements ICollection(Of FixedString).IsReadOnly
      Get
        Return Me.Strings.IsReadOnly
      End Get
    End Property
    Private Function Remove(item As FixedString) As Boolean Implements ICollection(Of FixedString).Remove
      Throw New NotSupportedException
    End Function

#End Region

#Region "IEnumerable(Of FixedString)"

    Public Function GetEnumerator() As IEnumerator(Of FixedString) Implements IEnumerable(Of FixedString).GetEnumerator
      Return CType(Me.Strings, IEnumerable(Of FixedString)).GetEnumerator()
    End Function
    Private Function System_Collections_IEnumerable_GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
      Return Me.Strings.GetEnumerator()
    End Function

#End Region

#Region "Implements ISimpleCloneable(Of FixedStringCollection)"

    ''' <summary>
    ''' Count - 1 reproduces the same upper bound, and each element is copied through the setter,
    ''' which produces new instances.
    ''' </summary>
    Public Function Clone() As FixedStringCollection Implements ISimpleCloneable(Of FixedStringCollection).Clone
      Dim target As New FixedStringCollection(Me.Count - 1, Me.ElementLength)
      For i = 0 To Me.Count - 1
        target(i) = Me(i).Clone()
      Next i
      Return target
    End Function

#End Region
  End Class
End Namespace
