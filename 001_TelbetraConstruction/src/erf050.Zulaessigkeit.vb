' Runs plausibility and admissibility checks over the global construction arrays and records any
' failures in the Erfz28 error list, along with helpers that collect Falz heights and maximum
' eFalz values. Every routine saves csFehlerzeile, sets it to csMethode_No plus its own even
' offset from 96 to 114, and restores it before leaving. The checking routines first get an error
' class from ALLG_FEHL_KlassNr and clear that class's old entries with ALLG_FEHL_loeschen, then
' add at most the new findings. The STDK checks fill the shared SSKzultestWas and SSKzultestWo
' tables, then call STDK_ZulOk, and read the verdicts back from SSKzul.
Imports System.Math
Imports Telbetra.Construction.Constants
Imports Telbetra.Construction.DB
Imports Telbetra.Construction.Types
Imports Telbetra.Construction.Const
Imports Telbetra.Construction.STCD.Types
Imports STATIC_KASI

Partial Public Module erf050

    ' Kennungen der Plausibilitätsprüfungen dieses Teils.
    Private Const csMethode_No As Integer = 6015000
    ' xiProgramm im Auftrag (Auswertung) und Fehlerart der Strukturprüfung.
    Private Const KNN_ANWPROGWERT_AUFTRAG As Short = 2
    Private Const KNN_ANWPROGWERT_PLSTRUK As Integer = 32
    ' Fehlerart und Bedingung (Klassenbereich) der Prüfungen.
    Private Const KNN_FEHLERKLASSE_Pruefungen As Integer = Fehlerart.Analyse
    Private Const KNN_FEHLERART_Nummer As Integer = 1
    ' Untergruppen der Fehlerklassen (ALLG_FEHL_KlassNr).
    Private Const KNN_ZUS_FEHLERKLASSE_BOCK_PF As Short = 1
    Private Const KNN_ZUS_FEHLERKLASSE_PFTYP_BGRP As Short = 2
    Private Const KNN_ZUL_FEHLERCODE_STDK As Short = 3
    Private Const FS_PLS_FEHLERCODE_EINZELTYP As Short = 4
    ' Fehlernummern.
    Private Const KNN_FEHLERKLASSE_BOCKS_EINSTAND_ZU_FALZSCHNITT As Integer = 5105
    Private Const KNN_FEHLERKLASSE_BGRP_INNEN_PFTYP As Integer = 5106
    Private Const FS_ZULBES_SPR_FEHLERCODE_STDK As Integer = 5107
    Private Const FS_PLS_FEHLERMELDUNG_EINZELTYP As Integer = 5108
    ' Was/Wo der Zulässigkeitstabelle (SSKzul().yWas/yWo).
    Private Const KNN_ZULTAB_PROFIL As Byte = 1
    Private Const KNN_ZULTAB_SPRKOPP As Byte = 7
    Private Const KNN_ZULTAB_ANSCH_ANLF As Byte = 6
    ' Bits der Kennzeichen (kz) von Profil, Zwischenblendrahmen, Urfeldseite und Aufdopplung.
    Private Const KNN_PROFIL_KZ_pos1_KLOTZ As Integer = 2
    ''' <summary>
    ''' These kz bits are tested with And against erfz25.Asc_C of the kz character, so each constant
    ''' must be a single power of two.
    ''' </summary>
    Private Const UD_Einstand_zu_Falzschnitt As Integer = 16
    Private Const UD_Decklage_Rollo As Integer = 32
    Private Const UD_variable_Deckl_padd As Integer = 64
    ' Zulässigkeitsprüfungen von STDK_ZulOk.
    Private Const SMZUL_FlgSysInSprfeld As Short = 102
    Private Const SMZUL_AndereProfilkombi As Short = 103


    ''' <summary>
    ''' Returns in peFalz(1..piAnz) the eMass(1) of every yArt = 2 entry in the Nut/Falz list that
    ''' applies to one element, sorted from largest to smallest, with index 0 unused. A piIdx above
    ''' 2000 selects BS1aufd(piIdx - 2000), so 2003 gives BS1aufd(3); any other value selects
    ''' BS1bld(piIdx). The list comes from the first source that exists: the BSfbank entry's
    ''' SSHnfvar variant or its own list, then the element's own SSHnfvar variant, then the SSHblda
    ''' outer profile.
    ''' </summary>
    Public Sub PLSB_FertigbreiteMinMax_HoleFalzHoehen(ByVal pbNehmeKasten As Boolean, ByVal piKastenPtrAussenprofil As Short, ByVal piIdx As Short, ByRef piAnz As Short, ByRef peFalz() As Single)
        Const csMethode As String = "PLSB_FertigbreiteMinMax_HoleFalzHoehen"

        Dim ilzpsave As Integer
        Dim i, ii As Short
        Dim ix As Short
        Dim ir, jr, iib, ifs, iaptr As Short
        Dim idummy1, idummy2 As Short
        Dim mach_nf As Boolean
        ' Entries are copied to indices 1..iAnzNF, so a source list may hold at most four entries.
        Dim tNutFalz(4) As TNutFalzDefinition
        Dim iAnzNF As Short

        ilzpsave = csFehlerzeile
        csFehlerzeile = csMethode_No + 96
        Utility.Initialize(tNutFalz)

        piAnz = 0
        ' With no Falz found, the caller still gets a two-slot array and piAnz = 0.
        ReDim peFalz(1)
        iAnzNF = 0

        If piIdx > 2000 Then

            ii = piIdx - 2000
            ir = BS1aufd(ii).fbptr
            If ir > 0 Then
                iib = BSfbank(ir).iPtrNF
                If (iib > 0) Then
                    iAnzNF = SSHnfvar(iib).iAnzNF
                    For ix = 1 To iAnzNF
                        tNutFalz(ix) = SSHnfvar(iib).tNutFalz(ix).Clone()
                    Next
                Else
                    iAnzNF = BSfbank(ir).iAnzNF
                    For ix = 1 To iAnzNF
                        tNutFalz(ix) = BSfbank(ir).tNutFalz(ix).Clone()
                    Next
                End If
            ElseIf BS1aufd(ii).iPtrNF > 0 Then
                iAnzNF = SSHnfvar(BS1aufd(ii).iPtrNF).iAnzNF
                For ix = 1 To iAnzNF
                    tNutFalz(ix) = SSHnfvar(BS1aufd(ii).iPtrNF).tNutFalz(ix).Clone()
                Next
            Else
                iaptr = 0
                ' When pbNehmeKasten is set, the box outer profile pointer takes priority over the
                ' element's own aptr, even if that aptr is 0.
                If pbNehmeKasten Then
                    iaptr = piKastenPtrAussenprofil
                ElseIf BS1aufd(ii).aptr > 0 Then
                    iaptr = BS1aufd(ii).aptr
                End If
                If iaptr > 0 Then
                    iAnzNF = SSHblda(iaptr).iAnzNF
                    For ix = 1 To iAnzNF
                        tNutFalz(ix) = SSHblda(iaptr).tNutFalz(ix).Clone()
                    Next
                End If
            End If
        Else
            ii = piIdx
            ir = BS1bld(ii).fbptr
            If ir > 0 Then
                iib = BSfbank(ir).iPtrNF
                If (iib > 0) Then
                    iAnzNF = SSHnfvar(iib).iAnzNF
                    For ix = 1 To iAnzNF
                        tNutFalz(ix) = SSHnfvar(iib).tNutFalz(ix).Clone()
                    Next
                Else
                    iAnzNF = BSfbank(ir).iAnzNF
                    For ix = 1 To iAnzNF
                        tNutFalz(ix) = BSfbank(ir).tNutFalz(ix).Clone()
                    Next
                End If
            ElseIf BS1bld(ii).iPtrNF > 0 Then
                iAnzNF = SSHnfvar(BS1bld(ii).iPtrNF).iAnzNF
                For ix = 1 To iAnzNF
                    tNutFalz(ix) = SSHnfvar(BS1bld(ii).iPtrNF).tNutFalz(ix).Clone()
                Next
            Else
                iaptr = 0
                If pbNehmeKasten Then
                    iaptr = piKastenPtrAussenprofil
                ElseIf BS1bld(ii).aptr > 0 Then
                    ' For a BS1bld with snr above 1000, the outer profile is used only when
                    ' ALLG_BldAusBockHatAussenprofil confirms one; its two ByRef outputs are
                    ' discarded.
                    If BS1bld(ii).snr > 1000 Then
                        idummy1 = 0 : idummy2 = 0
                        mach_nf = ALLG_BldAusBockHatAussenprofil(ii, idummy1, idummy2)
                        If mach_nf Then
                            iaptr = BS1bld(ii).aptr
                        End If
                    Else
                        iaptr = BS1bld(ii).aptr
                    End If
                End If
                If iaptr > 0 Then
                    iAnzNF = SSHblda(iaptr).iAnzNF
                    For ix = 1 To iAnzNF
                        tNutFalz(ix) = SSHblda(iaptr).tNutFalz(ix).Clone()

                    Next
                End If
            End If
        End If

        For i = 1 To iAnzNF
            ' Only Falz entries count here, and their first dimension eMass(1) is taken as the
            ' height.
            If tNutFalz(i).yArt = 2 Then ' Falz
                piAnz += 1
                ' The array grows by one slot per hit, keeping the earlier heights.
                ReDim Preserve peFalz(piAnz)
                peFalz(piAnz) = tNutFalz(i).eMass(1)
            End If
        Next i

        ' Sortieren peFalz
        For ir = 1 To piAnz - 1
            For jr = ir + 1 To piAnz
                If peFalz(jr) > peFalz(ir) Then
                    erfz25.Swap(peFalz(ir), peFalz(jr))
                End If
            Next jr
        Next ir

        csFehlerzeile = ilzpsave
    End Sub

    ' Holen eines Nut- oder Falzmaßes
    Public Function PLSB_FertigbreiteMinMax_NutFalzHoehe(ByVal piIdx As Short, ByRef ptProfile() As ProfilPruefListe, ByVal piAnz As Short, ByRef peFalz() As Single) As Single
        ' Scans peFalz in its given order and returns the first height lying strictly between
        ' eAbstAussen and eAbstInnen of ptProfile(piIdx), measured from eAbstAussen; it returns 0
        ' when none fits. With the descending list from the routine above, peFalz = 30, 20, 12 and
        ' bounds 15 and 25 give 20 - 15 = 5. A height equal to either bound does not count.
        Const csMethode As String = "PLSB_FertigbreiteMinMax_NutFalzHoehe"

        Dim ilzpsave As Integer
        Dim i As Short

        ilzpsave = csFehlerzeile
        csFehlerzeile = csMethode_No + 98

        PLSB_FertigbreiteMinMax_NutFalzHoehe = 0

        For i = 1 To piAnz
            If peFalz(i) > ptProfile(piIdx).eAbstAussen AndAlso peFalz(i) < ptProfile(piIdx).eAbstInnen Then
                PLSB_FertigbreiteMinMax_NutFalzHoehe = peFalz(i) - ptProfile(piIdx).eAbstAussen
                Exit For
            End If
        Next i

        csFehlerzeile = ilzpsave
    End Function

    ''' <summary>
    ''' Returns the largest eFalz in one chain of contiguous fields, starting at iPtrDaten and
    ''' running for iAnzFeld fields. A piIdx above 1000 uses BS1AnlfIdxPf, which holds two entries
    ''' per ii: piLage 1 picks the first and any other piLage the second. For ii = 3, the entries
    ''' are 5 and 6. Otherwise BS1AnlfIdxBld(piIdx) indexes into BS1AnlfBld. Because emax starts at
    ''' 0, an empty chain or one with only negative values returns 0.
    ''' </summary>
    Public Function PLSB_FertigbreiteMinMax_EinstandMasskette(ByVal piLage As Short, ByVal piIdx As Short) As Single
        Const csMethode As String = "PLSB_FertigbreiteMinMax_EinstandMasskette"

        Dim ilzpsave As Integer
        Dim ifs, ii, i As Short
        Dim emax As Single

        ilzpsave = csFehlerzeile
        csFehlerzeile = csMethode_No + 100

        emax = 0
        If piIdx > 1000 Then
            ii = piIdx - 1000
            If piLage = 1 Then
                ifs = 1
            Else
                ifs = 2
            End If
            For i = 1 To BS1AnlfIdxPf((ii - 1) * 2 + ifs).iAnzFeld
                If BS1AnlfPf(BS1AnlfIdxPf((ii - 1) * 2 + ifs).iPtrDaten + i - 1).eFalz > emax Then
                    emax = BS1AnlfPf(BS1AnlfIdxPf((ii - 1) * 2 + ifs).iPtrDaten + i - 1).eFalz
                End If
            Next
        Else
            For i = 1 To BS1AnlfIdxBld(piIdx).iAnzFeld
                If BS1AnlfBld(BS1AnlfIdxBld(piIdx).iPtrDaten + i - 1).eFalz > emax Then
                    emax = BS1AnlfBld(BS1AnlfIdxBld(piIdx).iPtrDaten + i - 1).eFalz
                End If
            Next
        End If

        PLSB_FertigbreiteMinMax_EinstandMasskette = emax

        csFehlerzeile = ilzpsave
    End Function

    ''' <summary>
    ''' For each feldueb, walks the ring of BSurfelds from urptr along wptr until it comes back to
    ''' the start. Each field with the UD_Einstand_zu_Falzschnitt bit and an snr above 1000 refers
    ''' to BS1prs(snr - 1000). Its Falz marker pointer is compared with that of each neighbouring
    ''' BS1bld (via zptr and wptr) that has the same kurs and an snr below 1000. The first mismatch
    ''' ends the search, and a single error is recorded with both sKbez texts joined by "/".
    ''' </summary>
    Public Sub PLSB_FalzKz2PktBockpfosten()
        Const csMethode As String = "PLSB_FalzKz2PktBockpfosten"

        Dim ilzpsave As Integer
        Dim iFehlerKlasse As Short
        Dim w, f, p1, p2, iPf, iFalzHP, i0, i1, i2, iFalzHP1, iFalzHP2, iFa, iFa1, iFa2, iBld, piMusterA As Short
        Dim pbFehler As Boolean
        Dim psText As String

        ilzpsave = csFehlerzeile
        csFehlerzeile = csMethode_No + 102

        psText = String.Empty

        ' Only the Auftrag program clears this class in advance. Other programs report under
        ' KNN_ANWPROGWERT_PLSTRUK with class 410 and evaluate the error at once, below.
        If xiProgramm = KNN_ANWPROGWERT_AUFTRAG Then
            iFehlerKlasse = Erfz28.ALLG_FEHL_KlassNr(11, KNN_ZUS_FEHLERKLASSE_BOCK_PF)
            Erfz28.ALLG_FEHL_loeschen(KNN_FEHLERART_Nummer, iFehlerKlasse, iFehlerKlasse, 0, 0)
        End If

        ' Einteiliges oder ProPS-/HFT-System
        pbFehler = False
        For f = 1 To BSz.feldueb
            ' Bock
            p1 = BSfeldueb(f).urptr
            ' Fields with no urptr are skipped. The Do loop ends only when the wptr chain returns
            ' to p1.
            If p1 <= 0 Then
                Continue For
            End If
            p2 = p1
            Do

                If (erfz25.Asc_C(BSurfelds(p2).kz) And UD_Einstand_zu_Falzschnitt) = UD_Einstand_zu_Falzschnitt Then
                    If BSurfelds(p2).snr > 1000 Then

                        ' Prüfe, ob Pfette innen oder außen
                        iPf = BSurfelds(p2).snr - 1000
                        ' The KLOTZ bit selects the second Falz marker index of the profile,
                        ' yIdxFaKz(2). The frame side always uses iPtrFalzKz(1).
                        If (erfz25.Asc_C(BS1prs(iPf).kz) And KNN_PROFIL_KZ_pos1_KLOTZ) > 0 Then
                            iFa = 2
                        Else
                            iFa = 1
                        End If

                        w = BSurfelds(p2).zptr
                        If BSurfelds(w).kurs = BSurfelds(p2).kurs Then
                            If BSurfelds(w).snr < 1000 Then
                                iBld = BSurfelds(w).snr
                                iFalzHP1 = SSKhp(SSKhpv(BS1prs(iPf).stdptr).iPtrHP).iPtrFalzKz(BS1prs(iPf).yIdxFaKz(iFa))
                                iFalzHP2 = SSKhp(SSKhpv(BS1bld(iBld).stdptr).iPtrHP).iPtrFalzKz(1)
                                If iFalzHP1 <> iFalzHP2 Then
                                    psText = SSKhpfakz(iFalzHP1).sKbez
                                    psText &= "/" & SSKhpfakz(iFalzHP2).sKbez
                                    pbFehler = True
                                    ' Exit For leaves both the Do loop and the For f loop at once,
                                    ' so psText keeps the first mismatch.
                                    Exit For
                                End If
                            End If
                        End If

                        ' The same comparison is repeated for the neighbour on the wptr side.
                        w = BSurfelds(p2).wptr
                        If BSurfelds(w).kurs = BSurfelds(p2).kurs Then
                            If BSurfelds(w).snr < 1000 Then
                                iBld = BSurfelds(w).snr
                                iFalzHP1 = SSKhp(SSKhpv(BS1prs(iPf).stdptr).iPtrHP).iPtrFalzKz(BS1prs(iPf).yIdxFaKz(iFa))
                                iFalzHP2 = SSKhp(SSKhpv(BS1bld(iBld).stdptr).iPtrHP).iPtrFalzKz(1)
                                If iFalzHP1 <> iFalzHP2 Then
                                    psText = SSKhpfakz(iFalzHP1).sKbez
                                    psText &= "/" & SSKhpfakz(iFalzHP2).sKbez
                                    pbFehler = True
                                    Exit For
                                End If

                            End If
                        End If
                    End If
                End If

                p2 = BSurfelds(p2).wptr
            Loop Until p2 = p1
            If pbFehler Then
                Exit For
            End If
        Next f
        If pbFehler Then
            If xiProgramm = KNN_ANWPROGWERT_AUFTRAG Then
                Erfz28.ALLG_FEHL_aufnehmen(1, iFehlerKlasse, 0, psText, KNN_FEHLERKLASSE_BOCKS_EINSTAND_ZU_FALZSCHNITT, False)
            Else
                Erfz28.ALLG_FEHL_aufnehmen(KNN_ANWPROGWERT_PLSTRUK, 410, 0, psText, KNN_FEHLERKLASSE_BOCKS_EINSTAND_ZU_FALZSCHNITT, False)
                Dim temp As Short = 0
                erfz04.ALLG_FEHL_auswerten(temp)
            End If
        End If


        csFehlerzeile = ilzpsave
    End Sub

    ''' <summary>
    ''' Collects the Spr variants of the BSsprbenutzer chain, which starts at the first field with
    ''' zptr = -1 and follows wptr until -1. Each variant is resolved through STDH_HoleAluVariante
    ''' and stored by PLSB_ZulSTDK_Flg_BesSpr_Hinzu, together with the iPtrAllg of the group's
    ''' fsys(2) system, in eZulBes, counted by iAnzPaar. Each distinct sMuster then gets fresh
    ''' Was/Wo tables and one STDK_ZulOk call. Inadmissible combinations are recorded as error 5104
    ''' per affected field group.
    ''' </summary>
    Public Sub PLSB_ZulSTDK_Flg_SprU()
        Const csMethode As String = "PLSB_ZulSTDK_Flg_SprU"

        Dim ilzpsave As Integer
        Dim i, iBld, ib, iFeld, ifg, ipa, iGr, modus, ipfr, p, p1, p2, ip, iok As Short
        Dim pbFehler As Boolean
        Dim pbSpr(0) As Boolean

        Dim iFehlerKlasse As Short
        Dim psText As String
        Dim iAnzPaar, jPaar As Short
        Dim iWoKz As Short
        Dim eZulBes(1) As ZulBesSpr
        Dim iFlgS As Short


        ilzpsave = csFehlerzeile
        csFehlerzeile = csMethode_No + 104

        psText = String.Empty

        iFehlerKlasse = Erfz28.ALLG_FEHL_KlassNr(35, 18)
        ' The clearing happens before the iFsys = 0 exit, so old findings are removed even when no
        ' systems exist.
        Erfz28.ALLG_FEHL_loeschen(KNN_FEHLERART_Nummer, iFehlerKlasse, iFehlerKlasse, 0, 0)

        If SSKz.iFsys = 0 Then
            csFehlerzeile = ilzpsave
            Exit Sub
        End If

        iAnzPaar = 0
        Utility.Initialize(eZulBes)

        ' Suche erstes Feld mit Bestellung in Gruppe 1
        iWoKz = 0
        For iFeld = 1 To BSz.sprben
            ' Without a chain start, iAnzPaar stays 0 and nothing is checked.
            If BSsprbenutzer(iFeld).zptr = -1 Then
                iWoKz = iFeld
                Exit For
            End If
        Next iFeld

        ' Feldkopplung berücksichtigen
        If iWoKz > 0 Then

            iFeld = iWoKz
            Do

                ' Gruppe ermitteln
                iGr = erfz25.Asc_C(Left$(BSsprbenutzer(iFeld).feld.ToString(), 1))

                For ib = 1 To 2
                    ' Each field has two variant slots; a value of 0 means the slot is empty.
                    If BSsprbenutzer(iFeld).daten.variante(ib) > 0 Then
                        p = STDH_HoleAluVariante(BSsprbenutzer(iFeld).daten.variante(ib))
                        If p > 0 Then
                            ' Anschlag(system) je Feld aus Aluvariante übernehmen
                            With SSKfsysv(BSfeldueb(iGr).fsys(2))
                                PLSB_ZulSTDK_Flg_BesSpr_Hinzu(p, .iPtrAllg, iAnzPaar, eZulBes)
                            End With
                        End If
                    End If
                Next ib

                iFeld = BSsprbenutzer(iFeld).wptr
            Loop While iFeld <> -1

        End If

        If iAnzPaar > 0 Then

            ' pbSpr marks entries already taken in with an earlier entry of the same sMuster, so
            ' each pattern is evaluated only once.
            ReDim pbSpr(iAnzPaar)

            For iFeld = 1 To iAnzPaar
                If Not pbSpr(iFeld) Then

                    ' Initialisierung der Zusatztabellen
                    SSKz.iZultestWo = 0
                    ' Both test tables are reset to empty for every pattern, before the Was and Wo
                    ' rows for that pattern are added.
                    ReDim SSKzultestWo(1)
                    Utility.Initialize(SSKzultestWo)
                    SSKz.iZultestWas = 0
                    ReDim SSKzultestWas(1)
                    Utility.Initialize(SSKzultestWas)
                    PLSB_ZulSTDK_WasHinzu(KNN_ZULTAB_SPRKOPP, eZulBes(iFeld).iId, CStr(SSKsprvar(eZulBes(iFeld).iId).iVarNr))

                    ' Wo einsetzen
                    For i = 1 To SSKz.iFsys
                        ' sMuster has one character per system position, from 1 to SSKz.iFsys, and
                        ' "1" adds that system as a Wo row. For example, "0101" with four systems
                        ' adds systems 2 and 4.
                        If Mid$(eZulBes(iFeld).sMuster, i, 1) = "1" Then
                            PLSB_ZulSTDK_WoHinzu(KNN_ZULTAB_ANSCH_ANLF, i, SSKfsysa(i).sKbez)
                        End If
                    Next i

                    ' Later entries with an identical pattern join as extra Was rows and are
                    ' flagged, so the outer loop skips them.
                    For iFlgS = iFeld + 1 To iAnzPaar
                        If eZulBes(iFeld).sMuster = eZulBes(iFlgS).sMuster Then
                            ' Spr einsetzen
                            PLSB_ZulSTDK_WasHinzu(KNN_ZULTAB_SPRKOPP, eZulBes(iFlgS).iId, CStr(SSKsprvar(eZulBes(iFlgS).iId).iVarNr))
                            pbSpr(iFlgS) = True
                        End If
                    Next iFlgS


                    ' Only when STDK_ZulOk fails are the SSKzul rows scanned. A row with these
                    ' Was/Wo kinds and bZulaessig False is reported for every field group whose
                    ' system matches iPtrWo and where PLSB_ZulSTDK_SprVarKommtVor finds the
                    ' variant, so one row can produce several errors.
                    If Not STDK_ZulOk(SMZUL_FlgSysInSprfeld, False, iok, 0) Then
                        ' Eigentliche Auswertung für alle Falzentgriffssysteme
                        For i = 1 To SSKz.iZul
                            If SSKzul(i).yWas = KNN_ZULTAB_SPRKOPP AndAlso SSKzul(i).yWo = KNN_ZULTAB_ANSCH_ANLF AndAlso _
                                Not SSKzul(i).bZulaessig Then
                                For ifg = 1 To BSz.feldupd
                                    If SSKfsysv(BSfeldueb(ifg).fsys(2)).iPtrAllg = SSKzul(i).iPtrWo Then
                                        If PLSB_ZulSTDK_SprVarKommtVor(SSKzul(i).iPtrWas, ifg) Then
                                            ' The error text is the variant number, then " | ",
                                            ' then the system short name.
                                            psText = LTrim(Str(SSKsprvar(SSKzul(i).iPtrWas).iVarNr)) & " | " & SSKfsysa(SSKzul(i).iPtrWo).sKbez
                                            Erfz28.ALLG_FEHL_aufnehmen(KNN_FEHLERKLASSE_Pruefungen, iFehlerKlasse, ifg, psText, 5104, False)
                                        End If
                                    End If
                                Next ifg
                            End If
                        Next i
                    End If
                End If
            Next iFeld
        End If

        csFehlerzeile = ilzpsave
    End Sub

    ''' <summary>
    ''' For each BS0aufdf slot pointing to an entry without the UD_variable_Deckl_padd bit, a fresh
    ''' admissibility test is started. It uses the entry's profile as the Was row and the systems
    ''' from PLSB_ZulSTDK_Aufd_Systeme as Wo rows, and is checked with SMZUL_AndereProfilkombi. A
    ''' failure is recorded under slot index ifs. piDurchlauf 1 uses class group 11 and any other
    ''' value uses 12. The arrays are passed in, so the same check runs on different data sets.
    ''' </summary>
    Public Sub PLSB_ZulSTDK_Aufd(ByVal piDurchlauf As Short, ByRef BS0z As Tzaehler, ByRef BS0aufdf() As Short, ByRef BS0aufd() As Taufdopplung, _
                                 ByRef BS0bldueb() As Tbldueberblick, ByRef BS0bld() As Tblendrahmen, _
                                 ByRef BS0zwbld() As Tzwblendrahmen)
        Const csMethode As String = "PLSB_ZulSTDK_Aufd"

        Dim ilzpsave As Integer
        Dim ifs, ib, i, ibox, iboxr, iFehlerklasse, iok, iWasKz, iAnz, tptr_aufd As Short
        Dim pbfehler As Boolean
        Dim psText As String

        ilzpsave = csFehlerzeile
        csFehlerzeile = csMethode_No + 106

        psText = String.Empty

        If piDurchlauf = 1 Then
            iFehlerklasse = Erfz28.ALLG_FEHL_KlassNr(11, KNN_ZUL_FEHLERCODE_STDK)
        Else
            iFehlerklasse = Erfz28.ALLG_FEHL_KlassNr(12, KNN_ZUL_FEHLERCODE_STDK)
        End If
        Erfz28.ALLG_FEHL_loeschen(KNN_FEHLERART_Nummer, iFehlerklasse, iFehlerklasse, 0, 0)

        ' Alle Aufdoppelungen
        For ifs = 1 To BS0z.aufdf
            If BS0aufdf(ifs) > 0 Then
                If (erfz25.Asc_C(BS0aufd(BS0aufdf(ifs)).kz) And UD_variable_Deckl_padd) = 0 Then
                    ' L-Profil
                    erf110n.STDK_ZulOk_Init()

                    SSKz.iZultestWas += 1 : ReDim Preserve SSKzultestWas(SSKz.iZultestWas) : Utility.Initialize(SSKzultestWas)
                    SSKzultestWas(SSKz.iZultestWas).yWas = KNN_ZULTAB_PROFIL
                    SSKzultestWas(SSKz.iZultestWas).iPtrWas = BS0aufd(BS0aufdf(ifs)).stdptr
                    ' sPruef holds the profile short name, which STDK_ZulOk can use and which also
                    ' starts the error text below.
                    SSKzultestWas(SSKz.iZultestWas).sPruef = SSKhp(SSKhpv(SSKzultestWas(SSKz.iZultestWas).iPtrWas).iPtrHP).sKbez

                    ' Angedoppeltes oder Decklage hat Anschlag; das soll auf der anderen Seite nur einmal angegeben werden
                    PLSB_ZulSTDK_Aufd_Systeme(BS0aufd(BS0aufdf(ifs)).snr, BS0z, BS0bldueb, BS0bld, BS0zwbld)

                    If Not STDK_ZulOk(SMZUL_AndereProfilkombi, False, iok, -1) Then
                        psText = SSKhp(SSKhpv(BS0aufd(BS0aufdf(ifs)).stdptr).iPtrHP).sKbez
                        ' The error text lists the profile name followed by each Wo row's name,
                        ' separated by " | ".
                        For iAnz = 1 To SSKz.iZultestWo
                            psText &= " | " & SSKzultestWo(iAnz).sPruef
                        Next iAnz

                        Erfz28.ALLG_FEHL_aufnehmen(KNN_FEHLERKLASSE_Pruefungen, iFehlerklasse, ifs, psText, FS_ZULBES_SPR_FEHLERCODE_STDK, False)
                    End If

                End If
            End If
        Next ifs

        csFehlerzeile = ilzpsave
    End Sub

    ''' <summary>
    ''' Appends, as Wo rows with yWo = 1, the iPtrSys systems of the BS0bld pieces that belong to
    ''' piZwNr. With the UD_Decklage_Rollo bit set, the first BSidbp entry with bldnr = piZwNr
    ''' supplies pnr + 1000 as the snr to match. In that case only pieces whose outer segment
    ''' contains the midpoint of piZwNr's outer line count. Pieces with fz "F" are skipped.
    ''' </summary>
    Public Sub PLSB_ZulSTDK_Aufd_Systeme(ByVal piZwNr As Short, ByRef BS0z As Tzaehler, ByRef BS0bldueb() As Tbldueberblick, ByRef BS0bld() As Tblendrahmen, ByRef BS0zwbld() As Tzwblendrahmen)
        ' Angeschlagenes System ermitteln bzw. System mit Decklage; der Anschlag wird auch nur 1x angegeben
        Const csMethode As String = "PLSB_ZulSTDK_Aufd_Systeme"

        Dim ilzpsave As Integer
        Dim ib, iWasKz, ibld, iKzUeberbl, iWoKz, iperi As Short
        Dim pbOk, pbBlock As Boolean
        Dim pax, pay As Single

        ilzpsave = csFehlerzeile
        csFehlerzeile = csMethode_No + 108

        If (erfz25.Asc_C(BS0zwbld(piZwNr).kz) And UD_Decklage_Rollo) > 0 Then
            ' Blockfeld: Mittelpunkt merken und nach Block suchen
            For iperi = 1 To BSiz.idbp
                ' If no BSidbp entry matches, iWasKz stays 0 and pbBlock stays False, so pieces
                ' with snr 0 are taken without the position test.
                If BSidbp(iperi).bldnr = piZwNr Then
                    iWasKz = BSidbp(iperi).pnr + 1000
                    ' The midpoint of the outer line is tested against each piece; for example, ax
                    ' = 0 and ex = 1000 give pax = 500.
                    pax = (BS0zwbld(piZwNr).aussen.ax + BS0zwbld(piZwNr).aussen.ex) / 2
                    pay = (BS0zwbld(piZwNr).aussen.ay + BS0zwbld(piZwNr).aussen.ey) / 2
                    pbBlock = True
                    Exit For
                End If
            Next iperi
        Else
            iWasKz = piZwNr
            pbBlock = False
        End If

        For ibld = 1 To BS0z.bld
            If CStr(BS0bld(ibld).fz) <> "F" Then
                ' kein Bauteil mit Folie
                If BS0bld(ibld).snr = iWasKz Then
                    pbOk = False
                    If pbBlock Then
                        If PunktinStrecke(BS0bld(ibld).aussen.ax, BS0bld(ibld).aussen.ay, BS0bld(ibld).aussen.ex, BS0bld(ibld).aussen.ey, pax, pay, False, 0, False) Then
                            pbOk = True
                        End If
                    Else
                        pbOk = True
                    End If
                    If pbOk Then
                        ' The overview index is the character code of bldueb, and iPtrSys = 0
                        ' means no system is added.
                        iKzUeberbl = erfz25.Asc_C(BS0bld(ibld).bldueb)
                        iWoKz = BS0bldueb(iKzUeberbl).iPtrSys
                        If iWoKz > 0 Then
                            pbOk = False
                            ' This linear search keeps each system only once, even when several
                            ' pieces share it.
                            For ib = 1 To SSKz.iZultestWo
                                If SSKzultestWo(ib).iPtrWo = iWoKz Then
                                    pbOk = True
                                    Exit For
                                End If
                            Next ib
                            If Not pbOk Then
                                SSKz.iZultestWo += 1 : ReDim Preserve SSKzultestWo(SSKz.iZultestWo) : Utility.Initialize(SSKzultestWo)
                                SSKzultestWo(SSKz.iZultestWo).yWo = 1
                                SSKzultestWo(SSKz.iZultestWo).iPtrWo = iWoKz
                                SSKzultestWo(SSKz.iZultestWo).sPruef = SSKrsysa(SSKrsysv(iWoKz).iPtrAllg).sKbez
                            End If
                        End If
                    End If
                End If
            End If
        Next ibld

        csFehlerzeile = ilzpsave
    End Sub

    ''' <summary>
    ''' After clearing its class, reports an error only in program version "4" with bPreisfindung
    ''' set. The error names the first field index whose BSfeldupd etptr is 0, and the Exit For
    ''' limits it to a single error.
    ''' </summary>
    Public Sub PLSB_Einzeltypen()
        Const csMethode As String = "PLSB_Einzeltypen"

        Dim ilzpsave As Integer
        Dim ifs As Short
        Dim iFehlerKlasse As Short


        ilzpsave = csFehlerzeile
        csFehlerzeile = csMethode_No + 110

        iFehlerKlasse = Erfz28.ALLG_FEHL_KlassNr(11, FS_PLS_FEHLERCODE_EINZELTYP)
        Erfz28.ALLG_FEHL_loeschen(KNN_FEHLERART_Nummer, iFehlerKlasse, iFehlerKlasse, 0, 0)

        If CSaftmerk.pgmversion = "4" AndAlso gtDaten67.bPreisfindung Then
            For ifs = 1 To BSz.feldueb
                If BSfeldupd(ifs).etptr = 0 Then
                    Erfz28.ALLG_FEHL_aufnehmen(KNN_FEHLERKLASSE_Pruefungen, iFehlerKlasse, ifs, String.Empty, FS_PLS_FEHLERMELDUNG_EINZELTYP, False)
                    Exit For
                End If
            Next ifs
        End If

        csFehlerzeile = ilzpsave
    End Sub

    ''' <summary>
    ''' For each BS0prs with stdptr above 5000, finds the first BS0pfueb whose pnr equals it. It
    ''' then scans that entry's parts from tptr to tptr + anzt - 1. The first part whose SSHpv marks
    ''' it as bIstProfilBgrp ends the check with one error of the form "system / part". piDurchlauf
    ''' 1 gives class group 11 and any other value gives 12.
    ''' </summary>
    Public Sub PLSB_PruefeBgrpInPfostensystem(ByVal piDurchlauf As Short, ByRef BS0z As Tzaehler, ByRef BS0prs() As Tprs, ByRef BS0pfueb() As Tkopplungueberblick, ByRef BS0pfteil() As Tkopplungteil)
        Const csMethode As String = "PLSB_PruefeBgrpInPfostensystem"

        Dim ilzpsave As Integer
        Dim ips, ipfu, itk, iFehlerklasse, ikz As Short
        Dim pbFehler As Boolean
        Dim psText As String


        ilzpsave = csFehlerzeile
        csFehlerzeile = csMethode_No + 112

        psText = String.Empty

        If piDurchlauf = 1 Then
            ikz = 1
        Else
            ikz = 2
        End If

        ' Outside the Auftrag program nothing is cleared here. The error is instead reported under
        ' PLSTRUK class 410 and evaluated immediately.
        If xiProgramm = KNN_ANWPROGWERT_AUFTRAG Then
            iFehlerklasse = Erfz28.ALLG_FEHL_KlassNr(10 + ikz, KNN_ZUS_FEHLERKLASSE_PFTYP_BGRP)
            Erfz28.ALLG_FEHL_loeschen(KNN_FEHLERART_Nummer, iFehlerklasse, iFehlerklasse, 0, 0)
        End If

        pbFehler = False
        For ips = 1 To BS0z.PRS
            If BS0prs(ips).stdptr > 5000 Then
                ' Bautprofil
                For ipfu = 1 To BS0z.pfu
                    If BS0pfueb(ipfu).pnr = ips Then
                        Exit For
                    End If
                Next ipfu
                ' When no pnr matches, the For loop leaves ipfu at pfu + 1, so this test tells a
                ' found entry from none.
                If ipfu <= BS0z.pfu Then
                    psText = SSKevsys(BS0pfueb(ipfu).sptr).sKbez
                    For itk = BS0pfueb(ipfu).tptr To BS0pfueb(ipfu).tptr + BS0pfueb(ipfu).anzt - 1
                        If SSKhpv(BS0pfteil(itk).stdptr).bIstProfilBgrp Then
                            pbFehler = True
                            psText &= " / " & SSKhpv(BS0pfteil(itk).stdptr).sKbez
                            Exit For
                        End If
                    Next itk
                End If
            End If
            If pbFehler Then
                Exit For
            End If
        Next ips
        If pbFehler Then
            If xiProgramm = KNN_ANWPROGWERT_AUFTRAG Then
                Erfz28.ALLG_FEHL_aufnehmen(KNN_FEHLERKLASSE_Pruefungen, iFehlerklasse, 0, psText, KNN_FEHLERKLASSE_BGRP_INNEN_PFTYP, False)
            Else
                Erfz28.ALLG_FEHL_aufnehmen(KNN_ANWPROGWERT_PLSTRUK, 410, 0, psText, KNN_FEHLERKLASSE_BGRP_INNEN_PFTYP, False)
                Dim temp As Short = 0
                erfz04.ALLG_FEHL_auswerten(temp)
            End If
        End If


        csFehlerzeile = ilzpsave
    End Sub

    ''' <summary>
    ''' Calls PLSB_EINL_PruefeHDHZ for every feldueb index: with the BS2 arrays and argument 2 for
    ''' wood-aluminium, and with the BS1 arrays and argument 1 for aluminium or plastics. Each index
    ''' is checked first with the switch False and mode 0, then with the switch True and mode 1. Any
    ''' other material checks nothing.
    ''' </summary>
    Public Sub PLSB_EINL_HDHZ()
        Const csMethode As String = "PLSB_EINL_HDHZ"

        Dim ilzpsave As Integer
        Dim i As Short
        Dim iSprStil As Boolean

        ilzpsave = csFehlerzeile
        csFehlerzeile = csMethode_No + 114

        ' The original switch value is kept so it can be restored after the loops toggle it.
        iSprStil = gtSchalter.bBearbeitenBldEinleger

        If CSaftmerk.material.IsWoodAluminum Then
            ' Einleger überprüfen
            For i = 1 To BSz.feldueb
                gtSchalter.bBearbeitenBldEinleger = False
                PLSB_EINL_PruefeHDHZ(0, 2, i, False, BS2fz, BS2felds, BS2einlf, BS2einl, BS2iverb, BS2bld)
                gtSchalter.bBearbeitenBldEinleger = True
                PLSB_EINL_PruefeHDHZ(1, 2, i, False, BS2fz, BS2felds, BS2einlf, BS2einl, BS2iverb, BS2bld)
            Next i

        ElseIf CSaftmerk.material.IsAluminumOrPlastics Then
            ' Einleger Bauteile überprüfen
            For i = 1 To BSz.feldueb
                gtSchalter.bBearbeitenBldEinleger = False
                PLSB_EINL_PruefeHDHZ(0, 1, i, False, BS1fz, BS1felds, BS1einlf, BS1einl, BS1iverb, BS1bld)
                gtSchalter.bBearbeitenBldEinleger = True
                PLSB_EINL_PruefeHDHZ(1, 1, i, False, BS1fz, BS1felds, BS1einlf, BS1einl, BS1iverb, BS1bld)

                ' When the kz character code is above 90, a third call is made with the fourth
                ' argument True and the switch still True.
                If erfz25.Asc_C(BSfeldueb(i).kz) > 90 Then
                    PLSB_EINL_PruefeHDHZ(0, 1, i, True, BS1fz, BS1felds, BS1einlf, BS1einl, BS1iverb, BS1bld)
                End If
            Next i
        End If

        ' Bearbeitungsstil zurücksetzen
        gtSchalter.bBearbeitenBldEinleger = iSprStil

        csFehlerzeile = ilzpsave
    End Sub

End Module
