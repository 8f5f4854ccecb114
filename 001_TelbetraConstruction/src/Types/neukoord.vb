' Holds one Char, seven Single values and one Short, and turns them into a byte array and back
' through ArchiveStream and the Utility helpers. Serialize encodes the fields one by one in
' declaration order into a stream created from the SizeOf total. Deserialize, which the byte-array
' constructor also reaches, reads them back in that same order. The field order in Serialize,
' Deserialize and SizeOf is the byte layout, so a change to one must be made in all three. Clone
' produces an independent copy, because every member is a value type.
Option Strict On
Option Explicit On
Option Infer Off

Imports System
Imports Telbetra.Framework.IO

Namespace Types

    Public NotInheritable Class neukoord
        Implements ISimpleCloneable(Of neukoord), ITransformable

#Region " Fields "

#Region " Structure_1 "
        Private m_typ As Char
        Private m_ax As Single
        Private m_ay As Single
        Private m_ex As Single
        Private m_ey As Single
        Private m_mpx As Single
        Private m_mpy As Single
        Private m_radius As Single
        Private m_urrichtung As Short
#End Region

        Private Const s_Version As Integer = 1

#End Region

#Region " Constructors "

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Builds the instance directly from bytes laid out as Serialize writes them, by passing
        ''' them to Deserialize.
        ''' </summary>
        Public Sub New(ByVal transformation As Byte())
            Me.Deserialize(transformation)
        End Sub

#End Region

#Region " Properties "

        Public Property typ() As Char
            Get
                Return m_typ
            End Get
            Set(ByVal value As Char)
                m_typ = value
            End Set
        End Property

        Public Property ax() As Single
            Get
                Return m_ax
            End Get
            Set(ByVal value As Single)
                m_ax = value
            End Set
        End Property

        Public Property ay() As Single
            Get
                Return m_ay
            End Get
            Set(ByVal value As Single)
                m_ay = value
            End Set
        End Property

        Public Property ex() As Single
            Get
                Return m_ex
            End Get
            Set(ByVal value As Single)
                m_ex = value
            End Set
        End Property

        Public Property ey() As Single
            Get
                Return m_ey
            End Get
            Set(ByVal value As Single)
                m_ey = value
            End Set
        End Property

        Public Property mpx() As Single
            Get
                Return m_mpx
            End Get
            Set(ByVal value As Single)
                m_mpx = value
            End Set
        End Property

        Public Property mpy() As Single
            Get
                Return m_mpy
            End Get
            Set(ByVal value As Single)
                m_mpy = value
            End Set
        End Property

        Public Property radius() As Single
            Get
                Return m_radius
            End Get
            Set(ByVal value As Single)
                m_radius = value
            End Set
        End Property

        Public Property urrichtung() As Short
            Get
                Return m_urrichtung
            End Get
            Set(ByVal value As Short)
                m_urrichtung = value
            End Set
        End Property

        Public ReadOnly Property Version() As Integer Implements ITransformable.Version
            Get
                Return 1
            End Get
        End Property

#End Region

#Region " Methods "

        Public Sub Deserialize(ByVal transformation As Byte()) Implements ITransformable.Deserialize
            Dim strm As New ArchiveStream(transformation)
            Try
                ' The order typ, ax, ay, ex, ey, mpx, mpy, radius, urrichtung must match Serialize
                ' exactly. Reading one field in a different place would shift every later value
                ' onto the wrong member. Properties are passed here, so if Utility.Deserialize
                ' takes them ByRef, VB copies each result back through the setter.
                Utility.Deserialize(strm, Me.typ)
                Utility.Deserialize(strm, Me.ax)
                Utility.Deserialize(strm, Me.ay)
                Utility.Deserialize(strm, Me.ex)
                Utility.Deserialize(strm, Me.ey)
                Utility.Deserialize(strm, Me.mpx)
                Utility.Deserialize(strm, Me.mpy)
                Utility.Deserialize(strm, Me.radius)
                Utility.Deserialize(strm, Me.urrichtung)
            Finally
                ' Runs whether or not a read threw, so the stream is always closed, and any
                ' exception then propagates.
                strm.Flush()
                strm.Close()
            End Try
        End Sub

        Public Function Clone() As neukoord Implements ISimpleCloneable(Of neukoord).Clone
            ' Each assignment copies a value, so later changes to either object do not affect the
            ' other.
            Dim retval As New neukoord
            retval.typ = Me.typ
            retval.ax = Me.ax
            retval.ay = Me.ay
            retval.ex = Me.ex
            retval.ey = Me.ey
            retval.mpx = Me.mpx
            retval.mpy = Me.mpy
            retval.radius = Me.radius
            retval.urrichtung = Me.urrichtung
            Return retval
        End Function

        ''' <summary>
        ''' Gives the encoded byte count as the sum of Utility's size for each field. Serialize uses
        ''' it to create its stream, so it must cover the same fields that Serialize writes.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Dim retval As Integer = 0
            retval += Utility.SizeOf(Me.typ)
            retval += Utility.SizeOf(Me.ax)
            retval += Utility.SizeOf(Me.ay)
            retval += Utility.SizeOf(Me.ex)
            retval += Utility.SizeOf(Me.ey)
            retval += Utility.SizeOf(Me.mpx)
            retval += Utility.SizeOf(Me.mpy)
            retval += Utility.SizeOf(Me.radius)
            retval += Utility.SizeOf(Me.urrichtung)
            Return retval
        End Function

        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim strm As New ArchiveStream(Me.SizeOf)
            Dim retval As Byte() = Nothing
            Try
                ' Each field is encoded by Utility and appended in turn. The array returned is the
                ' concatenation in this order.
                strm.WriteBytes(Utility.Serialize(Me.typ))
                strm.WriteBytes(Utility.Serialize(Me.ax))
                strm.WriteBytes(Utility.Serialize(Me.ay))
                strm.WriteBytes(Utility.Serialize(Me.ex))
                strm.WriteBytes(Utility.Serialize(Me.ey))
                strm.WriteBytes(Utility.Serialize(Me.mpx))
                strm.WriteBytes(Utility.Serialize(Me.mpy))
                strm.WriteBytes(Utility.Serialize(Me.radius))
                strm.WriteBytes(Utility.Serialize(Me.urrichtung))
                ' The array is taken before Finally closes the stream.
                retval = strm.ToArray
            Finally
                strm.Flush()
                strm.Close()
            End Try
            Return retval
        End Function

#End Region

    End Class

End Namespace
