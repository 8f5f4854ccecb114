' Recomputes the corner identifiers of the sides in BSurfelds and carries each rename into
' dependent records, and separately rebuilds the vent list from remark texts.
' VTMF_SetzeNeueIdentifizierung collects the new start and end ids for every side, writes the
' changed ones back and hands the old and new pairs to VTMF_SetzeNeueIdentifizierung_Update. That
' routine rewrites matching field sides, inserts and frame update records of the first data set,
' and of the second data set for wood-aluminium. Vent_Ablauf clears the vent table and walks frame
' elements, frame infills, standard profiles, infill fills and field courses. For each qualifying
' element it takes the remark text between the first and last "@", parses it with
' Vent_ParsenBemerkung, checks references with Vent_Pruefen and calls Vent_Berechnung with a mode
' number per element kind. Every routine saves csFehlerzeile on entry, sets its own marker and
' restores the saved value before it returns.
Imports Telbetra.Construction.Types
Imports Telbetra.Construction.Utility
Imports Telbetra.Construction.Text

Partial Module erf260
    ''' <summary>
    ''' The new corner ids are written into BSurfelds here before the update runs, so later records
    ''' can only be found through the old values kept in the conversion list.
    ''' </summary>
    Public Sub VTMF_SetzeNeueIdentifizierung(ByRef piDummy As Short)

     '###############################################################################################################
     '### Allgemeine Anweisungen
     '###############################################################################################################
        Dim lfehlerzeile As Integer
        ' The caller's marker is kept here and put back at the end, so this routine's marker only
        ' holds while it runs.
        lfehlerzeile = csFehlerzeile
        csFehlerzeile = 6093052

     '###############################################################################################################
     '### Dimensionierung der lokalen Variablen ## Initialisierungen
     '###############################################################################################################
        Dim iUrNr As Short
        Dim iFe As Short
        ' iAnzUpd starts at 0 by the language default and counts the sides whose corner pair
        ' changed.
        Dim iAnzUpd As Short
        ' Both arrays are indexed by side number 1 to BSz.urfseite: sIdNeu1 holds new start-corner
        ' ids and is compared with anfecke, sIdNeu2 holds new end-corner ids and is compared with
        ' endecke.
        Dim sIdNeu1(BSz.urfseite) As String
        Dim sIdNeu2(BSz.urfseite) As String
        Initialize(sIdNeu1, "")
        Initialize(sIdNeu2, "")

        ' Only entries 1 to iAnzUpd are filled; index 0 is never written.
        Dim tUmsetzen(1) As UmsetzenInNeueIdentifizierung
        Initialize(Of UmsetzenInNeueIdentifizierung)(tUmsetzen)

     '###############################################################################################################
     '### Neue Identifizierung ermitteln
     '###############################################################################################################
        For iUrNr = 1 To BSz.urfseite
            ' The start-corner id comes back into the slot of the side named by wptr, not into
            ' slot iUrNr, so one side's start id can be set while another side is processed. All
            ' ids are therefore collected in this loop before any comparison in the next one.
            iFe = BSurfelds(iUrNr).wptr
            MBUF_IdentifizierungSeiteNeu(iUrNr, sIdNeu2(iUrNr), iFe, sIdNeu1(iFe))
        Next iUrNr

     '###############################################################################################################
     '### Identifizierung setzen
     '###############################################################################################################
        For iUrNr = 1 To BSz.urfseite
            ' A side is recorded when either corner differs. For example, an old pair A/B with a
            ' new pair A/C is still recorded, and both old values are stored so the update can
            ' match the full pair.
            If BSurfelds(iUrNr).anfecke <> sIdNeu1(iUrNr) Or BSurfelds(iUrNr).endecke <> sIdNeu2(iUrNr) Then
                iAnzUpd = iAnzUpd + 1
                ' The array grows by one slot per changed side; when nothing changed iAnzUpd stays
                ' 0 and every update loop runs zero times.
                ReDim Preserve tUmsetzen(iAnzUpd)
                Initialize(Of UmsetzenInNeueIdentifizierung)(tUmsetzen)
                With tUmsetzen(iAnzUpd)
                    .iUrNr = iUrNr
                    .sAnfEckeAlt = BSurfelds(iUrNr).anfecke
                    .sEndEckeAlt = BSurfelds(iUrNr).endecke

                    ' The stored new value and the value written back into BSurfelds below both
                    ' come from StringTools.GetChar, so they are the same.
                    .sAnfEckeNeu = StringTools.GetChar(sIdNeu1(iUrNr))
                    .sEndEckeNeu = StringTools.GetChar(sIdNeu2(iUrNr))
                    ' An snr above 1000 is used as the insert number directly; otherwise snr
                    ' indexes BS1bld and that element's snr is taken. iZwNr is the key that
                    ' inserts and frame update records are matched against.
                    If BSurfelds(iUrNr).snr > 1000 Then
                        .iZwNr = BSurfelds(iUrNr).snr
                    Else
                        .iZwNr = BS1bld(BSurfelds(iUrNr).snr).snr
                    End If

                    ' BSurfelds is overwritten only after the old pair has been saved above;
                    ' without that order the old values would be lost.
                    BSurfelds(iUrNr).anfecke = StringTools.GetChar(sIdNeu1(iUrNr))
                    BSurfelds(iUrNr).endecke = StringTools.GetChar(sIdNeu2(iUrNr))
                End With
            End If
        Next iUrNr

     '###############################################################################################################
     '### Einträge bei UPD vornehmen
     '###############################################################################################################
        VTMF_SetzeNeueIdentifizierung_Update(iAnzUpd, tUmsetzen, BS1fz, BS1felds, BS1einl, BS1feldsupd)
        ' The second data set is updated only for wood-aluminium, with the same conversion list,
        ' so both sets receive the same renames.
        If CSaftmerk.material.IsWoodAluminum Then
            VTMF_SetzeNeueIdentifizierung_Update(iAnzUpd, tUmsetzen, BS2fz, BS2felds, BS2einl, BS2feldsupd)
        End If

        ' This runs after the renaming in every case, even when iAnzUpd is 0.
        ALLG_SetzeBit(CSaftmerk.merkmal6, 64, 1)

     '###############################################################################################################
     '### Programmende
     '###############################################################################################################
        csFehlerzeile = lfehlerzeile

    End Sub
    '# Ende Sub VTMF_SetzeNeueIdentifizierung

    Public Sub VTMF_SetzeNeueIdentifizierung_Update(
                                    ByRef piAnz As Short,
                                    ByRef ptUmsetz() As UmsetzenInNeueIdentifizierung,
                                    ByRef BS0fz As Tfzaehler,
                                    ByRef BS0felds() As Tfeldseite,
                                    ByRef BS0einl() As Teinleger,
                                    ByRef BS0feldsupd() As Trahmenupdate)

     '###############################################################################################################
     '### Allgemeine Anweisungen
     '###############################################################################################################
        Dim lfehlerzeile As Integer
        lfehlerzeile = csFehlerzeile
        csFehlerzeile = 6093054

     '###############################################################################################################
     '### Dimensionierung der lokalen Variablen ## Initialisierungen
     '###############################################################################################################
        Dim iZ, iZUmsetz, iAnzFe, iAnzE, iAnzU As Short

     '###############################################################################################################
     '### Aktionen
     '###############################################################################################################
        iAnzFe = BS0fz.fseite
        ' In each of the three passes a record takes the first conversion entry whose key and both
        ' old corner ids match. Exit For stops there, so a record is renamed at most once and is
        ' not caught again by a later entry whose old pair equals this entry's new pair.
        For iZ = 1 To iAnzFe
            ' piAnz is only read; the caller's count is left unchanged.
            iAnzU = piAnz
            For iZUmsetz = 1 To iAnzU
                ' Field sides match their snr against the side number iUrNr, while inserts and
                ' update records below match against iZwNr.
                If BS0felds(iZ).snr = ptUmsetz(iZUmsetz).iUrNr _
                    And BS0felds(iZ).anfecke = ptUmsetz(iZUmsetz).sAnfEckeAlt _
                    And BS0felds(iZ).endecke = ptUmsetz(iZUmsetz).sEndEckeAlt Then
                    BS0felds(iZ).anfecke = ptUmsetz(iZUmsetz).sAnfEckeNeu
                    BS0felds(iZ).endecke = ptUmsetz(iZUmsetz).sEndEckeNeu
                    Exit For
                End If
            Next iZUmsetz
        Next iZ

        iAnzE = BS0fz.einl
        For iZ = 1 To iAnzE
            iAnzU = piAnz
            For iZUmsetz = 1 To iAnzU
                ' Inserts use zwnr as their key, compared with the iZwNr that the caller derived
                ' from the side's snr.
                If BS0einl(iZ).zwnr = ptUmsetz(iZUmsetz).iZwNr _
                    And BS0einl(iZ).anfecke = ptUmsetz(iZUmsetz).sAnfEckeAlt _
                    And BS0einl(iZ).endecke = ptUmsetz(iZUmsetz).sEndEckeAlt Then
                    BS0einl(iZ).anfecke = ptUmsetz(iZUmsetz).sAnfEckeNeu
                    BS0einl(iZ).endecke = ptUmsetz(iZUmsetz).sEndEckeNeu
                    Exit For
                End If
            Next iZUmsetz
        Next iZ

        For iZ = 1 To BS0fz.feldsupd
            iAnzU = piAnz
            For iZUmsetz = 1 To iAnzU
                ' Frame update records keep the key in idnr1 and the corner pair in idnr2 and
                ' idnr3, so only those two fields are rewritten.
                If BS0feldsupd(iZ).idnr1 = ptUmsetz(iZUmsetz).iZwNr _
                    And BS0feldsupd(iZ).idnr2 = ptUmsetz(iZUmsetz).sAnfEckeAlt _
                    And BS0feldsupd(iZ).idnr3 = ptUmsetz(iZUmsetz).sEndEckeAlt Then
                    BS0feldsupd(iZ).idnr2 = ptUmsetz(iZUmsetz).sAnfEckeNeu
                    BS0feldsupd(iZ).idnr3 = ptUmsetz(iZUmsetz).sEndEckeNeu
                    Exit For
                End If
            Next iZUmsetz
        Next iZ

     '###############################################################################################################
     '### Programmende
     '###############################################################################################################
        csFehlerzeile = lfehlerzeile

    End Sub
    '# Ende Sub VTMF_SetzeNeueIdentifizierung_Update

    Public Sub Vent_Ablauf()

     '###############################################################################################################
     '### Allgemeine Anweisungen
     '###############################################################################################################
        Dim lfehlerzeile As Integer
        lfehlerzeile = csFehlerzeile
        csFehlerzeile = 6093056

     '###############################################################################################################
     '### Dimensionierung der lokalen Variablen ## Initialisierungen
     '###############################################################################################################
        Dim iZ, iPrt, iPrt1, iPrtueb As Short
        Dim iFehler, iStart, iEnde As Short
        Dim iNeueVent, iAnzM, iAnzF, iAnzS As Short
        Dim sKurs, sAus, sVent, sFehlerTxt As String
        ' These hold the mullion, field and sash references returned by the parser; iAbhF and
        ' iAbhS are the matching dependency arrays for Vent_Pruefen and Vent_Berechnung.
        Dim iMullion(), iField(), iSash() As Short
        Dim iAbhF(), iAbhS() As Short
        Dim bFehler, bBerechnung As Boolean
        ' The parser resets iFehler and sFehlerTxt itself for each element.
        iFehler = 0 : sFehlerTxt = ""
        ReDim iMullion(1) : ReDim iField(1) : ReDim iSash(1)
        ReDim iAbhF(1) : ReDim iAbhS(1)

     '###############################################################################################################
     '### Vorbesetzung (BSventdarst)
     '###############################################################################################################
        BSz.iVent = 0
        ' The vent table is emptied on every run, so whatever the passes below produce starts from
        ' a count of 0 and a single slot.
        ReDim BSvent(1) : Initialize(Of TVentDarstellung)(BSvent)

     '###############################################################################################################
     '### Rahmenverlauf
     '###############################################################################################################
        For iZ = 1 To BS1z.bldueb
            ' Each overview entry points into a ring of BS1bld elements linked by Nachfolgerbld;
            ' the walk ends when it comes back to its start pointer.
            iPrtueb = BS1bldueb(iZ).ptr : iPrt = iPrtueb
            ' When the start element has bit value 1 set in kz, the walk starts at its successor
            ' instead, and that successor also becomes the stop point.
            If (Asc_C(BS1bld(iPrt).kz) And 1) = 1 Then
                iPrt = Nachfolgerbld(iPrt, 1, BS1bld) : iPrtueb = iPrt
            End If
            Do
                ' Elements with bit 64 set in kz or bit 1 set in jz are passed over but still
                ' advanced through.
                If (Asc_C(BS1bld(iPrt).kz) And 64) = 0 And (Asc_C(BS1bld(iPrt).jz) And 1) = 0 Then
                    sKurs = BS1bld(iPrt).typ & BS1bld(iPrt).kurs
                    ' InStr returns the position of the type and course code in the list text, so
                    ' "l3" gives 4 and "l5" gives 0.
                    If InStr("l2,l3,l4", sKurs) > 0 Then
                        bFehler = False

                        '## Parsen Bemerkung ##
                        If BS1bld(iPrt).tptr > 0 Then
                            sAus = BSbemerkung(BS1bld(iPrt).tptr).text
                            ' The vent text lies between the first and last "@". With "ab@V1/M2@",
                            ' iStart is 3, iEnde is 9, the difference 6 passes and Mid returns
                            ' "V1/M2". With one "@" or none the two positions are equal and the
                            ' element is passed over; at least two characters must lie between the
                            ' markers.
                            iStart = InStr(sAus, "@")
                            iEnde = InStrRev(sAus, "@")
                            If iEnde - iStart > 2 Then
                                sVent = Mid(sAus, iStart + 1, iEnde - iStart - 1)
                                bBerechnung = True

                                ' Counts and lists are reset for each element because the parser
                                ' only appends to what it is given.
                                iNeueVent = 0 : iAnzM = 0 : iAnzF = 0 : iAnzS = 0
                                ReDim iMullion(1) : ReDim iField(1) : ReDim iSash(1)
                                ReDim iAbhF(1) : ReDim iAbhS(1)
                                Vent_ParsenBemerkung(piPtrVent:=iNeueVent, piAnzM:=iAnzM, piMullion:=iMullion, piAnzF:=iAnzF, piField:=iField,
                                                    piAnzS:=iAnzS, piSash:=iSash, psBem:=sVent, piFehler:=iFehler, psFehlerText:=sFehlerTxt)
                                ' A parse failure logs the parser's code and text, then 8080 with
                                ' the element number, which here is the BS1bld pointer; the later
                                ' passes add 2000, 1000, 3000 or 4000 to their index.
                                If iFehler > 0 Then
                                    ALLG_FEHL_aufnehmen(2, 500, 0, sFehlerTxt, iFehler, False)
                                    ALLG_FEHL_aufnehmen(2, 500, iPrt, "", 8080, False)
                                    bFehler = True
                                Else
                                    ' The dependency arrays get one slot per field or sash
                                    ' reference; with no references they keep the single slot from
                                    ' the reset.
                                    If iAnzF > 0 Then ReDim iAbhF(iAnzF)
                                    If iAnzS > 0 Then ReDim iAbhS(iAnzS)
                                    ' Elements with references are checked by Vent_Pruefen first;
                                    ' elements without references go straight to Vent_Berechnung.
                                    If iAnzM > 0 Or iAnzF > 0 Or iAnzS > 0 Then
                                        Vent_Pruefen(2, iPrt, iNeueVent,
                                                iAnzM, iMullion, iAnzF, iField, iAbhF,
                                                iAnzS, iSash, iAbhS, iFehler)
                                        ' The counts are tested again after Vent_Pruefen. If it
                                        ' reported an error and all three counts are zero, the
                                        ' element gets 8080 and is not calculated; if references
                                        ' remain, the error is logged and Vent_Berechnung still
                                        ' runs.
                                        If iFehler > 0 Then
                                            ALLG_FEHL_aufnehmen(2, 500, 0, "", iFehler, False)
                                            bFehler = True
                                            If iAnzM = 0 And iAnzF = 0 And iAnzS = 0 Then
                                                ALLG_FEHL_aufnehmen(2, 500, iPrt, "", 8080, False)
                                                bBerechnung = False
                                            End If
                                        End If
                                        If bBerechnung Then
                                            ' Frame course elements use mode 4; the other passes
                                            ' pass 5, 8, 9 and 15.
                                            Vent_Berechnung(4, iPrt, iNeueVent, iAnzM, iMullion, iAnzF, iField, iAbhF, iAnzS, iSash, iAbhS)
                                        End If
                                    Else
                                        Vent_Berechnung(4, iPrt, iNeueVent, iAnzM, iMullion, iAnzF, iField, iAbhF, iAnzS, iSash, iAbhS)
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
                ' The pointer advances at the end of the Do body, so the start element is handled
                ' first and the loop ends when the ring returns to it.
                iPrt = Nachfolgerbld(iPrt, 1, BS1bld)
            Loop Until iPrt = iPrtueb
        Next iZ

     '###############################################################################################################
     '### Ausfachungen Rahmen
     '###############################################################################################################
        For iZ = 1 To BSstpz(1).iAnzBl

            ' Frame infills form a flat list bounded by BSstpz(1).iAnzBl; only bit 1 of jz filters
            ' here, and kz is not tested.
            If (Asc_C(BSblaustlg(iZ).jz) And 1) = 0 Then
                sKurs = BSblaustlg(iZ).typ & BSblaustlg(iZ).kurs
                If InStr("l2,l3,l4", sKurs) > 0 Then
                    bFehler = False

                    '## Parsen Bemerkung ##
                    If BSblaustlg(iZ).tptr > 0 Then
                        sAus = BSbemerkung(BSblaustlg(iZ).tptr).text
                        iStart = InStr(sAus, "@")
                        iEnde = InStrRev(sAus, "@")
                        If iEnde - iStart > 2 Then
                            sVent = Mid(sAus, iStart + 1, iEnde - iStart - 1)
                            bBerechnung = True

                            iNeueVent = 0 : iAnzM = 0 : iAnzF = 0 : iAnzS = 0
                            ReDim iMullion(1) : ReDim iField(1) : ReDim iSash(1)
                            ReDim iAbhF(1) : ReDim iAbhS(1)
                            Vent_ParsenBemerkung(piPtrVent:=iNeueVent, piAnzM:=iAnzM, piMullion:=iMullion, piAnzF:=iAnzF, piField:=iField,
                                                piAnzS:=iAnzS, piSash:=iSash, psBem:=sVent, piFehler:=iFehler, psFehlerText:=sFehlerTxt)
                            If iFehler > 0 Then
                                ALLG_FEHL_aufnehmen(2, 500, 0, sFehlerTxt, iFehler, False)
                                ' Frame infills are reported as 2000 plus their index.
                                ALLG_FEHL_aufnehmen(2, 500, 2000 + iZ, "", 8080, False)
                                bFehler = True
                            Else

                                If iAnzF > 0 Then ReDim iAbhF(iAnzF)
                                If iAnzS > 0 Then ReDim iAbhS(iAnzS)
                                If iAnzM > 0 Or iAnzF > 0 Or iAnzS > 0 Then
                                    Vent_Pruefen(2, 2000 + iZ, iNeueVent,
                                            iAnzM, iMullion, iAnzF, iField, iAbhF,
                                            iAnzS, iSash, iAbhS, iFehler)
                                    If iFehler > 0 Then
                                        ALLG_FEHL_aufnehmen(2, 500, 0, "", iFehler, False)
                                        bFehler = True
                                        If iAnzM = 0 And iAnzF = 0 And iAnzS = 0 Then
                                            ALLG_FEHL_aufnehmen(2, 500, 2000 + iZ, "", 8080, False)
                                            bBerechnung = False
                                        End If
                                    End If
                                    If bBerechnung Then
                                        ' Frame infills use mode 5 and pass 2000 plus their index
                                        ' as the element number.
                                        Vent_Berechnung(5, 2000 + iZ, iNeueVent, iAnzM, iMullion, iAnzF, iField, iAbhF, iAnzS, iSash, iAbhS)
                                    End If
                                Else
                                    Vent_Berechnung(5, 2000 + iZ, iNeueVent, iAnzM, iMullion, iAnzF, iField, iAbhF, iAnzS, iSash, iAbhS)
                                End If

                            End If
                        End If
                    End If
                End If
            End If
        Next iZ
     '###############################################################################################################
     '### Ausfachungen Profile-Standard
     '###############################################################################################################
        For iZ = 1 To BS1z.PRS
            ' kz And 101 keeps bits 1, 4, 32 and 64, so equality with 64 needs bit 64 set and the
            ' other three clear. A kz code of 72 (64+8) passes; 65 does not. Bit 2 of jz must be
            ' clear, and this pass has no type and course filter.
            If (Asc_C(BS1prs(iZ).kz) And 101) = 64 And (Asc_C(BS1prs(iZ).jz) And 2) = 0 Then
                bFehler = False

                '## Parsen Bemerkung ##
                If BS1prs(iZ).tptr > 0 Then
                    sAus = BSbemerkung(BS1prs(iZ).tptr).text
                    iStart = InStr(sAus, "@")
                    iEnde = InStrRev(sAus, "@")
                    If iEnde - iStart > 2 Then
                        sVent = Mid(sAus, iStart + 1, iEnde - iStart - 1)
                        bBerechnung = True

                        iNeueVent = 0 : iAnzM = 0 : iAnzF = 0 : iAnzS = 0
                        ReDim iMullion(1) : ReDim iField(1) : ReDim iSash(1)
                        ReDim iAbhF(1) : ReDim iAbhS(1)
                        Vent_ParsenBemerkung(piPtrVent:=iNeueVent, piAnzM:=iAnzM, piMullion:=iMullion, piAnzF:=iAnzF, piField:=iField,
                                            piAnzS:=iAnzS, piSash:=iSash, psBem:=sVent, piFehler:=iFehler, psFehlerText:=sFehlerTxt)
                        If iFehler > 0 Then
                            ALLG_FEHL_aufnehmen(2, 500, 0, sFehlerTxt, iFehler, False)
                            ' Standard profiles are reported as 1000 plus their index and are
                            ' calculated with mode 8.
                            ALLG_FEHL_aufnehmen(2, 500, 1000 + iZ, "", 8080, False)
                            bFehler = True
                        Else

                            If iAnzF > 0 Then ReDim iAbhF(iAnzF)
                            If iAnzS > 0 Then ReDim iAbhS(iAnzS)
                            If iAnzM > 0 Or iAnzF > 0 Or iAnzS > 0 Then
                                Vent_Pruefen(2, 1000 + iZ, iNeueVent,
                                            iAnzM, iMullion, iAnzF, iField, iAbhF,
                                            iAnzS, iSash, iAbhS, iFehler)
                                If iFehler > 0 Then
                                    ALLG_FEHL_aufnehmen(2, 500, 0, "", iFehler, False)
                                    bFehler = True
                                    If iAnzM = 0 And iAnzF = 0 And iAnzS = 0 Then
                                        ALLG_FEHL_aufnehmen(2, 500, 1000 + iZ, "", 8080, False)
                                        bBerechnung = False
                                    End If
                                End If
                                If bBerechnung Then
                                    Vent_Berechnung(8, 1000 + iZ, iNeueVent, iAnzM, iMullion, iAnzF, iField, iAbhF, iAnzS, iSash, iAbhS)
                                End If
                            Else
                                Vent_Berechnung(8, 1000 + iZ, iNeueVent, iAnzM, iMullion, iAnzF, iField, iAbhF, iAnzS, iSash, iAbhS)
                            End If

                        End If
                    End If
                End If
            End If
        Next iZ

     '###############################################################################################################
     '### Füllung Ausfachungen Profile-Standard
     '###############################################################################################################
        For iZ = 1 To BSstpz(1).iAnzPf
            ' This uses the same bit test as the standard profiles, over the infill fill list
            ' counted by BSstpz(1).iAnzPf. Fills are reported as 3000 plus their index and use
            ' mode 9.
            If (Asc_C(BSpfaustlg(iZ).kz) And 101) = 64 And (Asc_C(BSpfaustlg(iZ).jz) And 2) = 0 Then
                bFehler = False

                '## Parsen Bemerkung ##
                If BSpfaustlg(iZ).tptr > 0 Then
                    sAus = BSbemerkung(BSpfaustlg(iZ).tptr).text
                    iStart = InStr(sAus, "@")
                    iEnde = InStrRev(sAus, "@")
                    If iEnde - iStart > 2 Then
                        sVent = Mid(sAus, iStart + 1, iEnde - iStart - 1)
                        bBerechnung = True

                        iNeueVent = 0 : iAnzM = 0 : iAnzF = 0 : iAnzS = 0
                        ReDim iMullion(1) : ReDim iField(1) : ReDim iSash(1)
                        ReDim iAbhF(1) : ReDim iAbhS(1)
                        Vent_ParsenBemerkung(piPtrVent:=iNeueVent, piAnzM:=iAnzM, piMullion:=iMullion, piAnzF:=iAnzF, piField:=iField,
                                            piAnzS:=iAnzS, piSash:=iSash, psBem:=sVent, piFehler:=iFehler, psFehlerText:=sFehlerTxt)
                        If iFehler > 0 Then
                            ALLG_FEHL_aufnehmen(2, 500, 0, sFehlerTxt, iFehler, False)
                            ALLG_FEHL_aufnehmen(2, 500, 3000 + iZ, "", 8080, False)
                            bFehler = True
                        Else

                            If iAnzF > 0 Then ReDim iAbhF(iAnzF)
                            If iAnzS > 0 Then ReDim iAbhS(iAnzS)
                            If iAnzM > 0 Or iAnzF > 0 Or iAnzS > 0 Then
                                Vent_Pruefen(2, 3000 + iZ, iNeueVent,
                                            iAnzM, iMullion, iAnzF, iField, iAbhF,
                                            iAnzS, iSash, iAbhS, iFehler)
                                If iFehler > 0 Then
                                    ALLG_FEHL_aufnehmen(2, 500, 0, "", iFehler, False)
                                    bFehler = True
                                    If iAnzM = 0 And iAnzF = 0 And iAnzS = 0 Then
                                        ALLG_FEHL_aufnehmen(2, 500, 3000 + iZ, "", 8080, False)
                                        bBerechnung = False
                                    End If
                                End If
                                If bBerechnung Then
                                    Vent_Berechnung(9, 3000 + iZ, iNeueVent, iAnzM, iMullion, iAnzF, iField, iAbhF, iAnzS, iSash, iAbhS)
                                End If
                            Else
                                Vent_Berechnung(9, 3000 + iZ, iNeueVent, iAnzM, iMullion, iAnzF, iField, iAbhF, iAnzS, iSash, iAbhS)
                            End If

                        End If
                    End If
                End If
            End If
        Next iZ

     '###############################################################################################################
     '### Felderverlauf
     '###############################################################################################################
        For iZ = 1 To BSz.feldueb
            ' fptr(1) is the first field side of the overview entry; a value of 0 passes over the
            ' entry entirely.
            iPrt = BSfeldueb(iZ).fptr(1)
            If iPrt > 0 Then
                iPrt1 = iPrt
                ' When that side has bit 4 set in kz, the walk starts at its successor, using the
                ' same Nachfolgerflg arguments as the advance at the end of the loop.
                If (Asc_C(BS1felds(iPrt1).kz) And 4) = 4 Then
                    iPrt1 = Nachfolgerflg(iPrt1, 4, BS1felds, False) : iPrt = iPrt1
                End If
                Do
                    sKurs = BS1felds(iPrt1).typ & BS1felds(iPrt1).kurs
                    If InStr("l2,l3,l4", sKurs) > 0 Then
                        bFehler = False

                        '## Parsen Bemerkung ##
                        If BS1felds(iPrt1).tptr > 0 Then
                            sAus = BSbemerkung(BS1felds(iPrt1).tptr).text
                            iStart = InStr(sAus, "@")
                            iEnde = InStrRev(sAus, "@")
                            If iEnde - iStart > 2 Then
                                sVent = Mid(sAus, iStart + 1, iEnde - iStart - 1)
                                bBerechnung = True

                                iNeueVent = 0 : iAnzM = 0 : iAnzF = 0 : iAnzS = 0
                                ReDim iMullion(1) : ReDim iField(1) : ReDim iSash(1)
                                ReDim iAbhF(1) : ReDim iAbhS(1)
                                Vent_ParsenBemerkung(piPtrVent:=iNeueVent, piAnzM:=iAnzM, piMullion:=iMullion, piAnzF:=iAnzF, piField:=iField,
                                                    piAnzS:=iAnzS, piSash:=iSash, psBem:=sVent, piFehler:=iFehler, psFehlerText:=sFehlerTxt)
                                If iFehler > 0 Then
                                    ALLG_FEHL_aufnehmen(2, 500, 0, sFehlerTxt, iFehler, False)
                                    ALLG_FEHL_aufnehmen(2, 500, 4000 + iZ, "", 8080, False)
                                    bFehler = True
                                Else
                                    ' Field course vents may not carry mullion, field or sash
                                    ' references. Any such reference logs 8074, with no element
                                    ' number, and nothing is calculated.
                                    If iAnzM > 0 Or iAnzF > 0 Or iAnzS > 0 Then
                                        ALLG_FEHL_aufnehmen(2, 500, 0, "", 8074, False)
                                        bFehler = True
                                    Else
                                        ' Unlike the other passes, the calculation here receives
                                        ' the field side pointer iPrt1, while errors use 4000 plus
                                        ' the overview index.
                                        Vent_Berechnung(15, iPrt1, iNeueVent, iAnzM, iMullion, iAnzF, iField, iAbhF, iAnzS, iSash, iAbhS)
                                    End If
                                End If
                            End If
                        End If
                    End If
                    iPrt1 = Nachfolgerflg(iPrt1, 4, BS1felds, False)
                Loop Until iPrt1 = iPrt
            End If
        Next iZ

     '###############################################################################################################
     '### Fehler beim Lesen
     '###############################################################################################################
        If bFehler Then ALLG_FEHL_auswerten(0)
        ' The default is True for every material; only the wood-aluminium branch can clear it.
        gtSchalter.bGleicheKopplungU = True
        If CSaftmerk.material.IsWoodAluminum Then
            ' The scan covers anzprs entries of prstab and stops at the first entry whose two
            ' koppl values differ.
            For iZ = 1 To anzprs
                If prstab(iZ).koppl(1) <> prstab(iZ).koppl(2) Then
                    gtSchalter.bGleicheKopplungU = False
                    Exit For
                End If
            Next iZ
            ' Only when xiProgramm is 1 is the error class from ALLG_FEHL_KlassNr(11, 102) passed
            ' to ALLG_FEHL_loeschen. After that, 8079 is logged if vents exist and the couplings
            ' differ.
            If xiProgramm = 1 Then
                ' iFehler is reused here to hold that class number rather than an error code.
                iFehler = ALLG_FEHL_KlassNr(11, 102)
                ALLG_FEHL_loeschen(1, iFehler, iFehler, 0, 0)
                If BSz.iVent > 0 And gtSchalter.bGleicheKopplungU = False Then ALLG_FEHL_aufnehmen(1, iFehler, 0, "", 8079, False)
            End If
        End If

     '###############################################################################################################
     '### Programmende
     '###############################################################################################################
        csFehlerzeile = lfehlerzeile

    End Sub
    '# Ende Sub Vent_Ablauf

    Public Sub Vent_ParsenBemerkung(ByRef piPtrVent As Short, ByRef piAnzM As Short, ByRef piMullion() As Short,
                                    ByRef piAnzF As Short, ByRef piField() As Short,
                                    ByRef piAnzS As Short, ByRef piSash() As Short,
                                    ByRef psBem As String, ByRef piFehler As Short, ByRef psFehlerText As String)

     '###############################################################################################################
     '### Allgemeine Anweisungen
     '###############################################################################################################
        Dim lfehlerzeile As Integer
        lfehlerzeile = csFehlerzeile
        csFehlerzeile = 6093058

     '###############################################################################################################
     '### Dimensionierung der lokalen Variablen ## Initialisierungen
     '###############################################################################################################
        Dim iZ, iReferenz, iWert As Short
        Dim bNew As Boolean
        Dim sUnter2 As String = String.Empty, sWert As String = String.Empty
        Dim sBem() As String
        ' After an empty M, F or S segment has been seen, the matching flag makes every later
        ' segment with that letter be ignored.
        Dim bAbhM, bAbhF, bAbhS As Boolean

     '###############################################################################################################
     '### Sammeln Angaben
     '###############################################################################################################
        psFehlerText = "" : piFehler = 0
        ' Segment 0 names the vent and each further "/" segment is one reference, so "V1/M2/F"
        ' gives three segments.
        sBem = Split(psBem, "/")
        ' A result of 0 is treated as an unknown vent: 8070 is returned with that name as text,
        ' and no references are parsed.
        piPtrVent = STD_Vent(sBem(0))
        If piPtrVent = 0 Then
            piFehler = 8070 : psFehlerText = sBem(0)
            ' Exit Sub skips the end of the routine, so the marker is also restored here.
            csFehlerzeile = lfehlerzeile
            Exit Sub
        End If

        For iZ = 1 To UBound(sBem)
            ' The first character is the tag and the rest is the value, so "M12" gives "M" and
            ' "12". An empty segment, such as one after a trailing "/", gives an empty tag and
            ' falls through to Case Else.
            sUnter2 = Left(sBem(iZ), 1) : sWert = Mid(sBem(iZ), 2)
            Select Case sUnter2

                Case "M"  '## Mullion ##
                    If Not bAbhM Then
                        If sWert = "" Then
                            ' An empty value replaces the whole list with the single entry -1,
                            ' even after numbers were collected. bAbhM then blocks every later M
                            ' segment, so "V/M2/M/M3" leaves piAnzM at 1 with -1.
                            piAnzM = 1 : ReDim piMullion(1) : piMullion(1) = -1

                            bAbhM = True
                        Else
                            ' A value that converts to zero or less ends parsing with 8071.
                            iWert = CShort(StringTools.Val(sWert))
                            If iWert > 0 Then

                                bNew = True
                                ' Duplicates are dropped, so "V/M3/M3/M5" gives piAnzM 2 with 3
                                ' and 5.
                                For iReferenz = 1 To piAnzM
                                    If piMullion(iReferenz) = iWert Then
                                        bNew = False
                                        Exit For
                                    End If
                                Next iReferenz
                                If bNew Then
                                    piAnzM = piAnzM + 1
                                    ReDim Preserve piMullion(piAnzM)
                                    piMullion(piAnzM) = iWert

                                End If
                            Else
                                piFehler = 8071
                                ' Exit For leaves the lists as far as they were filled; the caller
                                ' only looks at piFehler to see that parsing failed.
                                Exit For
                            End If
                        End If
                    End If

                Case "F"   '## Field ##
                    If Not bAbhF Then
                        If sWert = "" Then
                            ' Field references follow the same rules as mullions, with error 8072.
                            piAnzF = 1 : ReDim piField(1) : piField(1) = -1

                            bAbhF = True
                        Else
                            iWert = CShort(StringTools.Val(sWert))
                            If iWert > 0 Then

                                bNew = True
                                For iReferenz = 1 To piAnzF
                                    If piField(iReferenz) = iWert Then
                                        bNew = False
                                        Exit For
                                    End If
                                Next iReferenz
                                If bNew Then
                                    piAnzF = piAnzF + 1
                                    ReDim Preserve piField(piAnzF)
                                    piField(piAnzF) = iWert

                                End If
                            Else
                                piFehler = 8072
                                Exit For
                            End If
                        End If
                    End If

                Case "S"    '## Sash ##
                    If Not bAbhS Then
                        If sWert = "" Then
                            ' Sash references follow the same rules, with error 8073.
                            piAnzS = 1 : ReDim piSash(1) : piSash(1) = -1

                            bAbhS = True
                        Else
                            iWert = CShort(StringTools.Val(sWert))
                            If iWert > 0 Then

                                bNew = True
                                For iReferenz = 1 To piAnzS
                                    If piSash(iReferenz) = iWert Then
                                        bNew = False
                                        Exit For
                                    End If
                                Next iReferenz
                                If bNew Then
                                    piAnzS = piAnzS + 1
                                    ReDim Preserve piSash(piAnzS)
                                    piSash(piAnzS) = iWert

                                End If
                            Else
                                piFehler = 8073
                                Exit For
                            End If
                        End If
                    End If

                ' Any tag other than M, F or S, including an empty one, stops parsing with 8074.
                Case Else
                    piFehler = 8074
                    Exit For

            End Select
        Next iZ

     '###############################################################################################################
     '### Programmende
     '###############################################################################################################
        csFehlerzeile = lfehlerzeile

    End Sub
    '# Ende Sub Vent_ParsenBemerkung

End Module
