' Holds a small record of two Shorts, two three-element Single arrays and one Single. It
' implements only ISimpleCloneable, so it has no byte conversion, and its Clone produces a copy
' that shares no arrays with the original. The array setters copy into storage the object owns
' instead of taking the caller's array.
Option Strict On
Option Explicit On
Option Infer Off

Imports Telbetra.Framework.Transformation


Namespace Types


    Public NotInheritable Class TMKhobel

        Implements ISimpleCloneable(Of TMKhobel)

        Private m_satzart As Short
        Private m_lgtype As Short
        ''' <summary>
        ''' New Single(2) {} gives three elements. The x and y setters copy into these arrays and
        ''' never replace them, so the length stays three.
        ''' </summary>
        Private m_x As Single() = New Single(2) {}
        Private m_y As Single() = New Single(2) {}
        Private m_vs As Single


        Public Sub New()
            MyBase.New()

            Utility.Initialize(x, 0.0F)
            Utility.Initialize(y, 0.0F)
        End Sub


        Public Property satzart() As Short
            Get
                Return m_satzart
            End Get
            Set(ByVal value As Short)
                m_satzart = value
            End Set
        End Property

        Public Property lgtype() As Short
            Get
                Return m_lgtype
            End Get
            Set(ByVal value As Short)
                m_lgtype = value
            End Set
        End Property

        ''' <summary>
        ''' The getter exposes the live array for in-place edits. The setter rejects Nothing and any
        ''' length other than 3; for example, a two-element value throws
        ''' ArgumentOutOfRangeException.
        ''' </summary>
        Public Property x() As Single()
            Get
                Return m_x
            End Get
            Set(ByVal value As Single())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If m_x.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_x, value.Length)
            End Set
        End Property

        Public Property y() As Single()
            Get
                Return m_y
            End Get
            Set(ByVal value As Single())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If m_y.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_y, value.Length)
            End Set
        End Property

        Public Property vs() As Single
            Get
                Return m_vs
            End Get
            Set(ByVal value As Single)
                m_vs = value
            End Set
        End Property


#Region "ISimpleCloneable implementation"

        Public Function Clone() As TMKhobel Implements ISimpleCloneable(Of TMKhobel).Clone
            ' The default constructor supplies fresh zeroed arrays for the copy to fill.
            Dim copy As New TMKhobel

            copy.satzart = Me.satzart
            copy.lgtype = Me.lgtype
            ' Copies elements into the new object's own arrays, so later edits to copy.x leave
            ' this instance unchanged.
            Array.Copy(Me.x, copy.x, Me.x.Length)
            Array.Copy(Me.y, copy.y, Me.y.Length)
            copy.vs = Me.vs

            Return copy
        End Function

#End Region

    End Class


End Namespace
