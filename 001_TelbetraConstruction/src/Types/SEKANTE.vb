' Holds seven Single values (ax, ay, ex, ey, mpx, mpy, radius) and converts them to and from a
' byte array with ArchiveStream and Utility. Serialize creates its stream with a capacity from
' SizeOf and writes the values in declaration order. Deserialize reads them back in that same
' order, so the field lists in SizeOf, Serialize and Deserialize must match. Because every field
' is a scalar, Clone copies by value through an object initializer.
Option Strict On
Option Explicit On

Imports System.IO
Imports Telbetra.Framework.IO

Namespace Types

    Public NotInheritable Class sekante
        Implements ITransformable
        Implements ISimpleCloneable(Of sekante)

        Private Const s_Version As Integer = 1

        ''' <summary>
        ''' All seven values start at zero, the default for Single.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub


        ''' <summary>
        ''' Fills the fields from a byte array in the layout that Serialize produces.
        ''' </summary>
        Public Sub New(ByVal transformation As Byte())
            MyBase.New()
            Me.Deserialize(transformation)
        End Sub


        Private m_ax As Single
        Public Property ax As Single
            Get
                Return Me.m_ax
            End Get
            Set(value As Single)
                Me.m_ax = value
            End Set
        End Property

        Private m_ay As Single
        Public Property ay As Single
            Get
                Return Me.m_ay
            End Get
            Set(value As Single)
                Me.m_ay = value
            End Set
        End Property

        Private m_ex As Single
        Public Property ex As Single
            Get
                Return Me.m_ex
            End Get
            Set(value As Single)
                Me.m_ex = value
            End Set
        End Property

        Private m_ey As Single
        Public Property ey As Single
            Get
                Return Me.m_ey
            End Get
            Set(value As Single)
                Me.m_ey = value
            End Set
        End Property

        Private m_mpx As Single
        Public Property mpx As Single
            Get
                Return Me.m_mpx
            End Get
            Set(value As Single)
                Me.m_mpx = value
            End Set
        End Property

        Private m_mpy As Single
        Public Property mpy As Single
            Get
                Return Me.m_mpy
            End Get
            Set(value As Single)
                Me.m_mpy = value
            End Set
        End Property

        Private m_radius As Single
        Public Property radius As Single
            Get
                Return Me.m_radius
            End Get
            Set(value As Single)
                Me.m_radius = value
            End Set
        End Property

#Region " ISimpleCloneable(Of sekante) "

        Public Function Clone() As sekante Implements ISimpleCloneable(Of sekante).Clone
            ' Every field is a Single, so the initializer gives a complete, independent copy. A
            ' field added to the class must also be added here.
            Return New sekante With {.ax = Me.ax, .ay = Me.ay, .ex = Me.ex, .ey = Me.ey, .mpx = Me.mpx, .mpy = Me.mpy, .radius = Me.radius}
        End Function

#End Region 'ISimpleCloneable(Of sekante)

        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            ' Seven Single entries, matching the seven writes in Serialize; this sum is the
            ' capacity passed to ArchiveStream there.
            Return 0 + Utility.SizeOf(Of Single)(Me.ax) + _
                       Utility.SizeOf(Of Single)(Me.ay) + _
                       Utility.SizeOf(Of Single)(Me.ex) + _
                       Utility.SizeOf(Of Single)(Me.ey) + _
                       Utility.SizeOf(Of Single)(Me.mpx) + _
                       Utility.SizeOf(Of Single)(Me.mpy) + _
                       Utility.SizeOf(Of Single)(Me.radius)
        End Function

#Region " ITransformable Members "

        Public ReadOnly Property Version As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        Public Sub Deserialize(ByVal transformation As Byte()) Implements ITransformable.Deserialize

            ' Order matters: ax, ay, ex, ey, mpx, mpy, radius, the same as in Serialize. Because
            ' every value has the same type, swapping two reads such as ex and ey would silently
            ' exchange their values.
            Dim source As New ArchiveStream(transformation)
            Try
                source.Deserialize(Me.ax)
                source.Deserialize(Me.ay)
                source.Deserialize(Me.ex)
                source.Deserialize(Me.ey)
                source.Deserialize(Me.mpx)
                source.Deserialize(Me.mpy)
                source.Deserialize(Me.radius)
            Finally
                source.Flush()
                source.Close()
            End Try
        End Sub

        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            ' The buffer is sized up front from SizeOf. The result stays Nothing until the last
            ' value has been written.
            Dim destination As New ArchiveStream(Me.SizeOf)
            Serialize = Nothing
            Try
                destination.WriteBytes(Utility.Serialize(Of Single)(Me.ax))
                destination.WriteBytes(Utility.Serialize(Of Single)(Me.ay))
                destination.WriteBytes(Utility.Serialize(Of Single)(Me.ex))
                destination.WriteBytes(Utility.Serialize(Of Single)(Me.ey))
                destination.WriteBytes(Utility.Serialize(Of Single)(Me.mpx))
                destination.WriteBytes(Utility.Serialize(Of Single)(Me.mpy))
                destination.WriteBytes(Utility.Serialize(Of Single)(Me.radius))
                ' Taken while the stream is still open; the Finally block closes it afterwards.
                Serialize = destination.ToArray
            Finally
                ' Runs on success and on failure, so the stream is closed even if a write throws.
                destination.Flush()
                destination.Close()
            End Try
        End Function

#End Region

    End Class
End Namespace
