Namespace Types
''' <summary>
''' Repräsentiert den Daten-Typ [Tblbogen_Obj].
''' </summary>
Public NotInheritable Class Tbogen
    Implements ISimpleCloneable(Of Tbogen), ITransformable

    ''' <summary>
    ''' Bogen oder Kreis?
    ''' </summary>
    Private m_kz As Char

    ''' <summary>
    ''' Radius bei Kreis oder Bogen
    ''' </summary>
    Private m_radius As Single

    ''' <summary>
    ''' Mittelpunkt
    ''' </summary>
    Private m_mpx As Single

    ''' <summary>
    ''' Mittelpunkt
    ''' </summary>
    Private m_mpy As Single

    ''' <summary>
    ''' Stich bei Bogen, muß < RADIUS sein
    ''' </summary>
    Private m_stich As Single

    ''' <summary>
    ''' bei unterschiedlichen Radien wird bei gleichem Stich defaultmäßig
    ''' der Kreis mit dem kleinsten radius verwendet
    ''' </summary>
    Private m_vorrang As Char

    ''' <summary>
    ''' Erzeugt eine neue Instanz der <see cref="Tbogen" />-Klasse.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Erzeugt eine neue Instanz der <see cref="Tbogen" />-Klasse.
    ''' </summary>
    Public Sub New(ByVal transformation As Byte())
        ' This constructor fills the fields from bytes in the layout that Serialize writes. Any
        ' other byte layout leads to misread values.
        Deserialize(transformation)
    End Sub

    ''' <summary>
    ''' Bogen oder Kreis?
    ''' </summary>
    Public Property kz As Char
        Get
            Return m_kz
        End Get
        Set(value As Char)
            m_kz = value
        End Set
    End Property

    ''' <summary>
    ''' Radius bei Kreis oder Bogen
    ''' </summary>
    Public Property radius As Single
        Get
            Return m_radius
        End Get
        Set(value As Single)
            m_radius = value
        End Set
    End Property

    ''' <summary>
    ''' Mittelpunkt
    ''' </summary>
    Public Property mpx As Single
        Get
            Return m_mpx
        End Get
        Set(value As Single)
            m_mpx = value
        End Set
    End Property

    ''' <summary>
    ''' Mittelpunkt
    ''' </summary>
    Public Property mpy As Single
        Get
            Return m_mpy
        End Get
        Set(value As Single)
            m_mpy = value
        End Set
    End Property

    ''' <summary>
    ''' Stich bei Bogen, muß < RADIUS sein
    ''' </summary>
    Public Property stich As Single
        Get
            Return m_stich
        End Get
        Set(value As Single)
            ' The rule that stich must be below radius is left to callers. This setter stores any
            ' value.
            m_stich = value
        End Set
    End Property

    ''' <summary>
    ''' bei unterschiedlichen Radien wird bei gleichem Stich defaultmäßig
    ''' der Kreis mit dem kleinsten radius verwendet
    ''' </summary>
    Public Property vorrang As Char
        Get
            Return m_vorrang
        End Get
        Set(value As Char)
            m_vorrang = value
        End Set
    End Property

    ''' <summary>
    ''' Version der Serialisierung.
    ''' </summary>
    Private Const s_Version As Integer = 1

    ''' <summary>
    ''' Version der Serialisierung.
    ''' </summary>
    Public ReadOnly Property Version As Integer Implements ITransformable.Version
        Get
            ' Version 1 identifies the field list and order used by Serialize and Deserialize
            ' below.
            Return s_Version
        End Get
    End Property

    ''' <summary>
    ''' Überträgt die beinhalteten Daten in dieses Objekt.
    ''' </summary>
    Public Sub Deserialize(ByVal transformation As Byte()) Implements ITransformable.Deserialize
        ' Fields are read in the same order Serialize writes them: kz, radius, mpx, mpy, stich,
        ' vorrang. Adding, removing or reordering a field on one side only shifts every later
        ' value.
        Dim stream As New Telbetra.Framework.IO.ArchiveStream(transformation)
        Try
            Utility.Deserialize(stream, Me.kz)
            Utility.Deserialize(stream, Me.radius)
            Utility.Deserialize(stream, Me.mpx)
            Utility.Deserialize(stream, Me.mpy)
            Utility.Deserialize(stream, Me.stich)
            Utility.Deserialize(stream, Me.vorrang)
        Finally
            ' Flush and Close are in Finally so the stream is released even if a read throws. The
            ' exception still propagates to the caller.
            stream.Flush()
            stream.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Erzeugt eine neue Instanz dieses Objekts.
    ''' </summary>
    Public Function Clone() As Tbogen Implements ISimpleCloneable(Of Tbogen).Clone
        ' The copy is made field by field, not through a Serialize and Deserialize round trip.
        Return New Tbogen With {
            .kz = Me.kz,
            .radius = Me.radius,
            .mpx = Me.mpx,
            .mpy = Me.mpy,
            .stich = Me.stich,
            .vorrang = Me.vorrang}
    End Function

    ''' <summary>
    ''' Berechnet den Speicherplatzbedarf der zu übertragenden Objektdaten.
    ''' </summary>
    Public Function SizeOf() As Integer Implements ITransformable.SizeOf
        ' The sum must cover exactly the fields that Serialize writes, because Serialize sizes its
        ' stream from this value.
        Return 0 + Utility.SizeOf(Me.kz) _
            + Utility.SizeOf(Me.radius) _
            + Utility.SizeOf(Me.mpx) _
            + Utility.SizeOf(Me.mpy) _
            + Utility.SizeOf(Me.stich) _
            + Utility.SizeOf(Me.vorrang)
    End Function

    ''' <summary>
    ''' Überträgt die Objektdaten in ein byte()-Array.
    ''' </summary>
    Public Function Serialize() As Byte() Implements ITransformable.Serialize
        ' The stream is created with room for SizeOf() bytes.
        Dim stream As New Telbetra.Framework.IO.ArchiveStream(SizeOf())
        Dim serializedData As Byte() = Nothing

        Try
            stream.WriteBytes(Utility.Serialize(Me.kz))
            stream.WriteBytes(Utility.Serialize(Me.radius))
            stream.WriteBytes(Utility.Serialize(Me.mpx))
            stream.WriteBytes(Utility.Serialize(Me.mpy))
            stream.WriteBytes(Utility.Serialize(Me.stich))
            stream.WriteBytes(Utility.Serialize(Me.vorrang))

            ' ToArray is taken before Finally closes the stream. If a write throws, the exception
            ' propagates and this method returns nothing.
            serializedData = stream.ToArray
        Finally
            stream.Flush()
            stream.Close()
        End Try

        Return serializedData
    End Function
End Class
End Namespace
