' Builds the area lists for Jalousie and Fliegengitter attachments and prepares frame and sash
' data for that work. A measurement basis from the chosen system variant decides how areas are
' found: from the glass panes or the sash outlines of each active field, or from one rectangle of
' fixed overall dimensions. Jalousie_Aufnehmen fills one BSbereichJ entry each time and computes
' its correction values. VTMB_PruefeReduzierteFluegel builds the BSredFlg list, and
' VTMB_RahmenInit clears a frame array after marking its linked records with "F". Every routine
' saves csFehlerzeile, sets its own marker and restores the saved value before it returns, so a
' nested call leaves the caller's marker intact.
Imports Telbetra.Construction.Types
Imports Telbetra.Construction.Text

Partial Public Module erf250

    ''' <summary>
    ''' Runs evaluation and then status for each attachment whose bit is set in
    ''' gtDaten67.iVorhAnbaute: BIT1 selects Jalousie and BIT2 selects Fliegengitter. Both can run
    ''' in one pass, with Jalousie first. Status always follows evaluation because it works on the
    ''' areas that evaluation has just built.
    ''' </summary>
    Sub VTMB_Ablauf_JF()
        ' The caller's marker is kept here and written back at the end. The same save, set and
        ' restore pattern is used in every routine below.
        Dim intFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6080003
        If (gtDaten67.iVorhAnbaute And BIT1) > 0 Then
            Jalousie_Auswerten()
            Jalousie_Status()
        End If
        If (gtDaten67.iVorhAnbaute And BIT2) > 0 Then
            Fliegengitter_Auswerten()
            Fliegengitter_Status()
        End If
        csFehlerzeile = intFehlerzeile
    End Sub

    ''' <summary>
    ''' Resets the two counters of BS1z. The counters of BS2z are reset only when the material is
    ''' wood-aluminium, so BS2z is left untouched for any other material.
    ''' </summary>
    Sub VTMB_AnlFelderInit()
        Dim intFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6080004
        BS1z.iAnzAnlfBld = 0
        BS1z.iAnzAnlfPf = 0
        If CSaftmerk.material.IsWoodAluminum Then
            BS2z.iAnzAnlfBld = 0
            BS2z.iAnzAnlfPf = 0
        End If
        csFehlerzeile = intFehlerzeile
    End Sub

    ''' <summary>
    ''' Gives piAptr to every BS1bld entry whose kz has BIT0 clear and whose type plus course reads
    ''' "l3". If the linked BS1zwbld entry has no aufd records, the pointer goes on the frame entry
    ''' itself. Otherwise it goes on the matching aufd record and on every BS1zusaufd entry with the
    ''' same snr and the same iSchicht.
    ''' </summary>
    Sub VTMB_AuswertenAussenprofilKasten(ByRef piAptr As Short)
        Dim intFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6080006
        'Aussenprofilkasten = 3 setzen
        Dim lngI, lngK, lngJ As Short

        With BS1z
            For lngK = 1 To .bld
                'Sonderfeld Auswertung
                If (Asc_C(BS1bld(lngK).kz) And BIT0) = 0 Then
                    ' typ and kurs are joined as text, so for example typ "l" with kurs "3" gives
                    ' "l3" and matches.
                    If BS1bld(lngK).typ.ToString & BS1bld(lngK).kurs.ToString = "l3" Then
                        lngJ = BS1bld(lngK).snr
                        ' Only snr values below 1000 are used as an index into BS1zwbld. Entries
                        ' with larger numbers get no pointer at all.
                        If lngJ < 1000 Then
                            If BS1zwbld(lngJ).anzaufd = 0 Then
                                BS1bld(lngK).aptr = piAptr
                            Else
                                ' Searches from the last list entry backwards. Entries that are
                                ' zero or have BIT3 set in kz are skipped, and the Exit For means
                                ' only the highest-indexed match gets the pointer.
                                For lngI = .aufdf To 1 Step -1
                                    If BS1aufdf(lngI) > 0 Then
                                        If (Asc_C(BS1aufd(BS1aufdf(lngI)).kz) And BIT3) = 0 Then
                                            If BS1aufd(BS1aufdf(lngI)).snr = lngJ Then
                                                BS1aufd(BS1aufdf(lngI)).aptr = piAptr
                                                For lngL As Short = 1 To .iAufdZus
                                                    If BS1zusaufd(lngL).snr = lngJ And BS1zusaufd(lngL).iSchicht = BS1aufd(BS1aufdf(lngI)).iSchicht Then
                                                        BS1zusaufd(lngL).aptr = piAptr
                                                    End If
                                                Next
                                                Exit For
                                            End If
                                        End If
                                    End If
                                Next lngI
                            End If
                        End If
                    End If
                End If
            Next lngK
        End With
        csFehlerzeile = intFehlerzeile
    End Sub

    ''' <summary>
    ''' Marks one connection record with "F" in the array chosen by vart: 0 selects BS0averb, 4 or
    ''' 16 select BS0akverb (its fz field is set, not kz), and 6 or 24 select BS0zverb.
    ''' VTMB_RahmenInit passes kz masked to two bits, and any value not listed here has no effect.
    ''' </summary>
    Sub VTMB_BldverbAufheben(ByRef vptr As Short, ByRef vart As Short, ByRef BS0averb() As Taverbindung, ByRef BS0akverb() As Takverbindung, ByRef BS0zverb() As Tzverbindung)
        Dim intFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6080008
        Select Case vart
            Case 0
                ' A pointer outside the array bounds is ignored silently, with no error.
                If vptr >= LBound(BS0averb) And vptr <= UBound(BS0averb) Then
                    BS0averb(vptr).kz = "F"c
                End If
            Case 4, 16
                If vptr >= LBound(BS0akverb) And vptr <= UBound(BS0akverb) Then
                    BS0akverb(vptr).fz = "F"c
                End If
            Case 6, 24
                If vptr >= LBound(BS0zverb) And vptr <= UBound(BS0zverb) Then
                    BS0zverb(vptr).kz = "F"c
                End If
        End Select
        csFehlerzeile = intFehlerzeile
    End Sub

    ''' <summary>
    ''' Rebuilds BSredFlg from scratch. It handles each overview field whose hz has BIT6 clear,
    ''' taking a side mask from VTMB_PruefeReduzierteFluegel_Beschlag and the width and height of
    ''' the field's "A" outline. It then walks the ring of BS1felds entries and records each
    ''' matching side whose outline dimension lies within one of five eFaKorrBis limits.
    ''' </summary>
    Sub VTMB_PruefeReduzierteFluegel()
        Dim intFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6080010
        Dim lngFlg As Short
        Dim lngStart As Short
        Dim intFlgLaeng As Short
        Dim lngIdx As Short
        Dim intRedIdx As Short
        Dim bytFlgRed(8) As Byte
        Dim bytRed As Byte
        Dim bytIdx As Byte
        Dim blnReduziert As Boolean
        Dim sngBreit As Single
        Dim sngHoch As Single
        Dim tmpecht As New echtkoord
        ' Only odd positions 1, 3, 5 and 7 get a bit, so a side whose yLage divided by 10 gives an
        ' even number never matches the mask.
        bytFlgRed(1) = BIT0
        bytFlgRed(3) = BIT1
        bytFlgRed(5) = BIT2
        bytFlgRed(7) = BIT3
        'BSredFlg
        BSz.iRedFlg = 0
        ' Count is reset to zero; entries are used from index 1 upward as iRedFlg grows.
        ReDim BSredFlg(1)
        Utility.Initialize(BSredFlg)

        With BSz
            For lngFlg = 1 To .feldueb
                If (Asc_C(BSfeldueb(lngFlg).hz) And BIT6) = 0 Then
                    bytRed = VTMB_PruefeReduzierteFluegel_Beschlag(lngFlg)
                    If bytRed > 0 Then
                        'Umriss Breit- und Hochmass
                        GRZ_feld(BSfeldueb(lngFlg).fptr(1), tmpecht, BS1felds, "A", " ", 0, 0, 0, False)
                        ' Both values come from the outline of the field's first BS1felds entry
                        ' and are reused for every side in the ring.
                        sngBreit = tmpecht.ex - tmpecht.ax
                        sngHoch = tmpecht.ey - tmpecht.ay
                        '2011-08-18
                        lngStart = BSfeldueb(lngFlg).fptr(1)
                        lngIdx = lngStart
                        ' When the first entry has BIT2 set in kz, the walk starts at its
                        ' successor. That successor then also becomes the stop point of the loop.
                        If (Asc_C(BS1felds(lngIdx).kz) And BIT2) = BIT2 Then
                            'Nachfolger
                            lngIdx = Nachfolgerflg(lngIdx, BIT2, BS1felds)
                            lngStart = lngIdx
                        End If
                        Do
                            ' Integer division turns the side position into a mask index. For
                            ' example, yLage 50 gives 5, which selects BIT2.
                            bytIdx = BS1felds(lngIdx).yLage \ 10
                            If (bytRed And bytFlgRed(bytIdx)) > 0 Then
                                ' Reset for each side, so a limit found for an earlier side is not
                                ' recorded again.
                                blnReduziert = False
                                Select Case bytFlgRed(bytIdx)
                                    Case 1, 4
                                        ' Limits are tested in index order 0 to 4, and the first
                                        ' one that is not less than the width wins. For example,
                                        ' width 800 with limits 600 and 900 gives index 1. If no
                                        ' limit is reached, the side is not recorded.
                                        For intFlgLaeng = 0 To 4
                                            If sngBreit <= SSKhpfakz(SSKhp(SSKhpv(BS1felds(lngIdx).stdptr).iPtrHP).iPtrFalzKz(2)).eFaKorrBis(intFlgLaeng) Then
                                                blnReduziert = True
                                                intRedIdx = intFlgLaeng
                                                Exit For
                                            End If
                                        Next intFlgLaeng
                                    Case 2, 8
                                        ' Same search as above, but sides whose mask bit is 2 or 8
                                        ' are compared using the outline height.
                                        For intFlgLaeng = 0 To 4
                                            If sngHoch <= SSKhpfakz(SSKhp(SSKhpv(BS1felds(lngIdx).stdptr).iPtrHP).iPtrFalzKz(2)).eFaKorrBis(intFlgLaeng) Then
                                                blnReduziert = True
                                                intRedIdx = intFlgLaeng
                                                Exit For
                                            End If
                                        Next intFlgLaeng
                                    Case 3
                                End Select
                                If blnReduziert Then
                                    BSz.iRedFlg = BSz.iRedFlg + 1
                                    ReDim Preserve BSredFlg(BSz.iRedFlg)
                                    Utility.Initialize(BSredFlg)

                                    ' A field number above 1000 is stored directly as iZwNr.
                                    ' Otherwise it is used as an index into BS1bld, and the snr of
                                    ' that entry is stored.
                                    If BSurfelds(BS1felds(lngIdx).snr).snr > 1000 Then
                                        BSredFlg(BSz.iRedFlg).iZwNr = BSurfelds(BS1felds(lngIdx).snr).snr
                                    Else
                                        BSredFlg(BSz.iRedFlg).iZwNr = BS1bld(BSurfelds(BS1felds(lngIdx).snr).snr).snr
                                    End If
                                    BSredFlg(BSz.iRedFlg).iIdx = intRedIdx
                                    BSredFlg(BSz.iRedFlg).yAnfEcke = Asc_C(BS1felds(lngIdx).anfecke)
                                    BSredFlg(BSz.iRedFlg).yEndEcke = Asc_C(BS1felds(lngIdx).endecke)
                                End If
                            End If
                            ' The loop ends only when the successor chain comes back to lngStart.
                            lngIdx = Nachfolgerflg(lngIdx, BIT2, BS1felds)
                        Loop Until lngIdx = lngStart
                    End If
                End If
            Next lngFlg
        End With

        csFehlerzeile = intFehlerzeile
    End Sub

    ''' <summary>
    ''' Returns &amp;HF for any field number, so every side bit is reported to the caller. The error
    ''' marker is set and restored at once.
    ''' </summary>
    Function VTMB_PruefeReduzierteFluegel_Beschlag(ByRef piFeldNr As Short) As Byte
        Dim intFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6080012
        csFehlerzeile = intFehlerzeile
        Return &HF
    End Function

    ''' <summary>
    ''' Handles frame entries 1 up to the smaller of the count and the array's upper bound. For
    ''' each, it marks the linked fbank and bemerkung records with "F" and releases both
    ''' connections. Afterwards the count drops to zero and the array shrinks to one slot. If that
    ''' smaller value is zero or less, nothing is changed, and that includes the count.
    ''' </summary>
    Sub VTMB_RahmenInit(ByVal piDurchlauf As Short, ByRef BS0zbld As Short, ByRef BS0bld() As Tblendrahmen, ByRef BS0averb() As Taverbindung, ByRef BS0akverb() As Takverbindung, ByRef BS0zverb() As Tzverbindung)
        Dim intFehlerzeile As Integer = csFehlerzeile
        'Initalisierung aller Bearbeitungsfelder
        csFehlerzeile = 6080014

        Dim lngK As Short

        'nicht erlesene Rahmen loeschen
        lngK = Minimum(BS0zbld, UBound(BS0bld))
        If lngK > 0 Then
            For lngI As Short = 1 To lngK
                If BS0bld(lngI).fbptr > 0 Then
                    BSfbank(BS0bld(lngI).fbptr).kz = "F"c
                End If
                If BS0bld(lngI).tptr > 0 Then
                    BSbemerkung(BS0bld(lngI).tptr).kz = "F"c
                End If
                If BS0bld(lngI).vbptr(1) > 0 Then
                    ' The type of connection 1 comes from BIT1 and BIT2 of kz, and the type of
                    ' connection 2 comes from BIT3 and BIT4.
                    VTMB_BldverbAufheben(BS0bld(lngI).vbptr(1), Asc_C(BS0bld(lngI).kz) And (BIT1 Or BIT2), BS0averb, BS0akverb, BS0zverb)
                End If
                If BS0bld(lngI).vbptr(2) > 0 Then
                    VTMB_BldverbAufheben(BS0bld(lngI).vbptr(2), Asc_C(BS0bld(lngI).kz) And (BIT3 Or BIT4), BS0averb, BS0akverb, BS0zverb)
                End If
            Next
            ' The reset comes after the loop because the loop still needs the pointers stored in
            ' the old entries.
            BS0zbld = 0
            ReDim BS0bld(1)
            Utility.Initialize(BS0bld)
        End If
        csFehlerzeile = intFehlerzeile
    End Sub


    ''' <summary>
    ''' Empties the Jalousie area list and, when a system variant is set, marks the result as
    ''' default. It then fills the list according to iVermBasis: 0 uses glass panes, 1 the outer
    ''' sash outline, 2 the inner outline and 3 fixed overall dimensions. Basis 4 and any other
    ''' value leave the list empty, and so does a variant of zero, in which case bDefault is not
    ''' changed.
    ''' </summary>
    Sub Jalousie_DefaultAuswerten()
        Dim intFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6080016
        'Keine Eingabe) JF löschen
        'Bereiche neu anlegen
        BSallgJ(0).iBer = 0
        ReDim BSbereichJ(1)
        Utility.Initialize(BSbereichJ)

        If BSallgJ(0).iSysAusf > 0 Then
            BSallgJ(0).bDefault = True
            '2011-06-30
            Select Case SSJsysausf(BSallgJ(0).iSysAusf).iVermBasis
                Case 0
                    Jalousie_DefaultAuswerten_Glas()
                Case 1
                    Jalousie_DefaultAuswerten_FlgAussen()
                Case 2
                    'innere Flaeche
                    Jalousie_DefaultAuswerten_FlgInnen()
                Case 3
                    Jalousie_DefaultAuswerten_Mass()
                Case 4
                    'sonst nix
            End Select
        End If

        csFehlerzeile = intFehlerzeile
    End Sub

    ''' <summary>
    ''' Adds one BSbereichJ entry, or refills one. System variant, operating type, operating side
    ''' and delivery type come from the input record BSeinJ when piIdxEin is positive. Otherwise
    ''' they come from piSysAusf or the general settings, and from the copied area or the general
    ''' settings. piIdx is a glass number for basis 0, a field number for bases 1 and 2, and 0 for
    ''' basis 3.
    ''' </summary>
    Sub Jalousie_Aufnehmen(ByRef piIdxEin As Short, ByRef piIdx As Short, ByRef piIdNr As Short(), ByRef ptUmriss As echtkoord, Optional ByRef piSysAusf As Short = 0, Optional ByRef piCopyIdx As Short = 0)
        Dim intFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6080018
        Dim lngList, lngI As Short
        Dim tmpsysausf As Short
        Dim tmpBedArt As Short
        Dim tmpBedSeite As Short
        Dim tmpLiefArt As Short
        Dim tmpGriffLage As String = String.Empty
        'Allgemeine JF Bereiche
        If piIdxEin > 0 Then
            '2011-02-17 zuerst
            'SSjsysausf auf PointerEinJ.aus
            tmpsysausf = BSeinJ(piIdxEin).iSysAusf
            tmpBedArt = BSeinJ(piIdxEin).iBedArt
            tmpBedSeite = BSeinJ(piIdxEin).iBedSeite
            tmpLiefArt = BSeinJ(piIdxEin).iLieferArt
        Else
            If piSysAusf > 0 Then
                tmpsysausf = piSysAusf
            Else
                tmpsysausf = BSallgJ(0).iSysAusf
            End If
            If piCopyIdx > 0 Then
                tmpBedArt = BSbereichJ(piCopyIdx).iBedArt
                tmpBedSeite = BSbereichJ(piCopyIdx).iBedSeite
                tmpLiefArt = BSbereichJ(piCopyIdx).iLieferArt
            Else
                tmpBedArt = BSallgJ(0).iBedArt
                ' Operating sides 3 and 4 are worked out from the field's fitting, while other
                ' values are copied unchanged.
                Select Case BSallgJ(0).iBedSeite
                    Case 3, 4
                        'Griff oder Wählhebel
                        tmpBedSeite = Jalousie_Aufnehmen_BedienungAusBeschlag(piIdNr)
                    Case Else
                        tmpBedSeite = BSallgJ(0).iBedSeite
                End Select
                tmpLiefArt = CSaftmerk.iLieferArt(10)
            End If
        End If

        'unbedingt CSaftmerk.iLieferArt zuweisen 2011-07-01
        lngList = SuchinType_BSbereichJF(BSbereichJ, BSallgJ(0).iBer)
        If lngList = 0 Then
            BSallgJ(0).iBer = BSallgJ(0).iBer + 1
            ReDim Preserve BSbereichJ(BSallgJ(0).iBer)
            Utility.Initialize(BSbereichJ)
            lngList = BSallgJ(0).iBer
        Else
            TypeInit(lngList, BSbereichJ)
        End If

        'neue Gruppe eintragen
        BSbereichJ(lngList).sKz = String.Empty
        BSbereichJ(lngList).iIdx = piIdx
        BSbereichJ(lngList).tUmriss = ptUmriss.Clone
        BSbereichJ(lngList).iSysAusf = tmpsysausf
        BSbereichJ(lngList).iBedArt = tmpBedArt
        BSbereichJ(lngList).iBedSeite = tmpBedSeite
        BSbereichJ(lngList).iLieferArt = tmpLiefArt
        'Status auf Vermassung

        BSbereichJ(lngList).iVermBasis = SSJsysausf(tmpsysausf).iVermBasis
        'IdNr
        For lngI = 0 To 3
            BSbereichJ(lngList).iIdNr(lngI) = piIdNr(lngI)
        Next lngI
        'Bemassung Standard
        'Breite - Allgemein - Horz
        BSbereichJ(lngList).eKorrStdBrHo(1) = SSJsysausf(tmpsysausf).eKorrMass(0) + SSJsysausf(tmpsysausf).eKorrMass(1)
        'Hoehe - Allgemein - Vert
        BSbereichJ(lngList).eKorrStdBrHo(0) = SSJsysausf(tmpsysausf).eKorrMass(2) + SSJsysausf(tmpsysausf).eKorrMass(3)

        'bedienseite
        BSbereichJ(lngList).eKorrStdBrHo(0) = BSbereichJ(lngList).eKorrStdBrHo(0) + SSJbed(tmpBedArt).eKorrMassBedienSeite

        ' Only bases 1 and 2 pass a field number as piIdx, so BSfeldupd is read only there. Grip
        ' position "3" with side 1, or "4" with side 2, adds eDiffGriff to the height correction.
        Select Case SSJsysausf(tmpsysausf).iVermBasis
            Case 1, 2
                If BSfeldupd(piIdx).bptr > 0 Then
                    tmpGriffLage = MBBS_GriffLage(piIdx)
                    If (tmpGriffLage = "3" And tmpBedSeite = 1) Or (tmpGriffLage = "4" And tmpBedSeite = 2) Then
                        BSbereichJ(lngList).eKorrStdBrHo(0) = BSbereichJ(lngList).eKorrStdBrHo(0) + SSJsysausf(tmpsysausf).eDiffGriff
                    End If
                End If
            Case Else
                'nix
        End Select

        '2010-10-11
        'Bemassung in Abhängigkeit
        '.iVermBasis = 3 Bemaßung am AFF
        If piIdxEin > 0 Then
            'Korrekturwert
            BSbereichJ(lngList).eKorrBrHo(0) = BSeinJ(piIdxEin).eKorrBrHo(0)
            BSbereichJ(lngList).eKorrBrHo(1) = BSeinJ(piIdxEin).eKorrBrHo(1)
        Else
            Select Case SSJsysausf(tmpsysausf).iVermBasis
                Case 3
                    BSbereichJ(lngList).eKorrBrHo(0) = ptUmriss.ex - ptUmriss.ax
                    BSbereichJ(lngList).eKorrBrHo(1) = ptUmriss.ey - ptUmriss.ay
                Case Else
                    If piCopyIdx > 0 Then
                        '2011-05-27
                        'Kopie Nummer
                        'Korrekturwert
                        BSbereichJ(lngList).eKorrBrHo(0) = BSbereichJ(piCopyIdx).eKorrBrHo(0)
                        BSbereichJ(lngList).eKorrBrHo(1) = BSbereichJ(piCopyIdx).eKorrBrHo(1)
                    Else
                        'Korrekturwert
                        BSbereichJ(lngList).eKorrBrHo(0) = 0
                        BSbereichJ(lngList).eKorrBrHo(1) = 0
                    End If
            End Select
        End If
        csFehlerzeile = intFehlerzeile
    End Sub

    ''' <summary>
    ''' Starts from the general operating side minus 2, so 3 becomes 1 and 4 becomes 2. If the field
    ''' found from piIdNr(0) and piIdNr(1) has a fitting whose short name, in upper case, has a "D"
    ''' in its first three characters, then an "L" anywhere in that name gives 1 and otherwise an
    ''' "R" gives 2. The L test comes first.
    ''' </summary>
    Function Jalousie_Aufnehmen_BedienungAusBeschlag(ByVal piIdNr As Short()) As Short
        Dim intFehlerzeile As Integer = csFehlerzeile
        'Lage BSC fuer Glas ermitteln
        csFehlerzeile = 6080019
        Dim lngTmp, tmpFeldPtr As Short
        Dim tmpBeschk As String = String.Empty
        Dim tmpGriffL As String = String.Empty

        Jalousie_Aufnehmen_BedienungAusBeschlag = BSallgJ(0).iBedSeite - 2

        tmpFeldPtr = ALLG_FeldAusEbeneRang(StringTools.Chr(piIdNr(0)), StringTools.Chr(piIdNr(1)))

        'schon aktualisier?
        If tmpFeldPtr > 0 Then
            If BSfeldupd(tmpFeldPtr).bptr > 0 Then
                'wenn Beschlag vorhanden
                tmpBeschk = StringTools.UCase(BSbeschlag(BSfeldupd(tmpFeldPtr).bptr).sBildKbez)
                If InStr(Left(tmpBeschk, 3), "D") > 0 Then
                    'Drehgriff muss es sein
                    If InStr(tmpBeschk, "L") > 0 Then
                        '--Bedienen von links
                        Jalousie_Aufnehmen_BedienungAusBeschlag = 1
                    ElseIf InStr(tmpBeschk, "R") > 0 Then
                        Jalousie_Aufnehmen_BedienungAusBeschlag = 2
                    Else
                        'eigentlich nicht
                    End If
                End If
            End If

        End If
        csFehlerzeile = intFehlerzeile
    End Function


    ''' <summary>
    ''' Goes round the glass ring of each active field, starting from gptr(1) and following wptr.
    ''' Every pane in the ring raises the position counter, but only panes with BIT7 set in kz are
    ''' recorded. Their position in the ring becomes intIdNr(2), so a flagged third pane is recorded
    ''' as 3. intIdNr(3) is never written here and stays 0.
    ''' </summary>
    Sub Jalousie_DefaultAuswerten_Glas()
        Dim intFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6080020
        Dim lngFlg, lngList, lngGlsStart, lngGls As Short
        Dim intIdNr(3) As Short
        Dim tmpUmriss As New echtkoord

        With BSz
            For lngFlg = 1 To .feldueb

                If JF_DefaultAuswerten_FeldAktiv(1, lngFlg) Then
                    ' The count restarts for each field, so pane positions are counted within one
                    ' field only.
                    lngList = 0
                    'IdnrFlg
                    intIdNr(0) = Asc_C(BSfeldueb(lngFlg).ebene)
                    intIdNr(1) = Asc_C(BSfeldueb(lngFlg).rang)
                    'alle Glaesser pruefen

                    '2011-02-23 L-Bauteil?
                    lngGlsStart = BSfeldueb(lngFlg).gptr(1)
                    lngGls = lngGlsStart
                    If lngGls > 0 Then
                        Do
                            lngList = lngList + 1
                            If (Asc_C(BSglas(lngGls).kz) And BIT7) > 0 Then
                                '2011-08-09
                                intIdNr(2) = lngList
                                tmpUmriss = Jalousie_Glas_Minmax(lngGls)
                                Jalousie_Aufnehmen(0, lngGls, intIdNr, tmpUmriss)
                            End If
                            lngGls = BSglas(lngGls).wptr
                        Loop Until lngGls = lngGlsStart
                    End If
                End If
            Next lngFlg
        End With
        csFehlerzeile = intFehlerzeile
    End Sub

    ''' <summary>
    ''' Goes once round the pane's ring of sides and takes the deduction for courses 1, 3, 5 and 7.
    ''' It then shrinks the GRZ_glas outline by those deductions. For example, ax 0 and ex 1000 with
    ''' deductions of 12 for course 1 and course 5 give 12 to 988. A course that does not occur
    ''' keeps a deduction of zero.
    ''' </summary>
    Function Jalousie_Glas_Minmax(ByRef piGlasNr As Short) As echtkoord
        Dim intFehlerzeile As Integer = csFehlerzeile
        'Glas
        csFehlerzeile = 6080022
        Dim lngGSiStart As Short
        Dim lngGSi As Short
        Dim sngAbz(3) As Single
        Dim tmpecht As New echtkoord

        'Abstaende oben Unten links rechts
        'obere und untere abstand
        lngGSiStart = BSglas(piGlasNr).aptr
        lngGSi = lngGSiStart

        Do
            Select Case BSglasseite(lngGSi).sKurs
                Case "1"c
                    sngAbz(2) = BSglasseite(lngGSi).abzglas
                Case "3"c
                    sngAbz(0) = BSglasseite(lngGSi).abzglas
                Case "5"c
                    sngAbz(3) = BSglasseite(lngGSi).abzglas
                Case "7"c
                    sngAbz(1) = BSglasseite(lngGSi).abzglas
            End Select


            lngGSi = BSglasseite(lngGSi).wptr
        Loop Until lngGSi = lngGSiStart
        '2011-03-17
        '        inkl. Umriss
        'Lichte Umrissmaße
        GRZ_glas(piGlasNr, tmpecht, " ", 0, 0, 0, False, False)
        tmpecht.ax = tmpecht.ax + sngAbz(2)
        tmpecht.ex = tmpecht.ex - sngAbz(3)

        'oben
        tmpecht.ay = tmpecht.ay + sngAbz(1)
        'unten
        tmpecht.ey = tmpecht.ey - sngAbz(0)

        Jalousie_Glas_Minmax = tmpecht
        csFehlerzeile = intFehlerzeile
    End Function

    ''' <summary>
    ''' Records one area per active field that ALLG_Feld_Rechteck accepts with BIT2, using the
    ''' field's "A" outline and its field number as piIdx.
    ''' </summary>
    Sub Jalousie_DefaultAuswerten_FlgAussen()
        Dim intFehlerzeile As Integer = csFehlerzeile
        '2011-02-28
        'Nur die Beschlaege auf der Flügelaussenseite
        csFehlerzeile = 6080024
        Dim lngFlg As Short
        Dim intIdNr(3) As Short
        Dim tmpUmriss As New echtkoord
        Dim tmpGls As Short
        Dim intI As Short

        With BSz
            For lngFlg = 1 To .feldueb
                If JF_DefaultAuswerten_FeldAktiv(1, lngFlg) Then
                    'Rechteck
                    If ALLG_Feld_Rechteck(lngFlg, BIT2) Then
                        'Idnr
                        JF_IdNr_Feld(lngFlg, intIdNr)
                        GRZ_feld(BSfeldueb(lngFlg).fptr(1), tmpUmriss, BS1felds, "A", " ", 0, 0, 0, False)
                        Jalousie_Aufnehmen(0, lngFlg, intIdNr, tmpUmriss)
                    End If
                End If
            Next lngFlg
        End With


        csFehlerzeile = intFehlerzeile
    End Sub

    ''' <summary>
    ''' Works like the outer variant, but checks the rectangle with BIT0 and takes the "I" outline
    ''' of the field instead of "A".
    ''' </summary>
    Sub Jalousie_DefaultAuswerten_FlgInnen()
        Dim intFehlerzeile As Integer = csFehlerzeile
        '2011-02-17
        'Innere Flaeche > Umriss
        csFehlerzeile = 6080026
        Dim lngFlg As Short
        Dim intIdNr(3) As Short
        Dim tmpUmriss As New echtkoord

        With BSz
            For lngFlg = 1 To .feldueb
                If JF_DefaultAuswerten_FeldAktiv(1, lngFlg) Then
                    'Rechteck
                    If ALLG_Feld_Rechteck(lngFlg, BIT0) Then
                        'Idnr
                        JF_IdNr_Feld(lngFlg, intIdNr)
                        GRZ_feld(BSfeldueb(lngFlg).fptr(1), tmpUmriss, BS1felds, "I", " ", 0, 0, 0, False)
                        '2011-10-07
                        Jalousie_Aufnehmen(0, lngFlg, intIdNr, tmpUmriss)
                    End If
                End If
            Next lngFlg
        End With
        csFehlerzeile = intFehlerzeile
    End Sub

    ''' <summary>
    ''' Records one area spanning from the origin to the overall width vbldrutab(1) and height
    ''' vbldrutab(2). All identification values are zero and piIdx is 0. Jalousie_DefaultAuswerten
    ''' passes no variant, so Jalousie_Aufnehmen uses the general one.
    ''' </summary>
    Sub Jalousie_DefaultAuswerten_Mass(Optional ByRef piSysAusf As Short = 0)
        Dim intFehlerzeile As Integer = csFehlerzeile
        'Masse
        csFehlerzeile = 6080028
        'IdnrZeile
        Dim intIdNr(3) As Short
        'umriss
        Dim tmpUmriss As New echtkoord
        tmpUmriss.ax = 0
        tmpUmriss.ex = vbldrutab(1).wert
        tmpUmriss.ay = 0
        tmpUmriss.ey = vbldrutab(2).wert

        Jalousie_Aufnehmen(0, 0, intIdNr, tmpUmriss, piSysAusf)

        csFehlerzeile = intFehlerzeile
    End Sub

    ''' <summary>
    ''' A positive iDefaultAusEingabe minus 100 is used as the mode, and otherwise iDefault is used;
    ''' for example 101 gives 1. Mode 0 accepts every field, mode 1 only fields whose hz has BIT6
    ''' clear, and mode 2 only fields with BIT6 set. Any other mode accepts none. Jalousie tables
    ''' are read when piWas is 1, and Fliegengitter tables for any other value.
    ''' </summary>
    Function JF_DefaultAuswerten_FeldAktiv(ByRef piWas As Short, ByRef piFeldNr As Short) As Boolean
        '   1
        '   Jalousie
        '   2
        '   Fliegengitter

        Dim intFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6080030
        JF_DefaultAuswerten_FeldAktiv = False

        Dim lngWh As Short

        'Eingabe oder Systemvoreinstellung
        If piWas = 1 Then
            If SSJsys(BSallgJ(0).iSys).iDefaultAusEingabe > 0 Then
                '- die OFFSET-Konstante 100 abziehen
                lngWh = SSJsys(BSallgJ(0).iSys).iDefaultAusEingabe - 100
            Else
                lngWh = SSJsys(BSallgJ(0).iSys).iDefault
            End If
        Else
            If SSFsys(BSallgF(0).iSys).iDefaultAusEingabe > 0 Then
                lngWh = SSFsys(BSallgF(0).iSys).iDefaultAusEingabe - 100
            Else
                lngWh = SSFsys(BSallgF(0).iSys).iDefault
            End If
        End If
        'lngwh 0 Alle
        Select Case lngWh
            Case 0
                JF_DefaultAuswerten_FeldAktiv = True
            Case 1  '2 = nur geschlossen
                If (Asc_C(BSfeldueb(piFeldNr).hz) And BIT6) = 0 Then
                    JF_DefaultAuswerten_FeldAktiv = True
                End If
            Case 2  '3 = nur offen
                If (Asc_C(BSfeldueb(piFeldNr).hz) And BIT6) > 0 Then
                    JF_DefaultAuswerten_FeldAktiv = True
                End If
            Case Else
                'nix
        End Select
        csFehlerzeile = intFehlerzeile
    End Function

#Region "Fliegengitter"
    ''' <summary>
    ''' Areas that exist and were not produced as defaults only get their outlines updated.
    ''' Otherwise an existing input record is evaluated, and without one the defaults are rebuilt,
    ''' so default areas are recreated on every pass.
    ''' </summary>
    Sub Fliegengitter_Auswerten()
        Dim intFehlerzeile As Integer = csFehlerzeile
        'Default oder Überschreiben
        csFehlerzeile = 6080032
        If BSallgF(0).iBer > 0 And BSallgF(0).bDefault = False Then
            'Umrissaktualisierung
            Call Fliegengitter_UmrissUpdaten()
        Else
            'Default
            If BSallgF(0).iEin > 0 Then
                Call Fliegengitter_EingabeAuswerten()
            Else
                Call Fliegengitter_DefaultAuswerten()
            End If
        End If

        csFehlerzeile = intFehlerzeile
    End Sub

    ''' <summary>
    ''' Follows the Jalousie default routine using the Fliegengitter tables. Basis 0 and 1 select
    ''' the two frame routines and 2 selects the fixed-dimension routine. Basis 4, and any other
    ''' value including 3, leaves the list empty.
    ''' </summary>
    Sub Fliegengitter_DefaultAuswerten()
        Dim intFehlerzeile As Integer = csFehlerzeile
        'Keine Eingabe) FG löschen
        'Bereiche neu anlegen
        csFehlerzeile = 6080034
        BSallgF(0).iBer = 0
        ReDim BSbereichF(1)
        Utility.Initialize(BSbereichF)

        If BSallgF(0).iSysAusf > 0 Then
            BSallgF(0).bDefault = True
            'allgemeine rechtecke...etc 2011-03-17
            Select Case SSFsysausf(BSallgF(0).iSysAusf).iVermBasis
                Case 0
                    Fliegengitter_DefaultAuswerten_BldOhneStulp()
                Case 1
                    Fliegengitter_DefaultAuswerten_BldMitStulp()
                Case 2
                    Fliegengitter_DefaultAuswerten_Mass()
                Case 4
                    'sonst nix
            End Select
        End If

        csFehlerzeile = intFehlerzeile
    End Sub

#End Region


End Module
