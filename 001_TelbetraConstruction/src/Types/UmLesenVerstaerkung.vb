' Three sealed record classes hold fixed-width fields of the Byte-N types and convert them to and
' from a flat byte array. Serialize creates an ArchiveStream sized by SizeOf, writes each field's
' Utility.Serialize bytes in declaration order and returns ToArray. Deserialize reads the fields
' back in the same order, and the byte-array constructors simply run it. Scalar setters reject
' Nothing and keep the given object, while array setters copy into fixed storage of an unchanged
' length. Clone builds a new instance whose fields are cloned, so the copy and the source share no
' field objects.
Imports Telbetra.Framework.Arrays
Imports Telbetra.Framework.Transformations


Namespace Types
''' <summary>
''' Record made of a key, two 9 by 10 grids and a 16-slot trailing array. Because the grids and the
''' array are filled by Utility.Initialize in the parameterless constructor, every other constructor
''' and Clone start from that constructor.
''' </summary>
Public NotInheritable Class UmLesenVerstaerkungKasten
    Implements ISimpleCloneable(Of UmLesenVerstaerkungKasten), ITransformable

    ''' <summary>
    ''' Reported only through the Version property; Serialize does not write it into the byte image,
    ''' so the bytes alone do not show which version produced them.
    ''' </summary>
    Private Const s_Version As Integer = 1

    ''' <summary>
    ''' Fresh arrays of reference elements start out holding Nothing, so each array field goes
    ''' through Utility.Initialize here, before Serialize, SizeOf or Clone touch its elements. The
    ''' key needs no such step, because its declaration already creates it.
    ''' </summary>
    Public Sub New()
        Utility.Initialize(sLaengeBis)
        Utility.Initialize(sProfNr)
        Utility.Initialize(sFrei)
    End Sub

    ''' <summary>
    ''' Me.New must run first so the arrays are initialized before Deserialize reads into them; a
    ''' bad or short byte array surfaces as whatever exception Deserialize raises.
    ''' </summary>
    Public Sub New(ByVal transformation() As Byte)
        Me.New()
        Deserialize(transformation)
    End Sub

    ''' <summary>
    ''' The setter keeps the given object itself, not a copy, so a caller that changes it afterwards
    ''' also changes this record; Clone avoids this by passing sSchluessel.Clone().
    ''' </summary>
    Public Property sSchluessel() As Byte24
        Get
            Return m_sSchluessel
        End Get
        Set(value As Byte24)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sSchluessel = value
        End Set
    End Property
    Private m_sSchluessel As New Byte24

    ''' <summary>
    ''' The getter hands out the internal array, so element writes through it change this record
    ''' directly. The setter never replaces the array: it checks only the total element count and
    ''' copies element references into the existing storage. For example, a 10 by 9 array also has
    ''' 90 elements, passes the check and is copied in row-major order, while a 9 by 9 array of 81
    ''' elements throws ArgumentOutOfRangeException.
    ''' </summary>
    Public Property sLaengeBis() As Byte5(,)
        Get
            Return m_sLaengeBis
        End Get
        Set(value As Byte5(,))
            If value Is Nothing Then Throw New ArgumentNullException("value")
            If (m_sLaengeBis.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(value, m_sLaengeBis, value.Length)
        End Set
    End Property
    ''' <summary>
    ''' VB bounds are inclusive, so (8, 9) gives 9 rows by 10 columns, which is 90 elements.
    ''' </summary>
    Private m_sLaengeBis(8, 9) As Byte5

    Public Property sProfNr() As Byte11(,)
        Get
            Return m_sProfNr
        End Get
        Set(value As Byte11(,))
            If value Is Nothing Then Throw New ArgumentNullException("value")
            If (m_sProfNr.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(value, m_sProfNr, value.Length)
        End Set
    End Property
    ''' <summary>
    ''' Same 9 by 10 shape as m_sLaengeBis, so both grids hold 90 elements and accept only
    ''' 90-element replacements.
    ''' </summary>
    Private m_sProfNr(8, 9) As Byte11

    ''' <summary>
    ''' Same rules as the grid setters: Nothing is rejected, the length must equal 16, and element
    ''' references are copied into the existing array.
    ''' </summary>
    Public Property sFrei() As Byte1()
        Get
            Return m_sFrei
        End Get
        Set(value() As Byte1)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            If (m_sFrei.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(value, m_sFrei, value.Length)
        End Set
    End Property
    ''' <summary>
    ''' Upper bound 15 means 16 elements.
    ''' </summary>
    Private m_sFrei(15) As Byte1

    Public ReadOnly Property Version As Integer Implements ITransformable.Version
        Get
            Return s_Version
        End Get
    End Property


    ''' <summary>
    ''' The read order must match Serialize exactly, because the stream carries no field tags; if a
    ''' field is added, removed or moved in one method without the other, every later field is read
    ''' from the wrong offset.
    ''' </summary>
    Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
        Dim stream As New Framework.IO.ArchiveStream(transformation)

        Try
            Utility.Deserialize(stream, sSchluessel)
            Utility.Deserialize(stream, sLaengeBis)
            Utility.Deserialize(stream, sProfNr)
            Utility.Deserialize(stream, sFrei)
        Finally
            ' Runs from the Finally block, so the stream is flushed and closed even when a read
            ' throws part way, and some fields may already hold new values at that point.
            stream.Flush()
            stream.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Starting from New gives the result its own initialized arrays, which Utility.Clone then
    ''' fills from this record's arrays, so the grids are not shared.
    ''' </summary>
    Public Function Clone() As UmLesenVerstaerkungKasten Implements ISimpleCloneable(Of UmLesenVerstaerkungKasten).Clone
        Dim result As New UmLesenVerstaerkungKasten
        ' Clone is needed here because the sSchluessel setter stores the reference it receives;
        ' assigning sSchluessel directly would make both records point at one key object.
        result.sSchluessel = sSchluessel.Clone()
        Utility.Clone(sLaengeBis, result.sLaengeBis)
        Utility.Clone(sProfNr, result.sProfNr)
        ' The sFrei elements go through Utility.Clone like the grids above, so the clone does not
        ' share them with this record.
        Utility.Clone(sFrei, result.sFrei)

        Return result
    End Function

    ''' <summary>
    ''' The sum covers exactly the four fields that Serialize writes, so it can serve as the
    ''' stream's initial size; a field added to Serialize must be added here too.
    ''' </summary>
    Public Function SizeOf() As Integer Implements ITransformable.SizeOf
        Return 0 + Utility.SizeOf(sSchluessel) + Utility.SizeOf(sLaengeBis) + Utility.SizeOf(sProfNr) + Utility.SizeOf(sFrei)
    End Function

    ''' <summary>
    ''' Writes the four fields in the same order that Deserialize reads them, and that order is the
    ''' byte layout of this record.
    ''' </summary>
    Public Function Serialize() As Byte() Implements ITransformable.Serialize
        Dim stream As New Framework.IO.ArchiveStream(SizeOf())
        Dim result() As Byte = Nothing

        Try
            stream.WriteBytes(Utility.Serialize(sSchluessel))
            stream.WriteBytes(Utility.Serialize(sLaengeBis))
            stream.WriteBytes(Utility.Serialize(sProfNr))
            stream.WriteBytes(Utility.Serialize(sFrei))
            ' Taken inside the Try after the last write, so a failing write leaves result as
            ' Nothing, but the exception still propagates after the Finally block runs.
            result = stream.ToArray()
        Finally
            stream.Flush()
            stream.Close()
        End Try

        Return result
    End Function

End Class

''' <summary>
''' Record of sixteen scalar fields. No field is an array, and each is created by its own
''' declaration, so no initialization step is needed.
''' </summary>
Public NotInheritable Class UmLesenVerstaerkungsProfil
    Implements ISimpleCloneable(Of UmLesenVerstaerkungsProfil), ITransformable

    Private Const s_Version As Integer = 1

    ''' <summary>
    ''' Nothing to do, because every field is already created by its declaration initializer.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Works without Me.New because no field needs extra setup; Deserialize then reads all sixteen
    ''' fields in order.
    ''' </summary>
    Public Sub New(ByVal transformation() As Byte)
        Deserialize(transformation)
    End Sub

    Public Property sSchluessel() As Byte24
        Get
            Return m_sSchluessel
        End Get
        Set(value As Byte24)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sSchluessel = value
        End Set
    End Property
    Private m_sSchluessel As New Byte24

    Public Property sBez() As Byte30
        Get
            Return m_sBez
        End Get
        Set(value As Byte30)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sBez = value
        End Set
    End Property
    Private m_sBez As New Byte30

    Public Property sLieferant() As Byte15
        Get
            Return m_sLieferant
        End Get
        Set(value As Byte15)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sLieferant = value
        End Set
    End Property
    Private m_sLieferant As New Byte15

    Public Property sSkizzeBereich() As Byte2S
        Get
            Return m_sSkizzeBereich
        End Get
        Set(value As Byte2S)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sSkizzeBereich = value
        End Set
    End Property
    Private m_sSkizzeBereich As New Byte2S

    Public Property sSkizze() As Byte8S
        Get
            Return m_sSkizze
        End Get
        Set(value As Byte8S)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sSkizze = value
        End Set
    End Property
    Private m_sSkizze As New Byte8S

    Public Property sBreite() As Byte5
        Get
            Return m_sBreite
        End Get
        Set(value As Byte5)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sBreite = value
        End Set
    End Property
    Private m_sBreite As New Byte5

    Public Property sDicke() As Byte5
        Get
            Return m_sDicke
        End Get
        Set(value As Byte5)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sDicke = value
        End Set
    End Property
    Private m_sDicke As New Byte5

    Public Property sSchnittMenge() As Byte5
        Get
            Return m_sSchnittMenge
        End Get
        Set(value As Byte5)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sSchnittMenge = value
        End Set
    End Property
    Private m_sSchnittMenge As New Byte5

    Public Property sAusfuehrNr() As Byte3
        Get
            Return m_sAusfuehrNr
        End Get
        Set(value As Byte3)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sAusfuehrNr = value
        End Set
    End Property
    Private m_sAusfuehrNr As New Byte3

    Public Property sNrErweiterung() As Byte10
        Get
            Return m_sNrErweiterung
        End Get
        Set(value As Byte10)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sNrErweiterung = value
        End Set
    End Property
    Private m_sNrErweiterung As New Byte10

    Public Property sPreis() As Byte12
        Get
            Return m_sPreis
        End Get
        Set(value As Byte12)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sPreis = value
        End Set
    End Property
    Private m_sPreis As New Byte12

    Public Property sRabattstufe() As Byte2S
        Get
            Return m_sRabattstufe
        End Get
        Set(value As Byte2S)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sRabattstufe = value
        End Set
    End Property
    Private m_sRabattstufe As New Byte2S

    Public Property sStange() As Byte5
        Get
            Return m_sStange
        End Get
        Set(value As Byte5)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sStange = value
        End Set
    End Property
    Private m_sStange As New Byte5

    Public Property sVerschnitt() As Byte5
        Get
            Return m_sVerschnitt
        End Get
        Set(value As Byte5)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sVerschnitt = value
        End Set
    End Property
    Private m_sVerschnitt As New Byte5

    Public Property sDoppelschnitt() As Byte2S
        Get
            Return m_sDoppelschnitt
        End Get
        Set(value As Byte2S)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sDoppelschnitt = value
        End Set
    End Property
    Private m_sDoppelschnitt As New Byte2S

    Public Property sBestellNr() As Byte100
        Get
            Return m_sBestellNr
        End Get
        Set(value As Byte100)
            m_sBestellNr = value
        End Set
    End Property
    Private m_sBestellNr As New Byte100

    Public ReadOnly Property Version As Integer Implements ITransformable.Version
        Get
            Return s_Version
        End Get
    End Property


    ''' <summary>
    ''' Sixteen reads in exactly the order of Serialize; sBestellNr is last, so a short input
    ''' affects it first.
    ''' </summary>
    Public Sub Deserialize(transformation() As Byte) Implements ITransformable.Deserialize
        Dim stream As New Framework.IO.ArchiveStream(transformation)

        Try
            Utility.Deserialize(stream, sSchluessel)
            Utility.Deserialize(stream, sBez)
            Utility.Deserialize(stream, sLieferant)
            Utility.Deserialize(stream, sSkizzeBereich)
            Utility.Deserialize(stream, sSkizze)
            Utility.Deserialize(stream, sBreite)
            Utility.Deserialize(stream, sDicke)
            Utility.Deserialize(stream, sSchnittMenge)
            Utility.Deserialize(stream, sAusfuehrNr)
            Utility.Deserialize(stream, sNrErweiterung)
            Utility.Deserialize(stream, sPreis)
            Utility.Deserialize(stream, sRabattstufe)
            Utility.Deserialize(stream, sStange)
            Utility.Deserialize(stream, sVerschnitt)
            Utility.Deserialize(stream, sDoppelschnitt)
            Utility.Deserialize(stream, sBestellNr)
        Finally
            stream.Flush()
            stream.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Each initializer entry goes through the matching property setter with a fresh Clone, so the
    ''' new record shares none of the sixteen field objects with this one.
    ''' </summary>
    Public Function Clone() As UmLesenVerstaerkungsProfil Implements ISimpleCloneable(Of UmLesenVerstaerkungsProfil).Clone
        Return New UmLesenVerstaerkungsProfil With {
            .sSchluessel = sSchluessel.Clone(),
            .sBez = sBez.Clone(),
            .sLieferant = sLieferant.Clone(),
            .sSkizzeBereich = sSkizzeBereich.Clone(),
            .sSkizze = sSkizze.Clone(),
            .sBreite = sBreite.Clone(),
            .sDicke = sDicke.Clone(),
            .sSchnittMenge = sSchnittMenge.Clone(),
            .sAusfuehrNr = sAusfuehrNr.Clone(),
            .sNrErweiterung = sNrErweiterung.Clone(),
            .sPreis = sPreis.Clone(),
            .sRabattstufe = sRabattstufe.Clone(),
            .sStange = sStange.Clone(),
            .sVerschnitt = sVerschnitt.Clone(),
            .sDoppelschnitt = sDoppelschnitt.Clone(),
            .sBestellNr = sBestellNr.Clone()
        }
    End Function

    ''' <summary>
    ''' Adds the sizes of the same sixteen fields that Serialize writes, and Serialize uses it for
    ''' the stream's initial size.
    ''' </summary>
    Public Function SizeOf() As Integer Implements ITransformable.SizeOf
        Return 0 + Utility.SizeOf(sSchluessel) + Utility.SizeOf(sBez) + Utility.SizeOf(sLieferant) + Utility.SizeOf(sSkizzeBereich) + Utility.SizeOf(sSkizze) + Utility.SizeOf(sBreite) + Utility.SizeOf(sDicke) + Utility.SizeOf(sSchnittMenge) + Utility.SizeOf(sAusfuehrNr) + Utility.SizeOf(sNrErweiterung) + Utility.SizeOf(sPreis) + Utility.SizeOf(sRabattstufe) + Utility.SizeOf(sStange) + Utility.SizeOf(sVerschnitt) + Utility.SizeOf(sDoppelschnitt) + Utility.SizeOf(sBestellNr)
    End Function

    ''' <summary>
    ''' Field order here defines the byte layout and must stay aligned with Deserialize and SizeOf.
    ''' </summary>
    Public Function Serialize() As Byte() Implements ITransformable.Serialize
        Dim stream As New Framework.IO.ArchiveStream(SizeOf())
        Dim result() As Byte = Nothing

        Try
            stream.WriteBytes(Utility.Serialize(sSchluessel))
            stream.WriteBytes(Utility.Serialize(sBez))
            stream.WriteBytes(Utility.Serialize(sLieferant))
            stream.WriteBytes(Utility.Serialize(sSkizzeBereich))
            stream.WriteBytes(Utility.Serialize(sSkizze))
            stream.WriteBytes(Utility.Serialize(sBreite))
            stream.WriteBytes(Utility.Serialize(sDicke))
            stream.WriteBytes(Utility.Serialize(sSchnittMenge))
            stream.WriteBytes(Utility.Serialize(sAusfuehrNr))
            stream.WriteBytes(Utility.Serialize(sNrErweiterung))
            stream.WriteBytes(Utility.Serialize(sPreis))
            stream.WriteBytes(Utility.Serialize(sRabattstufe))
            stream.WriteBytes(Utility.Serialize(sStange))
            stream.WriteBytes(Utility.Serialize(sVerschnitt))
            stream.WriteBytes(Utility.Serialize(sDoppelschnitt))
            stream.WriteBytes(Utility.Serialize(sBestellNr))
            result = stream.ToArray()
        Finally
            stream.Flush()
            stream.Close()
        End Try

        Return result
    End Function

End Class

''' <summary>
''' Record of eleven scalar fields followed by three 15-slot arrays and a 3-slot trailing array. The
''' arrays are set up in the parameterless constructor, which Clone and the byte constructor depend
''' on.
''' </summary>
Public NotInheritable Class UmLesenZusatzProfil
    Implements ISimpleCloneable(Of UmLesenZusatzProfil), ITransformable

    Private Const s_Version As Integer = 1

    ''' <summary>
    ''' Prepares all four array fields through Utility.Initialize, because their elements start as
    ''' Nothing; the scalar fields are already created by their declarations.
    ''' </summary>
    Public Sub New()
        Utility.Initialize(sZeitFormel)
        Utility.Initialize(sZeit)
        Utility.Initialize(sPlatz)
        Utility.Initialize(sFrei)
    End Sub

    ''' <summary>
    ''' Me.New runs first so the four arrays are initialized before Deserialize reads into them.
    ''' </summary>
    Public Sub New(ByVal transformation() As Byte)
        Me.New()
        Deserialize(transformation)
    End Sub

    Public Property sSchluessel() As Byte24
        Get
            Return m_sSchluessel
        End Get
        Set(value As Byte24)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sSchluessel = value
        End Set
    End Property
    Private m_sSchluessel As New Byte24

    Public Property sBez() As Byte30
        Get
            Return m_sBez
        End Get
        Set(value As Byte30)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sBez = value
        End Set
    End Property
    Private m_sBez As New Byte30

    Public Property sLieferant() As Byte15
        Get
            Return m_sLieferant
        End Get
        Set(value As Byte15)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sLieferant = value
        End Set
    End Property
    Private m_sLieferant As New Byte15

    Public Property sSkizzeBereich() As Byte2S
        Get
            Return m_sSkizzeBereich
        End Get
        Set(value As Byte2S)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sSkizzeBereich = value
        End Set
    End Property
    Private m_sSkizzeBereich As New Byte2S

    Public Property sSkizze() As Byte8S
        Get
            Return m_sSkizze
        End Get
        Set(value As Byte8S)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sSkizze = value
        End Set
    End Property
    Private m_sSkizze As New Byte8S

    Public Property sEinheit() As Byte4S
        Get
            Return m_sEinheit
        End Get
        Set(value As Byte4S)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sEinheit = value
        End Set
    End Property
    Private m_sEinheit As New Byte4S

    Public Property sKzEinheit() As Byte2S
        Get
            Return m_sKzEinheit
        End Get
        Set(value As Byte2S)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sKzEinheit = value
        End Set
    End Property
    Private m_sKzEinheit As New Byte2S

    Public Property sFarbKz() As Byte2S
        Get
            Return m_sFarbKz
        End Get
        Set(value As Byte2S)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sFarbKz = value
        End Set
    End Property
    Private m_sFarbKz As New Byte2S

    Public Property sSchnittMenge() As Byte5
        Get
            Return m_sSchnittMenge
        End Get
        Set(value As Byte5)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sSchnittMenge = value
        End Set
    End Property
    Private m_sSchnittMenge As New Byte5

    Public Property sBreite() As Byte5
        Get
            Return m_sBreite
        End Get
        Set(value As Byte5)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sBreite = value
        End Set
    End Property
    Private m_sBreite As New Byte5

    Public Property sDicke() As Byte5
        Get
            Return m_sDicke
        End Get
        Set(value As Byte5)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sDicke = value
        End Set
    End Property
    Private m_sDicke As New Byte5

    ''' <summary>
    ''' Returns the internal array, so element changes made through it affect this record; the
    ''' setter keeps the array and copies element references into it only when the length is exactly
    ''' 15.
    ''' </summary>
    Public Property sZeitFormel() As Byte30()
        Get
            Return m_sZeitFormel
        End Get
        Set(value() As Byte30)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            If m_sZeitFormel.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(value, m_sZeitFormel, value.Length)
        End Set
    End Property
    ''' <summary>
    ''' Upper bound 14 means 15 elements; sZeit and sPlatz are declared with the same bound, so all
    ''' three arrays have 15 slots.
    ''' </summary>
    Private m_sZeitFormel(14) As Byte30

    Public Property sZeit() As Byte4S()
        Get
            Return m_sZeit
        End Get
        Set(value() As Byte4S)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            If m_sZeit.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(value, m_sZeit, value.Length)
        End Set
    End Property
    Private m_sZeit(14) As Byte4S

    ''' <summary>
    ''' Same fixed-length copy rule: a 15-element array is copied in, and any other length throws
    ''' ArgumentOutOfRangeException.
    ''' </summary>
    Public Property sPlatz() As Byte3()
        Get
            Return m_sPlatz
        End Get
        Set(value() As Byte3)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            If m_sPlatz.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(value, m_sPlatz, value.Length)
        End Set
    End Property
    Private m_sPlatz(14) As Byte3

    Public Property sFrei() As Byte1()
        Get
            Return m_sFrei
        End Get
        Set(value() As Byte1)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            If (m_sFrei.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(value, m_sFrei, value.Length)
        End Set
    End Property
    ''' <summary>
    ''' Upper bound 2 means 3 elements, so the setter accepts only a 3-element array.
    ''' </summary>
    Private m_sFrei(2) As Byte1

    Public ReadOnly Property Version As Integer Implements ITransformable.Version
        Get
            Return s_Version
        End Get
    End Property

    ''' <summary>
    ''' The eleven scalar fields are read before the four arrays, which is the same order Serialize
    ''' writes them in; any change to the order must be made in both methods.
    ''' </summary>
    Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
        Dim stream As New Framework.IO.ArchiveStream(transformation)

        Try
            Utility.Deserialize(stream, sSchluessel)
            Utility.Deserialize(stream, sBez)
            Utility.Deserialize(stream, sLieferant)
            Utility.Deserialize(stream, sSkizzeBereich)
            Utility.Deserialize(stream, sSkizze)
            Utility.Deserialize(stream, sEinheit)
            Utility.Deserialize(stream, sKzEinheit)
            Utility.Deserialize(stream, sFarbKz)
            Utility.Deserialize(stream, sSchnittMenge)
            Utility.Deserialize(stream, sBreite)
            Utility.Deserialize(stream, sDicke)
            Utility.Deserialize(stream, sZeitFormel)
            Utility.Deserialize(stream, sZeit)
            Utility.Deserialize(stream, sPlatz)
            Utility.Deserialize(stream, sFrei)
        Finally
            stream.Flush()
            stream.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Scalar fields get element clones through their setters, and the arrays are filled in place
    ''' by Utility.Clone into the result's own initialized arrays.
    ''' </summary>
    Public Function Clone() As UmLesenZusatzProfil Implements ISimpleCloneable(Of UmLesenZusatzProfil).Clone
        Dim result As New UmLesenZusatzProfil

        result.sSchluessel = sSchluessel.Clone()
        result.sBez = sBez.Clone()
        result.sLieferant = sLieferant.Clone()
        result.sSkizzeBereich = sSkizzeBereich.Clone()
        result.sSkizze = sSkizze.Clone()
        result.sEinheit = sEinheit.Clone()
        result.sKzEinheit = sKzEinheit.Clone()
        result.sFarbKz = sFarbKz.Clone()
        result.sSchnittMenge = sSchnittMenge.Clone()
        result.sBreite = sBreite.Clone()
        result.sDicke = sDicke.Clone()
        Utility.Clone(sZeitFormel, result.sZeitFormel)
        Utility.Clone(sZeit, result.sZeit)
        Utility.Clone(sPlatz, result.sPlatz)
        ' The sFrei elements are cloned like the three arrays above, so the clone does not share
        ' them with this record.
        Utility.Clone(sFrei, result.sFrei)

        Return result
    End Function

    ''' <summary>
    ''' Covers the same fifteen fields as Serialize, and Serialize uses the total as its stream's
    ''' initial size.
    ''' </summary>
    Public Function SizeOf() As Integer Implements ITransformable.SizeOf
        Return 0 + Utility.SizeOf(sSchluessel) + Utility.SizeOf(sBez) + Utility.SizeOf(sLieferant) + Utility.SizeOf(sSkizzeBereich) + Utility.SizeOf(sSkizze) + Utility.SizeOf(sEinheit) + Utility.SizeOf(sKzEinheit) + Utility.SizeOf(sFarbKz) + Utility.SizeOf(sSchnittMenge) + Utility.SizeOf(sBreite) + Utility.SizeOf(sDicke) + Utility.SizeOf(sZeitFormel) + Utility.SizeOf(sZeit) + Utility.SizeOf(sPlatz) + Utility.SizeOf(sFrei)
    End Function

    ''' <summary>
    ''' The fifteen writes follow the declaration order used by Deserialize; if a write throws, the
    ''' Finally block still closes the stream and the exception propagates.
    ''' </summary>
    Public Function Serialize() As Byte() Implements ITransformable.Serialize
        Dim stream As New Framework.IO.ArchiveStream(SizeOf())
        Dim result() As Byte = Nothing

        Try
            stream.WriteBytes(Utility.Serialize(sSchluessel))
            stream.WriteBytes(Utility.Serialize(sBez))
            stream.WriteBytes(Utility.Serialize(sLieferant))
            stream.WriteBytes(Utility.Serialize(sSkizzeBereich))
            stream.WriteBytes(Utility.Serialize(sSkizze))
            stream.WriteBytes(Utility.Serialize(sEinheit))
            stream.WriteBytes(Utility.Serialize(sKzEinheit))
            stream.WriteBytes(Utility.Serialize(sFarbKz))
            stream.WriteBytes(Utility.Serialize(sSchnittMenge))
            stream.WriteBytes(Utility.Serialize(sBreite))
            stream.WriteBytes(Utility.Serialize(sDicke))
            stream.WriteBytes(Utility.Serialize(sZeitFormel))
            stream.WriteBytes(Utility.Serialize(sZeit))
            stream.WriteBytes(Utility.Serialize(sPlatz))
            stream.WriteBytes(Utility.Serialize(sFrei))
            result = stream.ToArray()
        Finally
            stream.Flush()
            stream.Close()
        End Try

        Return result
    End Function

End Class
End Namespace
