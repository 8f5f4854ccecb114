Namespace Types

   ''' <summary>
   ''' <remarks>
   ''' <para>Listen- einlesen LSM Nummer</para>
   ''' </remarks>
   ''' </summary>
   Public NotInheritable Class UNallgemein
      Implements ISimpleCloneable(Of UNallgemein)

#Region "Members"

      ''' <summary>
      ''' <remarks>
      ''' <para>keine Beschreibung, <quote>Wurde in UML nicht verwendet</quote></para>
      ''' </remarks>
      ''' </summary>
      Private m_lStartLsm As Integer

      ''' <summary>
      ''' <remarks>
      '''   <para>-1 keine Auswahl z.B. bei F5 Definition</para>
      '''   <para>> 1 Bestellnummer</para>
      '''   <para>Speichern aktuellen Listeneinleseattribute der ersten Liste. Wenn was aus dieser Liste ne Profilliste oder ein Flügel 
      ''' oder ein Element angewählt wird, dann wird auch ein Vorschlag aus der gleichen Liste bei der nächsten Anwahl angeboten. Legt
      ''' fest von welcher Liste die neue Eingabeliste kommt. Wird in liste bei S003 gefüllt und wieder =0 gesetzt wenn angezeigt
      ''' worden ist bei S004 .</para>
      '''   <para>Fensterliste --> Einlesen aus Fensterliste genutzt für die Einleseliste. Siehe auch S003/Lspzueinl und des öfteren in
      ''' UMliste.einlesen.aktion Button.eingabe.liste</para>
      ''' </remarks>
      ''' </summary>
      Private m_lLspZuEinl As Integer
      ''' <summary>
      ''' <remarks>
      ''' <para>Anzahl Türblattbauelemente</para>
      ''' </remarks>
      ''' </summary>
      Private m_iAnzTbog As Short

      ''' <summary>
      ''' <remarks>
      ''' <para>Anzahl Türgriffelemente</para>
      ''' </remarks>
      ''' </summary>
      Private m_iAnzTgll As Short
      ''' <summary>
      ''' <remarks>
      '''   <para>0 = undefiniert</para>
      '''   <para>1=oberes Teil</para>
      '''   <para>2 = unteres Teil</para>
      ''' </remarks>
      ''' </summary>
      Private m_iPosart As Short
      ''' <summary>
      ''' <remarks>
      '''   <para>Scrollen ist bei Elementen möglich, die oberhalb und unterhalb des Elements zusammengebaut waren. Wenn
      ''' Segmflgbldanpassen=true ist, muss die Zeichnung neu aufgebaut werden nachdem eine Lichte in einem Segment ein Schreck bekommen
      ''' hat. Ausnahme: Angabe sieht aus als ob der Neuaufbau von segmfigbldanpassen erforderlich wäre, ist aber nicht der Fall
      '''   LsmHoehen_rechnen für Sprossen</para>
      ''' </remarks>
      ''' </summary>
      Private m_bSegmFlgBldAnpassen As Boolean

      ''' <summary>
      ''' <remarks>
      ''' <para>Baugruppe Fert aufbau_BldTeil</para>
      ''' </remarks>
      ''' </summary>
      Private m_bTeileNichtAusgegeben As Boolean
      ''' <summary>
      ''' <remarks>
      ''' <para>eigentlich LsmSegmAnzahl_EleAus, Anzahl der zur Zeit unterhalb des Elements befindlichen
      ''' Segmente, Segmente in Turen 2 Blätter LSMNr wird um 100 erhöht</para>
      ''' </remarks>
      ''' </summary>
      Private m_iSegmAnz As Short
      ''' <summary>
      ''' <remarks>
      '''    <para>Index Flügel</para>
      '''    <para>Bei Türen Fügel = 1 oder Fügel = 2, wenn unteres Blatt.</para>
      ''' </remarks>
      ''' </summary>
      Private m_iIdxFlg As Short
      ''' <summary>
      ''' <remarks>
      '''   <para>Blattindex 1-4 Bei Türen: Blatt = 3 oder Blatt = 4, wenn unteres Blatt.</para>
      '''   <para>Blattindex oder Flügelindex 1-2 Bei Türen gibt es 4 Flügel (je 2 Blätter). Die zugehörigen Blattindizes
      ''' heißen Flügelindices 1-2</para>
      ''' </remarks>
      ''' </summary>
      Private m_iIdxBld As Short
      ''' <summary>
      ''' <remarks>
      '''   <para>Lage im Einkaufslager m_lager_LageGehrung Daten als Text im Einkaufslager Gehrungsnummerntyp eingegeben,
      ''' oder ausgewählt.</para>
      ''' </remarks>
      ''' </summary>
      Private m_iLageGehrungLR(2 - 1, 4 - 1) As Short

      ''' <summary>
      ''' <remarks>
      '''  <para>Das Setzen für Kreuzsprossen in 6Felderteilung</para>
      ''' </remarks>
      ''' </summary>
      Private m_iSprKreuzTyp6 As Short

      ''' <summary>
      ''' <para>Regenschienen mit Elementgeometrie in allgemeinem Abschnitt speichern</para>
      ''' </summary>
      Private m_tRegenSch(4) As THSregenschiene

      ''' <summary>
      ''' <para>Stockabdeckung mit Elementgeometrie in allgemeinem Abschnitt speichern</para>
      ''' </summary>
      Private m_tStockAbd(4) As THSstockabdeckung

      ''' <summary>
      ''' <para>Gummilippe mit Elementgeometrie in allgemeinem Abschnitt speichern</para>
      ''' </summary>
      Private m_tKlinkSch(3, 2) As THSklinkschiene

#End Region

#Region "Construction"

      ''' <summary>
      ''' This class has no byte layout and no Version; it is only copied through Clone. The arrays
      ''' declared with the fields must be filled here before any setter or Clone uses them.
      ''' </summary>
      Public Sub New()
         ' iLageGehrungLR is declared (2 - 1, 4 - 1), that is 2 × 4 = 8 entries, all set to 0
         ' here.
         Utility.Initialize(m_iLageGehrungLR, CShort(0))
         ' Declared by upper bound: tRegenSch(4) and tStockAbd(4) hold five entries each,
         ' tKlinkSch(3, 2) holds 4 × 3 = 12.
         Utility.Initialize(tRegenSch)
         Utility.Initialize(tStockAbd)
         Utility.Initialize(tKlinkSch)
      End Sub

#End Region

#Region "Properties"

      Public Property lStartLsm() As Integer
         Get
            Return m_lStartLsm
         End Get
         Set(value As Integer)
            m_lStartLsm = value
         End Set
      End Property
      ''' <summary>
      ''' <remarks>
      ''' <para>-1 keine Auswahl z.B. bei F5 Definition</para>
      ''' <para>> 1 Bestellnummer</para>
      ''' <para>Speichern aktuellen Listeneinleseattribute der ersten Liste. Wenn was aus dieser Liste ne Profilliste oder ein Flügel 
      ''' oder ein Element angewählt wird, dann wird auch ein Vorschlag aus der gleichen Liste bei der nächsten Anwahl angeboten. Legt
      ''' fest von welcher Liste die neue Eingabeliste kommt. Wird in liste bei S003 gefüllt und wieder =0 gesetzt wenn angezeigt
      ''' worden ist bei S004 .</para>
      ''' <para>Fensterliste --> Einlesen aus Fensterliste genutzt für die Einleseliste. Siehe auch S003/Lspzueinl und des öfteren in
      ''' UMliste.einlesen.aktion Button.eingabe.liste</para>
      ''' </remarks>
      ''' </summary>
      Public Property lLspZuEinl() As Integer
         Get
            Return m_lLspZuEinl
         End Get
         Set(value As Integer)
            m_lLspZuEinl = value
         End Set
      End Property

      ''' <summary>
      ''' <remarks>
      ''' <para>Anzahl Türblattbauelemente</para>
      ''' </remarks>
      ''' </summary>
      Public Property iAnzTbog() As Short
         Get
            Return m_iAnzTbog
         End Get
         Set(value As Short)
            m_iAnzTbog = value
         End Set
      End Property

      ''' <summary>
      ''' <remarks>
      ''' <para>Anzahl Türgriffelemente</para>
      ''' </remarks>
      ''' </summary>
      Public Property iAnzTgll() As Short
         Get
            Return m_iAnzTgll
         End Get
         Set(value As Short)
            m_iAnzTgll = value
         End Set
      End Property

      ''' <summary>
      ''' <remarks>
      '''   <para>0 = undefiniert</para>
      '''   <para>1=oberes Teil</para>
      '''   <para>2 = unteres Teil</para>
      ''' </remarks>
      ''' </summary>
      Public Property iPosart() As Short
         Get
            Return m_iPosart
         End Get
         Set(value As Short)
            m_iPosart = value
         End Set
      End Property

      ''' <summary>
      ''' <remarks>
      '''   <para>Scrollen ist bei Elementen möglich, die oberhalb und unterhalb des Elements zusammengebaut waren. Wenn
      ''' Segmflgbldanpassen=true ist, muss die Zeichnung neu aufgebaut werden nachdem eine Lichte in einem Segment ein Schreck bekommen
      ''' hat. Ausnahme: Angabe sieht aus als ob der Neuaufbau von segmfigbldanpassen erforderlich wäre, ist aber nicht der Fall
      '''   LsmHoehen_rechnen für Sprossen</para>
      ''' </remarks>
      ''' </summary>
      Public Property bSegmFlgBldAnpassen() As Boolean
         Get
            Return m_bSegmFlgBldAnpassen
         End Get
         Set(value As Boolean)
            m_bSegmFlgBldAnpassen = value
         End Set
      End Property


      ''' <summary>
      ''' <remarks>
      ''' <para>Baugruppe Fert aufbau_BldTeil</para>
      ''' </remarks>
      ''' </summary>
      Public Property bTeileNichtAusgegeben() As Boolean
         Get
            Return m_bTeileNichtAusgegeben
         End Get
         Set(value As Boolean)
            m_bTeileNichtAusgegeben = value
         End Set
      End Property

      ''' <summary>
      ''' <remarks>
      ''' <para>eigentlich LsmSegmAnzahl_EleAus, Anzahl der zur Zeit unterhalb des Elements befindlichen
      ''' Segmente, Segmente in Turen 2 Blätter LSMNr wird um 100 erhöht</para>
      ''' </remarks>
      ''' </summary>
      Public Property iSegmAnz() As Short
         Get
            Return m_iSegmAnz
         End Get
         Set(value As Short)
            m_iSegmAnz = value
         End Set
      End Property

      ''' <summary>
      ''' <remarks>
      '''   <para>Index Flügel</para>
      '''   <para>Bei Türen Fügel = 1 oder Fügel = 2, wenn unteres Blatt.</para>
      ''' </remarks>
      ''' </summary>
      Public Property iIdxFlg() As Short
         Get
            Return m_iIdxFlg
         End Get
         Set(value As Short)
            m_iIdxFlg = value
         End Set
      End Property

      ''' <summary>
      ''' <remarks>
      ''' <para>Blattindex 1-4 Bei Türen: Blatt = 3 oder Blatt = 4, wenn unteres Blatt.</para>
      ''' <para>Blattindex oder Flügelindex 1-2 Bei Türen gibt es 4 Flügel (je 2 Blätter). Die zugehörigen Blattindizes
      '''  heißen Flügelindices 1-2</para>
      ''' </remarks>
      ''' </summary>
      Public Property iIdxBld() As Short
         Get
            Return m_iIdxBld
         End Get
         Set(value As Short)
            m_iIdxBld = value
         End Set
      End Property

      ''' <summary>
      ''' <remarks>
      '''   <para>Lage im Einkaufslager m_lager_LageGehrung Daten als Text im Einkaufslager Gehrungsnummerntyp eingegeben,
      '''  oder ausgewählt.</para>
      ''' </remarks>
      ''' </summary>
      Public Property iLageGehrungLR() As Short(,)
         Get
            ' Returns the live array; writes through it change this record directly.
            Return m_iLageGehrungLR
         End Get
         Set(value As Short(,))
            If value Is Nothing Then
               Throw New ArgumentNullException("value")
            End If
            ' Only the total Length is compared, not each dimension, so any 8-entry Short(,)
            ' passes. Array.Copy treats both arrays as flat in row-major order: from a 4 × 2
            ' value, value(1,0) is flat index 2 and lands in (0,2).
            If m_iLageGehrungLR.Length <> value.Length Then
               Throw New ArgumentOutOfRangeException("value")
            End If
            ' Copies into the existing array, so the array instance owned by this record never
            ' changes.
            Array.Copy(value, Me.m_iLageGehrungLR, value.Length)
         End Set
      End Property

      ''' <summary>
      ''' <remarks>
      ''' <para>Das Setzen für Kreuzsprossen in 6Felderteilung</para>
      ''' </remarks>
      ''' </summary>
      Public Property iSprKreuzTyp6() As Short
         Get
            Return m_iSprKreuzTyp6
         End Get
         Set(value As Short)
            m_iSprKreuzTyp6 = value
         End Set
      End Property

      ''' <summary>
      ''' <para>Regenschienen mit Elementgeometrie in allgemeinem Abschnitt speichern</para>
      ''' </summary>
      Public Property tRegenSch() As THSregenschiene()
         Get
            Return m_tRegenSch
         End Get
         Set(value As THSregenschiene())
            If value Is Nothing Then
               Throw New ArgumentNullException("value")
            End If
            ' Length must be five; the values are copied into the existing array, which this
            ' record keeps for its whole life.
            If m_tRegenSch.Length <> value.Length Then
               Throw New ArgumentOutOfRangeException("value")
            End If
            Array.Copy(value, Me.m_tRegenSch, value.Length)
         End Set
      End Property
      ''' <summary>
      ''' <para>Stockabdeckung mit Elementgeometrie in allgemeinem Abschnitt speichern</para>
      ''' </summary>
      Public Property tStockAbd() As THSstockabdeckung()
         Get
            Return m_tStockAbd
         End Get
         Set(value As THSstockabdeckung())
            If value Is Nothing Then
               Throw New ArgumentNullException("value")
            End If
            ' Length must be five, as for tRegenSch; the existing array is kept and overwritten.
            If m_tStockAbd.Length <> value.Length Then
               Throw New ArgumentOutOfRangeException("value")
            End If
            Array.Copy(value, Me.m_tStockAbd, value.Length)
         End Set
      End Property
      ''' <summary>
      ''' <para>Gummilippe mit Elementgeometrie in allgemeinem Abschnitt speichern</para>
      ''' </summary>
      Public Property tKlinkSch() As THSklinkschiene(,)
         Get
            Return m_tKlinkSch
         End Get
         Set(value As THSklinkschiene(,))
            If value Is Nothing Then
               Throw New ArgumentNullException("value")
            End If
            ' Only the total of 12 entries is checked, so any 12-entry THSklinkschiene(,) passes,
            ' copied flat in row-major order as for iLageGehrungLR.
            If m_tKlinkSch.Length <> value.Length Then
               Throw New ArgumentOutOfRangeException("value")
            End If
            Array.Copy(value, Me.m_tKlinkSch, value.Length)
         End Set
      End Property

#End Region

#Region "Serialization / Deserialization"

      Public Function Clone() As UNallgemein Implements ISimpleCloneable(Of UNallgemein).Clone
         ' result comes from the constructor, so all its arrays already exist with the right sizes
         ' before the copies below.
         Dim result As New UNallgemein

         result.lStartLsm = Me.lStartLsm
         result.lLspZuEinl = Me.lLspZuEinl
         result.iAnzTbog = Me.iAnzTbog
         result.iAnzTgll = Me.iAnzTgll
         result.iPosart = Me.iPosart
         result.bSegmFlgBldAnpassen = Me.bSegmFlgBldAnpassen
         result.bTeileNichtAusgegeben = Me.bTeileNichtAusgegeben
         result.iSegmAnz = Me.iSegmAnz
         result.iIdxFlg = Me.iIdxFlg
         result.iIdxBld = Me.iIdxBld
         ' Short entries are copied by value into the result's own array, so the copy is
         ' independent of this one.
         Array.Copy(Me.iLageGehrungLR, result.iLageGehrungLR, Me.iLageGehrungLR.Length)
         result.iSprKreuzTyp6 = Me.iSprKreuzTyp6
         ' The THS arrays go through Utility.Clone into the result's already initialized arrays
         ' rather than through the setters.
         Utility.Clone(Me.tRegenSch, result.tRegenSch)
         Utility.Clone(Me.tStockAbd, result.tStockAbd)
         Utility.Clone(Me.tKlinkSch, result.tKlinkSch)

         Return result
      End Function

#End Region
   End Class

End Namespace
