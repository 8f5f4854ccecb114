Imports Telbetra.Construction.Modules.Arbeitsvorbereitung.Konfigurator
Imports Telbetra.Construction.Modules.Entwurf.Produktion
Imports Telbetra.Construction.Modules.Zeichnung
Imports Telbetra.Construction.Types
Imports Telbetra.Framework.ApplicationServices
Imports Telbetra.Construction.Text

Public Module erfz04
Private Const klModul As Short = 6194
''' <summary>
''' Each routine sets csFehlerzeile to this base plus its own offset (here 6194002 to 6194010) and
''' restores the caller's value before it returns.
''' </summary>
Private Const klModulID As Integer = klModul * 1000

'Max. Anzahl der anzuzeigenden Fehlermeldungszeilen
Private Const kiAnzAnzeigeFehler As Short = 12

' ''----------------------------------------------------------------------------
'' ''   Öffentliche Sub-Routine(n) des Moduls
' ''----------------------------------------------------------------------------

'Fehlerauswertungsroutine
'---------------------------------------------------------------------------
'Fehlerbehandlungsroutine des Programms
Public Sub ALLG_FEHL_auswerten(Optional ByRef piAktionWiederholen As Short = 0)

    ' iAusg bits: 1 and 4 ask OK/Cancel, 2 only shows the box. 8 raises 210 in display and
    ' evaluation, and in capture only after Cancel. 16 raises 210 in capture after OK.
    Dim iAusg As Short
    Dim ig As Short
    Dim iPtr As Short
    Dim ix As Short
    Dim iHTemp As Short
    Dim sx As String = String.Empty
    Dim iAnzFehler As Short
    Dim iAnzMeldTexte As Short
    'Feldindex, Anz. MeldTexte
    Dim iFehlerTyp As Short

    ' Index 0 is unused; message lines use 1 to 10.
    Const klAnzTexte As Short = 10 'Textreihen (Max. 10 Zeilen kann die Meldung haben)
    Dim sMeldTexte(klAnzTexte) As String
    Utility.Initialize(sMeldTexte, String.Empty)
    ' Collected lines start at index 1, and index 0 stays unused.
    Dim sFT(1) As String
    Utility.Initialize(sFT, String.Empty)

    ' Ausgabe der Fehlerprotokollierung soll grundsätzlich erfolgen
    ' Anzeige der Fehlermeldungen nur in Abhängigkeit von der Aktion
    Dim bFehlerAnzeigen As Boolean = (Asc_C(CSaftmerk.merkmal3) And 4) = 4

    'Mitteilungsfenster
    Dim eButtons As MessageBoxButtons
    Dim eDefaultButton As MessageBoxDefaultButton
    Dim eIcon As MessageBoxIcon
    Dim eErgebnis As DialogResult

    ' Only flag-2 entries with iAnz < 2 are taken, and flag-32 entries only in the evaluation
    ' program or with the display flag.
    For ig = 1 To xiFehlges
        ' Prüfen, ob Meldung ausgegeben werden soll und kann
        If (((Asc_C(xtFehler(ig).sKz) And 99) = 2 AndAlso xtFehler(ig).iAnz < 2) Or _
            ((Asc_C(xtFehler(ig).sKz) And 99) = 32 And (xiProgramm = 2 Or bFehlerAnzeigen))) Then

            iAnzMeldTexte = 0
            ' nur im Auswertungsmodul erfolgt die Unterscheidung zw. Warn- und Fehlermeldungen
            If (Asc_C(xtFehler(ig).sKz) And 99) = 32 Then
                iFehlerTyp = 2
            Else
                iFehlerTyp = 1
            End If

            Select Case xtFehler(ig).iKlassNr
                'Beschlagverwaltung
                Case 550
                    '....begonnener Ex-Austausch kann nur komplett durchgeführt werden im Auswertungsmodul
                    If xtFehler(ig).iFehlerNr = -9999 Then
                        iFehlerTyp = 2
                        iAnzMeldTexte = 1
                        sMeldTexte(iAnzMeldTexte) = xtFehler(ig).sText
                    Else
                        iFehlerTyp = 3
                    End If
                    'System not Active
                Case 3
                    iAnzMeldTexte = 1
                    sMeldTexte(iAnzMeldTexte) = xtFehler(ig).sText
                Case 600  '(Fugendes. nicht OK.)
                    ' The same class 600 condition sets bit 4 when the caller passes 1000 and bit
                    ' 1 otherwise. Both lead to an OK/Cancel question.
                    If piAktionWiederholen = 1000 Then
                        iAusg = iAusg Or 4
                    Else
                        iAusg = iAusg Or 1
                    End If
                Case 401 '(Meldung mit Funktionstaste nicht abrechenbar)
                    If xiProgramm = 2 OrElse bFehlerAnzeigen Then
                        iAusg = iAusg Or 8
                    End If
                Case 400
                    If xiProgramm = 2 Then
                        iAusg = iAusg Or 8
                    End If
                    'Alle NACH-Selektionen nur im Auswertungsmodul
                Case 410, 500
                    Select Case xtFehler(ig).iFehlerNr
                        'Beschlagverwaltung:
                        Case 5999
                            iFehlerTyp = 1
                            iHTemp = MBBS_Idx_Export(xtFehler(ig).iIdNr)
                            If iHTemp > 0 Then
                                ' If the header condition below fails, the table lines start at
                                ' index 1 instead of 2.
                                iAnzMeldTexte = 0
                                '----------------------------------------------------------------------------
                                ' 3.2.2012: Tooltipptext bestückt für den Begriff START
                                '----------------------------------------------------------------------------
                                ' nur Kurztext übernehmen und Beschlagkürzel anhängen - im Prüfprogramm kennt man nur den Beschlag - ein Tooltip ist einfach zu kurz
                                If (xtFehler(ig).iIdNr > 0 AndAlso BSfeldupd(xtFehler(ig).iIdNr).bptr > 0) Then
                                    iAnzMeldTexte = 1
                                    ' Str gives a positive number a leading space. Example: iIdNr
                                    ' 12 ends the text with " / 12 ]".
                                    sMeldTexte(iAnzMeldTexte) = gsTooltipKurztext(4) + " [" + BSbeschlag(BSfeldupd(xtFehler(ig).iIdNr).bptr).kbez.ToString() + " /" + Str(xtFehler(ig).iIdNr) + " ]"
                                End If
                                '----------------------------------------------------------------------------
                                ' 3.2.2012: Tooltipptext bestückt für den Begriff ENDE
                                '----------------------------------------------------------------------------
                                For iPtr = 1 To Minimum(gtBesExFlg(iHTemp).iAnzF, 9)
                                    iAnzMeldTexte += 1
                                    ' The table lines are consecutive from iPtrF. Example: iPtrF
                                    ' 20 and iAnzF 3 read gsBesExF(20), (21) and (22).
                                    sMeldTexte(iAnzMeldTexte) = gsBesExF(gtBesExFlg(iHTemp).iPtrF + iPtr - 1)
                                Next
                            End If
                        Case 5998
                            iFehlerTyp = 2
                            iHTemp = MBBS_Idx_Export(xtFehler(ig).iIdNr)
                            If iHTemp > 0 Then
                                iAnzMeldTexte = 0
                                '----------------------------------------------------------------------------
                                ' 3.2.2012: Tooltipptext bestückt für den Begriff START
                                '----------------------------------------------------------------------------
                                ' nur Kurztext übernehmen und Beschlagkürzel anhängen - im Prüfprogramm kennt man nur den Beschlag - ein Tooltip ist einfach zu kurz
                                If (xtFehler(ig).iIdNr > 0 AndAlso BSfeldupd(xtFehler(ig).iIdNr).bptr > 0) Then
                                    iAnzMeldTexte = 1
                                    sMeldTexte(iAnzMeldTexte) = gsTooltipKurztext(4) + " [" + BSbeschlag(BSfeldupd(xtFehler(ig).iIdNr).bptr).kbez.ToString() + " /" + Str(xtFehler(ig).iIdNr) + " ]"
                                End If
                                '----------------------------------------------------------------------------
                                ' 3.2.2012: Tooltipptext bestückt für den Begriff ENDE
                                '----------------------------------------------------------------------------
                                For iPtr = 1 To Minimum(gtBesExFlg(iHTemp).iAnzW, 9)
                                    iAnzMeldTexte += 1
                                    sMeldTexte(iAnzMeldTexte) = gsBesExW(gtBesExFlg(iHTemp).iPtrW + iPtr - 1)
                                Next
                            End If
                        Case 5997
                            iFehlerTyp = 3
                            iHTemp = MBBS_Idx_Export(xtFehler(ig).iIdNr)
                            If iHTemp > 0 Then
                                iAnzMeldTexte = 0
                                '----------------------------------------------------------------------------
                                ' 3.2.2012: Tooltipptext bestückt für den Begriff START
                                '----------------------------------------------------------------------------
                                ' nur Kurztext übernehmen und Beschlagkürzel anhängen - im Prüfprogramm kennt man nur den Beschlag - ein Tooltip ist einfach zu kurz
                                If (xtFehler(ig).iIdNr > 0 AndAlso BSfeldupd(xtFehler(ig).iIdNr).bptr > 0) Then
                                    iAnzMeldTexte = 1
                                    sMeldTexte(iAnzMeldTexte) = gsTooltipKurztext(4) + " [" + BSbeschlag(BSfeldupd(xtFehler(ig).iIdNr).bptr).kbez.ToString() + " /" + Str(xtFehler(ig).iIdNr) + " ]"
                                End If
                                '----------------------------------------------------------------------------
                                ' 3.2.2012: Tooltipptext bestückt für den Begriff ENDE
                                '----------------------------------------------------------------------------
                                For iPtr = 1 To Minimum(gtBesExFlg(iHTemp).iAnzH, 9)
                                    iAnzMeldTexte += 1
                                    sMeldTexte(iAnzMeldTexte) = gsBesExH(gtBesExFlg(iHTemp).iPtrH + iPtr - 1)
                                Next
                            End If
                        Case Else
                            ' CAD-Verbindung abgrenzen gegenüber sonstigen Möglichkeiten
                            If xtFehler(ig).iKlassNr = 410 Then
                                If xtFehler(ig).iErrorKode = 3 Then
                                    iFehlerTyp = 3
                                ElseIf xtFehler(ig).iErrorTyp > 0 Then
                                    iFehlerTyp = xtFehler(ig).iErrorTyp
                                End If
                            End If
                    End Select
                Case 1
                    If xiProgramm = 2 Then
                        iAusg = iAusg Or 8
                    End If
                Case 2
                    iAusg = iAusg Or 8
                    'Alle Satzschluß-Fehler ignorieren
                Case 7008
                Case Else
                    Select Case xtFehler(ig).iFehlerNr
                        Case 1 To 40, 51, 57, 61, 67 To 69, 71 To 74, 80 To 89
                            iAusg = iAusg Or 8
                            ' Class 0 makes Meldungstextnummer return text number 0, so these
                            ' general errors show only their number text, without a class short
                            ' text.
                            xtFehler(ig).iKlassNr = 0
                        Case 113 To 116, 118 To 120, 147, 186 To 187
                            iAusg = iAusg Or 8
                        Case Else
                            Select Case xtFehler(ig).iKlassNr
                                Case 101
                                    Select Case xtFehler(ig).iIdNr
                                        Case 40, 42
                                            Select Case xtFehler(ig).iFehlerNr
                                                Case 70, 185
                                                    ' Numbers 70 and 185 are tested before
                                                    ' ALLG_FEHL_NRumsetzen maps them to 184, so they
                                                    ' must be listed here as they stand.
                                                    iAusg = iAusg Or 2
                                                Case Else
                                                    iAusg = iAusg Or 8
                                            End Select
                                        Case 19, 20
                                            If xiProgramm = 1 Then
                                                Select Case xtFehler(ig).iFehlerNr
                                                    Case 185
                                                        iAusg = iAusg Or 4
                                                End Select
                                            Else
                                                Select Case xtFehler(ig).iFehlerNr
                                                    Case 70, 185
                                                        iAusg = iAusg Or 2
                                                    Case Else
                                                        iAusg = iAusg Or 8
                                                End Select
                                            End If
                                        Case 26
                                            Select Case xtFehler(ig).iFehlerNr
                                                Case 70, 185
                                                    iAusg = iAusg Or 2
                                            End Select
                                        Case 1 To 17
                                            Select Case xtFehler(ig).iFehlerNr
                                                Case 70, 185
                                                    iAusg = iAusg Or 2
                                                Case Else
                                                    iAusg = iAusg Or 8
                                            End Select
                                    End Select
                                Case 1001, 8000, 1000
                                    If xiProgramm = 2 Then
                                        iAusg = iAusg Or 8
                                    Else
                                        Select Case xtFehler(ig).iFehlerNr
                                            Case 184
                                                iAusg = iAusg Or 2
                                            Case Else
                                                iAusg = iAusg Or 16
                                        End Select
                                    End If
                                Case 1009, 1012, 1026
                                    If xiProgramm = 2 Then
                                        iAusg = iAusg Or 8
                                    End If
                                Case 1015, 1016, 1017
                                    If xiProgramm = 2 Then
                                        iAusg = iAusg Or 8
                                    End If
                                Case 8001
                                    If xiProgramm = 2 Then
                                        iAusg = iAusg Or 8
                                    End If
                                Case 6001, 6008
                                    If xiProgramm = 2 Then
                                        iAusg = iAusg Or 8
                                    End If
                                Case 2000 To 2112, 3000 To 3080
                                    If xiProgramm = 2 Then
                                        iAusg = iAusg Or 8
                                    End If
                                Case 1002 To 1007, 7021
                                    If xiProgramm = 2 Then
                                        iAusg = iAusg Or 8
                                    End If
                                Case 7004
                                    If xiProgramm = 2 And xtFehler(ig).iFehlerNr = 710 Then
                                        iAusg = iAusg Or 8
                                    End If
                            End Select
                    End Select
            End Select

            ' -9999 is skipped here, so its negative number is never padded into a resource key.
            Select Case xtFehler(ig).iFehlerNr
                Case 5999, 5998, 5997
                    'ignorieren, da schon oben ausgewertet
                Case -9999
                    'nicht ausgeben für SNANZEIGEN
                Case Else
                    ' Meldung_FehlerStatusmeldung sets the count back to 0 and refills sMeldTexte.
                    ' The lines built above are kept only for 5999, 5998, 5997 and -9999, which
                    ' never get here.
                    Call Meldung(ig, sMeldTexte, iAnzMeldTexte)
            End Select


            If iAnzMeldTexte > 0 Then
                ' VB evaluates And before Or, so this reads: display flag, or evaluation program,
                ' or (the new lines keep the total within kiAnzAnzeigeFehler and program 1).
                ' Example: 10 lines collected plus 3 new ones gives 13 > 12, so capture gets "..."
                ' and stops.
                If bFehlerAnzeigen Or xiProgramm = 2 Or iAnzFehler + iAnzMeldTexte <= kiAnzAnzeigeFehler And xiProgramm = 1 Then
                    ' Meldungszeilen in Meldungshauptkette aufnehmen
                    ReDim Preserve sFT(iAnzFehler + iAnzMeldTexte)
                    Utility.Initialize(sFT, String.Empty)
                    ' die eigentlichen Meldungszeilen anhängen
                    For ix = 1 To iAnzMeldTexte
                        sFT(iAnzFehler + ix) = sMeldTexte(ix)
                    Next ix
                    iAnzFehler = iAnzFehler + iAnzMeldTexte
                Else
                    iAnzFehler = iAnzFehler + 1
                    ReDim Preserve sFT(iAnzFehler)
                    Utility.Initialize(sFT, String.Empty)
                    ' "..." marks a cut list. Errors after this one are not examined, but the
                    ' marking loop below still runs over all of them.
                    sFT(iAnzFehler) = "..."
                    'Abbruch
                    Exit For
                End If
            Else
                'Keine Meldung ausgegeben
            End If
        End If
    Next ig
    up = "   "
    '            (einzelne Meldpositionen besser ausgedruckt)
    xiFehlanz = 0
    '   Ausgabe der Meldungen
    For ig = 1 To xiFehlges
        ' Warnings (flag 2) are marked done unless bit 4 is also set. "X" has code 88, and 88 And
        ' 99 = 64, so marked entries never pass the filter at the top again.
        If ((Asc_C(xtFehler(ig).sKz) And 99) = 2) AndAlso ((Asc_C(xtFehler(ig).sKz) And 70) <> 6) Then
            xtFehler(ig).sKz = "X"c
        End If
    Next ig

    If iAnzFehler <> 0 Then
        '.....Mitteilungsfenster konfigurieren (Standardkonfiguration)
        eButtons = MessageBoxButtons.OK
        eDefaultButton = MessageBoxDefaultButton.Button1
        eIcon = MessageBoxIcon.None
        eErgebnis = DialogResult.None

        ' In evaluation, with the display flag, or with iAnzeigeFehler = -1, the lines go only to
        ' the error file and no box appears. eErgebnis then stays None.
        If xiProgramm = 2 Or bFehlerAnzeigen Or gtSchalter.iAnzeigeFehler = -1 Then
            For ix = 1 To iAnzFehler
                ' iFehlerTyp holds the type of the last error examined, so every logged line gets
                ' that record type.
                Call FehlerProt(sFT(ix), iFehlerTyp)
            Next ix
        Else
            eIcon = MessageBoxIcon.Exclamation
            eButtons = MessageBoxButtons.OK
            eDefaultButton = MessageBoxDefaultButton.Button1
            ' Only a low nibble of exactly 1 or 4 gives an OK/Cancel question. Mixed bits such as
            ' 1 Or 8 = 9, or bit 2 alone, keep the exclamation OK box. Bit 16 is outside the mask.
            Select Case iAusg And 15
                Case 1
                    eIcon = MessageBoxIcon.Question
                    eButtons = MessageBoxButtons.OKCancel
                    ' With 2000 the Cancel button is the default, so pressing Enter does not
                    ' confirm.
                    If piAktionWiederholen = 2000 Then eDefaultButton = MessageBoxDefaultButton.Button2
                Case 4
                    eIcon = MessageBoxIcon.Question
                    eButtons = MessageBoxButtons.OKCancel
            End Select
            'Meldung ausgeben
            sx = String.Empty
            For ig = 1 To iAnzFehler
                sx = sx & sFT(ig)
                If ig < iAnzFehler Then
                    ' Wenn erfolgreich, immer voller Zeilenumbruch
                    sx = sx & Chr(13)
                End If
            Next ig
            If xiProgramm = 1 Then
                ' Painting stays off while the modal box is open if module 600 is initialized and
                ' dimensioning is active. Both switches are reset right after the box.
                If Callbacks.Modul_Initialisiert(600) AndAlso Callbacks.ESP_BemassungAktiv.Invoke() = True Then
                    gtSchalter.bKeinPaint = True
                End If
            End If

            ' bKeinSavePCOPY stays set only while the box is open.
            gtSchalter.bKeinSavePCOPY = True
            '....Meldung ausgeben
            eErgebnis = MessageBox.Show(Framework.SingletonBase(Of SystemSettings, Lazy(Of SystemSettings)).Instance.ParentWindowHandle, _
                                        sx, gsTooltipKurztext(3), _
                                        eButtons, eIcon, eDefaultButton)
            gtSchalter.bKeinSavePCOPY = False
            gtSchalter.bKeinPaint = False
        End If

        ' In evaluation, shown warnings (flag 32) are marked done so they are not reported again.
        If xiProgramm = 2 Then
            For ig = 1 To xiFehlges
                If ((Asc_C(xtFehler(ig).sKz) And 99) = 32) Then
                    'Nicht mehr fehlerverdächtig
                    xtFehler(ig).sKz = "X"c
                End If
            Next ig
        End If

        ' Error 210 with text gsFehlerTexte(4) is raised to the caller so it can end its action.
        ' With iAnzeigeFehler = -1 nothing is raised.
        If Not gtSchalter.iAnzeigeFehler = -1 Then
            If bFehlerAnzeigen Then
                If (iAusg And 8) = 8 Then
                    Err.Description = gsFehlerTexte(4)
                    Err.Raise(210)
                End If
            ElseIf xiProgramm = 2 Then
                '  Auswertung
                If (iAusg And 8) = 8 Then
                    Err.Description = gsFehlerTexte(4)
                    Err.Raise(210)
                End If
            Else
                'Erfassung

                If piAktionWiederholen >= 1000 Then
                    'nur Einzelmeldungen
                    'Aktions.- bzw. Satzschlußfehler
                    If eErgebnis = DialogResult.OK Then
                        'Aufforderung, aber danach Aktion wiederholen
                        piAktionWiederholen = -1
                    Else
                        'Aufforderung, aber Abschluß durch Fehlermeldung nicht mehr möglich
                        piAktionWiederholen = 0
                    End If
                Else
                    ' From 1000 upward the caller gets -1 after OK (repeat the action) or 0 after
                    ' Cancel. Below 1000 the result decides whether 210 is raised.
                    If Not (eErgebnis = DialogResult.OK) Then
                        ' Satz verwerfen aber nach Fehlermeldung
                        If Not (iAusg = 1) Or (iAusg And 8) = 8 Then
                            Err.Description = gsFehlerTexte(4)
                            Err.Raise(210)
                        End If
                    ElseIf (iAusg And 16) = 16 Then
                        Err.Description = gsFehlerTexte(4)
                        Err.Raise(210)
                    End If
                End If
            End If
        End If
    End If
End Sub

'Bestimmen der Fehlernummer (umgewandelten Fehlernummer FKL069)
Public Function ALLG_FEHL_NRumsetzen(ByRef piFehlerNr As Short) As Short

    Dim lsFehlerzeile As Integer

    'Fehlerbehandlung (Fehlerbehandlungsvariable muß direkt hinter dem DIM stehen)
    lsFehlerzeile = csFehlerzeile
    csFehlerzeile = klModulID + 2

    ' Zuweisung der Fehlernummer
    Select Case piFehlerNr
        ' These numbers share text 184, and 53 shares text 112. All other numbers keep their
        ' value.
        Case 70, 146, 184, 185
            ALLG_FEHL_NRumsetzen = 184
        Case 53, 112
            ALLG_FEHL_NRumsetzen = 112
        Case Else
            ALLG_FEHL_NRumsetzen = piFehlerNr
    End Select

    csFehlerzeile = lsFehlerzeile
End Function


'Fehlerprotokollierung
Public Sub FehlerProt(ByRef psText As String, Optional ByVal piSatzArt As Short = 1)
    ' Leider muss es hier die Prüfung auf den Parameter geben wegen der Aufrufkompatibilität der schon übernommenen Dlls des Leistungsverzeichnisses
    If gbKeinSatzInErrorDatei Then
        ' Returns before csFehlerzeile is changed, and no record is written.
        Exit Sub
    End If

    'Fehlerzeile setzen
    Dim lsFehlerzeile As Integer = csFehlerzeile
    csFehlerzeile = klModulID + 4
    Dim sPrgName As String = String.Empty
    ' Datensatz
    Dim centsperrrekord As New errrecord

    ' Fehlerdatei ggf. öffnen
    If Not CSoffen(10) Then
        ' If the file is still not open after the attempt, the text is dropped without an error.
        Call PGM_OeffneErrorDatei()
        If Not CSoffen(10) Then
            csFehlerzeile = lsFehlerzeile
            Exit Sub
        End If
    End If

    ' Satzart festhalten
    centsperrrekord.satzart = piSatzArt

    ' Programmname plus BelegDatei (mit Endung)
    If xiProgramm = 2 Then
        centsperrrekord.programm = "AUSWERT"
        sPrgName = CSaftmerk.fertauftrnr & "." & gtDaten67.sBelegEndung
    Else
        centsperrrekord.programm = "ERFASSEN"
        sPrgName = CSaftmerk.auftrnr & "." & gtDaten67.sBelegEndung
    End If

    centsperrrekord.dateiname = sPrgName
    centsperrrekord.atnr = gtDaten67.sBelegNr
    centsperrrekord.pos = CSaftmerk.posnr
    centsperrrekord.fehler = psText

    ' Satz wegschreiben
    FileManager.FilePut(33, centsperrrekord.Serialize(), glAnzErrDat, False, False)

    ' The file is marked as holding errors with display bit 4 or in evaluation. Capture without
    ' that bit writes the record without setting the mark.
    If (Asc_C(CSaftmerk.merkmal3) And 4) > 0 Then
        gtDaten67.bFehlerInDatei = True
    End If

    If xiProgramm = 2 Then
        gtDaten67.bFehlerInDatei = True
    End If
    ' Increment only after FilePut, so a failing write does not skip a record number.
    glAnzErrDat = glAnzErrDat + 1

    'Fehlerbehandlung
    csFehlerzeile = lsFehlerzeile

End Sub

Sub Meldung(ByRef piIdx As Short, ByRef psT() As String, ByRef piAnz As Short)
    'Fehlerbehandlung
    Dim lsFehlerzeile As Integer = csFehlerzeile
    csFehlerzeile = klModulID + 6

    Dim iLen As Short
    Dim iFehlerNr As Short
    Dim iTextnr As Short, iUTextnr As Short
    Dim iUTF As Boolean

    Dim tTexteZeichnen(1) As texte
    Utility.Initialize(tTexteZeichnen)

    Dim sTEXT_KURZ As String = String.Empty
    Dim sTxt As String = String.Empty
    Dim sTextDatei As String

    With xtFehler(piIdx)
        'Meldung zerlegen und Text allein holen
        Call Meldungstextnummer(.iKlassNr, iTextnr, iUTextnr)
        sTEXT_KURZ = String.Empty
        If iTextnr > 0 Then
            ' Text files below 1000 are read with the UTF flag. Text 1000 (classes 4100 to 4102)
            ' is read without it.
            If iTextnr < 1000 Then iUTF = True
            sTextDatei = "0000"
            sTxt = CStr(iTextnr)
            ' Left-pads the text number to four digits. Example: 39 gives "0039" and the file
            ' "AUFTR000.T0039".
            Mid(sTextDatei, 5 - Len(sTxt), Len(sTxt)) = sTxt
            'ggf. ueber TEXT_Laden(Konfig.)
            Call FuellenText(tTexteZeichnen, "AUFTR000.T" & sTextDatei, iUTF, False)
            ' The short text is the part before "#". With no "#", or "#" first, iLen becomes 1 and
            ' only the first character is kept.
            iLen = InStr(tTexteZeichnen(1).text(iUTextnr).Value, "#") - 1
            If iLen <= 0 Then iLen = 1
            sTEXT_KURZ = RTrim(Left(tTexteZeichnen(1).text(iUTextnr).Value, iLen))
        End If

        'Text
        If (Asc_C(xtFehler(piIdx).sKz) And 128) = 128 Then
            ' Bit 128 of the flag adds the stored text sText in brackets.
            sTxt = "[" & Trim$(xtFehler(piIdx).sText) & "]" 'Originaltext in (..)
        Else
            sTxt = String.Empty
        End If
        If sTEXT_KURZ = String.Empty Then
            sTEXT_KURZ = sTxt
        Else
            sTEXT_KURZ = sTEXT_KURZ & " " & sTxt
        End If

        ' The message text is looked up with the mapped number, so 70, 146 and 185 show the text
        ' of 184.
        iFehlerNr = ALLG_FEHL_NRumsetzen(xtFehler(piIdx).iFehlerNr)
        Call Meldung_FehlerStatusmeldung(iFehlerNr, piAnz, psT)
        If Trim$(sTEXT_KURZ) <> String.Empty Then
            ' The class short text goes in front of the first status line only.
            psT(1) = sTEXT_KURZ & " " & psT(1)
        End If
    End With

    'Fehlerbehandlung
    csFehlerzeile = lsFehlerzeile
End Sub

Public Sub Meldung_FehlerStatusmeldung(ByRef piFehlerNr As Short, ByRef piAnz As Short, ByRef psT() As String)
    'Fehlerbehandlung (Fehlerbehandlungsvariable muß direkt hinter dem DIM stehen)
    Dim lsFehlerzeile As Integer = csFehlerzeile
    csFehlerzeile = klModulID + 8
    Dim iAnfang As Short
    Dim bFehlerMeldungExistiert As Boolean
    Dim sFlNr As String
    Dim sx As String = String.Empty
    Dim sKey As String = String.Empty

    ' Fehlerstatusmeldung nur für CAD-Meldungen (70,184,185...)...
    ' .....und für Fehlermeldungen (Meldungen > 2000)

    piAnz = 0

    sFlNr = "0000"
    'Zeilen auf 1 - 9 formatieren
    sx = CStr(piFehlerNr)
    ' Left-pads the number to four digits. Example: 184 gives keys "KLAESWOR_AUFTR000.F0184_1" to
    ' "_10". Numbers from 8000 up have no prefix.
    Mid(sFlNr, (5 - Len(sx)), Len(sx)) = sx
    If piFehlerNr < 8000 Then
        sx = "KLAESWOR_AUFTR000.F" & sFlNr & "_"
    Else
        sx = "AUFTR000.F" & sFlNr & "_"
    End If

    ' Meldungstexte (max Anz = 10) der Fehlerstatusmeldung
    Dim sKeyWert As String = String.Empty
    ' psT must have index 10. Each key is tried even after a gap.
    For iAnfang = 1 To 10
        sKey = sx & CStr(iAnfang)
        Try
            sKeyWert = Framework.ApplicationServices.Resources.ResourceManager.Default.GetString(sKey)
            If Not String.IsNullOrEmpty(sKeyWert) Then
                bFehlerMeldungExistiert = True
                ' piAnz becomes the highest index found, so a missing key in between leaves that
                ' slot with its earlier content.
                piAnz = iAnfang
                psT(iAnfang) = sKeyWert.TrimEnd()
            End If
        Catch ex As Exception
            ' A failed lookup is passed on and the loop goes on with the next key.
            ApplicationProxy.Current.HandleException(ex)
        End Try
    Next iAnfang

    ' With no resource text, exactly one general line is returned. Example: 150 gives
    ' "Btrieve-Fehler Nr:  150".
    If Not bFehlerMeldungExistiert Then
        'Fehlertext allgemein
        Select Case piFehlerNr
            Case 1 To 89
                psT(1) = "Fehler Nr: " & Str(piFehlerNr)
            Case 101 To 199
                'Btrieve-Fehler
                psT(1) = "Btrieve-Fehler Nr: " & Str(piFehlerNr)
            Case Else
                psT(1) = "Fehler Nr: " & Str(piFehlerNr) & " nicht gefunden"
        End Select
        piAnz = 1
    End If

    'Fehlerbehandlung
    csFehlerzeile = lsFehlerzeile
End Sub

Public Sub Meldungstextnummer(ByRef piKlassNr As Short, ByRef piTextNr As Short, ByRef piUtextNr As Short)
    'Fehlerbehandlung (Fehlerbehandlungsvariable muß direkt hinter dem DIM stehen)
    Dim lsFehlerzeile As Integer = csFehlerzeile
    csFehlerzeile = klModulID + 10

    ' Allgemeine Fehlermeldungen
    Select Case piKlassNr
        Case 1026
            piTextNr = 37 : piUtextNr = 14       '(JÖDA - HL1)
        Case 1019
            piTextNr = 39 : piUtextNr = 13       '(VA-HORIZO >= 87 mm)
        Case 1018
            piTextNr = 39 : piUtextNr = 14       '(HL   >= 87 mm)
        Case 1021
            piTextNr = 39 : piUtextNr = 15       '(HL-KS/KP   >= 87 mm)
        Case 1020
            piTextNr = 39 : piUtextNr = 16       '(VA-HORIZO > 70 mm)
        Case 1023
            piTextNr = 39 : piUtextNr = 17       '(HL  >70 mm)
        Case 1022
            piTextNr = 39 : piUtextNr = 18       '(HL-KS/KP > 70 mm)
        Case 1025
            piTextNr = 39 : piUtextNr = 19       '(VA-HORIZO - Konterung)
        Case 1024
            piTextNr = 39 : piUtextNr = 20       '(HL - Konterung)
        Case 1000
            piTextNr = 39 : piUtextNr = 12       '(Bemaßung überzogen)
        Case 100, 101
            piTextNr = 24 : piUtextNr = 1        '(Fehlerarten im Satz)
        Case 300
            piTextNr = 39 : piUtextNr = 1        '(VA - H zu klein)
        Case 301
            piTextNr = 39 : piUtextNr = 2        '(VA - B zu klein)
        Case 302
            piTextNr = 39 : piUtextNr = 3        '(VA - H und B zu klein)
        Case 1015
            piTextNr = 100 : piUtextNr = 1        '(nicht verfügbarer Wert)
        Case 1016
            piTextNr = 100 : piUtextNr = 2        '(unzulässige Aussteifung)
        Case 1017
            piTextNr = 100 : piUtextNr = 3        '(unzulässige FO+VI-Aussteifung)
        Case 3523
            piTextNr = 100 : piUtextNr = 4        '(Aussteifungsrichtung nicht FO oder VI)
        Case 1001
            piTextNr = 38 : piUtextNr = 1        '(Typ nicht verfügbar)
        Case 1002
            piTextNr = 38 : piUtextNr = 2        '(Type von der Datenbasis unzulässig)
        Case 1003
            piTextNr = 38 : piUtextNr = 3        '(Typ von Datenbasis nicht erlaubt)
        Case 1004
            piTextNr = 38 : piUtextNr = 4        '(Typ bei Loewe und Fenrir für Pfosten-Riegel-Elemente unzulässig)
        Case 1005
            piTextNr = 38 : piUtextNr = 5        '(Typ bei Loewe und Fenrir unzulässig)
        Case 1006
            piTextNr = 38 : piUtextNr = 6        '(Typ bei Loewe und Fenrir nur für Sprossenelemente)
        Case 1007
            piTextNr = 38 : piUtextNr = 7        '(Typ bei Loewe und Fenrir nur für Sprossenelemente mit Scheibenfase)
        Case 1008
            piTextNr = 38 : piUtextNr = 8        '(Fase der Sprossen bei gegebenem Typ unzulässig)
        Case 1009
            piTextNr = 38 : piUtextNr = 9        '(Falzregister - kein Holz)
        Case 1010
            piTextNr = 38 : piUtextNr = 10        '(Falzregister - Maßtechnik mit Glaseinschub)
        Case 1011
            piTextNr = 38 : piUtextNr = 11        '(Falzregister - Maßtechnik mit Glaseinschub)
        Case 1012, 1027
            piTextNr = 38 : piUtextNr = 12        '(keine O-Sprosse)
        Case 1013
            piTextNr = 38 : piUtextNr = 13        '(farbiger Alu-Abschluß)
        Case 1014
            piTextNr = 38 : piUtextNr = 14
        Case 2000, 2500
            piTextNr = 24 : piUtextNr = 3        '(Satzart nicht vorhanden)
        Case 2001, 2501
            piTextNr = 24 : piUtextNr = 2        '(Datei1/Satzart nicht für Programm)
        Case 2002
            piTextNr = 24 : piUtextNr = 20       '(Datensatz nicht erweitert)
        Case 2011
            piTextNr = 4 : piUtextNr = 1        '(kein offener Satzkopf)
        Case 2050
            piTextNr = 4 : piUtextNr = 3        '(Kissenbreite > Flügelteilung)
        Case 2052
            piTextNr = 4 : piUtextNr = 4        '(Dimension)
        Case 2060
            piTextNr = 4 : piUtextNr = 5        '(Sprosse zu kurz)
        Case 2061
            piTextNr = 4 : piUtextNr = 6        '(Sprosse zu lang)
        Case 2111
            piTextNr = 4 : piUtextNr = 11        'Stulpelement: Regelprofil zu breit
        Case 2112
            piTextNr = 4 : piUtextNr = 12        'Stulpelement: Überprofil zu breit
        Case 2520
            piTextNr = 4 : piUtextNr = 2        '(kein offener Teilkopf)
        Case 2580
            piTextNr = 4 : piUtextNr = 7        '(Sperre und Förderprofil nebeneinander)
        Case 2590
            piTextNr = 4 : piUtextNr = 8        '(Sperre und Förderprofil nebeneinander)
        Case 2600
            piTextNr = 4 : piUtextNr = 9        '(Sperre und Förderprofil nebeneinander)
        Case 2610
            piTextNr = 4 : piUtextNr = 10       '(Sperre und Förderprofil nebeneinander)
        Case 2613
            piTextNr = 4 : piUtextNr = 13
        Case 2622
            piTextNr = 4 : piUtextNr = 14
        Case 3000, 3500
            piTextNr = 24 : piUtextNr = 4        '(Satzart in Teiledatei nicht abfertbar)
        Case 3012
            piTextNr = 3 : piUtextNr = 1        '(Rahmenhöhe)
        Case 3022, 3522
            piTextNr = 3 : piUtextNr = 3        '(Riegelabstand)
        Case 3031
            piTextNr = 3 : piUtextNr = 4        '(Riegelabstand)
        Case 3032
            piTextNr = 3 : piUtextNr = 5        '(Riegelabstand)
        Case 3040
            piTextNr = 3 : piUtextNr = 6        '(Riegelfeld bei UH nicht abfertbar)
        Case 3051
            piTextNr = 3 : piUtextNr = 8        '(Sprosse bei UH nicht abfertbar)
        Case 3052
            piTextNr = 3 : piUtextNr = 9        '(Sprosse bei UH nicht abfertbar)
        Case 3080
            piTextNr = 3 : piUtextNr = 10       '(Teil kann nicht abgefertigt werden)
        Case 3521
            piTextNr = 3 : piUtextNr = 2        '(Elementteilung)
        Case 3621
            piTextNr = 3 : piUtextNr = 11        '(Ladeschlauch mit Teilung)
        Case 3622
            piTextNr = 3 : piUtextNr = 12        '(Ladeschlauch mit Quersteg)
        Case 4000
            piTextNr = 24 : piUtextNr = 5        '(Satzart in UH-Dat. nicht abfertbar)
        Case 4001
            piTextNr = 4 : piUtextNr = 15        '(Satzart in UH-Dat. muss weg)
        Case 4002
            piTextNr = 4 : piUtextNr = 16        '(RegelKS-Teil bei Eurotec und Fenrir nur im Hauptprof.2)
        Case 4003
            piTextNr = 4 : piUtextNr = 17        '(Überprofil gefast bei Eurotec und Fenrir)
        Case 4004
            piTextNr = 4 : piUtextNr = 18        '(kein "+"-Eckpfosten je PR bei Loewe)
        Case 4500
            piTextNr = 24 : piUtextNr = 6        '(Satzart in Verst.-Dat. nicht abfertbar)
        Case 5014
            piTextNr = 18 : piUtextNr = 3        '(keine Umleimerdaten für diesen Beschlag)
        Case 5013 'Antriebsverwechselung
            piTextNr = 9 : piUtextNr = 6        '(Antriebsart inv. U erforderlich)
        Case 5000
            piTextNr = 9 : piUtextNr = 5        '(Antriebsaufpreis vorhanden)
        Case 5001
            piTextNr = 8 : piUtextNr = 4        '(Ausgleichrahmen: Ext. u. Int. nicht möglich)
        Case 5002
            piTextNr = 8 : piUtextNr = 5        '(Das äußere AR ist nur mit AGSN oder SN möglich)
        Case 5003
            piTextNr = 8 : piUtextNr = 6        '(Das innere AR ist nur mit St oder Ha möglich)
        Case 5004
            piTextNr = 8 : piUtextNr = 7        '(Abschnitt der UH fehlerhaft oder nicht ausweisbar)
        Case 5005
            piTextNr = 8 : piUtextNr = 8        '(Abschnitt/Feld fehlerhaft oder nicht ausweisbar)
        Case 5010
            piTextNr = 9 : piUtextNr = 4        '(Beidanschlagfehler Tedo)
        Case 5011
            piTextNr = 9 : piUtextNr = 2        '(Beidanschlagfehler Stulp, Sprosse)
        Case 5012
            piTextNr = 9 : piUtextNr = 3        '(Beidanschlagfehler Pfosten, Verteilölung)
        Case 6000
            piTextNr = 24 : piUtextNr = 12       '(Satzart nicht für Verst.-System abfertbar)
        Case 6001
            piTextNr = 9 : piUtextNr = 13       '(keine Verst.-Materialdatei vorhanden)
        Case 6002
            piTextNr = 9 : piUtextNr = 8        '(Vert.Verstärkung fehlt)
        Case 6003
            piTextNr = 9 : piUtextNr = 9        '(Drehriegel fehlt)
        Case 6004
            piTextNr = 9 : piUtextNr = 12        '(Verst.-Dat. für Pilzkopf-KS erforderlich)
        Case 6005
            piTextNr = 9 : piUtextNr = 19       '(Manuelle Eingabe: Kein sds-Verst. möglich)
        Case 6007
            piTextNr = 9 : piUtextNr = 14       '(Einzelverstärkungs-Nr. fehlt)
        Case 6008, 6009
            piTextNr = 9 : piUtextNr = 20       '(Einzelverstärkungs-Nr. nicht mehr gültig)
        Case 7001
            piTextNr = 24 : piUtextNr = 19       '(Satzart in BVS-Datei nicht erwartet)
        Case 7002
            piTextNr = 9 : piUtextNr = 1        '(keine BVS-Materialdatei vorhanden)
        Case 7003
            piTextNr = 37 : piUtextNr = 1        '(BVS-System)
        Case 7004
            piTextNr = 37 : piUtextNr = 2        '(Beidanschlagfehler)
        Case 7005
            piTextNr = 37 : piUtextNr = 3        '(Bandeinschubschlitz)
        Case 7006
            piTextNr = 37 : piUtextNr = 4        '(Ungeeignet z.B. für Stulp oberen Abschluss)
        Case 7019
            piTextNr = 37 : piUtextNr = 8        '(Ungeeignet z.B. für Stulpabschluß-Isolator)
        Case 7007
            piTextNr = 37 : piUtextNr = 5        '(BVS-System gebrochen)
        Case 7018
            piTextNr = 37 : piUtextNr = 9        '(Schattenfuge für FL-Rohr nicht geeignet)
        Case 7008
            piTextNr = 37 : piUtextNr = 6        '(Abschottung zu groß)
        Case 7009
            piTextNr = 37 : piUtextNr = 7        '(BVS ohne Dekorfläche)
        Case 7021
            piTextNr = 37 : piUtextNr = 10        '(BVS-Längenabschnitt zu lang)
        Case 7022
            piTextNr = 37 : piUtextNr = 11        '(BVS-Isolator nicht möglich)
        Case 7023
            piTextNr = 37 : piUtextNr = 12        '(BVS-ND-Eckanfasung nicht möglich)
        Case 7024
            piTextNr = 37 : piUtextNr = 13        '(BVS-Material mit Glashalteleiste)
        Case 8000
            piTextNr = 39 : piUtextNr = 4        '(Flügelsystem ist nur für das Innenfeld)
        Case 8001
            piTextNr = 39 : piUtextNr = 5        '(Flügelsystem ist nur für das Innenfeld und Außenfeld)
        Case 8002
            piTextNr = 24 : piUtextNr = 9        '(Stulpwechsel bei Fenrir nicht möglich)
        Case 8003
            piTextNr = 24 : piUtextNr = 10       '(Stulpwechsel bei Loewe nicht möglich)
        Case 8004
            piTextNr = 24 : piUtextNr = 13       '(Stulpwechsel bei Eurotec nicht möglich)
        Case 8005
            piTextNr = 39 : piUtextNr = 6        '(Anzahl der Rahmen ist falsch)
        Case 8012
            piTextNr = 39 : piUtextNr = 11        '(Element 3-Flügel-Rahmen 2-Flügel....verboten
        Case 8006
            piTextNr = 24 : piUtextNr = 8        '(Flügelsystem für Elemente unzulässig)
        Case 8007
            piTextNr = 24 : piUtextNr = 11       '(Flügelsystem für Stulp unzulässig)
        Case 8008
            piTextNr = 39 : piUtextNr = 7        '(Eck-, Raumsparschlaufe unzulässig)
        Case 8009
            piTextNr = 39 : piUtextNr = 8        '(zu diesem Rahmenmaterial gibt es keine Eck- und Raumsparschlaufe)
        Case 8010
            piTextNr = 39 : piUtextNr = 9        '(Eck- und Raumsparschlaufe ist Sonderanfertigung)
        Case 8011
            piTextNr = 39 : piUtextNr = 10        '(zwei Flügelsysteme in einem Element)
        Case 7010
            piTextNr = 24 : piUtextNr = 14       '(Stulpeckverbinder unzulässig - BUG 25699)
        Case 7011
            piTextNr = 24 : piUtextNr = 15       ' 2x2 komb. Elemente sind unzulässig
        Case 7012
            piTextNr = 24 : piUtextNr = 16       ' 2x3 komb. Elemente sind unzulässig
        Case 7013
            piTextNr = 38 : piUtextNr = 15       ' Falzkopplung ist nur bei Fenrir erlaubt
        Case 7014
            piTextNr = 38 : piUtextNr = 16       ' Rahmenoptionen sind bei Fenrir unzulässig
        Case 7016
            piTextNr = 38 : piUtextNr = 17       ' Dichtungsmaßtechnik ist nur für 511 / 152 erlaubt
        Case 7017
            piTextNr = 38 : piUtextNr = 18       ' Anschlußmaßtechnik ist nur für 511 / 152 erlaubt
        Case 7015
            piTextNr = 38 : piUtextNr = 19       ' Rahmenfalzkopplung braucht Rahmenzwischenstück immer bei Fenrir
        Case 7020
            piTextNr = 38 : piUtextNr = 20       ' Auftrennung des Elements nur mit Mittelrahmen
        Case 4100
            piTextNr = 1000 : piUtextNr = 1       ' PR-Element wählbar
        Case 4101
            piTextNr = 1000 : piUtextNr = 2       ' PR-Element + Eck-Pfosten
        Case 4102
            piTextNr = 1000 : piUtextNr = 3       ' Eck-Pfosten
        Case Else
            piTextNr = 0 : piUtextNr = 0        '(Fehler ohne Text!)
    End Select
    csFehlerzeile = lsFehlerzeile
End Sub

End Module
