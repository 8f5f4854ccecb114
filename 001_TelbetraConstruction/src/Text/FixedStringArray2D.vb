' Implements a two-dimensional grid of FixedString cells that all share one ElementLength. Both
' dimensions must start at zero, and the constructor fills every cell from 0 to each UpperBound
' with a blank string of that length. Assignments through the indexer re-fix the value to
' ElementLength, so the length rule holds for every cell.
Imports System
Imports System.Text
Imports Telbetra.Framework

Namespace Text
  Public NotInheritable Class FixedStringArray2D
    Implements ISimpleCloneable(Of FixedStringArray2D)

#Region "Fields"

    Private m_Items As FixedString(,)

#End Region

#Region "Ctors"

    Public Sub New(firstDimension As Dimension, secondDimension As Dimension, elementLength As Integer)
      Me.FirstDimension = firstDimension
      Me.SecondDimension = secondDimension
      Me.ElementLength = elementLength

      ' VB array bounds are inclusive, so each side gets UpperBound + 1 slots.
      Me.m_Items = New FixedString(firstDimension.UpperBound, secondDimension.UpperBound) {}
      For i = 0 To firstDimension.UpperBound
        For j = 0 To secondDimension.UpperBound
          Me.m_Items(i, j) = New FixedString(elementLength)
        Next j
      Next i
    End Sub

#End Region

#Region "Properties"

    Private m_FirstDimension As Dimension
    Public Property FirstDimension As Dimension
      Get
        Return Me.m_FirstDimension
      End Get
      Private Set(value As Dimension)
        ' Any other lower bound is rejected because the backing array is always zero-based.
        If (value.LowerBound <> 0) Then
          Throw New ArgumentException("The lower bound of a dimension has to be zero.")
        End If
        Me.m_FirstDimension = value
      End Set
    End Property
    Private m_SecondDimension As Dimension
    Public Property SecondDimension As Dimension
      Get
        Return Me.m_SecondDimension
      End Get
      Private Set(value As Dimension)
        If (value.LowerBound <> 0) Then
          Throw New ArgumentException("The lower bound of a dimension has to be zero.")
        End If
        Me.m_SecondDimension = value
      End Set
    End Property
    Private m_ElementLength As Integer
    Public Property ElementLength As Integer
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
    ''' <summary>
    ''' Computed from the two Size values alone, without reading the array.
    ''' </summary>
    Public ReadOnly Property Length As Integer
      Get
        Return Me.FirstDimension.Size * Me.SecondDimension.Size
      End Get
    End Property
    ''' <summary>
    ''' The setter stores a fresh copy fitted to ElementLength; for example, with ElementLength 3,
    ''' "abcdef" is stored as "abc" and "a" as "a" plus two spaces.
    ''' </summary>
    Default Public Property Item(firstIndex As Integer, secondIndex As Integer) As FixedString
      Get
        Return Me.m_Items(firstIndex, secondIndex)
      End Get
      Set(value As FixedString)
        If (value Is Nothing) Then
          Throw New ArgumentNullException("value")
        End If

        Me.m_Items(firstIndex, secondIndex) = New FixedString(Me.ElementLength, value)
      End Set
    End Property

#End Region

#Region "Methods"

    ''' <summary>
    ''' Joins the text of both dimensions with "}{" between them.
    ''' </summary>
    Public Overrides Function ToString() As String
      Dim buffer As New StringBuilder
      buffer.Append(Me.FirstDimension.ToString())
      buffer.Append("}")
      buffer.Append("{")
      buffer.Append(Me.SecondDimension.ToString())
      Return buffer.ToString()
    End Function

#End Region

#Region "Implements ISimpleCloneable(Of FixedStringArray2D)"

    ''' <summary>
    ''' Each cell passes through the indexer setter, so the clone holds new FixedString instances
    ''' even though FixedString.Clone returns the same one.
    ''' </summary>
    Public Function Clone() As FixedStringArray2D Implements ISimpleCloneable(Of FixedStringArray2D).Clone
      Dim target As New FixedStringArray2D(Me.FirstDimension, Me.SecondDimension, Me.ElementLength)

      For i = 0 To Me.FirstDimension.UpperBound
        For j = 0 To Me.SecondDimension.UpperBound
          target(i, j) = Me(i, j).Clone()
        Next j
      Next i

      Return target
    End Function

#End Region
  End Class
End Namespace
