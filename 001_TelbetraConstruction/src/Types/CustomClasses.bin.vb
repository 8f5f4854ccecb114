Option Explicit On
Option Strict On
Option Infer Off

Namespace Types

  '''<summary>
  '''Repräsentiert eine Teilstruktur des UMTBtrVglTab-Records.
  '''</summary>
  '''<remarks>Keine Verwendung ab 1.6</remarks>
  <Obsolete("Keine Verwendung ab 1.6")> _
  <CLSCompliant(True)> _
  Public NotInheritable Class UMTBtrVglTabSeite
    Implements ISimpleCloneable(Of UMTBtrVglTabSeite)
    Implements ITransformable

    ''' <summary>
    ''' The fields below are in the stored record order. Deserialize, SizeOf and Serialize each list
    ''' the same fields in this same order. Reordering, adding or removing a field in only one of
    ''' those lists shifts every later field in the byte layout.
    ''' </summary>
    Private m_sKennung As New Byte2S()
    Private m_sKurzBez As New Byte11()
    Private m_sRest As New Byte3()
    Private m_sGlasdicke As New Byte5()
    Private m_sFalzTiefe As New Byte5()
    ''' <summary>
    ''' VB array declarations give the upper bound, not the count. These arrays have two entries
    ''' each, and sKzGlash has three. The entries are Nothing until the parameterless constructor
    ''' passes each array to Utility.Initialize.
    ''' </summary>
    Private m_sGlasleiste(1) As Byte11
    Private m_sVorlege(1) As Byte20
    Private m_sVersieg(1) As Byte11
    Private m_sDichtung(1) As Byte11
    Private m_sKzGlash(2) As Byte1


    '''<summary>
    '''Konstruiert ein UMTBtrVglTabSeite-Objekt.
    '''</summary>
    Public Sub New()
      ' Only the arrays need this call. The scalar fields are already created by their New
      ' initializers in the declarations.
      Utility.Initialize(Of Byte11)(Me.sGlasleiste)
      Utility.Initialize(Of Byte20)(Me.sVorlege)
      Utility.Initialize(Of Byte11)(Me.sVersieg)
      Utility.Initialize(Of Byte11)(Me.sDichtung)
      Utility.Initialize(Of Byte1)(Me.sKzGlash)
    End Sub

    '''<summary>
    '''Konstruiert ein UMTBtrVglTabSeite-Objekt und initialisiert dessen Werte mit denen des angegebenen Archivstroms.
    '''</summary>
    '''<param name="transformation">Die Werte aus denen das UMTBtrVglTabSeite-Objekt initialisiert werden soll.</param>
    Public Sub New(ByVal transformation As Byte())
      Me.New()
      Me.Deserialize(transformation)
    End Sub


#Region "Property Wrappers"
    '''<summary>
    '''Enthält den Wert des Kennung-Feldes der Tabseite.
    '''</summary>
    Public Property sKennung() As Byte2S
      Get
        ' This returns the stored object itself, not a copy. Changes made through the returned
        ' object alter this record.
        Return Me.m_sKennung
      End Get
      Set(ByVal value As Byte2S)
        ' Rejecting Nothing keeps every scalar field set. Clone and Serialize call members or
        ' helpers on each field without checking for Nothing.
        If value Is Nothing Then Throw New ArgumentNullException("value")
        ' The given reference is stored as is. The caller and this record share that object from
        ' here on.
        Me.m_sKennung = value
      End Set
    End Property

    '''<summary>
    '''Enthält den Wert des KurzBez-Feldes der Tabseite.
    '''</summary>
    Public Property sKurzBez() As Byte11
      Get
        Return Me.m_sKurzBez
      End Get
      Set(ByVal value As Byte11)
        If value Is Nothing Then Throw New ArgumentNullException("value")
        Me.m_sKurzBez = value
      End Set
    End Property

    '''<summary>
    '''Enthält den Wert des Rest-Feldes der Tabseite.
    '''</summary>
    Public Property sRest() As Byte3
      Get
        Return Me.m_sRest
      End Get
      Set(ByVal value As Byte3)
        If value Is Nothing Then Throw New ArgumentNullException("value")
        Me.m_sRest = value
      End Set
    End Property

    '''<summary>
    '''Enthält den Wert des Glasdicke-Feldes der Tabseite.
    '''</summary>
    Public Property sGlasdicke() As Byte5
      Get
        Return Me.m_sGlasdicke
      End Get
      Set(ByVal value As Byte5)
        If value Is Nothing Then Throw New ArgumentNullException("value")
        Me.m_sGlasdicke = value
      End Set
    End Property

    '''<summary>
    '''Enthält den Wert des FalzTiefe-Feldes der Tabseite.
    '''</summary>
    Public Property sFalzTiefe() As Byte5
      Get
        Return Me.m_sFalzTiefe
      End Get
      Set(ByVal value As Byte5)
        If value Is Nothing Then Throw New ArgumentNullException("value")
        Me.m_sFalzTiefe = value
      End Set
    End Property

    '''<summary>
    '''Enthält den Wert des Glasleiste-Feldes der Tabseite.
    '''</summary>
    Public Property sGlasleiste() As Byte11()
      Get
        ' This returns the internal array itself. Writing to its elements changes this record
        ' directly, without going through the setter.
        Return Me.m_sGlasleiste
      End Get
      Set(ByVal value As Byte11())
        If value Is Nothing Then Throw New ArgumentNullException("value")
        ' The array keeps its declared length for the life of the object. A differently sized
        ' array is rejected rather than resizing the field, so the record size stays fixed.
        If Me.m_sGlasleiste.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
        ' The element references are copied into the existing array, and the caller's array is not
        ' kept. Later changes to the caller's array leave this record alone, but both arrays point
        ' at the same element objects.
        Array.Copy(value, Me.m_sGlasleiste, value.Length)
      End Set
    End Property

    '''<summary>
    '''Enthält den Wert des Vorlege-Feldes der Tabseite.
    '''</summary>
    Public Property sVorlege() As Byte20()
      Get
        Return Me.m_sVorlege
      End Get
      Set(ByVal value As Byte20())
        If value Is Nothing Then Throw New ArgumentNullException("value")
        ' sVorlege always holds exactly two Byte20 entries.
        If Me.m_sVorlege.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
        Array.Copy(value, Me.m_sVorlege, value.Length)
      End Set
    End Property

    '''<summary>
    '''Enthält den Wert des Versieg-Feldes der Tabseite.
    '''</summary>
    Public Property sVersieg() As Byte11()
      Get
        Return Me.m_sVersieg
      End Get
      Set(ByVal value As Byte11())
        If value Is Nothing Then Throw New ArgumentNullException("value")
        If Me.m_sVersieg.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
        Array.Copy(value, Me.m_sVersieg, value.Length)
      End Set
    End Property

    '''<summary>
    '''Enthält den Wert des Dichtung-Feldes der Tabseite.
    '''</summary>
    Public Property sDichtung() As Byte11()
      Get
        Return Me.m_sDichtung
      End Get
      Set(ByVal value As Byte11())
        If value Is Nothing Then Throw New ArgumentNullException("value")
        If Me.m_sDichtung.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
        Array.Copy(value, Me.m_sDichtung, value.Length)
      End Set
    End Property

    '''<summary>
    '''Enthält den Wert des KzGlash-Feldes der Tabseite.
    '''</summary>
    Public Property sKzGlash() As Byte1()
      Get
        Return Me.m_sKzGlash
      End Get
      Set(ByVal value As Byte1())
        If value Is Nothing Then Throw New ArgumentNullException("value")
        ' sKzGlash always holds exactly three Byte1 entries.
        If Me.m_sKzGlash.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
        Array.Copy(value, Me.m_sKzGlash, value.Length)
      End Set
    End Property

#End Region


    '''<summary>
    '''Ruft die Versionsnummer des Typen ab. Typen mit der selben Versionsnummer sind transformierbar.
    '''</summary>
    Public ReadOnly Property Version() As Integer Implements ITransformable.Version
      Get
        Return s_Version
      End Get
    End Property

    ''' <summary>
    ''' This is the value reported through ITransformable.Version. The field list and order above
    ''' define what version 1 means for this record.
    ''' </summary>
    Private Const s_Version As Integer = 1

    '''<summary>
    '''Initialisiert das UMTBtrVglTabSeite-Objekt mit den Werten des bereitgestellten Archivstroms.
    '''</summary>
    '''<param name="transformation">Die Werte aus denen das UMTBtrVglTabSeite-Objekt initialisiert werden soll.</param>
    Public Sub Deserialize(ByVal transformation As Byte()) Implements ITransformable.Deserialize
      ' The given bytes are read field by field in declaration order. The order must match
      ' Serialize exactly, or each value lands in the wrong field.
      Dim archive As New Framework.IO.ArchiveStream(transformation)
      Try
        Utility.Deserialize(archive, Me.sKennung)
        Utility.Deserialize(archive, Me.sKurzBez)
        Utility.Deserialize(archive, Me.sRest)
        Utility.Deserialize(archive, Me.sGlasdicke)
        Utility.Deserialize(archive, Me.sFalzTiefe)
        Utility.Deserialize(archive, Me.sGlasleiste)
        Utility.Deserialize(archive, Me.sVorlege)
        Utility.Deserialize(archive, Me.sVersieg)
        Utility.Deserialize(archive, Me.sDichtung)
        Utility.Deserialize(archive, Me.sKzGlash)
      Finally
        ' This runs even when a read throws. The stream is flushed and closed before the exception
        ' leaves the method.
        archive.Flush()
        archive.Close()
      End Try
    End Sub

    '''<summary>
    '''Erzeugt ein Klon dieser Instanz.
    '''</summary>
    Public Function Clone() As UMTBtrVglTabSeite Implements ISimpleCloneable(Of UMTBtrVglTabSeite).Clone
      ' The target is built through the parameterless constructor. Its arrays therefore already
      ' exist with the lengths the copies below need.
      Dim result As New UMTBtrVglTabSeite
      ' Each scalar field receives the result of its own Clone. Replacing a field on the copy
      ' later does not affect this record.
      result.sKennung = Me.sKennung.Clone()
      result.sKurzBez = Me.sKurzBez.Clone()
      result.sRest = Me.sRest.Clone()
      result.sGlasdicke = Me.sGlasdicke.Clone()
      result.sFalzTiefe = Me.sFalzTiefe.Clone()
      Utility.Clone(Of Byte11)(Me.sGlasleiste, result.sGlasleiste)
      Utility.Clone(Of Byte20)(Me.sVorlege, result.sVorlege)
      Utility.Clone(Of Byte11)(Me.sVersieg, result.sVersieg)
      Utility.Clone(Of Byte11)(Me.sDichtung, result.sDichtung)
      Array.Copy(Me.sKzGlash, result.sKzGlash, Me.sKzGlash.Length)
      Return result
    End Function

    '''<summary>
    '''Bestimmt die gespeicherte Größe des UMTBtrVglTabSeite-Objekts in Bytes.
    '''</summary>
    '''<returns>Die Anzahl der Bytes aus denen das UMTBtrVglTabSeite besteht.</returns>
    Public Function SizeOf() As Integer Implements ITransformable.SizeOf
      ' This is the sum of all field sizes, with array fields counted over every entry. Serialize
      ' passes the total to the archive it writes into.
      Dim l_size As Integer = 0

      l_size += Utility.SizeOf(Me.sKennung)
      l_size += Utility.SizeOf(Me.sKurzBez)
      l_size += Utility.SizeOf(Me.sRest)
      l_size += Utility.SizeOf(Me.sGlasdicke)
      l_size += Utility.SizeOf(Me.sFalzTiefe)
      l_size += Utility.SizeOf(Me.sGlasleiste)
      l_size += Utility.SizeOf(Me.sVorlege)
      l_size += Utility.SizeOf(Me.sVersieg)
      l_size += Utility.SizeOf(Me.sDichtung)
      l_size += Utility.SizeOf(Me.sKzGlash)

      Return l_size
    End Function

    '''<summary>
    '''Wandelt das UMTBtrVglTabSeite-Objekt in eine Folge von Bytes um.
    '''</summary>
    '''<returns>Ein byte-Array, das das gegenwärtige UMTBtrVglTabSeite-Objekt enthält.</returns>
    Public Function Serialize() As Byte() Implements ITransformable.Serialize
      ' The archive is created with the value of SizeOf. SizeOf therefore has to count every field
      ' written below.
      Dim archive As New Framework.IO.ArchiveStream(Me.SizeOf())
      ' The stream is closed by the Finally block. The assignment to result is only passed by when
      ' ToArray has succeeded, so a failed write leaves with an exception instead of returning
      ' Nothing.
      Dim result As Byte() = Nothing
      Try
        archive.WriteBytes(Utility.Serialize(Me.sKennung))
        archive.WriteBytes(Utility.Serialize(Me.sKurzBez))
        archive.WriteBytes(Utility.Serialize(Me.sRest))
        archive.WriteBytes(Utility.Serialize(Me.sGlasdicke))
        archive.WriteBytes(Utility.Serialize(Me.sFalzTiefe))
        archive.WriteBytes(Utility.Serialize(Me.sGlasleiste))
        archive.WriteBytes(Utility.Serialize(Me.sVorlege))
        archive.WriteBytes(Utility.Serialize(Me.sVersieg))
        archive.WriteBytes(Utility.Serialize(Me.sDichtung))
        archive.WriteBytes(Utility.Serialize(Me.sKzGlash))

        result = archive.ToArray()
      Finally
        archive.Flush()
        archive.Close()
      End Try
      Return result
    End Function

  End Class

  '''<summary>
  '''Repräsentiert den UMTBtrWienerSprosse-Record.
  '''</summary>
  <CLSCompliant(True)> _
  Public NotInheritable Class UMTBtrWienerSprosse
    Implements ISimpleCloneable(Of UMTBtrWienerSprosse)
    Implements ITransformable

    ''' <summary>
    ''' The fields below are in the stored record order, and Deserialize, SizeOf and Serialize
    ''' repeat it field by field. The unused blocks sFrei1 and sFrei2 are read and written like
    ''' every other field, so they keep the later fields at their positions.
    ''' </summary>
    Private m_sKennung As New Byte1()
    Private m_iNr As New Byte2()
    Private m_sKurzBez As New Byte6()
    Private m_sBez As New Byte20()
    Private m_iBreite As New Byte2()
    Private m_eMindPreisFeld As New Byte4()
    Private m_eMindFelder As New Byte4()
    Private m_ePreisFeld As New Byte4()
    ''' <summary>
    ''' An upper bound of 3 gives four Byte1 entries between ePreisFeld and ePreisLfm.
    ''' </summary>
    Private m_sFrei1(3) As Byte1
    Private m_ePreisLfm As New Byte4()
    Private m_eMindMassLfm As New Byte4()
    Private m_eAufprAnsS As New Byte4()
    Private m_iKalkbasis As New Byte2()
    Private m_iGlasrabatt As New Byte2()
    Private m_iMinLaengeSpr As New Byte2()
    Private m_iRundenSpr As New Byte2()
    Private m_eAufprAnsR As New Byte4()
    Private m_eAufprAnsG As New Byte4()
    Private m_eSprKrPreis90 As New Byte4()
    Private m_eSprKrPreis As New Byte4()
    Private m_eSprTPreis90 As New Byte4()
    Private m_eSprTPreis As New Byte4()
    ''' <summary>
    ''' An upper bound of 210 gives 211 Byte1 entries that close the record.
    ''' </summary>
    Private m_sFrei2(210) As Byte1

    '''<summary>
    '''Konstruiert ein UMTBtrWienerSprosse-Objekt.
    '''</summary>
    Public Sub New()
      ' Only the two unused blocks are arrays here. Every other field is created by its New
      ' initializer.
      Utility.Initialize(Of Byte1)(Me.sFrei1)
      Utility.Initialize(Of Byte1)(Me.sFrei2)
    End Sub

    '''<summary>
    '''Konstruiert ein UMTBtrWienerSprosse-Objekt und initialisiert dessen Werte mit denen des angegebenen Archivstroms.
    '''</summary>
    '''<param name="transformation">Die Werte aus denen das UMTBtrWienerSprosse-Objekt initialisiert werden soll.</param>
    Public Sub New(ByVal transformation As Byte())
      Me.New()
      Me.Deserialize(transformation)
    End Sub


#Region "Property Wrappers"
    '''<summary>
    '''Enthält den Wert des Kennung-Feldes der Sprosse.
    '''</summary>
    ''' <remarks>Enumerationwert: UMBtrSprosse</remarks>
    Public Property sKennung() As Byte1
      Get
        Return Me.m_sKennung
      End Get
      Set(ByVal value As Byte1)
        Me.m_sKennung = value
      End Set
    End Property

    '''<summary>
    '''Enthält den Wert des iNr-Feldes der Sprosse.
    '''</summary>
    Public Property iNr() As Byte2
      Get
        Return Me.m_iNr
      End Get
      Set(ByVal value As Byte2)
        If value Is Nothing Then Throw New ArgumentNullException("value")
        Me.m_iNr = value
      End Set
    End Property

    '''<summary>
    '''Enthält den Wert des KurzBez-Feldes der Sprosse.
    '''</summary>
    Public Property sKurzBez() As Byte6
      Get
        Return Me.m_sKurzBez
      End Get
      Set(ByVal value As Byte6)
        If value Is Nothing Then Throw New ArgumentNullException("value")
        Me.m_sKurzBez = value
      End Set
    End Property

    '''<summary>
    '''Enthält den Wert des Bez-Feldes der Sprosse.
    '''</summary>
    Public Property sBez() As Byte20
      Get
        Return Me.m_sBez
      End Get
      Set(ByVal value As Byte20)
        If value Is Nothing Then Throw New ArgumentNullException("value")
        Me.m_sBez = value
      End Set
    End Property

    '''<summary>
    '''Enthält den Wert des Breite-Feldes der Sprosse.
    '''</summary>
    Public Property iBreite() As Byte2
      Get
        Return Me.m_iBreite
      End Get
      Set(ByVal value As Byte2)
        If value Is Nothing Then Throw New ArgumentNullException("value")
        Me.m_iBreite = value
      End Set
    End Property

    '''<summary>
    '''Enthält den Wert des MindPreisFeld-Feldes der Sprosse.
    '''</summary>
    Public Property eMindPreisFeld() As Byte4
      Get
        Return Me.m_eMindPreisFeld
      End Get
      Set(ByVal value As Byte4)
        If value Is Nothing Then Throw New ArgumentNullException("value")
        Me.m_eMindPreisFeld = value
      End Set
    End Property

    '''<summary>
    '''Enthält den Wert des MindFelder-Feldes der Sprosse.
    '''</summary>
    Public Property eMindFelder() As Byte4
      Get
        Return Me.m_eMindFelder
      End Get
      Set(ByVal value As Byte4)
        If value Is Nothing Then Throw New ArgumentNullException("value")
        Me.m_eMindFelder = value
      End Set
    End Property

    '''<summary>
    '''Enthält den Wert des PreisFeld-Feldes der Sprosse.
    '''</summary>
    Public Property ePreisFeld() As Byte4
      Get
        Return Me.m_ePreisFeld
      End Get
      Set(ByVal value As Byte4)
        If value Is Nothing Then Throw New ArgumentNullException("value")
        Me.m_ePreisFeld = value
      End Set
    End Property

    '''<summary>
    '''Enthält den Wert des Frei-Feldes der Sprosse.
    '''</summary>
    Public Property sFrei1() As Byte1()
      Get
        Return Me.m_sFrei1
      End Get
      Set(ByVal value As Byte1())
        If value Is Nothing Then Throw New ArgumentNullException("value")
        ' sFrei1 always holds exactly four entries.
        If Me.m_sFrei1.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
        Array.Copy(value, Me.m_sFrei1, value.Length)
      End Set
    End Property

    '''<summary>
    '''Enthält den Wert des PreisLfm-Feldes der Sprosse.
    '''</summary>
    Public Property ePreisLfm() As Byte4
      Get
        Return Me.m_ePreisLfm
      End Get
      Set(ByVal value As Byte4)
        If value Is Nothing Then Throw New ArgumentNullException("value")
        Me.m_ePreisLfm = value
      End Set
    End Property

    '''<summary>
    '''Enthält den Wert des MindMassLfm-Feldes der Sprosse.
    '''</summary>
    Public Property eMindMassLfm() As Byte4
      Get
        Return Me.m_eMindMassLfm
      End Get
      Set(ByVal value As Byte4)
        If value Is Nothing Then Throw New ArgumentNullException("value")
        Me.m_eMindMassLfm = value
      End Set
    End Property

    '''<summary>
    '''Enthält den Wert des AufprAnsS-Feldes der Sprosse.
    '''</summary>
    Public Property eAufprAnsS() As Byte4
      Get
        Return Me.m_eAufprAnsS
      End Get
      Set(ByVal value As Byte4)
        If value Is Nothing Then Throw New ArgumentNullException("value")
        Me.m_eAufprAnsS = value
      End Set
    End Property

    '''<summary>
    '''Enthält den Wert des Kalkbasis-Feldes der Sprosse.
    '''</summary>
    Public Property iKalkbasis() As Byte2
      Get
        Return Me.m_iKalkbasis
      End Get
      Set(ByVal value As Byte2)
        If value Is Nothing Then Throw New ArgumentNullException("value")
        Me.m_iKalkbasis = value
      End Set
    End Property

    '''<summary>
    '''Enthält den Wert des Glasrabatt-Feldes der Sprosse.
    '''</summary>
    Public Property iGlasrabatt() As Byte2
      Get
        Return Me.m_iGlasrabatt
      End Get
      Set(ByVal value As Byte2)
        If value Is Nothing Then Throw New ArgumentNullException("value")
        Me.m_iGlasrabatt = value
      End Set
    End Property

    '''<summary>
    '''Enthält den Wert des MinLaengeSpr-Feldes der Sprosse.
    '''</summary>
    Public Property iMinLaengeSpr() As Byte2
      Get
        Return Me.m_iMinLaengeSpr
      End Get
      Set(ByVal value As Byte2)
        If value Is Nothing Then Throw New ArgumentNullException("value")
        Me.m_iMinLaengeSpr = value
      End Set
    End Property

    '''<summary>
    '''Enthält den Wert des RundenSpr-Feldes der Sprosse.
    '''</summary>
    Public Property iRundenSpr() As Byte2
      Get
        Return Me.m_iRundenSpr
      End Get
      Set(ByVal value As Byte2)
        If value Is Nothing Then Throw New ArgumentNullException("value")
        Me.m_iRundenSpr = value
      End Set
    End Property

    '''<summary>
    '''Enthält den Wert des AufprAnsR-Feldes der Sprosse.
    '''</summary>
    Public Property eAufprAnsR() As Byte4
      Get
        Return Me.m_eAufprAnsR
      End Get
      Set(ByVal value As Byte4)
        If value Is Nothing Then Throw New ArgumentNullException("value")
        Me.m_eAufprAnsR = value
      End Set
    End Property

    '''<summary>
    '''Enthält den Wert des AufprAnsG-Feldes der Sprosse.
    '''</summary>
    Public Property eAufprAnsG() As Byte4
      Get
        Return Me.m_eAufprAnsG
      End Get
      Set(ByVal value As Byte4)
        If value Is Nothing Then Throw New ArgumentNullException("value")
        Me.m_eAufprAnsG = value
      End Set
    End Property

    '''<summary>
    '''Enthält den Wert des SprKrPreis90-Feldes der Sprosse.
    '''</summary>
    Public Property eSprKrPreis90() As Byte4
      Get
        Return Me.m_eSprKrPreis90
      End Get
      Set(ByVal value As Byte4)
        If value Is Nothing Then Throw New ArgumentNullException("value")
        Me.m_eSprKrPreis90 = value
      End Set
    End Property

    '''<summary>
    '''Enthält den Wert des SprKrPreis-Feldes der Sprosse.
    '''</summary>
    Public Property eSprKrPreis() As Byte4
      Get
        Return Me.m_eSprKrPreis
      End Get
      Set(ByVal value As Byte4)
        If value Is Nothing Then Throw New ArgumentNullException("value")
        Me.m_eSprKrPreis = value
      End Set
    End Property

    '''<summary>
    '''Enthält den Wert des SprTPreis90-Feldes der Sprosse.
    '''</summary>
    Public Property eSprTPreis90() As Byte4
      Get
        Return Me.m_eSprTPreis90
      End Get
      Set(ByVal value As Byte4)
        If value Is Nothing Then Throw New ArgumentNullException("value")
        Me.m_eSprTPreis90 = value
      End Set
    End Property

    '''<summary>
    '''Enthält den Wert des SprTPreis-Feldes der Sprosse.
    '''</summary>
    Public Property eSprTPreis() As Byte4
      Get
        Return Me.m_eSprTPreis
      End Get
      Set(ByVal value As Byte4)
        If value Is Nothing Then Throw New ArgumentNullException("value")
        Me.m_eSprTPreis = value
      End Set
    End Property

    '''<summary>
    '''Enthält den Wert des Frei-Feldes der Sprosse.
    '''</summary>
    Public Property sFrei2() As Byte1()
      Get
        Return Me.m_sFrei2
      End Get
      Set(ByVal value As Byte1())
        If value Is Nothing Then Throw New ArgumentNullException("value")
        ' sFrei2 always holds exactly 211 entries. A shorter array is rejected, not padded.
        If Me.m_sFrei2.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
        Array.Copy(value, Me.m_sFrei2, value.Length)
      End Set
    End Property

#End Region


    '''<summary>
    '''Ruft die Versionsnummer des Typen ab. Typen mit der selben Versionsnummer sind transformierbar.
    '''</summary>
    Public ReadOnly Property Version() As Integer Implements ITransformable.Version
      Get
        Return s_Version
      End Get
    End Property

    ''' <summary>
    ''' This is the value reported through ITransformable.Version for this record layout.
    ''' </summary>
    Private Const s_Version As Integer = 1

    '''<summary>
    '''Initialisiert das UMTBtrWienerSprosse-Objekt mit den Werten des bereitgestellten Archivstroms.
    '''</summary>
    '''<param name="transformation">Die Werte aus denen das UMTBtrWienerSprosse-Objekt initialisiert werden soll.</param>
    Public Sub Deserialize(ByVal transformation As Byte()) Implements ITransformable.Deserialize
      ' All 23 fields are read in the stored order, including both unused blocks. The order must
      ' match Serialize and SizeOf.
      Dim archive As New Framework.IO.ArchiveStream(transformation)
      Try
        Utility.Deserialize(archive, Me.sKennung)
        Utility.Deserialize(archive, Me.iNr)
        Utility.Deserialize(archive, Me.sKurzBez)
        Utility.Deserialize(archive, Me.sBez)
        Utility.Deserialize(archive, Me.iBreite)
        Utility.Deserialize(archive, Me.eMindPreisFeld)
        Utility.Deserialize(archive, Me.eMindFelder)
        Utility.Deserialize(archive, Me.ePreisFeld)
        Utility.Deserialize(archive, Me.sFrei1)
        Utility.Deserialize(archive, Me.ePreisLfm)
        Utility.Deserialize(archive, Me.eMindMassLfm)
        Utility.Deserialize(archive, Me.eAufprAnsS)
        Utility.Deserialize(archive, Me.iKalkbasis)
        Utility.Deserialize(archive, Me.iGlasrabatt)
        Utility.Deserialize(archive, Me.iMinLaengeSpr)
        Utility.Deserialize(archive, Me.iRundenSpr)
        Utility.Deserialize(archive, Me.eAufprAnsR)
        Utility.Deserialize(archive, Me.eAufprAnsG)
        Utility.Deserialize(archive, Me.eSprKrPreis90)
        Utility.Deserialize(archive, Me.eSprKrPreis)
        Utility.Deserialize(archive, Me.eSprTPreis90)
        Utility.Deserialize(archive, Me.eSprTPreis)
        Utility.Deserialize(archive, Me.sFrei2)
      Finally
        ' This runs even when a read throws, so the stream is always closed.
        archive.Flush()
        archive.Close()
      End Try
    End Sub

    '''<summary>
    '''Erzeugt ein Klon dieser Instanz.
    '''</summary>
    Public Function Clone() As UMTBtrWienerSprosse Implements ISimpleCloneable(Of UMTBtrWienerSprosse).Clone
      ' The parameterless constructor provides sFrei1 and sFrei2 with their full lengths before
      ' the Array.Copy calls below.
      Dim result As New UMTBtrWienerSprosse
      result.sKennung = Me.sKennung
      result.iNr = Me.iNr.Clone()
      result.sKurzBez = Me.sKurzBez.Clone()
      result.sBez = Me.sBez.Clone()
      result.iBreite = Me.iBreite.Clone()
      result.eMindPreisFeld = Me.eMindPreisFeld.Clone()
      result.eMindFelder = Me.eMindFelder.Clone()
      result.ePreisFeld = Me.ePreisFeld.Clone()
      Utility.Clone(Me.sFrei1, result.sFrei1)
      result.ePreisLfm = Me.ePreisLfm.Clone()
      result.eMindMassLfm = Me.eMindMassLfm.Clone()
      result.eAufprAnsS = Me.eAufprAnsS.Clone()
      result.iKalkbasis = Me.iKalkbasis.Clone()
      result.iGlasrabatt = Me.iGlasrabatt.Clone()
      result.iMinLaengeSpr = Me.iMinLaengeSpr.Clone()
      result.iRundenSpr = Me.iRundenSpr.Clone()
      result.eAufprAnsR = Me.eAufprAnsR.Clone()
      result.eAufprAnsG = Me.eAufprAnsG.Clone()
      result.eSprKrPreis90 = Me.eSprKrPreis90.Clone()
      result.eSprKrPreis = Me.eSprKrPreis.Clone()
      result.eSprTPreis90 = Me.eSprTPreis90.Clone()
      result.eSprTPreis = Me.eSprTPreis.Clone()
      Utility.Clone(Me.sFrei2, result.sFrei2)
      Return result
    End Function

    '''<summary>
    '''Bestimmt die gespeicherte Größe des UMTBtrWienerSprosse-Objekts in Bytes.
    '''</summary>
    '''<returns>Die Anzahl der Bytes aus denen das UMTBtrWienerSprosse besteht.</returns>
    Public Function SizeOf() As Integer Implements ITransformable.SizeOf
      ' This sums all 23 fields, including the 4-entry and 211-entry unused blocks. Serialize
      ' passes the total to the archive it writes into.
      Dim l_size As Integer = 0

      l_size += Utility.SizeOf(Me.sKennung)
      l_size += Utility.SizeOf(Me.iNr)
      l_size += Utility.SizeOf(Me.sKurzBez)
      l_size += Utility.SizeOf(Me.sBez)
      l_size += Utility.SizeOf(Me.iBreite)
      l_size += Utility.SizeOf(Me.eMindPreisFeld)
      l_size += Utility.SizeOf(Me.eMindFelder)
      l_size += Utility.SizeOf(Me.ePreisFeld)
      l_size += Utility.SizeOf(Me.sFrei1)
      l_size += Utility.SizeOf(Me.ePreisLfm)
      l_size += Utility.SizeOf(Me.eMindMassLfm)
      l_size += Utility.SizeOf(Me.eAufprAnsS)
      l_size += Utility.SizeOf(Me.iKalkbasis)
      l_size += Utility.SizeOf(Me.iGlasrabatt)
      l_size += Utility.SizeOf(Me.iMinLaengeSpr)
      l_size += Utility.SizeOf(Me.iRundenSpr)
      l_size += Utility.SizeOf(Me.eAufprAnsR)
      l_size += Utility.SizeOf(Me.eAufprAnsG)
      l_size += Utility.SizeOf(Me.eSprKrPreis90)
      l_size += Utility.SizeOf(Me.eSprKrPreis)
      l_size += Utility.SizeOf(Me.eSprTPreis90)
      l_size += Utility.SizeOf(Me.eSprTPreis)
      l_size += Utility.SizeOf(Me.sFrei2)

      Return l_size
    End Function

    '''<summary>
    '''Wandelt das UMTBtrWienerSprosse-Objekt in eine Folge von Bytes um.
    '''</summary>
    '''<returns>Ein byte-Array, das das gegenwärtige UMTBtrWienerSprosse-Objekt enthält.</returns>
    Public Function Serialize() As Byte() Implements ITransformable.Serialize
      ' The archive is created with the value of SizeOf, which has to cover every field written
      ' below.
      Dim archive As New Framework.IO.ArchiveStream(Me.SizeOf())
      ' result is only returned after ToArray has succeeded. A failed write leaves with an
      ' exception after the Finally block.
      Dim result As Byte() = Nothing
      Try
        archive.WriteBytes(Utility.Serialize(Me.sKennung))
        archive.WriteBytes(Utility.Serialize(Me.iNr))
        archive.WriteBytes(Utility.Serialize(Me.sKurzBez))
        archive.WriteBytes(Utility.Serialize(Me.sBez))
        archive.WriteBytes(Utility.Serialize(Me.iBreite))
        archive.WriteBytes(Utility.Serialize(Me.eMindPreisFeld))
        archive.WriteBytes(Utility.Serialize(Me.eMindFelder))
        archive.WriteBytes(Utility.Serialize(Me.ePreisFeld))
        archive.WriteBytes(Utility.Serialize(Me.sFrei1))
        archive.WriteBytes(Utility.Serialize(Me.ePreisLfm))
        archive.WriteBytes(Utility.Serialize(Me.eMindMassLfm))
        archive.WriteBytes(Utility.Serialize(Me.eAufprAnsS))
        archive.WriteBytes(Utility.Serialize(Me.iKalkbasis))
        archive.WriteBytes(Utility.Serialize(Me.iGlasrabatt))
        archive.WriteBytes(Utility.Serialize(Me.iMinLaengeSpr))
        archive.WriteBytes(Utility.Serialize(Me.iRundenSpr))
        archive.WriteBytes(Utility.Serialize(Me.eAufprAnsR))
        archive.WriteBytes(Utility.Serialize(Me.eAufprAnsG))
        archive.WriteBytes(Utility.Serialize(Me.eSprKrPreis90))
        archive.WriteBytes(Utility.Serialize(Me.eSprKrPreis))
        archive.WriteBytes(Utility.Serialize(Me.eSprTPreis90))
        archive.WriteBytes(Utility.Serialize(Me.eSprTPreis))
        archive.WriteBytes(Utility.Serialize(Me.sFrei2))

        result = archive.ToArray()
      Finally
        archive.Flush()
        archive.Close()
      End Try
      Return result
    End Function

  End Class

  '''<summary>
  '''Repräsentiert den UmTexte-Record.
  '''</summary>
  <CLSCompliant(True)> _
  Public NotInheritable Class UmTexte
    Implements ISimpleCloneable(Of UmTexte)
    Implements ITransformable

    Private m_schl As New Byte14()
    ''' <summary>
    ''' An upper bound of 19 gives twenty Byte41 text entries after the Byte14 key. Each entry is
    ''' Nothing until the parameterless constructor runs Utility.Initialize on the array.
    ''' </summary>
    Private m_text(19) As Byte41

    '''<summary>
    '''Konstruiert ein UmTexte-Objekt.
    '''</summary>
    Public Sub New()
      Utility.Initialize(Of Byte41)(Me.text)
    End Sub

    '''<summary>
    '''Konstruiert ein UmTexte-Objekt und initialisiert dessen Werte mit denen des angegebenen Archivstroms.
    '''</summary>
    '''<param name="transformation">Die Werte aus denen das UmTexte-Objekt initialisiert werden soll.</param>
    Public Sub New(ByVal transformation As Byte())
      Me.New()
      Me.Deserialize(transformation)
    End Sub


#Region "Property Wrappers"
    '''<summary>
    '''Enthält den Wert des Schl-Feldes des UmTexte-Records.
    '''</summary>
    Public Property schl() As Byte14
      Get
        Return Me.m_schl
      End Get
      Set(ByVal value As Byte14)
        If value Is Nothing Then Throw New ArgumentNullException("value")
        Me.m_schl = value
      End Set
    End Property

    '''<summary>
    '''Enthält den Wert des Text-Feldes des UmTexte-Records.
    '''</summary>
    Public Property text() As Byte41()
      Get
        Return Me.m_text
      End Get
      Set(ByVal value As Byte41())
        If value Is Nothing Then Throw New ArgumentNullException("value")
        ' text always holds twenty entries. To replace fewer lines, the caller has to pass a full
        ' twenty-entry array.
        If Me.m_text.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
        Array.Copy(value, Me.m_text, value.Length)
      End Set
    End Property

#End Region


    '''<summary>
    '''Ruft die Versionsnummer des Typen ab. Typen mit der selben Versionsnummer sind transformierbar.
    '''</summary>
    Public ReadOnly Property Version() As Integer Implements ITransformable.Version
      Get
        Return s_Version
      End Get
    End Property

    Private Const s_Version As Integer = 1

    '''<summary>
    '''Initialisiert das UmTexte-Objekt mit den Werten des bereitgestellten Archivstroms.
    '''</summary>
    '''<param name="transformation">Die Werte aus denen das UmTexte-Objekt initialisiert werden soll.</param>
    Public Sub Deserialize(ByVal transformation As Byte()) Implements ITransformable.Deserialize
      ' The key is read first, then all twenty text entries, matching Serialize.
      Dim archive As New Framework.IO.ArchiveStream(transformation)
      Try
        Utility.Deserialize(archive, Me.schl)
        Utility.Deserialize(archive, Me.text)
      Finally
        ' This runs even when a read throws, so the stream is always closed.
        archive.Flush()
        archive.Close()
      End Try
    End Sub

    '''<summary>
    '''Erzeugt ein Klon dieser Instanz.
    '''</summary>
    Public Function Clone() As UmTexte Implements ISimpleCloneable(Of UmTexte).Clone
      ' The parameterless constructor gives result a twenty-entry text array to copy into.
      Dim result As New UmTexte
      result.schl = Me.schl.Clone()
      Utility.Clone(Of Byte41)(Me.text, result.text)
      Return result
    End Function

    '''<summary>
    '''Bestimmt die gespeicherte Größe des UmTexte-Objekts in Bytes.
    '''</summary>
    '''<returns>Die Anzahl der Bytes aus denen das UmTexte besteht.</returns>
    Public Function SizeOf() As Integer Implements ITransformable.SizeOf
      Dim l_size As Integer = 0

      ' The total is the key size plus all twenty text entries.
      l_size += Utility.SizeOf(Me.schl)
      l_size += Utility.SizeOf(Me.text)

      Return l_size
    End Function

    '''<summary>
    '''Wandelt das UmTexte-Objekt in eine Folge von Bytes um.
    '''</summary>
    '''<returns>Ein byte-Array, das das gegenwärtige UmTexte-Objekt enthält.</returns>
    Public Function Serialize() As Byte() Implements ITransformable.Serialize
      ' The archive is created with the value of SizeOf, so key and text must both be counted
      ' there.
      Dim archive As New Framework.IO.ArchiveStream(Me.SizeOf())
      ' result is only returned after ToArray has succeeded.
      Dim result As Byte() = Nothing
      Try
        archive.WriteBytes(Utility.Serialize(Me.schl))
        archive.WriteBytes(Utility.Serialize(Me.text))

        result = archive.ToArray()
      Finally
        archive.Flush()
        archive.Close()
      End Try
      Return result
    End Function

  End Class

  '''<summary>
  '''Repräsentiert den UMTMK2punkte-Record.
  '''</summary>
  <CLSCompliant(True)> _
  Public NotInheritable Class UMTMK2punkte
    Implements ISimpleCloneable(Of UMTMK2punkte)
    Implements ITransformable

    ''' <summary>
    ''' The stored order is satzart, lgtype, both x entries, both vs entries, schicht, lspnr.
    ''' Deserialize, SizeOf and Serialize follow this order.
    ''' </summary>
    Private m_satzart As New Byte2()
    Private m_lgtype As New Byte2()
    ''' <summary>
    ''' An upper bound of 1 gives x two entries. The same applies to vs below.
    ''' </summary>
    Private m_x(1) As Byte4
    Private m_vs(1) As Byte4
    Private m_schicht As New Byte2()
    Private m_lspnr As New Byte4()

    '''<summary>
    '''Konstruiert ein UMTMK2punkte-Objekt.
    '''</summary>
    Public Sub New()
      ' Only x and vs are arrays. The other fields are created by their New initializers.
      Utility.Initialize(Of Byte4)(Me.x)
      Utility.Initialize(Of Byte4)(Me.vs)
    End Sub

    '''<summary>
    '''Konstruiert ein UMTMK2punkte-Objekt und initialisiert dessen Werte mit denen des angegebenen Archivstroms.
    '''</summary>
    '''<param name="transformation">Die Werte aus denen das UMTMK2punkte-Objekt initialisiert werden soll.</param>
    Public Sub New(ByVal transformation As Byte())
      Me.New()
      Me.Deserialize(transformation)
    End Sub


#Region "Property Wrappers"
    '''<summary>
    '''Enthält den Wert des Satzart-Feldes des UMTMK2punkte-Records.
    '''</summary>
    Public Property satzart() As Byte2
      Get
        Return Me.m_satzart
      End Get
      Set(ByVal value As Byte2)
        If value Is Nothing Then Throw New ArgumentNullException("value")
        Me.m_satzart = value
      End Set
    End Property

    '''<summary>
    '''Enthält den Wert des Lgtype-Feldes des UMTMK2punkte-Records.
    '''</summary>
    Public Property lgtype() As Byte2
      Get
        Return Me.m_lgtype
      End Get
      Set(ByVal value As Byte2)
        If value Is Nothing Then Throw New ArgumentNullException("value")
        Me.m_lgtype = value
      End Set
    End Property

    '''<summary>
    '''Enthält den Wert des X-Feldes des UMTMK2punkte-Records.
    '''</summary>
    Public Property x() As Byte4()
      Get
        Return Me.m_x
      End Get
      Set(ByVal value As Byte4())
        If value Is Nothing Then Throw New ArgumentNullException("value")
        ' x always holds exactly two entries.
        If Me.m_x.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
        Array.Copy(value, Me.m_x, value.Length)
      End Set
    End Property

    '''<summary>
    '''Enthält den Wert des VS-Feldes des UMTMK2punkte-Records.
    '''</summary>
    Public Property vs() As Byte4()
      Get
        Return Me.m_vs
      End Get
      Set(ByVal value As Byte4())
        If value Is Nothing Then Throw New ArgumentNullException("value")
        ' vs always holds exactly two entries.
        If Me.m_vs.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
        Array.Copy(value, Me.m_vs, value.Length)
      End Set
    End Property

    '''<summary>
    '''Enthält den Wert des Schicht-Feldes des UMTMK2punkte-Records.
    '''</summary>
    Public Property schicht() As Byte2
      Get
        Return Me.m_schicht
      End Get
      Set(ByVal value As Byte2)
        If value Is Nothing Then Throw New ArgumentNullException("value")
        Me.m_schicht = value
      End Set
    End Property

    '''<summary>
    '''Enthält den Wert des Lspnr-Feldes des UMTMK2punkte-Records.
    '''</summary>
    Public Property lspnr() As Byte4
      Get
        Return Me.m_lspnr
      End Get
      Set(ByVal value As Byte4)
        If value Is Nothing Then Throw New ArgumentNullException("value")
        Me.m_lspnr = value
      End Set
    End Property

#End Region


    '''<summary>
    '''Ruft die Versionsnummer des Typen ab. Typen mit der selben Versionsnummer sind transformierbar.
    '''</summary>
    Public ReadOnly Property Version() As Integer Implements ITransformable.Version
      Get
        Return s_Version
      End Get
    End Property

    Private Const s_Version As Integer = 1

    '''<summary>
    '''Initialisiert das UMTMK2punkte-Objekt mit den Werten des bereitgestellten Archivstroms.
    '''</summary>
    '''<param name="transformation">Die Werte aus denen das UMTMK2punkte-Objekt initialisiert werden soll.</param>
    Public Sub Deserialize(ByVal transformation As Byte()) Implements ITransformable.Deserialize
      ' The fields are read in the stored order and must match Serialize.
      Dim archive As New Framework.IO.ArchiveStream(transformation)
      Try
        Utility.Deserialize(archive, Me.satzart)
        Utility.Deserialize(archive, Me.lgtype)
        Utility.Deserialize(archive, Me.x)
        Utility.Deserialize(archive, Me.vs)
        Utility.Deserialize(archive, Me.schicht)
        Utility.Deserialize(archive, Me.lspnr)
      Finally
        ' This runs even when a read throws, so the stream is always closed.
        archive.Flush()
        archive.Close()
      End Try
    End Sub

    '''<summary>
    '''Erzeugt ein Klon dieser Instanz.
    '''</summary>
    Public Function Clone() As UMTMK2punkte Implements ISimpleCloneable(Of UMTMK2punkte).Clone
      ' The parameterless constructor gives result two-entry x and vs arrays to copy into.
      Dim result As New UMTMK2punkte
      result.satzart = Me.satzart.Clone()
      result.lgtype = Me.lgtype.Clone()
      Utility.Clone(Of Byte4)(Me.x, result.x)
      Utility.Clone(Of Byte4)(Me.vs, result.vs)
      result.schicht = Me.schicht.Clone()
      result.lspnr = Me.lspnr.Clone()
      Return result
    End Function

    '''<summary>
    '''Bestimmt die gespeicherte Größe des UMTMK2punkte-Objekts in Bytes.
    '''</summary>
    '''<returns>Die Anzahl der Bytes aus denen das UMTMK2punkte besteht.</returns>
    Public Function SizeOf() As Integer Implements ITransformable.SizeOf
      ' Each array field counts both of its entries.
      Dim l_size As Integer = 0

      l_size += Utility.SizeOf(Me.satzart)
      l_size += Utility.SizeOf(Me.lgtype)
      l_size += Utility.SizeOf(Me.x)
      l_size += Utility.SizeOf(Me.vs)
      l_size += Utility.SizeOf(Me.schicht)
      l_size += Utility.SizeOf(Me.lspnr)

      Return l_size
    End Function

    '''<summary>
    '''Wandelt das UMTMK2punkte-Objekt in eine Folge von Bytes um.
    '''</summary>
    '''<returns>Ein byte-Array, das das gegenwärtige UMTMK2punkte-Objekt enthält.</returns>
    Public Function Serialize() As Byte() Implements ITransformable.Serialize
      ' The archive is created with the value of SizeOf, which must cover every field written
      ' below.
      Dim archive As New Framework.IO.ArchiveStream(Me.SizeOf())
      ' result is only returned after ToArray has succeeded.
      Dim result As Byte() = Nothing
      Try
        archive.WriteBytes(Utility.Serialize(Me.satzart))
        archive.WriteBytes(Utility.Serialize(Me.lgtype))
        archive.WriteBytes(Utility.Serialize(Me.x))
        archive.WriteBytes(Utility.Serialize(Me.vs))
        archive.WriteBytes(Utility.Serialize(Me.schicht))
        archive.WriteBytes(Utility.Serialize(Me.lspnr))

        result = archive.ToArray()
      Finally
        archive.Flush()
        archive.Close()
      End Try
      Return result
    End Function

  End Class

End Namespace
