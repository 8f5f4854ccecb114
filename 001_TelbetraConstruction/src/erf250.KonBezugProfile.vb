' Collects reference entries for one mode entry by scanning the construction's global part tables
' and passing each qualifying part to KonBezug_Aufnehmen. Each call carries a part-kind code, the
' part's table index, up to six identifying values in iWerte and a position. The DefaultAuswerten
' methods each cover one area: sheets and profiles, flange fields, flange profiles or glass. They
' read their masks from BSfmodusein when piIdxEin is positive and from BSfmodus(piIdx) otherwise.
' In them, iAuswahl picks the part groups and iDefault is tested bitwise against position bits
' and, in some methods, a delivery bit starting at 64. KonBezug_EingabeAuswerten records
' explicitly entered items instead, and every method saves csFehlerzeile, sets its own marker and
' restores the saved value on normal exit.
Imports Telbetra.Construction.Gateways
Imports Telbetra.Construction.Types
Partial Public Module erf250
    ''' <summary>
    ''' Each iAuswahl bit enables one group: 1 sheets and stiffener lines, 2 profiles and their
    ''' distributions, 4 fitting profiles, 8 the BS1aufd parts, 16 inner coupling parts, 32 inserts.
    ''' A part is recorded only if idef shares a bit with its position lagez and with liefart. For
    ''' example, idef = 68 (4 Or 64) accepts a profile under lagez 4 with liefart 64 but rejects it
    ''' under lagez 8.
    ''' </summary>
    Public Sub KonBezug_DefaultAuswerten_BldProf(piIdx As Short, piIdxEin As Short)

        'local constants

        'local variables
        Dim i As Short
        Dim iTyp As Short ' Bezugs-Type
        Dim i2 As Short
        Dim lagez As Short
        Dim idef As Short
        Dim iAuswahl As Short
        Dim iBezugsArt As Short
        Dim liefart As Short
        Dim ibtxtzl As Short
        Dim iProdTeil As Short

        'Array für die ausgelesene Bezugsdaten
        Dim iWerte(5) As Short

        'Kopie der modulglobalen Fehlerzeile
        Dim lOriginal_csFehlerzeile As Integer = csFehlerzeile

        Const Procname As String = "KonBezug_DefaultAuswerten_BldProf"
        ' The saved value is written back at the end, but there is no Finally block, so an
        ' exception leaving the method keeps this marker in the global.
        csFehlerzeile = 6080090

        ' A positive piIdxEin takes the masks from the input entry; zero or less uses the mode
        ' entry piIdx.
        If piIdxEin > 0 Then
            idef = BSfmodusein(piIdxEin).iDefault
            iAuswahl = BSfmodusein(piIdxEin).iAuswahl
            iBezugsArt = BSfmodusein(piIdxEin).iBezugsArt
        Else
            idef = BSfmodus(piIdx).iDefault
            iAuswahl = BSfmodus(piIdx).iAuswahl
            iBezugsArt = BSfmodus(piIdx).iBezugsArt
        End If

        ' Liefer-Art: abzugebende Ware
        liefart = 64

        ' Blech-Sfprofil
        If (iAuswahl And 1) > 0 Then
            ' Bleche
            For i = 1 To BS1z.bld
                ' A sheet qualifies only if fz is not "F", kz has bits 1 and 64 clear, jz has bit
                ' 1 clear and its width is positive.
                If BS1bld(i).fz <> "F" And (Asc_C(BS1bld(i).kz) And (1 Or 64)) = 0 And (Asc_C(BS1bld(i).jz) And 1) = 0 And BS1bld(i).breite > 0 Then
                    ' KonBezug_Lage turns kurs and aussen into position bits; a result sharing no
                    ' bit with idef drops the sheet.
                    lagez = KonBezug_Lage(BS1bld(i).kurs.ToString, BS1bld(i).aussen)
                    If (idef And lagez) > 0 And (idef And liefart) > 0 Then
                        iWerte(0) = BS1bld(i).snr
                        iWerte(1) = Asc_C(BS1bld(i).anfecke)
                        iWerte(2) = Asc_C(BS1bld(i).endecke)
                        ' Kind code 4 marks sheets, with snr and both corner codes in iWerte and
                        ' position argument 0.
                        KonBezug_Aufnehmen(piIdx, 4, i, iWerte, 0)
                    End If
                End If
            Next i
            ' Blechaussteifungslinien, die keiner Seite von Bearbeitung sind!
            For i = 1 To BSstpz(1).iAnzBl
                ' Stiffener lines are filtered on jz bit 1 only, and their count comes from
                ' BSstpz(1).iAnzBl rather than BS1z; kind code 5.
                If (Asc_C(BSblaustlg(i).jz) And 1) = 0 Then
                    lagez = KonBezug_Lage(BSblaustlg(i).kurs.ToString, BSblaustlg(i).aussen)
                    If (idef And lagez) > 0 And (idef And liefart) > 0 Then
                        iWerte(0) = BSblaustlg(i).snr
                        iWerte(1) = Asc_C(BSblaustlg(i).anfecke)
                        iWerte(2) = Asc_C(BSblaustlg(i).endecke)
                        KonBezug_Aufnehmen(piIdx, 5, i, iWerte, 0)
                    End If
                End If
            Next i
        End If

        ' Profile
        iWerte(1) = 0
        ' Clears the corner codes left by the sheet loops so profile entries carry only their
        ' index in iWerte(0); iWerte(3) to iWerte(5) are still zero from the declaration here.
        iWerte(2) = 0
        If (iAuswahl And 2) > 0 Then
            ' Profile als Einzelstäbe
            For i = 1 To BS1z.PRS
                ' Plain profiles need kz bits 1, 4, 32 and 64 all clear and jz bit 2 clear. The
                ' fitting-profile loop requires bit 64 alone among these bits, so no profile lands
                ' in both groups.
                If (Asc_C(BS1prs(i).kz) And (1 Or 4 Or 32 Or 64)) = 0 And (Asc_C(BS1prs(i).jz) And 2) = 0 Then
                    iWerte(0) = i
                    ' With reference type 3 the profile is tested once against the combined
                    ' position 12 (4 Or 8) and recorded with position 0. Otherwise positions 4 and
                    ' 8 are tested separately, so one profile can be recorded twice, once per
                    ' position.
                    If iBezugsArt = 3 Then
                        lagez = 12
                        If (idef And lagez) > 0 And (idef And liefart) > 0 Then
                            KonBezug_Aufnehmen(piIdx, 6, i, iWerte, 0)
                        End If
                    Else
                        lagez = 4
                        If (idef And lagez) > 0 And (idef And liefart) > 0 Then
                            KonBezug_Aufnehmen(piIdx, 6, i, iWerte, lagez)
                        End If
                        lagez = 8
                        If (idef And lagez) > 0 And (idef And liefart) > 0 Then
                            KonBezug_Aufnehmen(piIdx, 6, i, iWerte, lagez)
                        End If
                    End If
                End If
            Next i
            ' Profilausteilung
            For i = 1 To BSstpz(1).iAnzPf
                ' Distributions are split on kz bit 64 the same way: clear here, set in the
                ' fitting-profile distribution loop; kind code 7.
                If (Asc_C(BSpfaustlg(i).kz) And 64) = 0 And (Asc_C(BSpfaustlg(i).jz) And 2) = 0 Then
                    ' Level and start and end pointers fill iWerte(0) to iWerte(2), which is why
                    ' slots 1 and 2 are cleared again before the next group.
                    iWerte(0) = BSpfaustlg(i).ebene
                    iWerte(1) = BSpfaustlg(i).aptr
                    iWerte(2) = BSpfaustlg(i).eptr
                    If iBezugsArt = 3 Then
                        lagez = 12
                        If (idef And lagez) > 0 And (idef And liefart) > 0 Then
                            KonBezug_Aufnehmen(piIdx, 7, i, iWerte, 0)
                        End If
                    Else
                        lagez = 4
                        If (idef And lagez) > 0 And (idef And liefart) > 0 Then
                            KonBezug_Aufnehmen(piIdx, 7, i, iWerte, lagez)
                        End If
                        lagez = 8
                        If (idef And lagez) > 0 And (idef And liefart) > 0 Then
                            KonBezug_Aufnehmen(piIdx, 7, i, iWerte, lagez)
                        End If
                    End If
                End If
            Next i
        End If

        ' Passprofile
        iWerte(1) = 0
        iWerte(2) = 0
        If (iAuswahl And 4) > 0 Then
            ' Passprofil oben als Einzelstäbe 
            For i = 1 To BS1z.PRS
                ' Fitting profiles use positions 1 and 2, combined to 3 for reference type 3,
                ' mirroring the 4, 8 and 12 scheme of plain profiles; kind codes 8 and 9.
                If (Asc_C(BS1prs(i).kz) And (1 Or 4 Or 32 Or 64)) = 64 And (Asc_C(BS1prs(i).jz) And 2) = 0 Then
                    iWerte(0) = i
                    If iBezugsArt = 3 Then
                        lagez = 3
                        If (idef And lagez) > 0 And (idef And liefart) > 0 Then
                            KonBezug_Aufnehmen(piIdx, 8, i, iWerte, 0)
                        End If
                    Else
                        lagez = 1
                        If (idef And lagez) > 0 And (idef And liefart) > 0 Then
                            KonBezug_Aufnehmen(piIdx, 8, i, iWerte, lagez)
                        End If
                        lagez = 2
                        If (idef And lagez) > 0 And (idef And liefart) > 0 Then
                            KonBezug_Aufnehmen(piIdx, 8, i, iWerte, lagez)
                        End If
                    End If
                End If
            Next i
            ' Passprofilausteilung
            For i = 1 To BSstpz(1).iAnzPf
                If (Asc_C(BSpfaustlg(i).kz) And 64) = 64 And (Asc_C(BSpfaustlg(i).jz) And 2) = 0 Then
                    iWerte(0) = BSpfaustlg(i).ebene
                    iWerte(1) = BSpfaustlg(i).aptr
                    iWerte(2) = BSpfaustlg(i).eptr
                    If iBezugsArt = 3 Then
                        lagez = 3
                        If (idef And lagez) > 0 And (idef And liefart) > 0 Then
                            KonBezug_Aufnehmen(piIdx, 9, i, iWerte, 0)
                        End If
                    Else
                        lagez = 1
                        If (idef And lagez) > 0 And (idef And liefart) > 0 Then
                            KonBezug_Aufnehmen(piIdx, 9, i, iWerte, lagez)
                        End If
                        lagez = 2
                        If (idef And lagez) > 0 And (idef And liefart) > 0 Then
                            KonBezug_Aufnehmen(piIdx, 9, i, iWerte, lagez)
                        End If
                    End If
                End If
            Next i
        End If

        ' zwerge ' Bleche 
        iWerte(2) = 0
        ' iWerte(2) stays 0 for the BS1aufd parts, and the coupling group below relies on that
        ' because it never sets this slot.
        If (iAuswahl And 8) > 0 Then
            For i = 1 To BS1z.aufdf ' Bleche mit Lieferart 0 (abzugebende Teile) (Blechbearbeitungsendzustand) 
                ' A zero entry in the BS1aufdf list is skipped; the stored value, not i, is the
                ' BS1aufd index passed on as the part index.
                If BS1aufdf(i) > 0 Then
                    If (Asc_C(BS1aufd(BS1aufdf(i)).kz) And 8) = 0 Then
                        ibtxtzl = BS1aufd(BS1aufdf(i)).snr
                        ' liefart becomes 64 times 2 to the delivery type: type 0 gives 64, 1
                        ' gives 128, 2 gives 256. Types of 9 or more exceed the Short range, and
                        ' CType then throws an OverflowException.
                        liefart = CType(64 * 2 ^ (BS1aufd(BS1aufdf(i)).iLieferArt), Short)
                        ' The position is taken from the BS1zwbld entry at the part's snr, not
                        ' from BS1aufd itself.
                        lagez = KonBezug_Lage(BS1zwbld(ibtxtzl).kurs.ToString, BS1zwbld(ibtxtzl).aussen)
                        If (idef And lagez) > 0 And (idef And liefart) > 0 Then
                            iWerte(0) = ibtxtzl
                            iWerte(1) = BS1aufd(BS1aufdf(i)).iSchicht
                            ' Kind code 3, with snr and layer in iWerte.
                            KonBezug_Aufnehmen(piIdx, 3, BS1aufdf(i), iWerte, 0)
                        End If
                    End If
                End If
            Next i
        End If

        If (iAuswahl And 16) > 0 Then
            For i = 1 To BS1kz.kpu ' Kopplung 
                ' Couplings with two or fewer parts give nothing. Otherwise the parts from tptr+1
                ' to tptr+anzt-2 are recorded; for example, tptr = 10 and anzt = 5 yields i2 = 11,
                ' 12, 13 with iProdTeil 1, 2, 3.
                If BS1koppueb(i).anzt > 2 Then
                    iProdTeil = 0
                    For i2 = BS1koppueb(i).tptr + 1 To BS1koppueb(i).tptr + BS1koppueb(i).anzt - 2
                        iProdTeil += 1
                        iWerte(0) = BS1koppueb(i).pnr
                        iWerte(1) = iProdTeil
                        ' Each coupling part sets its own delivery bit, which is why liefart is
                        ' reset to 64 before the insert group.
                        liefart = CType(64 * 2 ^ (BS1koppteil(i2).iLieferArt), Short)
                        If iBezugsArt = 3 Then ' Lmh
                            ' The profile number pnr selects the BS1prs entry whose kz bit 64
                            ' chooses fitting-profile positions (3, or 1 and 2) or plain-profile
                            ' positions (12, or 4 and 8).
                            If (Asc_C(BS1prs(iWerte(0)).kz) And 64) > 0 Then ' Passprofil 
                                lagez = 3
                            Else ' Stabprofil 
                                lagez = 12
                            End If
                            If (idef And lagez) > 0 And (idef And liefart) > 0 Then
                                ' Kind code 10, indexed by the coupling part i2 rather than the
                                ' coupling i.
                                KonBezug_Aufnehmen(piIdx, 10, i2, iWerte, 0)
                            End If
                        Else ' Sf
                            If (Asc_C(BS1prs(iWerte(0)).kz) And 64) > 0 Then ' Passprofil 
                                lagez = 1
                            Else ' Stabprofil 
                                lagez = 4
                            End If
                            If (idef And lagez) > 0 And (idef And liefart) > 0 Then
                                KonBezug_Aufnehmen(piIdx, 10, i2, iWerte, lagez)
                            End If
                            If (Asc_C(BS1prs(iWerte(0)).kz) And 64) > 0 Then ' Passprofil 
                                lagez = 2
                            Else ' Stabprofil 
                                lagez = 8
                            End If
                            If (idef And lagez) > 0 And (idef And liefart) > 0 Then
                                KonBezug_Aufnehmen(piIdx, 10, i2, iWerte, lagez)
                            End If
                        End If
                    Next
                End If
            Next i
        End If

        ' Einlegearbeiten: Aufdoppler, Bleche geteilt durch Zwischenwand, Zwischenwände
        ' (jeweils in Lieferart 0 (abzugebende Teile) (Blechbearbeitungsendzustand))
        liefart = 64
        If (iAuswahl And 32) > 0 Then
            For i = 1 To BS1fz.einlf
                If BS1einlf(i) > 0 Then
                    ' Only inserts with kz bit 1 set and bit 8 clear pass.
                    If (Asc_C(BS1einl(BS1einlf(i)).kz) And (1 Or 8)) = 1 Then
                        'nur Sandwichfläche aus Schnitt
                        iTyp = ALLG_FeldAusEbeneRang(BS1einl(BS1einlf(i)).ebene.ToString, BS1einl(BS1einlf(i)).rang.ToString)
                        ' The field number from level and rank, plus the insert's zwnr and corner
                        ' codes, locate the originating side in BSurfelds, whose kurs and aussen
                        ' give the position.
                        ibtxtzl = MBBE_UrSeiteDesEinlegers(iTyp, BS1einl(BS1einlf(i)).zwnr, BS1einl(BS1einlf(i)).anfecke.ToString, BS1einl(BS1einlf(i)).endecke.ToString, False)
                        lagez = KonBezug_Lage(BSurfelds(ibtxtzl).kurs.ToString, BSurfelds(ibtxtzl).aussen)
                        If (idef And lagez) > 0 And (idef And liefart) > 0 Then
                            ' This is the only group in the method that fills all six iWerte
                            ' slots: level, rank, zwnr, both corner codes and layer; kind code 11.
                            iWerte(0) = Asc_C(BS1einl(BS1einlf(i)).ebene)
                            iWerte(1) = Asc_C(BS1einl(BS1einlf(i)).rang)
                            iWerte(2) = BS1einl(BS1einlf(i)).zwnr
                            iWerte(3) = Asc_C(BS1einl(BS1einlf(i)).anfecke)
                            iWerte(4) = Asc_C(BS1einl(BS1einlf(i)).endecke)
                            iWerte(5) = BS1einl(BS1einlf(i)).iSchicht
                            KonBezug_Aufnehmen(piIdx, 11, BS1einlf(i), iWerte, 0)
                        End If
                    End If
                End If
            Next i
        End If

        'Wiederherstellung der globalen Fehlerzeile
        csFehlerzeile = lOriginal_csFehlerzeile

    End Sub

    ''' <summary>
    ''' Records each field boundary as kind 14 with its level and rank, with no test of iDefault or
    ''' delivery type. Side 1 is chosen when hz has bit 64 and side 2 otherwise, and the boundary is
    ''' kept only if that side bit is in iAuswahl.
    ''' </summary>
    Public Sub KonBezug_DefaultAuswerten_FlgQm(piIdx As Short, piIdxEin As Short)

        'local constants

        'local variables
        Dim i As Short
        Dim iSeite As Short
        Dim iAuswahl As Short

        'Array für die ausgelesene Bezugsdaten
        Dim iWerte(5) As Short

        'Kopie der modulglobalen Fehlerzeile
        Dim lOriginal_csFehlerzeile As Integer = csFehlerzeile

        Const Procname As String = "KonBezug_DefaultAuswerten_FlgQm"
        csFehlerzeile = 6080092

        If piIdxEin > 0 Then
            iAuswahl = BSfmodusein(piIdxEin).iAuswahl
        Else
            iAuswahl = BSfmodus(piIdx).iAuswahl
        End If

        With BSz
            ' Feldbegrenzungen
            For i = 1 To .feldueb

                If (Asc_C(BSfeldueb(i).hz) And 64) > 0 Then
                    iSeite = 1
                Else
                    iSeite = 2
                End If
                ' For example, iAuswahl = 3 records every boundary, while 1 records only those
                ' whose hz has bit 64.
                If (iAuswahl And iSeite) > 0 Then
                    iWerte(0) = Asc_C(BSfeldueb(i).ebene)
                    iWerte(1) = Asc_C(BSfeldueb(i).rang)
                    KonBezug_Aufnehmen(piIdx, 14, i, iWerte, 0)
                End If
            Next i
        End With

        'Wiederherstellung der globalen Fehlerzeile
        csFehlerzeile = lOriginal_csFehlerzeile

    End Sub

    ''' <summary>
    ''' iAuswahl bit 1 walks the sides of fields whose hz lacks bit 64, bit 2 collects inserts in
    ''' such fields and bit 4 collects inserts in fields whose hz has bit 64. Every candidate is
    ''' kept only if idef shares a bit with its position; no delivery-type test is made.
    ''' </summary>
    Public Sub KonBezug_DefaultAuswerten_FlgProf(piIdx As Short, piIdxEin As Short)

        'local constants

        'local variables
        Dim i As Short
        Dim i2 As Short
        Dim iStart As Short
        Dim iKurs As Short
        Dim idef As Short
        Dim iAuswahl As Short
        Dim iFeldnr As Short

        'Array für die ausgelesene Bezugsdaten
        Dim iWerte(5) As Short

        'Kopie der modulglobalen Fehlerzeile
        Dim lOriginal_csFehlerzeile As Integer = csFehlerzeile

        Const Procname As String = "KonBezug_DefaultAuswerten_FlgProf"
        csFehlerzeile = 6080094

        If piIdxEin > 0 Then
            idef = BSfmodusein(piIdxEin).iDefault
            iAuswahl = BSfmodusein(piIdxEin).iAuswahl
        Else
            idef = BSfmodus(piIdx).iDefault
            iAuswahl = BSfmodus(piIdx).iAuswahl
        End If

        'flangeprofile
        If (iAuswahl And 1) > 0 Then
            ' Ausbildung der Feldbegrenzungen
            With BSz
                For i = 1 To .feldueb

                    If (Asc_C(BSfeldueb(i).hz) And 64) = 0 Then ' Flgqm
                        iStart = BSfeldueb(i).fptr(1)
                        i2 = iStart
                        ' If the first side has kz bit 2 or 4 set, the walk starts at the
                        ' successor returned by Nachfolgerflg instead.
                        If (Asc_C(BS1felds(i2).kz) And (2 Or 4)) > 0 Then
                            i2 = Nachfolgerflg(i2, 6, BS1felds, False)
                            iStart = i2
                        End If
                        ' The loop runs at least once and stops when Nachfolgerflg leads back to
                        ' iStart, so it depends on the successor chain being circular through
                        ' iStart.
                        Do
                            iKurs = KonBezug_Lage(BS1felds(i2).kurs.ToString, BS1felds(i2).aussen) ' Bezugs-Lage 

                            If (idef And iKurs) > 0 Then
                                iWerte(0) = Asc_C(BSfeldueb(i).ebene)
                                iWerte(1) = Asc_C(BSfeldueb(i).rang)
                                ' iWerte(2) holds the snr of the BSurfelds entry referenced by
                                ' this side's snr.
                                iWerte(2) = BSurfelds(BS1felds(i2).snr).snr
                                iWerte(3) = Asc_C(BS1felds(i2).anfecke)
                                iWerte(4) = Asc_C(BS1felds(i2).endecke)
                                ' Kind code 15, indexed by the side i2.
                                KonBezug_Aufnehmen(piIdx, 15, i2, iWerte, 0)
                            End If
                            i2 = Nachfolgerflg(i2, 6, BS1felds, False) ' wegen Schleife
                        Loop While (i2 <> iStart) ' wegen Schleife 
                    End If
                Next i
            End With
        End If

        'Einlegeprofile in Kurzseite
        If (iAuswahl And 2) > 0 Then
            'Hinweis: es wird nicht auf Lieferart geprüft und auch nicht auf Einlageseite , da Flgprofile grundsätzlich nie im eigenen Verantwortungsbereich
            'durch Kompakten und Kommi und Verpacken bearbeitet werden, da grundsätzlich immer abrufbar
            'alle Einleger für Information in der Kurzseite
            For i = 1 To BS1fz.einlf
                If BS1einlf(i) > 0 Then
                    ' Inserts with any of kz bits 1, 8 or 128 set are skipped, so none of them
                    ' overlaps the insert group of KonBezug_DefaultAuswerten_BldProf, which
                    ' requires bit 1.
                    If (Asc_C(BS1einl(BS1einlf(i)).kz) And (1 Or 8 Or 128)) = 0 Then ' auch Nebeneinleger !
                        iFeldnr = ALLG_FeldAusEbeneRang(BS1einl(BS1einlf(i)).ebene.ToString, BS1einl(BS1einlf(i)).rang.ToString)
                        ' hz bit 64 clear puts the field in this group (kind 16); the next loop
                        ' takes fields with bit 64 set (kind 17).
                        If (Asc_C(BSfeldueb(iFeldnr).hz) And 64) = 0 Then
                            ' ALLG_FeldseiteDesEinlegers yields the BS1felds side carrying the
                            ' insert, and that side's kurs and aussen give the position tested
                            ' against idef.
                            i2 = ALLG_FeldseiteDesEinlegers(1, iFeldnr, False, BS1einl(BS1einlf(i)).zwnr, BS1einl(BS1einlf(i)).anfecke.ToString, BS1einl(BS1einlf(i)).endecke.ToString, BS1felds)
                            iKurs = KonBezug_Lage(BS1felds(i2).kurs.ToString, BS1felds(i2).aussen) ' Bezugs-Lage 
                            If (idef And iKurs) > 0 Then
                                iWerte(0) = Asc_C(BS1einl(BS1einlf(i)).ebene)
                                iWerte(1) = Asc_C(BS1einl(BS1einlf(i)).rang)
                                iWerte(2) = BS1einl(BS1einlf(i)).zwnr
                                iWerte(3) = Asc_C(BS1einl(BS1einlf(i)).anfecke)
                                iWerte(4) = Asc_C(BS1einl(BS1einlf(i)).endecke)
                                iWerte(5) = BS1einl(BS1einlf(i)).iSchicht
                                KonBezug_Aufnehmen(piIdx, 16, BS1einlf(i), iWerte, 0)
                            End If
                        End If

                    End If
                End If
            Next i
        End If

        'Einlegeprofile in Langseite
        If (iAuswahl And 4) > 0 Then
            'Hinweis: es wird nicht auf Lieferart geprüft und auch nicht auf Einlageseite , da Flgprofile grundsätzlich nie im eigenen Verantwortungsbereich
            'durch Kompakten und Kommi und Verpacken bearbeitet werden, da grundsätzlich immer abrufbar
            'alle Einleger für Information in der Langseite
            For i = 1 To BS1fz.einlf
                If BS1einlf(i) > 0 Then
                    If (Asc_C(BS1einl(BS1einlf(i)).kz) And (1 Or 8 Or 128)) = 0 Then ' auch Nebeneinleger !
                        iFeldnr = ALLG_FeldAusEbeneRang(BS1einl(BS1einlf(i)).ebene.ToString, BS1einl(BS1einlf(i)).rang.ToString)
                        If (Asc_C(BSfeldueb(iFeldnr).hz) And 64) = 64 Then
                            i2 = ALLG_FeldseiteDesEinlegers(1, iFeldnr, False, BS1einl(BS1einlf(i)).zwnr, BS1einl(BS1einlf(i)).anfecke.ToString, BS1einl(BS1einlf(i)).endecke.ToString, BS1felds)
                            iKurs = KonBezug_Lage(BS1felds(i2).kurs.ToString, BS1felds(i2).aussen)  ' Bezugs-Lage 
                            If (idef And iKurs) > 0 Then
                                iWerte(0) = Asc_C(BS1einl(BS1einlf(i)).ebene)
                                iWerte(1) = Asc_C(BS1einl(BS1einlf(i)).rang)
                                iWerte(2) = BS1einl(BS1einlf(i)).zwnr
                                iWerte(3) = Asc_C(BS1einl(BS1einlf(i)).anfecke)
                                iWerte(4) = Asc_C(BS1einl(BS1einlf(i)).endecke)
                                iWerte(5) = BS1einl(BS1einlf(i)).iSchicht
                                KonBezug_Aufnehmen(piIdx, 17, BS1einlf(i), iWerte, 0)
                            End If
                        End If
                    End If
                End If
            Next i
        End If

        'Wiederherstellung der globalen Fehlerzeile
        csFehlerzeile = lOriginal_csFehlerzeile

    End Sub

    ''' <summary>
    ''' Walks the glass ring of every field boundary and records each glass part as kind 18 with
    ''' level, rank and its 1-based place in the ring. Here iAuswahl selects sandwich parts (1) or
    ''' other glass (2), and idef is tested only against the delivery bit.
    ''' </summary>
    Public Sub KonBezug_DefaultAuswerten_Glas(piIdx As Short, piIdxEin As Short)

        'local constants

        'local variables
        Dim i As Short
        Dim i2 As Short
        Dim iSand As Short
        Dim ianze As Short
        ' lagez, idef, iAuswahl and liefart are Integer here, though liefart is still converted
        ' through Short.
        Dim lagez As Integer
        Dim idef As Integer
        Dim iAuswahl As Integer
        Dim liefart As Integer

        'Array für die ausgelesene Bezugsdaten
        Dim iWerte(5) As Short

        'Kopie der modulglobalen Fehlerzeile
        Dim lOriginal_csFehlerzeile As Integer = csFehlerzeile

        Const Procname As String = "KonBezug_DefaultAuswerten_Glas"
        csFehlerzeile = 6080096

        If piIdxEin > 0 Then
            idef = BSfmodusein(piIdxEin).iDefault
            iAuswahl = BSfmodusein(piIdxEin).iAuswahl
        Else
            idef = BSfmodus(piIdx).iDefault
            iAuswahl = BSfmodus(piIdx).iAuswahl
        End If

        'Glasteile
        With BSz
            For i = 1 To .feldueb
                ' ianze restarts for each field, so iWerte(2) numbers the glass parts within one
                ' field.
                ianze = 0
                iWerte(0) = Asc_C(BSfeldueb(i).ebene)
                iWerte(1) = Asc_C(BSfeldueb(i).rang)
                iSand = BSfeldueb(i).gptr(1)
                i2 = iSand
                ' A gptr(1) of 0 means the field has no glass, and the walk is skipped.
                If i2 > 0 Then
                    Do
                        ianze += 1
                        iWerte(2) = ianze
                        If (FLLG_Sandwich(BSglasupd(i2).fuptr)) Then ' Sand
                            lagez = 1
                        Else
                            lagez = 2
                        End If
                        If (iAuswahl And lagez) > 0 Then
                            liefart = CType(64 * 2 ^ (BSglasupd(i2).iLieferArt), Short)
                            If (idef And liefart) > 0 Then
                                KonBezug_Aufnehmen(piIdx, 18, i2, iWerte, 0)
                            End If ' Lieferart 
                        End If ' Lagez 
                        ' wptr links the glass parts in a ring, and the loop ends on returning to
                        ' gptr(1); a ring of three parts gives iWerte(2) values 1, 2, 3.
                        i2 = BSglas(i2).wptr ' wegen Schleife 
                    Loop While (i2 <> iSand) ' wegen Schleife 
                End If 'wenn vorhanden
            Next i  ' Feldbegrenzungen 
        End With ' Glasteile 

        'Wiederherstellung der globalen Fehlerzeile
        csFehlerzeile = lOriginal_csFehlerzeile

    End Sub

    ''' <summary>
    ''' Records the items entered for BSfmodusein(piIdxEin), which occupy iAnzI entries of
    ''' BSfitemein from iStartI. With no items it defers to KonBezug_DefaultAuswerten with False as
    ''' third argument. Unlike the default methods, piIdxEin is used as an index without a positive
    ''' check, so it must address an existing entry.
    ''' </summary>
    Public Sub KonBezug_EingabeAuswerten(piIdx As Short, piIdxEin As Short)

        'local constants

        'local variables
        Dim i2 As Short
        Dim ind As Short
        Dim idx As Short

        'Kopie der modulglobalen Fehlerzeile
        Dim lOriginal_csFehlerzeile As Integer = csFehlerzeile

        Const Procname As String = "KonBezug_EingabeAuswerten"
        csFehlerzeile = 6080098

        If BSfmodusein(piIdxEin).iAnzI = 0 Then
            KonBezug_DefaultAuswerten(piIdx, piIdxEin, False)
        Else
            With BSfmodusein(piIdxEin)
                For i2 = 1 To .iAnzI
                    ' ind runs from iStartI to iStartI + iAnzI - 1; for example, iStartI = 7 and
                    ' iAnzI = 3 give 7, 8, 9.
                    ind = .iStartI + i2 - 1
                    ' KonBezug_EingabeAuswerten_Idx maps the item's kind and id to a part index
                    ' for piIdx.
                    idx = KonBezug_EingabeAuswerten_Idx(piIdx, BSfitemein(ind).iWas, BSfitemein(ind).iId)
                    ' With reference type 1 an item is recorded even when idx is 0; for other
                    ' types only items with a found index are kept. The entered lage is passed on
                    ' directly instead of being tested against idef.
                    If BSfmodus(piIdx).iBezugsArt = 1 Or idx > 0 Then ' aber nur Teile, nicht gefertigt 
                        ' iId goes where the default methods pass iWerte, and the item's own iWas
                        ' is used as the kind code.
                        KonBezug_Aufnehmen(piIdx, BSfitemein(ind).iWas, idx, BSfitemein(ind).iId, BSfitemein(ind).iLage)
                    End If
                Next i2
            End With ' BSfmodusein(piIdxEin )
        End If

        'Wiederherstellung der globalen Fehlerzeile
        csFehlerzeile = lOriginal_csFehlerzeile

    End Sub
End Module
