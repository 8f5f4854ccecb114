' Models a direction as one of nine shared instances: Unknown with value -1, and eight directions
' valued 0 to 7. Because the constructors are private, new objects come only from these instances
' or from Clone. Equality, hashing and the = and <> operators compare Value, so a clone equals its
' original. Conversions to Short, Char and String, along with GetDiagonal, are all derived from
' Value.
Imports System
Imports System.Globalization

Public Class Direction
    Implements ICloneable
    Implements IEquatable(Of Direction)

#Region "Singletons"

    ''' <summary>
    ''' The Short conversion falls back to Unknown's value of -1 when given Nothing.
    ''' </summary>
    Private Shared s_Unknown As New Direction(-1)
    Public Shared ReadOnly Property Unknown() As Direction
        Get
            Return s_Unknown
        End Get
    End Property


    ''' <summary>
    ''' Values run from BottomLeft 0 through Left, TopLeft, Top, TopRight, Right and BottomRight to
    ''' Bottom 7. GetDiagonal relies on opposite directions being 4 apart.
    ''' </summary>
    Private Shared s_BottomLeft As New Direction(0)
    Public Shared ReadOnly Property BottomLeft() As Direction
        Get
            Return s_BottomLeft
        End Get
    End Property

    Private Shared s_Left As New Direction(1)
    Public Shared ReadOnly Property Left() As Direction
        Get
            Return s_Left
        End Get
    End Property

    Private Shared s_TopLeft As New Direction(2)
    Public Shared ReadOnly Property TopLeft() As Direction
        Get
            Return s_TopLeft
        End Get
    End Property


    Private Shared s_Top As New Direction(3)
    Public Shared ReadOnly Property Top() As Direction
        Get
            Return s_Top
        End Get
    End Property

    Private Shared s_TopRight As New Direction(4)
    Public Shared ReadOnly Property TopRight() As Direction
        Get
            Return s_TopRight
        End Get
    End Property

    Private Shared s_Right As New Direction(5)
    Public Shared ReadOnly Property Right() As Direction
        Get
            Return s_Right
        End Get
    End Property

    Private Shared s_BottomRight As New Direction(6)
    Public Shared ReadOnly Property BottomRight() As Direction
        Get
            Return s_BottomRight
        End Get
    End Property

    Private Shared s_Bottom As New Direction(7)
    Public Shared ReadOnly Property Bottom() As Direction
        Get
            Return s_Bottom
        End Get
    End Property

#End Region

#Region "Built-in operators"

    ''' <summary>
    ''' The reference check makes two Nothing operands equal. If only first is Nothing the result is
    ''' False; otherwise Values are compared.
    ''' </summary>
    Public Overloads Shared Operator =(ByVal first As Direction, ByVal second As Direction) As Boolean
        If (ReferenceEquals(first, second)) Then Return True
        If (ReferenceEquals(first, Nothing)) Then Return False
        Return first.Equals(second)
    End Operator

    ''' <summary>
    ''' Mirrors =: two Nothing operands give False, and a Nothing first operand with a non-Nothing
    ''' second gives True.
    ''' </summary>
    Public Overloads Shared Operator <>(ByVal first As Direction, ByVal second As Direction) As Boolean
        If (ReferenceEquals(first, second)) Then Return False
        If (ReferenceEquals(first, Nothing)) Then Return True
        Return Not (first.Equals(second))
    End Operator


    ''' <summary>
    ''' Unlike the Char and String conversions, Nothing does not throw here and maps to -1.
    ''' </summary>
    Public Overloads Shared Widening Operator CType(ByVal value As Direction) As Short
        Dim result As Short = CShort(Direction.Unknown.Value)
        If Not (value Is Nothing) Then
            result = CShort(value.Value)
        End If
        Return result
    End Operator

    ''' <summary>
    ''' Passes the invariant digit text to StringTools.GetChar, for example "3" for Top or "-1" for
    ''' Unknown.
    ''' </summary>
    Public Overloads Shared Widening Operator CType(ByVal value As Direction) As Char
        If value Is Nothing Then Throw New ArgumentNullException("value")
        Return Telbetra.Construction.Text.StringTools.GetChar(value.ToString())
    End Operator

    Public Overloads Shared Widening Operator CType(ByVal value As Direction) As String
        If value Is Nothing Then Throw New ArgumentNullException("value")
        Return value.ToString()
    End Operator

#End Region

    Private Sub New(ByVal value As Integer)
        Me.Value = value
    End Sub

    Private Sub New(ByVal other As Direction)
        If other Is Nothing Then Throw New ArgumentNullException("other")
        Me.Value = other.Value
    End Sub

    Private m_Value As Integer
    Public Property Value() As Integer
        Get
            Return m_Value
        End Get
        Private Set(ByVal value As Integer)
            m_Value = value
        End Set
    End Property

    ''' <summary>
    ''' Value Mod 4, with 0 mapped to 4, pairs opposite directions: Left 1 and Right 5 give 1,
    ''' TopLeft 2 and BottomRight 6 give 2, Top 3 and Bottom 7 give 3, and BottomLeft 0 and TopRight
    ''' 4 give 4. VB's Mod keeps the dividend's sign, so Unknown returns -1.
    ''' </summary>
    Public Function GetDiagonal() As Short
        Dim result As Short = CShort(Value Mod 4)
        If (result = 0) Then result = 4
        Return result
    End Function

#Region "IEquatable"

    ''' <summary>
    ''' Hashing on Value keeps it consistent with Equals, so clones and singletons fall into the
    ''' same hash bucket.
    ''' </summary>
    Public Overrides Function GetHashCode() As Integer
        Return Value.GetHashCode()
    End Function

    ''' <summary>
    ''' The exact runtime types must match before values are compared, so an object of any other
    ''' type gives False.
    ''' </summary>
    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        Dim result As Boolean = False
        If Not (ReferenceEquals(obj, Nothing)) AndAlso Me.GetType().Equals(obj.GetType()) Then result = Equals(DirectCast(obj, Direction))
        Return result
    End Function

    Public Overloads Function Equals(ByVal other As Direction) As Boolean Implements System.IEquatable(Of Direction).Equals
        Dim result As Boolean = False
        If (Not (ReferenceEquals(other, Nothing))) Then
            If (ReferenceEquals(other, Me)) Then
                result = True
            Else
                result = Value.Equals(other.Value)
            End If
        End If
        Return result
    End Function

#End Region

#Region "ICloneable"

    ''' <summary>
    ''' Returns a distinct object with the same Value. It is not the same reference as the
    ''' singleton, but it compares equal through = and Equals.
    ''' </summary>
    Public Overloads Function Clone() As Object Implements System.ICloneable.Clone
        Dim result As New Direction(Me)
        Return result
    End Function

#End Region

    ''' <summary>
    ''' Invariant culture keeps the text identical on every locale, for example "-1" for Unknown.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Value.ToString(CultureInfo.InvariantCulture)
    End Function

End Class
