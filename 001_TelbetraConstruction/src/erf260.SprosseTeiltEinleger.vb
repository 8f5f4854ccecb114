' This module revises the Einleger that are crossed or divided by bars (Sprossen), and also holds
' a handler for bar profile change flags, a per-field Beschlagsfalz loop and a sign lookup for
' mirror fields. VTMF_SprosseTeiltEinleger is the entry point for dividing. It clears split state,
' matches each BSsprteinl entry to a bar, compacts the list and remaps X records to the new entry
' numbers. It then runs MBFE_Teilen once per layer. MBFE_Teilen collects the crossed Einleger
' through MBFE_Teilen_HoleIdxProfile and MBFE_Teilen_zutreffenderEinl, adds extra Einleger, and
' then fixes their corner pointers from X records. The BS0 parameters let the same routines work
' on layer 1 (BS1 arrays) or layer 2 (BS2 arrays), and each routine saves csFehlerzeile, sets its
' own marker and restores the caller's value before returning.
Imports Telbetra.Construction.Text
Imports Telbetra.Construction.Types

Partial Module erf260


    ''' <summary>
    ''' Prüfen, ob der Einleger nicht auf ALLEN Sätzen eines Feldes anliegt.
    ''' </summary>
    ''' <param name="piDurchlauf">1: Einleger 1 --- 2: Einleger 2</param>
    Public Sub MBFL_KorrekturZuordnungEinleger(ByVal piDurchlauf As Short, ByRef BS0fz As Tfzaehler, ByRef BS0einlf() As Short, ByRef BS0einl() As Teinleger, ByRef BS0felds() As Tfeldseite)
        ' The caller's csFehlerzeile is kept here and written back just before the Sub ends, so
        ' the marker set below is only active while this routine runs.
        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6093076
        Dim iFDS0 As Short
        Dim iR0 As Short
        Dim i0 As Short
        Dim ii0 As Short
        Dim iSzN As Short
        Dim iFDS1 As Short
        'wenn der Einleger einen richtigen Kreuzungspunkt hat.
        'und wenn er nur Profilteil ist.
        '   Feld ist bekannt, Seite bekannt oder -1
        For i0 = 1 To BS0fz.einlf
            ' Empty slots (0) are skipped, as is any Einleger whose kz has bit 0 or bit 3 set;
            ' only Einleger with both bits clear are checked against the field sides.
            If BS0einlf(i0) > 0 AndAlso _
               (Asc_C(BS0einl(BS0einlf(i0)).kz) And (BIT0 Or BIT3)) = 0 Then
                'Feld und Seite aus Ebene und Rang des Einlegers bestimmen.
                iR0 = ALLG_FeldAusEbeneRang(BS0einl(BS0einlf(i0)).ebene, _
                                            BS0einl(BS0einlf(i0)).rang)
                ' A field number of 0 or less means no field was found for the Einleger's ebene
                ' and rang, so it is left unchanged.
                If iR0 > 0 Then
                    ' iSzN picks which start pointer of the field overview is used: 2 when the
                    ' Einleger's kz has bit 7 or on the second pass, otherwise 1.
                    If (Asc_C(BS0einl(BS0einlf(i0)).kz) And BIT7) > 0 _
                       Or piDurchlauf = 2 Then
                        iSzN = 2
                    Else
                        iSzN = 1
                    End If
                    'Es werden alle Verbindungen einbezogen, die zu vorhandenen Masssätzen gehören. Alle Masssätze durchsuchen.
                    iFDS1 = BSfeldueb(iR0).fptr(iSzN)
                    iFDS0 = iFDS1
                    ' If the start side has kz bit 1 set, the walk begins at its successor
                    ' instead, and that successor also becomes the stop mark for Loop Until, so
                    ' the ring of sides is still walked exactly once.
                    If (Asc_C(BS0felds(iFDS0).kz) And BIT1) = BIT1 Then
                        iFDS0 = Nachfolgerflg(iFDS0, 2, BS0felds, False)
                        iFDS1 = iFDS0
                    End If
                    Do
                        ' A side whose source record has snr 0 or less ends the search without
                        ' changing the Einleger.
                        If BSurfelds(BS0felds(iFDS0).snr).snr > 0 Then
                            ' Values above 1000 are used as the block number directly; smaller
                            ' values are resolved through BS1bld. For example, snr 1003 gives
                            ' 1003, while snr 4 gives BS1bld(4).snr.
                            If BSurfelds(BS0felds(iFDS0).snr).snr > 1000 Then
                                ii0 = BSurfelds(BS0felds(iFDS0).snr).snr
                            Else
                                ii0 = BS1bld(BSurfelds(BS0felds(iFDS0).snr).snr).snr
                            End If
                            'Einleger und Feldseite vom gleichen Block?
                            If BS0einl(BS0einlf(i0)).zwnr = ii0 Then
                                'Einleger korrigieren
                                If BS0einl(BS0einlf(i0)).anfecke = BS0felds(iFDS0).anfecke _
                                   And BS0einl(BS0einlf(i0)).endecke = BS0felds(iFDS0).endecke Then
                                    ' If both corners already match there is nothing to do. The
                                    ' branches below need only one shared corner, and then the
                                    ' Einleger takes the side's other corner: corners 2–5 against
                                    ' a side 2–7 give endecke 7. With no shared corner, the walk
                                    ' moves on to the next side.
                                    Exit Do
                                ElseIf BS0einl(BS0einlf(i0)).anfecke = BS0felds(iFDS0).anfecke Then
                                    'Die Endecke ist größer.
                                    BS0einl(BS0einlf(i0)).endecke = BS0felds(iFDS0).endecke
                                    Exit Do
                                ElseIf BS0einl(BS0einlf(i0)).endecke = BS0felds(iFDS0).endecke Then
                                    'Der Anfangspunkt ist höher.
                                    BS0einl(BS0einlf(i0)).anfecke = BS0felds(iFDS0).anfecke
                                    Exit Do
                                End If
                            End If
                        Else
                            Exit Do
                        End If
                        ' The step uses the same successor call as the start adjustment, so the
                        ' walk follows the same direction it started in.
                        iFDS0 = Nachfolgerflg(iFDS0, 2, BS0felds, False)
                    Loop Until iFDS0 = iFDS1
                End If
            End If
        Next
        csFehlerzeile = iFehlerzeileAlt
    End Sub

    Public Sub VTMF_Beschlagsfalz()
        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6093078

        Dim i0 As Short
        Dim tKDS As New echtkoord
        Dim bHolzAusgang As Boolean

        ' The material test is done once and passed to every field call.
        bHolzAusgang = CSaftmerk.material.IsWoodOrWoodAluminum

        For i0 = 1 To BSz.feldueb
            ' The same tKDS object is passed for every field from 1 to BSz.feldueb.
            MBBS_BeschlagsfalzFeld(bHolzAusgang, i0, tKDS)
        Next i0

        csFehlerzeile = iFehlerzeileAlt
    End Sub

    Public Sub VTMF_AenderungPrfSprosse()
        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6093080

        Dim i0 As Short
        Dim bProfileng As Boolean
        Dim iSprben As Short
        Dim iPrfId() As Short
        Dim iStelle As Short

        'Aenderungen aus Kanon.
        '   auch neue sprosse
        '== Prüfung, ob Kanon-Aenderungen da sind.
        ' falls ja, wird entsprechende Sprosse aktualisiert
        '== 1Kda

        ' enthält für Ausgang immer den ersten Kanon-Datensatz
        If (gtDiAa(0).iFlag(8) And 1024) > 0 Then
            ' Flag 1024 is cleared before the bars are processed, so each time the flag is set the
            ' change is applied once.
            gtDiAa(0).iFlag(8) = gtDiAa(0).iFlag(8) And (Not 1024)
            iSprben = BSz.sprosse
            For i0 = 1 To iSprben
                ' Bars with kz "F" are skipped.
                If BSspr(i0).kz <> "F" Then
                    ' Bit 7 of the linked user record's jz marks a changed bar; a positive gptr9
                    ' is also required, because it is the source for the id.
                    If (Asc_C(BSsprbenutzer(SPR_IndexBenutzerAusBSspr(i0)).daten.jz) And BIT7) > 0 _
                       AndAlso BSspr(i0).gptr9 > 0 Then

                        'IdNr von der Zeiger Infos herausholen
                        ReDim iPrfId(5)
                        ' iPrfId was just redimensioned to six zeroed elements (0 to 5);
                        ' PRF_IdNr_Glas fills them from gptr9 before PRF_Setzen stores the id with
                        ' the arguments 5 and 32.
                        PRF_IdNr_Glas(BSspr(i0).gptr9, 0, iPrfId)

                        'einfügen der IdNr in den Prf
                        PRF_Setzen((5), iPrfId, 32, 0, False)

                    End If

                End If
            Next i0
        End If
        '--- Sprosse ist gelöscht, aber mit Aenderung
        If (gtDiAa(0).iFlag(8) And 512) > 0 Then
            ' This branch walks the user records 1 to BSz.sprben directly rather than the bars, so
            ' it also reaches records whose bar no longer exists.
            gtDiAa(0).iFlag(8) = gtDiAa(0).iFlag(8) And (Not 512)
            iSprben = BSz.sprben
            For i0 = 1 To iSprben
                If (Asc_C(BSsprbenutzer(i0).daten.jz) And BIT7) > 0 Then
                    ' iStelle is the character code of the first character of the record's feld
                    ' value.
                    iStelle = Asc_C(Left(BSsprbenutzer(i0).feld.Value, 1))
                    bProfileng = (Asc_C(BSsprbenutzer(i0).daten.kz) And BIT7) > 0

                    ReDim iPrfId(5)

                    ' The first PRF_Setzen call receives the freshly zeroed id; only after
                    ' PRF_IdNr_Feld has filled it is the second call made, with 4 and 16.
                    PRF_Setzen((2), iPrfId, 8, 0, False)
                    PRF_IdNr_Feld(iStelle, bProfileng, iPrfId)
                    PRF_Setzen((4), iPrfId, 16, 0, False)
                End If
            Next i0
        End If

        ' Bit 7 is cleared on every user record, whether or not either flag was set. This must
        ' come after both loops, because they read the bit.
        iSprben = BSz.sprben
        For i0 = 1 To iSprben
            ALLG_SetzeBit(BSsprbenutzer(i0).daten.jz, BIT7, 0)
        Next

        csFehlerzeile = iFehlerzeileAlt

    End Sub


    ''' <summary>
    ''' Für Spiegelfelder wird das Vorzeichen der Außeneinzugreferenz ermittelt.
    ''' </summary>
    Public Function VTMF_VorzeichenVschM(ByVal piIdx As Short) As Short
        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6093082

        Dim iPrs0 As Short
        Dim iRueck As Short

        ' The result stays 0 when eVschM is 0, when snr is 1000 or less, or when neither kz bit 3
        ' nor bit 4 is set.
        iRueck = 0
        If (BSurfelds(piIdx).eVschM <> 0) Then
            If (BSurfelds(piIdx).snr > 1000) Then
                ' Only snr values above 1000 point into BS1prs, at offset snr - 1000.
                iPrs0 = BSurfelds(piIdx).snr - 1000
                ' Bit 3 is tested first, so it decides the result if both bits are set.
                If (Asc_C(BS1prs(iPrs0).kz) And BIT3) > 0 Then
                    'Die Halltraube nach unten
                    If InStr("57", BSurfelds(piIdx).kurs) > 0 Then
                        iRueck = 1
                    ElseIf InStr("13", BSurfelds(piIdx).kurs) > 0 Then
                        iRueck = -1
                    End If
                ElseIf (Asc_C(BS1prs(iPrs0).kz) And BIT4) > 0 Then
                    'Die Halltraube nach oben
                    If InStr("57", BSurfelds(piIdx).kurs) > 0 Then
                        ' Bit 4 reverses the bit-3 signs: kurs "5" or "7" gives -1, and kurs "1"
                        ' or "3" gives +1.
                        iRueck = -1
                    ElseIf InStr("13", BSurfelds(piIdx).kurs) > 0 Then
                        iRueck = 1
                    End If
                End If
            End If
        End If
        csFehlerzeile = iFehlerzeileAlt
        VTMF_VorzeichenVschM = iRueck

    End Function

    Public Sub VTMF_SprosseTeiltEinleger()
        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6093084

        Dim iReihenf() As Short
        Dim i0 As Short
        Dim ii0 As Short

        ' iReihenf maps each old entry index to its new index after compaction; dropped entries
        ' keep 0.
        ReDim iReihenf(BSz.iSprTeinl)

        ' The extra Einleger and split records of layer 1 are reset to a single initialized slot
        ' with count 0, so dividing is rebuilt from scratch on each call.
        BS1fz.iEinlZus = 0 : BS1fz.iSprmEinl = 0
        ReDim BS1zuseinl(1), BS1sprmeinl(1)
        Utility.Initialize(BS1zuseinl)
        Utility.Initialize(BS1sprmeinl)
        For i0 = 1 To BS1fz.einlf
            ' Clearing bGeteilt stops MBFE_Teilen_zutreffenderEinl from descending into splits
            ' left over from an earlier run.
            If BS1einlf(i0) > 0 Then BS1einl(BS1einlf(i0)).bGeteilt = False
        Next
        ' Layer 2 is reset only for wood-aluminum.
        If CSaftmerk.material.IsWoodAluminum Then
            BS2fz.iEinlZus = 0 : BS2fz.iSprmEinl = 0
            ReDim BS2zuseinl(1), BS2sprmeinl(1)
            Utility.Initialize(BS2zuseinl)
            Utility.Initialize(BS2sprmeinl)
            For i0 = 1 To BS2fz.einlf
                If BS2einlf(i0) > 0 Then BS2einl(BS2einlf(i0)).bGeteilt = False
            Next
        End If

        '== Prüfen, ob Sprosse mit einem Einleger korrespondiert:
        For i0 = 1 To BSz.iSprTeinl
            If BSsprteinl(i0).bBelegt = True Then
                ' An entry with no matching bar is freed here and removed by the compaction below.
                BSsprteinl(i0).iIdxSpr = VTMF_SprosseTeiltEinleger_Sprosse(i0)
                If BSsprteinl(i0).iIdxSpr = 0 Then BSsprteinl(i0).bBelegt = False
            End If
        Next
        ii0 = 0
        ' Occupied entries move to the front in order. For example, with entries 1 to 3 and entry
        ' 2 dropped, entry 3 becomes 2, iReihenf becomes {0,1,0,2} and the count becomes 2.
        For i0 = 1 To BSz.iSprTeinl
            If BSsprteinl(i0).bBelegt = True Then
                ii0 = ii0 + 1
                BSsprteinl(ii0) = BSsprteinl(i0).Clone
                iReihenf(i0) = ii0
            End If
        Next

        ' X records only need renumbering when at least one entry was dropped.
        If BSz.iSprTeinl > ii0 Then
            '== Satzkorrekturen X-Kommando saeubern
            VTMF_SprosseTeiltEinleger_X_SaetzeUpdaten(iReihenf, BS1fz.feldsupd, BS1feldsupd)
            If CSaftmerk.material.IsWoodAluminum Then
                VTMF_SprosseTeiltEinleger_X_SaetzeUpdaten(iReihenf, BS2fz.feldsupd, BS2feldsupd)
            End If
        End If

        BSz.iSprTeinl = ii0

        ' Layer 1 is always divided on pass 1; layer 2 is divided on pass 2 only when the material
        ' character is "U".
        MBFE_Teilen(1, BS1z, BS1bld, BS1fz, BS1felds, BS1einlf, BS1einl, _
                        BS1zuseinl, BS1sprmeinl, BS1iverb, BS1feldsupd)
        If CChar(CSaftmerk.material) = "U" Then
            MBFE_Teilen(2, BS2z, BS2bld, BS2fz, BS2felds, BS2einlf, BS2einl, _
                           BS2zuseinl, BS2sprmeinl, BS2iverb, BS2feldsupd)
        End If


        csFehlerzeile = iFehlerzeileAlt

    End Sub

    ''' <returns>Falls Sprosse-Einl Verbindung gefunden: +Index der Sprosse, sonst: 0</returns>
    Public Function VTMF_SprosseTeiltEinleger_Sprosse(ByVal piIdx As Short) As Short
        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6093086

        Dim i0 As Short
        Dim ii0 As Short
        Dim iFld As Short
        Dim iVerbLfdNr As Short
        Dim iAnf As Short
        Dim iId(6) As Short
        Dim bMitAbstand As Boolean

        VTMF_SprosseTeiltEinleger_Sprosse = 0
        ' iId(6) = 1 means the bar id is built with distance and compared over elements 0 to 6;
        ' otherwise only elements 0 to 5 are compared.
        If BSsprteinl(piIdx).iId(6) = 1 Then
            iAnf = 6 : bMitAbstand = True
        Else
            iAnf = 5 : bMitAbstand = False
        End If
        For i0 = 1 To BSz.sprosse
            If BSspr(i0).kz <> "F" Then
                ' Candidates are bars that are not "F", have positive width, typ(1) "l" and
                ' ALLG_SprossenTyp 1.
                If BSspr(i0).breite > 0 AndAlso _
                   BSspr(i0).typ(1) = "l" AndAlso _
                   ALLG_SprossenTyp(i0) = 1 Then
                    ALLG_SprossenId(i0, iId, bMitAbstand)
                    iFld = i0
                    ' Any differing element clears iFld, so only a full match continues.
                    For ii0 = 0 To iAnf
                        If BSsprteinl(piIdx).iId(ii0) <> iId(ii0) Then
                            iFld = 0 : Exit For
                        End If
                    Next
                    If iFld > 0 Then
                        ' iId(7) selects which connection of the bar is checked.
                        iVerbLfdNr = BSsprteinl(piIdx).iId(7)
                        ' Both ends of that connection must name the same field side, and that
                        ' side must be below 5000.
                        If BSspr(i0).verbindung(1, iVerbLfdNr) = BSspr(i0).verbindung(2, iVerbLfdNr) _
                           AndAlso BSspr(i0).verbindung(1, iVerbLfdNr) < 5000 Then
                            ' iId(6) = 2 selects layer 2's field sides; any other value selects
                            ' layer 1's.
                            If BSsprteinl(piIdx).iId(6) = 2 Then
                                If BS2felds(BSspr(i0).verbindung(1, iVerbLfdNr)).anzeinl > 0 AndAlso _
                                   VTMF_SprosseTeiltEinleger_Sprosse_Ok(i0, BSspr(i0).verbindung(1, iVerbLfdNr), BS2felds) Then
                                    VTMF_SprosseTeiltEinleger_Sprosse = i0
                                End If
                            ElseIf BS1felds(BSspr(i0).verbindung(1, iVerbLfdNr)).anzeinl > 0 AndAlso _
                                   VTMF_SprosseTeiltEinleger_Sprosse_Ok(i0, BSspr(i0).verbindung(1, iVerbLfdNr), BS1felds) Then
                                VTMF_SprosseTeiltEinleger_Sprosse = i0
                            End If
                        End If
                        ' The first bar whose id matches ends the search, even when the connection
                        ' checks failed; the result is then 0.
                        Exit For
                    End If
                End If
            End If
        Next i0

        csFehlerzeile = iFehlerzeileAlt

    End Function

    Public Sub VTMF_SprosseTeiltEinleger_X_SaetzeUpdaten(ByRef piUmsetz() As Short, ByVal piAnz As Short, ByRef BS0feldsupd() As Trahmenupdate)
        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6093088

        Dim i0 As Short
        Dim iWert As Short

        ' For "X" records, idnr2 and idnr3 hold a BSsprteinl index as a character code, where code
        ' 0 means none. Old index 3 with iReihenf(3) = 2 becomes Chr(2), and a reference to a
        ' dropped entry becomes code 0.
        For i0 = 1 To piAnz
            If BS0feldsupd(i0).typ = "X" Then
                iWert = Asc_C(BS0feldsupd(i0).idnr2)
                If iWert > 0 Then
                    BS0feldsupd(i0).idnr2 = StringTools.Chr(piUmsetz(iWert))
                End If
                iWert = Asc_C(BS0feldsupd(i0).idnr3)
                If iWert > 0 Then
                    BS0feldsupd(i0).idnr3 = StringTools.Chr(piUmsetz(iWert))
                End If
            End If
        Next

        csFehlerzeile = iFehlerzeileAlt

    End Sub

    Public Sub MBFE_Teilen(ByVal piDurchlauf As Short, ByRef BS0z As Tzaehler, ByRef BS0bld() As Tblendrahmen, ByRef BS0fz As Tfzaehler, ByRef BS0felds() As Tfeldseite, ByRef BS0einlf() As Short, ByRef BS0einl() As Teinleger, _
                           ByRef BS0zuseinl() As Teinleger, ByRef BS0sprmeinl() As TsprosseMachtEinleger, ByRef BS0iverb() As Tiverbindung, ByRef BS0feldsupd() As Trahmenupdate)
        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6093090

        Dim i0 As Short
        Dim iIdx As Short
        Dim iAnzIdx As Short
        Dim iNr0 As Short
        Dim sEck0 As String
        Dim sEck1 As String
        Dim iEinlTeilen As Boolean
        Dim ptIDx() As KanteEinleger
        Dim iRtn As Short
        Dim bMitEinl() As Datenausbldupdate

        ReDim ptIDx(0)
        Utility.Initialize(ptIDx)
        ReDim bMitEinl(0)
        Utility.Initialize(bMitEinl)

        ' Extra Einleger are created in dividing mode on pass 1 for wood-aluminum, and on both
        ' passes for wood.
        iEinlTeilen = ((piDurchlauf = 1 AndAlso CSaftmerk.material.IsWoodAluminum) OrElse CSaftmerk.material.IsWood)

        '== Die Sprossen durchlaufen und die Zahl der Teilenden Einleger anpassen.
        For i0 = 1 To BSz.iSprTeinl
            ' Entries with iId(6) = 2 belong to pass 2; all others belong to pass 1.
            If (piDurchlauf = 2 AndAlso BSsprteinl(i0).iId(6) = 2) OrElse
               (piDurchlauf = 1 AndAlso BSsprteinl(i0).iId(6) <> 2) Then

                ' After this call, ptIDx(0) holds the bar's field side and ptIDx(1..iAnzIdx) hold
                ' the Einleger the bar crosses.
                MBFE_Teilen_HoleIdxProfile(i0, iAnzIdx, ptIDx, BS0bld, BS0fz, BS0felds, BS0einlf, BS0einl, BS0zuseinl, BS0sprmeinl, BS0iverb)
                ' iAnzDurch is how many crossings are already recorded. For example, with
                ' iAnzDurch 1 and iAnzIdx 3, Einleger 2 and 3 are added.
                If BSsprteinl(i0).iAnzDurch < iAnzIdx Then
                    'Die Satzinfo über den Teileinleger aktualisieren.
                    MBFE_Teilen_UpdatenSprosse(i0, ptIDx)
                    'Die weiteren Einleger anlegen
                    For iIdx = BSsprteinl(i0).iAnzDurch + 1 To iAnzIdx
                        MBFE_Teilen_Einleger(iEinlTeilen, i0, iIdx, ptIDx, BS0fz, _
                                         BS0einl, BS0zuseinl, BS0sprmeinl, BS0z, BS0iverb)

                    Next
                End If
            End If
        Next i0

        '== EckNr in den Einlegerdaten korrigieren
        '   Die Daten ggf umspeichern.
        For i0 = 1 To BS0fz.iEinlZus
            ' bMitEinl is cleared for each extra Einleger, so no pointer from the previous one is
            ' carried over.
            ReDim bMitEinl(0)
            Utility.Initialize(bMitEinl)
            iNr0 = BS0zuseinl(i0).zwnr
            sEck0 = StringTools.Chr(BS0zuseinl(i0).iEckNr(1))
            sEck1 = StringTools.Chr(BS0zuseinl(i0).iEckNr(2))
            ' Extra Einleger are addressed as 1000 + index, the same convention used elsewhere to
            ' tell them apart from BS0einl entries.
            iRtn = MBFE_Schicht(1000 + i0, BS0fz, BS0sprmeinl)
            ' The X records for this block and corner pair are looked up, and the results land in
            ' bMitEinl(0).ptr.
            Rahmenaenderungensuchen(bMitEinl(0), 15, 24, -1, "X", iNr0, sEck0, sEck1, iRtn, BS0fz.feldsupd, BS0feldsupd, False, False)
            For iIdx = 1 To 2
                ' ptr(3) belongs to end 1 and ptr(4) to end 2; an end is changed only when a
                ' pointer was found and the Einleger has a connection there, and then the
                ' connection and the eck character are updated together.
                If bMitEinl(0).ptr(iIdx + 2) > 0 AndAlso BS0zuseinl(i0).vbptr(iIdx) > 0 Then
                    BS0iverb(BS0zuseinl(i0).vbptr(iIdx)).ptr = bMitEinl(0).ptr(iIdx + 2)
                    BS0zuseinl(i0).eck(iIdx) = StringTools.Chr(bMitEinl(0).ptr(iIdx + 2))
                End If
            Next
        Next i0

        csFehlerzeile = iFehlerzeileAlt

    End Sub

    Public Sub MBFE_Teilen_HoleIdxProfile(ByVal piIdx As Short, ByRef piAnz As Short, ByRef ptIdx() As KanteEinleger, ByRef BS0bld() As Tblendrahmen, ByRef BS0fz As Tfzaehler, ByRef BS0felds() As Tfeldseite, ByRef BS0einlf() As Short, ByRef BS0einl() As Teinleger, _
                                          ByRef BS0zuseinl() As Teinleger, ByRef BS0sprmeinl() As TsprosseMachtEinleger, ByRef BS0iverb() As Tiverbindung)
        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6093092

        Dim iFldId(1) As Short
        Dim i0 As Short
        Dim iSeite As Short
        Dim iEinl As Short
        Dim iIndEbene As Short
        Dim bAusSpiegelfeld As Boolean
        Dim ptKoord(1) As echtkoord
        Utility.Initialize(ptKoord)

        iIndEbene = 1
        ' Only iFldId(1) is set: it is the code of the first character of the bar's feldnr.
        iFldId(1) = Asc_C(Left(BSspr(BSsprteinl(piIdx).iIdxSpr).feldnr.Value, 1))
        bAusSpiegelfeld = (Asc_C(BSspr(BSsprteinl(piIdx).iIdxSpr).kz) And BIT5) > 0
        ' piAnz restarts at 0, so the count and the slots 1 and up describe only this entry.
        piAnz = 0
        ' Slot 0 records the bar's field side at connection iId(7), together with its einlg
        ' coordinates.
        ptIdx(0).iPtr = BSspr(BSsprteinl(piIdx).iIdxSpr).verbindung(1, BSsprteinl(piIdx).iId(7))
        ptIdx(0).tKoord(1) = BS0felds(ptIdx(0).iPtr).einlg.Clone
        For i0 = 1 To BS0fz.einlf
            iEinl = BS0einlf(i0)
            If ALLG_EINL_Aktiv(7, iEinl, bAusSpiegelfeld, iIndEbene, iFldId, ptIdx(0).iPtr, _
                               BS0bld, BS0felds, BS0einl, False) Then
                ' The index returned may be a split part of iEinl rather than iEinl itself.
                iSeite = MBFE_Teilen_zutreffenderEinl(BSsprteinl(piIdx).iIdxSpr, iEinl, ptKoord, BS0fz, BS0einl, BS0zuseinl, BS0sprmeinl, BS0iverb)
                piAnz = piAnz + 1
                ' The array grows by one slot for each active Einleger found.
                ReDim Preserve ptIdx(piAnz)
                Utility.Initialize(ptIdx)
                ptIdx(piAnz).iPtr = iSeite
                ptIdx(piAnz).tKoord(0) = ptKoord(0).Clone
                ptIdx(piAnz).tKoord(1) = ptKoord(1).Clone
            End If
        Next i0

        csFehlerzeile = iFehlerzeileAlt

    End Sub

    Public Function MBFE_Teilen_zutreffenderEinl(ByVal piSprNr As Short, ByVal piIdx As Short, ByRef ptKoord() As echtkoord, ByRef BS0fz As Tfzaehler, ByRef BS0einl() As Teinleger, _
                                                 ByRef BS0zuseinl() As Teinleger, ByRef BS0sprmeinl() As TsprosseMachtEinleger, ByRef BS0iverb() As Tiverbindung) As Short
        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6093094

        Dim i0 As Short
        Dim ii0 As Short
        Dim bTeiltEinl As Boolean
        Dim bAktSeite As Boolean
        Dim iSeiteAkt As Short
        Dim iEinl As Short
        Dim iZwi As Short
        Dim tEinl(2) As Einlegerdaten
        Utility.Initialize(tEinl)
        Dim sx As Single
        Dim sy As Single


        iZwi = 0
        ' Indices above 1000 refer to BS0zuseinl at index - 1000; others refer to BS0einl.
        iSeiteAkt = piIdx
        bAktSeite = True
loop01:
        bTeiltEinl = False
        If iSeiteAkt > 1000 Then
            bTeiltEinl = BS0zuseinl(iSeiteAkt - 1000).bGeteilt
        Else
            bTeiltEinl = BS0einl(iSeiteAkt).bGeteilt
        End If
        If bTeiltEinl Then
            ' The split record whose iEinl(0) is the current Einleger supplies its two parts,
            ' iEinl(1) and iEinl(2).
            For i0 = 1 To BS0fz.iSprmEinl
                If BS0sprmeinl(i0).iEinl(0) = iSeiteAkt Then
                    For ii0 = 1 To 2
                        iEinl = BS0sprmeinl(i0).iEinl(ii0)
                        If iEinl > 1000 Then
                            UMRI_Einleger_DatenAusVerbindung(True, iEinl - 1000, tEinl, BS0zuseinl, BS0iverb)
                        Else
                            UMRI_Einleger_DatenAusVerbindung(True, iEinl, tEinl, BS0einl, BS0iverb)
                        End If
                        'Schnittpunkt mit Sprosse
                        Schnittlinielinie(BSspr(piSprNr).seiteLiRe(1).ax, BSspr(piSprNr).seiteLiRe(1).ay, _
                                          BSspr(piSprNr).seiteLiRe(1).ex, BSspr(piSprNr).seiteLiRe(1).ey, _
                                          tEinl(1).ePx(2), tEinl(1).ePy(2), tEinl(2).ePx(2), tEinl(2).ePy(2), _
                                          sx, sy, False)
                        ' When the bar's left side meets the part's line within that part's
                        ' segment, the part becomes current. The jump back repeats the test,
                        ' because the part may itself have been split.
                        If PunktinStrecke(tEinl(1).ePx(2), tEinl(1).ePy(2), _
                                          tEinl(2).ePx(2), tEinl(2).ePy(2), _
                                          sx, sy, False, 0, False) Then
                            iSeiteAkt = iEinl
                            bAktSeite = False
                            GoTo loop01
                        End If
                    Next ii0
                    Exit For
                End If
            Next i0
            ' If no part was hit, or no split record was found, the current Einleger is the
            ' result.
            bAktSeite = True
        End If
        ' After descending into a part, tEinl already holds that part's data from the intersection
        ' test, so it is read again only when no part was taken as the current bead.
        If bAktSeite Then
            If iSeiteAkt > 1000 Then
                UMRI_Einleger_DatenAusVerbindung(True, iSeiteAkt - 1000, tEinl, BS0zuseinl, BS0iverb)
            Else
                UMRI_Einleger_DatenAusVerbindung(True, iSeiteAkt, tEinl, BS0einl, BS0iverb)
            End If
        End If

        ' ptKoord(0) takes point set 1 and ptKoord(1) takes point set 2, each from the start end
        ' and the finish end of the Einleger.
        ptKoord(0).ax = tEinl(1).ePx(1)
        ptKoord(0).ay = tEinl(1).ePy(1)
        ptKoord(0).ex = tEinl(2).ePx(1)
        ptKoord(0).ey = tEinl(2).ePy(1)
        ptKoord(1).ax = tEinl(1).ePx(2)
        ptKoord(1).ay = tEinl(1).ePy(2)
        ptKoord(1).ex = tEinl(2).ePx(2)
        ptKoord(1).ey = tEinl(2).ePy(2)
        iZwi = iSeiteAkt

        csFehlerzeile = iFehlerzeileAlt
        MBFE_Teilen_zutreffenderEinl = iZwi

    End Function

End Module
