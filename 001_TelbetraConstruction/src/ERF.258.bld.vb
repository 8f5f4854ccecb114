Imports Telbetra.Construction.Text
Imports Telbetra.Construction.Types
Imports Telbetra.Construction.Utility

Partial Public Module erf258

    ''' <summary>
    ''' Die ZWischenblendrahmen-Tabelle (BS0zwbld) in die Blendrahmen- und Ueberblick Tabelle übertragen.
    ''' </summary>
    ''' <param name="piDurchlauf">Durchlauf (1/2)</param>
    Public Sub MBRA_BldrausZWbld( _
        ByRef piDurchlauf As Short, _
        ByRef BS0z As Tzaehler, _
        ByRef BS0zwbld() As Tzwblendrahmen, _
        ByRef BS0bldueb() As Tbldueberblick, _
        ByRef BS0bld() As Tblendrahmen, _
        ByRef BS0bldupd() As Trahmenupdate, _
        ByRef BS0elemupd() As TElementUpdate, _
        ByRef BS0kz As Tkpzaehler, _
        ByRef BS0koppueb() As Tkopplungueberblick)

        ' The previous marker is restored before returning, so nested calls leave the caller's
        ' value in place.
        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6088014

        Dim i, iRahm, ischl As Short
        Dim y, iIdx As Short
        Dim sBu As String
        Dim bRueck As Boolean
        Dim bStulpBurkeH As Boolean
        Dim Change As Short
        Dim tmpElemUpd() As TElementUpdate
        Dim iRahmAnz As Short
        Dim segm As Short
        Dim bUnten As Boolean
        Dim iIndex As Short

        Dim iKreuzePlusY(4) As Short
        'iKreuzePlusY[2] = iIndex Vorhang-Position + 1          
        'iKreuzePlusY[1] = iIndex Küchenschrank-Position + 1
        'iKreuzePlusY[4] = iIndex Hochschrank-Position + 1
        'iKreuzePlusY[3] = iIndex Highline-Position + 1

        ReDim tmpElemUpd(1)
        Initialize(tmpElemUpd)

        iKreuzePlusY(1) = 3
        iKreuzePlusY(2) = 1
        iKreuzePlusY(3) = 4
        iKreuzePlusY(4) = 2

        bStulpBurkeH = False
        ' Only pass 1 on wood or wood-aluminium uses the SSH tables; every other case uses SSK.
        If piDurchlauf = 1 AndAlso _
           CSaftmerk.material.IsWoodOrWoodAluminum Then
            bStulpBurkeH = True
        End If

        ' ein/ausgeblendet, Querverweis nur max. 6 - normale Rahmen
        ' und 6 Stulpe - bzw. auch Burken
        ' Dimension daher grösser vorsehen

        iRahmAnz = 0
        bRueck = False
        ' The old element updates are copied before BS0elemupd is rebuilt below, and the copy is
        ' passed on to MBRA_AbgleichRahmensystem. With none, iRahmAnz stays 0 and tmpElemUpd keeps
        ' its two initialized entries.
        If BS0z.iElemUpd > 0 Then
            iRahmAnz = BS0z.iElemUpd
            ReDim tmpElemUpd(iRahmAnz)
            Initialize(tmpElemUpd)
            For iIndex = 1 To iRahmAnz
                tmpElemUpd(iIndex) = BS0elemupd(iIndex).Clone
            Next
        End If

        ' The overview is rebuilt as one entry over all intermediate frames, with the full level
        ' ranges 1 to CSanzweb and 1 to CSanzseb.
        BS0z.bldueb = 1
        ReDim BS0bldueb(BS0z.bldueb)
        Initialize(BS0bldueb)
        BS0bldueb(1).ptr = 1
        BS0bldueb(1).anz = BS0z.zwbld
        BS0bldueb(1).webvon = StringTools.Chr(1)
        BS0bldueb(1).webbis = StringTools.Chr(CSanzweb)
        BS0bldueb(1).sebvon = StringTools.Chr(1)
        BS0bldueb(1).sebbis = StringTools.Chr(CSanzseb)

        BS0z.iElemUpd = 1
        ReDim BS0elemupd(BS0z.iElemUpd)
        Initialize(BS0elemupd)

        BS0elemupd(1).sWebVon = BS0bldueb(1).webvon
        BS0elemupd(1).sWebBis = BS0bldueb(1).webbis
        BS0elemupd(1).sSebVon = BS0bldueb(1).sebvon
        BS0elemupd(1).sSebBis = BS0bldueb(1).sebbis
        If bStulpBurkeH Then
            BS0elemupd(1).iPtrSys = SSHz.iIdxRsys
            BS0bldueb(1).iPtrSys = SSHz.iIdxRsys
        Else
            BS0elemupd(1).iPtrSys = SSKz.iIdxRsys
            BS0bldueb(1).iPtrSys = SSKz.iIdxRsys
        End If
        ' Blendrahmen ohne Rueckseite zählen
        BS0z.bld = 0
        For iRahm = 1 To BS0z.zwbld
            ' Entries whose kz has the value 2 set are not transferred, so BS0bld numbering can
            ' fall behind BS0zwbld numbering. snr keeps the source index for later lookups.
            If (Asc_C(BS0zwbld(iRahm).kz) And 2) <> 2 Then
                BS0z.bld += 1
                ReDim Preserve BS0bld(BS0z.bld)

                ' Daten aus Zwischen-Bildschirm ergänzen
                Initialize(BS0bld)
                BS0bld(BS0z.bld).kz = StringTools.Chr(0)
                BS0bld(BS0z.bld).bldueb = StringTools.Chr(1)
                BS0bld(BS0z.bld).typ = BS0zwbld(iRahm).typ
                BS0bld(BS0z.bld).kurs = BS0zwbld(iRahm).kurs
                BS0bld(BS0z.bld).aussen = BS0zwbld(iRahm).aussen.Clone
                BS0bld(BS0z.bld).stdptr = BS0zwbld(iRahm).stdptr
                If BS0zwbld(iRahm).stdptr > 1000 Then
                    ' Wischplanke: Breite aus dem edb-Feld von SHwisch
                    BS0bld(BS0z.bld).breite = SSHwisch(BS0zwbld(iRahm).stdptr - 1000).ebld
                Else
                    BS0bld(BS0z.bld).breite = BS0zwbld(iRahm).breite
                    ' 10.12.2008
                    If bStulpBurkeH Then
                        BS0bld(BS0z.bld).eDicke = SSHbldq(BS0bld(BS0z.bld).stdptr).eDicke(1)
                    End If
                    ' Ende Aenderung 10.12.2008
                End If
                BS0bld(BS0z.bld).aptr = BS0zwbld(iRahm).aptr

                If gtSonder.bNutFalzAktiv Then
                    BS0bld(BS0z.bld).iPtrNF = BS0zwbld(iRahm).iPtrNF
                    BS0bld(BS0z.bld).fbptr = BS0zwbld(iRahm).iFbPtr
                End If

                BS0bld(BS0z.bld).anfecke = StringTools.Chr(0)
                BS0bld(BS0z.bld).endecke = StringTools.Chr(&HFFS)
                BS0bld(BS0z.bld).snr = iRahm
                ' Sonderbaulaenge (stehender Bock per Flag festlegen)
                If (Asc_C(BS0zwbld(iRahm).kz) And 16) = 16 Then
                    '20.11.2009 Flag über ALLG_Bitmanipulation setzen
                    ' Veraendert für V6
                    ALLG_SetzeBit(BS0bld(BS0z.bld).kz, 64, 1)
                    ' Only the first matching entry is handled.
                    For iIdx = 1 To BSiz.idbp
                        If BSidbp(iIdx).bldnr = iRahm Then

                            ' Sonderbehandlung
                            BS0bld(BS0z.bld).snr = 1000 + BSidbp(iIdx).pnr


                            Call MBRA_BldrausZWbld_BockSonder(BS0z.bld, iRahm, BSidbp(iIdx).pnr, BS0bld)
                            ' Ende der Sonderbehandlung


                            Exit For
                        End If
                    Next iIdx
                End If

                BS0bld(BS0z.bld).ptr = BS0zwbld(iRahm).ptr
                ' Sichtkreuz
                y = (Asc_C(BS0zwbld(iRahm).kz) And 192)
                ' The mask leaves only 0, 64, 128 or 192, so iIndex is always assigned before the
                ' call below.
                Select Case y
                    Case 0
                        iIndex = 0
                    Case 64 'n:
                        iIndex = 2
                    Case 128 'h:
                        iIndex = 4
                    Case 192 'v:
                        iIndex = 6
                End Select
                ALLG_SetzeBit(BS0bld(BS0z.bld).fz, iIndex, 1)
            End If
        Next iRahm

        ' wptr/zptr setzen
        For i = 1 To BS0z.bld
            iRahm = i + 1
            If i = BS0z.bld Then
                iRahm = 1
            End If
            iIdx = i - 1
            If i = 1 Then
                iIdx = BS0z.bld
            End If
            ' This links the transferred frames into a closed ring, with zptr as predecessor and
            ' wptr as successor, wrapping at both ends. With four frames, frame 1 gets zptr 4 and
            ' wptr 2, and frame 4 gets zptr 3 and wptr 1. A single frame points to itself.
            ' MBRA_EbeneBlduebVonBis needs this ring to stop.
            BS0bld(i).zptr = iIdx
            BS0bld(i).wptr = iRahm
        Next i

        ' Querverweis bei Blendrahmen stimmt nicht überein wenn in der
        ' Zwischeneingabe einzelnen Rahmen ausgebaut wurden
        ' Liste neu aufbauen
        ' Sonderbehandlung bei HP 3-Kreuz und ext. Lage gekreuzt von HP und VH mit Kopplung


        ' WM-Erweiterung
        ' Änderungen an Rahmenlängen, Kopplung und Dicke werden gültig gemacht
        Call MBRA_AbgleichRahmensystem(piDurchlauf, bStulpBurkeH, iRahmAnz, _
            tmpElemUpd, BS0z, BS0bldueb, BS0elemupd, BS0bld, BS0kz, BS0koppueb)


        ' Ende der WM-Erweiterung


        ' Übernahme der Zusatzinformation in BSbld
        For i = 1 To BS0z.bld
            ' A new object is made for each frame so no update values carry over from one frame to
            ' the next.
            Dim AusDatenBlduebUpd As New Datenausbldupdate

            AusDatenBlduebUpd.breite = BS0bld(i).breite
            AusDatenBlduebUpd.eDicke = BS0bld(i).eDicke
            AusDatenBlduebUpd.ptr(1) = BS0bld(i).stdptr
            AusDatenBlduebUpd.ptr(2) = BS0bld(i).aptr
            AusDatenBlduebUpd.ptr(5) = 0
            AusDatenBlduebUpd.fbptr = BS0bld(i).fbptr
            AusDatenBlduebUpd.segm = 0
            ' **** WM -- hier neu   
            sBu = MBRA_pruefeobunten(BS0bld(i).typ, BS0bld(i).aussen)
            ' Only the first character is kept, with "X" marking a bottom frame. The returned
            ' string must not be empty, since Chars(0) throws on an empty string.
            AusDatenBlduebUpd.bldrunten = sBu.Chars(0)
            sBu = AusDatenBlduebUpd.bldrunten

            ' Die BSbld tabelle wird sowohl von dier Bldrahmen und Glassicht veraendert
            ' bld rahm aendert sich Bld rahm gibt Veraendrung weiter an Glassicht
            ' hat Glassicht aber bereits eigene Veraendereung wurde diese ueberschrieen, weil
            ' der wert bei Bldrahmen schon geaendert war
            ' deshalb,`prüfen ob Glassicht bereits eine eigene Veraendernung vorgenommen hat

            iRahm = BS0bld(i).snr

            ' From here iRahm is the source index into BS0zwbld for normal frames. For a special
            ' trestle snr is 1000 + pnr, and with kurs 1 to 4 it is shifted again: pnr 5 gives
            ' 1005 and then 2005.
            If BS0bld(i).snr > 1000 Then

                If InStr("1234", BS0bld(i).kurs) > 0 Then
                    iRahm = 1000 + BS0bld(i).snr
                End If

            End If
            ' segm starts at 7 and can only gain 16, 32 or 64 below. The two places that add 32
            ' depend on opposite values of bNutFalzAktiv, so 32 is added at most once and the sum
            ' stays a plain bit set of at most 7+16+32 = 55 or 7+64+32 = 103.
            segm = 7
            ischl = 0

            ' WM-Erweiterung Holz-Alu, Aluplus
            ' Austausch eines bestimmten Elements gegen eines anderen
            ' Zuerst das Aussenprofil ersetzen
            ' dabei Schloss entfernen

            If iRahm < 1000 Then   ' normale Segmente
                ' Indexes of 1000 or more must never reach BS0zwbld. This test and the AndAlso
                ' test further down keep the yLage lookups away from them.
                If bStulpBurkeH Then
                    ' The settings for a sight cross sit at 3 + yLage, so yLage 2 uses index 5.
                    ' iKreuzePlusY maps the same yLage to its aprofil slot.
                    If gtDiAa(0).bErsetze(3 + BS0zwbld(iRahm).yLage) Then
                        iIdx = MBRA_HoleAussenProfil(BS0bld(i).aptr, BS0z.bld, iRahm, bRueck, BS0z, BS0bld, BS0bldupd)
                        If bRueck Then

                            bUnten = False
                            ' The value 32 replaces in every case, and the value 8 only when the
                            ' current outer profile number equals sVon. With neither set nothing
                            ' is replaced.
                            If (gtDiAa(0).iFlag(3 + BS0zwbld(iRahm).yLage) And 32) > 0 Then
                                ' alles ersetzen
                                bUnten = True
                            ElseIf (gtDiAa(0).iFlag(3 + BS0zwbld(iRahm).yLage) And 8) > 0 Then
                                ' Ersatzprofil soll an Stelle eines festgelegten Profiles eingesetzt werden
                                If Trim(SSHblda(iIdx).profnr.Value) = gtDiAa(0).sVon(3 + BS0zwbld(iRahm).yLage) Then
                                    bUnten = True
                                End If
                            Else
                                ' Einsetzen nur an der Stelle
                            End If
                            If bUnten Then
                                ' If the replacement equals the outer profile of this cross, its
                                ' pointer goes to ischl and later overrides aptr. Otherwise it is
                                ' written straight into ptr(2).
                                If gtDiAa(0).sNach(3 + BS0zwbld(iRahm).yLage) = CSaftmerk.aprofil(iKreuzePlusY(BS0zwbld(iRahm).yLage)) Then ' Aussenprofil des aktuellen Kreuzes
                                    ' SichtnutOderFluegel
                                    segm += 16
                                    ischl = STDH_Laengsprofil(21, gtDiAa(0).sNach(3 + BS0zwbld(iRahm).yLage))
                                    ' FBP-Erweiterung
                                    If Not gtSonder.bNutFalzAktiv Then
                                        segm += 32
                                    End If
                                Else
                                    AusDatenBlduebUpd.ptr(2) = STDH_Laengsprofil(21, gtDiAa(0).sNach(3 + BS0zwbld(iRahm).yLage))
                                    ' SichtnutOderFluegel
                                    segm += 64
                                End If
                            End If
                        End If
                    End If
                End If
            End If

            ' Schlossfalle entfernen
            If gtSonder.bNutFalzAktiv AndAlso _
                iRahm < 1000 AndAlso _
                gtVarAllg.bNutFalzAustausch(BS0zwbld(iRahm).yLage) Then
                ' Wenn die Zwischentabelle Schloßfalz Ausgetauscht in Richtung Segmente eintragen!
                segm += 32 ' SchlosstilOderFbpFacettDichtung
            End If

            Rahmenaenderungensuchen(AusDatenBlduebUpd, segm, 26727, -1, "B", iRahm, _
                BS0bld(i).anfecke, BS0bld(i).endecke, 0, BS0z.rahmupd, BS0bldupd, False, False)

            ' Schreiben der Länge und Profilnummer in die Blendrahmentabelle
            BS0bld(i).breite = AusDatenBlduebUpd.breite
            BS0bld(i).stdptr = AusDatenBlduebUpd.ptr(1)
            ' Mask 159 keeps the values 1, 2, 4, 8, 16 and 128 and drops 32 and 64, so thickness
            ' changes are not merged into the frame here; a raw iChange of 255 becomes 159.
            Change = (AusDatenBlduebUpd.iChange And 159) ' Alle Bits ohne Dicke

            If Change > 0 Then
                BS0bld(i).iChange = BS0bld(i).iChange Or Change
                If BS0bld(i).iChange And 128 Then
                    BS0bld(i).eSoAlu = AusDatenBlduebUpd.eEinstAlu(0)
                End If
                ' 11.09.2010:  Die Profile in bAAA und bHZS ändern sich sonst nicht!
                If BS0bld(i).iChange And 2 Then
                    ' A change flagged 2 on this frame is mirrored as 4 on the predecessor, and 4
                    ' as 2 on the successor, so both frames at a shared corner carry it. iRahm is
                    ' reused here; its source index is not needed after this point.
                    iIdx = 1
                    iRahm = Vorgaengerbld(i, iIdx, BS0bld)
                    BS0bld(iRahm).iChange = BS0bld(iRahm).iChange Or 4
                End If
                If BS0bld(i).iChange And 4 Then
                    iIdx = 1
                    iRahm = Nachfolgerbld(i, iIdx, BS0bld)
                    BS0bld(iRahm).iChange = BS0bld(iRahm).iChange Or 2
                End If
            End If
            If Not bStulpBurkeH Then
                If sBu = "X" Then
                    If Not SSKvorbeleg(1).bKeineIyBerechnungBeiBldUnten Then
                        ' dann werden die MAße von iyboben errechnet
                        BS0bld(i).iChange = BS0bld(i).iChange Or 32
                    End If
                    ' unten im Bauteilrechnen aktuell wurden geändert:
                    If AusDatenBlduebUpd.iChange = 32 Then ' iy bauteil geändert
                        ' Only an iChange of exactly 32 or 64 acts here; a combined value such as
                        ' 96 changes neither way.
                        BS0bld(i).iChange = BS0bld(i).iChange Or 32
                    ElseIf AusDatenBlduebUpd.iChange = 64 Then ' mind. ein Bauteilvmaße geändert
                        BS0bld(i).iChange = BS0bld(i).iChange And Not (32)
                    End If
                End If
                ' For this material the width always comes from SSKhp through SSKhpv, overriding
                ' the width written from the update above.
                BS0bld(i).breite = SSKhp(SSKhpv(BS0bld(i).stdptr).iPtrHP).eBreite
            Else
                If AusDatenBlduebUpd.bUpdateDicke Then
                    BS0bld(i).eDicke = AusDatenBlduebUpd.eDicke
                ElseIf BS0bld(i).stdptr < 1000 Then
                    BS0bld(i).eDicke = SSHbldq(BS0bld(i).stdptr).eDicke(1)
                End If
            End If

            ' Wischplanke: Breite aus dem edb-Feld von SHwisch
            If BS0bld(i).stdptr > 1000 Then
                ' This runs after the updates so a wiping plank keeps the width from SSHwisch;
                ' stdptr 1003 reads SSHwisch(3).
                BS0bld(i).breite = SSHwisch(BS0bld(i).stdptr - 1000).ebld
            End If

            BS0bld(i).aptr = AusDatenBlduebUpd.ptr(2)
            If ischl > 0 Then
                BS0bld(i).aptr = ischl
            End If
            'satz 25.11.2009 Mehrfach einfügen an BAuteilen 
            BS0bld(i).tptr = AusDatenBlduebUpd.ptr(5)
            If BS0bld(i).tptr > 0 Then
                BSbemerkung(BS0bld(i).tptr).kz = ""

            End If

            ' 04.03.11 Änderung man die Blendrahmenteilung alte Variante. Bleibt aber unberührt.
            ' Aenderung an der bldränfang- Endposition
            ALLG_SetzeBit(BS0bld(i).fz, 8, 0)   ' Eventuell vorher veraenderter Rahmen

            ' Bit 8 was cleared just above, so a frame that is no longer at the bottom loses the
            ' flag from an earlier run.
            If AusDatenBlduebUpd.bldrunten = "X" Then
                ALLG_SetzeBit(BS0bld(i).fz, 8, 1)
            End If
            ' hoehen
            If piDurchlauf = 2 OrElse _
               CSaftmerk.material.IsAluminumOrPlasticsOrAluPlus Then ' Aluplus
                ' In this branch fbptr is read as the bits 1 and 2. In the other branch it is
                ' stored as an index into BSfbank.
                If (AusDatenBlduebUpd.segm And 1) = 1 Then
                    ALLG_SetzeBit(BS0bld(i).fz, 16, 1)
                End If
                If (AusDatenBlduebUpd.segm And 2) = 2 Then
                    ALLG_SetzeBit(BS0bld(i).jz, 32, 1)
                End If
                ' 14.07.2010 - Fluegelfalz bei unterschiedlichen Fluegelprofilen
                ' Nutposition 
                If (AusDatenBlduebUpd.fbptr And 1) = 1 Then
                    ALLG_SetzeBit(BS0bld(i).fz, 32, 1)
                End If
                If (AusDatenBlduebUpd.fbptr And 2) = 2 Then
                    ALLG_SetzeBit(BS0bld(i).jz, 64, 1)
                End If
            Else
                BS0bld(i).fbptr = AusDatenBlduebUpd.fbptr
                If BS0bld(i).fbptr > 0 Then
                    BSfbank(BS0bld(i).fbptr).kz = ""
                End If
            End If
        Next i

        csFehlerzeile = iFehlerzeileAlt

    End Sub

    Public Sub MBRA_BldrausZWbld_BockSonder( _
        ByRef piIdx As Short, _
        ByRef piZwNr As Short, _
        ByRef piPnr As Short, _
        ByRef BS0bld() As Tblendrahmen)

        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6088016

        Dim i As Short

        Dim iCountBockPositionAnzahl As Short
        Dim ibz As Short
        iCountBockPositionAnzahl = 0
        For i = 1 To BSiz.idbp
            If BSidbp(i).pnr = piPnr Then
                iCountBockPositionAnzahl += 1
            End If
        Next

        ' Corners are only set when the profile number occurs more than once among the entries. A
        ' frame start matching the profile start takes nr1, and one matching the profile end takes
        ' nr2; the frame end does the same for endecke. Only the first match applies, and with no
        ' match the corners keep 0 and 255.
        If iCountBockPositionAnzahl > 1 Then
            ibz = piZwNr
            '' Hier nut die Beginn und Endqecken vom Blendrahmen :
            ''bzkr 'für die Bockposition 1 die bz und 2 die bk

            ' ist die Position1 mit Beginnposition oder Endposition gleich, so ist es die 1. Ecke
            If bldraster(ibz).ax = prstab(piPnr).ax And bldraster(ibz).ay = prstab(piPnr).ay Then
                ' Anfangsposition
                BS0bld(piIdx).anfecke = StringTools.Chr(prstab(piPnr).nr1)
            ElseIf bldraster(ibz).ax = prstab(piPnr).ex And bldraster(ibz).ay = prstab(piPnr).ey Then
                ' Endposition
                BS0bld(piIdx).anfecke = StringTools.Chr(prstab(piPnr).nr2)
            ElseIf bldraster(ibz).ex = prstab(piPnr).ax And bldraster(ibz).ey = prstab(piPnr).ay Then
                ' Anfangsposition
                BS0bld(piIdx).endecke = StringTools.Chr(prstab(piPnr).nr1)
            ElseIf bldraster(ibz).ex = prstab(piPnr).ex And bldraster(ibz).ey = prstab(piPnr).ey Then
                ' Endposition
                BS0bld(piIdx).endecke = StringTools.Chr(prstab(piPnr).nr2)
            End If

        End If

        csFehlerzeile = iFehlerzeileAlt

    End Sub

    Public Sub MBRA_EbeneBlduebVonBis( _
            ByVal piIdx As Short, _
            ByRef BS0z As Tzaehler, _
            ByRef BS0bldueb() As Tbldueberblick, _
            ByRef BS0bld() As Tblendrahmen, _
            ByRef BS0kz As Tkpzaehler, _
            ByRef BS0koppkopie() As Tkopplungkopie)

        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6088018

        Dim iW As Short
        Dim x As Short
        Dim iStart As Short
        Dim iSsVon As Short
        Dim iSsBis As Short
        Dim sKurs As String
        Dim iWVon As Short
        Dim iWBis As Short
        Dim sTyp As String

        ' 1000 and 0 act as not-found markers; bounds left at these values fall back to the full
        ' range.
        iWVon = 1000
        iWBis = 0
        iSsVon = 1000
        iSsBis = 0

        ' Da die Blendrahmen im Ueberblick rechtsläufig angeordnet werden, die Dichtungsreihenfolge
        ' jedoch linksläufig ist, werden die Ebenen speziell numeriert: S1-A  W2-A  S3-E  W4-E
        '  Hierdurch wird zusätzlich nur der erste gefundene Breich im Überblick gefunden. Dies ist wichig
        ' z.B. für Wischplanken wo kein Feld existiert.

        iStart = BS0bldueb(piIdx).ptr
        iW = iStart
        ' The walk only ends when wptr leads back to the start entry, so the wptr chain must be a
        ' closed ring that contains ptr.
        Do
            ' Frames with the fz value 1 set are skipped.
            If (Asc_C(BS0bld(iW).fz) And 1) = 0 Then
                sTyp = BS0bld(iW).typ.ToString
                sKurs = sTyp + BS0bld(iW).kurs.ToString
                Select Case sKurs
                    Case "l1" 'lAW.Value
                        x = MBRA_querverweisEbene( _
                            iSsVon, _
                            BS0bld(iW).snr, _
                            "S", "A", _
                            CSanzseb, _
                            ebenes, _
                            BS0z, BS0kz, BS0koppkopie)

                        ' Nur der erste gefundene ...
                        iSsVon = x
                    Case "l3" 'lAO.Value
                        x = MBRA_querverweisEbene( _
                            iWVon, _
                            BS0bld(iW).snr, _
                            "W", "A", _
                            CSanzweb, _
                            ebenew, BS0z, BS0kz, BS0koppkopie)
                        iWVon = x
                    Case "l5" 'lAU.Value
                        x = MBRA_querverweisEbene( _
                            iSsBis, _
                            BS0bld(iW).snr, _
                            "S", "E", _
                            CSanzseb, _
                            ebenes, _
                            BS0z, BS0kz, BS0koppkopie)
                        iSsBis = x
                    Case "l7"
                        x = MBRA_querverweisEbene( _
                            iWBis, _
                            BS0bld(iW).snr, _
                            "W", "E", _
                            CSanzweb, _
                            ebenew, _
                            BS0z, BS0kz, BS0koppkopie)
                        iWBis = x
                End Select
            End If

            iW = BS0bld(iW).wptr
        Loop Until iW = iStart


        If iWVon < 1000 Then
            BS0bldueb(piIdx).webvon = StringTools.Chr(iWVon)
        Else
            BS0bldueb(piIdx).webvon = StringTools.Chr(1)
        End If
        If iWBis > 0 Then
            BS0bldueb(piIdx).webbis = StringTools.Chr(iWBis)
        Else
            BS0bldueb(piIdx).webbis = StringTools.Chr(CSanzweb)
        End If
        If iSsVon < 1000 Then
            BS0bldueb(piIdx).sebvon = StringTools.Chr(iSsVon)
        Else
            BS0bldueb(piIdx).sebvon = StringTools.Chr(1)
        End If

        If iSsBis > 0 Then
            BS0bldueb(piIdx).sebbis = StringTools.Chr(iSsBis)
        Else
            BS0bldueb(piIdx).sebbis = StringTools.Chr(CSanzseb)
        End If

        csFehlerzeile = iFehlerzeileAlt

    End Sub

    ''' <summary>
    ''' Blendrahmenecknummer festlegen
    ''' </summary>
    ''' <param name="kz">Blendrahmen-Info-Kennzeichen</param>
    ''' <param name="pnr">Profilnummer</param>
    ''' <param name="kurs">Kurszeichen</param>
    ''' <returns>Kantennummer</returns>
    Public Function MBRA_ecknr(ByRef kz As String, ByRef pnr As Short, ByVal kurs As String) As Short
        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6088020

        ' kurs 1 to 4 with kz "w", or kurs 0, 5, 6 or 7 with kz "k", give nr1. Every other case
        ' gives nr2, so kurs "3" with kz "k" gives nr2.
        If (InStr("1234", kurs) > 0 And kz = "w") Or _
           (InStr("0567", kurs) > 0 And kz = "k") Then
            MBRA_ecknr = prstab(pnr).nr1
        Else
            MBRA_ecknr = prstab(pnr).nr2
        End If

        csFehlerzeile = iFehlerzeileAlt

    End Function


End Module
