' Collects per-side inset measures for a fill generator and builds a URL string that lists
' selected fill positions. FLLG_FuellungsGenerator_AufsatzWerte walks the ring of division fields
' of one field to find its top, bottom, left and right members. It then writes outer measure,
' deduction and allowance per side into row piIdx of three caller arrays, choosing profile tables
' by the material flags in CSaftmerk. FLLG_FuellungsGenerator_URL_Allg joins authentication and
' job parameters with a bracketed list holding one brace-delimited entry per checked item, and can
' append the URL with its keys masked to a log file. The two Subs save csFehlerzeile on entry, set
' their own value and restore it on a normal return; FLLG_UrlWert percent-encodes free text for
' the URL.
Imports Telbetra.Construction.Configuration
Imports Telbetra.Construction.Data.BusinessRules
Imports Telbetra.Construction.Types

Partial Module erf706

    ''' <summary>
    ''' Übernimmt die Aufsatzwerte
    ''' </summary>
    ''' <param name="piIdx">Index des Datensatzes</param>
    ''' <param name="piFeldNr">Feldnummer</param>
    ''' <param name="peAussen">Aussenmaß</param>
    ''' <param name="peAbzug">Abzug</param>
    ''' <param name="peZugabe">Zugabe</param>
    Public Sub FLLG_FuellungsGenerator_AufsatzWerte(ByVal piIdx As Short, ByVal piFeldNr As Short, ByRef peAussen(,) As Single, ByRef peAbzug(,) As Single, ByRef peZugabe(,) As Single)
        ' The caller's csFehlerzeile is kept here and written back at the end, so the value this
        ' method sets while running does not leak to the caller.
        Dim iSave As Integer
        iSave = csFehlerzeile
        csFehlerzeile = 6186024

        Dim iStr As Short
        Dim iAufsatz As Short
        Dim i As Short
        Dim iIdx As Short
        Dim iIdxSave As Short
        Dim iBldKurs As Short
        Dim iBldIdx As Short
        Dim iPrsNr As Short
        Dim iSnrHast As Short
        Dim iStdPtrPrs As Short
        Dim iStulp As Short
        Dim iFlg(3) As Short

        ' ------------------------------------------------------------------------
        ' Holen der Indexe der Teilungsfelder
        ' ------------------------------------------------------------------------
        Dim bAusfuehrung1 As Boolean
        ' Bit value 64 of the field's hz code chooses the bottom-sill branch below, which fills
        ' only side 3. Without that bit, the through branch fills all four sides.
        bAusfuehrung1 = (Asc_C(BSfeldueb(piFeldNr).hz) And 64) = 64

        ' The walk starts at the first field pointer of the field overview entry. The index picked
        ' here is also the stop marker for the loop below.
        iIdxSave = BSfeldueb(piFeldNr).fptr(1)
        iIdx = iIdxSave

        ' When bit 4 of the start entry's kz is set, the walk starts at its successor instead, and
        ' the stop marker moves with it.
        If (Asc_C(BS1felds(iIdx).kz) And 4) = 4 Then
            iIdx = Nachfolgerflg(iIdx, 4, BS1felds, False)
            iIdxSave = iIdx
        End If

        ' Follows Nachfolgerflg until it returns to iIdxSave, so the successor chain must be
        ' circular. The courses "1", "3", "5" and "7" fill iFlg(0..3) as top, bottom, left and
        ' right. If a course occurs twice, the later entry wins. A missing course leaves its slot
        ' at 0.
        Do
            If BS1felds(iIdx).kurs = "1" Then 'Oben
                iFlg(0) = iIdx
            ElseIf BS1felds(iIdx).kurs = "3" Then 'Unten
                iFlg(1) = iIdx
            ElseIf BS1felds(iIdx).kurs = "5" Then 'links
                iFlg(2) = iIdx
            ElseIf BS1felds(iIdx).kurs = "7" Then 'rechts
                iFlg(3) = iIdx
            End If

            ' Successor lookup with the same arguments as at the start, so the walk uses the same
            ' chain that produced iIdxSave.
            iIdx = Nachfolgerflg(iIdx, 4, BS1felds, False)
        Loop Until iIdx = iIdxSave

        ' ------------------------------------------------------------------------
        For iStr = 0 To 3
            ' Only deduction and allowance are cleared for this row. peAussen keeps the caller's
            ' values for any side not assigned below, which in the sill branch means sides 0 to 2.
            peAbzug(piIdx, iStr) = 0
            peZugabe(piIdx, iStr) = 0
        Next

        'Bei Ausfuehrung mit bodenschwelle
        If bAusfuehrung1 Then
            ' Set only for wood-aluminium and otherwise left at 0. It is the midpoint of the right
            ' member's ax and ex; for example, ax = 100 and ex = 40 gives 70. A BS2bld entry
            ' matches only if 70 lies strictly between its ex and its ax.
            Dim siUnterkanten As Single
            'Von der Seite holen des Material des Abzuges
            If CSaftmerk.material.IsWoodAluminum Then
                siUnterkanten = (BS1felds(iFlg(3)).aussen.ax + BS1felds(iFlg(3)).aussen.ex) / 2
            End If
            ' An snr above 1000 marks a profile number offset by 1000. For example, 1012 gives
            ' index 12 into BS2prs or BS1prs. Lower values index BS1bld directly, as in the else
            ' branch.
            If BSurfelds(BS1felds(iFlg(3)).snr).snr > 1000 Then 'Fall WS/ALU-F
                iBldIdx = BSurfelds(BS1felds(iFlg(3)).snr).snr - 1000
                If CSaftmerk.material.IsWoodAluminum Then
                    ' Bit 4 of the profile's kz selects the frame path. The profile number plus
                    ' 1000 is rebuilt so it can be compared with BS2bld snr values.
                    If (Asc_C(BS2prs(iBldIdx).kz) And 4) = 4 Then 'Wenn es eine Zarge ist
                        iSnrHast = iBldIdx + 1000

                        'Holzflügel anschauen
                        For iIdx = 1 To BS2z.bld
                            ' The first BS2bld entry that is not "F", has course "7", carries the
                            ' same snr and spans siUnterkanten sets side 3 and ends the search. If
                            ' no entry matches, side 3 keeps deduction 0 and the caller's outer
                            ' value.
                            If BS2bld(iIdx).fz <> "F" And _
                                BS2bld(iIdx).kurs = "7" Then
                                If iSnrHast = BS2bld(iIdx).snr Then
                                    If siUnterkanten > BS2bld(iIdx).aussen.ex And siUnterkanten < BS2bld(iIdx).aussen.ax Then
                                        ' The deduction is read in two steps: SSKhpv at the
                                        ' entry's stdptr gives iPtrHP, which then indexes SSKhp.
                                        peAbzug(piIdx, 3) = SSKhp(SSKhpv(BS2bld(iIdx).stdptr).iPtrHP).eAbzugBldrUnten
                                        peAussen(piIdx, 3) = BS2bld(iIdx).aussen.ay
                                        Exit For
                                    End If
                                End If
                            End If
                        Next
                    Else
                        'Profil ausgewählt ?
                        If BS2prs(iBldIdx).stdptr > 5000 Then
                            'Paffile finden um den Paffileabzug zu holen
                            For i = 1 To BS2z.pfu
                                ' The first overview entry pointing to this profile is used, and
                                ' the deduction comes from its last part at tptr + anzt - 1. For
                                ' example, tptr = 20 and anzt = 3 read part 22.
                                If BS2pfueb(i).pnr = iBldIdx Then
                                    peAbzug(piIdx, 3) = SSKhp(SSKhpv(BS2pfteil(BS2pfueb(i).tptr + BS2pfueb(i).anzt - 1).stdptr).iPtrHP).eAbzugBldrUnten
                                    ' The outer value is the profile centre minus half its width.
                                    ' For example, ay = 500 and breite = 60 give 470.
                                    peAussen(piIdx, 3) = BS2prs(iBldIdx).koord.ay - BS2prs(iBldIdx).breite / 2
                                    Exit For
                                End If
                            Next
                        Else
                            ' With stdptr at or below 5000, the profile's own stdptr leads
                            ' straight into the SSKhpv/SSKhp lookup.
                            peAbzug(piIdx, 3) = SSKhp(SSKhpv(BS2prs(iBldIdx).stdptr).iPtrHP).eAbzugBldrUnten
                            peAussen(piIdx, 3) = BS2prs(iBldIdx).koord.ay - BS2prs(iBldIdx).breite / 2
                        End If
                    End If
                Else
                    'Profil ausgewählt ?
                    If BS1prs(iBldIdx).stdptr > 5000 Then
                        'Pafile finden um den Paffileabzug zu holen
                        For i = 1 To BS1z.pfu
                            If BS1pfueb(i).pnr = iBldIdx Then
                                ' For pure wood, the deduction comes from SSHbldq by the part's
                                ' stdptr. Other materials use the SSKhp chain.
                                If CSaftmerk.material.IsWood Then
                                    peAbzug(piIdx, 3) = SSHbldq(BS1pfteil(BS1pfueb(i).tptr + BS1pfueb(i).anzt - 1).stdptr).eAbzugFG
                                Else
                                    peAbzug(piIdx, 3) = SSKhp(SSKhpv(BS1pfteil(BS1pfueb(i).tptr + BS1pfueb(i).anzt - 1).stdptr).iPtrHP).eAbzugBldrUnten
                                End If
                                peAussen(piIdx, 3) = BS1prs(iBldIdx).koord.ay - BS1prs(iBldIdx).breite / 2
                                Exit For
                            End If
                        Next
                    Else
                        'T666 Wenn Holzflügel, dann Abzug über Tabelle SSHbldq holen
                        If CSaftmerk.material.IsWood Then
                            ' Wood reads SSHbldq only when stdptr is below 1000. Otherwise the
                            ' deduction stays 0, while the outer value below is still set.
                            If BS1prs(iBldIdx).stdptr < 1000 Then
                                peAbzug(piIdx, 3) = SSHbldq(BS1prs(iBldIdx).stdptr).eAbzugFG
                            End If
                        Else
                            peAbzug(piIdx, 3) = SSKhp(SSKhpv(BS1prs(iBldIdx).stdptr).iPtrHP).eAbzugBldrUnten
                        End If
                        peAussen(piIdx, 3) = BS1prs(iBldIdx).koord.ay - BS1prs(iBldIdx).breite / 2
                    End If
                End If
            Else 'Fall WS-Flügel
                ' Here the BSurfelds snr is an index into BS1bld. That entry's own snr then
                ' decides between the profile path (above 1000) and the wood wing path.
                iBldIdx = BSurfelds(BS1felds(iFlg(3)).snr).snr
                If BS1bld(iBldIdx).snr > 1000 Then
                    If CSaftmerk.material.IsWoodAluminum Then
                        'Pruefen ob Detail eine Zarge
                        iPrsNr = BS1bld(iBldIdx).snr - 1000
                        ' Same frame and profile handling as the first branch, with iPrsNr taken
                        ' from the BS1bld entry instead of the field.
                        If (Asc_C(BS2prs(iPrsNr).kz) And 4) = 4 Then 'Wenn es eine Zarge ist
                            iSnrHast = iPrsNr + 1000

                            'Holzflügel anschauen
                            For iIdx = 1 To BS2z.bld
                                If BS2bld(iIdx).fz <> "F" And _
                                    BS2bld(iIdx).kurs = "7" Then
                                    If iSnrHast = BS2bld(iIdx).snr Then
                                        If siUnterkanten > BS2bld(iIdx).aussen.ex And siUnterkanten < BS2bld(iIdx).aussen.ax Then
                                            peAbzug(piIdx, 3) = SSKhp(SSKhpv(BS2bld(iIdx).stdptr).iPtrHP).eAbzugBldrUnten
                                            peAussen(piIdx, 3) = BS2bld(iIdx).aussen.ay
                                            Exit For
                                        End If
                                    End If
                                End If
                            Next
                        Else
                            'Profil ausgewählt ?
                            If BS2prs(iPrsNr).stdptr > 5000 Then
                                'Paffile finden um den Paffileabzug zu holen
                                For i = 1 To BS2z.pfu
                                    If BS2pfueb(i).pnr = iPrsNr Then
                                        peAbzug(piIdx, 3) = SSKhp(SSKhpv(BS2pfteil(BS2pfueb(i).tptr + BS2pfueb(i).anzt - 1).stdptr).iPtrHP).eAbzugBldrUnten
                                        peAussen(piIdx, 3) = BS2prs(iPrsNr).koord.ay - BS2prs(iPrsNr).breite / 2
                                        Exit For
                                    End If
                                Next
                            Else
                                peAbzug(piIdx, 3) = SSKhp(SSKhpv(BS2prs(iPrsNr).stdptr).iPtrHP).eAbzugBldrUnten
                                peAussen(piIdx, 3) = BS2prs(iPrsNr).koord.ay - BS2prs(iPrsNr).breite / 2
                            End If
                        End If
                    Else
                        ' Outside wood-aluminium, the BS1bld entry's own stdptr and aussen.ay are
                        ' used, not the profile it points to.
                        If CSaftmerk.material.IsWood Then
                            peAbzug(piIdx, 3) = SSHbldq(BS1bld(iBldIdx).stdptr).eAbzugFG
                        Else
                            peAbzug(piIdx, 3) = SSKhp(SSKhpv(BS1bld(iBldIdx).stdptr).iPtrHP).eAbzugBldrUnten
                        End If
                        peAussen(piIdx, 3) = BS1bld(iBldIdx).aussen.ay
                    End If
                Else 'Fall Holz-Flügel
                    If CSaftmerk.material.IsWoodAluminum Then
                        ' The wing's snr is compared unchanged, without the 1000 offset used on
                        ' the frame paths.
                        iSnrHast = BS1bld(iBldIdx).snr
                        'Holzflügel anschauen
                        For iIdx = 1 To BS2z.bld
                            If BS2bld(iIdx).fz <> "F" And _
                                BS2bld(iIdx).kurs = "7" Then
                                If iSnrHast = BS2bld(iIdx).snr Then
                                    If siUnterkanten > BS2bld(iIdx).aussen.ex And siUnterkanten < BS2bld(iIdx).aussen.ax Then
                                        peAbzug(piIdx, 3) = SSKhp(SSKhpv(BS2bld(iIdx).stdptr).iPtrHP).eAbzugBldrUnten
                                        peAussen(piIdx, 3) = BS2bld(iIdx).aussen.ay
                                        Exit For
                                    End If
                                End If
                            End If
                        Next
                    Else
                        If CSaftmerk.material.IsWood Then
                            ' The outer value comes from the wing's aussen.ay, not from a profile
                            ' centre minus half its width.
                            peAbzug(piIdx, 3) = SSHbldq(BS1bld(iBldIdx).stdptr).eAbzugFG
                        Else
                            peAbzug(piIdx, 3) = SSKhp(SSKhpv(BS1bld(iBldIdx).stdptr).iPtrHP).eAbzugBldrUnten
                        End If
                        peAussen(piIdx, 3) = BS1bld(iBldIdx).aussen.ay
                    End If
                End If
            End If
        Else
            'Bei Ausfuehrung durchgehend
            For iStr = 0 To 3
                ' Reset for each side. Side 1 keeps column 0 and side 3 always uses column 1 of
                ' the FG tables.
                Dim iStulpAnzeige As Short = 0
                Dim bDoorAufsatz As Boolean = False

                Select Case iStr
                    Case 0, 2
                        ' Sides 0 and 2 take their outer value from aussen.ax, and sides 1 and 3
                        ' from aussen.ay.
                        bDoorAufsatz = True
                        If (Asc_C(BSfeldueb(piFeldNr).hz) And 3) > 0 Then
                            ' Only when hz bit 1 or 2 is set is the stulp result looked up for
                            ' this side's snr.
                            iStulpAnzeige = ALLG_StulpAufgang(piFeldNr, BSfeldueb(piFeldNr).iStulpfolge, BS1felds(iFlg(iStr)).snr)
                            ' Parsed as a nested If: 2 becomes 3, 1 becomes 2, and any other
                            ' result is used unchanged as the column.
                            If iStulpAnzeige = 2 Then iStulpAnzeige = 3 Else If iStulpAnzeige = 1 Then iStulpAnzeige = 2
                        End If
                    Case 3
                        iStulpAnzeige = 1
                End Select
                If CSaftmerk.material.IsWoodAluminum Then
                    ' The iFlg indices found in BS1felds are reused to read BS2felds, so both
                    ' arrays must share the same index layout.
                    peAbzug(piIdx, iStr) = SSKhp(SSKhpv(BS2felds(iFlg(iStr)).stdptr).iPtrHP).eAbzugAussenFG(iStulpAnzeige)
                    peZugabe(piIdx, iStr) = SSKhp(SSKhpv(BS2felds(iFlg(iStr)).stdptr).iPtrHP).eZugabeInnenFG(iStulpAnzeige)
                    If bDoorAufsatz Then
                        peAussen(piIdx, iStr) = BS2felds(iFlg(iStr)).aussen.ax
                    Else
                        peAussen(piIdx, iStr) = BS2felds(iFlg(iStr)).aussen.ay
                    End If
                Else
                    If CSaftmerk.material.IsWood Then
                        ' Wood reads SSHflgq directly by stdptr. The plastic and other paths go
                        ' through SSKhpv to SSKhp.
                        peAbzug(piIdx, iStr) = SSHflgq(BS1felds(iFlg(iStr)).stdptr).eAbzugAussenFG(iStulpAnzeige)
                        peZugabe(piIdx, iStr) = SSHflgq(BS1felds(iFlg(iStr)).stdptr).eZugabeInnenFG(iStulpAnzeige)
                    Else
                        peAbzug(piIdx, iStr) = SSKhp(SSKhpv(BS1felds(iFlg(iStr)).stdptr).iPtrHP).eAbzugAussenFG(iStulpAnzeige)
                        peZugabe(piIdx, iStr) = SSKhp(SSKhpv(BS1felds(iFlg(iStr)).stdptr).iPtrHP).eZugabeInnenFG(iStulpAnzeige)
                    End If
                    If bDoorAufsatz Then
                        peAussen(piIdx, iStr) = BS1felds(iFlg(iStr)).aussen.ax
                    Else
                        peAussen(piIdx, iStr) = BS1felds(iFlg(iStr)).aussen.ay
                    End If
                End If
            Next
        End If
    ' Restored only on this normal exit; there is no handler around the body.
    csFehlerzeile = iSave
    End Sub

    ''' <summary>
    ''' Returns the assembled URL in psUrl and a freshly generated session key in psSessionKey.
    ''' Items in ptBearb from 1 to piAnz that have bChecked set each add one entry, and ptKoord rows
    ''' use the same index.
    ''' </summary>
    Public Sub FLLG_FuellungsGenerator_URL_Allg(ByVal piIdxKonf As Short,
                                                    ByVal psProduzent As String,
                                                    ByVal psToken As String,
                                                    ByVal psTransKey As String,
                                                    ByRef psSessionKey As String,
                                                    ByVal psModus As String,
                                                    ByVal piAnz As Short,
                                                    ByRef ptBearb() As FuellungsGeneratorBearbeitung,
                                                    ByRef ptKoord(,) As bildkoord,
                                                    ByRef psUrl As String)

        ' Keeps the caller's csFehlerzeile, which is written back before returning.
        Dim iSave As Integer
        iSave = csFehlerzeile
        csFehlerzeile = 6186025

        Dim iZaehler As Short
        Dim ix As Short
        Dim iTmp As Short

        Dim iArrayPosFeld(1) As Short
        Dim iArrayPosFuellung(1) As Short
        Dim iArrayPosFuellungKante(1) As Short

        Dim sModNr As String = ""
        Dim sOeffnungsrichtung As String = ""
        Dim sDIN As String = ""
        Dim psRalLack(1) As String
        Utility.Initialize(psRalLack, String.Empty)
        Dim psRalFolie(1) As String
        Utility.Initialize(psRalFolie, String.Empty)
        Dim sMaterialArt4POS As String = ""
        Dim sTuerTyp As String = ""

        ' Index 0 is used for the outer colours and index 1 for the inner ones below. Row 2 holds
        ' lacquer and row 3 foil, taken from the H table for wood or wood-aluminium and from the K
        ' table otherwise.
        For iZaehler = 0 To 1
            If CSaftmerk.material.IsWoodOrWoodAluminum Then
                psRalLack(iZaehler) = CSaftmerk.sRalTonH(2, iZaehler)
                psRalFolie(iZaehler) = CSaftmerk.sRalTonH(3, iZaehler)
            Else
                psRalLack(iZaehler) = CSaftmerk.sRalTonK(2, iZaehler)
                psRalFolie(iZaehler) = CSaftmerk.sRalTonK(3, iZaehler)
            End If
        Next

        sModNr = "0" 'Modellnummer ist nicht vorhanden

        ' -------------------------
        ' Neue Session erstellen
        ' -------------------------
        psSessionKey = System.Guid.NewGuid.ToString         'Eindeutigen Schlüssel für die Session erzeugen

        ' Only TORVAVIK sets a base address. For any other producer, the parameters are appended to
        ' whatever psUrl already held.
        Select Case UCase(psProduzent)
            ' UCase makes the producer comparison case-insensitive.
            Case "TORVAVIK"
                psUrl = My.Settings.TorvavikConfigurationAddress.ToString

        End Select

        ' Authentifizierung
        psUrl = psUrl &
            "/?token=" & psToken &                                      ' Token                                     (token)
            "&transkey=" & psTransKey &                                 ' EncryptSchlüssel                          (transkey)
            "&session_token=" & psSessionKey                            ' SessionSchlüssel                          (session_token)

        ' Parameterliste
        psUrl = psUrl &
            "&modus=" & psModus                                         ' Modus: link_importpos                     (modus)
        ' Gui Sprachkennzeichen
        psUrl = psUrl &
            "&language_gui=" & gsGuiKey                                 ' Gui Sprachkennzeichen DE/FR/IT            (language_gui)
        ' Sprachkennzeichen
        psUrl = psUrl &
            "&languagedesc=" & gsLangKey                                ' Sprachkennzeichen D/F/I                   (languagedesc)
        ' Kommissionsnummer
        psUrl = psUrl &
            "&kommission=" & FLLG_UrlWert(gtDaten67.sBelegNr)           ' Kommissionsnummer                         (kommission)
        ' Preissichtbarkeit
        psUrl = psUrl &
            "&preisesichtbar=" & MakeString(gtTuerKonfiguratorInfo(piIdxKonf).bPreiseBearbeiten)            ' Preise Sichtbar                           (Preiesichtbar)
        ' Rabattfaktor
        psUrl = psUrl &
            "&rabattfaktor=" & MakeString(gtTuerKonfiguratorInfo(piIdxKonf).dRabattFaktor)                  ' Rabattfaktor                              (rabattfaktor)
        ' Zuschlagsfaktor
        psUrl = psUrl &
            "&zuschlag=" & MakeString(gtTuerKonfiguratorInfo(piIdxKonf).dZuAbschlagFaktor)                  ' Zuschlagsfaktor                           (zuschlag)
        ' Only kommission, sachbearbeiter and posnr go through FLLG_UrlWert. The other values,
        ' including token, transkey and the language keys, are appended as they are.
        psUrl = psUrl &
            "&sachbearbeiter=" & FLLG_UrlWert(CSaftmerk.bearbeiter.Value) ' Sachbearbeiter                          (sachbearbeiter)

        ' Posliste
        psUrl = psUrl & "&modelle=["                                    ' Start für Liste der Positionen (modelle)

        ' Counting starts at 1, so element 0 of ptBearb is not read. Unchecked items add nothing.
        For iZaehler = 1 To piAnz
            If ptBearb(iZaehler).bChecked Then

                ' Bearbeitungswert zusammenbauen
                Select Case ptBearb(iZaehler).iMaterialArt
                    ' Only 1 maps to "ALU"; 0 and any other value give "KU".
                    Case 0
                        sMaterialArt4POS = "KU"
                    Case 1
                        sMaterialArt4POS = "ALU"
                    Case Else
                        sMaterialArt4POS = "KU"
                End Select

                ' The variable is declared outside the loop. An unlisted value keeps the previous
                ' item's text, or "" for the first item. The same holds for the opening direction
                ' below.
                Select Case ptBearb(iZaehler).iTuerTyp
                    Case 0
                        sTuerTyp = "HT"
                    Case 1
                        sTuerTyp = "STL"
                    Case 2
                        sTuerTyp = "STR"
                End Select

                Select Case ptBearb(iZaehler).iOeffnungsRichtung
                    Case 1
                        sOeffnungsrichtung = "Innen"
                    Case 2
                        sOeffnungsrichtung = "Aussen"
                End Select

                ' Reset for each item. The item takes the stop text of its field's fitting only
                ' when bptr is positive.
                sDIN = ""
                If BSfeldupd(ptBearb(iZaehler).iFeldNr).bptr > 0 Then
                    sDIN = BSbeschlag(BSfeldupd(ptBearb(iZaehler).iFeldNr).bptr).sOpStop
                End If

                ' Each checked item opens one brace-delimited entry of name/value pairs built by
                ' the two helper functions. Numbers are written with MakeString.
                psUrl = psUrl & "{"
                'Parameterliste pro Modell
                psUrl = psUrl & AnfuehrungszeichenDoppelpunkt("modellnr") & Anfuehrungszeichen(sModNr) & ","               ' Modellnummer (modellnr)
                psUrl = psUrl & AnfuehrungszeichenDoppelpunkt("materialart_pos") & Anfuehrungszeichen(sMaterialArt4POS) & "," ' Materialart                                    (materialart_pos)
                psUrl = psUrl & AnfuehrungszeichenDoppelpunkt("feldnr") & MakeString(ptBearb(iZaehler).iFeldNr) & "," ' Feldnummer                                      (feldnr)
                psUrl = psUrl & AnfuehrungszeichenDoppelpunkt("konstruktion") & MakeString(ptBearb(iZaehler).iFuellArt) & "," ' 0 = Ganzglas, 1 = Oberglasung, 2 = Unterglasung (konstruktion)
                psUrl = psUrl & AnfuehrungszeichenDoppelpunkt("tuertyp") & Anfuehrungszeichen(sTuerTyp) & ","               ' Bandtuer, Schiebebeschlag (tuertyp)
                psUrl = psUrl & AnfuehrungszeichenDoppelpunkt("blr_farbeinnen") & Anfuehrungszeichen(psRalLack(1)) & ","   ' Lackfarbe innen                                (blr_farbeinnen)
                psUrl = psUrl & AnfuehrungszeichenDoppelpunkt("blr_farbeaussen") & Anfuehrungszeichen(psRalLack(0)) & ","  ' Lackfarbe außen                                (blr_farbeaussen)
                psUrl = psUrl & AnfuehrungszeichenDoppelpunkt("flr_farbeinnen") & Anfuehrungszeichen(psRalFolie(1)) & ","  ' Foliefarbe innen                                (flr_farbeinnen)
                psUrl = psUrl & AnfuehrungszeichenDoppelpunkt("flr_farbeaussen") & Anfuehrungszeichen(psRalFolie(0)) & "," ' Foliefarbe außen                                (flr_farbeaussen)
                ' The position text is percent-encoded before it is passed to the helper.
                psUrl = psUrl & AnfuehrungszeichenDoppelpunkt("posnr") & Anfuehrungszeichen(FLLG_UrlWert(ptBearb(iZaehler).sPos)) & ","  ' Position                                       (posnr)
                psUrl = psUrl & AnfuehrungszeichenDoppelpunkt("oeffnungsrichtung") & Anfuehrungszeichen(sOeffnungsrichtung) & "," ' Oeffnungsrichtung                               (oeffnungsrichtung)
                psUrl = psUrl & AnfuehrungszeichenDoppelpunkt("din") & Anfuehrungszeichen(sDIN) & ","                                                                           ' DIN                                            (din)

                'FFStä#5
                'Füllstärke Min/Max berücksichtigen
                If ptBearb(iZaehler).iFuellArt = 2 Then
                    ' For iFuellArt 2, one computed thickness is sent as both minimum and maximum.
                    ' Other fill types send the field's stored pair iFuellStaerke(0) and (1).
                    iTmp = FLLG_FuellungsstaerkeBeidseitig(ptBearb(iZaehler).iFeldNr)
                    psUrl = psUrl & AnfuehrungszeichenDoppelpunkt("minstaerke") & MakeString(iTmp) & "," & AnfuehrungszeichenDoppelpunkt("maxstaerke") & MakeString(iTmp) & ","  ' Füllungsstärke Min/Max
                Else
                    psUrl = psUrl & AnfuehrungszeichenDoppelpunkt("minstaerke") & MakeString(BSfeldueb(ptBearb(iZaehler).iFeldNr).iFuellStaerke(0)) & "," & AnfuehrungszeichenDoppelpunkt("maxstaerke") & MakeString(BSfeldueb(ptBearb(iZaehler).iFeldNr).iFuellStaerke(1)) & ","  ' Füllungsstärke Min/Max
                End If

                'Fllg einsetzen
                iArrayPosFuellungKante(0) = 0  'innen
                ' The fill edge uses column 0 for both inner and outer coordinates.
                iArrayPosFuellungKante(1) = 0  'aussen

                iArrayPosFeld(0) = 1
                ' The wing uses column 1 for inner and column 2 for outer coordinates.
                iArrayPosFeld(1) = 2

                'Füllung einsetzen
                Select Case ptBearb(iZaehler).iFuellArt
                    ' The fill columns depend on iFuellArt: 0 gives 0/0, 1 gives 0/2, 2 gives 1/2.
                    ' Any other value keeps the previous item's columns, since the array lives
                    ' outside the loop.
                    Case 0      'Ganzglas
                        iArrayPosFuellung(0) = 0  'innen
                        iArrayPosFuellung(1) = 0  'aussen
                    Case 1      'Oberglasung
                        iArrayPosFuellung(0) = 0              'innen
                        iArrayPosFuellung(1) = 2   'aussen
                    Case 2      'Unterglasung
                        iArrayPosFuellung(0) = 1  'innen
                        iArrayPosFuellung(1) = 2   'aussen
                End Select

                '-----------------------------------------------------------------
                'Koordinaten anzeigen
                '-----------------------------------------------------------------

                'Flügel
                psUrl = psUrl & AnfuehrungszeichenDoppelpunkt("flm_i_x1") & MakeString(ptKoord(iZaehler, iArrayPosFeld(0)).ax) & ","  'X1
                ' Each coordinate group writes ax, ay, ex and ey of the chosen ptKoord column as
                ' x1, y1, x2 and y2.
                psUrl = psUrl & AnfuehrungszeichenDoppelpunkt("flm_i_y1") & MakeString(ptKoord(iZaehler, iArrayPosFeld(0)).ay) & ","  'Y1
                psUrl = psUrl & AnfuehrungszeichenDoppelpunkt("flm_i_x2") & MakeString(ptKoord(iZaehler, iArrayPosFeld(0)).ex) & ","  'X2
                psUrl = psUrl & AnfuehrungszeichenDoppelpunkt("flm_i_y2") & MakeString(ptKoord(iZaehler, iArrayPosFeld(0)).ey) & ","  'Y2

                psUrl = psUrl & AnfuehrungszeichenDoppelpunkt("flm_a_x1") & MakeString(ptKoord(iZaehler, iArrayPosFeld(1)).ax) & ","  'X1
                psUrl = psUrl & AnfuehrungszeichenDoppelpunkt("flm_a_y1") & MakeString(ptKoord(iZaehler, iArrayPosFeld(1)).ay) & ","  'Y1
                psUrl = psUrl & AnfuehrungszeichenDoppelpunkt("flm_a_x2") & MakeString(ptKoord(iZaehler, iArrayPosFeld(1)).ex) & ","  'X2
                psUrl = psUrl & AnfuehrungszeichenDoppelpunkt("flm_a_y2") & MakeString(ptKoord(iZaehler, iArrayPosFeld(1)).ey) & ","  'Y2

                'Füllung
                psUrl = psUrl & AnfuehrungszeichenDoppelpunkt("fm_i_x1") & MakeString(ptKoord(iZaehler, iArrayPosFuellung(0)).ax) & ","  'X1
                psUrl = psUrl & AnfuehrungszeichenDoppelpunkt("fm_i_y1") & MakeString(ptKoord(iZaehler, iArrayPosFuellung(0)).ay) & ","  'Y1
                psUrl = psUrl & AnfuehrungszeichenDoppelpunkt("fm_i_x2") & MakeString(ptKoord(iZaehler, iArrayPosFuellung(0)).ex) & ","  'X2
                psUrl = psUrl & AnfuehrungszeichenDoppelpunkt("fm_i_y2") & MakeString(ptKoord(iZaehler, iArrayPosFuellung(0)).ey) & ","  'Y2

                psUrl = psUrl & AnfuehrungszeichenDoppelpunkt("fm_a_x1") & MakeString(ptKoord(iZaehler, iArrayPosFuellung(1)).ax) & ","  'X1
                psUrl = psUrl & AnfuehrungszeichenDoppelpunkt("fm_a_y1") & MakeString(ptKoord(iZaehler, iArrayPosFuellung(1)).ay) & ","  'Y1
                psUrl = psUrl & AnfuehrungszeichenDoppelpunkt("fm_a_x2") & MakeString(ptKoord(iZaehler, iArrayPosFuellung(1)).ex) & ","  'X2
                psUrl = psUrl & AnfuehrungszeichenDoppelpunkt("fm_a_y2") & MakeString(ptKoord(iZaehler, iArrayPosFuellung(1)).ey) & ","  'Y2

                'Füllungskante
                psUrl = psUrl & AnfuehrungszeichenDoppelpunkt("fkm_i_x1") & MakeString(ptKoord(iZaehler, iArrayPosFuellungKante(0)).ax) & ","  'X1
                psUrl = psUrl & AnfuehrungszeichenDoppelpunkt("fkm_i_y1") & MakeString(ptKoord(iZaehler, iArrayPosFuellungKante(0)).ay) & ","  'Y1
                psUrl = psUrl & AnfuehrungszeichenDoppelpunkt("fkm_i_x2") & MakeString(ptKoord(iZaehler, iArrayPosFuellungKante(0)).ex) & ","  'X2
                psUrl = psUrl & AnfuehrungszeichenDoppelpunkt("fkm_i_y2") & MakeString(ptKoord(iZaehler, iArrayPosFuellungKante(0)).ey) & ","  'Y2

                psUrl = psUrl & AnfuehrungszeichenDoppelpunkt("fkm_a_x1") & MakeString(ptKoord(iZaehler, iArrayPosFuellungKante(1)).ax) & ","  'X1
                psUrl = psUrl & AnfuehrungszeichenDoppelpunkt("fkm_a_y1") & MakeString(ptKoord(iZaehler, iArrayPosFuellungKante(1)).ay) & ","  'Y1
                psUrl = psUrl & AnfuehrungszeichenDoppelpunkt("fkm_a_x2") & MakeString(ptKoord(iZaehler, iArrayPosFuellungKante(1)).ex) & ","  'X2
                ' This last pair has no trailing comma, so the entry closes directly with the
                ' brace.
                psUrl = psUrl & AnfuehrungszeichenDoppelpunkt("fkm_a_y2") & MakeString(ptKoord(iZaehler, iArrayPosFuellungKante(1)).ey)

                psUrl = psUrl & "}"
                ' A comma is added only if a later item is also checked. For example, with items 1
                ' and 3 checked and 2 not, item 1 gets a comma after its entry and item 3 does
                ' not.
                For ix = iZaehler + 1 To piAnz
                    If ptBearb(ix).bChecked Then
                        psUrl = psUrl & ","
                        Exit For
                    End If
                Next
            End If
        Next

        'Hier wird das Listen-Endezeichen eingefügt
        psUrl = psUrl & "]"

        'Wenn die Benutzereinstellung dafür aktiv ist:
        'die Url in die Log-Datei des Produzenten speichern
        If gtSchalter.bLoggen Then
            Dim FileName As String
            ' The log is named after the producer, as given, in the current directory.
            FileName = psProduzent + ".log"
            'Schlüssel nicht im Klartext protokollieren
            Dim sLogUrl As String = psUrl
            ' String.Replace throws on an empty search string, hence the checks. Every occurrence
            ' of a key in the URL is masked.
            If Not String.IsNullOrEmpty(psToken) Then sLogUrl = sLogUrl.Replace(psToken, "***")
            If Not String.IsNullOrEmpty(psTransKey) Then sLogUrl = sLogUrl.Replace(psTransKey, "***")
            ' File number 88 is opened in append mode and closed right after one line, so the log
            ' grows by one URL per call.
            FileOpen(88, FileName, OpenMode.Append, OpenAccess.Default, OpenShare.Default, -1)
            Call PrintLine(88, sLogUrl)
            FileClose(88)
        End If

        ' Restored on normal return only.
        csFehlerzeile = iSave
    End Sub

    ''' <summary>
    ''' Kodiert einen Wert für die Verwendung in der Url.
    ''' </summary>
    Private Function FLLG_UrlWert(ByVal oWert As Object) As String
        ' Nothing yields an empty string instead of an exception.
        If oWert Is Nothing Then Return ""
        ' Reserved characters are percent-encoded; for example, "A&B 1" becomes "A%26B%201".
        Return System.Uri.EscapeDataString(oWert.ToString())
    End Function

End Module
