' Holds one record and converts it to and from bytes through ITransformable. The record has four
' characters, three short integers, a flag, four single-precision values, a two-element Single
' array and an echtkoord. Serialize sizes an ArchiveStream from SizeOf and appends each field's
' Utility.Serialize output, ending with eGF and the nested echtkoord. Deserialize reads the fields
' back in that same sequence. The lists in Deserialize, SizeOf and Serialize must name the same
' fields in the same order, or every field after a mismatch is read from the wrong bytes.
Imports Telbetra.Framework.IO

Namespace Types
Public NotInheritable Class BerechSeite
    Implements ISimpleCloneable(Of BerechSeite), ITransformable

#Region " private fields "
    Private m_lage As Char
    Private m_was As Char
    Private m_typ As Char
    Private m_kurs As Char
    Private m_ptr As Short
    Private m_iWas As Short
    Private m_iNr As Short
    Private m_bOfwGr180 As Boolean ' 1: Offset > 180
    Private m_abzug As Single
    Private m_breite As Single
    Private m_falz As Single
    Private m_zapfen As Single
    ''' <summary>
    ''' An upper bound of 1 gives two elements, at indices 0 and 1. The eGF setter copies into this
    ''' array and never replaces it, so its length stays two.
    ''' </summary>
    Private m_eGF(1) As Single
    ''' <summary>
    ''' This is created eagerly so a new instance already has an echtkoord for Clone, SizeOf and
    ''' Serialize to use; the koord setter rejects Nothing.
    ''' </summary>
    Private m_koord As New echtkoord
#End Region

#Region " public constructor(s) "
    ''' <summary>
    ''' creates a new instance from the given transformation
    ''' </summary>
    ''' <param name="transformation">the data to build this instance from</param>
    ''' <remarks></remarks>
    Public Sub New(transformation As Byte())
        '--- build new instance
        Deserialize(transformation)
    End Sub

    ''' <summary>
    ''' creates a new empty instance
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        '--- just initialize
        Utility.Initialize(Me.eGF, 0F)
    End Sub
#End Region

    Public Property lage As Char
        Get
            Return m_lage
        End Get
        Set(value As Char)
            m_lage = value
        End Set
    End Property

    Public Property was As Char
        Get
            Return m_was
        End Get
        Set(value As Char)
            m_was = value
        End Set
    End Property

    Public Property typ As Char
        Get
            Return m_typ
        End Get
        Set(value As Char)
            m_typ = value
        End Set
    End Property

    Public Property kurs As Char
        Get
            Return m_kurs
        End Get
        Set(value As Char)
            m_kurs = value
        End Set
    End Property

    Public Property ptr As Short
        Get
            Return m_ptr
        End Get
        Set(value As Short)
            m_ptr = value
        End Set
    End Property

    Public Property iWas As Short
        Get
            Return m_iWas
        End Get
        Set(value As Short)
            m_iWas = value
        End Set
    End Property

    Public Property iNr As Short
        Get
            Return m_iNr
        End Get
        Set(value As Short)
            m_iNr = value
        End Set
    End Property

    Public Property bOfwGr180 As Boolean
        Get
            Return m_bOfwGr180
        End Get
        Set(value As Boolean)
            m_bOfwGr180 = value
        End Set
    End Property

    Public Property abzug As Single
        Get
            Return m_abzug
        End Get
        Set(value As Single)
            m_abzug = value
        End Set
    End Property

    Public Property breite As Single
        Get
            Return m_breite
        End Get
        Set(value As Single)
            m_breite = value
        End Set
    End Property

    Public Property falz As Single
        Get
            Return m_falz
        End Get
        Set(value As Single)
            m_falz = value
        End Set
    End Property

    Public Property zapfen As Single
        Get
            Return m_zapfen
        End Get
        Set(value As Single)
            m_zapfen = value
        End Set
    End Property

    Public Property eGF As Single()
        Get
            ' The getter returns the live array, not a copy, so writing an element through it
            ' changes this record directly.
            Return m_eGF
        End Get
        Set(value As Single())
            If value Is Nothing Then Throw New ArgumentNullException("value")
            ' Only a two-element array is accepted. For example, passing New Single(2) {}, which
            ' has three elements, throws ArgumentOutOfRangeException. A valid array is copied
            ' element by element into the existing one.
            If Me.m_eGF.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(value, Me.m_eGF, value.Length)
        End Set
    End Property

    Public Property koord As echtkoord
        Get
            Return m_koord
        End Get
        Set(value As echtkoord)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            ' The caller's object itself is stored, not a copy, so later changes made through that
            ' reference show up in this record.
            m_koord = value
        End Set
    End Property

#Region " ITransformable "
    Private Const s_Version As Integer = 1

    Public ReadOnly Property Version As Integer Implements ITransformable.Version
        Get
            Return s_Version
        End Get
    End Property

    Public Sub Deserialize(transformation As Byte()) Implements ITransformable.Deserialize
        Dim oStream As New Telbetra.Framework.IO.ArchiveStream(transformation)

        Try
            ' The read order must match the write order in Serialize exactly. Reordering either
            ' list alone shifts every following field onto the wrong bytes.
            Utility.Deserialize(oStream, Me.lage)
            Utility.Deserialize(oStream, Me.was)
            Utility.Deserialize(oStream, Me.typ)
            Utility.Deserialize(oStream, Me.kurs)
            Utility.Deserialize(oStream, Me.ptr)
            Utility.Deserialize(oStream, Me.iWas)
            Utility.Deserialize(oStream, Me.iNr)
            Utility.Deserialize(oStream, Me.bOfwGr180)
            Utility.Deserialize(oStream, Me.abzug)
            Utility.Deserialize(oStream, Me.breite)
            Utility.Deserialize(oStream, Me.falz)
            Utility.Deserialize(oStream, Me.zapfen)
            Utility.Deserialize(oStream, Me.eGF)
            Utility.Deserialize(oStream, Me.koord)
        Finally
            ' The stream is flushed and closed whether or not a read fails; a failure still
            ' propagates to the caller.
            oStream.Flush() : oStream.Close()
        End Try
    End Sub
#End Region

#Region " Clone "
    Public Function Clone() As BerechSeite Implements ISimpleCloneable(Of BerechSeite).Clone
        ' Starting from the parameterless constructor gives the copy its own two-element eGF array
        ' and its own echtkoord before any values are copied over.
        Dim oRetVal As New BerechSeite

        oRetVal.lage = Me.lage
        oRetVal.was = Me.was
        oRetVal.typ = Me.typ
        oRetVal.kurs = Me.kurs
        oRetVal.ptr = Me.ptr
        oRetVal.iWas = Me.iWas
        oRetVal.iNr = Me.iNr
        oRetVal.bOfwGr180 = Me.bOfwGr180
        oRetVal.abzug = Me.abzug
        oRetVal.breite = Me.breite
        oRetVal.falz = Me.falz
        oRetVal.zapfen = Me.zapfen
        ' The elements are copied into the new instance's own array rather than handing over this
        ' array, so later element writes on one record do not reach the other.
        Array.Copy(Me.eGF, oRetVal.eGF, Me.eGF.Length)
        ' The constructor's echtkoord is replaced with koord.Clone instead of Me.koord, so the
        ' copy does not take this record's koord reference.
        oRetVal.koord = Me.koord.Clone

        Return oRetVal
    End Function
#End Region

#Region " SizeOf "
    ''' <summary>
    ''' SizeOf feeds the initial ArchiveStream size in Serialize, so each term here must correspond
    ''' to one write there.
    ''' </summary>
    Public Function SizeOf() As Integer Implements ITransformable.SizeOf
        '--- determine size of serialized stream
        Return 0 + Utility.SizeOf(Me.lage) _
                 + Utility.SizeOf(Me.was) _
                 + Utility.SizeOf(Me.typ) _
                 + Utility.SizeOf(Me.kurs) _
                 + Utility.SizeOf(Me.ptr) _
                 + Utility.SizeOf(Me.iWas) _
                 + Utility.SizeOf(Me.iNr) _
                 + Utility.SizeOf(Me.bOfwGr180) _
                 + Utility.SizeOf(Me.abzug) _
                 + Utility.SizeOf(Me.breite) _
                 + Utility.SizeOf(Me.falz) _
                 + Utility.SizeOf(Me.zapfen) _
                 + Utility.SizeOf(Me.eGF) _
                 + Utility.SizeOf(Me.koord)
    End Function

    Public Function Serialize() As Byte() Implements ITransformable.Serialize
        Dim oStream As New Telbetra.Framework.IO.ArchiveStream(Me.SizeOf) : Dim aRetVal As Byte() = Nothing

        Try
            oStream.WriteBytes(Utility.Serialize(Me.lage))
            oStream.WriteBytes(Utility.Serialize(Me.was))
            oStream.WriteBytes(Utility.Serialize(Me.typ))
            oStream.WriteBytes(Utility.Serialize(Me.kurs))
            oStream.WriteBytes(Utility.Serialize(Me.ptr))
            oStream.WriteBytes(Utility.Serialize(Me.iWas))
            oStream.WriteBytes(Utility.Serialize(Me.iNr))
            oStream.WriteBytes(Utility.Serialize(Me.bOfwGr180))
            oStream.WriteBytes(Utility.Serialize(Me.abzug))
            oStream.WriteBytes(Utility.Serialize(Me.breite))
            oStream.WriteBytes(Utility.Serialize(Me.falz))
            oStream.WriteBytes(Utility.Serialize(Me.zapfen))
            oStream.WriteBytes(Utility.Serialize(Me.eGF))
            oStream.WriteBytes(Utility.Serialize(Me.koord))

            ' ToArray runs before the Finally closes the stream. If a write throws, the method
            ' exits with that exception and the initial Nothing is not returned.
            aRetVal = oStream.ToArray
        Finally
            oStream.Flush() : oStream.Close()
        End Try

        Return aRetVal
    End Function
#End Region
End Class
End Namespace
