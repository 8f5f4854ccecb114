' Two more fixed-layout records are converted to and from byte arrays through ITransformable.
' UMCSaftmerkX is a long sequence of single bytes, Byte2, Byte4, Byte6X and Byte11X values and
' three four-slot arrays. UMEbeneMkTeil is one Byte1 followed by six Byte4 values. In each class,
' one member order runs through Deserialize, SizeOf and Serialize, and that order is the byte
' layout: adding, removing or moving a member means changing all three together, and Clone as
' well. Serialize sizes its ArchiveStream from SizeOf before writing. Neither class writes its
' Version into the bytes.
Imports Telbetra.Framework
Imports Telbetra.Framework.IO
Imports Telbetra.Framework.Interop.Win32
Imports Telbetra.Construction.Types

Namespace Types

#Region "UMCSaftmerkX:"
  '''<summary>
  '''User Memory Constant Part - variable Features    "Saftmerkmale", "Features Constant"
  '''</summary>
  Public NotInheritable Class UMCSaftmerkX
    Implements ISimpleCloneable(Of UMCSaftmerkX), ITransformable

#Region "Fields:"

    ' == fields ==
    Private m_gstatus As Byte
    Private m_vstatus As Byte
    Private m_bldr As New Byte2  'iRadienCodeVorne  iBoenReifenV
    ''' <summary>
    ''' Four slots, indices 0 to 3. Like aprofil and iEkV, the declaration fixes the length the
    ''' setter later enforces, and the elements stay Nothing until the constructor initializes them.
    ''' </summary>
    Private m_iUmV(3) As Byte2  'ifseiT 1 bis 4 iU  ; es sind nur die bearbeiteten Ecken mit aktuellen Umleimerwerten besetzt
    Private m_tw As New Byte2  'Teilerweiterung in hsm - .tabelle z Vorstellung restanteil
    Private m_ts As New Byte2  'Teilersteuerung
    Private m_webene As New Byte2  'ifseiT - von iWE (webene, Auswahl des Bohrwerkzeugs
    Private m_sebene As New Byte2  'ifseiT - von iSE (sebene, Auswahl des Bohrwerkzeugs
    Private m_rechteck As Byte  '  in H2.mrecht
    Private m_falzecke As Byte  '  iFalzecke (i. Me. der H3)
    Private m_vorrangbogen As Byte  '  iBVorOrt (in Merkplatte 1 im 5. bit
    Private m_steuaufdH As Byte  '  h3.mkplt(0).S5.4 = auftragsbkz  >DEL<
    Private m_steuaufdK As Byte  '  h3.mkplt(1).S3.4 = auftragsbkz  >DEL<
    ''' <summary>
    ''' Four Byte11X slots. Being a reference type, they start as Nothing and are filled by
    ''' Utility.Initialize in the parameterless constructor.
    ''' </summary>
    Private m_aprofil(3) As Byte11X  'iAk ==> aprofil

    Private m_estatus As Byte  ' E-Platte Le/Sa/Hb       bbbbbbbb

    Private m_merkmal5 As Byte  '   bittest:  ***>fertigungshinweis='Einstellen NP Rd, RR'

    ''' <summary>
    ''' Four Byte2 slots, the last array in the layout. It is serialized after merkmal5 and before
    ''' sRolladensystem.
    ''' </summary>
    Private m_iEkV(3) As Byte2  '      2. Ebene "EkVls, Eckenkontakt (uneinheitlicher Umleimer) bei 4 ZuTr-Sätzen
    Private m_sRolladensystem As New Byte11X  '  Bezeichnung des RS
    Private m_sRolladenMassBasis As Byte
    Private m_eLichteRahmen As New Byte4
    Private m_bRolladenAenderung As New Byte2
    Private m_iWoEckigRund As New Byte2
    Private m_iModusEckigRund As New Byte2
    Private m_sStichEckigRund As New Byte6X

#End Region

#Region "Constructors:"

    ' == constructors ==
    Public Sub New()
      ' Prepares only the three arrays, whose elements would otherwise be Nothing. The
      ' object-valued scalar members already have instances from their New initializers on the
      ' fields.
      Utility.Initialize(Me.iUmV)
      Utility.Initialize(Me.aprofil)
      Utility.Initialize(Me.iEkV)
    End Sub
    ''' <summary>
    ''' Field initializers run before this body, so the scalar object members exist when Deserialize
    ''' fills them. The order of members in the buffer must match Serialize exactly.
    ''' </summary>
    Public Sub New(ByVal transformation() As Byte)

      Me.Deserialize(transformation)

    End Sub

#End Region

#Region "Properties:"

    Public Property gstatus() As Byte
      Get
        Return m_gstatus
      End Get
      Set(ByVal value As Byte)
        m_gstatus = value
      End Set
    End Property
    Public Property vstatus() As Byte
      Get
        Return m_vstatus
      End Get
      Set(ByVal value As Byte)
        m_vstatus = value
      End Set
    End Property
    ''' <summary>
    ''' Nothing is refused here and in the other object setters because Clone, SizeOf and Serialize
    ''' call members on these values without checking them first.
    ''' </summary>
    Public Property bldr() As Byte2
      Get
        Return m_bldr
      End Get
      Set(ByVal value As Byte2)
        If value Is Nothing Then
          Throw New ArgumentNullException("value")
        End If
        m_bldr = value
      End Set
    End Property
    ''' <summary>
    ''' The getter returns the internal array, so callers change entries in place. The setter never
    ''' replaces the array object; it only copies entries into it.
    ''' </summary>
    Public Property iUmV() As Byte2()
      Get
        Return m_iUmV
      End Get
      Set(ByVal value() As Byte2)
        If value Is Nothing Then
          Throw New ArgumentNullException("value")
        End If
        ' Exactly four elements are required, from m_iUmV(3). A five-element array throws
        ' ArgumentOutOfRangeException and leaves the current entries unchanged.
        If m_iUmV.Length <> value.Length Then
          Throw New ArgumentOutOfRangeException("value")
        End If
        ' Array.Copy copies references, so afterwards this record and the caller's array share the
        ' same Byte2 objects until one side is reassigned.
        Array.Copy(value, m_iUmV, value.Length)
      End Set
    End Property
    Public Property tw() As Byte2
      Get
        Return m_tw
      End Get
      Set(ByVal value As Byte2)
        If value Is Nothing Then
          Throw New ArgumentNullException("value")
        End If
        m_tw = value
      End Set
    End Property
    Public Property ts() As Byte2
      Get
        Return m_ts
      End Get
      Set(ByVal value As Byte2)
        If value Is Nothing Then
          Throw New ArgumentNullException("value")
        End If
        m_ts = value
      End Set
    End Property
    Public Property webene() As Byte2
      Get
        Return m_webene
      End Get
      Set(ByVal value As Byte2)
        If value Is Nothing Then
          Throw New ArgumentNullException("value")
        End If
        m_webene = value
      End Set
    End Property
    Public Property sebene() As Byte2
      Get
        Return m_sebene
      End Get
      Set(ByVal value As Byte2)
        If value Is Nothing Then
          Throw New ArgumentNullException("value")
        End If
        m_sebene = value
      End Set
    End Property
    ''' <summary>
    ''' Single-byte members have no validation. Any value from 0 to 255 is stored and later written
    ''' as is.
    ''' </summary>
    Public Property rechteck() As Byte
      Get
        Return m_rechteck
      End Get
      Set(ByVal value As Byte)
        m_rechteck = value
      End Set
    End Property
    ''' <summary>
    ''' (i. Me. der H3)
    ''' </summary>
    Public Property falzecke() As Byte
      Get
        Return m_falzecke
      End Get
      Set(ByVal value As Byte)
        m_falzecke = value
      End Set
    End Property
    ''' <summary>
    ''' in Merkplatte 1 im 5. bit (0=rechts, 1=links
    ''' </summary>
    Public Property vorrangbogen() As Byte
      Get
        Return m_vorrangbogen
      End Get
      Set(ByVal value As Byte)
        m_vorrangbogen = value
      End Set
    End Property
    ''' <summary>
    ''' = auftragsbkz  >DEL<
    ''' </summary>
    Public Property steuaufdH() As Byte
      Get
        Return m_steuaufdH
      End Get
      Set(ByVal value As Byte)
        m_steuaufdH = value
      End Set
    End Property
    ''' <summary>
    ''' = auftragsbkz  >DEL<
    ''' </summary>
    Public Property steuaufdK() As Byte
      Get
        Return m_steuaufdK
      End Get
      Set(ByVal value As Byte)
        m_steuaufdK = value
      End Set
    End Property
    ''' <summary>
    ''' Follows the same rules as iUmV: the live array is returned, four entries are required on
    ''' set, and entries are copied into the existing array.
    ''' </summary>
    Public Property aprofil() As Byte11X()
      Get
        Return m_aprofil
      End Get
      Set(ByVal value() As Byte11X)
        If value Is Nothing Then
          Throw New ArgumentNullException("value")
        End If
        If m_aprofil.Length <> value.Length Then
          Throw New ArgumentOutOfRangeException("value")
        End If
        ' Only references to the caller's Byte11X objects are copied, so later edits through
        ' either array reach the same objects.
        Array.Copy(value, m_aprofil, value.Length)
      End Set
    End Property
    Public Property estatus() As Byte
      Get
        Return m_estatus
      End Get
      Set(ByVal value As Byte)
        m_estatus = value
      End Set
    End Property
    Public Property merkmal5() As Byte
      Get
        Return m_merkmal5
      End Get
      Set(ByVal value As Byte)
        m_merkmal5 = value
      End Set
    End Property
    ''' <summary>
    ''' 2. Ebene "EkVls, Eckenkontakt (uneinheitlicher Umleimer) bei 4 ZuTr-Sätzen
    ''' </summary>
    Public Property iEkV() As Byte2()
      Get
        Return m_iEkV
      End Get
      Set(ByVal value() As Byte2)
        If value Is Nothing Then
          Throw New ArgumentNullException("value")
        End If
        If m_iEkV.Length <> value.Length Then
          Throw New ArgumentOutOfRangeException("value")
        End If
        ' The length was checked above, so exactly four references land in the existing array.
        Array.Copy(value, m_iEkV, value.Length)
      End Set
    End Property
    ''' <summary>
    ''' Bezeichnung des RS
    ''' </summary>
    Public Property sRolladensystem() As Byte11X
      Get
        ' Returned directly, so edits to the returned object change this record without going
        ' through the setter.
        Return m_sRolladensystem
      End Get
      Set(ByVal value As Byte11X)
        If value Is Nothing Then
          Throw New ArgumentNullException("value")
        End If
        m_sRolladensystem = value
      End Set
    End Property
    Public Property sRolladenMassBasis() As Byte
      Get
        Return m_sRolladenMassBasis
      End Get
      Set(ByVal value As Byte)
        m_sRolladenMassBasis = value
      End Set
    End Property
    Public Property eLichteRahmen() As Byte4
      Get
        Return m_eLichteRahmen
      End Get
      Set(ByVal value As Byte4)
        If value Is Nothing Then
          Throw New ArgumentNullException("value")
        End If
        m_eLichteRahmen = value
      End Set
    End Property
    Public Property bRolladenAenderung() As Byte2
      Get
        Return m_bRolladenAenderung
      End Get
      Set(ByVal value As Byte2)
        If value Is Nothing Then
          Throw New ArgumentNullException("value")
        End If
        m_bRolladenAenderung = value
      End Set
    End Property
    Public Property iWoEckigRund() As Byte2
      Get
        Return m_iWoEckigRund
      End Get
      Set(ByVal value As Byte2)
        If value Is Nothing Then
          Throw New ArgumentNullException("value")
        End If
        m_iWoEckigRund = value
      End Set
    End Property
    Public Property iModusEckigRund() As Byte2
      Get
        Return m_iModusEckigRund
      End Get
      Set(ByVal value As Byte2)
        If value Is Nothing Then
          Throw New ArgumentNullException("value")
        End If
        m_iModusEckigRund = value
      End Set
    End Property
    Public Property sStichEckigRund() As Byte6X
      Get
        Return m_sStichEckigRund
      End Get
      Set(ByVal value As Byte6X)
        If value Is Nothing Then
          Throw New ArgumentNullException("value")
        End If
        m_sStichEckigRund = value
      End Set
    End Property

#End Region

#Region "ITransformable:"

    Private Const s_Version As Integer = 1
    ''' <summary>
    ''' Reports the constant only. Version is not part of the serialized bytes, so a buffer carries
    ''' no sign of which layout wrote it.
    ''' </summary>
    Public ReadOnly Property Version() As Integer Implements ITransformable.Version
      Get
        Return UMCSaftmerkX.s_Version
      End Get
    End Property
    Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
      ' The stream is opened over the whole buffer, so the record must start at its first byte.
      Dim archiveStream As New ArchiveStream(transformation)
      Try
        ' Members are read in exactly the order Serialize writes them. If a read throws partway,
        ' members read before it keep their new values, and the Finally block still flushes and
        ' closes the stream.
        Utility.Deserialize(archiveStream, Me.gstatus)
        Utility.Deserialize(archiveStream, Me.vstatus)
        Utility.Deserialize(archiveStream, Me.bldr)
        Utility.Deserialize(archiveStream, Me.iUmV)
        Utility.Deserialize(archiveStream, Me.tw)
        Utility.Deserialize(archiveStream, Me.ts)
        Utility.Deserialize(archiveStream, Me.webene)
        Utility.Deserialize(archiveStream, Me.sebene)
        Utility.Deserialize(archiveStream, Me.rechteck)
        Utility.Deserialize(archiveStream, Me.falzecke)
        Utility.Deserialize(archiveStream, Me.vorrangbogen)
        Utility.Deserialize(archiveStream, Me.steuaufdH)
        Utility.Deserialize(archiveStream, Me.steuaufdK)
        Utility.Deserialize(archiveStream, Me.aprofil)
        Utility.Deserialize(archiveStream, Me.estatus)
        Utility.Deserialize(archiveStream, Me.merkmal5)
        Utility.Deserialize(archiveStream, Me.iEkV)
        Utility.Deserialize(archiveStream, Me.sRolladensystem)
        Utility.Deserialize(archiveStream, Me.sRolladenMassBasis)
        Utility.Deserialize(archiveStream, Me.eLichteRahmen)
        Utility.Deserialize(archiveStream, Me.bRolladenAenderung)
        Utility.Deserialize(archiveStream, Me.iWoEckigRund)
        Utility.Deserialize(archiveStream, Me.iModusEckigRund)
        Utility.Deserialize(archiveStream, Me.sStichEckigRund)
      Finally
        archiveStream.Flush()
        archiveStream.Close()
      End Try
    End Sub
    ''' <summary>
    ''' Byte members copy by value, and object members through their own Clone. The three arrays go
    ''' through Utility.Clone into the copy's freshly initialized arrays, so no array object is
    ''' shared with the original.
    ''' </summary>
    Public Function Clone() As UMCSaftmerkX Implements ISimpleCloneable(Of UMCSaftmerkX).Clone
      Dim copy As New UMCSaftmerkX
      copy.gstatus = Me.gstatus
      copy.vstatus = Me.vstatus
      copy.bldr = Me.bldr.Clone
      ' The target array already exists because the copy's constructor ran Utility.Initialize on
      ' it.
      Utility.Clone(Me.iUmV, copy.iUmV)
      copy.tw = Me.tw.Clone
      copy.ts = Me.ts.Clone
      copy.webene = Me.webene.Clone
      copy.sebene = Me.sebene.Clone
      copy.rechteck = Me.rechteck
      copy.falzecke = Me.falzecke
      copy.vorrangbogen = Me.vorrangbogen
      copy.steuaufdH = Me.steuaufdH
      copy.steuaufdK = Me.steuaufdK
      Utility.Clone(Me.aprofil, copy.aprofil)
      copy.estatus = Me.estatus
      copy.merkmal5 = Me.merkmal5
      Utility.Clone(Me.iEkV, copy.iEkV)
      copy.sRolladensystem = Me.sRolladensystem.Clone
      copy.sRolladenMassBasis = Me.sRolladenMassBasis
      copy.eLichteRahmen = Me.eLichteRahmen.Clone
      copy.bRolladenAenderung = Me.bRolladenAenderung.Clone
      copy.iWoEckigRund = Me.iWoEckigRund.Clone
      copy.iModusEckigRund = Me.iModusEckigRund.Clone
      copy.sStichEckigRund = Me.sStichEckigRund.Clone
      Return copy
    End Function
    ''' <summary>
    ''' Sums the size of every member in layout order, starting from 0. Serialize uses the total as
    ''' the stream's capacity, so it must cover exactly what the Utility.Serialize calls emit.
    ''' </summary>
    Public Function SizeOf() As Integer Implements ITransformable.SizeOf
      Return _
        0 _
        + Utility.SizeOf(Me.gstatus) _
        + Utility.SizeOf(Me.vstatus) _
        + Utility.SizeOf(Me.bldr) _
        + Utility.SizeOf(Me.iUmV) _
        + Utility.SizeOf(Me.tw) _
        + Utility.SizeOf(Me.ts) _
        + Utility.SizeOf(Me.webene) _
        + Utility.SizeOf(Me.sebene) _
        + Utility.SizeOf(Me.rechteck) _
        + Utility.SizeOf(Me.falzecke) _
        + Utility.SizeOf(Me.vorrangbogen) _
        + Utility.SizeOf(Me.steuaufdH) _
        + Utility.SizeOf(Me.steuaufdK) _
        + Utility.SizeOf(Me.aprofil) _
        + Utility.SizeOf(Me.estatus) _
        + Utility.SizeOf(Me.merkmal5) _
        + Utility.SizeOf(Me.iEkV) _
        + Utility.SizeOf(Me.sRolladensystem) _
        + Utility.SizeOf(Me.sRolladenMassBasis) _
        + Utility.SizeOf(Me.eLichteRahmen) _
        + Utility.SizeOf(Me.bRolladenAenderung) _
        + Utility.SizeOf(Me.iWoEckigRund) _
        + Utility.SizeOf(Me.iModusEckigRund) _
        + Utility.SizeOf(Me.sStichEckigRund)
    End Function
    Public Function Serialize() As Byte() Implements ITransformable.Serialize
      ' Sized up front from SizeOf. A member added to the writes below but not to SizeOf would
      ' make the two disagree.
      Dim archiveStream As New ArchiveStream(Me.SizeOf)
      Dim transformation() As Byte = Nothing
      Try
        archiveStream.WriteBytes(Utility.Serialize(Me.gstatus))
        archiveStream.WriteBytes(Utility.Serialize(Me.vstatus))
        archiveStream.WriteBytes(Utility.Serialize(Me.bldr))
        archiveStream.WriteBytes(Utility.Serialize(Me.iUmV))
        archiveStream.WriteBytes(Utility.Serialize(Me.tw))
        archiveStream.WriteBytes(Utility.Serialize(Me.ts))
        archiveStream.WriteBytes(Utility.Serialize(Me.webene))
        archiveStream.WriteBytes(Utility.Serialize(Me.sebene))
        archiveStream.WriteBytes(Utility.Serialize(Me.rechteck))
        archiveStream.WriteBytes(Utility.Serialize(Me.falzecke))
        archiveStream.WriteBytes(Utility.Serialize(Me.vorrangbogen))
        archiveStream.WriteBytes(Utility.Serialize(Me.steuaufdH))
        archiveStream.WriteBytes(Utility.Serialize(Me.steuaufdK))
        archiveStream.WriteBytes(Utility.Serialize(Me.aprofil))
        archiveStream.WriteBytes(Utility.Serialize(Me.estatus))
        archiveStream.WriteBytes(Utility.Serialize(Me.merkmal5))
        archiveStream.WriteBytes(Utility.Serialize(Me.iEkV))
        archiveStream.WriteBytes(Utility.Serialize(Me.sRolladensystem))
        archiveStream.WriteBytes(Utility.Serialize(Me.sRolladenMassBasis))
        archiveStream.WriteBytes(Utility.Serialize(Me.eLichteRahmen))
        archiveStream.WriteBytes(Utility.Serialize(Me.bRolladenAenderung))
        archiveStream.WriteBytes(Utility.Serialize(Me.iWoEckigRund))
        archiveStream.WriteBytes(Utility.Serialize(Me.iModusEckigRund))
        archiveStream.WriteBytes(Utility.Serialize(Me.sStichEckigRund))

        ' Taken only after all members are written. On failure the exception leaves after the
        ' Finally block, so the Return below is not reached.
        transformation = archiveStream.ToArray
      Finally
        archiveStream.Flush()
        archiveStream.Close()
      End Try
      Return transformation
    End Function

#End Region

  End Class
#End Region

#Region "UMEbeneMkTeil:"
  '''<summary>
  '''Teil von Saftmerk für 2. Ebene SæftmerkPlatte
  '''</summary>
  Public NotInheritable Class UMEbeneMkTeil
    Implements ISimpleCloneable(Of UMEbeneMkTeil), ITransformable

#Region "Fields:"

    ' == fields ==
    Private m_sKenn As New Byte1  'Kennzeichnung "aAbBcCuU "
    ''' <summary>
    ''' Like the other Byte4 members, it gets its own instance at construction, so the byte
    ''' constructor can fill it in place.
    ''' </summary>
    Private m_lLSPnr As New Byte4  'Platten-LSP akt Nummer
    Private m_eAchse As New Byte4  'Massesystem:Achskreuz der E-Plattenteile
    Private m_eBreite As New Byte4  'zuTR Optimierung ExistTr bzw, Werkzeug
    Private m_eFalzL As New Byte4  'Falzbreite E-Plattenteil L
    Private m_eFalzR As New Byte4  'Falzbreite E-Plattenteil R
    Private m_eKoppl As New Byte4  'Koppeln E-Platte
#End Region

    'See: UMEbeneMkTeil - eigentlich die Auftragdetails:

#Region "Constructors:"

    ' == constructors ==
    Public Sub New()
    End Sub
    Public Sub New(ByVal transformation() As Byte)

      Me.Deserialize(transformation)

    End Sub

#End Region

#Region "Properties:"

    Public Property sKenn() As Byte1
      Get
        Return m_sKenn
      End Get
      Set(ByVal value As Byte1)
        m_sKenn = value
      End Set
    End Property
    ''' <summary>
    ''' The Byte4 setters refuse Nothing because Clone, SizeOf and Serialize call members on these
    ''' values without checking.
    ''' </summary>
    Public Property lLSPnr() As Byte4
      Get
        Return m_lLSPnr
      End Get
      Set(ByVal value As Byte4)
        If value Is Nothing Then
          Throw New ArgumentNullException("value")
        End If
        m_lLSPnr = value
      End Set
    End Property
    Public Property eAchse() As Byte4
      Get
        Return m_eAchse
      End Get
      Set(ByVal value As Byte4)
        If value Is Nothing Then
          Throw New ArgumentNullException("value")
        End If
        m_eAchse = value
      End Set
    End Property
    Public Property eBreite() As Byte4
      Get
        Return m_eBreite
      End Get
      Set(ByVal value As Byte4)
        If value Is Nothing Then
          Throw New ArgumentNullException("value")
        End If
        m_eBreite = value
      End Set
    End Property
    Public Property eFalzL() As Byte4
      Get
        Return m_eFalzL
      End Get
      Set(ByVal value As Byte4)
        If value Is Nothing Then
          Throw New ArgumentNullException("value")
        End If
        m_eFalzL = value
      End Set
    End Property
    Public Property eFalzR() As Byte4
      Get
        Return m_eFalzR
      End Get
      Set(ByVal value As Byte4)
        If value Is Nothing Then
          Throw New ArgumentNullException("value")
        End If
        m_eFalzR = value
      End Set
    End Property
    Public Property eKoppl() As Byte4
      Get
        Return m_eKoppl
      End Get
      Set(ByVal value As Byte4)
        If value Is Nothing Then
          Throw New ArgumentNullException("value")
        End If
        m_eKoppl = value
      End Set
    End Property

#End Region

#Region "ITransformable:"

    Private Const s_Version As Integer = 1
    ''' <summary>
    ''' Reports the constant only. The byte layout written by Serialize carries no version.
    ''' </summary>
    Public ReadOnly Property Version() As Integer Implements ITransformable.Version
      Get
        Return UMEbeneMkTeil.s_Version
      End Get
    End Property
    Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
      ' Reads sKenn first and then the six Byte4 members, in the same order Serialize writes and
      ' SizeOf counts them. A failure partway leaves earlier members replaced, and the stream is
      ' still closed.
      Dim archiveStream As New ArchiveStream(transformation)
      Try
        Utility.Deserialize(archiveStream, Me.sKenn)
        Utility.Deserialize(archiveStream, Me.lLSPnr)
        Utility.Deserialize(archiveStream, Me.eAchse)
        Utility.Deserialize(archiveStream, Me.eBreite)
        Utility.Deserialize(archiveStream, Me.eFalzL)
        Utility.Deserialize(archiveStream, Me.eFalzR)
        Utility.Deserialize(archiveStream, Me.eKoppl)
      Finally
        archiveStream.Flush()
        archiveStream.Close()
      End Try
    End Sub
    Public Function Clone() As UMEbeneMkTeil Implements ISimpleCloneable(Of UMEbeneMkTeil).Clone
      Dim copy As New UMEbeneMkTeil
      ' sKenn is assigned directly rather than cloned, so the copy and the original refer to the
      ' same Byte1 object.
      copy.sKenn = Me.sKenn
      copy.lLSPnr = Me.lLSPnr.Clone
      copy.eAchse = Me.eAchse.Clone
      copy.eBreite = Me.eBreite.Clone
      copy.eFalzL = Me.eFalzL.Clone
      copy.eFalzR = Me.eFalzR.Clone
      copy.eKoppl = Me.eKoppl.Clone
      Return copy
    End Function
    Public Function SizeOf() As Integer Implements ITransformable.SizeOf
      ' Seven terms, one per member in layout order. Serialize relies on the total to size its
      ' stream.
      Return _
        0 _
        + Utility.SizeOf(Me.sKenn) _
        + Utility.SizeOf(Me.lLSPnr) _
        + Utility.SizeOf(Me.eAchse) _
        + Utility.SizeOf(Me.eBreite) _
        + Utility.SizeOf(Me.eFalzL) _
        + Utility.SizeOf(Me.eFalzR) _
        + Utility.SizeOf(Me.eKoppl)
    End Function
    Public Function Serialize() As Byte() Implements ITransformable.Serialize
      ' Capacity from SizeOf must equal the bytes produced by the seven writes below.
      Dim archiveStream As New ArchiveStream(Me.SizeOf)
      Dim transformation() As Byte = Nothing
      Try
        archiveStream.WriteBytes(Utility.Serialize(Me.sKenn))
        archiveStream.WriteBytes(Utility.Serialize(Me.lLSPnr))
        archiveStream.WriteBytes(Utility.Serialize(Me.eAchse))
        archiveStream.WriteBytes(Utility.Serialize(Me.eBreite))
        archiveStream.WriteBytes(Utility.Serialize(Me.eFalzL))
        archiveStream.WriteBytes(Utility.Serialize(Me.eFalzR))
        archiveStream.WriteBytes(Utility.Serialize(Me.eKoppl))

        ' Set only after every member is written. If a write throws, the exception propagates once
        ' the stream is closed.
        transformation = archiveStream.ToArray
      Finally
        archiveStream.Flush()
        archiveStream.Close()
      End Try

      Return transformation
    End Function

#End Region

  End Class
#End Region

End Namespace
