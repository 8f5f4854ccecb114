' Describes one model side as plain values: the coordinate pairs ax/ay, ex/ey and mpx/mpy, a
' radius, the Char fields typ and id, the Short fields kurs and lage, and wi. SizeOf, Serialize
' and Deserialize walk the same twelve fields in declaration order, which defines the byte layout.
' A field added to one of these methods must be added at the same position in the other two.
Imports Telbetra.Framework.IO

Namespace Types

    Public NotInheritable Class modellseite
        Implements ISimpleCloneable(Of modellseite)
        Implements ITransformable

        'Grundwerte
        '----------
        Private Const s_Version As Integer = 1
        Private m_ax As Single
        Private m_ay As Single
        Private m_ex As Single
        Private m_ey As Single
        Private m_mpx As Single
        Private m_mpy As Single
        Private m_radius As Single
        ''' <summary>
        ''' typ and id are Char, and kurs and lage are Short. Their serialized sizes come from
        ''' Utility.SizeOf(Of Char) and Utility.SizeOf(Of Short), not from the Single size used for
        ''' the other eight fields.
        ''' </summary>
        Private m_typ As Char
        Private m_kurs As Short
        Private m_wi As Single
        Private m_lage As Short
        Private m_id As Char

#Region " Public Properties "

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

        ''' <summary>
        ''' Stored as a single Char with no range check, so any character value is accepted.
        ''' </summary>
        Public Property typ() As Char
            Get
                Return m_typ
            End Get
            Set(ByVal value As Char)
                m_typ = value
            End Set
        End Property

        ''' <summary>
        ''' There is no range check, so any Short value, including negatives, is accepted and
        ''' serialized as is.
        ''' </summary>
        Public Property kurs() As Short
            Get
                Return m_kurs
            End Get
            Set(ByVal value As Short)
                m_kurs = value
            End Set
        End Property

        Public Property wi() As Single
            Get
                Return m_wi
            End Get
            Set(ByVal value As Single)
                m_wi = value
            End Set
        End Property

        Public Property lage() As Short
            Get
                Return m_lage
            End Get
            Set(ByVal value As Short)
                m_lage = value
            End Set
        End Property

        Public Property id() As Char
            Get
                Return m_id
            End Get
            Set(ByVal value As Char)
                m_id = value
            End Set
        End Property

#End Region


#Region " Constructors "

        ''' <summary>
        ''' Leaves every field at its default: zero for the Single and Short fields and the null
        ''' character for typ and id.
        ''' </summary>
        Public Sub New()

        End Sub

        ''' <summary>
        ''' Erzeugt einen Modell-Onlinedatensatz aus Rohdaten.
        ''' </summary>
        ''' <param name="transformation">Beinhaltet die Serialisierung eines <see cref="modellseite">Datensatzes</see>.</param>
        ''' <remarks>
        ''' Vorraussetzung für die Deserialisierung ist, daß zu diesem Zeitpunkt alle serialisierten Daten korrekt gelesen werden können.
        ''' </remarks>
        Public Sub New(ByVal transformation As Byte())
            ' All fields are value types, so nothing has to be allocated before Deserialize fills
            ' them from the stream.
            Deserialize(transformation)
        End Sub

#End Region

#Region " ITransformable Interface "

        ''' <summary>
        ''' Ermittelt eine Versionierung. Folgeversionen müssen eine höhere Nummer besitzen.
        ''' </summary>
        Public ReadOnly Property Version() As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        ''' <summary>
        ''' Deserialisiert einen Datensatz und liest mögliche Versionen.
        ''' </summary>
        ''' <param name="transformation">Beinhaltet die serialisierten Daten.</param>
        Public Sub Deserialize(ByVal transformation As Byte()) Implements ITransformable.Deserialize
            Dim reader As New ArchiveStream(transformation)
            Try

                ' The twelve reads follow the Serialize order ax, ay, ex, ey, mpx, mpy, radius,
                ' typ, kurs, wi, lage, id. Because the Char and Short fields sit between Single
                ' fields, swapping any two lines shifts every later field to the wrong offset.
                Utility.Deserialize(Of Single)(reader, ax)
                Utility.Deserialize(Of Single)(reader, ay)
                Utility.Deserialize(Of Single)(reader, ex)
                Utility.Deserialize(Of Single)(reader, ey)
                Utility.Deserialize(Of Single)(reader, mpx)
                Utility.Deserialize(Of Single)(reader, mpy)
                Utility.Deserialize(Of Single)(reader, radius)
                Utility.Deserialize(Of Char)(reader, typ)
                Utility.Deserialize(Of Short)(reader, kurs)
                Utility.Deserialize(Of Single)(reader, wi)
                Utility.Deserialize(Of Short)(reader, lage)
                Utility.Deserialize(Of Char)(reader, id)

            Finally
                ' This also runs on a failed read, so the stream is closed before the exception
                ' reaches the caller.
                reader.Flush()
                reader.Close()
            End Try
        End Sub

#End Region

#Region " ISimpleCloneable Interface "

        Public Function Clone() As modellseite Implements ISimpleCloneable(Of modellseite).Clone
            ' No member holds a reference, so assigning each property is enough for a fully
            ' independent copy.
            Dim result As New modellseite

            result.ax = ax
            result.ay = ay
            result.ex = ex
            result.ey = ey
            result.mpx = mpx
            result.mpy = mpy
            result.radius = radius
            result.typ = typ
            result.kurs = kurs
            result.wi = wi
            result.lage = lage
            result.id = id

            Return result
        End Function

#End Region

#Region " Other Public Methods "

        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            ' Sizes are summed field by field in the same order Serialize writes them, so the size
            ' passed to ArchiveStream in Serialize covers the same twelve values that are written.
            Dim size As Integer = 0

            size += Utility.SizeOf(Of Single)(ax)
            size += Utility.SizeOf(Of Single)(ay)
            size += Utility.SizeOf(Of Single)(ex)
            size += Utility.SizeOf(Of Single)(ey)
            size += Utility.SizeOf(Of Single)(mpx)
            size += Utility.SizeOf(Of Single)(mpy)
            size += Utility.SizeOf(Of Single)(radius)
            ' Char and Short values are sized by their own type parameter. Changing a field's type
            ' means changing it consistently in SizeOf, Serialize and Deserialize.
            size += Utility.SizeOf(Of Char)(typ)
            size += Utility.SizeOf(Of Short)(kurs)
            size += Utility.SizeOf(Of Single)(wi)
            size += Utility.SizeOf(Of Short)(lage)
            size += Utility.SizeOf(Of Char)(id)

            Return size
        End Function

        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            ' The capacity comes from SizeOf; the written bytes hold only the twelve field values,
            ' not the Version number.
            Dim writer As New ArchiveStream(SizeOf())
            Dim result As Byte() = Nothing

            Try
                writer.WriteBytes(Utility.Serialize(Of Single)(ax))
                writer.WriteBytes(Utility.Serialize(Of Single)(ay))
                writer.WriteBytes(Utility.Serialize(Of Single)(ex))
                writer.WriteBytes(Utility.Serialize(Of Single)(ey))
                writer.WriteBytes(Utility.Serialize(Of Single)(mpx))
                writer.WriteBytes(Utility.Serialize(Of Single)(mpy))
                writer.WriteBytes(Utility.Serialize(Of Single)(radius))
                ' typ is written with the Char serializer between radius and kurs, and Deserialize
                ' expects exactly this position.
                writer.WriteBytes(Utility.Serialize(Of Char)(typ))
                writer.WriteBytes(Utility.Serialize(Of Short)(kurs))
                writer.WriteBytes(Utility.Serialize(Of Single)(wi))
                writer.WriteBytes(Utility.Serialize(Of Short)(lage))
                writer.WriteBytes(Utility.Serialize(Of Char)(id))
                ' The array is taken before the Finally closes the writer. On a failed write the
                ' exception propagates, so the initial Nothing is never returned to the caller.
                result = writer.ToArray()

            Finally
                writer.Flush()
                writer.Close()
            End Try

            Return result
        End Function

#End Region

    End Class

End Namespace
