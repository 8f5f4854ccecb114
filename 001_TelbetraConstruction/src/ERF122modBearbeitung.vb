Imports Telbetra.Construction.CodeConstants
Imports Telbetra.Construction.Globals
Imports Telbetra.Construction.Types


Partial Public Module Erf122


  '''************************************************************************************
  ''' Funktion: STDH_ZusatzprofileQuerschnitt        Erfasst zusätzliche Querschnitt
  '''
  ''' Parameter: piKenn    (INPUT Integer) Suchbegriff (61 nur FEN/TÜR, 62 auch TPA)
  '''            psQuer    (INPUT    String) Querschnitt
  '''            piZptr  (INPUT/OUTPUT Int) gibt den Pointer auf den ersten Zusatz-profil-
  '''                                       eintrag zurück (SSHzusQS-Eintrag)
  '''            piZanz  (INPUT/OUTPUT Int) Anzahl zusätzlicher Profile
  '''
  ''' Deklaration:
  ''' Private Sub STDH_ZusatzprofileQuerschnitt(piKenn As Integer, psQuer As String,
  '''                              piZptr As Integer)
  '''*************************************************************************************
  Public Sub STDH_ZusatzprofileQuerschnitt(ByVal piKenn As Short, ByVal psQuer As String, ByRef piZptr As Short,
                                           ByRef piZanz As Short)

    ' /* Initialisierung */

    Const ciProcId As Integer = 6030060
    Dim iFehlerzeile As Integer = Public50.csFehlerzeile
    Public50.csFehlerzeile = ciProcId

    Dim jBlkL As Int16
    Dim jLen As Integer
    Dim jFcb As Int16, jKeyL As Int16, jKlen As Int16
    Dim sData(440) As Byte
    Dim sKey As String = String.Empty
    Dim sTyp As String = String.Empty
    Dim sAnz As String = String.Empty
    Dim sAnr As String = String.Empty
    Dim sTr As String = String.Empty
    Dim bKey As New Byte14
    Dim jeSetfile As Int16

    ' /* Datei muß geöffnet sein */

      ' If the file still cannot be opened, the sub returns with no entries added and no counters
      ' changed.
      If Public50.TPoffen(3) = False Then
        jeSetfile = -1
        Call Erf124.STDH_OeffneSH3(jeSetfile)
        If Public50.TPoffen(3) = False Then
          ' The saved error line is restored on every exit path.
          Public50.csFehlerzeile = iFehlerzeile
          Exit Sub
        End If
      End If

    ' /* Suchen des ersten Satzes ( Querschnitt ) */
    jFcb = 1
    sKey = Trim(psQuer)
      If piKenn = 61 Then
        ' /* Suchen des ersten Satzes ( Querschnitt ) */
        Call erfz25.AufbauBtrKeyAllg(sKey, 0, False, 0, 0, False, 0, 0, True, "V", 14, bKey.y)
      Else
        ' /* Suchen des ersten Satzes ( Querschnitt ) */
        Call erfz25.AufbauBtrKeyAllg(sKey, 0, False, 0, 0, False, 0, 0, False, "", 0, bKey.y)
      End If

      jKlen = 0
10305:
      sData = New Byte(440) {}
      jKeyL = 255
      jLen = UBound(sData)
      ' The continuation value goes into the key at offset 12, so each pass resumes after the
      ' previous record. It starts at 0 and is then read from byte 14 of each record.
      Call erfz25.MkiInByte(jKlen, 12, bKey.y)
      ' Btrieve operation 8 (Get Greater) reads the next record after the key; status 9 is end of
      ' file, and any status other than 0 or 9 also ends the search.
      jBlkL = BTRCALL(8, Public50.gtTPblk(3).y, sData, jLen, bKey.y, jKeyL, jFcb)
      Select Case jBlkL
        Case 0
          Call erfz25.ALLG_ByteInString(True, False, sTr, 3, 11, sData)
          ' Records come in key order, so the first record with a different cross-section (bytes 3
          ' to 13) ends the search.
          If Trim(sTr) <> sKey Then
            GoTo 10314
          End If

          Call erfz25.ALLG_ByteInString(True, False, sTr, 44, 100, sData)
          sAnr = UCase(Trim(sTr))

          ' Only records whose text holds neither "FAP1" nor "FAP2" are added as additional
          ' profiles.
          If InStr(sAnr, "FAP1") <= 0 AndAlso InStr(sAnr, "FAP2") <= 0 Then
            ' /* kein FAP gefunden */

              Public50.SSHz.iZusQS += 1
              ReDim Preserve Public50.SSHzusQS(Public50.SSHz.iZusQS)
              Initialize(Public50.SSHzusQS)
              ' piZptr is set only while it is 0, so the caller must pass 0 to get the index of
              ' the first new entry. piZanz is only incremented, so the caller sets its starting
              ' value.
              If piZptr = 0 Then
                piZptr = Public50.SSHz.iZusQS
              End If
              piZanz += 1
              Public50.SSHzusQS(Public50.SSHz.iZusQS).sFormel = sAnr

            Call erfz25.ALLG_ByteInString(True, False, sTyp, 17, 1, sData)
            Call erfz25.ALLG_ByteInString(True, False, sTr, 18, 11, sData)
            ' Verzweigung nach Profiltyp
            Select Case sTyp
              Case "1" ' /* Hohlrahmen */
                sTyp = "2"
              Case "2" ' /* Stulpschacht */
                sTyp = "1"
              Case "3" ' /* VS-Rahmen */
                sTyp = "3"
              Case "4" ' /* Abdeckprofil */
                ' /* check ob Abdeckprofil von Summenteiler */
                If STDH_IstAbdeckprofil(sTr) Then
                  sTyp = "5" ' /* Abdeckprofil */
                Else
                  sTyp = "3" ' /* VS-Rahmen */
                End If
              Case Else ' /* unbekannte Profile */
            End Select

            sAnz = Trim(sTr)
            Public50.SSHzusQS(Public50.SSHz.iZusQS).iStdPtr = STDH_zusatzprofil(sTyp, sAnz, 0)
          End If

          jKlen = erfz25.ALLG_ByteInInteger(14, sData)
          GoTo 10305
        Case 9
          ' /* Dateiende */
      End Select

10314:

    Public50.csFehlerzeile = iFehlerzeile
  End Sub


  '''************************************************************************************
  ''' Funktion: STDH_VglTab_MeldungAufnehmen         Setzt Verglasungstabelle
  '''
  ''' Parameter: psVgTab   (INPUT   String) Verglasungstabelle
  '''            peGlasDicke (INPUT   Float) Glasdicke
  '''
  ''' Funktionsergebnis: True  => Meldung wurde aufgenommen
  '''                    False => Meldung war schon vorhanden oder Glasdicke 0
  '''
  ''' Deklaration:
  ''' Private Function STDH_VglTab_MeldungAufnehmen(psVgTab As String,
  '''                          peGlasDicke As Single) As Boolean
  '''*************************************************************************************
  Public Function _
    STDH_VglTab_MeldungAufnehmen(ByVal psVgTab As String, ByVal peGlasDicke As Single) _
    As Boolean

    Dim i As Short

    Const ciProcId As Integer = 6030062
    Dim iFehlerzeile As Integer = Public50.csFehlerzeile
    Public50.csFehlerzeile = ciProcId

    STDH_VglTab_MeldungAufnehmen = False

    ' A glass thickness of 0 is never recorded, and the function returns False.
    If peGlasDicke = 0 Then GoTo 10537

      For i = 1 To Public50.giMeldungVgTab
        ' A message is a duplicate only when both table and thickness match exactly (Single
        ' equality). Index 0 of the array is never used.
        If Public50.gtMeldungVgTab(i).sVgTab = psVgTab Then
          If Public50.gtMeldungVgTab(i).eDicke = peGlasDicke Then
            GoTo 10537 'Meldung bereits vorhanden!
          End If
        End If
      Next i

      Public50.giMeldungVgTab = Public50.giMeldungVgTab + 1

      ReDim Preserve Public50.gtMeldungVgTab(Public50.giMeldungVgTab)
      Initialize(Public50.gtMeldungVgTab)
      Public50.gtMeldungVgTab(Public50.giMeldungVgTab).sVgTab = psVgTab
      Public50.gtMeldungVgTab(Public50.giMeldungVgTab).eDicke = peGlasDicke
      STDH_VglTab_MeldungAufnehmen = True

10537:

    Public50.csFehlerzeile = iFehlerzeile

    Return STDH_VglTab_MeldungAufnehmen
  End Function


  '''************************************************************************************
  ''' Funktion: STDH_Laengsprofil_PruefeFormel   Prüfung ob Fälzmerktiefe Formel ist
  '''                                            und Setzt Flag
  ''' Parameter: psterm (INPUT String) Formel
  '''
  ''' Deklaration:
  ''' Private Sub STDH_Laengsprofil_PruefeFormel(psTerm As String)
  '''*************************************************************************************

  Public Sub STDH_Laengsprofil_PruefeFormel(ByVal psTerm As String)

    Const ciProcId As Integer = 6030064
    Dim iFehlerzeile As Integer = Public50.csFehlerzeile
    Public50.csFehlerzeile = ciProcId

      ' The numeric value is stored either way and is what callers get when the term is not a
      ' formula.
      Public50.SSHgdt(Public50.SSHz.iGdT).eFalzTiefe = Text.StringTools.Val(psTerm)
      Public50.SSHgdt(Public50.SSHz.iGdT).bFalzTiefeFormel = False

      Dim i As Short
      For i = 1 To psTerm.Length
        ' Any "G", "S", "+" or "-" marks a formula, so "-5" counts as a formula while "12" does
        ' not. sFalzTiefe is written only in the formula case.
        If InStr("GS+-", Mid(psTerm, i, 1)) > 0 Then
          Public50.SSHgdt(Public50.SSHz.iGdT).bFalzTiefeFormel = True
          Public50.SSHgdt(Public50.SSHz.iGdT).sFalzTiefe = psTerm
          Exit For
        End If
      Next i

    Public50.csFehlerzeile = iFehlerzeile
  End Sub


  '''************************************************************************************
  ''' Funktion:STDH_HoleFalzWert_Formel - Berechnung der Falztiefe in Abhang. von Glasdicke
  '''
  ''' Parameter: piIdx   (INPUT    INT) Pointer SSHgdt
  '''            peDicke (INPUT  Float) Glasdicke
  '''
  ''' Funktionsergebnis: Float - Berechnete Fälztiefe - bei Fehler 0
  '''
  ''' Deklaration:
  ''' Private Function STDH_HoleFalzWert_Formel(piIdx As Integer,
  '''                               peDIcke As Single) As Single
  '''*************************************************************************************
  Public Function STDH_HoleFalzWert_Formel(ByVal piIdx As Short, ByVal peDicke As Single) _
    As Single

    Const ciProcId As Integer = 6030066
    Dim iFehlerzeile As Integer = Public50.csFehlerzeile
    Public50.csFehlerzeile = ciProcId

    ' /* Initialisierung */
    Dim sFt As String = String.Empty
    Dim sTmp As String = String.Empty

      If Public50.SSHgdt(piIdx).bFalzTiefeFormel Then
        ' /* Formel liegt vor */
        sFt = Public50.SSHgdt(piIdx).sFalzTiefe
        ' Str$ puts a leading space before positive numbers and always uses "." as the decimal
        ' point. For example, 24 gives "24", so "GS+4" becomes "24+4".
        sTmp = LTrim$(Str$(peDicke))
        Call erfz27.Austausch(sFt, "GS", sTmp)

        STDH_HoleFalzWert_Formel = Public50.SSHgdt(piIdx).eFalzTiefe

        Call erfz18.RechneFormel(sFt)

        ' The result is read back from sFt after the formula has been evaluated.
        STDH_HoleFalzWert_Formel = Text.StringTools.Val(sFt)
      Else
        STDH_HoleFalzWert_Formel = Public50.SSHgdt(piIdx).eFalzTiefe
      End If

    Public50.csFehlerzeile = iFehlerzeile
  End Function


End Module
