' Holds four Short coordinates and four Double companions, with cloning and a byte round trip.
' Serialize, Deserialize and SizeOf cover only ax, ay, ex and ey, in that order. Clone copies all
' eight values. A round trip through Serialize and New(bytes) therefore leaves the four Double
' values at 0.
Option Explicit On
Option Strict On

Namespace Types

    Public NotInheritable Class bildkoord
        Implements ISimpleCloneable(Of bildkoord)
        Implements ITransformable

        Private m_ax As Short
        Private m_ay As Short
        Private m_ex As Short
        Private m_ey As Short
        Private m_ax_echtkoord As Double
        Private m_ay_echtkoord As Double
        Private m_ex_echtkoord As Double
        Private m_ey_echtkoord As Double

        Private Const s_Version As Integer = 1

        Public Sub New()

        End Sub

        ''' <summary>
        ''' Restores the four Short fields from the bytes. The Double fields keep their default of
        ''' 0.
        ''' </summary>
        Public Sub New(transformation As Byte())
            Me.Deserialize(transformation)
        End Sub

        Public Property ax As Short
            Get
                Return Me.m_ax
            End Get
            Set(value As Short)
                Me.m_ax = value
            End Set
        End Property

        Public Property ay As Short
            Get
                Return Me.m_ay
            End Get
            Set(value As Short)
                Me.m_ay = value
            End Set
        End Property

        Public Property ex As Short
            Get
                Return Me.m_ex
            End Get
            Set(value As Short)
                Me.m_ex = value
            End Set
        End Property

        Public Property ey As Short
            Get
                Return Me.m_ey
            End Get
            Set(value As Short)
                Me.m_ey = value
            End Set
        End Property

        Public Property ax_echtkoord As Double
            Get
                Return Me.m_ax_echtkoord
            End Get
            Set(value As Double)
                Me.m_ax_echtkoord = value
            End Set
        End Property

        Public Property ay_echtkoord As Double
            Get
                Return Me.m_ay_echtkoord
            End Get
            Set(value As Double)
                Me.m_ay_echtkoord = value
            End Set
        End Property

        Public Property ex_echtkoord As Double
            Get
                Return Me.m_ex_echtkoord
            End Get
            Set(value As Double)
                Me.m_ex_echtkoord = value
            End Set
        End Property

        Public Property ey_echtkoord As Double
            Get
                Return Me.m_ey_echtkoord
            End Get
            Set(value As Double)
                Me.m_ey_echtkoord = value
            End Set
        End Property

        Public ReadOnly Property Version As Integer Implements ITransformable.Version
            Get
                Return bildkoord.s_Version
            End Get
        End Property

        ''' <summary>
        ''' Reads ax, ay, ex and ey in exactly the order Serialize writes them. The bytes carry no
        ''' field names, so this order is the only link between the two methods.
        ''' </summary>
        Public Sub Deserialize(transformation As Byte()) Implements ITransformable.Deserialize
            Dim archive As New Framework.IO.ArchiveStream(transformation)
            Try
                Utility.Deserialize(archive, Me.ax)
                Utility.Deserialize(archive, Me.ay)
                Utility.Deserialize(archive, Me.ex)
                Utility.Deserialize(archive, Me.ey)
            Finally
                ' Runs whether or not a read throws, so the archive is always closed before
                ' control leaves.
                archive.Flush()
                archive.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Every member is a value type, so the clone shares nothing with this instance.
        ''' </summary>
        Public Function Clone() As bildkoord Implements ISimpleCloneable(Of bildkoord).Clone
            Return New bildkoord() With {
                .ax = Me.ax,
                .ay = Me.ay,
                .ex = Me.ex,
                .ey = Me.ey,
                .ax_echtkoord = Me.ax_echtkoord,
                .ay_echtkoord = Me.ay_echtkoord,
                .ex_echtkoord = Me.ex_echtkoord,
                .ey_echtkoord = Me.ey_echtkoord
            }
        End Function

        ''' <summary>
        ''' Adds up the encoded sizes of the four Short fields only, matching exactly what Serialize
        ''' writes.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Return 0 +
                   Utility.SizeOf(Me.ax) +
                   Utility.SizeOf(Me.ay) +
                   Utility.SizeOf(Me.ex) +
                   Utility.SizeOf(Me.ey)
        End Function

        ''' <summary>
        ''' Sizes the archive with SizeOf and writes the four Short fields. The bytes are taken with
        ''' ToArray before Finally closes the archive.
        ''' </summary>
        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim archive As New Framework.IO.ArchiveStream(Me.SizeOf)
            Dim transformation As Byte() = Nothing
            Try
                archive.WriteBytes(Utility.Serialize(Me.ax))
                archive.WriteBytes(Utility.Serialize(Me.ay))
                archive.WriteBytes(Utility.Serialize(Me.ex))
                archive.WriteBytes(Utility.Serialize(Me.ey))

                transformation = archive.ToArray
            Finally
                archive.Flush()
                archive.Close()
            End Try

            Return transformation
        End Function
    End Class

End Namespace
