' Holds one fixed-layout record of 50 fields and converts it to and from a flat byte array.
' Serialize creates an ArchiveStream with the capacity reported by SizeOf and appends the
' Utility.Serialize bytes of each field. Deserialize wraps a given byte array in an ArchiveStream
' and lets Utility.Deserialize fill each field in turn. Deserialize, SizeOf and Serialize list the
' same fields in the same order, and that order is the byte layout, so adding, removing or moving
' a field means editing all three together. Clone builds a fresh instance and copies every field
' into it.
#Region "Imports"

Imports Telbetra.Construction.Types
Imports Telbetra.Framework.IO
Imports System.IO

#End Region

Namespace Types

  ''' <summary>
  ''' Sealed record type with two contracts: ISimpleCloneable supplies the typed Clone, and
  ''' ITransformable supplies Version, SizeOf, Serialize and Deserialize. Setters replace scalar
  ''' fields by reference. The 25 array fields are allocated at their declared lengths, and their
  ''' setters and Clone only copy elements into them. A reference taken from an array getter
  ''' therefore keeps pointing at the array this record uses.
  ''' </summary>
  Public NotInheritable Class UmLesenRolladenSystem
    Implements ISimpleCloneable(Of UmLesenRolladenSystem)
    Implements ITransformable

#Region "Fields"

    ''' <summary>
    ''' Scalar fields are created by their New initializers, which run for both constructors, so
    ''' none starts as Nothing. Setters of the multi-byte types keep it that way by rejecting
    ''' Nothing.
    ''' </summary>
    Private m_sSchluessel As New Byte24
    Private m_sBez As New Byte30
    ''' <summary>
    ''' VB array bounds are upper indices, so (12) gives 13 elements, indices 0 to 12. That length
    ''' is fixed for the object's lifetime: the setter refuses arrays of any other length, and
    ''' SizeOf and the byte layout both depend on it.
    ''' </summary>
    Private m_sFrei1(12) As Byte1

    ''' <summary>
    ''' Price-table group. These five fields are read, written and sized one after another in this
    ''' order. The trailing m_sPreisdatenRest(25) holds 26 elements.
    ''' </summary>
    Private m_sPreistabellenArt As New Byte3
    Private m_sPreistabellenNr As New Byte8S
    Private m_sPreisfindungsNr As New Byte2S
    Private m_sPreistabellenBezug As New Byte1
    Private m_sPreisdatenRest(25) As Byte1

    ''' <summary>
    ''' Byte1 fields have setters without a Nothing check, and Clone copies them by plain
    ''' assignment. The wider types are cloned instead.
    ''' </summary>
    Private m_sMassbezugKasten As New Byte1
    Private m_sKastenPanzerTeilungKp As New Byte1
    Private m_sProfilObenVerstaerkenAb As New Byte5    'BLOB - sLenge1[5]
    Private m_sBermodusFuehr As New Byte1

    ''' <summary>
    ''' Each sketch array is declared (1) and so holds two elements. The four sketch arrays and the
    ''' 14-element m_sFrei2 lie back to back in the serialized layout.
    ''' </summary>
    Private m_sSkizzeKasten(1) As Byte1 'BLOB - Skizzennummer
    Private m_sSkizzePanzer(1) As Byte1
    Private m_sSkizzeBedienKasten(1) As Byte1
    Private m_sSkizzeBedienRahmen(1) As Byte1
    Private m_sFrei2(13) As Byte1

    ''' <summary>
    ''' Five Byte5 values follow, each with a setter that rejects Nothing and a Clone call in Clone,
    ''' and then one Byte1.
    ''' </summary>
    Private m_sPanzerLuft As New Byte5                 'BLOB - sLenge1[5]
    Private m_sMinLichte As New Byte5                  'BLOB - sLenge1[5]
    Private m_sMinSichtbreite As New Byte5             'BLOB - sLenge1[5]
    Private m_sPanzerZugabe As New Byte5               'BLOB - sLenge1[5]
    Private m_sVerstaerkungskuerzung As New Byte5      'BLOB - sLenge1[5]
    Private m_sMaterialArtLeiste As New Byte1

    ''' <summary>
    ''' Single Byte11 and Byte20 values. The Pf and Kp groups below repeat these four kinds as
    ''' two-element arrays, and each group ends with one Byte1.
    ''' </summary>
    Private m_sFuehrleiste As New Byte11        '(Materialnummer)
    Private m_sZusatzleiste As New Byte11       '(Materialnummer)
    Private m_sAufsatzleiste As New Byte11      '(Materialnummer)
    Private m_sZubehoer As New Byte20           '(Matchcode)

    ''' <summary>
    ''' Each of these arrays has two elements. Byte11 and Byte20 are reference types, as their
    ''' setters' Is Nothing checks show, so copying these arrays element by element shares the
    ''' element objects unless they are cloned.
    ''' </summary>
    Private m_sFuehrleistePf(1) As Byte11    '(Matchcode)
    Private m_sZusatzleistePf(1) As Byte11
    Private m_sAufsatzleistePf(1) As Byte11
    Private m_sZubehoerPf(1) As Byte20
    Private m_sSitzEinzelleistePf As New Byte1

    ''' <summary>
    ''' Same shape as the Pf group: four two-element arrays followed by one Byte1. Deserialize,
    ''' Serialize and SizeOf handle it in that position.
    ''' </summary>
    Private m_sFuehrleisteKp(1) As Byte11    '(Matchcode)
    Private m_sZusatzleisteKp(1) As Byte11
    Private m_sAufsatzleisteKp(1) As Byte11
    Private m_sZubehoerKp(1) As Byte20
    Private m_sSitzEinzelleisteKp As New Byte1

    ''' <summary>
    ''' Three Da flags and a 14-element spare area close the first block. Clone copies the flags by
    ''' plain assignment.
    ''' </summary>
    Private m_sKastensystemDa As New Byte1
    Private m_sPanzersystemDa As New Byte1
    Private m_sBediensystemDa As New Byte1
    Private m_sFrei3(13) As Byte1

    'BEGIN UMLESEN_ALT - ROLLADEN SYSTEM_DATEI (Profilnummern)
    Private m_sKastenSystem(4) As Byte11
    ''' <summary>
    ''' Together with m_sKastenSystem above, the box and armour groups each hold five Byte11 entries
    ''' and five Byte1 entries (indices 0 to 4), followed by 10 spare elements.
    ''' </summary>
    Private m_sKastensystemKz(4) As Byte1
    Private m_sFrei4(9) As Byte1
    Private m_sPanzerSystem(4) As Byte11
    Private m_sPanzersystemKz(4) As Byte1
    Private m_sFrei5(9) As Byte1

    ''' <summary>
    ''' The operating-system group repeats the pattern with 15 entries each (indices 0 to 14) and 50
    ''' spare elements (indices 0 to 49). It is the last block in the layout.
    ''' </summary>
    Private m_sBediensystem(14) As Byte11
    Private m_sBediensystemKz(14) As Byte1
    Private m_sFrei6(49) As Byte1
    'END UMLESEN_ALT

    Private Const s_Version As Integer = 1

#End Region

#Region "Constructors"

    ''' <summary>
    ''' Parameterless constructor, used for new records and by Clone. Field initializers have
    ''' already allocated every array at its declared length and created every scalar.
    ''' </summary>
    Public Sub New()
      MyBase.New()

      ' Utility.Initialize is called once for each of the 25 array fields. Scalar fields rely only
      ' on their initializers. A new array field needs its own call here to be set up like the
      ' others.
      Utility.Initialize(sFrei1)
      Utility.Initialize(sPreisdatenRest)
      Utility.Initialize(sSkizzeKasten)
      Utility.Initialize(sSkizzePanzer)
      Utility.Initialize(sSkizzeBedienKasten)
      Utility.Initialize(sSkizzeBedienRahmen)
      Utility.Initialize(sFrei2)
      Utility.Initialize(sFuehrleistePf)
      Utility.Initialize(sZusatzleistePf)
      Utility.Initialize(sAufsatzleistePf)
      Utility.Initialize(sZubehoerPf)
      Utility.Initialize(sFuehrleisteKp)
      Utility.Initialize(sZusatzleisteKp)
      Utility.Initialize(sAufsatzleisteKp)
      Utility.Initialize(sZubehoerKp)
      Utility.Initialize(sFrei3)

      ' The legacy system arrays are initialized in the same order as they are declared and
      ' serialized.
      Utility.Initialize(sKastenSystem)
      Utility.Initialize(sKastensystemKz)
      Utility.Initialize(sFrei4)
      Utility.Initialize(sPanzerSystem)
      Utility.Initialize(sPanzersystemKz)
      Utility.Initialize(sFrei5)

      Utility.Initialize(sBediensystem)
      Utility.Initialize(sBediensystemKz)
      Utility.Initialize(sFrei6)
    End Sub

    ''' <summary>
    ''' Initialisiert eine Instanz mit den übergebenen Daten.
    ''' </summary>
    ''' <param name="transformation">Array mit den Daten (nicht Nothing).</param>
    Public Sub New(ByVal transformation As Byte())
      ' The field initializers run right after this base call, so every scalar and every
      ' fixed-length array exists before Deserialize runs.
      MyBase.New()

      ' Unlike the parameterless constructor, this one does not call Utility.Initialize. Field
      ' contents come solely from the buffer through Deserialize, which receives it unchanged.
      Deserialize(transformation)
    End Sub

#End Region

#Region "Properties"

    ''' <summary>
    ''' Setters of reference-type scalars store the passed object itself, not a copy, so the caller
    ''' and this record share it afterwards. Clone avoids this sharing by passing in Clone results.
    ''' </summary>
    Public Property sSchluessel() As Byte24
      Get
        Return m_sSchluessel
      End Get
      Set(ByVal value As Byte24)
        ' Refusing Nothing ensures that SizeOf, Serialize and Clone, which use the field without a
        ' check, always find an object.
        If value Is Nothing Then Throw New ArgumentNullException("value")

        m_sSchluessel = value
      End Set
    End Property

    ''' <summary>
    ''' Same pattern as sSchluessel: the value must not be Nothing and is stored by reference.
    ''' </summary>
    Public Property sBez() As Byte30
      Get
        Return m_sBez
      End Get
      Set(ByVal value As Byte30)
        If value Is Nothing Then Throw New ArgumentNullException("value")

        m_sBez = value
      End Set
    End Property

    ''' <summary>
    ''' The getter returns the live internal array. Writing an element through it changes this
    ''' record without going through the setter's checks.
    ''' </summary>
    Public Property sFrei1() As Byte1()
      Get
        Return m_sFrei1
      End Get
      Set(ByVal value As Byte1())
        ' The null check comes before the length check, so Nothing yields ArgumentNullException
        ' rather than a failed Length access.
        If value Is Nothing Then Throw New ArgumentNullException("value")
        ' Keeps the 13-element size. Passing a 12-element array throws ArgumentOutOfRangeException
        ' and leaves the field untouched.
        If m_sFrei1.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")

        ' Copies into the existing array instead of swapping the reference, so the array object
        ' keeps its identity and the caller's array stays separate from it.
        Array.Copy(value, m_sFrei1, value.Length)
      End Set
    End Property

    ''' <summary>
    ''' Reference-type setter: rejects Nothing and keeps the caller's object itself.
    ''' </summary>
    Public Property sPreistabellenArt() As Byte3
      Get
        Return m_sPreistabellenArt
      End Get
      Set(ByVal value As Byte3)
        If value Is Nothing Then Throw New ArgumentNullException("value")

        m_sPreistabellenArt = value
      End Set
    End Property

    Public Property sPreistabellenNr() As Byte8S
      Get
        Return m_sPreistabellenNr
      End Get
      Set(ByVal value As Byte8S)
        If value Is Nothing Then Throw New ArgumentNullException("value")

        m_sPreistabellenNr = value
      End Set
    End Property

    Public Property sPreisfindungsNr() As Byte2S
      Get
        Return m_sPreisfindungsNr
      End Get
      Set(ByVal value As Byte2S)
        If value Is Nothing Then Throw New ArgumentNullException("value")

        m_sPreisfindungsNr = value
      End Set
    End Property

    ''' <summary>
    ''' Byte1 setters accept any value without a Nothing check, unlike the wider-typed properties.
    ''' </summary>
    Public Property sPreistabellenBezug() As Byte1
      Get
        Return m_sPreistabellenBezug
      End Get
      Set(ByVal value As Byte1)
        m_sPreistabellenBezug = value
      End Set
    End Property

    ''' <summary>
    ''' Exactly 26 elements are accepted, matching the (25) declaration. Any other length throws
    ''' before anything is copied.
    ''' </summary>
    Public Property sPreisdatenRest() As Byte1()
      Get
        Return m_sPreisdatenRest
      End Get
      Set(ByVal value As Byte1())
        If value Is Nothing Then Throw New ArgumentNullException("value")
        If m_sPreisdatenRest.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")

        Array.Copy(value, m_sPreisdatenRest, value.Length)
      End Set
    End Property

    ''' <summary>
    ''' Plain Byte1 property. It is copied by assignment in Clone and placed between
    ''' m_sPreisdatenRest and m_sKastenPanzerTeilungKp in the layout.
    ''' </summary>
    Public Property sMassbezugKasten() As Byte1
      Get
        Return m_sMassbezugKasten
      End Get
      Set(ByVal value As Byte1)
        m_sMassbezugKasten = value
      End Set
    End Property

    Public Property sKastenPanzerTeilungKp() As Byte1
      Get
        Return m_sKastenPanzerTeilungKp
      End Get
      Set(ByVal value As Byte1)
        m_sKastenPanzerTeilungKp = value
      End Set
    End Property

    ''' <summary>
    ''' Byte5 setter: rejects Nothing and stores the reference. Clone passes in a cloned value.
    ''' </summary>
    Public Property sProfilObenVerstaerkenAb() As Byte5
      Get
        Return m_sProfilObenVerstaerkenAb
      End Get
      Set(ByVal value As Byte5)
        If value Is Nothing Then Throw New ArgumentNullException("value")

        m_sProfilObenVerstaerkenAb = value
      End Set
    End Property

    Public Property sBermodusFuehr() As Byte1
      Get
        Return m_sBermodusFuehr
      End Get
      Set(ByVal value As Byte1)
        m_sBermodusFuehr = value
      End Set
    End Property

    ''' <summary>
    ''' Each sketch setter requires exactly two elements, matching the (1) declaration. A
    ''' one-element or three-element array throws ArgumentOutOfRangeException.
    ''' </summary>
    Public Property sSkizzeKasten() As Byte1()
      Get
        Return m_sSkizzeKasten
      End Get
      Set(ByVal value As Byte1())
        If value Is Nothing Then Throw New ArgumentNullException("value")
        If m_sSkizzeKasten.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")

        Array.Copy(value, m_sSkizzeKasten, value.Length)
      End Set
    End Property

    Public Property sSkizzePanzer() As Byte1()
      Get
        Return m_sSkizzePanzer
      End Get
      Set(ByVal value As Byte1())
        If value Is Nothing Then Throw New ArgumentNullException("value")
        If m_sSkizzePanzer.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")

        Array.Copy(value, m_sSkizzePanzer, value.Length)
      End Set
    End Property

    Public Property sSkizzeBedienKasten() As Byte1()
      Get
        Return m_sSkizzeBedienKasten
      End Get
      Set(ByVal value As Byte1())
        If value Is Nothing Then Throw New ArgumentNullException("value")
        If m_sSkizzeBedienKasten.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")

        Array.Copy(value, m_sSkizzeBedienKasten, value.Length)
      End Set
    End Property

    Public Property sSkizzeBedienRahmen() As Byte1()
      Get
        Return m_sSkizzeBedienRahmen
      End Get
      Set(ByVal value As Byte1())
        If value Is Nothing Then Throw New ArgumentNullException("value")
        If m_sSkizzeBedienRahmen.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")

        Array.Copy(value, m_sSkizzeBedienRahmen, value.Length)
      End Set
    End Property

    Public Property sFrei2() As Byte1()
      Get
        Return m_sFrei2
      End Get
      Set(ByVal value As Byte1())
        If value Is Nothing Then Throw New ArgumentNullException("value")
        If m_sFrei2.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")

        Array.Copy(value, m_sFrei2, value.Length)
      End Set
    End Property

    ''' <summary>
    ''' The five Byte5 properties from here on share one pattern: Nothing is rejected, the reference
    ''' is stored, and Clone supplies a separate copy.
    ''' </summary>
    Public Property sPanzerLuft() As Byte5
      Get
        Return m_sPanzerLuft
      End Get
      Set(ByVal value As Byte5)
        If value Is Nothing Then Throw New ArgumentNullException("value")

        m_sPanzerLuft = value
      End Set
    End Property

    Public Property sMinLichte() As Byte5
      Get
        Return m_sMinLichte
      End Get
      Set(ByVal value As Byte5)
        If value Is Nothing Then Throw New ArgumentNullException("value")

        m_sMinLichte = value
      End Set
    End Property

    Public Property sMinSichtbreite() As Byte5
      Get
        Return m_sMinSichtbreite
      End Get
      Set(ByVal value As Byte5)
        If value Is Nothing Then Throw New ArgumentNullException("value")

        m_sMinSichtbreite = value
      End Set
    End Property

    Public Property sPanzerZugabe() As Byte5
      Get
        Return m_sPanzerZugabe
      End Get
      Set(ByVal value As Byte5)
        If value Is Nothing Then Throw New ArgumentNullException("value")

        m_sPanzerZugabe = value
      End Set
    End Property

    Public Property sVerstaerkungskuerzung() As Byte5
      Get
        Return m_sVerstaerkungskuerzung
      End Get
      Set(ByVal value As Byte5)
        If value Is Nothing Then Throw New ArgumentNullException("value")

        m_sVerstaerkungskuerzung = value
      End Set
    End Property

    Public Property sMaterialArtLeiste() As Byte1
      Get
        Return m_sMaterialArtLeiste
      End Get
      Set(ByVal value As Byte1)
        m_sMaterialArtLeiste = value
      End Set
    End Property

    ''' <summary>
    ''' Byte11 scalar setter. The Is Nothing check here is what marks Byte11 as a reference type,
    ''' which matters for the array copies further down.
    ''' </summary>
    Public Property sFuehrleiste() As Byte11
      Get
        Return m_sFuehrleiste
      End Get
      Set(ByVal value As Byte11)
        If value Is Nothing Then Throw New ArgumentNullException("value")

        m_sFuehrleiste = value
      End Set
    End Property

    Public Property sZusatzleiste() As Byte11
      Get
        Return m_sZusatzleiste
      End Get
      Set(ByVal value As Byte11)
        If value Is Nothing Then Throw New ArgumentNullException("value")

        m_sZusatzleiste = value
      End Set
    End Property

    Public Property sAufsatzleiste() As Byte11
      Get
        Return m_sAufsatzleiste
      End Get
      Set(ByVal value As Byte11)
        If value Is Nothing Then Throw New ArgumentNullException("value")

        m_sAufsatzleiste = value
      End Set
    End Property

    Public Property sZubehoer() As Byte20
      Get
        Return m_sZubehoer
      End Get
      Set(ByVal value As Byte20)
        If value Is Nothing Then Throw New ArgumentNullException("value")

        m_sZubehoer = value
      End Set
    End Property

    ''' <summary>
    ''' Array.Copy of a Byte11 array copies element references, so after this setter the record and
    ''' the caller share the element objects. Clone uses Utility.Clone instead to keep its copy
    ''' separate.
    ''' </summary>
    Public Property sFuehrleistePf() As Byte11()
      Get
        Return m_sFuehrleistePf
      End Get
      Set(ByVal value As Byte11())
        If value Is Nothing Then Throw New ArgumentNullException("value")
        If m_sFuehrleistePf.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")

        Array.Copy(value, m_sFuehrleistePf, value.Length)
      End Set
    End Property

    Public Property sZusatzleistePf() As Byte11()
      Get
        Return m_sZusatzleistePf
      End Get
      Set(ByVal value As Byte11())
        If value Is Nothing Then Throw New ArgumentNullException("value")
        If m_sZusatzleistePf.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")

        Array.Copy(value, m_sZusatzleistePf, value.Length)
      End Set
    End Property

    Public Property sAufsatzleistePf() As Byte11()
      Get
        Return m_sAufsatzleistePf
      End Get
      Set(ByVal value As Byte11())
        If value Is Nothing Then Throw New ArgumentNullException("value")
        If m_sAufsatzleistePf.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")

        Array.Copy(value, m_sAufsatzleistePf, value.Length)
      End Set
    End Property

    ''' <summary>
    ''' Same rule for Byte20 elements: the array must have two entries, and its elements are taken
    ''' over as references.
    ''' </summary>
    Public Property sZubehoerPf() As Byte20()
      Get
        Return m_sZubehoerPf
      End Get
      Set(ByVal value As Byte20())
        If value Is Nothing Then Throw New ArgumentNullException("value")
        If m_sZubehoerPf.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")

        Array.Copy(value, m_sZubehoerPf, value.Length)
      End Set
    End Property

    ''' <summary>
    ''' Single Byte1 that ends the Pf group in the layout; it is assigned directly in Clone.
    ''' </summary>
    Public Property sSitzEinzelleistePf() As Byte1
      Get
        Return m_sSitzEinzelleistePf
      End Get
      Set(ByVal value As Byte1)
        m_sSitzEinzelleistePf = value
      End Set
    End Property

    ''' <summary>
    ''' Kp counterpart of sFuehrleistePf with the same two-element length rule and the same sharing
    ''' of element references.
    ''' </summary>
    Public Property sFuehrleisteKp() As Byte11()
      Get
        Return m_sFuehrleisteKp
      End Get
      Set(ByVal value As Byte11())
        If value Is Nothing Then Throw New ArgumentNullException("value")
        If m_sFuehrleisteKp.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")

        Array.Copy(value, m_sFuehrleisteKp, value.Length)
      End Set
    End Property

    Public Property sZusatzleisteKp() As Byte11()
      Get
        Return m_sZusatzleisteKp
      End Get
      Set(ByVal value As Byte11())
        If value Is Nothing Then Throw New ArgumentNullException("value")
        If m_sZusatzleisteKp.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")

        Array.Copy(value, m_sZusatzleisteKp, value.Length)
      End Set
    End Property

    Public Property sAufsatzleisteKp() As Byte11()
      Get
        Return m_sAufsatzleisteKp
      End Get
      Set(ByVal value As Byte11())
        If value Is Nothing Then Throw New ArgumentNullException("value")
        If m_sAufsatzleisteKp.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")

        Array.Copy(value, m_sAufsatzleisteKp, value.Length)
      End Set
    End Property

    Public Property sZubehoerKp() As Byte20()
      Get
        Return m_sZubehoerKp
      End Get
      Set(ByVal value As Byte20())
        If value Is Nothing Then Throw New ArgumentNullException("value")
        If m_sZubehoerKp.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")

        Array.Copy(value, m_sZubehoerKp, value.Length)
      End Set
    End Property

    Public Property sSitzEinzelleisteKp() As Byte1
      Get
        Return m_sSitzEinzelleisteKp
      End Get
      Set(ByVal value As Byte1)
        m_sSitzEinzelleisteKp = value
      End Set
    End Property

    ''' <summary>
    ''' The three Da flags have no checks; any Byte1 value is stored and later serialized as given.
    ''' </summary>
    Public Property sKastensystemDa() As Byte1
      Get
        Return m_sKastensystemDa
      End Get
      Set(ByVal value As Byte1)
        m_sKastensystemDa = value
      End Set
    End Property

    Public Property sPanzersystemDa() As Byte1
      Get
        Return m_sPanzersystemDa
      End Get
      Set(ByVal value As Byte1)
        m_sPanzersystemDa = value
      End Set
    End Property

    Public Property sBediensystemDa() As Byte1
      Get
        Return m_sBediensystemDa
      End Get
      Set(ByVal value As Byte1)
        m_sBediensystemDa = value
      End Set
    End Property

    ''' <summary>
    ''' The setter admits only a 14-element array, matching the (13) declaration.
    ''' </summary>
    Public Property sFrei3() As Byte1()
      Get
        Return m_sFrei3
      End Get
      Set(ByVal value As Byte1())
        If value Is Nothing Then Throw New ArgumentNullException("value")
        If m_sFrei3.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")

        Array.Copy(value, m_sFrei3, value.Length)
      End Set
    End Property

    'BEGIN UMLESEN_ALT - ROLLADEN SYSTEM_DATEI (Profilnummern)
    Public Property sKastenSystem() As Byte11()
      Get
        Return m_sKastenSystem
      End Get
      Set(ByVal value As Byte11())
        If value Is Nothing Then Throw New ArgumentNullException("value")
        If m_sKastenSystem.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")

        Array.Copy(value, m_sKastenSystem, value.Length)
      End Set
    End Property

    ''' <summary>
    ''' Five Byte1 entries alongside the five Byte11 entries of sKastenSystem. Both setters enforce
    ''' their own length of five independently.
    ''' </summary>
    Public Property sKastensystemKz() As Byte1()
      Get
        Return m_sKastensystemKz
      End Get
      Set(ByVal value As Byte1())
        If value Is Nothing Then Throw New ArgumentNullException("value")
        If m_sKastensystemKz.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")

        Array.Copy(value, m_sKastensystemKz, value.Length)
      End Set
    End Property

    ''' <summary>
    ''' Ten spare elements, indices 0 to 9. The length rule applies here as well.
    ''' </summary>
    Public Property sFrei4() As Byte1()
      Get
        Return m_sFrei4
      End Get
      Set(ByVal value As Byte1())
        If value Is Nothing Then Throw New ArgumentNullException("value")
        If m_sFrei4.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")

        Array.Copy(value, m_sFrei4, value.Length)
      End Set
    End Property

    Public Property sPanzerSystem() As Byte11()
      Get
        Return m_sPanzerSystem
      End Get
      Set(ByVal value As Byte11())
        If value Is Nothing Then Throw New ArgumentNullException("value")
        If m_sPanzerSystem.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")

        Array.Copy(value, m_sPanzerSystem, value.Length)
      End Set
    End Property

    Public Property sPanzersystemKz() As Byte1()
      Get
        Return m_sPanzersystemKz
      End Get
      Set(ByVal value As Byte1())
        If value Is Nothing Then Throw New ArgumentNullException("value")
        If m_sPanzersystemKz.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")

        Array.Copy(value, m_sPanzersystemKz, value.Length)
      End Set
    End Property

    Public Property sFrei5() As Byte1()
      Get
        Return m_sFrei5
      End Get
      Set(ByVal value As Byte1())
        If value Is Nothing Then Throw New ArgumentNullException("value")
        If m_sFrei5.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")

        Array.Copy(value, m_sFrei5, value.Length)
      End Set
    End Property

    ''' <summary>
    ''' Fifteen Byte11 entries, indices 0 to 14. Element references are shared after this setter, as
    ''' with the other Byte11 arrays.
    ''' </summary>
    Public Property sBediensystem() As Byte11()
      Get
        Return m_sBediensystem
      End Get
      Set(ByVal value As Byte11())
        If value Is Nothing Then Throw New ArgumentNullException("value")
        If m_sBediensystem.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")

        Array.Copy(value, m_sBediensystem, value.Length)
      End Set
    End Property

    Public Property sBediensystemKz() As Byte1()
      Get
        Return m_sBediensystemKz
      End Get
      Set(ByVal value As Byte1())
        If value Is Nothing Then Throw New ArgumentNullException("value")
        If m_sBediensystemKz.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")

        Array.Copy(value, m_sBediensystemKz, value.Length)
      End Set
    End Property

    ''' <summary>
    ''' Fifty spare elements, indices 0 to 49. This is the last field Serialize writes.
    ''' </summary>
    Public Property sFrei6() As Byte1()
      Get
        Return m_sFrei6
      End Get
      Set(ByVal value As Byte1())
        If value Is Nothing Then Throw New ArgumentNullException("value")
        If m_sFrei6.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")

        Array.Copy(value, m_sFrei6, value.Length)
      End Set
    End Property
    'END UMLESEN_ALT

    ''' <summary>
    ''' Versionsnummer der Implementierung
    ''' </summary>
    ''' <value>Versionsnummer</value>
    ''' <remarks>Neue Versionsnummern bei inkompatiblen Änderungen müssen sicherstellen, daß sich die Rückgabewerte der Funktion SizeOf unterscheiden.</remarks>
    Public ReadOnly Property Version() As Integer Implements ITransformable.Version
      Get
        ' Returns the constant 1. Serialize does not write it into the byte array, so the stored
        ' bytes carry no version marker of their own.
        Return s_Version
      End Get
    End Property

#End Region

#Region "ITransformable Implementation"

    ''' <summary>
    ''' Befüllung der Instanz-Attribute über ein Array durchführen.
    ''' </summary>
    ''' <param name="transformation">Array aus dem die Daten entnommen werden sollen (nicht null).</param>
    ''' <remarks>
    ''' Die im Array enthaltenen Daten sind dabei vorher aus einer Instanz der gleichen Klasse mittels 
    ''' <see cref="Serialize" /> ermittelt worden. Neue Versionsnummern bei inkompatiblen Änderungen müssen sicherstellen, 
    ''' daß sich die Rückgabewerte der Funktion <see cref="SizeOf" /> unterscheiden. Auf diese Weise kann die Länge des Eingabedatenpuffers
    ''' direkt validiert werden.
    ''' </remarks>
    Public Sub Deserialize(ByVal transformation As Byte()) Implements ITransformable.Deserialize
      ' Reads from the given array in layout order. Each Utility.Deserialize call continues where
      ' the previous one stopped, so the order here must match Serialize exactly.
      Dim stream As New ArchiveStream(transformation)
      Try
        ' This sequence matches SizeOf and Serialize field for field. Swapping two entries would
        ' make every later field read from a shifted position.
        Utility.Deserialize(stream, m_sSchluessel)
        Utility.Deserialize(stream, m_sBez)
        Utility.Deserialize(stream, m_sFrei1)

        Utility.Deserialize(stream, m_sPreistabellenArt)
        Utility.Deserialize(stream, m_sPreistabellenNr)
        Utility.Deserialize(stream, m_sPreisfindungsNr)
        Utility.Deserialize(stream, m_sPreistabellenBezug)
        Utility.Deserialize(stream, m_sPreisdatenRest)
        ' Byte1 fields are read in the same positions they occupy in Serialize, between the wider
        ' fields around them.
        Utility.Deserialize(stream, m_sMassbezugKasten)
        Utility.Deserialize(stream, m_sKastenPanzerTeilungKp)
        Utility.Deserialize(stream, m_sProfilObenVerstaerkenAb)
        Utility.Deserialize(stream, m_sBermodusFuehr)

        ' The array fields are passed as the existing fixed-length arrays declared above.
        Utility.Deserialize(stream, m_sSkizzeKasten)
        Utility.Deserialize(stream, m_sSkizzePanzer)
        Utility.Deserialize(stream, m_sSkizzeBedienKasten)
        Utility.Deserialize(stream, m_sSkizzeBedienRahmen)
        Utility.Deserialize(stream, m_sFrei2)

        Utility.Deserialize(stream, m_sPanzerLuft)
        Utility.Deserialize(stream, m_sMinLichte)
        Utility.Deserialize(stream, m_sMinSichtbreite)
        Utility.Deserialize(stream, m_sPanzerZugabe)
        Utility.Deserialize(stream, m_sVerstaerkungskuerzung)
        Utility.Deserialize(stream, m_sMaterialArtLeiste)

        ' Four single values come before the Pf arrays, as in SizeOf and Serialize.
        Utility.Deserialize(stream, m_sFuehrleiste)
        Utility.Deserialize(stream, m_sZusatzleiste)
        Utility.Deserialize(stream, m_sAufsatzleiste)
        Utility.Deserialize(stream, m_sZubehoer)

        Utility.Deserialize(stream, m_sFuehrleistePf)
        Utility.Deserialize(stream, m_sZusatzleistePf)
        Utility.Deserialize(stream, m_sAufsatzleistePf)
        Utility.Deserialize(stream, m_sZubehoerPf)
        Utility.Deserialize(stream, m_sSitzEinzelleistePf)

        Utility.Deserialize(stream, m_sFuehrleisteKp)
        Utility.Deserialize(stream, m_sZusatzleisteKp)
        Utility.Deserialize(stream, m_sAufsatzleisteKp)
        Utility.Deserialize(stream, m_sZubehoerKp)
        Utility.Deserialize(stream, m_sSitzEinzelleisteKp)

        ' The Da flags and m_sFrei3 finish the first block before the legacy system arrays.
        Utility.Deserialize(stream, m_sKastensystemDa)
        Utility.Deserialize(stream, m_sPanzersystemDa)
        Utility.Deserialize(stream, m_sBediensystemDa)
        Utility.Deserialize(stream, m_sFrei3)

        'BEGIN UMLESEN_ALT - ROLLADEN SYSTEM_DATEI (Profilnummern)
        Utility.Deserialize(stream, m_sKastenSystem)
        ' The legacy block is read box, armour, then operating system, each as entries, Kz values
        ' and spare area.
        Utility.Deserialize(stream, m_sKastensystemKz)
        Utility.Deserialize(stream, m_sFrei4)
        Utility.Deserialize(stream, m_sPanzerSystem)
        Utility.Deserialize(stream, m_sPanzersystemKz)
        Utility.Deserialize(stream, m_sFrei5)

        Utility.Deserialize(stream, m_sBediensystem)
        Utility.Deserialize(stream, m_sBediensystemKz)
        Utility.Deserialize(stream, m_sFrei6)
        'END UMLESEN_ALT
      Finally
        ' The Finally block runs even if a read throws. Fields read before the failure then
        ' already hold new values, while the rest keep their old ones, and the exception still
        ' reaches the caller.
        stream.Flush()
        stream.Close()
      End Try
    End Sub

    ''' <summary>
    ''' Klonen (Deep-Copy).
    ''' </summary>
    ''' <returns>Kopie der aktuellen Instanz.</returns>
    Public Function Clone() As UmLesenRolladenSystem Implements ISimpleCloneable(Of UmLesenRolladenSystem).Clone
      ' Starts from the parameterless constructor, so the copy's arrays already have the right
      ' lengths and every array length check in the setters passes.
      Dim instance As New UmLesenRolladenSystem()

      ' Wide scalars are cloned and then passed through the setter, so the copy owns its own
      ' objects rather than sharing them with this record.
      instance.sSchluessel = Me.sSchluessel.Clone
      instance.sBez = Me.sBez.Clone
      ' Array.Copy writes straight into the copy's array obtained through its getter. The source
      ' length equals the target length because both arrays come from the same declaration.
      Array.Copy(sFrei1, instance.sFrei1, sFrei1.Length)

      instance.sPreistabellenArt = Me.sPreistabellenArt.Clone
      instance.sPreistabellenNr = Me.sPreistabellenNr.Clone
      instance.sPreisfindungsNr = Me.sPreisfindungsNr.Clone
      ' Byte1 values are assigned directly, without a Clone call.
      instance.sPreistabellenBezug = Me.sPreistabellenBezug
      Array.Copy(sPreisdatenRest, instance.sPreisdatenRest, sPreisdatenRest.Length)
      instance.sMassbezugKasten = Me.sMassbezugKasten
      instance.sKastenPanzerTeilungKp = Me.sKastenPanzerTeilungKp
      instance.sProfilObenVerstaerkenAb = Me.sProfilObenVerstaerkenAb.Clone
      instance.sBermodusFuehr = Me.sBermodusFuehr

      Array.Copy(sSkizzeKasten, instance.sSkizzeKasten, sSkizzeKasten.Length)
      Array.Copy(sSkizzePanzer, instance.sSkizzePanzer, sSkizzePanzer.Length)
      Array.Copy(sSkizzeBedienKasten, instance.sSkizzeBedienKasten, sSkizzeBedienKasten.Length)
      Array.Copy(sSkizzeBedienRahmen, instance.sSkizzeBedienRahmen, sSkizzeBedienRahmen.Length)
      Array.Copy(sFrei2, instance.sFrei2, sFrei2.Length)

      ' Each Byte5 gets its own clone, so later changes to this record's values do not reach the
      ' copy.
      instance.sPanzerLuft = Me.sPanzerLuft.Clone
      instance.sMinLichte = Me.sMinLichte.Clone
      instance.sMinSichtbreite = Me.sMinSichtbreite.Clone
      instance.sPanzerZugabe = Me.sPanzerZugabe.Clone
      instance.sVerstaerkungskuerzung = Me.sVerstaerkungskuerzung.Clone
      instance.sMaterialArtLeiste = Me.sMaterialArtLeiste

      instance.sFuehrleiste = Me.sFuehrleiste.Clone
      instance.sZusatzleiste = Me.sZusatzleiste.Clone
      instance.sAufsatzleiste = Me.sAufsatzleiste.Clone
      instance.sZubehoer = Me.sZubehoer.Clone

      ' Byte11 and Byte20 arrays go through Utility.Clone. A plain Array.Copy would leave both
      ' records sharing the same element objects.
      Utility.Clone(Me.sFuehrleistePf, instance.sFuehrleistePf)
      Utility.Clone(Me.sZusatzleistePf, instance.sZusatzleistePf)
      Utility.Clone(Me.sAufsatzleistePf, instance.sAufsatzleistePf)
      Utility.Clone(Me.sZubehoerPf, instance.sZubehoerPf)
      instance.sSitzEinzelleistePf = Me.sSitzEinzelleistePf

      Utility.Clone(Me.sFuehrleisteKp, instance.sFuehrleisteKp)
      Utility.Clone(Me.sZusatzleisteKp, instance.sZusatzleisteKp)
      Utility.Clone(Me.sAufsatzleisteKp, instance.sAufsatzleisteKp)
      Utility.Clone(Me.sZubehoerKp, instance.sZubehoerKp)
      instance.sSitzEinzelleisteKp = Me.sSitzEinzelleisteKp

      ' The Da flags are assigned directly like the other Byte1 scalars.
      instance.sKastensystemDa = Me.sKastensystemDa
      instance.sPanzersystemDa = Me.sPanzersystemDa
      instance.sBediensystemDa = Me.sBediensystemDa
      Array.Copy(sFrei3, instance.sFrei3, sFrei3.Length)

      'BEGIN UMLESEN_ALT - ROLLADEN SYSTEM_DATEI (Profilnummern)
      Utility.Clone(sKastenSystem, instance.sKastenSystem)
      ' In the legacy block, the Byte1 arrays use Array.Copy while the Byte11 system arrays use
      ' Utility.Clone.
      Array.Copy(sKastensystemKz, instance.sKastensystemKz, sKastensystemKz.Length)
      Array.Copy(sFrei4, instance.sFrei4, sFrei4.Length)
      Utility.Clone(sPanzerSystem, instance.sPanzerSystem)
      Array.Copy(sPanzersystemKz, instance.sPanzersystemKz, sPanzersystemKz.Length)
      Array.Copy(sFrei5, instance.sFrei5, sFrei5.Length)

      ' Operating-system entries are cloned element by element, and their 15 Kz values and 50
      ' spare values are copied into the existing arrays.
      Utility.Clone(sBediensystem, instance.sBediensystem)
      Array.Copy(sBediensystemKz, instance.sBediensystemKz, sBediensystemKz.Length)
      Array.Copy(sFrei6, instance.sFrei6, sFrei6.Length)
      'END UMLESEN_ALT

      Return instance
    End Function

    ''' <summary>
    ''' Länge des Datenpuffers ermitteln.
    ''' </summary>
    ''' <returns>Anzahl der Bytes, die die Funktion <see cref="Serialize"/> als Ergebnis liefern wird.</returns>
    Public Function SizeOf() As Integer Implements ITransformable.SizeOf
      ' Adds Utility.SizeOf for all 50 fields in layout order; the leading 0 only starts the
      ' continued sum. Serialize uses the total as its stream's initial size, and the Version
      ' remark relies on any incompatible layout change producing a different total. m_sFrei6, for
      ' instance, contributes Utility.SizeOf of its 50-element array.
      Return 0 _
        + Utility.SizeOf(m_sSchluessel) _
        + Utility.SizeOf(m_sBez) _
        + Utility.SizeOf(m_sFrei1) _
        + Utility.SizeOf(m_sPreistabellenArt) _
        + Utility.SizeOf(m_sPreistabellenNr) _
        + Utility.SizeOf(m_sPreisfindungsNr) _
        + Utility.SizeOf(m_sPreistabellenBezug) _
        + Utility.SizeOf(m_sPreisdatenRest) _
        + Utility.SizeOf(m_sMassbezugKasten) _
        + Utility.SizeOf(m_sKastenPanzerTeilungKp) _
        + Utility.SizeOf(m_sProfilObenVerstaerkenAb) _
        + Utility.SizeOf(m_sBermodusFuehr) _
        + Utility.SizeOf(m_sSkizzeKasten) _
        + Utility.SizeOf(m_sSkizzePanzer) _
        + Utility.SizeOf(m_sSkizzeBedienKasten) _
        + Utility.SizeOf(m_sSkizzeBedienRahmen) _
        + Utility.SizeOf(m_sFrei2) _
        + Utility.SizeOf(m_sPanzerLuft) _
        + Utility.SizeOf(m_sMinLichte) _
        + Utility.SizeOf(m_sMinSichtbreite) _
        + Utility.SizeOf(m_sPanzerZugabe) _
        + Utility.SizeOf(m_sVerstaerkungskuerzung) _
        + Utility.SizeOf(m_sMaterialArtLeiste) _
        + Utility.SizeOf(m_sFuehrleiste) _
        + Utility.SizeOf(m_sZusatzleiste) _
        + Utility.SizeOf(m_sAufsatzleiste) _
        + Utility.SizeOf(m_sZubehoer) _
        + Utility.SizeOf(m_sFuehrleistePf) _
        + Utility.SizeOf(m_sZusatzleistePf) _
        + Utility.SizeOf(m_sAufsatzleistePf) _
        + Utility.SizeOf(m_sZubehoerPf) _
        + Utility.SizeOf(m_sSitzEinzelleistePf) _
        + Utility.SizeOf(m_sFuehrleisteKp) _
        + Utility.SizeOf(m_sZusatzleisteKp) _
        + Utility.SizeOf(m_sAufsatzleisteKp) _
        + Utility.SizeOf(m_sZubehoerKp) _
        + Utility.SizeOf(m_sSitzEinzelleisteKp) _
        + Utility.SizeOf(m_sKastensystemDa) _
        + Utility.SizeOf(m_sPanzersystemDa) _
        + Utility.SizeOf(m_sBediensystemDa) _
        + Utility.SizeOf(m_sFrei3) _
        + Utility.SizeOf(m_sKastenSystem) _
        + Utility.SizeOf(m_sKastensystemKz) _
        + Utility.SizeOf(m_sFrei4) _
        + Utility.SizeOf(m_sPanzerSystem) _
        + Utility.SizeOf(m_sPanzersystemKz) _
        + Utility.SizeOf(m_sFrei5) _
        + Utility.SizeOf(m_sBediensystem) _
        + Utility.SizeOf(m_sBediensystemKz) _
        + Utility.SizeOf(m_sFrei6)
    End Function

    ''' <summary>
    ''' Daten als Ein-Byte-Array zurückliefern.
    ''' </summary>
    ''' <returns>Array mit den gesammelten Daten.</returns>
    Public Function Serialize() As Byte() Implements ITransformable.Serialize
      ' The stream starts with SizeOf as its size, so SizeOf and the writes below must cover the
      ' same fields.
      Dim stream As New ArchiveStream(SizeOf)
      ' The result is set only once ToArray is reached. If a write throws, the exception passes
      ' through Finally and the Return is skipped, so a caller never receives Nothing from here.
      Dim result() As Byte = Nothing
      Try
        ' Each field is converted by Utility.Serialize and appended in turn. The order must equal
        ' the Deserialize order, since that order alone fixes where each field sits in the output.
        stream.WriteBytes(Utility.Serialize(m_sSchluessel))
        stream.WriteBytes(Utility.Serialize(m_sBez))
        stream.WriteBytes(Utility.Serialize(m_sFrei1))

        stream.WriteBytes(Utility.Serialize(m_sPreistabellenArt))
        stream.WriteBytes(Utility.Serialize(m_sPreistabellenNr))
        stream.WriteBytes(Utility.Serialize(m_sPreisfindungsNr))
        stream.WriteBytes(Utility.Serialize(m_sPreistabellenBezug))
        stream.WriteBytes(Utility.Serialize(m_sPreisdatenRest))
        stream.WriteBytes(Utility.Serialize(m_sMassbezugKasten))
        stream.WriteBytes(Utility.Serialize(m_sKastenPanzerTeilungKp))
        stream.WriteBytes(Utility.Serialize(m_sProfilObenVerstaerkenAb))
        stream.WriteBytes(Utility.Serialize(m_sBermodusFuehr))

        stream.WriteBytes(Utility.Serialize(m_sSkizzeKasten))
        stream.WriteBytes(Utility.Serialize(m_sSkizzePanzer))
        stream.WriteBytes(Utility.Serialize(m_sSkizzeBedienKasten))
        stream.WriteBytes(Utility.Serialize(m_sSkizzeBedienRahmen))
        stream.WriteBytes(Utility.Serialize(m_sFrei2))

        stream.WriteBytes(Utility.Serialize(m_sPanzerLuft))
        stream.WriteBytes(Utility.Serialize(m_sMinLichte))
        stream.WriteBytes(Utility.Serialize(m_sMinSichtbreite))
        stream.WriteBytes(Utility.Serialize(m_sPanzerZugabe))
        stream.WriteBytes(Utility.Serialize(m_sVerstaerkungskuerzung))
        stream.WriteBytes(Utility.Serialize(m_sMaterialArtLeiste))

        stream.WriteBytes(Utility.Serialize(m_sFuehrleiste))
        stream.WriteBytes(Utility.Serialize(m_sZusatzleiste))
        stream.WriteBytes(Utility.Serialize(m_sAufsatzleiste))
        stream.WriteBytes(Utility.Serialize(m_sZubehoer))

        ' The Pf arrays are written after the four single values, each array as one
        ' Utility.Serialize result.
        stream.WriteBytes(Utility.Serialize(m_sFuehrleistePf))
        stream.WriteBytes(Utility.Serialize(m_sZusatzleistePf))
        stream.WriteBytes(Utility.Serialize(m_sAufsatzleistePf))
        stream.WriteBytes(Utility.Serialize(m_sZubehoerPf))
        stream.WriteBytes(Utility.Serialize(m_sSitzEinzelleistePf))

        stream.WriteBytes(Utility.Serialize(m_sFuehrleisteKp))
        stream.WriteBytes(Utility.Serialize(m_sZusatzleisteKp))
        stream.WriteBytes(Utility.Serialize(m_sAufsatzleisteKp))
        stream.WriteBytes(Utility.Serialize(m_sZubehoerKp))
        stream.WriteBytes(Utility.Serialize(m_sSitzEinzelleisteKp))

        ' The Da flags and m_sFrei3 complete the first block before the legacy arrays.
        stream.WriteBytes(Utility.Serialize(m_sKastensystemDa))
        stream.WriteBytes(Utility.Serialize(m_sPanzersystemDa))
        stream.WriteBytes(Utility.Serialize(m_sBediensystemDa))
        stream.WriteBytes(Utility.Serialize(m_sFrei3))

        'BEGIN UMLESEN_ALT - ROLLADEN SYSTEM_DATEI (Profilnummern)
        stream.WriteBytes(Utility.Serialize(m_sKastenSystem))
        ' Kz values follow their entry array, and the spare area follows the Kz values, in every
        ' legacy group.
        stream.WriteBytes(Utility.Serialize(m_sKastensystemKz))
        stream.WriteBytes(Utility.Serialize(m_sFrei4))

        stream.WriteBytes(Utility.Serialize(m_sPanzerSystem))
        stream.WriteBytes(Utility.Serialize(m_sPanzersystemKz))
        stream.WriteBytes(Utility.Serialize(m_sFrei5))

        stream.WriteBytes(Utility.Serialize(m_sBediensystem))
        stream.WriteBytes(Utility.Serialize(m_sBediensystemKz))
        ' The final write; the stream then holds the full record.
        stream.WriteBytes(Utility.Serialize(m_sFrei6))
        'END UMLESEN_ALT

        result = stream.ToArray()
      Finally
        ' Flush and Close run on success and failure alike. ToArray was called before them, while
        ' the stream was still open.
        stream.Flush()
        stream.Close()
      End Try

      ' Returns the collected bytes, which Deserialize or the array constructor take as input.
      Return result
    End Function

#End Region

  End Class

End Namespace
