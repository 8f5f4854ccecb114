Imports Telbetra.Framework.IO

Namespace Types

#Region "AM Typen"

 Public NotInheritable Class TsprosseWienerSave
  Implements ISimpleCloneable(Of TsprosseWienerSave)

  Private m_iChanged As Int16
  Private m_iFarbKz As Int16
  Private m_sBem As String = String.Empty
  Private m_sFarbeBez As String = String.Empty
  Private m_iRGB(1, 2) As Int16
  Private m_sRal(1) As String

  Private m_sSystemKey As String = String.Empty
  Private m_sSystemFarbeKey As String = String.Empty
  Private m_sSystemFarbeInnenKey As String = String.Empty
  Private m_sSystemFarbeAussenKey As String = String.Empty
  Private m_sSystemLageKey As String = String.Empty

  Sub New()
   Utility.Initialize(iRGB, 0S)
   Utility.Initialize(sRal, String.Empty)
  End Sub

  Public Property iChanged As Int16
   Get
    Return m_iChanged
   End Get
   Set(value As Int16)
    m_iChanged = value
   End Set
  End Property

  Public Property iFarbKz As Int16
   Get
    Return m_iFarbKz
   End Get
   Set(value As Int16)
    m_iFarbKz = value
   End Set
  End Property

  Public Property sBem As String
   Get
    Return m_sBem
   End Get
   Set(value As String)
    If (value Is Nothing) Then Throw New ArgumentNullException("value")
    m_sBem = value
   End Set
  End Property

  Public Property sFarbeBez As String
   Get
    Return m_sFarbeBez
   End Get
   Set(value As String)
    If (value Is Nothing) Then Throw New ArgumentNullException("value")
    m_sFarbeBez = value
   End Set
  End Property

  Public Property iRGB As Int16(,)
   Get
    Return m_iRGB
   End Get
   Set(value As Int16(,))
    If (value Is Nothing) Then Throw New ArgumentNullException("value")
    If (m_iRGB.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
    Array.Copy(value, m_iRGB, value.Length)
   End Set
  End Property

  Public Property sRal As String()
   Get
    Return m_sRal
   End Get
   Set(value As String())
    If (value Is Nothing) Then Throw New ArgumentNullException("value")
    If (m_sRal.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
    Array.Copy(value, m_sRal, value.Length)
   End Set
  End Property

  Public Property sSystemKey As String
   Get
    Return m_sSystemKey
   End Get
   Set(value As String)
    If (value Is Nothing) Then Throw New ArgumentNullException("value")
    m_sSystemKey = value
   End Set
  End Property

  Public Property sSystemFarbeKey As String
   Get
    Return m_sSystemFarbeKey
   End Get
   Set(value As String)
    If (value Is Nothing) Then Throw New ArgumentNullException("value")
    m_sSystemFarbeKey = value
   End Set
  End Property

  Public Property sSystemFarbeInnenKey As String
   Get
    Return m_sSystemFarbeInnenKey
   End Get
   Set(value As String)
    If (value Is Nothing) Then Throw New ArgumentNullException("value")
    m_sSystemFarbeInnenKey = value
   End Set
  End Property

  Public Property sSystemFarbeAussenKey As String
   Get
    Return m_sSystemFarbeAussenKey
   End Get
   Set(value As String)
    If (value Is Nothing) Then Throw New ArgumentNullException("value")
    m_sSystemFarbeAussenKey = value
   End Set
  End Property

  Public Property sSystemLageKey As String
   Get
    Return m_sSystemLageKey
   End Get
   Set(value As String)
    If (value Is Nothing) Then Throw New ArgumentNullException("value")
    m_sSystemLageKey = value
   End Set
  End Property

  Public Function Clone() As TsprosseWienerSave Implements ISimpleCloneable(Of TsprosseWienerSave).Clone
   Dim _entry = New TsprosseWienerSave

   _entry.iChanged = Me.iChanged
   _entry.iFarbKz = Me.iFarbKz

   _entry.sFarbeBez = Me.sFarbeBez
   _entry.sBem = Me.sBem

   Array.Copy(Me.iRGB, _entry.iRGB, Me.iRGB.Length)
   Utility.Clone(Me.sRal, _entry.sRal)

   _entry.sSystemKey = Me.sSystemKey
   _entry.sSystemFarbeKey = Me.sSystemFarbeKey
   _entry.sSystemFarbeInnenKey = Me.sSystemFarbeInnenKey
   _entry.sSystemFarbeAussenKey = Me.sSystemFarbeAussenKey
   _entry.sSystemLageKey = Me.sSystemLageKey

   Return _entry
  End Function

 End Class

#End Region

#Region "VB Typen"

 Public NotInheritable Class Tstandardglaspruefung
  Implements ISimpleCloneable(Of Tstandardglaspruefung)

  Private m_sKbez As String = String.Empty
  Private m_sLieferant As String = String.Empty
  Private m_tPruefKrit As New Tstandardkriterien

  Public Property sKbez As String
   Get
    Return m_sKbez
   End Get
   Set(value As String)
    If (value Is Nothing) Then Throw New ArgumentNullException("value")
    m_sKbez = value
   End Set
  End Property

  Public Property sLieferant As String
   Get
    Return m_sLieferant
   End Get
   Set(value As String)
    If (value Is Nothing) Then Throw New ArgumentNullException("value")
    m_sLieferant = value
   End Set
  End Property

  Public Property tPruefKrit As Tstandardkriterien
   Get
    Return m_tPruefKrit
   End Get
   Set(value As Tstandardkriterien)
    If (value Is Nothing) Then Throw New ArgumentNullException("value")
    m_tPruefKrit = value
   End Set
  End Property

  Public Function Clone() As Tstandardglaspruefung Implements ISimpleCloneable(Of Tstandardglaspruefung).Clone
   Return New Tstandardglaspruefung With {.sKbez = Me.sKbez,
                                          .sLieferant = Me.sLieferant,
                                          .tPruefKrit = Me.tPruefKrit.Clone}
  End Function

 End Class

 Public NotInheritable Class Tstandardkriterien
  Implements ISimpleCloneable(Of Tstandardkriterien)

  Private m_sKombi As Char
  Private m_iZulBreite(2) As Int16
  Private m_iZulHoehe(2) As Int16
  Private m_iSverh(4) As Int16
  Private m_iKante As Int16
  Private m_eOberfl As Single
  Private m_sFolgeGlas As String = String.Empty

  Sub New()
   Utility.Initialize(iZulBreite, 0S)
   Utility.Initialize(iZulHoehe, 0S)
   Utility.Initialize(iSverh, 0S)
  End Sub

  Public Property sKombi As Char
   Get
    Return m_sKombi
   End Get
   Set(value As Char)
    m_sKombi = value
   End Set
  End Property

  Public Property iZulBreite As Int16()
   Get
    Return m_iZulBreite
   End Get
   Set(value As Int16())
    If (value Is Nothing) Then Throw New ArgumentNullException("value")
    If (m_iZulBreite.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
    Array.Copy(value, m_iZulBreite, value.Length)
   End Set
  End Property

  Public Property iZulHoehe As Int16()
   Get
    Return m_iZulHoehe
   End Get
   Set(value As Int16())
    If (value Is Nothing) Then Throw New ArgumentNullException("value")
    If (m_iZulHoehe.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
    Array.Copy(value, m_iZulHoehe, value.Length)
   End Set
  End Property

  Public Property iSverh As Int16()
   Get
    Return m_iSverh
   End Get
   Set(value As Int16())
    If (value Is Nothing) Then Throw New ArgumentNullException("value")
    If (m_iSverh.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
    Array.Copy(value, m_iSverh, value.Length)
   End Set
  End Property

  Public Property iKante As Int16
   Get
    Return m_iKante
   End Get
   Set(value As Int16)
    m_iKante = value
   End Set
  End Property

  Public Property eOberfl As Single
   Get
    Return m_eOberfl
   End Get
   Set(value As Single)
    m_eOberfl = value
   End Set
  End Property

  Public Property sFolgeglas As String
   Get
    Return m_sFolgeGlas
   End Get
   Set(value As String)
    If (value Is Nothing) Then Throw New ArgumentNullException("value")
    m_sFolgeGlas = value
   End Set
  End Property

  Public Function Clone() As Tstandardkriterien Implements ISimpleCloneable(Of Tstandardkriterien).Clone
   Dim _entry As New Tstandardkriterien

   _entry.sKombi = Me.sKombi
   Array.Copy(Me.iZulBreite, _entry.iZulBreite, Me.iZulBreite.Length)
   Array.Copy(Me.iZulHoehe, _entry.iZulHoehe, Me.iZulHoehe.Length)
   Array.Copy(Me.iSverh, _entry.iSverh, Me.iSverh.Length)
   _entry.iKante = Me.iKante
   _entry.eOberfl = Me.eOberfl
   _entry.sFolgeglas = Me.sFolgeglas

   Return _entry
  End Function

 End Class

 Public NotInheritable Class TSTPzaehler
  Implements ISimpleCloneable(Of TSTPzaehler),
             ITransformable

  Private m_iAnzTpf As Int16
  Private m_iAnzPf As Int16
  Private m_iAnzTbl As Int16
  Private m_iAnzBl As Int16
  Private m_iAnzAnlfBld As Int16
  Private m_iAnzAnlfPf As Int16
  Private m_iAnzWg As Int16
  Private m_iAnzWvB As Int16
  Private m_iAnzWvP As Int16
  Private m_iAnlBldFelder As Int16
  Private m_iAnlPfosten As Int16
  Private Const s_Version As Integer = 1

  Sub New()
  End Sub

  Sub New(transformation As Byte())
   Deserialize(transformation)
  End Sub

  Public Property iAnzTpf As Int16
   Get
    Return m_iAnzTpf
   End Get
   Set(value As Int16)
    m_iAnzTpf = value
   End Set
  End Property

  Public Property iAnzPf As Int16
   Get
    Return m_iAnzPf
   End Get
   Set(value As Int16)
    m_iAnzPf = value
   End Set
  End Property

  Public Property iAnzTbl As Int16
   Get
    Return m_iAnzTbl
   End Get
   Set(value As Int16)
    m_iAnzTbl = value
   End Set
  End Property

  Public Property iAnzBl As Int16
   Get
    Return m_iAnzBl
   End Get
   Set(value As Int16)
    m_iAnzBl = value
   End Set
  End Property

  Public Property iAnzAnlfBld As Int16
   Get
    Return m_iAnzAnlfBld
   End Get
   Set(value As Int16)
    m_iAnzAnlfBld = value
   End Set
  End Property

  Public Property iAnzAnlfPf As Int16
   Get
    Return m_iAnzAnlfPf
   End Get
   Set(value As Int16)
    m_iAnzAnlfPf = value
   End Set
  End Property

  Public Property iAnzWg As Int16
   Get
    Return m_iAnzWg
   End Get
   Set(value As Int16)
    m_iAnzWg = value
   End Set
  End Property

  Public Property iAnzWvB As Int16
   Get
    Return m_iAnzWvB
   End Get
   Set(value As Int16)
    m_iAnzWvB = value
   End Set
  End Property

  Public Property iAnzWvP As Int16
   Get
    Return m_iAnzWvP
   End Get
   Set(value As Int16)
    m_iAnzWvP = value
   End Set
  End Property

  Public Property iAnlBldFelder As Int16
   Get
    Return m_iAnlBldFelder
   End Get
   Set(value As Int16)
    m_iAnlBldFelder = value
   End Set
  End Property

  Public Property iAnlPfosten As Int16
   Get
    Return m_iAnlPfosten
   End Get
   Set(value As Int16)
    m_iAnlPfosten = value
   End Set
  End Property

  Public ReadOnly Property Version As Integer Implements ITransformable.Version
   Get
    Return s_Version
   End Get
  End Property

  Public Sub Deserialize(transformation As Byte()) Implements ITransformable.Deserialize
   Dim _stream As New ArchiveStream(transformation)
   Try
    Utility.Deserialize(_stream, Me.iAnzTpf)
    Utility.Deserialize(_stream, Me.iAnzPf)
    Utility.Deserialize(_stream, Me.iAnzTbl)
    Utility.Deserialize(_stream, Me.iAnzBl)
    Utility.Deserialize(_stream, Me.iAnzAnlfBld)
    Utility.Deserialize(_stream, Me.iAnzAnlfPf)
    Utility.Deserialize(_stream, Me.iAnzWg)
    Utility.Deserialize(_stream, Me.iAnzWvB)
    Utility.Deserialize(_stream, Me.iAnzWvP)
    Utility.Deserialize(_stream, Me.iAnlBldFelder)
    Utility.Deserialize(_stream, Me.iAnlPfosten)
   Finally
    _stream.Flush()
    _stream.Close()
   End Try
  End Sub

  Public Function Clone() As TSTPzaehler Implements ISimpleCloneable(Of TSTPzaehler).Clone
   Return New TSTPzaehler With {.iAnzTpf = Me.iAnzTpf,
                                .iAnzPf = Me.iAnzPf,
                                .iAnzTbl = Me.iAnzTbl,
                                .iAnzBl = Me.iAnzBl,
                                .iAnzAnlfBld = Me.iAnzAnlfBld,
                                .iAnzAnlfPf = Me.iAnzAnlfPf,
                                .iAnzWg = Me.iAnzWg,
                                .iAnzWvB = Me.iAnzWvB,
                                .iAnzWvP = Me.iAnzWvP,
                                .iAnlBldFelder = Me.iAnlBldFelder,
                                .iAnlPfosten = Me.iAnlPfosten}
  End Function

  Public Function SizeOf() As Integer Implements ITransformable.SizeOf
   SizeOf = 0 +
            Utility.SizeOf(Me.iAnzTpf) +
            Utility.SizeOf(Me.iAnzPf) +
            Utility.SizeOf(Me.iAnzTbl) +
            Utility.SizeOf(Me.iAnzBl) +
            Utility.SizeOf(Me.iAnzAnlfBld) +
            Utility.SizeOf(Me.iAnzAnlfPf) +
            Utility.SizeOf(Me.iAnzWg) +
            Utility.SizeOf(Me.iAnzWvB) +
            Utility.SizeOf(Me.iAnzWvP) +
            Utility.SizeOf(Me.iAnlBldFelder) +
            Utility.SizeOf(Me.iAnlPfosten)
  End Function

  Public Function Serialize() As Byte() Implements ITransformable.Serialize
   Dim _stream As New ArchiveStream(Me.SizeOf)

   Serialize = Nothing
   Try
    _stream.WriteBytes(Utility.Serialize(Me.iAnzTpf))
    _stream.WriteBytes(Utility.Serialize(Me.iAnzPf))
    _stream.WriteBytes(Utility.Serialize(Me.iAnzTbl))
    _stream.WriteBytes(Utility.Serialize(Me.iAnzBl))
    _stream.WriteBytes(Utility.Serialize(Me.iAnzAnlfBld))
    _stream.WriteBytes(Utility.Serialize(Me.iAnzAnlfPf))
    _stream.WriteBytes(Utility.Serialize(Me.iAnzWg))
    _stream.WriteBytes(Utility.Serialize(Me.iAnzWvB))
    _stream.WriteBytes(Utility.Serialize(Me.iAnzWvP))
    _stream.WriteBytes(Utility.Serialize(Me.iAnlBldFelder))
    _stream.WriteBytes(Utility.Serialize(Me.iAnlPfosten))

    Return _stream.ToArray
   Finally
    _stream.Flush()
    _stream.Close()
   End Try
  End Function

 End Class

#End Region

#Region "OT Typen"

 Public NotInheritable Class TstulpInfoEA
  Implements ISimpleCloneable(Of TstulpInfoEA)

  Private m_iPnr As Int16
  Private m_iStdPtr(2) As Int16
  Private m_iPtrEA(2) As Int16
  Private m_iPtrDV(2) As Int16
  Private m_iAnzEABG(2) As Int16
  Private m_iPtrEABG(2) As Int16
  Private m_iAnzDVBG(2) As Int16
  Private m_iPtrDVBG(2) As Int16
  Private m_ySperreLose(2, 2) As Byte

  Sub New()
   Utility.Initialize(iStdPtr, 0S)
   Utility.Initialize(iPtrEA, 0S)
   Utility.Initialize(iPtrDV, 0S)
   Utility.Initialize(iAnzEABG, 0S)
   Utility.Initialize(iPtrEABG, 0S)
   Utility.Initialize(iAnzDVBG, 0S)
   Utility.Initialize(iPtrDVBG, 0S)
   Utility.Initialize(ySperreLose, CByte(0))
  End Sub

  Public Property iPnr As Int16
   Get
    Return m_iPnr
   End Get
   Set(value As Int16)
    m_iPnr = value
   End Set
  End Property

  Public Property iStdPtr As Int16()
   Get
    Return m_iStdPtr
   End Get
   Set(value As Int16())
    If (value Is Nothing) Then Throw New ArgumentNullException("value")
    If (m_iStdPtr.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
    Array.Copy(value, m_iStdPtr, value.Length)
   End Set
  End Property

  Public Property iPtrEA As Int16()
   Get
    Return m_iPtrEA
   End Get
   Set(value As Int16())
    If (value Is Nothing) Then Throw New ArgumentNullException("value")
    If (m_iPtrEA.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
    Array.Copy(value, m_iPtrEA, value.Length)
   End Set
  End Property

  Public Property iPtrDV As Int16()
   Get
    Return m_iPtrDV
   End Get
   Set(value As Int16())
    If (value Is Nothing) Then Throw New ArgumentNullException("value")
    If (m_iPtrDV.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
    Array.Copy(value, m_iPtrDV, value.Length)
   End Set
  End Property

  Public Property iAnzEABG As Int16()
   Get
    Return m_iAnzEABG
   End Get
   Set(value As Int16())
    If (value Is Nothing) Then Throw New ArgumentNullException("value")
    If (m_iAnzEABG.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
    Array.Copy(value, m_iAnzEABG, value.Length)
   End Set
  End Property

  Public Property iPtrEABG As Int16()
   Get
    Return m_iPtrEABG
   End Get
   Set(value As Int16())
    If (value Is Nothing) Then Throw New ArgumentNullException("value")
    If (m_iPtrEABG.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
    Array.Copy(value, m_iPtrEABG, value.Length)
   End Set
  End Property

  Public Property iAnzDVBG As Int16()
   Get
    Return m_iAnzDVBG
   End Get
   Set(value As Int16())
    If (value Is Nothing) Then Throw New ArgumentNullException("value")
    If (m_iAnzDVBG.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
    Array.Copy(value, m_iAnzDVBG, value.Length)
   End Set
  End Property

  Public Property iPtrDVBG As Int16()
   Get
    Return m_iPtrDVBG
   End Get
   Set(value As Int16())
    If (value Is Nothing) Then Throw New ArgumentNullException("value")
    If (m_iPtrDVBG.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
    Array.Copy(value, m_iPtrDVBG, value.Length)
   End Set
  End Property

  Public Property ySperreLose As Byte(,)
   Get
    Return m_ySperreLose
   End Get
   Set(value As Byte(,))
    If (value Is Nothing) Then Throw New ArgumentNullException("value")
    If (m_ySperreLose.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
    Array.Copy(value, m_ySperreLose, value.Length)
   End Set
  End Property

  Public Function Clone() As TstulpInfoEA Implements ISimpleCloneable(Of TstulpInfoEA).Clone
   Dim _entry As New TstulpInfoEA
   _entry.iPnr = Me.iPnr
   Array.Copy(Me.iStdPtr, _entry.iStdPtr, Me.iStdPtr.Length)
   Array.Copy(Me.iPtrEA, _entry.iPtrEA, Me.iPtrEA.Length)
   Array.Copy(Me.iPtrDV, _entry.iPtrDV, Me.iPtrDV.Length)
   Array.Copy(Me.iAnzEABG, _entry.iAnzEABG, Me.iAnzEABG.Length)
   Array.Copy(Me.iPtrEABG, _entry.iPtrEABG, Me.iPtrEABG.Length)
   Array.Copy(Me.iAnzDVBG, _entry.iAnzDVBG, Me.iAnzDVBG.Length)
   Array.Copy(Me.iPtrDVBG, _entry.iPtrDVBG, Me.iPtrDVBG.Length)
   Array.Copy(Me.ySperreLose, _entry.ySperreLose, Me.ySperreLose.Length)
   Return _entry
  End Function

 End Class

 Public NotInheritable Class TSvent
  Implements ISimpleCloneable(Of TSvent)

  Private m_eBreite As Single
  Private m_eHoehe As Single
  Private m_eAbstLicht As Single
  Private m_bFillRGBda As Boolean
  Private m_iFillRGB(2) As Int16
  Private m_bSkzRGBda As Boolean
  Private m_iSkzRGB(2) As Int16
  Private m_sName As String = String.Empty
  Private m_sSkizze As String = String.Empty
  Private m_sArtikel As String = String.Empty

  Sub New()
   Utility.Initialize(iFillRGB, 0S)
   Utility.Initialize(iSkzRGB, 0S)
  End Sub

  Public Property eBreite As Single
   Get
    Return m_eBreite
   End Get
   Set(value As Single)
    m_eBreite = value
   End Set
  End Property

  Public Property eHoehe As Single
   Get
    Return m_eHoehe
   End Get
   Set(value As Single)
    m_eHoehe = value
   End Set
  End Property

  Public Property eAbstLicht As Single
   Get
    Return m_eAbstLicht
   End Get
   Set(value As Single)
    m_eAbstLicht = value
   End Set
  End Property

  Public Property bFillRGBda As Boolean
   Get
    Return m_bFillRGBda
   End Get
   Set(value As Boolean)
    m_bFillRGBda = value
   End Set
  End Property

  Public Property iFillRGB As Int16()
   Get
    Return m_iFillRGB
   End Get
   Set(value As Int16())
    If (value Is Nothing) Then Throw New ArgumentNullException("value")
    If (m_iFillRGB.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
    Array.Copy(value, m_iFillRGB, value.Length)
   End Set
  End Property

  Public Property bSkzRGBda As Boolean
   Get
    Return m_bSkzRGBda
   End Get
   Set(value As Boolean)
    m_bSkzRGBda = value
   End Set
  End Property

  Public Property iSkzRGB As Int16()
   Get
    Return m_iSkzRGB
   End Get
   Set(value As Int16())
    If (value Is Nothing) Then Throw New ArgumentNullException("value")
    If (m_iSkzRGB.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
    Array.Copy(value, m_iSkzRGB, value.Length)
   End Set
  End Property

  Public Property sName As String
   Get
    Return m_sName
   End Get
   Set(value As String)
    If (value Is Nothing) Then Throw New ArgumentNullException("value")
    m_sName = value
   End Set
  End Property

  Public Property sSkizze As String
   Get
    Return m_sSkizze
   End Get
   Set(value As String)
    If (value Is Nothing) Then Throw New ArgumentNullException("value")
    m_sSkizze = value
   End Set
  End Property

  Public Property sArtikel As String
   Get
    Return m_sArtikel
   End Get
   Set(value As String)
    If (value Is Nothing) Then Throw New ArgumentNullException("value")
    m_sArtikel = value
   End Set
  End Property

  Public Function Clone() As TSvent Implements ISimpleCloneable(Of TSvent).Clone
   Dim _entry As New TSvent
   _entry.eBreite = Me.eBreite
   _entry.eHoehe = Me.eHoehe
   _entry.eAbstLicht = Me.eAbstLicht
   _entry.bFillRGBda = Me.bFillRGBda
   Array.Copy(Me.iFillRGB, _entry.iFillRGB, Me.iFillRGB.Length)
   _entry.bSkzRGBda = Me.bSkzRGBda
   Array.Copy(Me.iSkzRGB, _entry.iSkzRGB, Me.iSkzRGB.Length)
   _entry.sName = Me.sName
   _entry.sSkizze = Me.sSkizze
   _entry.sArtikel = Me.sArtikel
   Return _entry
  End Function

 End Class

 Public NotInheritable Class TSWeinzelteil
  Implements ISimpleCloneable(Of TSWeinzelteil)

  Private m_sKz As Char
  Private m_iIdx As Int16
  Private m_iFolge As Int16
  Private m_iStdPtr As Int16
  Private m_iPtrDV As Int16
  Private m_iPtrEA As Int16
  Private m_iAnzEABG As Int16
  Private m_iPtrEABG As Int16
  Private m_iAnzDVBG As Int16
  Private m_iPtrDVBG As Int16
  Private m_iTptr As Int16
  Private m_iPtrZP As Int16
  Private m_iWas(2, 2) As Int16
  Private m_eBreite(2, 2) As Single
  Private m_lLSPnr(2, 2) As Int32
  Private m_bKlinkschnitt(2, 2) As Boolean
  Private m_tKoord(2) As echtkoord
  Private m_eNormkoord(2, 2, 2) As Single

  Sub New()
   Utility.Initialize(iWas, 0S)
   Utility.Initialize(eBreite, 0.0F)
   Utility.Initialize(lLSPnr, 0)
   Utility.Initialize(bKlinkschnitt, False)
   Utility.Initialize(Of echtkoord)(tKoord)
   Utility.Initialize(eNormkoord, 0.0F)
  End Sub

  Public Property sKz As Char
   Get
    Return m_sKz
   End Get
   Set(value As Char)
    m_sKz = value
   End Set
  End Property

  Public Property iIdx As Int16
   Get
    Return m_iIdx
   End Get
   Set(value As Int16)
    m_iIdx = value
   End Set
  End Property

  Public Property iFolge As Int16
   Get
    Return m_iFolge
   End Get
   Set(value As Int16)
    m_iFolge = value
   End Set
  End Property

  Public Property iStdPtr As Int16
   Get
    Return m_iStdPtr
   End Get
   Set(value As Int16)
    m_iStdPtr = value
   End Set
  End Property

  Public Property iPtrDV As Int16
   Get
    Return m_iPtrDV
   End Get
   Set(value As Int16)
    m_iPtrDV = value
   End Set
  End Property

  Public Property iPtrEA As Int16
   Get
    Return m_iPtrEA
   End Get
   Set(value As Int16)
    m_iPtrEA = value
   End Set
  End Property

  Public Property iAnzEABG As Int16
   Get
    Return m_iAnzEABG
   End Get
   Set(value As Int16)
    m_iAnzEABG = value
   End Set
  End Property

  Public Property iPtrEABG As Int16
   Get
    Return m_iPtrEABG
   End Get
   Set(value As Int16)
    m_iPtrEABG = value
   End Set
  End Property

  Public Property iAnzDVBG As Int16
   Get
    Return m_iAnzDVBG
   End Get
   Set(value As Int16)
    m_iAnzDVBG = value
   End Set
  End Property

  Public Property iPtrDVBG As Int16
   Get
    Return m_iPtrDVBG
   End Get
   Set(value As Int16)
    m_iPtrDVBG = value
   End Set
  End Property

  Public Property iTptr As Int16
   Get
    Return m_iTptr
   End Get
   Set(value As Int16)
    m_iTptr = value
   End Set
  End Property

  Public Property iPtrZP As Int16
   Get
    Return m_iPtrZP
   End Get
   Set(value As Int16)
    m_iPtrZP = value
   End Set
  End Property

  Public Property iWas As Int16(,)
   Get
    Return m_iWas
   End Get
   Set(value As Int16(,))
    If (value Is Nothing) Then Throw New ArgumentNullException("value")
    If (m_iWas.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
    Array.Copy(value, m_iWas, value.Length)
   End Set
  End Property

  Public Property eBreite As Single(,)
   Get
    Return m_eBreite
   End Get
   Set(value As Single(,))
    If (value Is Nothing) Then Throw New ArgumentNullException("value")
    If (m_eBreite.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
    Array.Copy(value, m_eBreite, value.Length)
   End Set
  End Property

  Public Property lLSPnr As Int32(,)
   Get
    Return m_lLSPnr
   End Get
   Set(value As Int32(,))
    If (value Is Nothing) Then Throw New ArgumentNullException("value")
    If (m_lLSPnr.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
    Array.Copy(value, m_lLSPnr, value.Length)
   End Set
  End Property

  Public Property bKlinkschnitt As Boolean(,)
   Get
    Return m_bKlinkschnitt
   End Get
   Set(value As Boolean(,))
    If (value Is Nothing) Then Throw New ArgumentNullException("value")
    If (m_bKlinkschnitt.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
    Array.Copy(value, m_bKlinkschnitt, value.Length)
   End Set
  End Property

  Public Property tKoord As echtkoord()
   Get
    Return m_tKoord
   End Get
   Set(value As echtkoord())
    If (value Is Nothing) Then Throw New ArgumentNullException("value")
    If (m_tKoord.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
    Array.Copy(value, m_tKoord, value.Length)
   End Set
  End Property

  Public Property eNormkoord As Single(,,)
   Get
    Return m_eNormkoord
   End Get
   Set(value As Single(,,))
    If (value Is Nothing) Then Throw New ArgumentNullException("value")
    If (m_eNormkoord.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
    Array.Copy(value, m_eNormkoord, value.Length)
   End Set
  End Property

  Public Function Clone() As TSWeinzelteil Implements ISimpleCloneable(Of TSWeinzelteil).Clone
   Dim _entry As New TSWeinzelteil
   _entry.sKz = Me.sKz
   _entry.iIdx = Me.iIdx
   _entry.iFolge = Me.iFolge
   _entry.iStdPtr = Me.iStdPtr
   _entry.iPtrDV = Me.iPtrDV
   _entry.iPtrEA = Me.iPtrEA
   _entry.iAnzEABG = Me.iAnzEABG
   _entry.iPtrEABG = Me.iPtrEABG
   _entry.iAnzDVBG = Me.iAnzDVBG
   _entry.iPtrDVBG = Me.iPtrDVBG
   _entry.iTptr = Me.iTptr
   _entry.iPtrZP = Me.iPtrZP
   Array.Copy(Me.iWas, _entry.iWas, Me.iWas.Length)
   Array.Copy(Me.eBreite, _entry.eBreite, Me.eBreite.Length)
   Array.Copy(Me.lLSPnr, _entry.lLSPnr, Me.lLSPnr.Length)
   Array.Copy(Me.bKlinkschnitt, _entry.bKlinkschnitt, Me.bKlinkschnitt.Length)
   Utility.Clone(Me.tKoord, _entry.tKoord)
   Array.Copy(Me.eNormkoord, _entry.eNormkoord, Me.eNormkoord.Length)
   Return _entry
  End Function

 End Class

#End Region

End Namespace
