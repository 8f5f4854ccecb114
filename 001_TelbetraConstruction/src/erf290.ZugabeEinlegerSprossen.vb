' Fills the shared record mtZugabeLg(0) with per-end width and fold data for an insert, a sash
' meeting rail (Stulp) or a bar, and fills gtSpezDat with each end's corner joint code and formula
' indices. Every routine handles two ends: source index 1 and 2 map to slot 0 and 1 of the eGP,
' eGF, eFF, eBL and eEP arrays. Einl_Daten and Spr_Daten skip any end whose gtSpezDat.sEckvb
' starts with "G". The FormelnLesen routines are what write that code here, so they run before the
' matching Daten call. Each Daten routine rebuilds mtZugabeLg, so only the most recent call's
' result survives.
Imports System.Windows.Forms

Imports Telbetra.Construction.Types
Imports Telbetra.Construction.Utility
Imports Telbetra.Framework
Imports Telbetra.Framework.Win32ApiTypesAndDeclarations
Imports Telbetra.Framework.Properties

Partial Public Module erf290

    ''' <summary>
    ''' For each corner, takes width (eGP) and fold values (eGF, eFF) from whatever the insert's
    ''' joint at BS0einl(piIdx).vbptr(i) meets: a topmost insert, a post, a frame, a bar or the
    ''' field's own profile. Pointers above 5000 hold an insert or bar index plus 5000, and snr
    ''' values above 1000 hold a post number plus 1000; e.g. 5003 selects element 3 and 1002 selects
    ''' post 2. With gtSchalter.bBearbeitenBldEinleger set, the eBi fold fields are read; otherwise
    ''' the eVg ones are.
    ''' </summary>
    Public Sub VSTI_ProfilDaten_Zugabe_Einl_Daten(ByVal pbZusEinl As Boolean, ByVal piIdx As Short,
                                                  ByRef BS0einl() As Teinleger)

        ' Saves the caller's error marker so it can be restored on normal exit; an exception
        ' leaves this routine's marker in place.
        Dim iFehlerzeileAlt As Integer = csFehlerzeile

        csFehlerzeile = 6037120

        Dim iEinleger As Short
        Dim iIdxZwi As Short
        Dim iStdPtr As Short
        Dim iIdxFeld As Short
        Dim iIdxFeldEbene As Short
        Dim iEinlPtr As Short
        Dim iSprbenPtr As Short
        Dim iSnrStd As Short
        Dim iIdxSpr As Short
        Dim iStulp As Short
        Dim iVariante As Short
        Dim iStdPtrStulp(2) As Short
        Dim i As Short
        Dim bRechn As Boolean
        Dim bL As Boolean
        Dim bR As Boolean
        Dim bLinks As Boolean

        ' Discards any earlier result. The array is rebuilt with one element, so any slot not
        ' assigned below keeps its Initialize value, for example both slots of a corner skipped by
        ' the G test.
        ReDim mtZugabeLg(0)
        Initialize(mtZugabeLg)

        ' For a regular insert, iEinleger becomes the 1-based position of piIdx in
        ' BS1einlf(1..BS1fz.einlf); e.g. BS1einlf = 7, 4, 9 and piIdx 4 give 2. With pbZusEinl set
        ' or no match, it stays 0. It is only passed on to the topmost-insert lookup.
        If pbZusEinl = False Then
            iIdxZwi = BS1fz.einlf
            For i = 1 To iIdxZwi
                If BS1einlf(i) = piIdx Then
                    iEinleger = i
                    Exit For
                End If
            Next
        End If

        ' The bit value 1 of the insert's kz is handed to the mode-1 call of the switch routine;
        ' the mode-2 call follows after the corner loop.
        If (Asc_C(BS0einl(piIdx).kz) And 1) = 1 Then
            Call ALLG_SetzeHoleSchalterBldeinleger(1, True)
        Else
            Call ALLG_SetzeHoleSchalterBldeinleger(1, False)
        End If

        ' The bit value 128 of kz becomes the side flag passed to both ALLG_EINL_ObersterEinleger
        ' calls.
        bL = (Asc_C(BS0einl(piIdx).kz) And 128) > 0

        'Die Schleife unten durchläuft die beiden Ecken

        For i = 1 To 2
            ' A corner whose joint code starts with G gets no values at all.
            If Left(gtSpezDat.sEckvb(i), 1) <> "G" Then
                ' Reset for each corner, so a pointer found at corner 1 cannot carry over to
                ' corner 2 when the neighbour has no inserts and the lookup is skipped.
                iEinlPtr = 0
                ' First element number of the joint record. In the bar branch below, the same
                ' number is reused as an index into BSsprteinl.
                iIdxFeld = BS1iverb(BS0einl(piIdx).vbptr(i)).tnr(1)

                If gtSchalter.bBearbeitenBldEinleger = True Then
                    ' A joint with kz bit 1 contributes explicit zeros for the width and both fold
                    ' values.
                    If (Asc_C(BS1iverb(BS0einl(piIdx).vbptr(i)).kz) And 1) > 0 Then
                        'Nix...
                        mtZugabeLg(0).eGP(i - 1) = 0
                        mtZugabeLg(0).eGF(i - 1) = 0
                        mtZugabeLg(0).eFF(i - 1) = 0
                    Else
                        If BS1bldfelds(iIdxFeld).iAnzEinl > 0 Then
                            iEinlPtr = ALLG_EINL_ObersterEinleger(bL,
                                                                  BS1bldfelds(iIdxFeld).iErfFeld,
                                                                  BS1bldfelds(iIdxFeld).iErfSeite, 0, iEinleger,
                                                                  BS1bld, BS1felds, BS1einlf, BS0einl,
                                                                  True, False, 0)
                        End If

                        ' Above 5000 the lookup found an insert. Subtracting 5000 gives its
                        ' BS0einl index, and its width and the eBi values of its main profile's
                        ' first fold code are taken.
                        If iEinlPtr > 5000 Then
                            iIdxSpr = iEinlPtr - 5000
                            iStdPtr = BS0einl(iIdxSpr).stdptr

                            mtZugabeLg(0).eGP(i - 1) = BS0einl(iIdxSpr).breite

                            ' Chain used throughout: standard pointer to SSKhpv entry, then main
                            ' profile in SSKhp, then its fold code, then the SSKhpfakz record that
                            ' holds the fold value and the fold formula.
                            mtZugabeLg(0).eGF(i - 1) = SSKhpfakz(SSKhp(SSKhpv(iStdPtr).iPtrHP).iPtrFalzKz(1)).eBiFalz
                            mtZugabeLg(0).eFF(i - 1) = SSKhpfakz(SSKhp(SSKhpv(iStdPtr).iPtrHP).iPtrFalzKz(1)).eBiFalzFormel
                        Else
                            'Die Nummer des Blendrahmens ermitteln (Unterscheiden: Ist es ein Blendrahmen
                            'ein Pfosten, ein Stulp oder ein Sprosse/System)

                            If BS1bldfelds(iIdxFeld).iSnr > 1000 Then
                                'Position im Blendrahmen/Pfostenzuordnungsarray bestimmen
                                iSnrStd = BS1bldfelds(iIdxFeld).iSnr - 1000

                                'Speichern der Breite des Pfostens
                                mtZugabeLg(0).eGP(i - 1) = BS1prs(iSnrStd).breite

                                'Falzabh. Vorgabe für dieses Element von der Sprosse aus dem nördlich oder
                                'östlich angrenzenden Feld
                                bRechn = ALLG_LinksOben(BS1bldfelds(iIdxFeld).sKurs, BS1bldfelds(iIdxFeld).tInnen, 0, False)

                                ' A post whose stdptr exceeds 5000 comes from a system.
                                ' ALLG_PRS_KUNST_SystemStdPtrLR fills both side pointers in
                                ' iStdPtrStulp, and bRechn picks element 1 or 2.
                                If BS1prs(iSnrStd).stdptr > 5000 Then
                                    Call ALLG_PRS_KUNST_SystemStdPtrLR(iSnrStd, BS1z, BS1pfueb, BS1pfteil, iStdPtrStulp, 0, 0, 0)

                                    If bRechn = True Then
                                        iStdPtr = iStdPtrStulp(1)
                                    Else
                                        iStdPtr = iStdPtrStulp(2)
                                    End If

                                    mtZugabeLg(0).eGF(i - 1) = SSKhpfakz(SSKhp(SSKhpv(iStdPtr).iPtrHP).iPtrFalzKz(1)).eBiFalz
                                    mtZugabeLg(0).eFF(i - 1) = SSKhpfakz(SSKhp(SSKhpv(iStdPtr).iPtrHP).iPtrFalzKz(1)).eBiFalzFormel
                                Else
                                    ' A plain post chooses its fold code by side instead:
                                    ' yIdxFaKz(1) when bRechn is True, otherwise yIdxFaKz(2).
                                    If bRechn = True Then
                                        mtZugabeLg(0).eGF(i - 1) = SSKhpfakz(SSKhp(SSKhpv(BS1prs(iSnrStd).stdptr).iPtrHP).iPtrFalzKz(BS1prs(iSnrStd).yIdxFaKz(1))).eBiFalz
                                        mtZugabeLg(0).eFF(i - 1) = SSKhpfakz(SSKhp(SSKhpv(BS1prs(iSnrStd).stdptr).iPtrHP).iPtrFalzKz(BS1prs(iSnrStd).yIdxFaKz(1))).eBiFalzFormel
                                    Else
                                        mtZugabeLg(0).eGF(i - 1) = SSKhpfakz(SSKhp(SSKhpv(BS1prs(iSnrStd).stdptr).iPtrHP).iPtrFalzKz(BS1prs(iSnrStd).yIdxFaKz(2))).eBiFalz
                                        mtZugabeLg(0).eFF(i - 1) = SSKhpfakz(SSKhp(SSKhpv(BS1prs(iSnrStd).stdptr).iPtrHP).iPtrFalzKz(BS1prs(iSnrStd).yIdxFaKz(2))).eBiFalzFormel
                                    End If
                                End If
                            Else
                                'Speichern der Breite des Rahmens
                                iSnrStd = BS1bldfelds(iIdxFeld).iSnr
                                ' Here iSnr is at most 1000 and serves directly as the frame index
                                ' into BS1bld.
                                mtZugabeLg(0).eGP(i - 1) = BS1bld(iSnrStd).breite

                                'Falzabh. Vorgabe für dieses Element von der Sprosse aus dem nördlich oder
                                'östlich angrenzenden Feld

                                mtZugabeLg(0).eGF(i - 1) = SSKhpfakz(SSKhp(SSKhpv(BS1bld(iSnrStd).stdptr).iPtrHP).iPtrFalzKz(1)).eBiFalz
                                mtZugabeLg(0).eFF(i - 1) = SSKhpfakz(SSKhp(SSKhpv(BS1bld(iSnrStd).stdptr).iPtrHP).iPtrFalzKz(1)).eBiFalzFormel
                            End If
                        End If
                    End If
                Else
                    ' Joint kz bit 2 marks a bar neighbour. iIdxFeld is mapped through BSsprteinl
                    ' to a BSspr index and then reused for BSspr.
                    If (Asc_C(BS1iverb(BS0einl(piIdx).vbptr(i)).kz) And 2) > 0 Then
                        iIdxFeld = BSsprteinl(iIdxFeld).iIdxSpr

                        'Speichern der Breite der Sprosse
                        mtZugabeLg(0).eGP(i - 1) = BSspr(iIdxFeld).breite

                        'Anzahl der Stulpe

                        'Abfrage --> Anzahl der Stulpe

                        If (Asc_C(BSspr(iIdxFeld).kztyp) And 128) = 128 Then
                            ' kztyp bit 128 selects the second entry of qptr and variante,
                            ' otherwise the first; this is the same rule as
                            ' VSTI_ProfilDaten_Zugabe_Spr_StdPtr.
                            iStulp = 2
                        Else
                            iStulp = 1
                        End If

                        iSprbenPtr = SPR_IndexBenutzerAusBSspr(iIdxFeld)

                        iStdPtr = BSsprbenutzer(iSprbenPtr).daten.qptr(iStulp)

                        ' A zero qptr means no explicit profile, so the standard pointer comes
                        ' from the first entry of the chosen SSKsprvar variant.
                        If iStdPtr = 0 Then
                            'p1354=0 ==> Suche nach Standartsprosse
                            iVariante = BSsprbenutzer(iSprbenPtr).daten.variante(iStulp)
                            iStdPtr = SSKsprvar(iVariante).iStdPtr(1)
                        End If

                        mtZugabeLg(0).eGF(i - 1) = SSKhpfakz(SSKhp(SSKhpv(iStdPtr).iPtrHP).iPtrFalzKz(1)).eVgFalz
                        mtZugabeLg(0).eFF(i - 1) = SSKhpfakz(SSKhp(SSKhpv(iStdPtr).iPtrHP).iPtrFalzKz(1)).eVgFalzFormel
                    Else
                        ' Field for the insert's level and rank. It is the first argument of the
                        ' topmost-insert lookup and the BSfeldueb index for the hz test below.
                        iIdxFeldEbene = ALLG_FeldAusEbeneRang(BS0einl(piIdx).ebene, BS0einl(piIdx).rang)
                        'Daten vom Einleger
                        If BS1felds(iIdxFeld).anzeinl > 0 Then
                            iEinlPtr = ALLG_EINL_ObersterEinleger(bL,
                                                                  iIdxFeldEbene, iIdxFeld, 0, iEinleger,
                                                                  BS1bld, BS1felds, BS1einlf, BS0einl,
                                                                  True, False, 0)
                        End If

                        If iEinlPtr > 5000 Then
                            iIdxSpr = iEinlPtr - 5000
                            iStdPtr = BS0einl(iIdxSpr).stdptr

                            mtZugabeLg(0).eGP(i - 1) = BS0einl(iIdxSpr).breite

                            mtZugabeLg(0).eGF(i - 1) = SSKhpfakz(SSKhp(SSKhpv(iStdPtr).iPtrHP).iPtrFalzKz(1)).eVgFalz
                            mtZugabeLg(0).eFF(i - 1) = SSKhpfakz(SSKhp(SSKhpv(iStdPtr).iPtrHP).iPtrFalzKz(1)).eVgFalzFormel
                        Else
                            ' hz bit 64 routes to the post or frame found through BSurfelds.
                            ' Without it, the field's own width and profile are used.
                            If (Asc_C(BSfeldueb(iIdxFeldEbene).hz) And 64) = 64 Then
                                'handelt es sich bei dem Feld durchlaufenden Pfosten wirklich um einen
                                If BSurfelds(BS1felds(iIdxFeld).snr).snr > 0 Then
                                    'Position im Blendrahmen/Pfostenzuordnungsarray bestimmen
                                    If BSurfelds(BS1felds(iIdxFeld).snr).snr > 1000 Then
                                        ' A BSurfelds snr of 0 sets nothing for this corner. Above
                                        ' 1000 it is a post number plus 1000; e.g. 1004 gives post
                                        ' 4.
                                        iSnrStd = BSurfelds(BS1felds(iIdxFeld).snr).snr - 1000

                                        'Speichern der Breite des Pfostens
                                        mtZugabeLg(0).eGP(i - 1) = BS1prs(iSnrStd).breite

                                        'Falzabh. Vorgabe für dieses Element von der Sprosse aus dem nördlich oder
                                        'östlich angrenzenden Feld
                                        bRechn = ALLG_LinksOben(BS1felds(iIdxFeld).kurs, BS1felds(iIdxFeld).aussen, 0, False)

                                        If BS1prs(iSnrStd).stdptr > 5000 Then
                                            Call ALLG_PRS_KUNST_SystemStdPtrLR(iSnrStd, BS1z, BS1pfueb, BS1pfteil, iStdPtrStulp, 0, 0, 0)

                                            If bRechn = True Then
                                                ' In these calls STDK_FalzBld or STDK_FalzPfosten
                                                ' returns the fold value for eGF. eFF is only passed
                                                ' to them as an argument and is not assigned in this
                                                ' method.
                                                mtZugabeLg(0).eGF(i - 1) = STDK_FalzBld(0, iSnrStd, 1, iStdPtrStulp(1), mtZugabeLg(0).eFF(i - 1), BS1bld, BS1prs)
                                            Else
                                                mtZugabeLg(0).eGF(i - 1) = STDK_FalzBld(0, iSnrStd, 2, iStdPtrStulp(2), mtZugabeLg(0).eFF(i - 1), BS1bld, BS1prs)
                                            End If
                                        Else
                                            If bRechn = True Then
                                                mtZugabeLg(0).eGF(i - 1) = STDK_FalzPfosten(iSnrStd, 1, BS1prs(iSnrStd).stdptr, mtZugabeLg(0).eFF(i - 1), BS1prs)
                                            Else
                                                mtZugabeLg(0).eGF(i - 1) = STDK_FalzPfosten(iSnrStd, 2, BS1prs(iSnrStd).stdptr, mtZugabeLg(0).eFF(i - 1), BS1prs)
                                            End If
                                        End If
                                    Else
                                        ' An snr from 1 to 1000 is used directly as the frame
                                        ' index.
                                        iSnrStd = BSurfelds(BS1felds(iIdxFeld).snr).snr

                                        'Speichern der Breite des Rahmens
                                        mtZugabeLg(0).eGP(i - 1) = BS1bld(iSnrStd).breite

                                        'Falzabh. Vorgabe für dieses Element von der Sprosse aus dem nördlich oder
                                        'östlich angrenzenden Feld
                                        mtZugabeLg(0).eGF(i - 1) = STDK_FalzBld(iSnrStd, 0, 0, BS1bld(iSnrStd).stdptr, mtZugabeLg(0).eFF(i - 1), BS1bld, BS1prs)
                                    End If
                                End If
                            Else
                                ' Fallback: the field's own width and the eVg values of its
                                ' profile's first fold code.
                                mtZugabeLg(0).eGP(i - 1) = BS1felds(iIdxFeld).breite
                                iStdPtr = BS1felds(iIdxFeld).stdptr

                                mtZugabeLg(0).eGF(i - 1) = SSKhpfakz(SSKhp(SSKhpv(iStdPtr).iPtrHP).iPtrFalzKz(1)).eVgFalz
                                mtZugabeLg(0).eFF(i - 1) = SSKhpfakz(SSKhp(SSKhpv(iStdPtr).iPtrHP).iPtrFalzKz(1)).eVgFalzFormel
                            End If
                        End If
                    End If
                End If
            End If
        Next

        ' The mode-2 call comes after both corners and pairs with the mode-1 call made before the
        ' loop.
        Call ALLG_SetzeHoleSchalterBldeinleger(2, True)

        csFehlerzeile = iFehlerzeileAlt

    End Sub

    ''' <summary>
    ''' For both ends of the meeting rail in field piIdx, reads the corner joint code and resolves
    ''' the formula indices of main profile piStdPtr into gtSpezDat, for a following Daten call to
    ''' use.
    ''' </summary>
    Public Sub VSTI_ProfilDaten_Zugabe_Stulp_FormelnLesen(ByVal piFeldNr As Short, ByVal piIdx As Short, ByVal pbStulpZusatzprofil As Boolean, ByVal piStdPtr As Short)
        Dim iFehlerzeileAlt As Integer = csFehlerzeile

        csFehlerzeile = 6037122

        Dim sEckVb As String
        Dim iIdxEifu As Short
        Dim iIdxEcke As Short
        Dim iMgCode As Short
        Dim i As Short

        For i = 1 To 2
            ' Each end starts with an empty code and zeroed indices, so an end where no corner is
            ' found keeps nothing from the previous end.
            sEckVb = ""
            gtSpezDat.iIdxf(i) = 0
            gtSpezDat.iEckVbTyp(i) = 0
            ' The field's BSurfelds snr minus 1000, which is the post number under the 1000 offset
            ' used in this module. It is the same for both ends.
            iMgCode = BSurfelds(BS1felds(piIdx).snr).snr - 1000

            iIdxEcke = ALLG_EckPtrStulp(1, iMgCode, piFeldNr, piIdx, i, BS1felds, pbStulpZusatzprofil)

            If iIdxEcke > 0 Then
                ' The stored joint code goes through VERB_Getauscht before it is used and stored.
                sEckVb = VERB_Getauscht(STDK_Eckverb_Get(iIdxEcke, 1))
            End If

            ' Formula pointer and key of piStdPtr's main profile. This end's iIdxf, iEckVbTyp and
            ' iIdxAns slots in gtSpezDat are passed so the call can fill them.
            Call STDK_HauptprofilFormel(SSKhp(SSKhpv(piStdPtr).iPtrHP).iPtrFormel, sEckVb,
                                        True, SSKhp(SSKhpv(piStdPtr).iPtrHP).sKbez,
                                        gtSpezDat.iIdxf(i), gtSpezDat.iEckVbTyp(i), gtSpezDat.iIdxAns(i),
                                        0, 0, 0, 0, "")
            ' Stores the exact code the formula was resolved with, so later routines read a
            ' matching pair.
            gtSpezDat.sEckvb(i) = sEckVb
        Next

        csFehlerzeile = iFehlerzeileAlt
    End Sub

    ''' <summary>
    ''' For the meeting rail in field piIdx, takes the width, eVg fold values and net width (eBL) of
    ''' the wing before it (end 1) and the wing after it (end 2).
    ''' </summary>
    Public Sub VSTI_ProfilDaten_Zugabe_Stulp_Daten(ByVal piIdx As Short)

        Dim iFehlerzeileAlt As Integer = csFehlerzeile

        csFehlerzeile = 6037124

        Dim iIdxFeld As Short
        Dim i As Short

        ReDim mtZugabeLg(0)
        Initialize(mtZugabeLg)

        For i = 1 To 2
            If i = 1 Then
                ' Both neighbours are looked up in BS1felds with code 4.
                iIdxFeld = Vorgaengerflg(piIdx, 4, BS1felds)
            Else

                'Nachfolgeflg
                iIdxFeld = Nachfolgerflg(piIdx, 4, BS1felds, False)
            End If

            mtZugabeLg(0).eGP(i - 1) = BS1felds(iIdxFeld).breite

            mtZugabeLg(0).eGF(i - 1) = SSKhpfakz(SSKhp(SSKhpv(BS1felds(iIdxFeld).stdptr).iPtrHP).iPtrFalzKz(1)).eVgFalz
            mtZugabeLg(0).eFF(i - 1) = SSKhpfakz(SSKhp(SSKhpv(BS1felds(iIdxFeld).stdptr).iPtrHP).iPtrFalzKz(1)).eVgFalzFormel

            ' eBL is the wing width minus the result of STDK_EinstandFluegel; e.g. a width of 80
            ' and a result of 12 give 68.
            mtZugabeLg(0).eBL(i - 1) = BS1felds(iIdxFeld).breite - STDK_EinstandFluegel(iIdxFeld, False, False, False, False)
        Next

        csFehlerzeile = iFehlerzeileAlt
    End Sub

    ''' <summary>
    ''' For both ends of bar piIdx, picks a joint code and resolves the bar profile's formula
    ''' indices into gtSpezDat. VSTI_ProfilDaten_Zugabe_Spr_Daten then reads the codes back.
    ''' </summary>
    Public Sub VSTI_ProfilDaten_Zugabe_Spr_FormelnLesen(ByVal piIdx As Short)
        Dim iFehlerzeileAlt As Integer = csFehlerzeile

        csFehlerzeile = 6037126

        Dim sEckVb As String
        Dim sFormel As String
        Dim iStdPtr As Short
        Dim i As Short

        ' One standard pointer, from the bar's variant or explicit profile, serves both ends.
        iStdPtr = VSTI_ProfilDaten_Zugabe_Spr_StdPtr(piIdx)

        For i = 1 To 2
            gtSpezDat.iIdxf(i) = 0
            gtSpezDat.iEckVbTyp(i) = 0

            'Auswahlmöglichkeiten einengen!!!
            If BSspr(piIdx).bKlinkschnitt(i) = True Then
                'Klinkschnitt aufführen.
                'Sind aus diesem Grund die Formeln schon welche???

                sEckVb = "LS"
            Else
                ' Order of priority for each end: a notch cut forces LS, an anchor point takes the
                ' sEckVbG of the bar's current user record, and only otherwise is
                ' STDK_Eckverb_Sprosse asked.
                If BSspr(piIdx).bAnkerPunkt(i) = True Then
                    sEckVb = BSsprbenutzer(BSspr(piIdx).iPtrBenAkt).sEckVbG.Value
                Else
                    sEckVb = STDK_Eckverb_Sprosse(piIdx, i, BSspr, 0, False, False)
                End If
            End If

            Call STDK_HauptprofilFormel(SSKhp(SSKhpv(iStdPtr).iPtrHP).iPtrFormel, sEckVb,
                                        True, SSKhp(SSKhpv(iStdPtr).iPtrHP).sKbez,
                                        gtSpezDat.iIdxf(i), gtSpezDat.iEckVbTyp(i), gtSpezDat.iIdxAns(i),
                                        0, 0, 0, 0, "")
            ' Kept in gtSpezDat, where the Daten routine tests it for G, KS and LS.
            gtSpezDat.sEckvb(i) = sEckVb
        Next

        csFehlerzeile = iFehlerzeileAlt
    End Sub

    ''' <summary>
    ''' For each end not coded G, collects up to two neighbours from BSspr(piIdx).verbindung and
    ''' keeps the largest width, fold value and fold formula. Each of the three is kept on its own;
    ''' e.g. neighbours of width 60 and 72 with fold values 10 and 8 give eGP 72 and eGF 10, taken
    ''' from different neighbours.
    ''' </summary>
    Public Sub VSTI_ProfilDaten_Zugabe_Spr_Daten(ByVal piIdx As Short)

        Dim iFehlerzeileAlt As Integer = csFehlerzeile

        csFehlerzeile = 6037128

        Dim iStulp As Short
        Dim i As Short
        Dim iSprIdxTemp As Short
        Dim iStdPtr As Short
        Dim iEinlPtr As Short
        Dim iSnrStd As Short
        Dim iStdPtrSnrStulp(2) As Short
        Dim iSprbenPtr As Short
        Dim iIdxSpr As Short
        Dim iIdxFeld As Short
        Dim iStdPtrStulp(2) As Short
        Dim iIdxFa As Short

        Dim bLinks As Boolean
        Dim bRechn As Boolean

        Dim nTempFlaeche As Single
        Dim nTempLaenge As Single
        Dim nTempBasisLaenge As Single

        ' Rebuilt for every call, so the maxima below start from the Initialize values and not
        ' from a previous call.
        ReDim mtZugabeLg(0)
        Initialize(mtZugabeLg)

        For i = 1 To 2
            If Left(gtSpezDat.sEckvb(i), 1) <> "G" Then

                'KLINKSCHNITT-Formel
                If Left(gtSpezDat.sEckvb(i), 2) = "KS" OrElse gtSpezDat.sEckvb(i) = "LS" Then
                    ' For joints beginning with "KS", and for "LS", the code that FormelnLesen and
                    ' STDK_Eckverb_Sprosse give a notched bar end, eEP takes the bar's own width;
                    ' other joints leave eEP at its Initialize value.
                    mtZugabeLg(0).eEP(i - 1) = BSspr(piIdx).breite
                End If

                ' Absolute values of both connection entries for this end. The sign is read again
                ' from the original entry further down.
                iStdPtrSnrStulp(1) = System.Math.Abs(BSspr(piIdx).verbindung(1, i))
                iStdPtrSnrStulp(2) = System.Math.Abs(BSspr(piIdx).verbindung(2, i))

                ' Two different absolute values mean two neighbours to compare; otherwise only
                ' entry 1 is processed. e.g. -5007 and 5007 count as one neighbour.
                If iStdPtrSnrStulp(1) <> iStdPtrSnrStulp(2) Then
                    iStulp = 2
                Else
                    iStulp = 1
                End If

                For iSprIdxTemp = 1 To iStulp
                    nTempBasisLaenge = 0
                    nTempFlaeche = 0
                    nTempLaenge = 0
                    ' Above 5000 the neighbour is a bar at the value minus 5000, and its profile
                    ' comes from VSTI_ProfilDaten_Zugabe_Spr_StdPtr.
                    If iStdPtrSnrStulp(iSprIdxTemp) > 5000 Then
                        'Stulpsprosse
                        iIdxSpr = iStdPtrSnrStulp(iSprIdxTemp) - 5000

                        'Sprossendaten
                        nTempBasisLaenge = BSspr(iIdxSpr).breite

                        'Stdptr des Stulps:
                        iStdPtr = VSTI_ProfilDaten_Zugabe_Spr_StdPtr(iIdxSpr)

                        ' A negative connection entry uses fold code 1 (the branch marked
                        ' Sprosse); otherwise fold code 2 is used.
                        If BSspr(piIdx).verbindung(iSprIdxTemp, i) < 0 Then
                            'Sprosse
                            nTempFlaeche = SSKhpfakz(SSKhp(SSKhpv(iStdPtr).iPtrHP).iPtrFalzKz(1)).eVgFalz
                            nTempLaenge = SSKhpfakz(SSKhp(SSKhpv(iStdPtr).iPtrHP).iPtrFalzKz(1)).eVgFalzFormel
                        Else
                            'Pfosten/Einleger/Rahmen
                            nTempFlaeche = SSKhpfakz(SSKhp(SSKhpv(iStdPtr).iPtrHP).iPtrFalzKz(2)).eVgFalz
                            nTempLaenge = SSKhpfakz(SSKhp(SSKhpv(iStdPtr).iPtrHP).iPtrFalzKz(2)).eVgFalzFormel
                        End If
                    Else
                        'Pfosten/Einleger/Rahmen

                        iIdxSpr = iStdPtrSnrStulp(iSprIdxTemp)
                        ' Character code of the first character of feldnr. It is used as the level
                        ' argument of the topmost-insert lookup and as the BSfeldueb index.
                        iSprbenPtr = Asc_C(Left(BSspr(piIdx).feldnr.Value, 1))

                        'BEGRIFF: Unterschied Abrechnung/Einblendung Programmierung/Leistugnsbeschreibung
                        'Vor oder Hinter System liegender Pfosten!!!
                        bLinks = (Asc_C(BSspr(piIdx).kz) And 32) > 0

                        'Daten vom Einleger
                        iEinlPtr = 0
                        ' Unlike the insert routine, this lookup searches BS1einl and passes
                        ' BS1fz.einlf as its insert argument. iEinlPtr is cleared just before, so
                        ' each candidate starts fresh.
                        If BS1felds(iIdxSpr).anzeinl > 0 Then
                            iEinlPtr = ALLG_EINL_ObersterEinleger(bLinks,
                                                                  iSprbenPtr,
                                                                  iIdxSpr, 0, BS1fz.einlf,
                                                                  BS1bld, BS1felds, BS1einlf, BS1einl,
                                                                  True, False, 0)
                        End If

                        If iEinlPtr > 5000 Then
                            iIdxSpr = iEinlPtr - 5000

                            iStdPtr = BS1einl(iIdxSpr).stdptr

                            'Speichern der Breite des Fluegels
                            nTempBasisLaenge = BS1einl(iIdxSpr).breite

                            nTempFlaeche = SSKhpfakz(SSKhp(SSKhpv(iStdPtr).iPtrHP).iPtrFalzKz(1)).eVgFalz
                            nTempLaenge = SSKhpfakz(SSKhp(SSKhpv(iStdPtr).iPtrHP).iPtrFalzKz(1)).eVgFalzFormel
                        Else
                            ' hz bit 64 routes to the post or frame found through BSurfelds;
                            ' otherwise the field's own width and profile are used.
                            If (Asc_C(BSfeldueb(iSprbenPtr).hz) And 64) = 64 Then
                                'handelt es sich bei dem Feld durchlaufenden Pfosten wirklich um einen
                                '========== oder System-Pfosten? Ja, sonst Nein
                                If BSurfelds(BS1felds(iIdxSpr).snr).snr > 0 Then
                                    'Position im Blendrahmen/Pfostenzuordnungsarray bestimmen
                                    If BSurfelds(BS1felds(iIdxSpr).snr).snr > 1000 Then
                                        iSnrStd = BSurfelds(BS1felds(iIdxSpr).snr).snr - 1000

                                        'Speichern der Breite des Pfostens
                                        nTempBasisLaenge = BS1prs(iSnrStd).breite

                                        'Falzabh. Vorgabe für dieses Element von der Sprosse aus dem nördlich oder
                                        'östlich angrenzenden Feld
                                        bRechn = ALLG_LinksOben(BS1felds(iIdxSpr).kurs, BS1felds(iIdxSpr).aussen, 0, False)

                                        If BS1prs(iSnrStd).stdptr > 5000 Then
                                            Call ALLG_PRS_KUNST_SystemStdPtrLR(iSnrStd, BS1z, BS1pfueb, BS1pfteil, iStdPtrStulp, 0, 0, 0)

                                            If bRechn = True Then
                                                ' nTempLaenge is only passed to STDK_FalzBld and
                                                ' STDK_FalzPfosten here. It keeps its reset value of
                                                ' 0 unless the call writes to it.
                                                nTempFlaeche = STDK_FalzBld(0, iSnrStd, 1, iStdPtrStulp(1), nTempLaenge, BS1bld, BS1prs)
                                            Else
                                                nTempFlaeche = STDK_FalzBld(0, iSnrStd, 2, iStdPtrStulp(2), nTempLaenge, BS1bld, BS1prs)
                                            End If
                                        Else
                                            If bRechn = True Then
                                                nTempFlaeche = STDK_FalzPfosten(iSnrStd, 1, BS1prs(iSnrStd).stdptr, nTempLaenge, BS1prs)
                                            Else
                                                nTempFlaeche = STDK_FalzPfosten(iSnrStd, 2, BS1prs(iSnrStd).stdptr, nTempLaenge, BS1prs)
                                            End If
                                        End If
                                    Else
                                        ' An snr from 1 to 1000 is a frame index used directly in
                                        ' BS1bld.
                                        iSnrStd = BSurfelds(BS1felds(iIdxSpr).snr).snr

                                        'Speichern der Breite des Rahmens
                                        nTempBasisLaenge = BS1bld(iSnrStd).breite

                                        'Falzabh. Vorgabe für dieses Element von der Sprosse aus dem nördlich oder
                                        'östlich angrenzenden Feld
                                        nTempFlaeche = STDK_FalzBld(iSnrStd, 0, 0, BS1bld(iSnrStd).stdptr, nTempLaenge, BS1bld, BS1prs)
                                    End If
                                End If
                            Else
                                'Speichern der Breite des Rahmens
                                nTempBasisLaenge = BS1felds(iIdxSpr).breite
                                iStdPtr = BS1felds(iIdxSpr).stdptr

                                nTempFlaeche = SSKhpfakz(SSKhp(SSKhpv(iStdPtr).iPtrHP).iPtrFalzKz(1)).eVgFalz
                                nTempLaenge = SSKhpfakz(SSKhp(SSKhpv(iStdPtr).iPtrHP).iPtrFalzKz(1)).eVgFalzFormel
                            End If
                        End If
                    End If

                    ' Running maximum across the candidates, compared with the value already in
                    ' the slot, which is the Initialize value for the first candidate. A candidate
                    ' whose branches set nothing contributes its reset zeros.
                    If nTempBasisLaenge > mtZugabeLg(0).eGP(i - 1) Then
                        mtZugabeLg(0).eGP(i - 1) = nTempBasisLaenge
                    End If

                    If nTempFlaeche > mtZugabeLg(0).eGF(i - 1) Then
                        mtZugabeLg(0).eGF(i - 1) = nTempFlaeche
                    End If

                    If nTempLaenge > mtZugabeLg(0).eFF(i - 1) Then
                        mtZugabeLg(0).eFF(i - 1) = nTempLaenge
                    End If
                Next
            End If
        Next

        csFehlerzeile = iFehlerzeileAlt
    End Sub

    ''' <summary>
    ''' Returns the standard pointer of bar piIdx: the explicit qptr of its user record or, when
    ''' that is zero, the first standard pointer of its SSKsprvar variant. kztyp bit 128 selects
    ''' entry 2 of both, otherwise entry 1.
    ''' </summary>
    Public Function VSTI_ProfilDaten_Zugabe_Spr_StdPtr(ByVal piIdx As Short) As Short
        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6037130

        Dim iKz As Short
        Dim iVar As Short
        Dim iBen As Short
        Dim iStdPtr As Short

        If (Asc_C(BSspr(piIdx).kztyp) And 128) = 128 Then
            iKz = 2
        Else
            iKz = 1
        End If

        iBen = SPR_IndexBenutzerAusBSspr(piIdx)
        iVar = BSsprbenutzer(iBen).daten.variante(iKz)
        iStdPtr = BSsprbenutzer(iBen).daten.qptr(iKz)

        If iStdPtr = 0 Then
            ' Fallback used only when the explicit pointer is 0.
            iStdPtr = SSKsprvar(iVar).iStdPtr(1)
        End If

        ' The result is returned through the function name; the error marker is restored
        ' afterwards.
        VSTI_ProfilDaten_Zugabe_Spr_StdPtr = iStdPtr

        csFehlerzeile = iFehlerzeileAlt
    End Function
End Module
