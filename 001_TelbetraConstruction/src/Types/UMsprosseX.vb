' Holds one record of 23 fields and converts it to and from a byte array. The fields range from
' the single Byte kz through Byte2, Byte4, Byte5X and Byte11X values and fixed-size one-, two- and
' three-dimensional arrays, to the nested ezlage and tPos records. Serialize, Deserialize and
' SizeOf each walk the same 23 fields in the same order, and Clone copies them in that order too.
' Adding, removing or reordering a field means changing all four methods together, or stored byte
' arrays will be read into the wrong fields. The parameterless constructor prepares the ten array
' fields, and the byte-array constructor runs it before reading.
Imports Telbetra.Construction.Gateways
Imports Telbetra.Framework
Imports Telbetra.Framework.IO

Namespace Types
<Serializable()>
Public NotInheritable Class UMsprosseX
    Implements ISimpleCloneable(Of UMsprosseX)
    Implements ITransformable

#Region "Version"
    Private Const s_Version As Integer = 1
    Public ReadOnly Property Version As Integer Implements ITransformable.Version
        Get
            Return s_Version
        End Get
    End Property
#End Region

#Region "Construktors"
    Public Sub New()
        ' Array declarations allocate only slots. Each of the ten array fields is passed to
        ' Utility.Initialize here, while the scalar fields get their instances from their own
        ' declarations.
        Utility.Initialize(anzahl)
        Utility.Initialize(variante)
        Utility.Initialize(breite)
        Utility.Initialize(profnr)
        Utility.Initialize(eckvb)
        Utility.Initialize(mass)
        Utility.Initialize(tPos)
        Utility.Initialize(iSitz)
        Utility.Initialize(sEckvb)
        Utility.Initialize(iFarbNr)
    End Sub
    ''' <summary>
    ''' Field declarations still run before this body, so the scalar fields exist. This constructor
    ''' runs New() for the array elements and relies on Deserialize for every field.
    ''' </summary>
    Public Sub New(transformation() As Byte)
        Me.New()
        Deserialize(transformation)
    End Sub
#End Region

#Region "Properties"
    ''' <summary>
    ''' A plain Byte, so its setter needs no null check and Clone copies it by value.
    ''' </summary>
    Private m_kz As Byte
    ''' <summary>
    ''' reserviert für Untergliederung
    ''' </summary>
    Public Property kz As Byte
        Get
            Return m_kz
        End Get
        Set(ByVal value As Byte)
            m_kz = value
        End Set
    End Property


    Private m_typeingabe As New Byte2
    ''' <summary>
    ''' 1=Bessel mit Eingabe der Endmaße§§
    ''' 2=Bessel mit Eingabe Variante und Einzellänge
    ''' 3=Einzellänge mit Anzahl und Breite
    ''' 4=Bessel mit Eingabe Anzahl und Breite als eine Position
    ''' </summary>
    Public Property typeingabe As Byte2
        Get
            Return m_typeingabe
        End Get
        Set(ByVal value As Byte2)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            ' The setter keeps the caller's instance. That is why Clone clones each field before assigning it.
            m_typeingabe = value
        End Set
    End Property

    ''' <summary>
    ''' Upper bound 1 gives two entries. The same bound applies to variante, breite, profnr, tPos,
    ''' iSitz and iFarbNr.
    ''' </summary>
    Private m_anzahl(1) As Byte2
    Public Property anzahl As Byte2()
        Get
            Return m_anzahl
        End Get
        Set(ByVal value As Byte2())
            If value Is Nothing Then Throw New ArgumentNullException("value")
            ' Only an array of the current length is accepted. Its elements are copied into the
            ' existing array, so the field keeps its own array object and its fixed size.
            If Not (m_anzahl.Length = value.Length) Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(value, m_anzahl, value.Length)
        End Set
    End Property

    Private m_variante(1) As Byte2
    ''' <summary>
    ''' 1 Element der Art: 01 06 04 02 => heißt 6=Variante + 4*2 Einzellängen
    ''' </summary>
    Public Property variante As Byte2()
        Get
            Return m_variante
        End Get
        Set(ByVal value As Byte2())
            If value Is Nothing Then Throw New ArgumentNullException("value")
            If Not (m_variante.Length = value.Length) Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(value, m_variante, value.Length)
        End Set
    End Property

    Private m_breite(1) As Byte4
    Public Property breite As Byte4()
        Get
            Return m_breite
        End Get
        Set(ByVal value As Byte4())
            If value Is Nothing Then Throw New ArgumentNullException("value")
            If Not (m_breite.Length = value.Length) Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(value, m_breite, value.Length)
        End Set
    End Property

    Private m_profnr(1) As Byte11X
    Public Property profnr As Byte11X()
        Get
            Return m_profnr
        End Get
        Set(ByVal value As Byte11X())
            If value Is Nothing Then Throw New ArgumentNullException("value")
            If Not (m_profnr.Length = value.Length) Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(value, m_profnr, value.Length)
        End Set
    End Property

    ''' <summary>
    ''' Bounds (1, 1) make a 2 by 2 array of four elements in total.
    ''' </summary>
    Private m_eckvb(1, 1) As Byte2
    Public Property eckvb As Byte2 (,)
        Get
            Return m_eckvb
        End Get
        Set(ByVal value As Byte2 (,))
            If value Is Nothing Then Throw New ArgumentNullException("value")
            ' Length counts all elements, so any two-dimensional array of four elements passes,
            ' for example a 4 by 1 array. Array.Copy then fills m_eckvb in row-major order: (0,0),
            ' (0,1), (1,0), (1,1).
            If Not (m_eckvb.Length = value.Length) Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(value, m_eckvb, value.Length)
        End Set
    End Property

    Private m_mitfeld As New Byte5X
    Public Property mitfeld As Byte5X
        Get
            Return m_mitfeld
        End Get
        Set(ByVal value As Byte5X)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_mitfeld = value
        End Set
    End Property

    ''' <summary>
    ''' Upper bound 2 gives three entries, indices 0 to 2.
    ''' </summary>
    Private m_mass(2) As Byte5X
    ''' <summary>
    ''' 1=senkr. lit, 2=waagr. lit, 3= Diag.lit
    ''' </summary>
    Public Property mass As Byte5X()
        Get
            Return m_mass
        End Get
        Set(ByVal value As Byte5X())
            If value Is Nothing Then Throw New ArgumentNullException("value")
            If Not (m_mass.Length = value.Length) Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(value, m_mass, value.Length)
        End Set
    End Property

    Private m_segmanz As New Byte2
    Public Property segmanz As Byte2
        Get
            Return m_segmanz
        End Get
        Set(ByVal value As Byte2)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_segmanz = value
        End Set
    End Property

    Private m_segmbreite As New Byte5X
    Public Property segmbreite As Byte5X
        Get
            Return m_segmbreite
        End Get
        Set(ByVal value As Byte5X)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_segmbreite = value
        End Set
    End Property

    ''' <summary>
    ''' Created at declaration, so a new instance has a nested ezlage ready before Deserialize or
    ''' Clone touches it.
    ''' </summary>
    Private m_ezlage As New UMsprosseneinzellageX
    Public Property ezlage As UMsprosseneinzellageX
        Get
            Return m_ezlage
        End Get
        Set(ByVal value As UMsprosseneinzellageX)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_ezlage = value
        End Set
    End Property

    Private m_feld As New Byte5X
    ''' <summary>
    ''' inneres kassettenfeld
    ''' </summary>
    Public Property feld As Byte5X
        Get
            Return m_feld
        End Get
        Set(ByVal value As Byte5X)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_feld = value
        End Set
    End Property

    Private m_flgid As New Byte2
    Public Property flgid As Byte2
        Get
            Return m_flgid
        End Get
        Set(ByVal value As Byte2)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_flgid = value
        End Set
    End Property

    Private m_iEcke1Nr As New Byte2
    Public Property iEcke1Nr As Byte2
        Get
            Return m_iEcke1Nr
        End Get
        Set(ByVal value As Byte2)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_iEcke1Nr = value
        End Set
    End Property

    Private m_iEcke2Nr As New Byte2
    Public Property iEcke2Nr As Byte2
        Get
            Return m_iEcke2Nr
        End Get
        Set(ByVal value As Byte2)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_iEcke2Nr = value
        End Set
    End Property

    Private m_iSeite1Nr As New Byte2
    Public Property iSeite1Nr As Byte2
        Get
            Return m_iSeite1Nr
        End Get
        Set(ByVal value As Byte2)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_iSeite1Nr = value
        End Set
    End Property

    Private m_iSeite2Nr As New Byte2
    Public Property iSeite2Nr As Byte2
        Get
            Return m_iSeite2Nr
        End Get
        Set(ByVal value As Byte2)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_iSeite2Nr = value
        End Set
    End Property

    Private m_iVonseiteNr As New Byte2
    Public Property iVonseiteNr As Byte2
        Get
            Return m_iVonseiteNr
        End Get
        Set(ByVal value As Byte2)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_iVonseiteNr = value
        End Set
    End Property

    ''' <summary>
    ''' Two nested position records. Like the other arrays, their slots are prepared by the
    ''' parameterless constructor.
    ''' </summary>
    Private m_tPos(1) As UMsprosseEinzelPositionX
    Public Property tPos As UMsprosseEinzelPositionX()
        Get
            Return m_tPos
        End Get
        Set(ByVal value As UMsprosseEinzelPositionX())
            If value Is Nothing Then Throw New ArgumentNullException("value")
            If Not (m_tPos.Length = value.Length) Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(value, m_tPos, value.Length)
        End Set
    End Property

    Private m_iSitz(1) As Byte2
    Public Property iSitz As Byte2()
        Get
            Return m_iSitz
        End Get
        Set(ByVal value As Byte2())
            If value Is Nothing Then Throw New ArgumentNullException("value")
            If Not (m_iSitz.Length = value.Length) Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(value, m_iSitz, value.Length)
        End Set
    End Property

    ''' <summary>
    ''' Bounds (1, 1, 2) give 2 × 2 × 3 = 12 elements. The setter checks only that total, as it does
    ''' for eckvb.
    ''' </summary>
    Private m_sEckvb(1, 1, 2) As Byte2
    Public Property sEckvb As Byte2 (,,)
        Get
            Return m_sEckvb
        End Get
        Set(ByVal value As Byte2 (,,))
            If value Is Nothing Then Throw New ArgumentNullException("value")
            ' A three-dimensional array with the same 12 elements in a different shape, such as 3
            ' × 2 × 2, passes this check and is copied in row-major order.
            If Not (m_sEckvb.Length = value.Length) Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(value, m_sEckvb, value.Length)
        End Set
    End Property

    Private m_iFarbNr(1) As Byte2
    Public Property iFarbNr As Byte2()
        Get
            Return m_iFarbNr
        End Get
        Set(ByVal value As Byte2())
            If value Is Nothing Then Throw New ArgumentNullException("value")
            If Not (m_iFarbNr.Length = value.Length) Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(value, m_iFarbNr, value.Length)
        End Set
    End Property
#End Region

#Region "IDeserializable"
    ''' <summary>
    ''' Fields are read in exactly the order Serialize writes them. A difference between the two
    ''' lists would hand every later field bytes that belong to another.
    ''' </summary>
    Public Sub Deserialize(transformation() As Byte) Implements ITransformable.Deserialize
        Dim output As New ArchiveStream(transformation)
        Try
            Utility.Deserialize (output, kz)
            Utility.Deserialize (output, typeingabe)
            Utility.Deserialize (output, anzahl)
            Utility.Deserialize (output, variante)
            Utility.Deserialize (output, breite)
            Utility.Deserialize (output, profnr)
            Utility.Deserialize (output, eckvb)
            Utility.Deserialize (output, mitfeld)
            Utility.Deserialize (output, mass)
            Utility.Deserialize (output, segmanz)
            Utility.Deserialize (output, segmbreite)
            Utility.Deserialize (output, ezlage)
            Utility.Deserialize (output, feld)
            Utility.Deserialize (output, flgid)
            Utility.Deserialize (output, iEcke1Nr)
            Utility.Deserialize (output, iEcke2Nr)
            Utility.Deserialize (output, iSeite1Nr)
            Utility.Deserialize (output, iSeite2Nr)
            Utility.Deserialize (output, iVonseiteNr)
            Utility.Deserialize (output, tPos)
            Utility.Deserialize (output, iSitz)
            Utility.Deserialize (output, sEckvb)
            Utility.Deserialize (output, iFarbNr)
        Finally
            ' Flush and Close run in Finally, so the stream is released even when a field fails to
            ' read; the exception still reaches the caller.
            output.Flush()
            output.Close()
        End Try
    End Sub
#End Region

#Region "ISimpleCloneable(Of UMsprosseX)"
    ''' <summary>
    ''' Builds a fresh instance, whose constructor has already prepared the arrays, and then fills
    ''' it field by field. Scalar objects go through their own Clone, arrays go through
    ''' Utility.Clone into the new instance's arrays, and kz is copied by value.
    ''' </summary>
    Public Function Clone() As UMsprosseX Implements ISimpleCloneable(Of UMsprosseX).Clone
        Dim output As New UMsprosseX
        output.kz = kz
        output.typeingabe = typeingabe.Clone()
        ' The destination is the new instance's own array, reached through its getter. The array
        ' setter would only copy element references, so this path is used instead.
        Utility.Clone (anzahl, output.anzahl)
        Utility.Clone (variante, output.variante)
        Utility.Clone (breite, output.breite)
        Utility.Clone (profnr, output.profnr)
        Utility.Clone (eckvb, output.eckvb)
        output.mitfeld = mitfeld.Clone()
        Utility.Clone (mass, output.mass)
        output.segmanz = segmanz.Clone()
        output.segmbreite = segmbreite.Clone()
        ' ezlage is a nested record; cloning it keeps the copy's sub-record independent of this
        ' one.
        output.ezlage = ezlage.Clone()
        output.feld = feld.Clone()
        output.flgid = flgid.Clone()
        output.iEcke1Nr = iEcke1Nr.Clone()
        output.iEcke2Nr = iEcke2Nr.Clone()
        output.iSeite1Nr = iSeite1Nr.Clone()
        output.iSeite2Nr = iSeite2Nr.Clone()
        output.iVonseiteNr = iVonseiteNr.Clone()
        Utility.Clone (tPos, output.tPos)
        Utility.Clone (iSitz, output.iSitz)
        Utility.Clone (sEckvb, output.sEckvb)
        Utility.Clone (iFarbNr, output.iFarbNr)
        Return output
    End Function
#End Region

#Region "ISizeable"
    ''' <summary>
    ''' Sums the byte size of each field in serialization order. Serialize uses the total as the
    ''' initial capacity of its stream, so a field written there but left out here would make the
    ''' capacity too small.
    ''' </summary>
    Public Function SizeOf() As Integer Implements ITransformable.SizeOf
        Dim output As Integer = 0

        output += Utility.SizeOf (kz)
        output += Utility.SizeOf (typeingabe)
        output += Utility.SizeOf(anzahl)
        output += Utility.SizeOf(variante)
        output += Utility.SizeOf(breite)
        output += Utility.SizeOf(profnr)
        output += Utility.SizeOf(eckvb)
        output += Utility.SizeOf (mitfeld)
        output += Utility.SizeOf(mass)
        output += Utility.SizeOf (segmanz)
        output += Utility.SizeOf (segmbreite)
        output += Utility.SizeOf (ezlage)
        output += Utility.SizeOf (feld)
        output += Utility.SizeOf (flgid)
        output += Utility.SizeOf (iEcke1Nr)
        output += Utility.SizeOf (iEcke2Nr)
        output += Utility.SizeOf (iSeite1Nr)
        output += Utility.SizeOf (iSeite2Nr)
        output += Utility.SizeOf (iVonseiteNr)
        output += Utility.SizeOf(tPos)
        output += Utility.SizeOf(iSitz)
        output += Utility.SizeOf(sEckvb)
        output += Utility.SizeOf(iFarbNr)
        Return output
    End Function
#End Region

#Region "ISerializable"
    Public Function Serialize() As Byte() Implements ITransformable.Serialize
        ' The capacity comes from SizeOf, computed once before any field is written.
        Dim output As New ArchiveStream(SizeOf())
        Dim result() As Byte = Nothing

        Try
            output.WriteBytes (Utility.Serialize (kz))
            output.WriteBytes (Utility.Serialize (typeingabe))
            output.WriteBytes(Utility.Serialize(anzahl))
            output.WriteBytes(Utility.Serialize(variante))
            output.WriteBytes(Utility.Serialize(breite))
            output.WriteBytes(Utility.Serialize(profnr))
            output.WriteBytes(Utility.Serialize(eckvb))
            output.WriteBytes (Utility.Serialize (mitfeld))
            output.WriteBytes(Utility.Serialize(mass))
            output.WriteBytes (Utility.Serialize (segmanz))
            output.WriteBytes (Utility.Serialize (segmbreite))
            output.WriteBytes (Utility.Serialize (ezlage))
            output.WriteBytes (Utility.Serialize (feld))
            output.WriteBytes (Utility.Serialize (flgid))
            output.WriteBytes (Utility.Serialize (iEcke1Nr))
            output.WriteBytes (Utility.Serialize (iEcke2Nr))
            output.WriteBytes (Utility.Serialize (iSeite1Nr))
            output.WriteBytes (Utility.Serialize (iSeite2Nr))
            output.WriteBytes (Utility.Serialize (iVonseiteNr))
            output.WriteBytes(Utility.Serialize(tPos))
            output.WriteBytes(Utility.Serialize(iSitz))
            output.WriteBytes(Utility.Serialize(sEckvb))
            output.WriteBytes(Utility.Serialize(iFarbNr))

            ' ToArray is called inside Try, so the bytes are captured before Finally closes the
            ' stream.
            result = output.ToArray()
        Finally
            output.Flush()
            output.Close()
        End Try
        Return result
    End Function
#End Region

End Class
End Namespace
