' Computes fitting data for the fields (sashes) of a construction. MBBS_Beschlagsfalz is the
' top-level run: it computes each sash's fitting region with MBBS_BeschlagsfalzFeld, fills
' eBesFalzluft at sides next to a Stulp, and optionally calls AnalysisFittingService through
' MBBS_ServiceBeschlag. It then re-checks each remaining sash with MBBS_BeschlagPruefen, which
' reads that field's gtBesExFlg record through MBBS_Idx_Export and MBBS_AuswertenExport into
' BSfeldupd. The MBBS_KBI_Fluegel_Gewicht family adds up a sash weight from glass, profiles,
' inserts, bars, bar frames, glazing beads and reinforcements, mostly as length or area times
' table values. Other helpers build FittingAutoParIn lists, a hex colour and a pivot position, and
' every routine saves csFehlerzeile, sets its own code and restores it before a normal exit.
Imports Telbetra.Construction.Database
Imports Telbetra.Construction.Gateways.Technic3D.Fitting
Imports Telbetra.Construction.Manager
Imports Telbetra.Construction.Types
Imports Telbetra.Construction.Enumerations
Imports Telbetra.Construction.Geometry
Imports Telbetra.Construction.Types.Nuts3D
Imports Telbetra.Construction.Text
Imports Telbetra.Construction.Gateways.Technic3D
Imports Telbetra.Construction.Services.Outgoing
Imports Telbetra.Construction.Utility
Imports Telbetra.Framework.Ipc.Services

Public Module erf031
    ''' <summary>
    ''' klModulID equals klModul times 1000 (6014 × 1000 = 6014000); the csFehlerzeile codes set in
    ''' this module, 6014004 to 6014090, lie just above it.
    ''' </summary>
    Private Const klModul As Short = 6014 'Modulnummer
    Private Const klModulID As Integer = 6014000 'ModulID

#Region "17001-6000 Beschlagsberechnung"
    ' Modulnummer mit an die Zehnerstelle angehängter Funktionsgruppenziffer
    ' Fehlertypen: 1 = abbruch erforderlich
    '              2 = abbruch nicht erforderlich, da Voreinstellung

    Public Sub MBBS_AuswertenExport(ByVal piFeldNr As Integer, _
                               ByRef peGriffsitz As Single, _
                               ByRef psGriffsitz As String, _
                               ByRef psGrifflage As String, _
                               ByRef piFehlerNr As Short, _
                               ByVal pbMeldung As Boolean, _
                               ByRef pbGriffGeaendert As Boolean)

        ' Zweck:  Werteübergabe aus Securiglazexport für die Berechnung
        Dim alterror As Integer = csFehlerzeile
        'Internal Datums
        Dim iIdx As Short
        Dim iFehlerMVs As Short
        Dim iFehlerMVw As Short
        Dim eTemp As Single
        Dim bExecute As Boolean
        Dim sGriffTemp As String = String.Empty

        ' Every routine here keeps the caller's csFehlerzeile in a local, sets a code of its own
        ' while it runs and restores the saved code before each normal exit, so errors raised
        ' inside carry this routine's code without losing the caller's.
        csFehlerzeile = 6014004
        ' psGrifflage starts as a single space and is replaced only when an export record exists
        ' and its sGriffLage is one of the letters O, U, L or R.
        psGrifflage = " "

        ' MBBS_Idx_Export returns 0 when no gtBesExFlg record belongs to piFeldNr; then, or when
        ' gtSchalter.bVerwerfenUndOptBes is set, nothing below runs and peGriffsitz, psGriffsitz,
        ' piFehlerNr and pbGriffGeaendert keep the caller's values.
        iIdx = MBBS_Idx_Export(piFeldNr)
        If iIdx > 0 And Not gtSchalter.bVerwerfenUndOptBes Then
            ' The two sMV strings (left-trimmed) and both visibility flags are copied into
            ' BSfeldupd before iOk is looked at, so they are taken over even when the record
            ' reports a problem.
            BSfeldupd(piFeldNr).sMV(1) = LTrim(gtBesExFlg(iIdx).sMVs)
            BSfeldupd(piFeldNr).sMV(2) = LTrim(gtBesExFlg(iIdx).sMVw)
            BSfeldupd(piFeldNr).yGriffSichtbar = gtBesExFlg(iIdx).yGriffSichtbar
            BSfeldupd(piFeldNr).yGriffStulpSichtbar = gtBesExFlg(iIdx).yGriffStulpSichtbar
            ' Both branches read sGriff and sGriffLage in the same way; a nonzero iOk also maps 1,
            ' 2 and 3 to piFehlerNr 5997, 5998 and 5999 and clears csanzeige, while any other
            ' nonzero iOk leaves piFehlerNr as it was.
            Select Case gtBesExFlg(iIdx).iOk
                Case 0                                          'Griffsitz übernehmen
                    sGriffTemp = gtBesExFlg(iIdx).sGriff
                    ' sGriffTemp keeps the exported text unchanged and eTemp its numeric value
                    ' from ALLG_VAL, so both forms of the same Griffsitz can be handed back to the
                    ' caller together.
                    eTemp = ALLG_VAL(sGriffTemp)
                    ' InStr gives the 1-based position of the letter in "OULR", and that position
                    ' becomes the text of psGrifflage: "U" gives 2 and so "2", "R" gives "4"; a
                    ' letter not in the list gives 0 and leaves the space. iFehlerMVs only holds
                    ' this position here.
                    iFehlerMVs = InStr("OULR", gtBesExFlg(iIdx).sGriffLage.ToString)
                    If iFehlerMVs > 0 Then psGrifflage = CStr(iFehlerMVs)
                Case Else
                    sGriffTemp = gtBesExFlg(iIdx).sGriff
                    eTemp = ALLG_VAL(sGriffTemp)
                    iFehlerMVs = InStr("OULR", gtBesExFlg(iIdx).sGriffLage.ToString)
                    If iFehlerMVs > 0 Then psGrifflage = CStr(iFehlerMVs)
                    Select Case gtBesExFlg(iIdx).iOk
                        Case 1
                            piFehlerNr = 5997
                        Case 2
                            piFehlerNr = 5998
                        Case 3
                            piFehlerNr = 5999
                    End Select
                    ' csanzeige is emptied, so MBBS_BeschlagPruefen passes an empty csanzeige as
                    ' message text when it records this error code afterwards.
                    csanzeige = ""
            End Select

            ' bExecute decides whether the exported Griffsitz replaces the caller's. It is cleared
            ' only when kzstulp has bit 32 and the caller's trimmed psGriffsitz is empty, or, with
            ' xiProgramm 1, is "0"; so such a field with psGriffsitz "  " keeps its blank value.
            bExecute = True
            If Trim(psGriffsitz) = String.Empty And (Asc_C(BSfeldupd(piFeldNr).kzstulp) And 32) > 0 Then
                bExecute = False
            ElseIf Trim(psGriffsitz) = "0" And (Asc_C(BSfeldupd(piFeldNr).kzstulp) And 32) > 0 And xiProgramm = 1 Then
                bExecute = False
            End If

            ' pbGriffGeaendert is only ever set to True here, never reset, so the caller must
            ' start it False. It is set when pbMeldung is on, kzstulp bit 32 is set, the value
            ' will be replaced and the new number differs, e.g. 1050 replaced by 1100.
            If pbMeldung And (Asc_C(BSfeldupd(piFeldNr).kzstulp) And 32) > 0 _
               AndAlso (bExecute And peGriffsitz <> eTemp) Then
                pbGriffGeaendert = True
            End If
            ' Text and number are written together, so the numeric and text Griffsitz in the
            ' caller stay consistent.
            If bExecute Then
                peGriffsitz = eTemp
                psGriffsitz = sGriffTemp
            End If
        End If

        csFehlerzeile = alterror
    End Sub

    ''' <summary>
    ''' Overload for callers holding the Griffsitz in a FixedString and the position as a Char: both
    ''' are converted to String, the String overload does the work, and the results are written
    ''' back.
    ''' </summary>
    Public Sub MBBS_BeschlagPruefen(ByVal pbHolz As Boolean, _
                               ByVal piFeldNr As Integer, _
                               ByRef peGriffsitz As Single, _
                               ByRef psGriffsitz As FixedString, _
                               ByRef psGrifflage As Char, _
                               ByRef piFehlerNr As Short, Optional ByVal pbMeldung As Boolean = False, _
                               Optional ByRef pbGriffGeaendert As Boolean = False)

        Dim sTemp = psGriffsitz.ToString
        Dim sTemp2 = psGrifflage.ToString
        MBBS_BeschlagPruefen(pbHolz, piFeldNr, peGriffsitz, sTemp, sTemp2, _
                             piFehlerNr, pbMeldung, pbGriffGeaendert)
        ' The result goes into a new FixedString of the caller's original length, so the field
        ' keeps its fixed width whatever length the exported text had.
        psGriffsitz = New FixedString(psGriffsitz.Length, sTemp)
        ' StringTools.GetChar turns the returned position text, a space or a digit set by
        ' MBBS_AuswertenExport, back into the caller's Char.
        psGrifflage = StringTools.GetChar(sTemp2)

    End Sub


    ''' <summary>
    ''' Same wrapper as the Char overload, for callers that keep the position in a FixedString as
    ''' well.
    ''' </summary>
    Public Sub MBBS_BeschlagPruefen(ByVal pbHolz As Boolean, _
                               ByVal piFeldNr As Integer, _
                               ByRef peGriffsitz As Single, _
                               ByRef psGriffsitz As FixedString, _
                               ByRef psGrifflage As FixedString, _
                               ByRef piFehlerNr As Short, Optional ByVal pbMeldung As Boolean = False, _
                               Optional ByRef pbGriffGeaendert As Boolean = False)

        Dim sTemp = psGriffsitz.ToString
        Dim sTemp2 = psGrifflage.ToString
        MBBS_BeschlagPruefen(pbHolz, piFeldNr, peGriffsitz, sTemp, sTemp2, _
                             piFehlerNr, pbMeldung, pbGriffGeaendert)
        psGriffsitz = New FixedString(psGriffsitz.Length, sTemp)
        ' Both FixedStrings are rebuilt at their own original lengths once the String overload has
        ' returned.
        psGrifflage = New FixedString(psGrifflage.Length, sTemp2)

    End Sub


    ''' <summary>
    ''' Main check for one sash: computes the fitting region of its first side, takes over the
    ''' exported Griffsitz data and error code, and records or clears the field's errors in two
    ''' error classes.
    ''' </summary>
    Public Sub MBBS_BeschlagPruefen(ByVal pbHolz As Boolean, _
                                    ByVal piFeldNr As Integer, _
                                    ByRef peGriffsitz As Single, _
                                    ByRef psGriffsitz As String, _
                                    ByRef psGrifflage As String, _
                                    ByRef piFehlerNr As Short, Optional ByVal pbMeldung As Boolean = False, _
                                    Optional ByRef pbGriffGeaendert As Boolean = False)

        'Zweck: Beschlagsberechnung
        Dim alterror As Integer = csFehlerzeile


        'Datum Beschlagsberechnung
        Dim iFehlerNr As Short, iKlass1 As Short, iKlass2 As Short
        Dim iExp As Short
        Dim sbesPrueflg1 As String = String.Empty
        Dim ptBesBereich As New echtkoord

        csFehlerzeile = 6014006
        ' piFehlerNr is reset first, so the only nonzero code that can reach the error handling
        ' below is one set by MBBS_AuswertenExport during this call.
        piFehlerNr = 0

        'Beschlagsprüfung
        'Fluegelfeldnr ermitteln
        '
        iFehlerNr = BSfeldueb(piFeldNr).fptr(1)

        ' iFehlerNr is not an error number here; it holds BSfeldueb(piFeldNr).fptr(1), the first
        ' side, which GRZ_feld and the special rules start from. With hz bit 64 clear the flag
        ' passed to GRZ_feld is "BH" or "BK" depending on pbHolz; with bit 64 set it is "A" and
        ' the special rules are skipped.
        If (Asc_C(BSfeldueb(piFeldNr).hz) And 64) = 0 Then
            If pbHolz Then
                sbesPrueflg1 = "BH"
            Else
                sbesPrueflg1 = "BK"
            End If
            'Koodinaten_Beschlagsfalz ermitteln, erster Aufruf
            GRZ_feld(iFehlerNr, ptBesBereich, BS1felds, sbesPrueflg1, " ", 0, 0, 0, False)
            'Prüfung, ob Sonderbeschlag vorhanden
            If gtSonder.bBeschlagsfalzSonder Then
                ' Runs only when gtSonder.bBeschlagsfalzSonder is set; the start side and
                ' ptBesBereich are both passed ByRef and may be changed by the special rules.
                MBBS_BeschlagPruefen_Sonder(iFehlerNr, ptBesBereich)
            End If
        Else
            'Dreh, einwärts öffnen--> immer glatte breite abziehen
            GRZ_feld(iFehlerNr, ptBesBereich, BS1felds, "A", " ", 0, 0, 0, False)
        End If

        'Griffsitz entweder übernehmen oder ermitteln
        MBBS_AuswertenExport(piFeldNr, peGriffsitz, psGriffsitz, psGrifflage, piFehlerNr, pbMeldung, pbGriffGeaendert)

        'Prüfung Beschlagpositionen unterschiedlich oder müssen eingegeben werden
        ALLG_FEHL_KlassNr_FELD(iKlass1, 1, 51)
        ' The two error classes come from ALLG_FEHL_KlassNr_FELD with keys 51 and 52 and are
        ' looked up on every call before the code is evaluated.
        ALLG_FEHL_KlassNr_FELD(iKlass2, 1, 52)


        'Fehlermeldung
        BSfeldupd(piFeldNr).iFehlerBes = piFehlerNr

        ' A nonzero code is recorded for this field, 5047 under the second class and any other
        ' code under the first, with csanzeige as text. A zero code deletes this field's entries
        ' in both classes, so a sash that passes again loses its earlier messages.
        If piFehlerNr > 0 Then
            If piFehlerNr = 5047 Then
                'Beschlagsposition unterschiedlich wurde auf Flügel mit Griff gemeldet
                ALLG_FEHL_aufnehmen(1, iKlass2, piFeldNr, csanzeige, piFehlerNr, False)
            Else
                ALLG_FEHL_aufnehmen(1, iKlass1, piFeldNr, csanzeige, piFehlerNr, False)
            End If
        Else
            ALLG_FEHL_loeschen(3, iKlass1, iKlass1, piFeldNr, 0)
            ALLG_FEHL_loeschen(3, iKlass2, iKlass2, piFeldNr, 0)
        End If


        csFehlerzeile = alterror
    End Sub

    ''' <summary>
    ''' Changes the ey value of the region for four-sided fields whose side sequence matches fixed
    ''' typ/kurs patterns, taking it from the beschay of a chosen side. piStart may be moved to a
    ''' successor side and is returned to the caller.
    ''' </summary>
    Public Sub MBBS_BeschlagPruefen_Sonder(ByRef piStart As Short, _
                                           ByRef ptMinmax As echtkoord)
        'Zweck:         Sonderregeln für die Beschlagsdatenerfassung
        '--------------------------------------------------------------------------------------------
        'Status:         noch nicht getestet FALLS Sonder gebraucht wird

        '------------------------------------------------
        '1. Bandseitenänderung
        '------------------------------------------------
        Dim alterror As Integer = csFehlerzeile

        'Datum
        Dim iAkt1, iAnz, x1Idx, iu1Idx, iu5Idx As Short
        Dim sResultat As String = String.Empty
        Dim sTypKurs As String = String.Empty

        csFehlerzeile = 6014008

        ' A start side of 0 means there is no side ring; both parameters are then left as they
        ' are.
        If piStart > 0 Then
            iAkt1 = piStart
            ' A start side whose kz has bit 4 is replaced by its successor before the walk, and
            ' piStart is updated so the loop below stops on the side it really started from.
            If (Asc_C(BS1felds(iAkt1).kz) And 4) = 4 Then
                iAkt1 = Nachfolgerflg(iAkt1, 4, BS1felds, False)
                piStart = iAkt1
            End If

            iAnz = 0
            sResultat = String.Empty
            ' Walks the closed ring with Nachfolgerflg until it is back at piStart, counting sides
            ' in iAnz, joining each side's typ and kurs (e.g. "l1") and remembering the last sides
            ' coded "l1" and "l5". The ring must lead back to piStart for the loop to end.
            Do
                iAnz += 1
                sTypKurs = BS1felds(iAkt1).typ.ToString & BS1felds(iAkt1).kurs.ToString
                Select Case sTypKurs
                    Case "l1" : x1Idx = iAkt1
                    Case "l5" : iu5Idx = iAkt1
                End Select
                sResultat = sResultat & sTypKurs

                iAkt1 = Nachfolgerflg(iAkt1, 4, BS1felds, False)
            Loop While iAkt1 <> piStart


            ' The sequence is doubled so that a pattern crossing the start point is still found: a
            ' ring read from its l5 side as "l5l7l1l2" becomes "l5l7l1l2l5l7l1l2", which contains
            ' "l1l2l5l7".
            sResultat = sResultat & sResultat
            ' Only fields with exactly four sides are changed; any other count leaves ptMinmax as
            ' it was.
            If iAnz = 4 Then
                ' For l1 followed by l2, i3 or i2 and then l5 and l7, ey comes from the side after
                ' the l1 side; if no l1 side was seen x1Idx is still 0 and nothing changes.
                If InStr(sResultat, "l1l2l5l7") > 0 Or InStr(sResultat, "l1i3l5l7") > 0 Or InStr(sResultat, "l1i2l5l7") > 0 Then
                    If x1Idx > 0 Then
                        x1Idx = Nachfolgerflg(x1Idx, 4, BS1felds, False)
                        ptMinmax.ey = BS1felds(x1Idx).beschay
                    End If
                ElseIf InStr(sResultat, "l1l4l5l7") > 0 Or InStr(sResultat, "l1i4l5l7") > 0 Then
                    'Griffsitzverschiebung auf Bandseite oben, bei der vier Feldseiten vorhanden sind
                    'Es wird geprüft, ob sich die Griffsitzverschiebung auf den l1 oder auf den l5 beziehen kann
                    If iu5Idx > 0 Then
                        ' For l1 followed by l4 or i4, ey comes from the l5 side itself rather
                        ' than from a successor.
                        ptMinmax.ey = BS1felds(iu5Idx).beschay
                    End If
                End If
            End If
        End If
        '------------------------------------------------

        'nach sonderabfrage wird Verarbeitung beschlagserfassung fortgesetzt inkl. differenzierung sonderbeschlag oder nicht

        csFehlerzeile = alterror               '--> Ende der Position

    End Sub

    ''' <summary>
    ''' Top-level run for all sashes: sizes each fitting region, marks sashes with hz bit 32 by
    ''' error 5050, fills the Stulp play values, optionally calls the fitting service and handles
    ''' door-leaf conflicts, and finally re-checks each remaining sash with MBBS_BeschlagPruefen.
    ''' </summary>
    Public Sub MBBS_Beschlagsfalz(ByRef pbHolz As Boolean, _
                                  ByRef piKlassNr As Short)
        'Zweck: Beschlagsfalz für alle Flügel ermitteln

        Dim alterror As Integer, erSichtbar As Short, aktFlg As Short
        Dim iFehlerNr As Short
        Dim pt1 As New echtkoord
        alterror = csFehlerzeile
        csFehlerzeile = 6014010

        'Griff unter Mitte "ew-min/6" sch relevant fuer Festsitzen
        '--------------------------------------------------------------------------------------------
        If xiProgramm = 1 Then
            erSichtbar = 384
        Else
            erSichtbar = 0
        End If

        ' For each sash index from 1 to BSz.feldueb the region is computed into pt1 and its size
        ' stored: ax 10 and ex 810 give eBeschlBr 800, and the height comes from ay and ey in the
        ' same way.
        For aktFlg = 1 To BSz.feldueb 'aktFlg=Flügelindex
            'Beschlagsfalz und Besereich, glatt oder profiliert
            '          Koordinatenermittlung
            MBBS_BeschlagsfalzFeld(pbHolz, aktFlg, pt1)
            BSfeldueb(aktFlg).eBeschlBr = pt1.ex - pt1.ax
            BSfeldueb(aktFlg).eBeschlHoe = pt1.ey - pt1.ay

            ' Sashes with hz bit 32 get error 5050 in class piKlassNr after direct messages are
            ' cleared with -1; the same bit later keeps them out of the re-check loop.
            If (Asc_C(BSfeldueb(aktFlg).hz) And 32) > 0 Then
                'Meldung des Bccs ueber Statusfeld68 der Datenbank
                ALLG_FEHL_Direktmeldungloeschen(-1)
                ALLG_FEHL_aufnehmen(1, piKlassNr, aktFlg, String.Empty, 5050, False)
            End If
        Next aktFlg

        'Funktion für alle Feldseiten im Bereich eines Stulpes nach angrenzenden Rahmenfeldseiten suchen
        'ohne Kodierung / Zusätzliche Fälze und AS an der belüfteten Stulpseite berechnen
        MBBS_Beschlagsfalz_LuftbeiStulp()

        ' The service and conflict step runs only when gtBenutzer.bStatusBeschlagBeiEnde is False,
        ' and always after the sizing loop and MBBS_Beschlagsfalz_LuftbeiStulp have run.
        If Publicg.gtBenutzer.bStatusBeschlagBeiEnde = False Then
            Dim piAnz, piIdxNr() As Short, pbStatusAufnehmen As Boolean

            ' piIdxNr starts with two slots; ZUS_IndexFelderBelegen fills the count piAnz and the
            ' 1-based list of field indexes through its ByRef parameters, with pbStatusAufnehmen
            ' set to True beforehand.
            ReDim piIdxNr(1)
            pbStatusAufnehmen = True

            ZUS_IndexFelderBelegen(piAnz, piIdxNr, pbStatusAufnehmen)
            MBBS_ServiceBeschlag(erSichtbar, piAnz, piIdxNr)
            ' gbErsterServiceAufrufBeschlag is cleared after the first service call made from here
            ' and is not set back in this routine.
            gbErsterServiceAufrufBeschlag = False

            For aktFlg = 1 To piAnz
                ' For each listed field with a door-leaf conflict the error goes into class 401
                ' with the 1-based list position as text, the errors are evaluated at once, and
                ' bptr is set to 0, which keeps that field out of the re-check loop below.
                If ALLG_TuerblattKonflikt(piIdxNr(aktFlg), iFehlerNr) = True Then
                    'Fehlerliste aufnehmen
                    ALLG_FEHL_aufnehmen(2, 401, 0, CStr(aktFlg), iFehlerNr, False)
                    ALLG_FEHL_auswerten(0)
                    BSfeldupd(piIdxNr(aktFlg)).bptr = 0
                End If
            Next aktFlg

        End If

        'Beschlagspositionen in Abhaenigkeit des Glases neu berechnen
        For aktFlg = 1 To BSz.feldueb
            ' Only sashes without hz bit 32 and with bptr above 0 are re-checked. The BSfeldupd
            ' members are passed ByRef, so the Griffsitz values taken over from the export land
            ' directly in BSfeldupd; the code goes into the local iFehlerNr and is recorded inside
            ' MBBS_BeschlagPruefen.
            If (Asc_C(BSfeldueb(aktFlg).hz) And 32) = 0 And BSfeldupd(aktFlg).bptr > 0 Then
                MBBS_BeschlagPruefen(pbHolz, aktFlg, BSfeldupd(aktFlg).eGriffsitz, BSfeldupd(aktFlg).sGriffsitz, BSfeldupd(aktFlg).sGriffLage, iFehlerNr)
            End If
        Next aktFlg

        csFehlerzeile = alterror
    End Sub

    ''' <summary>
    ''' Linear search of gtBesExFlg(1..BSz.iBesExFlg) for the record whose iFlgNr equals piFeldNr.
    ''' If numbers repeat the first match wins; 0 means no record, which is also the result when
    ''' MBBS_KBE_Init has set the count to 0.
    ''' </summary>
    Public Function MBBS_Idx_Export(ByVal piFeldNr As Integer) As Short
        'Zweck .......... Index auf Beschlagsexport
        Dim altError As Integer, iBGr As Short

        altError = csFehlerzeile

        csFehlerzeile = 6014014
        MBBS_Idx_Export = 0

        For iBGr = 1 To BSz.iBesExFlg
            If gtBesExFlg(iBGr).iFlgNr = piFeldNr Then
                MBBS_Idx_Export = iBGr
                Exit For
            End If
        Next iBGr
        csFehlerzeile = altError
    End Function


    ''' <summary>
    ''' Reformats a Griffsitz text: blank input gives an empty string, input with any character
    ''' other than digits, comma or point is returned unchanged, and anything else is converted with
    ''' Val and formatted by ALLG_ZahlInString.
    ''' </summary>
    Public Function MBBS_KBE_GriffRunden(ByVal psGriff As String) As String
        'Zweck .......... Griffsitz ohne Einheit runden
        '                 immer nach oben
        Dim alterror As Integer, iBGr As Integer, i As Integer
        Dim sGriff As String = String.Empty

        alterror = csFehlerzeile
        csFehlerzeile = 6014028
        MBBS_KBE_GriffRunden = psGriff

        ' psGriff is compared as a string with the same number of spaces, so an empty or all-space
        ' text returns an empty string; for "" both sides are empty and equal.
        If psGriff <= Space(Len(psGriff)) Then
            MBBS_KBE_GriffRunden = String.Empty
            csFehlerzeile = alterror
            Exit Function
        End If

        ' The first character outside the allowed set, e.g. the "m" in "1050mm", ends the function
        ' with the input returned unchanged through the default set above.
        For iBGr = 1 To Len(psGriff)
            If InStr("0123456789,.", Mid(psGriff, iBGr, 1)) = 0 Then
                csFehlerzeile = alterror
                Exit Function
            End If                    'Ende, falls keine Ganzzahl

        Next iBGr
        ' Val reads a point as decimal separator and stops at the first comma, so "1050.5" becomes
        ' 1050.5 while "1050,5" becomes 1050 before ALLG_ZahlInString formats it.
        sGriff = ALLG_ZahlInString(False, 0, Val(psGriff), False, False, False)
        MBBS_KBE_GriffRunden = sGriff
        csFehlerzeile = alterror
    End Function


    ''' <summary>
    ''' Splits one export line into a key psWas and a value psItem at the first "="; psZeile is
    ''' trimmed in place and is therefore changed for the caller too.
    ''' </summary>
    Public Sub MBBS_KBE_HoleDaten(ByRef psZeile As String, _
                                  ByRef psWas As String, _
                                  ByRef psItem As String)

        'Zweck: Kennung und Werte des Exportstringes auseinandersetzen
        Dim alterror As Integer = csFehlerzeile, iBGr As Integer, i As Short = 0

        csFehlerzeile = 6014030
        psWas = String.Empty
        psItem = String.Empty

        'vorne übergebenen Text abschneiden
        For iBGr = 1 To Len(psZeile)
            If Mid(psZeile, iBGr, 1) >= " " Then
                psZeile = Mid(psZeile, iBGr)
                Exit For
            End If
        Next iBGr
        psZeile = RTrim(psZeile)
        ' With an "=" the key is the right-trimmed part before it and the value the left-trimmed
        ' part after it: "Typ = 5" gives "Typ" and "5". Without one psWas is only the first
        ' character and psItem stays empty; an empty line gives two empty strings.
        i = InStr(psZeile, "=")

        If i > 0 Then
            psWas = RTrim(Left(psZeile, i - 1))
            psItem = LTrim(Mid(psZeile, i + 1))
        Else
            psWas = Left(psZeile, 1)
        End If

        csFehlerzeile = alterror
    End Sub

    ''' <summary>
    ''' Resets every export table to a fresh two-slot array and its BSz counter to 0, so
    ''' MBBS_Idx_Export finds no records from an earlier run; MBBS_ServiceBeschlag calls it right
    ''' before the fitting service.
    ''' </summary>
    Public Sub MBBS_KBE_Init()
        'Zweck init der Besexportdaten

        Dim alterror As Integer = csFehlerzeile, iBGr As Integer
        csFehlerzeile = 6014032

        '### 1.Exportpositionen
        ReDim gtBesExPos(1)                 'Feld für Besreich
        Initialize(gtBesExPos)
        ' Each counter is reset together with its array (index 0 to 1), so after this routine a
        ' counter of 0 always goes with an empty table.
        BSz.iBesExFlg = 0                     'Anzahl Sätze für Flügelbez,-Mats,Öffn
        ReDim gtBesExFlg(1)
        Initialize(gtBesExFlg)

        '###
        BSz.iBesExS = 0                     'Anzahl Sätze für Seiteninfo
        ReDim gtBesExS(1)
        Initialize(gtBesExS)

        '### 2. Artikel
        BSz.iBesExA = 0                     'Anzahl Sätze für Artikelinfo
        ReDim gtBesExA(1)
        Initialize(gtBesExA)
        BSz.iBesExAZ = 0                    'Anzahl Sätze Sonderbeschlaginfo
        ReDim gtBesExAZ(1)
        Initialize(gtBesExAZ)

        '### 3 Fuellungen
        BSz.iBesExF = 0                    'Anzahl Sätze für Füllungen
        ReDim gsBesExF(1)
        Initialize(gsBesExF, String.Empty)
        BSz.iBesExW = 0                    'Anzahl Sätze für Wassernuten
        ReDim gsBesExW(1) 'Wassernuten
        Initialize(gsBesExW, String.Empty)

        BSz.iBesExH = 0                    'Anzahl Sätze für Holznuten
        ReDim gsBesExH(1) 'Holznuten
        Initialize(gsBesExH, String.Empty)
        BSz.iBesExZ = 0                    'Anzahl Sätze für Zeiten
        ReDim gtBesExZ(1) 'Zeiten
        Initialize(gtBesExZ)

        '### 4 Glasinfo
        BSz.iBesExG = 0                    'Anzahl Sätze für Glasinfo
        ReDim gsBesExG(1) 'Glasinfo
        Initialize(gsBesExG, String.Empty)

        '### 5 Einlegeprofile
        BSz.iBesExU = 0                    'Anzahl Sätze für UV-Einlagen
        ReDim gtBesExU(1) 'Einlagen
        Initialize(gtBesExU)

        '### 6 Normteile
        BSz.iBesExP = 0                 'Anzahl Sätze für Normteile
        ReDim gtBesExP(1)
        Initialize(gtBesExP)

        '## 7. Glasdaten
        BSz.iBesExGD = 0                    'Anzahl Sätze für Glasdaten
        ReDim gtBesExGD(1)
        Initialize(gtBesExGD)

        ' Unlike the other counters, BSz.iBesExLsg is not zeroed but takes the current BSz.glas
        ' value.
        BSz.iBesExLsg = BSz.glas

        csFehlerzeile = alterror
    End Sub

    ''' <summary>
    ''' Maps the text psItem to a level from 0 to 5 and only ever raises gtSpezDat.iVstKat, so after
    ''' several calls it holds the highest level seen: "High" followed by "Low" leaves 4.
    ''' </summary>
    Public Sub MBBS_KBE_Param_VerstStufe(ByVal psItem As String)
        'Zweck: Verstärkungsstufe in VSTI-Tabelle eintragen.

        Dim alterror As Integer, iVstNr As Short

        alterror = csFehlerzeile
        csFehlerzeile = 6014035

        ' Text not in the list leaves iVstNr at 0, which changes nothing while iVstKat is 0 or
        ' more.
        Select Case psItem
            Case Is = "Invalid"     '### da noch für PLISSEE
                iVstNr = 0
            Case Is = "None"
                iVstNr = 1
            Case Is = "Low"
                iVstNr = 2
            Case Is = "Middle"
                iVstNr = 3
            Case Is = "High"
                iVstNr = 4
            Case Is = "ExtraHigh"
                iVstNr = 5
        End Select

        If iVstNr > gtSpezDat.iVstKat Then
            gtSpezDat.iVstKat = iVstNr
        End If

        csFehlerzeile = alterror
    End Sub

    ''' <summary>
    ''' Sash weight as glass plus profile parts. pbMaterial1 selects glass and the first-material
    ''' parts from the BS1 tables (wood or plastic); pbMaterial2 adds the aluminium parts from the
    ''' BS2 tables, and only for wood-aluminium windows.
    ''' </summary>
    Public Function MBBS_KBI_Fluegel_Gewicht(ByVal piFeldNr As Integer, _
                                        Optional ByVal pbMaterial1 As Boolean = True, _
                                        Optional ByVal pbMaterial2 As Boolean = True) As Single
        'Zweck                      Fluegelgewicht auf Basis der Statik bilden
        'Rückgabe                   Fluegelgewicht

        Dim alterror As Integer, GllGw As Single, PrfGw As Single, Sum As Single
        alterror = csFehlerzeile
        csFehlerzeile = 6014044
        Sum = 0

        'Glas (fürs Gemälze:)  26 --> für Gewicht Gemälze zwischen 60 bis 150 kg mit 3-fach o. 4-fach
        'Glas 27

        If pbMaterial1 Then
            ' Glass weight comes from GEWICHT_GlasSandwich with the fixed code 27; with
            ' pbMaterial1 False neither glass nor first-material parts are counted and GllGw stays
            ' 0.
            GllGw = GEWICHT_GlasSandwich(27, piFeldNr, 0, 0, 0)
            ' Wood and wood-aluminium add wood profiles and bars for side 1, side 2 when the
            ' sash's kz character code is above 90, and bar frames; other materials follow the
            ' same order with the plastic routines plus glazing beads per side.
            If CSaftmerk.material.IsWoodOrWoodAluminum Then
                'Holzprofile
                PrfGw = MBBS_KBI_Fluegel_Gewicht_HolzProfile(piFeldNr, 1)
                PrfGw += MBBS_KBI_Fluegel_Gewicht_HolzSprossen(piFeldNr, 1)
                If Asc_C(BSfeldueb(piFeldNr).kz) > 90 Then
                    PrfGw += MBBS_KBI_Fluegel_Gewicht_HolzProfile(piFeldNr, 2)
                    PrfGw += MBBS_KBI_Fluegel_Gewicht_HolzSprossen(piFeldNr, 2)
                End If
                PrfGw += MBBS_KBI_Fluegel_Gewicht_HolzSprRahmen(piFeldNr)
            Else
                'UPVC-Profile
                PrfGw = MBBS_KBI_Fluegel_Gewicht_KunstProfile(1, piFeldNr, 1, BS1felds, BS1fz, BS1einlf, BS1einl, BS1iverb, BS1bld)
                PrfGw = PrfGw + MBBS_KBI_Fluegel_Gewicht_KunstSprossen(piFeldNr, 1)
                PrfGw = PrfGw + MBBS_KBI_Fluegel_Gewicht_KunstGll(piFeldNr, False)
                If Asc_C(BSfeldueb(piFeldNr).kz) > 90 Then
                    PrfGw = PrfGw + MBBS_KBI_Fluegel_Gewicht_KunstProfile(1, piFeldNr, 2, BS1felds, BS1fz, BS1einlf, BS1einl, BS1iverb, BS1bld)
                    PrfGw = PrfGw + MBBS_KBI_Fluegel_Gewicht_KunstSprossen(piFeldNr, 2)
                    PrfGw = PrfGw + MBBS_KBI_Fluegel_Gewicht_KunstGll(piFeldNr, True)
                End If
                PrfGw = PrfGw + MBBS_KBI_Fluegel_Gewicht_KunstSprRahmen(piFeldNr)
            End If
        End If

        ' The aluminium parts are added onto PrfGw, which is still 0 if pbMaterial1 was False;
        ' they use pass 2 and side 2 with the BS2 tables.
        If pbMaterial2 AndAlso CSaftmerk.material.IsWoodAluminum Then
            'Aluprofile
            PrfGw = PrfGw + MBBS_KBI_Fluegel_Gewicht_KunstProfile(2, piFeldNr, 2, BS2felds, BS2fz, BS2einlf, BS2einl, BS2iverb, BS2bld)
            PrfGw = PrfGw + MBBS_KBI_Fluegel_Gewicht_AluSprossen(piFeldNr)
        End If

        ' The result is a plain sum; its unit follows the per-metre and dGewicht values stored in
        ' the tables.
        Sum = GllGw + PrfGw
        MBBS_KBI_Fluegel_Gewicht = Sum
        csFehlerzeile = alterror
    End Function

    ''' <summary>
    ''' Aluminium bar weight of one sash: each bar of the field that passes the filters adds its
    ''' length in metres times the kg per metre of its standard profile.
    ''' </summary>
    Public Function MBBS_KBI_Fluegel_Gewicht_AluSprossen(ByVal piFeldNr As Integer) As Single
        'Zweck:                     Aluminiumprofilgewicht bei UPVC-Fenstern pro Flügel ermitteln
        'Bedingung:                 Fuer jedes Feld nur einmal aufrufen

        Dim alterror As Integer, sprIdx As Short, which As Short, rndIdx As Short, StdHVIdx As Short, StdHIdx As Short
        Dim varIdx As Short, sprindex As Short, sprForm As Short
        Dim LfmGw, ProfGw As Single

        'Gesamtgewicht aller Profile eines Flügels bildet sich aus der Summe der Einzelgewichte
        'Das Einzelgewicht setzt sich zusammen aus Profilgewicht x Länge

        alterror = csFehlerzeile
        csFehlerzeile = 6014046
        ProfGw = 0

        'Sprossen
        For sprIdx = 1 To BSz.sprosse
            ' Bars with kz "F", bars of other fields (the character code of the first feldnr
            ' character must equal piFeldNr) and bars with kz bit 32 are skipped; kztyp bit 128
            ' selects variant 2, otherwise variant 1.
            If BSspr(sprIdx).kz <> "F" Then
                If Asc_C(Mid(BSspr(sprIdx).feldnr.ToString, 1, 1)) = piFeldNr Then
                    If (Asc_C(BSspr(sprIdx).kz) And 32) = 0 Then
                        If (Asc_C(BSspr(sprIdx).kztyp) And 128) = 128 Then
                            which = 2   'rechte seite
                        Else
                            which = 1   'linke seite
                        End If

                        rndIdx = SPR_IndexBenutzerAusBSspr(sprIdx)
                        varIdx = BSsprbenutzer(rndIdx).daten.variante(which)
                        sprForm = ALLG_SprossenTyp(sprIdx)

                        'Profilsprossen
                        If sprForm < 6 Then
                            StdHVIdx = STDH_HoleAluVariante(varIdx)
                            If StdHVIdx > 0 Then

                                StdHIdx = SSKsprvar(StdHVIdx).iStdPtr(1)
                                ' The length is divided by 1000: 1250 becomes 1.25, which with 0.8
                                ' per metre adds 1.0 to ProfGw.
                                LfmGw = ALLG_koord_Seitenlaenge(BSspr(sprIdx).typ(1).ToString, BSspr(sprIdx).seiteLiRe(1), BSspr(sprIdx).ptrbogen(1)) / 1000

                                ProfGw += LfmGw * SSKhp(SSKhpv(StdHIdx).iPtrHP).eKgLfm

                            End If
                        End If
                    End If
                End If
            End If
        Next sprIdx

        MBBS_KBI_Fluegel_Gewicht_AluSprossen = ProfGw
        csFehlerzeile = alterror
    End Function

    ''' <summary>
    ''' Wood profile weight of one sash side: side segments (not for hz bit 64) and active inserts
    ''' each add area × thickness × dGewicht of the wood type chosen per side.
    ''' ALLG_SetzeHoleSchalterBldeinleger(1, False) and (2, True) bracket the insert loop and must
    ''' stay paired.
    ''' </summary>
    Public Function MBBS_KBI_Fluegel_Gewicht_HolzProfile(ByVal piFeldNr As Integer, ByRef piFeldIdx As Short) As Single
        'Zweck:                     Profilgewicht bei Holzfenstern pro Flügel ermitteln oder
        '                           Profilgewicht bei Vierkantholzfenstern pro Flügel ermitteln
        'Bedingung:                 Fuer jedes Feld nur einmal aufrufen

        Dim alterror As Integer, iFeldIdx, iFeldSeite, iProf, iIdxHArt As Short
        Dim iUL, iLO As Short
        Dim bIstVK, bZweiteSeite As Boolean
        Dim ProfBrt, ProfGw, LfmGw As Single


        'Gesamtgewicht aller Profile eines Flügels bildet sich aus der Summe der Einzelgewichte
        'Das Einzelgewicht setzt sich zusammen aus Profilgewicht x Länge

        Dim Profilgruppe(1) As Short
        Dim ptBesBereich As New echtkoord

        alterror = csFehlerzeile
        csFehlerzeile = 6014048
        MBBS_KBI_Fluegel_Gewicht_HolzProfile = 0

        'Profile

        bIstVK = (Asc_C(BSfeldueb(piFeldNr).hz) And 64) = 64
        If Not bIstVK Then                 'kein Vierkantholz
            ' piFeldIdx (1 or 2) picks which side ring of the sash is walked; a pointer of 0 means
            ' there is no such ring.
            iFeldSeite = BSfeldueb(piFeldNr).fptr(piFeldIdx)
            If iFeldSeite > 0 Then
                iFeldIdx = iFeldSeite
                ' A start side with kz bit 4 is skipped by moving to its successor, which then
                ' also becomes the stop side.
                If (Asc_C(BS1felds(iFeldIdx).kz) And 4) = 4 Then
                    iFeldIdx = Nachfolgerflg(iFeldIdx, 4, BS1felds, False)
                    iFeldSeite = iFeldIdx
                End If

                Do
                    ' LfmGw holds the profile thickness eDicke(1) divided by 1000 here, not a
                    ' per-metre weight.
                    LfmGw = SSHflgq(BS1felds(iFeldIdx).stdptr).eDicke(1) / 1000
                    'Profilbreite addieren: Faelziges
                    If BS1felds(iFeldIdx).typ <> BS1felds(iFeldIdx).sTypER Then
                        'Polygon: Faelziges
                        ProfBrt = MBBS_KBI_Fluegel_Gewicht_QmER(piFeldNr, iFeldIdx)
                    Else
                        ' A plain side's area is length/1000 × breite/1000: 1000 long and 78 wide
                        ' gives 0.078, and with thickness 68 that is 0.078 × 0.068 ≈ 0.0053 before
                        ' dGewicht. Sides whose typ differs from sTypER use the outline area from
                        ' MBBS_KBI_Fluegel_Gewicht_QmER instead.
                        ProfBrt = ALLG_koord_Seitenlaenge(CStr(BS1felds(iFeldIdx).typ), BS1felds(iFeldIdx).aussen, BS1felds(iFeldIdx).ptr) / 1000 * BS1felds(iFeldIdx).breite / 1000
                    End If

                    ' The wood type is picked per side from its yLage through
                    ' MBBS_KBI_Fluegel_Gewicht_IdxHolzArt and then looked up in
                    ' CSaftmerk.iHolzArt.
                    iIdxHArt = MBBS_KBI_Fluegel_Gewicht_IdxHolzArt(bIstVK, iFeldIdx)
                    ProfGw = ProfGw + ProfBrt * LfmGw * SSMholzart(CSaftmerk.iHolzArt(iIdxHArt)).dGewicht
                    iFeldIdx = Nachfolgerflg(iFeldIdx, 4, BS1felds, False)
                Loop While iFeldIdx <> iFeldSeite
            End If
        End If


        'Einleger
        'fuer aktuelles Feld und gesuchte Seite ermitteln, welche Profile dazugehoeren
        Profilgruppe(1) = CShort(piFeldNr)
        ALLG_SetzeHoleSchalterBldeinleger(1, False)
        ' Side 2 is requested from ALLG_EINL_Aktiv when piFeldIdx is 2; Profilgruppe holds only
        ' this field number.
        bZweiteSeite = piFeldIdx = 2
        For iFeldIdx = 1 To BS1fz.einlf
            iProf = BS1einlf(iFeldIdx)
            If ALLG_EINL_Aktiv(5, iProf, bZweiteSeite, 1, Profilgruppe, 0, BS1bld, BS1felds, BS1einl, False) Then
                ' Insert thickness from its stdptr entry, again divided by 1000 like the side
                ' thickness above.
                LfmGw = SSHflgq(BS1einl(iProf).stdptr).eDicke(1) / 1000
                'geht immer nur um eine Aussenseite
                iFeldSeite = ALLG_FeldseiteDesEinlegers(1, piFeldNr, bZweiteSeite, BS1einl(iProf).zwnr, BS1einl(iProf).anfecke, _
                           BS1einl(iProf).endecke, BS1felds)

                'Profilbreite addieren
                If BS1einl(iProf).iNrER > 0 Then
                    'Gemaelzte
                    ProfBrt = MBBS_KBI_Fluegel_Gewicht_QmER(0, iProf)
                Else
                    'Glatte Einleger
                    ptBesBereich.ax = BS1iverb(BS1einl(iProf).vbptr(1)).x(1)
                    ' A straight insert's length runs between the first points of its connections
                    ' vbptr(1) and vbptr(2), measured as a line "l"; inserts with iNrER above 0
                    ' use their outline area instead.
                    ptBesBereich.ay = BS1iverb(BS1einl(iProf).vbptr(1)).y(1)
                    ptBesBereich.ex = BS1iverb(BS1einl(iProf).vbptr(2)).x(1)
                    ptBesBereich.ey = BS1iverb(BS1einl(iProf).vbptr(2)).y(1)

                    ProfBrt = ALLG_koord_Seitenlaenge("l", ptBesBereich, 0) / 1000 * BS1einl(iProf).breite / 1000
                End If

                ' iFeldSeite now holds the field side the insert belongs to, and that side's yLage
                ' decides the wood type.
                iIdxHArt = MBBS_KBI_Fluegel_Gewicht_IdxHolzArt(bIstVK, iFeldSeite)
                ProfGw = ProfGw + ProfBrt * LfmGw * SSMholzart(CSaftmerk.iHolzArt(iIdxHArt)).dGewicht
            End If
        Next iFeldIdx

        ALLG_SetzeHoleSchalterBldeinleger(2, True)
        MBBS_KBI_Fluegel_Gewicht_HolzProfile = ProfGw
        csFehlerzeile = alterror
    End Function

    ''' <summary>
    ''' Wood bar weight of one sash side: each matching bar adds area × a depth chosen by its form ×
    ''' dGewicht of a fixed wood-type index (15 for hz bit 64, 14 otherwise).
    ''' </summary>
    Public Function MBBS_KBI_Fluegel_Gewicht_HolzSprossen(ByVal piFeldNr As Integer, ByRef piFeldIdx As Short) As Single
        'Zweck:                     Holzsprossengewicht pro Flügel und Holzprofile bei Vierkantholzfenstern pro Flügel ermitteln
        'Bedingung:                 Fuer jedes Feld nur einmal aufrufen

        'Gesamtgewicht aller Profile eines Flügels bildet sich aus der Summe der Einzelgewichte
        'Das Einzelgewicht setzt sich zusammen aus Profilgewicht x Länge

        Dim alterror As Integer, sprIdx, rndIdx, sprndIdx, sprForm, iWhich, iIdxHArt As Short
        Dim ProfBrt, ProfDkg As Single, Sum As Single
        Dim StdHVIdx, StdHIdx As Short, VarIdx As Short

        alterror = csFehlerzeile
        csFehlerzeile = 6014050
        MBBS_KBI_Fluegel_Gewicht_HolzSprossen = 0
        Sum = 0

        'Sprossen
        If (Asc_C(BSfeldueb(piFeldNr).hz) And 64) = 64 Then
            'Vierkantholz
            iIdxHArt = 15
        Else
            'Holzprofil
            iIdxHArt = 14
        End If

        ' Bars of side 2 have kz bit 32 set and bars of side 1 have it clear; iWhich holds the
        ' value the masked bit must equal.
        If piFeldIdx = 2 Then
            iWhich = 32
        Else
            iWhich = 0
        End If
        For sprIdx = 1 To BSz.sprosse
            If BSspr(sprIdx).kz <> "F" Then
                If Asc_C(Mid(BSspr(sprIdx).feldnr.ToString, 1, 1)) = piFeldNr Then
                    If (Asc_C(BSspr(sprIdx).kz) And 32) = iWhich Then
                        If (Asc_C(BSspr(sprIdx).kztyp) And 128) = 128 Then
                            sprndIdx = 2   'rechte seite
                        Else
                            sprndIdx = 1   'linke seite
                        End If

                        rndIdx = SPR_IndexBenutzerAusBSspr(sprIdx)
                        VarIdx = BSsprbenutzer(rndIdx).daten.variante(sprndIdx)

                        sprForm = ALLG_SprossenTyp(sprIdx)
                        ' Only forms below 6 count. The depth depends on the form: 1 uses qptr1 in
                        ' SSHsprgq; 2 adds qptr1 and qptr2 for wood and uses qptr2 alone
                        ' otherwise; 3 uses qptr1 in SSHsprq; 4 and 5 work like 2 but in SSHsprq.
                        ' Area is length/1000 × breite/1000.
                        If sprForm < 6 Then
                            ProfBrt = ALLG_koord_Seitenlaenge(BSspr(sprIdx).typ(1).ToString, BSspr(sprIdx).seiteLiRe(1), BSspr(sprIdx).ptrbogen(1)) / 1000 * BSspr(sprIdx).breite / 1000
                            Select Case sprForm
                                Case 1
                                    ProfDkg = SSHsprgq(SSHsprvar(VarIdx).qptr1).eDicke(1) / 1000
                                Case 2
                                    'Sprossentyp 3
                                    If CSaftmerk.material.IsWood Then      'Sprossentyp 3
                                        ProfDkg = (SSHsprgq(SSHsprvar(VarIdx).qptr1).eDicke(1) + SSHsprgq(SSHsprvar(VarIdx).qptr2).eDicke(1)) / 1000
                                    Else
                                        ProfDkg = SSHsprgq(SSHsprvar(VarIdx).qptr2).eDicke(1) / 1000
                                    End If
                                Case 3
                                    'Sprossentyp 4
                                    ProfDkg = SSHsprq(SSHsprvar(VarIdx).qptr1).eDicke(1) / 1000
                                Case 4, 5
                                    'Sprossentypen 5,6
                                    If CSaftmerk.material.IsWood Then      'Sprossentyp 5,6
                                        'profile sine geriegelt,Rund-und Ovalsprossen vollgegießt
                                        ProfDkg = (SSHsprq(SSHsprvar(VarIdx).qptr1).eDicke(1) + SSHsprq(SSHsprvar(VarIdx).qptr2).eDicke(1)) / 1000
                                    Else
                                        'profile vollgegießt
                                        ProfDkg = SSHsprq(SSHsprvar(VarIdx).qptr2).eDicke(1) / 1000
                                    End If
                            End Select

                            ' Each bar adds area × depth × dGewicht, e.g. area 0.02 and depth 0.05
                            ' add 0.001 × dGewicht.
                            Sum = Sum + ProfBrt * ProfDkg * SSMholzart(CSaftmerk.iHolzArt(iIdxHArt)).dGewicht

                        End If
                    End If
                End If
            End If
        Next

        MBBS_KBI_Fluegel_Gewicht_HolzSprossen = Sum

        csFehlerzeile = alterror
    End Function

    ''' <summary>
    ''' Wood weight of the bar frames lying in this sash: each frame side with a width adds
    ''' length/1000 × width/1000 × thickness from SSHsprrq × dGewicht.
    ''' </summary>
    Public Function MBBS_KBI_Fluegel_Gewicht_HolzSprRahmen(ByVal piFeldNr As Integer) As Single
        'Zweck:                     Profilgewicht bei Holzfenstern für Sprossenrahmenprofile pro Flügel ermitteln
        'Bedingung:                 Fuer jedes Feld nur einmal aufrufen

        'Gesamtgewicht aller Profile eines Flügels bildet sich aus der Summe der Einzelgewichte
        'Das Einzelgewicht setzt sich zusammen aus Profilgewicht x Länge

        Dim alterror As Integer, iHSprRahmen, iHSRFeldSeite, iSnr, iIdxHArt, iNachf As Short
        Dim ProfBrt, ProfDkg, Sum As Single
        Dim ptBesBereich As New echtkoord

        alterror = csFehlerzeile
        csFehlerzeile = 6014052
        MBBS_KBI_Fluegel_Gewicht_HolzSprRahmen = 0
        Sum = 0

        'FeldSeiten
        If (Asc_C(BSfeldueb(piFeldNr).hz) And 64) = 64 Then
            'Vierkantholz
            iIdxHArt = 15
        Else
            'Holzprofil
            iIdxHArt = 14
        End If

        For iHSprRahmen = 1 To BSz.vssprueb
            ' A bar frame belongs to the sash when the character code of the first uf character of
            ' its bar field equals piFeldNr.
            If Asc_C(Mid(BSsprfeld(BSvssprfeld(iHSprRahmen).feldnr).uf.ToString, 1, 1)) = piFeldNr Then

                iHSRFeldSeite = BSvssprfeld(iHSprRahmen).fptr
                iSnr = iHSRFeldSeite
                ' A start side with kz bit 1 is replaced by its successor from
                ' ALLG_NachfolgerSprRahmen, which also becomes the stop side.
                If (Asc_C(BSvssprfeldseite(iSnr).kz) And 1) = 1 Then
                    iSnr = ALLG_NachfolgerSprRahmen(iSnr, 1, BSvssprfeldseite)
                    iHSRFeldSeite = iSnr
                End If

                Do
                    ' wptr is the next side; each segment runs from this side's ax/ay to the next
                    ' side's ax/ay, and the walk moves on even when a side adds no weight.
                    iNachf = BSvssprfeldseite(iSnr).wptr
                    'Profilbreite addieren
                    If BSvssprfeldseite(iSnr).breite > 0 Then
                        ptBesBereich.ax = BSvssprfeldseite(iSnr).ax
                        ptBesBereich.ay = BSvssprfeldseite(iSnr).ay
                        ptBesBereich.ex = BSvssprfeldseite(iNachf).ax
                        ptBesBereich.ey = BSvssprfeldseite(iNachf).ay
                        ProfBrt = ALLG_koord_Seitenlaenge(CStr(BSvssprfeldseite(iSnr).typ), ptBesBereich, BSvssprfeldseite(iSnr).ptr) / 1000 * BSvssprfeldseite(iSnr).breite / 1000

                        If BSvssprfeldseite(iSnr).stdptr > 0 Then   'Wenn SprossenRahmenprofil anhand von Farbkennung umgestellt wurde kann stdptr Null sein
                            ProfDkg = SSHsprrq(BSvssprfeldseite(iSnr).stdptr).eDicke(1) / 1000

                            Sum = Sum + ProfBrt * ProfDkg * SSMholzart(CSaftmerk.iHolzArt(iIdxHArt)).dGewicht
                        End If

                    End If
                    iSnr = iNachf

                Loop While iSnr <> iHSRFeldSeite
            End If
        Next iHSprRahmen

        MBBS_KBI_Fluegel_Gewicht_HolzSprRahmen = Sum
        csFehlerzeile = alterror
    End Function

    ''' <summary>
    ''' Maps the tens digit of a side's yLage to a wood-type index: 1, 3, 5, 7 give 3, 1, 4, 2 when
    ''' pbFib is set and 10, 8, 11, 9 otherwise; yLage 34 gives 3 and so 1 or 8. Any other tens
    ''' digit returns 0.
    ''' </summary>
    Public Function MBBS_KBI_Fluegel_Gewicht_IdxHolzArt(ByRef pbFib As Boolean, ByRef piIdx As Short) As Short
        'Zweck:     Index der Holzart ermitteln

        Dim alterror As Integer
        alterror = csFehlerzeile
        csFehlerzeile = 6014054

        If pbFib Then
            Select Case BS1felds(piIdx).yLage \ 10
                Case 1 : MBBS_KBI_Fluegel_Gewicht_IdxHolzArt = 3
                Case 3 : MBBS_KBI_Fluegel_Gewicht_IdxHolzArt = 1
                Case 5 : MBBS_KBI_Fluegel_Gewicht_IdxHolzArt = 4
                Case 7 : MBBS_KBI_Fluegel_Gewicht_IdxHolzArt = 2
            End Select
        Else
            Select Case BS1felds(piIdx).yLage \ 10
                Case 1 : MBBS_KBI_Fluegel_Gewicht_IdxHolzArt = 10
                Case 3 : MBBS_KBI_Fluegel_Gewicht_IdxHolzArt = 8
                Case 5 : MBBS_KBI_Fluegel_Gewicht_IdxHolzArt = 11
                Case 7 : MBBS_KBI_Fluegel_Gewicht_IdxHolzArt = 9
            End Select
        End If
        csFehlerzeile = alterror
    End Function

    ''' <summary>
    ''' Outline area from the first-material tables: of insert piIdx when piFeldNr is 0, otherwise
    ''' of side ring piIdx of sash piFeldNr. The outline segments are turned into
    ''' berechnungbildgrenzen entries for QUAM_berechnung.
    ''' </summary>
    Public Function MBBS_KBI_Fluegel_Gewicht_QmER(ByVal piFeldNr As Integer, ByRef piIdx As Short) As Single
        'Zweck:         Flaeche: Gemaelzte in Holz pro Flügel oder pro Einleger ermitteln

        Dim alterror As Integer
        alterror = csFehlerzeile
        csFehlerzeile = 6014056
        Dim FldAnz As Short = 0
        Dim Qm As Single
        Dim FlgSg(1) As UmrissSeite
        ' FlgSg starts with two slots; UMRI_Einleger or UMRI_Fluegel fills FldAnz and the segments
        ' through ByRef parameters.
        Initialize(FlgSg)
        Dim UMB() As berechnungbildgrenzen

        If piFeldNr = 0 Then
            'Einleger
            UMRI_Einleger(0, 0, 1, piIdx, BS1fz, BS1bldfelds, _
                           BS1felds, BS1einl, BS1zuseinl, _
                           BS1sprmeinl, BS1iverb, BS1einlgehr, _
                           FldAnz, FlgSg, False)
        Else
            'Fluegel
            UMRI_Fluegel(0, 1, CShort(piFeldNr), piIdx, BS1felds, BS1prs, _
                          BS1averb, BS1akverb, FldAnz, FlgSg, _
                          False, False)
        End If

        'Feldanzahl richtig machen instr-aktion nur auf die linien
        ReDim UMB(FldAnz)
        Initialize(UMB)
        ' Each segment starts at the end point of its predecessor yVorg and ends at its own point,
        ' so the entries form a chain around the outline; centre and radius are copied as given.
        For iBGr As Short = 1 To FldAnz
            UMB(iBGr).typ = FlgSg(iBGr).sTyp
            UMB(iBGr).kurs = FlgSg(iBGr).sKurs
            UMB(iBGr).koord.ax = FlgSg(FlgSg(iBGr).yVorg).ePx
            UMB(iBGr).koord.ay = FlgSg(FlgSg(iBGr).yVorg).ePy
            UMB(iBGr).koord.ex = FlgSg(iBGr).ePx
            UMB(iBGr).koord.ey = FlgSg(iBGr).ePy
            UMB(iBGr).mpx = FlgSg(iBGr).eMpx
            UMB(iBGr).mpy = FlgSg(iBGr).eMpy
            UMB(iBGr).radius = FlgSg(iBGr).eRad
        Next iBGr

        Call QUAM_berechnung(FldAnz, UMB, Qm)

        ' The area is divided by 1,000,000, the same scaling as length/1000 × width/1000 used for
        ' plain sides, so both kinds of area can be summed together.
        MBBS_KBI_Fluegel_Gewicht_QmER = Qm / 1000000
        csFehlerzeile = alterror
    End Function

    ''' <summary>
    ''' Plastic glazing-bead weight of one sash: for each bead field of the sash with matching
    ''' bVerbund, each bead group 1 to gtSpezDat.iAnzGll is walked and every bead length times its
    ''' kg per metre is added.
    ''' </summary>
    Public Function MBBS_KBI_Fluegel_Gewicht_KunstGll(ByVal piFeldNr As Integer, ByRef pbVerbund As Boolean) As Single
        'Zweck:                     Glasleistengewicht pro Flügel bildet sich aus der Summe der Einzelgewichte
        '                           Bei 4_Glasleisten wird das Gewicht pro Seite aufaddiert
        '                           Das Einzelgewicht setzt sich zusammen aus Profilgewicht x Länge
        Dim alterror As Integer, iGllIdx As Short, iGllGr As Short, iGr As Short
        Dim ger(3) As Short
        Dim ptGll As New echtkoord
        Dim iAktGll, iGll As Short
        Dim ProfBrt, ProfGw, LfmGw, Sum As Single

        alterror = csFehlerzeile
        csFehlerzeile = 6014057

        ' ger holds the bit masks 1, 2 and 4 for bead groups 1 to 3; a bead whose sKz has the
        ' group's bit set adds nothing in that group.
        ger(1) = 1
        ger(2) = 2
        ger(3) = 4
        Sum = 0
        'Glasleisten
        For iGllGr = 1 To BSz.iGllfeld
            ' Bead fields with sKz bit 1 are skipped; the rest must belong to piFeldNr and have
            ' bVerbund equal to pbVerbund, so the False and True calls count separate sets.
            If (Asc_C(BSgllfeld(iGllGr).sKz) And 1) = 0 Then
                If BSgllfeld(iGllGr).iFeldNr = piFeldNr And BSgllfeld(iGllGr).bVerbund = pbVerbund Then
                    'alle glasleistengruppen sind in nur teile der seite
                    For iGr = 1 To gtSpezDat.iAnzGll
                        iAktGll = BSgllfeld(iGllGr).iPtrSeite
                        iGll = iAktGll
                        ' If the first bead has the group bit set, the walk starts at its
                        ' successor found with the group mask; the loop ends when it is back at
                        ' that start bead.
                        If (Asc_C(BSglasleiste(iGll).sKz) And ger(iGr)) > 0 Then
                            iGll = NachfolgerGlasleiste(iGll, ger(iGr))
                            iAktGll = iGll
                        End If
                        Do
                            If (Asc_C(BSglasleiste(iGll).sKz) And ger(iGr)) = 0 Then
                                ' Only beads with a positive width in the group add weight, e.g.
                                ' 1.2 m at 0.3 per metre adds 0.36.
                                If BSglasleiste(iGll).eBreite(iGr) > 0 Then
                                    LfmGw = ALLG_koord_Seitenlaenge(CStr(BSglasleiste(iGll).sTyp), BSglasleiste(iGll).tAussen(iGr), BSglasleiste(iGll).iPtr(iGr)) / 1000
                                    ProfGw += LfmGw * SSKgll(BSglasleiste(iGll).iStdPtr(iGr)).eKgLfm
                                End If
                            End If
                            iGll = NachfolgerGlasleiste(iGll, ger(iGr))
                        Loop While iGll <> iAktGll
                    Next iGr
                End If
            End If
        Next iGllGr

        MBBS_KBI_Fluegel_Gewicht_KunstGll = ProfGw

        csFehlerzeile = alterror
    End Function

    ''' <summary>
    ''' Plastic profile weight of one sash side, working on the table set passed in (BS1 for pass 1,
    ''' BS2 for pass 2): side lengths times per-metre weights of the profile or its group members,
    ''' plus reinforcements for plastic windows, then the same for active inserts.
    ''' </summary>
    Public Function MBBS_KBI_Fluegel_Gewicht_KunstProfile(ByRef piDurchlauf As Short, ByVal piFeldNr As Integer, ByRef piFeldIdx As Short, ByRef BS0felds() As Tfeldseite, ByRef BS0fz As Tfzaehler, ByRef BS0einlf() As Short, ByRef BS0einl() As Teinleger, ByRef BS0iverb() As Tiverbindung, ByRef BS0bld() As Tblendrahmen) As Single
        'Zweck:                     Profilgewicht bei UPVC- profilen pro Flügel bildet sich aus der Summe der Einzelgewichte
        '                           Das Einzelgewicht setzt sich zusammen aus Profilgewicht x Länge
        '                           Es wird das gesammte Kunststoffprofilgewicht ohne Sprossen ermittelt
        Dim alterror As Integer, iFeldIdx, iFeldSeite, iProf, iBgrp, iFa, sysptr As Short, sysvar As Short, iProfil As Short
        Dim iProfarrayIndex As Short 'profilarrayindex fuer gefülltes profil von verstärkungen
        Dim bIstVK As Boolean, bIstVerst As Boolean, iZaehlerVerstIndex As Short
        Dim ProfBrt, ProfGw As Single, LfmGwUvcProf As Single, LfmGwVerst As Single
        Dim Profilgruppe(1) As Short
        Dim ptBesBereich As New echtkoord

        alterror = csFehlerzeile
        csFehlerzeile = 6014058


        'für Kunststoff
        MBBS_KBI_Fluegel_Gewicht_KunstProfile = 0

        'Profile
        If (Asc_C(BSfeldueb(piFeldNr).hz) And 64) <> 64 Then       'kein Vierkantholz
            ' Side rings are skipped for hz bit 64; piFeldIdx picks ring 1 or 2, and a pointer of
            ' 0 means none.
            iFeldSeite = BSfeldueb(piFeldNr).fptr(piFeldIdx)
            If iFeldSeite > 0 Then
                iFeldIdx = iFeldSeite
                If (Asc_C(BS0felds(iFeldIdx).kz) And 4) = 4 Then
                    iFeldIdx = Nachfolgerflg(iFeldIdx, 4, BS0felds, False)
                    iFeldSeite = iFeldIdx
                End If

                Do
                    ' Only the length in metres is used here, with no width, so weight is length ×
                    ' kg per metre.
                    ProfBrt = ALLG_koord_Seitenlaenge(CStr(BS0felds(iFeldIdx).typ), BS0felds(iFeldIdx).aussen, BS0felds(iFeldIdx).ptr) / 1000

                    'Profilbreite addieren, auch Profilbgrp anschauen
                    If SSKhpv(BS0felds(iFeldIdx).stdptr).bIstProfilBgrp Then
                        'Gewicht aus Profilgruppe immer als Summe bilden
                        For iProf = 1 To SSKhpv(BS0felds(iFeldIdx).stdptr).iBpanz
                            ' Group members lie one after another from iBpptr; each member's kg
                            ' per metre is taken from the table for its sProfArt and multiplied by
                            ' the full side length, so a 1.5 side with members of 1.1 and 0.4 adds
                            ' 2.25.
                            iProfarrayIndex = CShort(SSKhpv(BS0felds(iFeldIdx).stdptr).iBpptr + (iProf - 1))
                            Select Case SSKbp(iProfarrayIndex).sProfArt
                                Case "H" : LfmGwUvcProf = SSKhp(SSKhpv(SSKbp(iProfarrayIndex).iPtrHP).iPtrHP).eKgLfm      'Hohlkammerprofil
                                Case "G" : LfmGwUvcProf = SSKgll(SSKbp(iProfarrayIndex).iPtrHP).eKgLfm               'Glasleiste
                                Case "D" : LfmGwUvcProf = SSKdi(SSKbp(iProfarrayIndex).iPtrHP).eKgLfm               'Druckleiste
                                Case "Z" : LfmGwUvcProf = SSKzp(SSKbp(iProfarrayIndex).iPtrHP).eKgLfm               'Zierprofil
                                Case "R" : LfmGwUvcProf = SSArollprof(SSKbp(iProfarrayIndex).iPtrHP).eKgLfm               'Aroll-Profil
                            End Select
                            ProfGw = ProfGw + ProfBrt * LfmGwUvcProf
                        Next

                    Else    'Einzelprofil
                        ' A single profile uses the kg per metre of its main profile.
                        ProfGw = ProfGw + ProfBrt * SSKhp(SSKhpv(BS0felds(iFeldIdx).stdptr).iPtrHP).eKgLfm
                    End If


                    'VerstGewicht addieren, auch Profilbgrp anschauen
                    '--------------------------------------------------------------------------------------------------
                    '===> addiere verstärkungsgewicht
                    If CSaftmerk.material.IsPlastics Then   'kunststoffmaterial

                        'ProfilgruppeVersteifungsprofile füllen DB INDEX-Knüpfung!!!
                        If SSKhpv(BS1felds(iFeldIdx).stdptr).bIstProfilBgrp Then
                            ' Every "H" member raises iZaehlerVerstIndex, which is passed with
                            ' type 6 and the side index to VSTI_HoleIdxBerechnung; the counter is
                            ' not reset between sides or before the insert loop, so it keeps
                            ' counting over the whole call.
                            For iProf = 1 To SSKhpv(BS1felds(iFeldIdx).stdptr).iBpanz
                                iProfarrayIndex = CShort(SSKhpv(BS1felds(iFeldIdx).stdptr).iBpptr + (iProf - 1))
                                If SSKbp(iProfarrayIndex).sProfArt = "H" Then
                                    iZaehlerVerstIndex += CShort(1)
                                    iProfil = VSTI_HoleIdxBerechnung(6, iFeldIdx, iZaehlerVerstIndex)
                                    ' Reinforcement weight uses its own length eLg/1000 times the
                                    ' per-metre weight from VSTI_HoleKgLfmAusVerstAufbau, not the
                                    ' side length.
                                    LfmGwVerst = VSTI_HoleKgLfmAusVerstAufbau(VSTprofile(iProfil).iAufbauNr, VSTprofile(iProfil).iStdPtr)
                                    'verst.gewicht zu bildungsprofilgewicht aufaddieren
                                    ProfGw = ProfGw + (VSTprofile(iProfil).eLg / 1000 * LfmGwVerst)
                                End If
                            Next
                        Else        'einzelprofil
                            ' A single profile asks for its reinforcement with counter 0.
                            iProfil = VSTI_HoleIdxBerechnung(6, iFeldIdx, 0)
                            LfmGwVerst = VSTI_HoleKgLfmAusVerstAufbau(VSTprofile(iProfil).iAufbauNr, VSTprofile(iProfil).iStdPtr)
                            'verst.gewicht zu bildungsprofilgewicht aufaddieren
                            ProfGw = ProfGw + (VSTprofile(iProfil).eLg / 1000 * LfmGwVerst)
                        End If
                    End If
                    '--------------------------------------------------------------------------------------------------


                    iFeldIdx = Nachfolgerflg(iFeldIdx, 4, BS0felds, False)
                Loop While iFeldIdx <> iFeldSeite
            End If
        End If


        'Einleger
        'fuer aktuelles Feld und gesuchte Seite ermitteln, welche Profile dazugehoeren
        Profilgruppe(1) = CShort(piFeldNr)
        ' Insert switch mode 1 before and mode 2 after the insert loop, paired as in the wood
        ' routine.
        ALLG_SetzeHoleSchalterBldeinleger(1, False)
        ' The side flag given to ALLG_EINL_Aktiv is True only for pass 1 together with side 2.
        bIstVK = piDurchlauf = 1 And piFeldIdx = 2
        For iFeldIdx = 1 To BS0fz.einlf
            iProf = BS0einlf(iFeldIdx)
            If ALLG_EINL_Aktiv(5, iProf, bIstVK, 1, Profilgruppe, 0, BS0bld, BS0felds, BS0einl, False) Then
                'geht immer nur um eine Aussenseite
                'Einleger nicht schraeg, damit Paketgewicht stimmt
                ptBesBereich.ax = BS0iverb(BS0einl(iProf).vbptr(1)).x(1)
                ptBesBereich.ay = BS0iverb(BS0einl(iProf).vbptr(1)).y(1)
                ptBesBereich.ex = BS0iverb(BS0einl(iProf).vbptr(2)).x(1)
                ptBesBereich.ey = BS0iverb(BS0einl(iProf).vbptr(2)).y(1)

                ' Insert length is the straight distance between the first points of its two
                ' connections.
                ProfBrt = ALLG_koord_Seitenlaenge("l", ptBesBereich, 0) / 1000

                ProfGw = ProfGw + ProfBrt * SSKhp(SSKhpv(BS0einl(iProf).stdptr).iPtrHP).eKgLfm

                '--------------------------------------------------------------------------------------------------
                If CSaftmerk.material.IsPlastics AndAlso VSTz.iProfile > 0 Then   'kunststoffmaterial

                    'ProfilgruppeVersteifungsprofile füllen DB INDEX-Knüpfung!!!
                    If SSKhpv(BS0einl(iProf).stdptr).bIstProfilBgrp Then
                        For iBgrp = 1 To SSKhpv(BS0einl(iProf).stdptr).iBpanz
                            iProfarrayIndex = CShort(SSKhpv(BS0einl(iProf).stdptr).iBpptr + (iBgrp - 1))
                            If SSKbp(iProfarrayIndex).sProfArt = "H" Then
                                iZaehlerVerstIndex += CShort(1)
                                iProfil = VSTI_HoleIdxBerechnung(9, iProf, iZaehlerVerstIndex)
                                LfmGwVerst = VSTI_HoleKgLfmAusVerstAufbau(VSTprofile(iProfil).iAufbauNr, VSTprofile(iProfil).iStdPtr)
                                'verst.gewicht zu bildungsprofilgewicht aufaddieren
                                ProfGw = ProfGw + (VSTprofile(iProfil).eLg / 1000 * LfmGwVerst)
                            End If
                        Next
                    Else    'Einzelprofil
                        iProfil = VSTI_HoleIdxBerechnung(9, iProf, 0)
                        LfmGwVerst = VSTI_HoleKgLfmAusVerstAufbau(VSTprofile(iProfil).iAufbauNr, VSTprofile(iProfil).iStdPtr)
                        'verst.gewicht zu bildungsprofilgewicht aufaddieren
                        ProfGw = ProfGw + (VSTprofile(iProfil).eLg / 1000 * LfmGwVerst)
                    End If
                End If
                '--------------------------------------------------------------------------------------------------

            End If
        Next iFeldIdx
        'Aktivierung der Einleger fuer spaetere Abfragen
        ALLG_SetzeHoleSchalterBldeinleger(2, True)
        MBBS_KBI_Fluegel_Gewicht_KunstProfile = ProfGw

        csFehlerzeile = alterror
    End Function

    ''' <summary>
    ''' Plastic bar weight of one sash side: each matching bar's length times the summed kg per
    ''' metre of its one, two or three profiles, plus reinforcements for plastic windows when
    ''' VSTz.iProfile is above 0.
    ''' </summary>
    Public Function MBBS_KBI_Fluegel_Gewicht_KunstSprossen(ByVal piFeldNr As Integer, ByRef piFeldIdx As Short) As Single
        'Zweck:                     Kunstprofilsprossengewicht pro Flügel auch Kunstprofile bei Vierkantholzfenstern pro Flügel bildet sich aus der Summe der Einzelgewichte
        '                           Das Einzelgewicht setzt sich zusammen aus Profilgewicht x Länge
        Dim alterror As Integer, sprIdx, nstIdx, sprndIdx, sprForm, iWhich As Short
        Dim iProf, iProfF, iMwFlSptr, StdHIdx As Short, VarIdx As Short, iProfil As Short
        Dim iProfarrayIndex As Short 'profilarrayindex fuer gefülltes profil von verstärkungen
        Dim bIstVerst As Boolean, iZaehlerVerstIndex As Short
        Dim ProfBrt, ProfGw As Single, LfmGwUvcProf As Single, LfmGwVerst As Single


        alterror = csFehlerzeile
        csFehlerzeile = 6014060

        ' Same side filter as the wood bars: bars of side 2 have kz bit 32 set.
        If piFeldIdx = 2 Then
            iWhich = 32
        Else
            iWhich = 0
        End If

        'Sprossen
        For sprIdx = 1 To BSz.sprosse
            If BSspr(sprIdx).kz <> "F" Then
                If Asc_C(Mid(BSspr(sprIdx).feldnr.ToString, 1, 1)) = piFeldNr Then
                    If (Asc_C(BSspr(sprIdx).kz) And 32) = iWhich Then
                        If (Asc_C(BSspr(sprIdx).kztyp) And 128) = 128 Then
                            sprndIdx = 2   'rechte seite
                        Else
                            sprndIdx = 1   'linke seite
                        End If
                        nstIdx = SPR_IndexBenutzerAusBSspr(sprIdx)
                        VarIdx = BSsprbenutzer(nstIdx).daten.variante(sprndIdx)

                        sprForm = ALLG_SprossenTyp(sprIdx)
                        If sprForm < 6 Then
                            ProfBrt = ALLG_koord_Seitenlaenge(BSspr(sprIdx).typ(1).ToString, BSspr(sprIdx).seiteLiRe(1), BSspr(sprIdx).ptrbogen(1)) / 1000
                            ' The profile pointer comes from the bar's user data for the chosen
                            ' variant side; 0 falls back to the first standard pointer of the
                            ' variant.
                            iMwFlSptr = BSsprbenutzer(nstIdx).daten.qptr(sprndIdx)
                            If iMwFlSptr = 0 Then iMwFlSptr = SSKsprvar(VarIdx).iStdPtr(1)
                            LfmGwUvcProf = SSKhp(SSKhpv(iMwFlSptr).iPtrHP).eKgLfm

                            ' Forms 2, 4 and 5 add the variant's second profile, and form 2 also
                            ' its third: with 0.3, 0.2 and 0.1 per metre a form-2 bar of 1.0 adds
                            ' 0.6.
                            If sprForm = 2 Or sprForm = 4 Or sprForm = 5 Then
                                iMwFlSptr = SSKsprvar(VarIdx).iStdPtr(2)
                                LfmGwUvcProf = LfmGwUvcProf + SSKhp(SSKhpv(iMwFlSptr).iPtrHP).eKgLfm
                                If sprForm = 2 Then         '3 Stck echte geriegelt
                                    iMwFlSptr = SSKsprvar(VarIdx).iStdPtr(3)
                                    LfmGwUvcProf = LfmGwUvcProf + SSKhp(SSKhpv(iMwFlSptr).iPtrHP).eKgLfm
                                End If
                            End If

                            ProfGw += ProfBrt * LfmGwUvcProf

                            '--------------------------------------------------------------------------------------------------
                            If CSaftmerk.material.IsPlastics AndAlso VSTz.iProfile > 0 Then   'kunststoffmaterial

                                ' The reinforcement lookup uses iMwFlSptr as the lines above left
                                ' it, the last profile pointer taken for this form, with type 7
                                ' and the bar index.
                                If SSKhpv(iMwFlSptr).bIstProfilBgrp Then
                                    'ProfilgruppeVersteifungsprofile füllen DB INDEX-Knüpfung!!!

                                    For iProf = 1 To SSKhpv(iMwFlSptr).iBpanz
                                        iProfarrayIndex = CShort(SSKhpv(iMwFlSptr).iBpptr + (iProf - 1))
                                        If SSKbp(iProfarrayIndex).sProfArt = "H" Then
                                            iZaehlerVerstIndex += CShort(1)
                                            iProfil = VSTI_HoleIdxBerechnung(7, sprIdx, iZaehlerVerstIndex)
                                            LfmGwVerst = VSTI_HoleKgLfmAusVerstAufbau(VSTprofile(iProfil).iAufbauNr, VSTprofile(iProfil).iStdPtr)
                                            'verst.gewicht zu bildungsprofilgewicht aufaddieren
                                            ProfGw = ProfGw + (VSTprofile(iProfil).eLg / 1000 * LfmGwVerst)
                                        End If
                                    Next

                                Else    'einzelprofil
                                    iProfil = VSTI_HoleIdxBerechnung(7, sprIdx, 0)
                                    LfmGwVerst = VSTI_HoleKgLfmAusVerstAufbau(VSTprofile(iProfil).iAufbauNr, VSTprofile(iProfil).iStdPtr)
                                    'verst.gewicht zu bildungsprofilgewicht aufaddieren
                                    ProfGw = ProfGw + (VSTprofile(iProfil).eLg / 1000 * LfmGwVerst)
                                End If
                            End If

                            '--------------------------------------------------------------------------------------------------
                        End If

                    End If
                End If
            End If
        Next

        MBBS_KBI_Fluegel_Gewicht_KunstSprossen = ProfGw

        csFehlerzeile = alterror
    End Function

    ''' <summary>
    ''' Plastic weight of the bar frames lying in this sash: each frame side's length times the kg
    ''' per metre of the third standard profile of the frame's system variant, plus reinforcements
    ''' (type 14 with the side index) for plastic windows.
    ''' </summary>
    Public Function MBBS_KBI_Fluegel_Gewicht_KunstSprRahmen(ByVal piFeldNr As Integer) As Single
        'Zweck:                     Profilgewicht bei Kunstprofil für Sprossenrahmenprofile pro Flügel ermitteln
        'Bedingung:                 Fuer jedes Feld nur einmal aufrufen

        'Gesamtgewicht aller Profile eines Flügels bildet sich aus der Summe der Einzelgewichte
        'Das Einzelgewicht setzt sich zusammen aus Profilgewicht x Länge

        Dim alterror As Integer, iUPVCSprRahmen, iUPVCSRFeldSeite, iSnr, iSysKz, iUPVCProfil As Short
        Dim iProf, iIdx, StdHIdx As Short
        Dim iProfarrayIndex As Short 'profilarrayindex fuer gefülltes profil von verstärkungen
        Dim bIstVerst As Boolean, iZaehlerVerstIndex As Short, iProfil As Short

        Dim ProfBrt, ProfDkg, Sum As Single, LfmGwUvcProf As Single, LfmGwVerst As Single
        Dim ptBesBereich As New echtkoord

        alterror = csFehlerzeile
        csFehlerzeile = 6014062
        Sum = 0

        For iUPVCSprRahmen = 1 To BSz.vssprueb
            If Asc_C(Mid(BSsprfeld(BSvssprfeld(iUPVCSprRahmen).feldnr).uf.ToString, 1, 1)) = piFeldNr Then   'nur eine Feldseite ist entscheidend fuer die glaslänge!!!
                iUPVCSRFeldSeite = BSvssprfeld(iUPVCSprRahmen).fptr
                iSnr = iUPVCSRFeldSeite
                If (Asc_C(BSvssprfeldseite(iSnr).kz) And 1) = 1 Then
                    iSnr = ALLG_NachfolgerSprRahmen(iSnr, 1, BSvssprfeldseite)
                    iUPVCSRFeldSeite = iSnr
                End If
                Do
                    ' StdHIdx holds the next side (wptr) here, not a standard index; the segment
                    ' ends at its ax/ay and the walk continues with it.
                    StdHIdx = BSvssprfeldseite(iSnr).wptr
                    iSysKz = BSvssprfeld(iUPVCSprRahmen).sysptr
                    ' Frames without a system pointer, or whose variant has no third profile, add
                    ' no weight but are still walked to the end of the ring.
                    If iSysKz > 0 Then
                        If SSKsprvar(iSysKz).iStdPtr(3) > 0 Then
                            'Profilbreite addieren
                            ptBesBereich.ax = BSvssprfeldseite(iSnr).ax
                            ptBesBereich.ay = BSvssprfeldseite(iSnr).ay
                            ptBesBereich.ex = BSvssprfeldseite(StdHIdx).ax
                            ptBesBereich.ey = BSvssprfeldseite(StdHIdx).ay
                            ProfBrt = ALLG_koord_Seitenlaenge(CStr(BSvssprfeldseite(iSnr).typ), ptBesBereich, BSvssprfeldseite(iSnr).ptr) / 1000
                            LfmGwUvcProf = SSKhp(SSKhpv(SSKsprvar(iSysKz).iStdPtr(3)).iPtrHP).eKgLfm
                            Sum = Sum + ProfBrt * LfmGwUvcProf


                            '--------------------------------------------------------------------------------------------------
                            If CSaftmerk.material.IsPlastics Then   'kunststoffmaterial

                                If SSKhpv(SSKsprvar(iSysKz).iStdPtr(3)).bIstProfilBgrp Then   'kunststoffmaterial

                                    'ProfilgruppeVersteifungsprofile füllen DB INDEX-Knüpfung!!!
                                    For iProf = 1 To SSKhpv(SSKsprvar(iSysKz).iStdPtr(3)).iBpanz
                                        iProfarrayIndex = CShort(SSKhpv(SSKsprvar(iSysKz).iStdPtr(3)).iBpptr + (iProf - 1))
                                        If SSKbp(iProfarrayIndex).sProfArt = "H" Then
                                            iZaehlerVerstIndex += CShort(1)
                                            iProfil = VSTI_HoleIdxBerechnung(14, iSnr, iZaehlerVerstIndex)
                                            LfmGwVerst = VSTI_HoleKgLfmAusVerstAufbau(VSTprofile(iProfil).iAufbauNr, VSTprofile(iProfil).iStdPtr)
                                            'verst.gewicht zu bildungsprofilgewicht aufaddieren
                                            Sum = Sum + (VSTprofile(iProfil).eLg / 1000 * LfmGwVerst)
                                        End If
                                    Next

                                Else    'einzelprofil
                                    iProfil = VSTI_HoleIdxBerechnung(14, iSnr, 0)
                                    LfmGwVerst = VSTI_HoleKgLfmAusVerstAufbau(VSTprofile(iProfil).iAufbauNr, VSTprofile(iProfil).iStdPtr)
                                    'verst.gewicht zu bildungsprofilgewicht aufaddieren
                                    Sum = Sum + (VSTprofile(iProfil).eLg / 1000 * LfmGwVerst)
                                End If
                            End If
                            '--------------------------------------------------------------------------------------------------


                        End If
                    End If
                    iSnr = StdHIdx
                Loop While iSnr <> iUPVCSRFeldSeite
            End If
        Next iUPVCSprRahmen

        MBBS_KBI_Fluegel_Gewicht_KunstSprRahmen = Sum

        csFehlerzeile = alterror
    End Function

    ''' <summary>
    ''' Returns the profile number (wood) or sKbez (other materials) of the part beside sash side
    ''' piSnr and fills pdBreite and pdDicke; the source is, in order, the topmost insert on the
    ''' frame side, a profile frame, or a blind frame found through BS1bnbld.
    ''' </summary>
    Public Function MBBS_KBI_Fluegel_ProfB(ByVal piFeldNr As Integer, ByVal piSnr As Integer, ByRef pdBreite As Double?, ByRef pdDicke As Double?) As String
        'Zweck:        breite des profirahmens oder des einlegers des öffnenden Fensters
        Dim alterror As Integer, iFeldSeite, iPrsFlgNr, iIndex(2), iRue, iRug As Short
        Dim iRsueNach, iRsueVorg, iAktBnBld, iBGr As Short
        Dim er As Boolean
        Dim iPrfNr As Short
        Dim sPrf As String = String.Empty
        Dim rl As Short
        Dim eBreite, eDicke As Double


        'Blendrahmen und Einleger im ue kann nicht für Punkte genutzt werden. es wir immmer anteil nach unten genommen
        'deshalb immer unterer Einleger. es kann also nur ein unterer oder gar kein einleger im ue vorhanden sein.
        alterror = csFehlerzeile

        csFehlerzeile = 6014064

        ' Defaults are an empty text and width and thickness 0; only the branch that finds a
        ' source overwrites them.
        MBBS_KBI_Fluegel_ProfB = String.Empty
        pdBreite = 0
        pdDicke = 0
        ' The frame side index is 0 when no matching frame side exists; then no insert is looked
        ' up and iPrfNr stays 0.
        iFeldSeite = MBBE_IdxBldfeldseite(BS1felds(piSnr).snr, BS1fz, BS1bldfeldsteil, 0)
        'Bandseite hat einleger
        If iFeldSeite > 0 AndAlso BS1bldfelds(iFeldSeite).iAnzEinl > 0 Then
            ALLG_SetzeHoleSchalterBldeinleger(1, True)
            ' rl starts one past the insert count for ALLG_EINL_ObersterEinleger, with the insert
            ' switch in mode 1 for the lookup and mode 2 afterwards.
            rl = BS1fz.einlf + CShort(1)
            iPrfNr = ALLG_EINL_ObersterEinleger(False, BS1bldfelds(iFeldSeite).iErfFeld, BS1bldfelds(iFeldSeite).iErfSeite, 0, rl, BS1bld, BS1felds, BS1einlf, BS1einl, True, False, 0)
            ALLG_SetzeHoleSchalterBldeinleger(2, True)
        End If

        ' A result above 5000 encodes an insert as 5000 plus its index, so 5003 means BS1einl(3).
        If iPrfNr > 5000 Then
            'erfasster Einleger
            If CSaftmerk.material.IsWoodOrWoodAluminum Then
                MBBS_KBI_Fluegel_ProfB = SSHflgq(BS1einl(iPrfNr - 5000).stdptr).profnr.Value
                pdDicke = BS1einl(iPrfNr - 5000).eDicke
            Else
                MBBS_KBI_Fluegel_ProfB = SSKhpv(BS1einl(iPrfNr - 5000).stdptr).sKbez
                pdDicke = SSKhp(SSKhpv(BS1einl(iPrfNr - 5000).stdptr).iPtrHP).eDicke
            End If
            pdBreite = BS1einl(iPrfNr - 5000).breite
        Else
            'Profilrahmen
            If BSurfelds(BS1felds(piSnr).snr).snr > 1000 Then   'Prüfen ob Profil ueber feldgr.
                iRue = BSurfelds(BS1felds(piSnr).snr).snr - 1000
                pdBreite = BS1prs(iRue).breite   'prs breite!
                ' A stdptr above 5000 marks a system profile with left and right pointers:
                ' ALLG_PRS_KUNST_SystemStdPtrLR fills iIndex, and ALLG_LinksOben on the side's
                ' kurs and aussen picks iIndex(1) when True and iIndex(2) otherwise.
                If BS1prs(iRue).stdptr > 5000 Then
                    'Schraegflaeche immer auf Bandseite
                    er = ALLG_LinksOben(CStr(BS1felds(piSnr).kurs), BS1felds(piSnr).aussen, 0, False)
                    ALLG_PRS_KUNST_SystemStdPtrLR(iRue, BS1z, BS1pfueb, BS1pfteil, iIndex, 0, 0, 0)
                    If er Then
                        If CSaftmerk.material.IsWoodOrWoodAluminum Then
                            MBBS_KBI_Fluegel_ProfB = SSHbldq(iIndex(1)).profnr.Value
                            pdDicke = SSHbldq(iIndex(1)).eDicke(1)
                        Else
                            MBBS_KBI_Fluegel_ProfB = SSKhpv(iIndex(1)).sKbez
                            pdDicke = SSKhp(SSKhpv(iIndex(1)).iPtrHP).eDicke
                        End If
                    Else
                        If CSaftmerk.material.IsWoodOrWoodAluminum Then
                            MBBS_KBI_Fluegel_ProfB = SSHbldq(iIndex(2)).profnr.Value
                            pdDicke = SSHbldq(iIndex(2)).eDicke(1)
                        Else
                            MBBS_KBI_Fluegel_ProfB = SSKhpv(iIndex(2)).sKbez
                            pdDicke = SSKhp(SSKhpv(iIndex(2)).iPtrHP).eDicke
                        End If
                    End If
                Else
                    If CSaftmerk.material.IsWoodOrWoodAluminum Then
                        MBBS_KBI_Fluegel_ProfB = SSHbldq(BS1prs(iRue).stdptr).profnr.Value
                        pdDicke = BS1prs(iRue).eDicke
                    Else
                        MBBS_KBI_Fluegel_ProfB = SSKhpv(BS1prs(iRue).stdptr).sKbez
                        pdDicke = SSKhp(SSKhpv(BS1prs(iRue).stdptr).iPtrHP).eDicke
                    End If
                End If
            Else
                'keine Rueckschlagkante, Gewicht ueber Blendrahmen
                iFeldSeite = Nachfolgerflg(piSnr, 4, BS1felds, False)
                If BSurfelds(BS1felds(iFeldSeite).snr).snr > 1000 Then   'Prüfen ob Profil ueber feldgr.
                    iRsueNach = BSurfelds(BS1felds(iFeldSeite).snr).snr - 1000
                End If
                iFeldSeite = Vorgaengerflg(piSnr, 4, BS1felds)
                If BSurfelds(BS1felds(iFeldSeite).snr).snr > 1000 Then   'Prüfen ob Profil ueber feldgr.
                    iRsueVorg = -(BSurfelds(BS1felds(iFeldSeite).snr).snr - 1000)
                End If
                iAktBnBld = BSurfelds(BS1felds(piSnr).snr).snr
                For iBGr = 1 To BS1z.bnbld
                    If BS1bnbld(iBGr).unr = iAktBnBld Then
                        iPrsFlgNr = BS1bnbld(iBGr).pfnr
                        If iPrsFlgNr = iRsueNach Or iPrsFlgNr = iRsueVorg Then
                            iAktBnBld = BS1bnbld(iBGr).bnrn
                            Exit For
                        End If
                    End If
                Next iBGr

                pdBreite = BS1bld(iAktBnBld).breite
                If CSaftmerk.material.IsWoodOrWoodAluminum Then     'setzt sich aus verbund und hwisch/kwisch zusammen
                    ' For wood a stdptr above 1000 points into SSHwisch at stdptr - 1000, and
                    ' pdDicke then stays 0.
                    If BS1bld(iAktBnBld).stdptr > 1000 Then         'wischprofil
                        MBBS_KBI_Fluegel_ProfB = SSHwisch(BS1bld(iAktBnBld).stdptr - 1000).profnr.Value
                    Else
                        MBBS_KBI_Fluegel_ProfB = SSHbldq(BS1bld(iAktBnBld).stdptr).profnr.Value
                        pdDicke = BS1bld(iAktBnBld).eDicke
                    End If
                Else
                    MBBS_KBI_Fluegel_ProfB = SSKhpv(BS1bld(iAktBnBld).stdptr).sKbez
                    pdDicke = SSKhp(SSKhpv(BS1bld(iAktBnBld).stdptr).iPtrHP).eDicke
                End If
            End If
        End If
        csFehlerzeile = alterror
    End Function

    ''' <summary>
    ''' Runs the external fitting analysis for piAnz listed fields after clearing the export tables;
    ''' when CSaftmerk.achsmass is -1 nothing at all happens, not even the clearing.
    ''' </summary>
    Public Sub MBBS_ServiceBeschlag(ByRef piAuswertung As Short, ByRef piAnz As Short, _
                                    ByRef piFlgIndex() As Short)

        Dim alterror As Integer
        alterror = csFehlerzeile
        csFehlerzeile = 6014074
        If CSaftmerk.achsmass = -1 Then
            csFehlerzeile = alterror
            Exit Sub
        End If

        ' The export tables are cleared before each service run, even when piAnz is 0, so
        ' MBBS_Idx_Export finds no record from a previous run.
        MBBS_KBE_Init()
        If piAnz > 0 Then
            Dim Tuerblattfehler() As Integer
            ReDim Tuerblattfehler(1)
            Try
                ' The ErrorHandlerCookieProxy in Collect mode is held by the Using block around
                ' the service call and disposed when the block ends, whether the call returns or
                ' throws.
                Using New ErrorHandlerCookieProxy(ErrorHandlerCookieProxy.Mode.Collect)
                    AnalysisFittingService.Execute(piAuswertung, piAnz, piFlgIndex, False, False, Tuerblattfehler, True)
                End Using
            Catch ex As Telbetra.Framework.Exchange.ExchangeException
                ALLG_FEHL_aufnehmen(2, 550, 0, ex.Message, 95, False)
                If TypeOf ex.InnerException Is ServiceException Then
                    Dim serviceErrors = TryCast(ex.InnerException, ServiceException).GetErrors()
                    If serviceErrors IsNot Nothing Then
                        For Each serviceError In serviceErrors
                            ALLG_FEHL_aufnehmen(2, 550, 0, serviceError, 95, False)
                        Next
                    End If
                End If

                ALLG_FEHL_auswerten(0)
            End Try
        End If
        csFehlerzeile = alterror

    End Sub

    ''' <summary>
    ''' Returns a six-digit hex colour for the sash. With gtBenutzer.bFuellungAusStammdaten set it
    ''' tries, in order, the individual RGB colour, then the entry from STDK_IdxInAusfGrd(3), or,
    ''' for the other branch, the palette colour and then the wood-type colour; otherwise, or when
    ''' none has RGB data, user colour 11 is used.
    ''' </summary>
    Public Function MBBS_KBI_FluegelFarbe(piWo As Short, _
                                   Optional ByVal pbAluBeiHolzAlu As Boolean = False, _
                                   Optional ByRef psRalTonAlu As String = "", _
                                   Optional ByRef psAusfTextAlu As String = "") As String
        'Zweck Farbwert fuer Flügel
        Dim alterror As Integer, isIdx As Short, pbfluegel As Boolean
        alterror = csFehlerzeile
        csFehlerzeile = 6014080

        pbfluegel = CSaftmerk.material.IsAluminumOrPlasticsOrAluPlus
        ' The aluminium colour outputs are filled whenever pbAluBeiHolzAlu is set, whatever colour
        ' is returned; the flag also sends the call into the first branch below.
        If pbAluBeiHolzAlu = True Then
            psRalTonAlu = CSaftmerk.sRalTonK(3, 0)
            psAusfTextAlu = CSaftmerk.sAusf(3, 2)
        End If

        'analog erf101a
        If gtBenutzer.bFuellungAusStammdaten Then
            'Flügelfarbe bei Aluminiumfenster, bei allen Holz-Aluminiumfenstern und bei Kunststoff-Fenstern -> ergibt Aluprofilfarbe
            If pbfluegel OrElse pbAluBeiHolzAlu Then
                Dim bRGB As Boolean = False
                If CSaftmerk.iAusfMawiHand(2) > 0 Then bRGB = True
                ' The individual colour needs iAusfMawiHand(2) above 0 and RGB data for piWo.
                If bRGB And CSaftmerk.bRGBda(piWo, 2) Then 'indiv. lackierfarbe
                    ' Mid(Hex(...), 3) drops the first two hex digits, the alpha byte of ToArgb:
                    ' red 255, green 0, blue 0 gives FFFF0000 and so "FF0000".
                    MBBS_KBI_FluegelFarbe = Mid(Hex(System.Drawing.Color.FromArgb(CSaftmerk.iRGB(piWo, 2, 0), CSaftmerk.iRGB(piWo, 2, 1), CSaftmerk.iRGB(piWo, 2, 2)).ToArgb), 3)
                    csFehlerzeile = alterror
                    Exit Function
                End If
                'analog erf103
                isIdx = STDK_IdxInAusfGrd(3)  '3-->Pulverlack-->findet orstd
                If isIdx > 0 Then
                    If SSKausfGrd(isIdx).bRGBda(piWo) Then
                        MBBS_KBI_FluegelFarbe = Mid(Hex(System.Drawing.Color.FromArgb(SSKausfGrd(isIdx).iRGB(piWo, 1), SSKausfGrd(isIdx).iRGB(piWo, 2), SSKausfGrd(isIdx).iRGB(piWo, 3)).ToArgb), 3)
                        csFehlerzeile = alterror
                        Exit Function
                    End If
                End If
            Else    'holz = Farbton und Palette
                'analog erf_185
                If CSaftmerk.iAnstrichPalette(3, 2 - piWo) > 0 Then
                    ' The palette index is read at 2 - piWo, so piWo 0 reads column 2 and piWo 1
                    ' column 1.
                    isIdx = CSaftmerk.iAnstrichPalette(3, 2 - piWo)
                    If SSMpalette(isIdx).bRGBda Then
                        MBBS_KBI_FluegelFarbe = Mid(Hex(System.Drawing.Color.FromArgb(SSMpalette(isIdx).iRGB(0), SSMpalette(isIdx).iRGB(1), SSMpalette(isIdx).iRGB(2)).ToArgb), 3)
                        csFehlerzeile = alterror
                        Exit Function
                    End If
                End If
                If SSMholzart(CSaftmerk.iHolzArt(0)).bRGBda Then
                    isIdx = CSaftmerk.iHolzArt(0)
                    MBBS_KBI_FluegelFarbe = Mid(Hex(System.Drawing.Color.FromArgb(SSMholzart(isIdx).iRGB(0), SSMholzart(isIdx).iRGB(1), SSMholzart(isIdx).iRGB(2)).ToArgb), 3)
                    csFehlerzeile = alterror
                    Exit Function
                End If

            End If
        End If

        ' Fallback: user colour 11, either its stored standard colour or its red, green and blue
        ' parts, cut to six digits in the same way.
        If gtBenutzer.tFarbe(11).bStandard Then
            MBBS_KBI_FluegelFarbe = Mid(Hex(gtBenutzer.tFarbe(11).lStandard.ToArgb), 3)
        Else
            MBBS_KBI_FluegelFarbe = Mid(Hex(System.Drawing.Color.FromArgb(gtBenutzer.tFarbe(11).iRot, gtBenutzer.tFarbe(11).iGruen, gtBenutzer.tFarbe(11).iBlau).ToArgb), 3)
        End If
        csFehlerzeile = alterror
    End Function

    ''' <summary>
    ''' Builds the 15 fitting parameters of sash side piSnr, keyed by gsBeschlagAutoParameter(0) to
    ''' (14): numbers as text with a point decimal, two True/False flags, and entries 2 to 5 as
    ''' value lists.
    ''' </summary>
    Public Function MBBS_KBI_Fluegel_TuerbandParameter(ByVal piFeldNr As Integer, ByVal piSnr As Integer) As FittingAutoParIn()
        'Zweck: liefert eine Liste mit Fittingparameter in Richtung PN
        Dim alterror As Integer = csFehlerzeile
        csFehlerzeile = 6014082

        Dim i, iUE, iBr, var_j, wo, iFeldSeite, iPrs, iNaechster, iRue, iUEh, iRsueNach, iRsueVorg As Short
        Dim iIndex(2) As Short
        Dim t1, t2 As Boolean
        Dim Bz, eTuerband, eFlgVersatz, eSchatten As Single
        Dim GnP, Fr, Tx, Gz, b, r As Double
        Dim sfalzwert As Single, d, aFr, gFr As Double
        Dim sKeyValue As String = String.Empty
        ' sValues: 0 eTuerband - Bz, 1 GnP, 2 and 4 sTiefenfeld and sMaterialfeld of the frame
        ' part, 3 and 5 those of the sash profile, 6 gFr, 7 d, 8 and 9 the two flags, 10 Fr, 11
        ' Gz, 12 r, 13 b, 14 aFr.
        Dim sValues(14) As String
        Initialize(sValues, String.Empty)
        Dim var_i() As String
        Dim oListe As New List(Of FittingAutoParIn)

        'horizontal---------------------------------------------------------------------------------------------
        'wenn mutterfeldh (1)  'h=0--> alles normal bearbeiten
        If STDK_AusfNrausFarbkz_Drehen("H", 2, piFeldNr, False, piSnr, 0) Then ' piFeldNr =feldgruppe
            ' Entry 9 comes from STDK_AusfNrausFarbkz_Drehen with 2 and entry 8 from the same call
            ' with 1; both are stored as the text "True" or "False".
            sValues(9) = "True" 'bh_U
        Else
            sValues(9) = "False" 'bheh_U
        End If
        'wenn tochterfeldh (2)
        If STDK_AusfNrausFarbkz_Drehen("H", 1, piFeldNr, False, piSnr, 0) Then
            sValues(8) = "True" 'bh_O
        Else
            sValues(8) = "False" 'bheh_O
        End If

        '
        Tx = 0
        gFr = 0
        d = 0
        sfalzwert = 0
        r = 0
        b = 0
        aFr = 0

        ' GnP, Fr, Gz and entries 3 and 5 come from the main profile of the sash side itself,
        ' using eTuerband(1) and eTuerbandFrei(0) and (1).
        GnP = SSKhp(SSKhpv(BS1felds(piSnr).stdptr).iPtrHP).eTuerband(1)
        Fr = SSKhp(SSKhpv(BS1felds(piSnr).stdptr).iPtrHP).eTuerbandFrei(0)
        Gz = SSKhp(SSKhpv(BS1felds(piSnr).stdptr).iPtrHP).eTuerbandFrei(1)

        sValues(3) = SSKhp(SSKhpv(BS1felds(piSnr).stdptr).iPtrHP).sTiefenfeld(1)
        sValues(5) = SSKhp(SSKhpv(BS1felds(piSnr).stdptr).iPtrHP).sMaterialfeld(1)

        '--------------------------------------------------------
        Bz = STDK_EinstandFluegel(piSnr, False, False, False, False)
        '--------------------------------------------------------

        'einstand prüfen !!!
        iFeldSeite = MBBE_IdxBldfeldseite(BS1felds(piSnr).snr, BS1fz, BS1bldfeldsteil, 0)
        ' With inserts on the frame side, two walks go down from the top insert through
        ' iNaechster: iUE stops at the first insert with nonzero eTuerband(0), iBr at the first
        ' whose eKpEkoppl is below the insert width; either ends with 5000 or less when inserts
        ' run out.
        If iFeldSeite > 0 Then
            If BS1bldfelds(iFeldSeite).iAnzEinl > 0 Then
                ALLG_SetzeHoleSchalterBldeinleger(1, True)

                iPrs = BS1fz.einlf + CShort(1)
                Do
                    iUE = ALLG_EINL_ObersterEinleger(False, BS1bldfelds(iFeldSeite).iErfFeld, BS1bldfelds(iFeldSeite).iErfSeite, 0, iPrs, BS1bld, BS1felds, BS1einlf, BS1einl, True, False, iNaechster)
                    If iUE <= 5000 OrElse SSKhp(SSKhpv(BS1einl(iUE - 5000).stdptr).iPtrHP).eTuerband(0) <> 0 Then
                        'Satzart8 --> Bandseite
                        Exit Do
                    End If
                    iPrs = iNaechster
                Loop

                iPrs = BS1fz.einlf + CShort(1)
                Do
                    iBr = ALLG_EINL_ObersterEinleger(False, BS1bldfelds(iFeldSeite).iErfFeld, BS1bldfelds(iFeldSeite).iErfSeite, 0, iPrs, BS1bld, BS1felds, BS1einlf, BS1einl, True, False, iNaechster)
                    If iBr <= 5000 OrElse Not (SSKhpfakz(SSKhp(SSKhpv(BS1einl(iBr - 5000).stdptr).iPtrHP).iPtrFalzKz(2)).eKpEkoppl >= BS1einl(iBr - 5000).breite) Then
                        'nur untere einleger werden berückichtigt
                        Exit Do
                    End If
                    iPrs = iNaechster
                Loop

                ALLG_SetzeHoleSchalterBldeinleger(2, True)
            End If
        End If

        eTuerband = 0
        eFlgVersatz = 0
        ' eTuerband, eFlgVersatz, r, b and entries 2 and 4 come from the insert found for iUE if
        ' any, otherwise from the profile frame (system left/right or fold index yIdxFaKz),
        ' otherwise from the blind frame found through BS1bnbld as in MBBS_KBI_Fluegel_ProfB.
        If iUE > 5000 Then
            eTuerband = SSKhp(SSKhpv(BS1einl(iUE - 5000).stdptr).iPtrHP).eTuerband(0)
            eFlgVersatz = SSKhp(SSKhpv(BS1einl(iUE - 5000).stdptr).iPtrHP).eFlgVersatz(0)
            r = SSKhp(SSKhpv(BS1einl(iUE - 5000).stdptr).iPtrHP).eTuerbandFrei(0)
            b = SSKhp(SSKhpv(BS1einl(iUE - 5000).stdptr).iPtrHP).eTuerbandFrei(1)
            sValues(2) = SSKhp(SSKhpv(BS1einl(iUE - 5000).stdptr).iPtrHP).sTiefenfeld(0)
            sValues(4) = SSKhp(SSKhpv(BS1einl(iUE - 5000).stdptr).iPtrHP).sMaterialfeld(0)
        Else
            If BSurfelds(BS1felds(piSnr).snr).snr > 1000 Then   'Prüfen ob Profil ueber feldgr. ev ueber bnbld suchen
                iRue = BSurfelds(BS1felds(piSnr).snr).snr - 1000
                'Schraegflaeche immer bandseite
                t1 = ALLG_LinksOben(CStr(BS1felds(piSnr).kurs), BS1felds(piSnr).aussen, 0, False)
                If BS1prs(iRue).stdptr > 5000 Then
                    ALLG_PRS_KUNST_SystemStdPtrLR(iRue, BS1z, BS1pfueb, BS1pfteil, iIndex, 0, 0, 0)
                    If t1 Then
                        eTuerband = SSKhp(SSKhpv(iIndex(1)).iPtrHP).eTuerband(0)
                        eFlgVersatz = SSKhp(SSKhpv(iIndex(1)).iPtrHP).eFlgVersatz(0)
                        r = SSKhp(SSKhpv(iIndex(1)).iPtrHP).eTuerbandFrei(0)
                        b = SSKhp(SSKhpv(iIndex(1)).iPtrHP).eTuerbandFrei(1)
                        sValues(2) = SSKhp(SSKhpv(iIndex(1)).iPtrHP).sTiefenfeld(0)
                        sValues(4) = SSKhp(SSKhpv(iIndex(1)).iPtrHP).sMaterialfeld(0)
                    Else
                        eTuerband = SSKhp(SSKhpv(iIndex(2)).iPtrHP).eTuerband(0)
                        eFlgVersatz = SSKhp(SSKhpv(iIndex(2)).iPtrHP).eFlgVersatz(0)
                        r = SSKhp(SSKhpv(iIndex(2)).iPtrHP).eTuerbandFrei(0)
                        b = SSKhp(SSKhpv(iIndex(2)).iPtrHP).eTuerbandFrei(1)

                        sValues(2) = SSKhp(SSKhpv(iIndex(2)).iPtrHP).sTiefenfeld(0)
                        sValues(4) = SSKhp(SSKhpv(iIndex(2)).iPtrHP).sMaterialfeld(0)
                    End If
                Else
                    If t1 Then    'wenn die schraegflg auf der bandseite steht dann aendern
                        ' yIdxFaKz is 1-based while these arrays start at 0, hence the - 1; when
                        ' yIdxFaKz(1) is not 1 the two eTuerbandFrei values swap roles between r
                        ' and b.
                        eTuerband = SSKhp(SSKhpv(BS1prs(iRue).stdptr).iPtrHP).eTuerband(BS1prs(iRue).yIdxFaKz(1) - 1)
                        eFlgVersatz = SSKhp(SSKhpv(BS1prs(iRue).stdptr).iPtrHP).eFlgVersatz(BS1prs(iRue).yIdxFaKz(1) - 1)
                        If BS1prs(iRue).yIdxFaKz(1) = 1 Then
                            r = SSKhp(SSKhpv(BS1prs(iRue).stdptr).iPtrHP).eTuerbandFrei(0)
                            b = SSKhp(SSKhpv(BS1prs(iRue).stdptr).iPtrHP).eTuerbandFrei(1)
                        Else
                            r = SSKhp(SSKhpv(BS1prs(iRue).stdptr).iPtrHP).eTuerbandFrei(1)
                            b = SSKhp(SSKhpv(BS1prs(iRue).stdptr).iPtrHP).eTuerbandFrei(0)
                        End If
                        sValues(2) = SSKhp(SSKhpv(BS1prs(iRue).stdptr).iPtrHP).sTiefenfeld(BS1prs(iRue).yIdxFaKz(1) - 1)
                        sValues(4) = SSKhp(SSKhpv(BS1prs(iRue).stdptr).iPtrHP).sMaterialfeld(BS1prs(iRue).yIdxFaKz(1) - 1)
                    Else '1. Str + Fa immer defaultwert 1 angeben
                        ' When ALLG_LinksOben is False, eTuerband and eFlgVersatz use yIdxFaKz(2),
                        ' r and b are taken the other way round, and entries 2 and 4 end with the
                        ' values selected by yIdxFaKz(2).
                        eTuerband = SSKhp(SSKhpv(BS1prs(iRue).stdptr).iPtrHP).eTuerband(BS1prs(iRue).yIdxFaKz(2) - 1)
                        eFlgVersatz = SSKhp(SSKhpv(BS1prs(iRue).stdptr).iPtrHP).eFlgVersatz(BS1prs(iRue).yIdxFaKz(2) - 1)
                        sValues(2) = SSKhp(SSKhpv(BS1prs(iRue).stdptr).iPtrHP).sTiefenfeld(BS1prs(iRue).yIdxFaKz(1) - 1)
                        sValues(4) = SSKhp(SSKhpv(BS1prs(iRue).stdptr).iPtrHP).sMaterialfeld(BS1prs(iRue).yIdxFaKz(1) - 1)
                        If BS1prs(iRue).yIdxFaKz(1) = 1 Then
                            r = SSKhp(SSKhpv(BS1prs(iRue).stdptr).iPtrHP).eTuerbandFrei(1)
                            b = SSKhp(SSKhpv(BS1prs(iRue).stdptr).iPtrHP).eTuerbandFrei(0)
                        Else
                            r = SSKhp(SSKhpv(BS1prs(iRue).stdptr).iPtrHP).eTuerbandFrei(0)
                            b = SSKhp(SSKhpv(BS1prs(iRue).stdptr).iPtrHP).eTuerbandFrei(1)
                        End If
                        sValues(2) = SSKhp(SSKhpv(BS1prs(iRue).stdptr).iPtrHP).sTiefenfeld(BS1prs(iRue).yIdxFaKz(2) - 1)
                        sValues(4) = SSKhp(SSKhpv(BS1prs(iRue).stdptr).iPtrHP).sMaterialfeld(BS1prs(iRue).yIdxFaKz(2) - 1)
                    End If
                End If
            Else
                'keine Rueckschlagkante, Gewicht ueber Blendrahmen
                iFeldSeite = Nachfolgerflg(piSnr, 4, BS1felds, False)
                If BSurfelds(BS1felds(iFeldSeite).snr).snr > 1000 Then   'Prüfen ob Profil ueber feldgr.
                    iRsueNach = BSurfelds(BS1felds(iFeldSeite).snr).snr - 1000
                End If
                iFeldSeite = Vorgaengerflg(piSnr, 4, BS1felds)
                If BSurfelds(BS1felds(iFeldSeite).snr).snr > 1000 Then   'Prüfen ob Profil ueber feldgr.
                    iRsueVorg = -(BSurfelds(BS1felds(iFeldSeite).snr).snr - 1000)
                End If
                iUEh = BSurfelds(BS1felds(piSnr).snr).snr
                For i = 1 To BS1z.bnbld
                    If BS1bnbld(i).unr = iUEh Then
                        iRue = BS1bnbld(i).pfnr
                        If iRue = iRsueNach OrElse iRue = iRsueVorg Then
                            iUEh = BS1bnbld(i).bnrn
                            Exit For
                        End If
                    End If
                Next i

                eTuerband = SSKhp(SSKhpv(BS1bld(iUEh).stdptr).iPtrHP).eTuerband(0)
                eFlgVersatz = SSKhp(SSKhpv(BS1bld(iUEh).stdptr).iPtrHP).eFlgVersatz(0)
                r = SSKhp(SSKhpv(BS1bld(iUEh).stdptr).iPtrHP).eTuerbandFrei(0)
                b = SSKhp(SSKhpv(BS1bld(iUEh).stdptr).iPtrHP).eTuerbandFrei(1)
                sValues(2) = SSKhp(SSKhpv(BS1bld(iUEh).stdptr).iPtrHP).sTiefenfeld(0)
                sValues(4) = SSKhp(SSKhpv(BS1bld(iUEh).stdptr).iPtrHP).sMaterialfeld(0)
            End If
        End If

        ' Each number becomes text and any comma is replaced by a point, so a value written as
        ' 12,5 under a comma culture is sent as 12.5.
        sValues(1) = GnP.ToString
        sValues(1) = Replace(sValues(1), ",", ".")

        ' Tx = eTuerband - Bz and gFr = Tx + GnP: eTuerband 20, Bz 8 and GnP 5 give 12 and 17.
        Tx = eTuerband - Bz
        sValues(0) = Tx.ToString
        sValues(0) = Replace(sValues(0), ",", ".")

        gFr = Tx + GnP
        sValues(6) = gFr.ToString
        sValues(6) = Replace(sValues(6), ",", ".")

        ' d is the sash profile's eFlgAufdeck minus the frame part's eFlgVersatz.
        d = SSKhp(SSKhpv(BS1felds(piSnr).stdptr).iPtrHP).eFlgAufdeck - eFlgVersatz
        sValues(7) = d.ToString
        sValues(7) = Replace(sValues(7), ",", ".")

        sValues(10) = Fr.ToString
        sValues(10) = Replace(sValues(10), ",", ".")

        sValues(11) = Gz.ToString
        sValues(11) = Replace(sValues(11), ",", ".")

        sValues(12) = r.ToString
        sValues(12) = Replace(sValues(12), ",", ".")

        sValues(13) = b.ToString
        sValues(13) = Replace(sValues(13), ",", ".")

        sfalzwert = 0
        ' sfalzwert is the eBiFalz of the first fold entry of the insert found for iBr, or else of
        ' the profile frame or blind frame chosen as above; here yIdxFaKz indexes iPtrFalzKz
        ' directly, without - 1.
        If iBr > 5000 Then
            sfalzwert = SSKhpfakz(SSKhp(SSKhpv(BS1einl(iBr - 5000).stdptr).iPtrHP).iPtrFalzKz(1)).eBiFalz
        Else
            If BSurfelds(BS1felds(piSnr).snr).snr > 1000 Then   'Prüfen ob Profil ueber feldgr. ev ueber bnbld suchen
                iRue = BSurfelds(BS1felds(piSnr).snr).snr - 1000
                t1 = ALLG_LinksOben(CStr(BS1felds(piSnr).kurs), BS1felds(piSnr).aussen, 0, False)
                If BS1prs(iRue).stdptr > 5000 Then
                    ALLG_PRS_KUNST_SystemStdPtrLR(iRue, BS1z, BS1pfueb, BS1pfteil, iIndex, 0, 0, 0)
                    If t1 Then
                        sfalzwert = SSKhpfakz(SSKhp(SSKhpv(iIndex(1)).iPtrHP).iPtrFalzKz(1)).eBiFalz
                    Else
                        sfalzwert = SSKhpfakz(SSKhp(SSKhpv(iIndex(2)).iPtrHP).iPtrFalzKz(1)).eBiFalz
                    End If
                Else
                    If t1 Then    'wenn die schraegflg auf der bandseite steht dann aendern
                        sfalzwert = SSKhpfakz(SSKhp(SSKhpv(BS1prs(iRue).stdptr).iPtrHP).iPtrFalzKz(BS1prs(iRue).yIdxFaKz(1))).eBiFalz
                    Else
                        sfalzwert = SSKhpfakz(SSKhp(SSKhpv(BS1prs(iRue).stdptr).iPtrHP).iPtrFalzKz(BS1prs(iRue).yIdxFaKz(2))).eBiFalz
                    End If
                End If
            Else
                'keine Rueckschlagkante, Gewicht ueber Blendrahmen
                iFeldSeite = Nachfolgerflg(piSnr, 4, BS1felds, False)
                If BSurfelds(BS1felds(iFeldSeite).snr).snr > 1000 Then   'Prüfen ob Profil ueber feldgr.
                    iRsueNach = BSurfelds(BS1felds(iFeldSeite).snr).snr - 1000
                End If
                iFeldSeite = Vorgaengerflg(piSnr, 4, BS1felds)
                If BSurfelds(BS1felds(iFeldSeite).snr).snr > 1000 Then   'Prüfen ob Profil ueber feldgr.
                    iRsueVorg = -(BSurfelds(BS1felds(iFeldSeite).snr).snr - 1000)
                End If
                iUEh = BSurfelds(BS1felds(piSnr).snr).snr
                For i = 1 To BS1z.bnbld
                    If BS1bnbld(i).unr = iUEh Then
                        iRue = BS1bnbld(i).pfnr
                        If iRue = iRsueNach Or iRue = iRsueVorg Then
                            iUEh = BS1bnbld(i).bnrn
                            Exit For
                        End If
                    End If
                Next i

                sfalzwert = SSKhpfakz(SSKhp(SSKhpv(BS1bld(iUEh).stdptr).iPtrHP).iPtrFalzKz(1)).eBiFalz
            End If
        End If

        'gefalzter einliegender Fluegel
        eSchatten = erf110z.STDK_SchattenNut_EinstandFluegel(piSnr, t2)
        ' STDK_SchattenNut_EinstandFluegel returns eSchatten and sets t2; with t2 True entry 14 is
        ' 0, otherwise sfalzwert - eSchatten, e.g. 18 - 4 = 14.
        If t2 = True Then
            aFr = 0
        Else
            aFr = sfalzwert - eSchatten
        End If

        sValues(14) = aFr.ToString
        sValues(14) = Replace(sValues(14), ",", ".")

        For i = 0 To 14 Step 1
            Dim oFittingParPnKey As New FittingAutoParPNKeyIn(gsBeschlagAutoParameter(i))
            Dim oLists As New List(Of FittingAutoParValueIn)
            ' Entries 2 to 5 get the key value "{Values}" and a list from splitting their text at
            ' "|": "A|B" gives two values, empty text none. All other entries carry their text as
            ' value with an empty list.
            If i > 1 AndAlso i < 6 Then
                sKeyValue = "{Values}"
                If sValues(i) <> "" Then
                    var_i = Split(sValues(i), "|")
                    var_j = UBound(var_i)
                    wo = 0
                    Do While wo <= var_j
                        Dim oFittingParValue As New FittingAutoParValueIn(var_i(wo))
                        oLists.Add(oFittingParValue)
                        wo = wo + 1
                    Loop
                End If
            Else
                sKeyValue = sValues(i)
            End If
            Dim oFittingParIn As New FittingAutoParIn(oFittingParPnKey, sKeyValue, oLists.ToArray)
            oListe.Add(oFittingParIn)
        Next
        '-----------------------------------------------------------------------------------------------------------------------
        MBBS_KBI_Fluegel_TuerbandParameter = oListe.ToArray
        csFehlerzeile = alterror
    End Function

    ''' <summary>
    ''' For each side next to a Stulp in sashes with hz bit 1 or 2, stores eBesFalzluft as the gap
    ''' between its beschax or beschay and that of a matching side in the partner sash.
    ''' </summary>
    Public Sub MBBS_Beschlagsfalz_LuftbeiStulp()
        'Zweck:             Beschlagsfalz an belüfteten Stulpseiten in Rahmenfeldern
        Dim alterror As Integer = csFehlerzeile
        Dim iFeldSeite, bVssFlgNr, i, iFlgNr, iSeiteObf As Short
        Dim bIstoSeitTmp As Boolean
        csFehlerzeile = 6014084
        '##################################################################################################################
        For bVssFlgNr = 1 To BSz.feldueb
            If (Asc_C(BSfeldueb(bVssFlgNr).hz) And 3) > 0 Then
                iFeldSeite = BSfeldueb(bVssFlgNr).fptr(1)
                i = iFeldSeite
                ' A start side with kz bit 4 is skipped by moving to its successor, which also
                ' becomes the stop side of the ring walk.
                If (Asc_C(BS1felds(i).kz) And 4) = 4 Then     '--> Sonderfall feldgruppe--->
                    'feldgruppenerkennung
                    i = Nachfolgerflg(i, 4, BS1felds, False)
                    iFeldSeite = i
                End If

                Do
                    ' Only sides whose BSurfelds kz has bit 128 are handled. Kurs 1 or 3 take the
                    ' partner from fflg(1) and look for its l5 or l7 side; other kurs take fflg(2)
                    ' and look for its l1 or l3 side.
                    If (Asc_C(BSurfelds(BS1felds(i).snr).kz) And 128) > 0 Then
                        'linke oder obere Seite am Stulp
                        If InStr("13", CStr(BS1felds(i).kurs)) > 0 Then
                            iFlgNr = Asc_C(BSfeldueb(bVssFlgNr).fflg(1))
                            bIstoSeitTmp = False
                        Else
                            iFlgNr = Asc_C(BSfeldueb(bVssFlgNr).fflg(2))
                            bIstoSeitTmp = True
                        End If
                        iSeiteObf = MBBS_Beschlagsfalz_LuftbeiStulp_FolgeseiteStulp(bIstoSeitTmp, iFlgNr)
                        If InStr("15", CStr(BS1felds(i).kurs)) > 0 Then
                            ' Kurs 1 or 5 compare x values, the others y values, as an absolute
                            ' difference: 100 and 112 give 12.
                            BS1felds(i).eBesFalzluft = Math.Abs(BS1felds(i).beschax - BS1felds(iSeiteObf).beschax)
                        Else
                            BS1felds(i).eBesFalzluft = Math.Abs(BS1felds(i).beschay - BS1felds(iSeiteObf).beschay)
                        End If
                    End If
                    i = Nachfolgerflg(i, 4, BS1felds, False)
                Loop While i <> iFeldSeite
            End If
        Next bVssFlgNr
        csFehlerzeile = alterror
    End Sub
    ''' <summary>
    ''' Searches the side ring of sash piFlgNr for the first side with BSurfelds kz bit 128 and typ
    ''' plus kurs equal to the wanted code; returns 0 when the sash has no ring or no side matches.
    ''' </summary>
    Public Function MBBS_Beschlagsfalz_LuftbeiStulp_FolgeseiteStulp(ByVal pbSucheRechtsUnten As Boolean, ByVal piFlgNr As Short) As Short
        'Zweck: Funkt, um Koordinaten der Feldseite zu finden, bis zu der ein Fälz am obfallenden Rahmen
        '        in Verschlussflg gesucht und aufgeworfen werden soll
        Dim alterror As Integer = csFehlerzeile
        Dim i, j As Short
        Dim sFolgeseitenTyp As String = String.Empty
        csFehlerzeile = 6014086
        ' The wanted code depends on hz bit 4 of the partner sash: l3 or l7 when set, l1 or l5
        ' when clear, the first of each pair when pbSucheRechtsUnten is True.
        If (Asc_C(BSfeldueb(piFlgNr).hz) And 4) > 0 Then 'tochterzarge
            If pbSucheRechtsUnten Then
                sFolgeseitenTyp = "l3"
            Else
                sFolgeseitenTyp = "l7"
            End If
        Else
            If pbSucheRechtsUnten Then
                sFolgeseitenTyp = "l1"
            Else
                sFolgeseitenTyp = "l5"
            End If
        End If
        j = BSfeldueb(piFlgNr).fptr(1) 'kein abbruch, wenn keine angeschlagene Gegenseite
        If j > 0 Then
            i = j
            If (Asc_C(BS1felds(i).kz) And 4) = 4 Then
                i = Nachfolgerflg(i, 4, BS1felds, False)
                j = i
            End If
            Do
                If (Asc_C(BSurfelds(BS1felds(i).snr).kz) And 128) > 0 AndAlso CStr(BS1felds(i).typ) & CStr(BS1felds(i).kurs) = sFolgeseitenTyp Then
                    MBBS_Beschlagsfalz_LuftbeiStulp_FolgeseiteStulp = i
                    Exit Do
                End If
                i = Nachfolgerflg(i, 4, BS1felds, False)
            Loop While i <> j
        End If
        csFehlerzeile = alterror
    End Function

    ''' <summary>
    ''' Pivot position of sash piFlgNr measured from the start of region "B": a fraction or absolute
    ''' value from sPivotmass is applied along the width (piInfo bit 4) or height of region "A".
    ''' </summary>
    Public Function MBBS_KBI_PivotPos(ByVal piFlgNr As Short, ByVal piInfo As Short) As Double
        'Zweck      Berechnung von Pivotpos je nach pivotmass und flg-koord
        Dim alterror As Integer
        Dim iGanzeZ, iZaehler, iKordUFlg1 As Short
        Dim eHoe, eKoord_FlgPi As Single
        Dim sTeil As String = String.Empty
        Dim ptkInn, ptkAussInn As New echtkoord

        alterror = csFehlerzeile
        csFehlerzeile = 6014088

        MBBS_KBI_PivotPos = 0

        'Koordinatenbereich ermitteln
        GRZ_feld(BSfeldueb(piFlgNr).fptr(1), ptkInn, BS1felds, "A", "", 0, 0, 0, False)
        GRZ_feld(BSfeldueb(piFlgNr).fptr(1), ptkAussInn, BS1felds, "B", "", 0, 0, 0, False)

        If (piInfo And 4) > 0 Then
            eHoe = ptkInn.ex - ptkInn.ax
        Else
            eHoe = ptkInn.ey - ptkInn.ay
        End If

        sTeil = BSfeldupd(piFlgNr).sPivotmass.Value
        ' A blank sPivotmass defaults to "1/2", the middle of the size.
        If Trim(sTeil) = "" Then      'Normalfall
            sTeil = "1/2"
        End If

        iKordUFlg1 = InStr(sTeil, "/")
        ' With a slash the text is numerator/denominator: "1/3" with size 900 gives 300, and with
        ' ptkInn.ay 50 and ptkAussInn.ay 20 the result is 50 + 300 - 20 = 330. Without one the
        ' text is an absolute offset, so "450" gives inner start + 450 - outer start.
        If iKordUFlg1 > 0 Then
            iGanzeZ = StringTools.Val(Mid(sTeil, iKordUFlg1 + 1))
            iZaehler = StringTools.Val(Left(sTeil, iKordUFlg1 - 1))
            eKoord_FlgPi = eHoe * iZaehler / iGanzeZ
            If (piInfo And 4) > 0 Then
                MBBS_KBI_PivotPos = ptkInn.ax + eKoord_FlgPi - ptkAussInn.ax
            Else
                MBBS_KBI_PivotPos = ptkInn.ay + eKoord_FlgPi - ptkAussInn.ay
            End If
        Else
            eKoord_FlgPi = StringTools.Val(sTeil)
            If (piInfo And 4) > 0 Then
                MBBS_KBI_PivotPos = ptkInn.ax + eKoord_FlgPi - ptkAussInn.ax
            Else
                MBBS_KBI_PivotPos = ptkInn.ay + eKoord_FlgPi - ptkAussInn.ay
            End If
        End If

        csFehlerzeile = alterror
    End Function

    ''' <summary>
    ''' Builds two fitting parameters for element piElemNr: width and height of its blind-frame
    ''' region "A", keyed by gsBeschlagAutoParameter(15) and (16), with point decimal and no value
    ''' lists.
    ''' </summary>
    Public Function MBBS_KBI_Fluegel_ElementBrHoe(ByVal piElemNr As Integer) As FittingAutoParIn()
        'Zweck: liefert eine Liste mit Beschlagsparameter für die Elementbreite und Elementhöhe
        Dim alterror As Integer = csFehlerzeile
        csFehlerzeile = 6014090
        Dim iBr As Short
        Dim Bre, Hoe As Double
        Dim sValue As String = String.Empty
        Dim sValues(2) As String
        Initialize(sValues, String.Empty)
        Dim ptElKoord As New echtkoord
        Dim oListe As New List(Of FittingAutoParIn)

        With BS1bldueb(piElemNr)
            GRZ_blendrahmen(.ptr, ptElKoord, BS1bld, "A", String.Empty, 0, 0, 0, False)
        End With

        ' Width and height are plain coordinate differences; sValues(0) stays empty and is not
        ' used.
        Bre = ptElKoord.ex - ptElKoord.ax
        Hoe = ptElKoord.ey - ptElKoord.ay
        sValues(1) = Bre.ToString
        sValues(1) = Replace(sValues(1), ",", ".")
        sValues(2) = Hoe.ToString
        sValues(2) = Replace(sValues(2), ",", ".")

        ' iBr 1 and 2 map to the keys at 15 and 16, right after the 15 keys used by
        ' MBBS_KBI_Fluegel_TuerbandParameter.
        For iBr = 1 To 2 Step 1
            Dim oFittingParPnKey As New FittingAutoParPNKeyIn(gsBeschlagAutoParameter(14 + iBr))
            Dim oLists As New List(Of FittingAutoParValueIn)
            sValue = sValues(iBr)
            Dim oFittingParIn As New FittingAutoParIn(oFittingParPnKey, sValue, oLists.ToArray)
            oListe.Add(oFittingParIn)
        Next
        MBBS_KBI_Fluegel_ElementBrHoe = oListe.ToArray
        csFehlerzeile = alterror
    End Function

#End Region


End Module
