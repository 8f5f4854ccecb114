' Helpers for a construction calculation that work on shared global tables. The Einleger searches
' walk the index list BS0einlf backwards or forwards and let ALLG_EINL_Aktiv decide which entry is
' the first hit. Other routines read or swap pointers in system, coupling and glazing-bar tables,
' and set the mirrored state of system profiles to match gtSchalter.bGespiegeltePosition. Two
' routines delete matching records from a frame-update table by compacting it in place. Every
' routine saves the global csFehlerzeile, sets its own number and restores the saved value before
' it returns, so the caller's marker is kept.
Imports System.Math
Imports Telbetra.Framework.Logging
Imports Telbetra.Construction.Enumerations
Imports Telbetra.Construction.Types
Imports Telbetra.Construction.Text
Partial Public Module erfz27

#Region "--- Prozeduren ---"

    '----------------------------------------------------------------------------------------
    ' Prozedur  : ALLG_EINL_VorherigerEinleger
    ' Kurzbeschr: Liefert den vorherigen aktiven Einleger oder 0
    '----------------------------------------------------------------------------------------
    Function ALLG_EINL_VorherigerEinleger(ByVal pbVerbund As Boolean, ByVal piFeldNr As Short, ByVal piSnr As Short, _
         ByVal piIdx As Short, ByVal piIdxSuch As Short, _
         ByRef BS0bld() As Tblendrahmen, ByRef BS0felds() As Tfeldseite, ByRef BS0einlf() As Short, ByRef BS0einl() As Teinleger) As Short

        ' Holds the caller's csFehlerzeile so that it can be restored just before the Return.
        Dim iAlt As Integer

        iAlt = csFehlerzeile
        csFehlerzeile = 6217031

        Dim iSnrErg As Short
        Dim sAnzSchic As Short
        Dim sEinlnr As Short
        Dim asSchic(1) As Short
        Dim sEinlIdx As Short

        ' The result defaults to piSnr and is returned unchanged when no earlier entry passes the
        ' ALLG_EINL_Aktiv check.
        iSnrErg = piSnr

        ' With the switch on, ALLG_EINL_Aktiv_Felder supplies the count and list of fields to
        ' test. Otherwise the list holds only piFeldNr.
        If gtSchalter.bBearbeitenBldEinleger Then
            ALLG_EINL_Aktiv_Felder(piFeldNr, piIdx, sAnzSchic, asSchic, BS0einl)
        Else
            sAnzSchic = 1
            asSchic(1) = piFeldNr
        End If 'bBearbeitenBldEinleger
        ' Walks BS0einlf backwards from the position just before piIdxSuch, so the first hit is
        ' the nearest preceding entry. When piIdxSuch is 1 or less the loop does not run, and
        ' position 0 is never examined.
        For sEinlIdx = piIdxSuch - 1 To 1 Step -1
            sEinlnr = BS0einlf(sEinlIdx)
            ' The object argument is always 1000 + piIdx here, even when piIdx is 0 or negative;
            ' for example piIdx 3 gives 1003. ObersterEinleger and NaechsterEinleger pass piSnr
            ' instead in that case.
            If ALLG_EINL_Aktiv(7, sEinlnr, pbVerbund, sAnzSchic, asSchic, 1000 + piIdx, BS0bld, BS0felds, BS0einl, False) Then
                ' The found number is offset by 5000, so a BS0einlf entry of 12 yields 5012.
                iSnrErg = 5000 + sEinlnr
                Exit For
            End If
        Next ' sEinlIdx

        '##########################################################################
        csFehlerzeile = iAlt

        Return iSnrErg
    End Function ' ALLG_EINL_VorherigerEinleger

    '----------------------------------------------------------------------------------------
    ' Prozedur  : ALLG_EINL_ObersterEinleger
    ' Kurzbeschr: Liefert den obersten aktiven Einleger oder eine gegebene Schichtnummer
    '----------------------------------------------------------------------------------------
    Function ALLG_EINL_ObersterEinleger(ByVal pbVerbund As Boolean, ByVal piFeldNr As Short, ByVal piSnr As Short, ByVal piIdx As Short, ByVal piIdxSuch As Short, _
         ByRef BS0bld() As Tblendrahmen, ByRef BS0felds() As Tfeldseite, ByRef BS0einlf() As Short, ByRef BS0einl() As Teinleger, _
         Optional ByVal pbBestimmeFelder As Boolean = True, Optional ByVal pbOhneTeileinleger As Boolean = False, Optional ByRef piIdxf As Short = 0) As Short

        Dim iAlt As Integer

        iAlt = csFehlerzeile
        csFehlerzeile = 6217032

        Dim iSnrErg As Short
        Dim sAnzSchic As Short
        Dim sEinlnr As Short
        Dim asSchic(1) As Short
        Dim sEinlIdx As Short
        Dim sObType As Short
        Dim sNichtDarstellbareEinlBerükschtigen As Short

        iSnrErg = piSnr

        ' Fields are looked up only when the global switch is on and pbBestimmeFelder is True.
        ' With pbBestimmeFelder False, only piFeldNr is tested.
        If gtSchalter.bBearbeitenBldEinleger AndAlso pbBestimmeFelder Then
            ALLG_EINL_Aktiv_Felder(piFeldNr, piIdx, sAnzSchic, asSchic, BS0einl)
        Else
            sAnzSchic = 1
            asSchic(1) = piFeldNr
        End If ' gtSchalter.bBearbeitenBldEinleger
        ' A positive piIdx is passed as 1000 + piIdx (index 2 gives 1002). Otherwise piSnr itself
        ' is passed to ALLG_EINL_Aktiv.
        If piIdx > 0 Then
            sObType = 1000 + piIdx
        Else
            sObType = piSnr
        End If ' piIdx > 0
        ' The first ALLG_EINL_Aktiv argument is 7, or 7 + 16 = 23 when pbOhneTeileinleger is set.
        sNichtDarstellbareEinlBerükschtigen = 7
        If pbOhneTeileinleger Then sNichtDarstellbareEinlBerükschtigen += 16
        ' Searches backwards from piIdxSuch - 1 down to 1, the same direction as
        ' ALLG_EINL_VorherigerEinleger, and stops at the first entry that passes.
        For sEinlIdx = piIdxSuch - 1 To 1 Step -1
            sEinlnr = BS0einlf(sEinlIdx)

            If ALLG_EINL_Aktiv(sNichtDarstellbareEinlBerükschtigen, sEinlnr, pbVerbund, sAnzSchic, asSchic, sObType, BS0bld, BS0felds, BS0einl, False) Then

                iSnrErg = 5000 + sEinlnr
                ' Reports the BS0einlf position of the hit. When nothing is found, piIdxf keeps
                ' whatever value the caller passed in.
                piIdxf = sEinlIdx
                Exit For
            End If
        Next ' sEinlIdx

        '##########################################################################
        csFehlerzeile = iAlt

        Return iSnrErg
    End Function ' ALLG_EINL_ObersterEinleger

    '----------------------------------------------------------------------------------------
    ' Prozedur  : ALLG_EINL_NaechsterEinleger
    ' Kurzbeschr: Liefert den nächsten aktiven Einleger oder 0
    '----------------------------------------------------------------------------------------
    Function ALLG_EINL_NaechsterEinleger(ByVal pbVerbund As Boolean, ByVal piFeldNr As Short, ByVal piSnr As Short, ByVal piIdx As Short, ByVal piIdxSuch As Short, _
        ByRef BS0bld() As Tblendrahmen, ByRef BS0fz As Tfzaehler, ByRef BS0felds() As Tfeldseite, ByRef BS0einlf() As Short, ByRef BS0einl() As Teinleger, _
        Optional ByVal pbNehmeMerkSnr As Boolean = False) As Short

        Dim iAlt As Integer

        iAlt = csFehlerzeile
        csFehlerzeile = 6217033

        Dim iSnrErg As Short
        Dim sAnzSchic As Short
        Dim sEinlnr As Short
        Dim asSchic(1) As Short
        Dim sEinlIdx As Short
        Dim sObType As Short

        iSnrErg = piSnr

        If gtSchalter.bBearbeitenBldEinleger Then
            ALLG_EINL_Aktiv_Felder(piFeldNr, piIdx, sAnzSchic, asSchic, BS0einl)
        Else
            sAnzSchic = 1
            asSchic(1) = piFeldNr
        End If 'bBearbeitenBldEinleger
        If piIdx > 0 Then
            sObType = 1000 + piIdx
        Else
            sObType = piSnr
        End If ' piIdx > 0
        ' Searches forwards from piIdxSuch + 1 up to the count BS0fz.einlf. When piIdxSuch is
        ' already at or past that count, no entry is tested and piSnr is returned.
        For sEinlIdx = piIdxSuch + 1 To BS0fz.einlf
            sEinlnr = BS0einlf(sEinlIdx)
            ' Unlike the two backward searches, this one forwards pbNehmeMerkSnr as the last
            ' ALLG_EINL_Aktiv argument instead of a fixed False.
            If ALLG_EINL_Aktiv(7, sEinlnr, pbVerbund, sAnzSchic, asSchic, sObType, BS0bld, BS0felds, BS0einl, pbNehmeMerkSnr) Then
                iSnrErg = 5000 + sEinlnr
                Exit For
            End If
        Next ' sEinlIdx

        '##########################################################################
        csFehlerzeile = iAlt

        Return iSnrErg
    End Function ' ALLG_EINL_NaechsterEinleger

    '----------------------------------------------------------------------------------------
    ' Prozedur  : ALLG_PRS_KUNST_SystemStdPtrLR
    '----------------------------------------------------------------------------------------
    ' piStdPtr(1)=von STD Links
    ' piStdPtr(2)=von STD Rechts
    ' piStdPtr(1) startet von oben westliches Kopel
    ' piStdPtr(2) startet von unten
    ' bei unterer horizontalen Schräge STD Links vor STD rechts
    Public Sub ALLG_PRS_KUNST_SystemStdPtrLR(ByRef piPnr As Short, ByRef BS0z As Tzaehler, ByRef BS0pfueb() As Tkopplungueberblick, _
                                             ByRef BS0pfteil() As Tkopplungteil, ByRef piStdPtr() As Short, _
                                             Optional ByRef piIdx1 As Short = 0, Optional ByRef piIdx2 As Short = 0, _
                                            Optional ByRef piIdxUeb As Short = 0)

        ' Saves the caller's csFehlerzeile, which is restored at the end of the Sub.
        Dim iAlt As Integer

        iAlt = csFehlerzeile
        csFehlerzeile = 6217034

        Dim s As Short
        Dim sSNRP As Short
        Dim bFenstertür As Boolean

        ' Entries in BSurfelds are matched by 1000 + piPnr; for example piPnr 4 is looked for as
        ' 1004.
        sSNRP = 1000 + piPnr
        ' Scans the global BSurfelds up to BSz.urfseite, not the BS0z passed in. It stops at the
        ' first entry with this number and kurs "4", whether or not that edge is steep.
        For s = 1 To BSz.urfseite
            If BSurfelds(s).snr = sSNRP And BSurfelds(s).kurs = "4" Then
                ' An edge counts as steep when |dy/dx| >= 1. For example, (0,0) to (10,30) gives 3
                ' and sets bFenstertür, while (0,0) to (30,10) gives 0.33 and does not.
                If Abs((BSurfelds(s).aussen.ay - BSurfelds(s).aussen.ey) / (BSurfelds(s).aussen.ax - BSurfelds(s).aussen.ex)) >= 1 Then
                    bFenstertür = True
                End If
                Exit For
            End If ' BSurfeld(s).snr =
        Next ' s
        ' Both pointers are reset first, so they come back as 0 when no overview entry has pnr =
        ' piPnr. In that case the optional index outputs keep the caller's values.
        piStdPtr(1) = 0
        piStdPtr(2) = 0
        ' The first overview entry for piPnr describes a run of parts starting at tptr with anzt
        ' members. For example, tptr 5 and anzt 3 give piIdx1 = 5 and piIdx2 = 7, and the pointers
        ' are read from parts 5 and 7.
        For s = 1 To BS0z.pfu
            If BS0pfueb(s).pnr = piPnr Then
                piIdxUeb = s
                piIdx1 = BS0pfueb(s).tptr
                piIdx2 = BS0pfueb(s).tptr + BS0pfueb(s).anzt - 1
                piStdPtr(1) = BS0pfteil(BS0pfueb(s).tptr).stdptr
                piStdPtr(2) = BS0pfteil(BS0pfueb(s).tptr + BS0pfueb(s).anzt - 1).stdptr
                ' For a steep edge, the two pointers read from the first and last part go through
                ' Swap.
                If bFenstertür Then
                   Swap(piStdPtr(1), piStdPtr(2))
                End If
                Exit For
            End If
        Next ' s
        csFehlerzeile = iAlt
    End Sub ' ALLG_PRS_KUNST_SystemStdPtrLR

    '--------------------------------------------------------------------------------
    Function ALLG_ZwNrOben() As Short
        '===========================================================================
        Dim sZW25 As Short
        ' Keeps the caller's csFehlerzeile for restoring before return.
        Dim iAlt As Integer
        '===========================================================================

        iAlt = csFehlerzeile
        csFehlerzeile = 6217036


        'ZW im Rahmenraster suchen mit Kz = 3
        For sZW25 = 1 To BS1z.zwbld
            If BS1zwbld(sZW25).kurs = "3"c Then
                ALLG_ZwNrOben = sZW25
                Exit For
            End If
        Next sZW25

        csFehlerzeile = iAlt
    End Function ' ALLG_ZwNrOben

    '----------------------------------------------------------------------------------------
    ' Prozedur  : Austausch
    ' Kurzbeschr: Alle Vorkommen von psSuch in psKette durch psErsetz ersetzen
    '----------------------------------------------------------------------------------------
    Sub Austausch(ByRef psKette As String, ByVal psSuch As String, ByVal psErsetz As String)
        Dim iAlt As Integer

        iAlt = csFehlerzeile
        csFehlerzeile = 6217038
        Dim z As Integer
        Dim y As Integer

        ' Length of the search text, used both to guard against an empty pattern and to skip past
        ' the match in Mid.
        y = Len(psSuch)
        ' With an empty psSuch, InStr would report a match at position 1 every time and the loop
        ' would never end, so the routine returns early. It restores csFehlerzeile first because
        ' the normal restore is skipped.
        If y = 0 Then
            csFehlerzeile = iAlt
            Exit Sub
        End If
        z = InStr(psKette, psSuch)
        ' Each pass searches again from the start, so text produced by a replacement is matched
        ' again. For example, "aaa" with "aa" replaced by "a" becomes "aa" and then "a". When
        ' psErsetz contains psSuch, the search continues after the inserted text instead.
        Do While z > 0
            ' Rebuilds the string around the match. For example, "abXcd" with "X" replaced by
            ' "YY": z = 3 gives "ab" & "YY" & "cd" = "abYYcd".
            psKette = Left(psKette, z - 1) & psErsetz & Mid(psKette, z + y)
            z = If(InStr(psErsetz, psSuch) > 0, InStr(z + Len(psErsetz), psKette, psSuch), InStr(psKette, psSuch))
        Loop
        csFehlerzeile = iAlt
    End Sub ' Austausch

    '--------------------------------------------------------------------------------
    Function GLAS_SprosseHolzAlu(ByRef pbHolz As Boolean, ByRef piGlasSeite As Short) As Boolean
        '===========================================================================
        Dim sHS27 As Short
        Dim sSprSeite As Short
        Dim iAlt As Integer
        '===========================================================================

        iAlt = csFehlerzeile
        csFehlerzeile = 6217040


        ' The result stays False unless the glass side refers to an HSspr entry and the selected
        ' variant has type "2".
        GLAS_SprosseHolzAlu = False
        ' Only urseite values above 5000 are handled; subtracting 5000 gives the HSspr index, so
        ' 5007 refers to entry 7.
        If BSglasseite(piGlasSeite).urseite > 5000 Then
            sHS27 = BSglasseite(piGlasSeite).urseite - 5000
            ' The high bit (&H80) of the character code of kz selects variant side 2, otherwise
            ' side 1. For example, code &H81 picks side 2 and &H01 picks side 1.
            If (Asc_C(HSspr(sHS27).kz) And &H80) = &H80 Then
                sSprSeite = 2
            Else
                sSprSeite = 1
            End If
            If pbHolz Then
                ' pbHolz selects between SSHsprvar.typ and SSKsprvar.sTyp. Both are reached
                ' through the same BSsprbenutzer variant for the chosen side. pbHolz is only read,
                ' never changed.
                If SSHsprvar(BSsprbenutzer(SPR_IndexBenutzerAusHSspr(sHS27)).daten.variante(sSprSeite)).typ = "2" Then
                    GLAS_SprosseHolzAlu = True
                End If
            Else
                If CStr(SSKsprvar(BSsprbenutzer(SPR_IndexBenutzerAusHSspr(sHS27)).daten.variante(sSprSeite)).sTyp) = "2" Then
                    GLAS_SprosseHolzAlu = True
                End If
            End If ' pbHolz 
        End If ' BSglasseite 
        csFehlerzeile = iAlt
    End Function ' GLAS_SprosseHolzAlu

    '--------------------------------------------------------------------------------
    Function Sonderkunde(ByRef psName As String) As Boolean
        ' Returns False for any psName; the argument is not read.
        Sonderkunde = False
    End Function ' Sonderkunde

    '--------------------------------------------------------------------------------
    Public Function SprossenTypVariante(ByRef piPtrVar As Short, Optional ByRef piQptr1 As Short = 0) As String
        Dim sErg As String = String.Empty

        sErg = " "

        ' The material decides which variant table is read. piQptr1 is written only in the
        ' SSHsprvar branch and keeps the caller's value otherwise.
        If CSaftmerk.material.IsWoodOrWoodAluminum Then
            sErg = SSHsprvar(piPtrVar).typ.ToString
            piQptr1 = SSHsprvar(piPtrVar).qptr1
        Else
            sErg = SSKsprvar(piPtrVar).sTyp.ToString
        End If

        Return sErg
    End Function


    '--------------------------------------------------------------------------------
    Sub M_SaetzeLoeschen(ByRef piZwNr As Short, ByRef piSchicht As Short, ByRef piLage As Short, ByRef BS0z As Tzaehler, _
                         ByRef BS0bldupd() As Trahmenupdate)
        '===========================================================================
        Dim RS34 As Short
        Dim neuaufb As Short
        Dim wzl As String = String.Empty
        Dim wzk As String = String.Empty
        ' Marks, per record index, which entries of BS0bldupd are to be removed; it is resized
        ' once the record count is known.
        Dim ber(0) As Boolean
        Dim iAlt As Integer
        ' Bit 1 means a layer filter is active and bit 2 means a position filter is active. A zero
        ' piSchicht or piLage leaves its bit clear and acts as a wildcard.
        Dim sAnzAddFltr As Short
        '===========================================================================

        iAlt = csFehlerzeile
        csFehlerzeile = 6217046

        ' With no records the marking is skipped; the compaction loop then does not run and the
        ' count stays 0.
        If BS0z.rahmupd > 0 Then
            ReDim ber(BS0z.rahmupd)
            If piSchicht > 0 Then
                ' The layer number is turned into a one-character string via Chr, because idnr2
                ' holds it in that form; piSchicht 3 is compared as Chr(3).
                wzl = Chr(piSchicht)
                sAnzAddFltr += 1
            End If 'schicht>0
            If piLage > 0 Then
                wzk = Chr(piLage)
                sAnzAddFltr += 2
            End If 'lage>0

            For RS34 = 1 To BS0z.rahmupd
                If BS0bldupd(RS34).typ = "M" And BS0bldupd(RS34).idnr1 = piZwNr Then
                    ' And binds tighter than Or, so each bracket reads as "filter bit set and
                    ' field matches, or bit clear". For example, piSchicht 2 and piLage 0 give
                    ' flags 1, so only idnr2 is tested besides typ "M" and idnr1.
                    If ((sAnzAddFltr And 1) = 1 And BS0bldupd(RS34).idnr2 = wzl _
                        Or (sAnzAddFltr And 1) = 0) _
                        AndAlso _
                        ((sAnzAddFltr And 2) = 2 And BS0bldupd(RS34).idnr3 = wzk _
                        Or (sAnzAddFltr And 2) = 0) Then
                        ber(RS34) = True
                    End If 'bs34.idnr2=schicht
                End If 'bs34.typ=M
            Next 'RS34
        End If 'BS0z.rahmupd>0

        neuaufb = 0
        ' Compacts in place, keeping order. Unmarked records are copied forward as clones, and
        ' because neuaufb never exceeds RS34 no unread record is overwritten. With 5 records and 2
        ' and 4 marked, records 1, 3 and 5 end up at 1, 2 and 3 and the count becomes 3. Slots
        ' past the new count keep old contents.
        For RS34 = 1 To BS0z.rahmupd
            If Not ber(RS34) Then
                neuaufb = neuaufb + 1
                BS0bldupd(neuaufb) = BS0bldupd(RS34).Clone
            End If 'nicht ber(RS34)
        Next 'RS34

        BS0z.rahmupd = neuaufb

        csFehlerzeile = iAlt
    End Sub ' M_SaetzeLoeschen

    '--------------------------------------------------------------------------------
    'Spiegeln der Systeme bei gespiegelter Position
    Public Sub STD_UmsetzenSystemeBeiSpiegelPosition(ByRef pbAlles As Boolean)
        ' Holds the caller's csFehlerzeile; both the normal path and the early jump restore it at
        ' LL_SCHLUSS.
        Dim iAlt As Integer
        '===========================================================================
        Dim sKR234 As Short
        Dim sKR34 As Short
        Dim sIdx As Short
        Dim sRs34 As Short
        Dim sFsFlg45 As Short 'Flügelprofil
        Dim sF34 As Short
        Dim sI34 As Short
        Dim sFs34 As Short

        iAlt = csFehlerzeile
        csFehlerzeile = 6217048
        ' nur wenn massgebenden Position nicht gespiegelt ist, die Systeme umsetzen
        If Not pbAlles Then
            ' Without pbAlles, nothing changes unless the position is mirrored. With pbAlles,
            ' entries are also turned back when the position is not mirrored.
            If Not gtSchalter.bGespiegeltePosition Then GoTo LL_SCHLUSS
        End If ' Not pbAlles

        '--------------------Tueren------------------------------------
        If CSaftmerk.material.IsWoodOrWoodAluminum Then
            ' With pbAlles every frame system from 1 is checked; otherwise only the last one,
            ' SSHz.iRsys.
            If pbAlles Then
                sRs34 = 1
            Else
                sRs34 = SSHz.iRsys
            End If ' pbAlles
            For sIdx = sRs34 To SSHz.iRsys
                ' An entry is changed only when its own flag differs from the global mirrored
                ' flag, and the flag is inverted afterwards. A second call with the same global
                ' state therefore leaves the entry as it is.
                If SSHblds(sIdx).bSystemGedreht <> gtSchalter.bGespiegeltePosition Then
                    ' The pairs at indices 2 and 4 and the corner pointers 1/2 and 3/4 go through
                    ' Swap, and so do the aptr entries 3 and 4.
                    Swap(SSHblds(sIdx).qptr(2), SSHblds(sIdx).qptr(4))
                    Swap(SSHblds(sIdx).aptr(3), SSHblds(sIdx).aptr(4))
                    Swap(SSHblds(sIdx).breite(2), SSHblds(sIdx).breite(4))
                    Swap(SSHblds(sIdx).eckptr(1), SSHblds(sIdx).eckptr(2))
                    Swap(SSHblds(sIdx).eckptr(3), SSHblds(sIdx).eckptr(4))
                    SSHblds(sIdx).bSystemGedreht = Not SSHblds(sIdx).bSystemGedreht
                End If 'gedreht
            Next 'sIdx

            '------------------------Drehflügel----------------------------
            If pbAlles Then
                ' Same choice of range as for frames: all sash systems, or only the last one,
                ' SSHz.fsys.
                sFs34 = 1
            Else
                sFs34 = SSHz.fsys
            End If ' pbAlles
            For sIdx = sFs34 To SSHz.fsys
                If SSHflgs(sIdx).bSystemGedreht <> gtSchalter.bGespiegeltePosition Then
                    Swap(SSHflgs(sIdx).qptr(2), SSHflgs(sIdx).qptr(4))
                    Swap(SSHflgs(sIdx).breite(2), SSHflgs(sIdx).breite(4))
                    Swap(SSHflgs(sIdx).eckptr(1), SSHflgs(sIdx).eckptr(2))
                    Swap(SSHflgs(sIdx).eckptr(3), SSHflgs(sIdx).eckptr(4))
                    ' The insert entries eptr .. eptr + anz - 1 have lage "2" and "4" exchanged,
                    ' and other lage values are left alone. For example, eptr 10 and anz 3 cover
                    ' entries 10 to 12.
                    If (SSHflgs(sIdx).eptr > 0) And (SSHflgs(sIdx).anz > 0) Then
                        'EinlageP
                        For sI34 = SSHflgs(sIdx).eptr To SSHflgs(sIdx).eptr + SSHflgs(sIdx).anz - 1
                            If SSHeinls(sI34).lage = "2" Then
                                SSHeinls(sI34).lage = "4"c
                            ElseIf SSHeinls(sI34).lage = "4" Then
                                SSHeinls(sI34).lage = "2"c
                            End If 'Lage4
                        Next 'sI34
                    End If 'eptr>0 und anz>0

                    SSHflgs(sIdx).bSystemGedreht = Not SSHflgs(sIdx).bSystemGedreht
                End If 'gedreht
            Next ' sIdx
            '------------------------ENDE TÜREN------------------------
        End If ' CSaftmerk.material.IsWoodOrWoodAluminum
        '-----------------------Kunststoff-----------------------------
        If Not CSaftmerk.material.IsWood Then
            ' Plastic frame variants are handled only with pbAlles; without it, only the last sash
            ' variant below is processed.
            If pbAlles Then
                ' ALLES gespiegelte Position umkehren
                '---------------KK/F vorher gespiegelte Position------------
                ' Kunstsysteme / Kopelrahmen
                For sKR234 = 1 To SSKz.iRsysVar
                    If SSKrsysv(sKR234).bSystemGedreht <> gtSchalter.bGespiegeltePosition Then
                        For sKR34 = SSKrsysv(sKR234).iProfV To SSKrsysv(sKR234).iProfB
                            ' Every profile in the variant's range iProfV..iProfB is handled. For
                            ' yLage 1 or 2 the corner pointers go through Swap. Values 3 and 4 are
                            ' exchanged, and their corner pointers go through Swap only when yWas
                            ' is 0.
                            Select Case SSKrsysp(sKR34).yLage
                                Case 1, 2
                                    Swap(SSKrsysp(sKR34).yEckPtr(1), SSKrsysp(sKR34).yEckPtr(2))
                                Case 3
                                    SSKrsysp(sKR34).yLage = 4
                                    If SSKrsysp(sKR34).yWas = 0 Then
                                        Swap(SSKrsysp(sKR34).yEckPtr(1), SSKrsysp(sKR34).yEckPtr(2))
                                    End If
                                Case 4
                                    SSKrsysp(sKR34).yLage = 3
                                    If SSKrsysp(sKR34).yWas = 0 Then
                                        Swap(SSKrsysp(sKR34).yEckPtr(1), SSKrsysp(sKR34).yEckPtr(2))
                                    End If
                            End Select
                        Next ' sKR34
                        SSKrsysv(sKR234).bSystemGedreht = Not SSKrsysv(sKR234).bSystemGedreht
                    End If 'gedreht
                Next 'sKR234

                ' Kunstsysteme / Kopelrahmen, letzte Tür immer spiegeln
                If SSKrsysv(SSKz.iIdxRsys).bSystemGedreht <> gtSchalter.bGespiegeltePosition Then
                    For sKR34 = SSKrsysv(SSKz.iIdxRsys).iProfV To SSKrsysv(SSKz.iIdxRsys).iProfB
                        Select Case SSKrsysp(sKR34).yLage
                            Case 1, 2
                                Swap(SSKrsysp(sKR34).yEckPtr(1), SSKrsysp(sKR34).yEckPtr(2))
                            Case 3
                                SSKrsysp(sKR34).yLage = 4
                                If SSKrsysp(sKR34).yWas = 0 Then
                                    Swap(SSKrsysp(sKR34).yEckPtr(1), SSKrsysp(sKR34).yEckPtr(2))
                                End If
                            Case 4
                                SSKrsysp(sKR34).yLage = 3
                                If SSKrsysp(sKR34).yWas = 0 Then
                                    Swap(SSKrsysp(sKR34).yEckPtr(1), SSKrsysp(sKR34).yEckPtr(2))
                                End If
                        End Select
                    Next ' sKR34
                    SSKrsysv(SSKz.iIdxRsys).bSystemGedreht = Not SSKrsysv(SSKz.iIdxRsys).bSystemGedreht
                End If 'gedreht
                ' Kunstsysteme / Flügel
                sFsFlg45 = 1
            Else
                ' sFsFlg45 first holds the start index of the sash loop and is then reused as the
                ' inner profile loop variable. This works because a For loop reads its start value
                ' only once.
                sFsFlg45 = SSKz.iFsysVar
            End If ' pbAlles
            For sIdx = sFsFlg45 To SSKz.iFsysVar
                If SSKfsysv(sIdx).bSystemGedreht <> gtSchalter.bGespiegeltePosition Then
                    ' Each sash variant has up to three profile groups, given as start pointer and
                    ' count. A group with a zero pointer or count is skipped.
                    For sF34 = 1 To 3
                        If SSKfsysv(sIdx).iFptr(sF34) > 0 AndAlso SSKfsysv(sIdx).iFanz(sF34) > 0 Then
                            'Flgprofile

                            For sFsFlg45 = SSKfsysv(sIdx).iFptr(sF34) To SSKfsysv(sIdx).iFptr(sF34) + SSKfsysv(sIdx).iFanz(sF34) - 1
                                Select Case SSKfsysp(sFsFlg45).yLage
                                    Case 1, 2
                                        Swap(SSKfsysp(sFsFlg45).yEckPtr(1), SSKfsysp(sFsFlg45).yEckPtr(2))
                                    Case 3
                                        SSKfsysp(sFsFlg45).yLage = 4
                                        If SSKfsysp(sFsFlg45).yWas = 0 Then
                                            Swap(SSKfsysp(sFsFlg45).yEckPtr(1), SSKfsysp(sFsFlg45).yEckPtr(2))
                                        End If
                                    Case "4"
                                        SSKfsysp(sFsFlg45).yLage = 3
                                        If SSKfsysp(sFsFlg45).yWas = 0 Then
                                            Swap(SSKfsysp(sFsFlg45).yEckPtr(1), SSKfsysp(sFsFlg45).yEckPtr(2))
                                        End If
                                End Select
                            Next 'sFsFlg45

                        End If 'Fptr>0 and Fanz>0

                    Next 'sF34
                    ' The flag is inverted once per variant after all three groups, so the variant
                    ' then matches the global mirrored state.
                    SSKfsysv(sIdx).bSystemGedreht = Not SSKfsysv(sIdx).bSystemGedreht
                End If ' SSKfsysv(sIdx).bSystemGedreht
            Next ' sIdx
        End If ' Not CSaftmerk.material.IsWood




        '-------------------------------------------------------------------------
LL_SCHLUSS:
        csFehlerzeile = iAlt
    End Sub ' STD_UmsetzenSystemeBeiSpiegelPosition

    '----------------------------------------------------------------------------------------
    ' Prozedur  : UMR_InitLuft
    ' Kurzbeschr: Feststellen der Falzlüftung aus Kundenposition bzw. Grund unter Berücksichtigung der Zuluftposition
    '----------------------------------------------------------------------------------------
    Function UMR_InitLuft(ByRef pbKunst As Boolean, ByRef piIdx As Short) As String
        '===========================================================================
        Dim s As Short
        Dim rotat As Single
        Dim stmp As String = String.Empty
        Dim stmp2 As String = String.Empty
        Dim soLicht As String = String.Empty
        Dim ecktmp As New echtkoord
        Dim cMani As New Datenausbldupdate
        Dim iAlt As Integer
        '===========================================================================

        iAlt = csFehlerzeile
        csFehlerzeile = 6217050

        ' The last character of ken is kept to be passed to ALLG_BestimmeLageKunst.
        stmp2 = Right(bldraster(piIdx).ken.ToString, 1)
        'Lüftung aus Position
        If gtSchalter.bLuftAusPosGrd Then
            ' UMR_LageLuft returns 1 to 4, or 0 for an unlisted ken character. That value indexes
            ' CSaftmerk.lichtzu, and the result is formatted by ALLG_ZahlInString.
            s = UMR_LageLuft(piIdx)
            rotat = CSaftmerk.lichtzu(s)
            soLicht = ALLG_ZahlInString(False, 0, rotat, False, False, False)
        Else
            If pbKunst Then
                'kunst: Suchen Rahmenänderungssätze: 
                '        -offen und nach aussen 
                '        -offen und zur seite
                ecktmp.ax = bldraster(piIdx).ax
                ' The x coordinates are copied as they are, while ay and ey are exchanged, so
                ' ecktmp holds the raster edge with its y values reversed.
                ecktmp.ex = bldraster(piIdx).ex
                ecktmp.ay = bldraster(piIdx).ey
                ecktmp.ey = bldraster(piIdx).ay

                stmp = ALLG_BestimmeLageKunst(stmp2, ecktmp, False) 'so wie in gp

                cMani.ptr(1) = MBLU_profnrausSTD(1, stmp)

                ' Rahmenaenderungensuchen searches the BS1 update records of type "B" for this
                ' raster index and may change cMani.ptr(1). It starts from the profile number
                ' found via MBLU_profnrausSTD.
                Call Rahmenaenderungensuchen(cMani, 1, 2, 0, "B", piIdx, " ", " ", 0, BS1z.rahmupd, BS1bldupd, False, False)
                ' When no profile pointer remains, rotat keeps its initial 0, so the returned text
                ' is ALLG_ZahlInString's formatting of 0.
                If cMani.ptr(1) > 0 Then
                    rotat = SSKhpfakz(SSKhp(SSKhpv(cMani.ptr(1)).iPtrHP).iPtrFalzKz(2)).eSoLicht 'LichtFalz_K
                End If 'Ptr(1)>0
                soLicht = ALLG_ZahlInString(False, 0, rotat, False, False, False)
            Else
                'holz:
                soLicht = String.Empty
            End If 'pbkunst
        End If 'luftausposgrd

        UMR_InitLuft = soLicht
        csFehlerzeile = iAlt
    End Function ' UMR_InitLuft

    '----------------------------------------------------------------------------------------
    ' Prozedur  : UMR_LageLuft
    ' Kurzbeschr: Bestimmen Lage Lüftung in Grund (Kanzel, links, rechts, liegend)
    '----------------------------------------------------------------------------------------
    Function UMR_LageLuft(ByRef piIdx As Short) As Short

        Dim iAlt As Integer
        Dim LLsp As Single
        Dim sLage As Short
        Dim stmp As String = String.Empty

        iAlt = csFehlerzeile
        csFehlerzeile = 6217052

        ' Only the last character of ken decides the position. "1", "3", "5", "7" and "9" map
        ' directly, while the other cases also depend on the edge slope.
        stmp = Right(bldraster(piIdx).ken.ToString, 1)
        Select Case stmp
            Case "1" 'links
                sLage = 3
            Case "5" 'rückwärts
                sLage = 4
            Case "7" 'rechts
                sLage = 2
            Case "3", "9"
                sLage = 1 'oben
            Case Else
                ' LLsp is the slope |dy/dx| of the raster edge; values below 1 mean flatter than
                ' 45 degrees. For example, ken ending in "4" with ay = 0, ey = 10, ax = 0 and ex =
                ' 40 gives 0.25, so sLage is 1.
                LLsp = Abs((bldraster(piIdx).ey - bldraster(piIdx).ay) / (bldraster(piIdx).ex - bldraster(piIdx).ax))
                'Vorderansicht liegend oder kniestock 
                Select Case stmp
                    '                              2
                    '                           +--+ 
                    '                         1 | 0|3
                    '                           +--+ 
                    Case "2"
                        If (LLsp < 1) Then
                            sLage = 1
                        Else
                            sLage = 3
                        End If 'llsp < 1
                    Case "4"
                        If (LLsp < 1) Then
                            sLage = 1
                        Else
                            sLage = 4
                        End If 'llsp < 1
                    Case "6"
                        If (LLsp < 1) Then
                            sLage = 2
                        Else
                            sLage = 4
                        End If 'llsp < 1
                    ' A final character not listed in either Select (such as "8") leaves sLage at
                    ' its default of 0.
                    Case "0"
                        If (LLsp < 1) Then
                            sLage = 2
                        Else
                            sLage = 3
                        End If 'llsp < 1
                End Select
        End Select

        csFehlerzeile = iAlt
        Return sLage
    End Function ' UMR_LageLuft

    '----------------------------------------------------------------------------------------
    ' Prozedur  : Z_SaetzeLoeschen
    ' Kurzbeschr: Alle Satzänderungen die für eine ZW bzw. eine Ecke vorgesehen sind löschen.
    '             Die Satzänderungen für die ZW bzw. die Ecke sind nicht mehr notwendig,
    '             da im Zusammenbau der Rechteckigkeits - Kompensator gewählt wurde.
    '----------------------------------------------------------------------------------------
    Sub Z_SaetzeLoeschen(ByRef piZwNr As Short, ByRef piEckNrSchicht As Short, ByRef BS0z As Tzaehler, ByRef BS0bldupd() As Trahmenupdate)

        Dim iAlt As Integer

        iAlt = csFehlerzeile
        csFehlerzeile = 6217054


        Dim IIZ As Short 'Index aktueller Schleifen-Satz in der Satztabelle
        Dim neuaufb As Short
        Dim wzllk As String = String.Empty
        ' With a ZW number given, that number is searched for directly; otherwise the ZW comes
        ' from the first assignment of eckentab(piEckNrSchicht).
        Dim nr As Short 'gesuchte Nummer für ZW bzw. Ecke
        ' Bit 1 means the corner character must equal idnr2 or idnr3. Bit 2 means piEckNrSchicht
        ' must lie in the ebvon..ebbis range. Exactly one of the two bits is set.
        Dim gesfil As Short
        Dim ber(0) As Boolean

        ' With no records nothing is marked, and the compaction below does not run.
        If BS0z.rahmupd > 0 Then

            ReDim ber(BS0z.rahmupd)
            If piZwNr > 0 Then
                'ZW-Nummer übergeben ->in der Zw nach Sätzen suchen Kz Z
                nr = piZwNr
                gesfil = 2
            Else
                'ZW-Nummer nicht übergeben ->in der Ecke (1.zugeordnete ZW) nach Sätzen suchen Kz 3
                nr = eckentab(piEckNrSchicht).zutr(1).nr
                wzllk = Chr(piEckNrSchicht)
                gesfil = 1
            End If
            For IIZ = 1 To BS0z.rahmupd
                'Satzänderungen der betr. ZW oder Ecke finden
                If BS0bldupd(IIZ).typ = "Z" And BS0bldupd(IIZ).idnr1 = nr Then
                    ' In the ZW branch, piEckNrSchicht is tested against the character codes of
                    ' ebvon and ebbis. For example, codes 2 and 5 include a layer value of 3.
                    If ((gesfil And 1) = 1 And (BS0bldupd(IIZ).idnr2 = wzllk Or BS0bldupd(IIZ).idnr3 = wzllk) _
                        Or (gesfil And 1) = 0) AndAlso _
                        ((gesfil And 2) = 2 And (Asc_C(BS0bldupd(IIZ).ebvon) <= piEckNrSchicht And piEckNrSchicht <= Asc_C(BS0bldupd(IIZ).ebbis)) _
                        Or (gesfil And 2) = 0) Then
                        ber(IIZ) = True
                    End If
                End If
            Next IIZ
        End If
        ' Same in-place compaction as in M_SaetzeLoeschen: kept records move forward as clones in
        ' their original order, and the count shrinks to the number kept.
        neuaufb = 0
        For IIZ = 1 To BS0z.rahmupd
            If Not ber(IIZ) Then
                neuaufb = neuaufb + 1
                BS0bldupd(neuaufb) = BS0bldupd(IIZ).Clone
            End If
        Next IIZ
        BS0z.rahmupd = neuaufb

        csFehlerzeile = iAlt
    End Sub
#End Region


End Module
