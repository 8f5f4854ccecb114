' Stores one function entry: a side mark, a function number, six related item numbers, a position
' code, an index, angle and element references, a rectangle flag and three Single measures.
' Serialize writes these eleven values through ArchiveStream in a fixed order, using a stream
' sized by SizeOf. Deserialize reads them back in the same order, and the byte-array constructor
' calls it. The six-element iId array is created with the field and only ever filled, never
' replaced. Clone and the iId setter both depend on that.
Option Strict On
Option Explicit On

Imports Telbetra.Framework.IO

Namespace Types

    ''' <summary>
    ''' Enthält Informationen zu einem konfiguratorfunktion item.
    ''' </summary>
    Public NotInheritable Class TKBFItem
        Implements ISimpleCloneable(Of TKBFItem)
        Implements ITransformable


#Region "Private Members"

        ''' <summary>
        ''' Kennzeichen A oder B Seite
        ''' </summary>
        Private m_sKz As Char

        ''' <summary>
        ''' Nummer Funktion
        ''' </summary>
        Private m_iWas As Short

        ''' <summary>
        ''' Nummer relevante profile.item (Profil 1,2, Dichtung,PWA,Bauteil,Griff,decken, usw.)
        ''' </summary>
        Private m_iId(5) As Short

        ''' <summary>
        ''' Lage relevante item (0=links,1=rechts,2=oben,3=unten)
        ''' </summary>
        Private m_iLage As Short

        ''' <summary>
        ''' Index im mixin Gelände
        ''' </summary>
        Private m_iIdx As Short

        ''' <summary>
        ''' Nummer zugehöriger Winkel (-1 für Rücksprung)
        ''' </summary>
        Private m_iWptr As Short

        ''' <summary>
        ''' Nummer zugehörige Zi.element (-1 für Rücksprung)
        ''' </summary>
        Private m_iZptr As Short

        ''' <summary>
        ''' Rechteckiges Fläche
        ''' </summary>
        Private m_bRechteck As Boolean

        Private m_iStartI As Short
        Private m_iEndeI As Short
        Private m_bFIausgabe As Boolean

        ''' <summary>
        ''' Wert für Grenzmaß, Grundmaß, Flächen, Stückzahl
        ''' </summary>
        Private m_eWert As Single

        ''' <summary>
        ''' Breite
        ''' </summary>
        Private m_eBreite As Single

        ''' <summary>
        ''' Höhe
        ''' </summary>
        Private m_eHoehe As Single

#End Region

        ''' <summary>
        ''' A new VB Short array already holds zeros, so this gives iId the values it would have
        ''' anyway. The byte-array constructor takes iId from the buffer instead.
        ''' </summary>
        Public Sub New()
            Initialize(iId, CType(0, Short))
        End Sub

        ''' <summary>
        ''' All eleven values come from the buffer, in the order Serialize wrote them.
        ''' </summary>
        Public Sub New(ByVal transformation() As Byte)
            Deserialize(transformation)
        End Sub


#Region "Public Properties"

        ''' <summary>
        ''' Kennzeichen A oder B Seite
        ''' </summary>
        Public Property sKz() As Char
            Get
                Return m_sKz
            End Get
            Set(ByVal value As Char)
                m_sKz = value
            End Set
        End Property

        ''' <summary>
        ''' Nummer Funktion
        ''' </summary>
        Public Property iWas() As Short
            Get
                Return m_iWas
            End Get
            Set(ByVal value As Short)
                m_iWas = value
            End Set
        End Property

        ''' <summary>
        ''' Nummer relevante profile.item (Profil 1,2, Dichtung,PWA,Bauteil,Griff,decken, usw.)
        ''' </summary>
        <CLSCompliant(False)>
        Public Property iId() As Short()
            Get
                ' Returns the live array of six numbers. Writing iId(3) through it changes this
                ' item, and Clone copies into the clone's array through this getter.
                Return m_iId
            End Get
            Set(ByVal value As Short())
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                ' Only a six-element array is accepted, so indices 0 to 5 stay valid for all
                ' readers.
                If (m_iId.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_iId, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Lage relevante item (0=links,1=rechts,2=oben,3=unten)
        ''' </summary>
        Public Property iLage() As Short
            Get
                Return m_iLage
            End Get
            Set(ByVal value As Short)
                m_iLage = value
            End Set
        End Property

        ''' <summary>
        ''' Index im mixin Gelände
        ''' </summary>
        Public Property iIdx() As Short
            Get
                Return m_iIdx
            End Get
            Set(ByVal value As Short)
                m_iIdx = value
            End Set
        End Property

        ''' <summary>
        ''' Nummer zugehöriger Winkel (-1 für Rücksprung)
        ''' </summary>
        Public Property iWptr() As Short
            Get
                Return m_iWptr
            End Get
            Set(ByVal value As Short)
                m_iWptr = value
            End Set
        End Property

        ''' <summary>
        ''' Nummer zugehörige Zi.element (-1 für Rücksprung)
        ''' </summary>
        Public Property iZptr() As Short
            Get
                Return m_iZptr
            End Get
            Set(ByVal value As Short)
                m_iZptr = value
            End Set
        End Property

        ''' <summary>
        ''' Rechteckiges Fläche
        ''' </summary>
        Public Property bRechteck() As Boolean
            Get
                Return m_bRechteck
            End Get
            Set(ByVal value As Boolean)
                m_bRechteck = value
            End Set
        End Property

        ''' <summary>
        ''' Wert für Grenzmaß, Grundmaß, Flächen, Stückzahl
        ''' </summary>
        Public Property eWert() As Single
            Get
                Return m_eWert
            End Get
            Set(ByVal value As Single)
                m_eWert = value
            End Set
        End Property

        ''' <summary>
        ''' Breite
        ''' </summary>
        Public Property eBreite() As Single
            Get
                Return m_eBreite
            End Get
            Set(ByVal value As Single)
                m_eBreite = value
            End Set
        End Property

        ''' <summary>
        ''' Höhe
        ''' </summary>
        Public Property eHoehe() As Single
            Get
                Return m_eHoehe
            End Get
            Set(ByVal value As Single)
                m_eHoehe = value
            End Set
        End Property

#End Region

#Region "IVersionable Members"


        ''' <summary>
        ''' This number is reported only through Version. Neither Serialize nor Deserialize writes
        ''' or reads it.
        ''' </summary>
        Private Const s_Version As Integer = 1


        Public ReadOnly Property Version() As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

#End Region

#Region "ITransformatable Members"

        ''' <summary>
        ''' The reading order mirrors Serialize: sKz, iWas, iId, iLage, iIdx, iWptr, iZptr,
        ''' bRechteck, eWert, eBreite, eHoehe. Exchanging two lines here would put one field's bytes
        ''' into another field.
        ''' </summary>
        Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
            Dim stream As New ArchiveStream(transformation)
            Try
                Utility.Deserialize(stream, sKz)
                Utility.Deserialize(stream, iWas)
                ' iId is passed as a whole array. Whether it is filled in place or assigned
                ' through the setter, it keeps six elements, because the setter rejects any other
                ' length.
                Utility.Deserialize(stream, iId)
                Utility.Deserialize(stream, iLage)
                Utility.Deserialize(stream, iIdx)
                Utility.Deserialize(stream, iWptr)
                Utility.Deserialize(stream, iZptr)
                Utility.Deserialize(stream, bRechteck)
                Utility.Deserialize(stream, eWert)
                Utility.Deserialize(stream, eBreite)
                Utility.Deserialize(stream, eHoehe)
            Finally
                ' Runs even when reading throws, so the stream is always flushed and closed before
                ' the exception leaves the method.
                stream.Flush()
                stream.Close()
            End Try
        End Sub

#End Region

        Public Function Clone() As TKBFItem Implements ISimpleCloneable(Of TKBFItem).Clone
            ' The new item's constructor has already created its six-element iId, so Array.Copy
            ' below can write into it directly.
            Dim other As New TKBFItem()
            other.sKz = Me.sKz
            other.iWas = Me.iWas
            ' Copies the values, not the array reference, so changing the clone's iId leaves this
            ' item untouched.
            Array.Copy(Me.iId, other.iId, Me.iId.Length)
            other.iLage = Me.iLage
            other.iIdx = Me.iIdx
            other.iWptr = Me.iWptr
            other.iZptr = Me.iZptr
            other.bRechteck = Me.bRechteck
            other.eWert = Me.eWert
            other.eBreite = Me.eBreite
            other.eHoehe = Me.eHoehe
            Return other
        End Function

        Function SizeOf() As Integer Implements ITransformable.SizeOf
            ' Adds the serialized size of each of the eleven fields, counting the whole iId array
            ' as one term. Serialize uses this total as its stream size, so a field added there
            ' must be added here in step.
            Return 0 + _
                   Utility.SizeOf(sKz) + _
                   Utility.SizeOf(iWas) + _
                   Utility.SizeOf(iId) + _
                   Utility.SizeOf(iLage) + _
                   Utility.SizeOf(iIdx) + _
                   Utility.SizeOf(iWptr) + _
                   Utility.SizeOf(iZptr) + _
                   Utility.SizeOf(bRechteck) + _
                   Utility.SizeOf(eWert) + _
                   Utility.SizeOf(eBreite) + _
                   Utility.SizeOf(eHoehe)
        End Function

        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            ' The stream is created with exactly the size SizeOf computes for the fields written
            ' below.
            Dim stream As New ArchiveStream(SizeOf())
            Dim buffer As Byte() = Nothing
            Try
                stream.WriteBytes(Utility.Serialize(sKz))
                stream.WriteBytes(Utility.Serialize(iWas))
                ' The iId array is written as one unit, at the same position where Deserialize
                ' reads it.
                stream.WriteBytes(Utility.Serialize(iId))
                stream.WriteBytes(Utility.Serialize(iLage))
                stream.WriteBytes(Utility.Serialize(iIdx))
                stream.WriteBytes(Utility.Serialize(iWptr))
                stream.WriteBytes(Utility.Serialize(iZptr))
                stream.WriteBytes(Utility.Serialize(bRechteck))
                stream.WriteBytes(Utility.Serialize(eWert))
                stream.WriteBytes(Utility.Serialize(eBreite))
                stream.WriteBytes(Utility.Serialize(eHoehe))
                ' The bytes are copied out before the Finally block closes the stream.
                buffer = stream.ToArray()
            Finally
                stream.Flush()
                stream.Close()
            End Try
            Return buffer
        End Function

    End Class

End Namespace
