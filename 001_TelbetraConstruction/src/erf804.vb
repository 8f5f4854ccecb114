' Builds ordered working lists over the global BSrollber entries and derives values from them:
' sorted index lists, split box ranges with lengths, runs of entries that share an operation,
' operation groups in BSrollbedien, belt heights and a mounting dimension.
' MBRO_SortierungRolladenbereiche produces the 1-based order list piBerOrd, which
' MBRO_bestimmeKastenbereiche, MBRO_zusammenbedienteRolladenbereiche and
' MBRO_InitialisierungBedienung then walk by position rather than by BSrollber index.
' MBRO_InitialisierungBedienung numbers the operation groups with MBRO_TeilenBedienung and
' MBRO_fuelleBedienungBereich, which append to BSrollbedien and BSrollz(1).iAnzBedien. Every
' procedure saves csFehlerzeile, replaces it with its own klModulID-based number and restores it
' at PROC_EXIT, so each early exit must jump there.
Imports Telbetra.Construction.Text
Imports Telbetra.Construction.Types
Imports Telbetra.Framework

Public Module erf804
    ''' <summary>
    ''' Each procedure's klProc is klModulID plus an even offset, e.g. 6269 * 1000 + 2 = 6269002 for
    ''' MBRO_BedienungVorhanden; it is written to csFehlerzeile on entry and the caller's value is
    ''' restored on exit.
    ''' </summary>
    Private Const klModul As Short = 6269
    Private Const klModulID As Integer = klModul * 1000

    ''' <summary>
    ''' Returns True as soon as one BSrollbedien entry from 1 to BSrollz(1).iAnzBedien has
    ''' iPtrBedienSystem &gt; 0; with no entries the loop does not run and the result is False.
    ''' </summary>
    Public Function MBRO_BedienungVorhanden(ByRef piDummy As Short) As Boolean
        '-----------------------------------------------------------------------
        Const klProc As Integer = klModulID + 2
        Dim ilOldFZl As Integer : ilOldFZl = csFehlerzeile : csFehlerzeile = klProc
        '-----------------------------------------------------------------------
        Dim ilErg As Boolean
        Dim ilIdxBed As Short
        '-----------------------------------------------------------------------
        ilErg = False

        For ilIdxBed = 1 To BSrollz(1).iAnzBedien
            If BSrollbedien(ilIdxBed).iPtrBedienSystem > 0 Then
                ilErg = True
                Exit For
            End If
        Next

        MBRO_BedienungVorhanden = ilErg
PROC_EXIT:
        '-----------------------------------------------------------------------
        csFehlerzeile = ilOldFZl
        '-----------------------------------------------------------------------
    End Function


    ''' <summary>
    ''' Builds one Kastenbereich per BSrollansO entry from the sorted positions in piBerOrd, then
    ''' splits it wherever a position's left neighbour is a profile (iIdL 1001..1999) whose prstab
    ''' ident has the bit with value 32. ptKastenBer is 1-based and grows with ReDim Preserve;
    ''' iRollberVon/iRollberBis hold positions in piBerOrd, iVon/iBis hold the BSrollber indices at
    ''' those positions.
    ''' </summary>
    Public Sub MBRO_bestimmeKastenbereiche(ByRef piAnzOrd As Short,
                                           ByRef piBerOrd() As Short,
                                           ByRef piAnzKasten As Short,
                                           ByRef ptKastenBer() As Kastenbereich,
                                           ByRef BS0prs() As Tprs,
                                           Optional ByRef pbPruefen As Boolean = False)
        '-----------------------------------------------------------------------
        Const klProc As Integer = klModulID + 4
        Dim ilOldFZl As Integer : ilOldFZl = csFehlerzeile : csFehlerzeile = klProc
        '-----------------------------------------------------------------------
        Dim ilI As Short
        Dim ilIdxR As Short
        Dim ilIdxL As Short
        Dim illiBer As Short
        Dim ilireBer As Short
        Dim eoeflfx As Single
        Dim ilIdxProfil As Short
        Dim ileachtkoord(2) As echtkoord
        Dim iliAnd As Single
        Dim blEvKasten As Boolean
        '-----------------------------------------------------------------------
        Initialize(ileachtkoord)
        ' The count always restarts at zero, so the result holds only the ranges built in this
        ' call; on the early exit below the caller gets zero ranges.
        piAnzKasten = 0
        '-----------------------------------------------------------------------
        ' Wenn keine RL Lizenz oder kein Kastenprofil -> Terminierung
        If Not SingletonBase(Of LicenseData, Lazy(Of LicenseData)).Instance.RollerShutterDetailProfile And
                Not SingletonBase(Of LicenseData, Lazy(Of LicenseData)).Instance.RollerShutter Or
                (Asc_C(CSaftmerk.merkmal5) And 4) = 0 Or
                CSaftmerk.iPtrRolladensystem = 0 Then
            ' And binds tighter than Or here, so the exit is taken when both license flags are
            ' off, or when merkmal5 lacks the bit with value 4, or when no iPtrRolladensystem is
            ' set.
            GoTo PROC_EXIT
        End If

        For ilI = 1 To BSrollz(1).iAnzAnsO
            piAnzKasten = piAnzKasten + 1
            ReDim Preserve ptKastenBer(piAnzKasten)
            Initialize(ptKastenBer)
            ptKastenBer(piAnzKasten).iZwNr = BSrollansO(ilI).iZwNr
            ' Chr(3) sets both low bits (values 1 and 2) of sKz, which MBRO_Kastenlaenge tests to
            ' add the left and right end corrections; splits below pass bit 2 or bit 1 of the
            ' touched side to ALLG_SetzeBit.
            ptKastenBer(piAnzKasten).sKz = StringTools.Chr(3)

            ' The forward scan finds the first sorted position whose iIdO equals this entry's
            ' iZwNr, the backward scan below finds the last one, so the range spans every matching
            ' position between them.
            For ilIdxR = 1 To piAnzOrd
                If BSrollber(piBerOrd(ilIdxR)).iIdO = BSrollansO(ilI).iZwNr Then
                    ptKastenBer(piAnzKasten).iRollberVon = ilIdxR
                    ptKastenBer(piAnzKasten).iVon = piBerOrd(ilIdxR)
                    illiBer = ilIdxR
                    Exit For
                End If
            Next

            For ilIdxR = piAnzOrd To 1 Step -1
                If BSrollber(piBerOrd(ilIdxR)).iIdO = BSrollansO(ilI).iZwNr Then
                    ptKastenBer(piAnzKasten).iRollberBis = ilIdxR
                    ptKastenBer(piAnzKasten).iBis = piBerOrd(ilIdxR)
                    ilireBer = ilIdxR
                    Exit For
                End If
            Next

            ' The window extent runs from the left entry's tAufd.ax to the right entry's tAufd.ex,
            ' while the guide extent is pulled inward by eMasse, e.g. ePx(1) = 100 and eMasse(1) =
            ' 20 give eFuehrX(1) = 120.
            ptKastenBer(piAnzKasten).eFensterX(1) = BSrollber(piBerOrd(illiBer)).tAufd.ax
            ptKastenBer(piAnzKasten).eFensterX(2) = BSrollber(piBerOrd(ilireBer)).tAufd.ex
            ptKastenBer(piAnzKasten).eFuehrX(1) = BSrollber(piBerOrd(illiBer)).ePx(1) + BSrollber(piBerOrd(illiBer)).eMasse(1)
            ptKastenBer(piAnzKasten).eFuehrX(2) = BSrollber(piBerOrd(ilireBer)).ePx(2) - BSrollber(piBerOrd(ilireBer)).eMasse(2)

            ' Starts after the first position because a split needs a predecessor at ilIdxR - 1;
            ' each split clones the current last range, so a later split inside the same loop cuts
            ' the newest piece again.
            For ilIdxR = illiBer + 1 To ilireBer
                If BSrollber(piBerOrd(ilIdxR)).iIdL > 1000 And BSrollber(piBerOrd(ilIdxR)).iIdL < 2000 Then
                    ilIdxProfil = BSrollber(piBerOrd(ilIdxR)).iIdL - 1000
                    If (Asc_C(prstab(ilIdxProfil).ident) And 32) = 32 Then
                        piAnzKasten = piAnzKasten + 1
                        ReDim Preserve ptKastenBer(piAnzKasten)
                        Initialize(ptKastenBer)
                        ' The clone carries over the right end (iRollberBis, iBis, eFensterX(2),
                        ' eFuehrX(2)), so only the left piece's end and the new piece's start need
                        ' to be rewritten below.
                        ptKastenBer(piAnzKasten) = ptKastenBer(piAnzKasten - 1).Clone()
                        ptKastenBer(piAnzKasten - 1).iRollberBis = ilIdxR - 1
                        ptKastenBer(piAnzKasten - 1).iBis = piBerOrd(ilIdxR - 1)
                        ptKastenBer(piAnzKasten).iRollberVon = ilIdxR
                        ptKastenBer(piAnzKasten).iVon = piBerOrd(ilIdxR)

                        ' If the profile's kz has a bit with value 8 or 16, its own koord.ax is
                        ' the split coordinate; otherwise the midpoint between the neighbouring
                        ' inner edges is used.
                        If (Asc_C(BS0prs(ilIdxProfil).kz) And 24) > 0 Then
                            eoeflfx = BS0prs(ilIdxProfil).koord.ax
                        Else
                            ' Example: predecessor ePx(2) = 1000 with eMasse(2) = 20 gives 980,
                            ' current ePx(1) = 1040 with eMasse(1) = 20 gives 1060, so the split
                            ' lies at (980 + 1060) / 2 = 1020.
                            eoeflfx = (BSrollber(piBerOrd(ilIdxR - 1)).ePx(2) -
                                       BSrollber(piBerOrd(ilIdxR - 1)).eMasse(2) +
                                       BSrollber(piBerOrd(ilIdxR)).ePx(1) +
                                       BSrollber(piBerOrd(ilIdxR)).eMasse(1)) / 2
                        End If

                        ' When MBEV_EvDurchKasten returns True it supplies two coordinates, so the
                        ' left piece ends at ileachtkoord(1).ax and the right piece starts at
                        ' ileachtkoord(2).ax instead of both meeting at eoeflfx.
                        blEvKasten = MBEV_EvDurchKasten(ilIdxProfil, ileachtkoord, BS0prs)
                        If blEvKasten Then
                            ptKastenBer(piAnzKasten - 1).eFensterX(2) = ileachtkoord(1).ax
                            ptKastenBer(piAnzKasten - 1).eFuehrX(2) = ileachtkoord(1).ax
                        Else
                            ptKastenBer(piAnzKasten - 1).eFensterX(2) = eoeflfx
                            ptKastenBer(piAnzKasten - 1).eFuehrX(2) = eoeflfx
                        End If

                        ' The left piece passes bit 2 (its right end, at the split) to
                        ' ALLG_SetzeBit with 0, and the right piece passes bit 1 (its left end)
                        ' the same way.
                        ALLG_SetzeBit(ptKastenBer(piAnzKasten - 1).sKz, 2, 0)

                        If blEvKasten Then
                            ptKastenBer(piAnzKasten).eFensterX(1) = ileachtkoord(2).ax
                            ptKastenBer(piAnzKasten).eFuehrX(1) = ileachtkoord(2).ax
                        Else
                            ptKastenBer(piAnzKasten).eFensterX(1) = eoeflfx
                            ptKastenBer(piAnzKasten).eFuehrX(1) = eoeflfx
                        End If

                        ALLG_SetzeBit(ptKastenBer(piAnzKasten).sKz, 1, 0)
                    End If
                End If
            Next

        Next

        ' --- Kastenbereiche nicht konsitent
        If pbPruefen Or piAnzKasten = 0 Then GoTo PROC_EXIT

        ' With pbPruefen set the edges are left as computed; otherwise the outermost window edges
        ' may be narrowed: the left edge is only raised when MBAD_AufdNebenKasten returns True and
        ' its value lies further right.
        ilIdxL = BSrollber(ptKastenBer(1).iVon).iIdL
        If MBAD_AufdNebenKasten(1, ilIdxL, iliAnd) Then
            If iliAnd > ptKastenBer(1).eFensterX(1) Then
                ptKastenBer(1).eFensterX(1) = iliAnd
            End If
        End If

        ' ilIdxL is reused for the right neighbour (iIdR) of the last range's final entry; the
        ' right edge is only lowered, never widened.
        ilIdxL = BSrollber(ptKastenBer(piAnzKasten).iBis).iIdR
        If MBAD_AufdNebenKasten(2, ilIdxL, iliAnd) Then
            If iliAnd < ptKastenBer(piAnzKasten).eFensterX(2) Then
                ptKastenBer(piAnzKasten).eFensterX(2) = iliAnd
            End If
        End If

        '-----------------------------------------------------------------------
PROC_EXIT:
        '-----------------------------------------------------------------------
        csFehlerzeile = ilOldFZl
        '-----------------------------------------------------------------------
    End Sub


    ''' <summary>
    ''' Writes belt heights for one BSrollber entry into the two ByRef outputs; on several paths
    ''' only one output or neither is written, so the caller's prior values remain in place.
    ''' </summary>
    Public Sub MBRO_holeGurtHoehen(ByRef piBereichNr As Short,
                                   ByRef peGurtHoeheL As Single,
                                   ByRef peGurtHoeheR As Single)
        '-----------------------------------------------------------------------
        Const klProc As Integer = klModulID + 6
        Dim ilOldFZl As Integer : ilOldFZl = csFehlerzeile : csFehlerzeile = klProc
        '-----------------------------------------------------------------------
        Dim ilDummy As Short
        '-----------------------------------------------------------------------
        If piBereichNr = 0 Or piBereichNr > UBound(BSrollber) Then GoTo PROC_EXIT
        ' With merkmal9 lacking the bit with value 32, or with both license flags off, the
        ' per-entry values eMasse(7) and eMasse(8) are returned unchanged.
        If (Asc_C(CSaftmerk.merkmal9) And 32) = 0 Or
                (Not SingletonBase(Of LicenseData, Lazy(Of LicenseData)).Instance.RollerShutterDetailProfile And
                 Not SingletonBase(Of LicenseData, Lazy(Of LicenseData)).Instance.RollerShutter) Then
            peGurtHoeheL = BSrollber(piBereichNr).eMasse(7)
            peGurtHoeheR = BSrollber(piBereichNr).eMasse(8)
            GoTo PROC_EXIT
        End If


        ' For a grouped entry whose BSrollbedien group has iPtrBedienung > 0, only the side named
        ' by iBedienSeite receives eGurthoehe: side 1 writes the left output, any other value the
        ' right output.
        If BSrollber(piBereichNr).iBedienGruppe > 0 Then
            ' --- Rollladengruppe ist bedient
            If BSrollbedien(BSrollber(piBereichNr).iBedienGruppe).iPtrBedienung > 0 Then
                ' --- Rollladengruppe ist bedient
                If BSrollbedien(BSrollber(piBereichNr).iBedienGruppe).iBedienSeite = 1 Then
                    peGurtHoeheL = BSrollbedien(BSrollber(piBereichNr).iBedienGruppe).eGurthoehe
                Else
                    peGurtHoeheR = BSrollbedien(BSrollber(piBereichNr).iBedienGruppe).eGurthoehe
                End If
            ElseIf (Asc_C(CSaftmerk.aktion3) And 128) > 0 Then
                ' --- Rollladengruppe ist nicht bedient
                ' --- aber Bedienung an einer anderen Stelle vorhanden
                ilDummy = 0
                ' When aktion3 has the bit with value 128 and no BSrollbedien entry has a system
                ' pointer, the entry's own eMasse values are used; if one exists elsewhere, both
                ' outputs stay as passed in.
                If Not MBRO_BedienungVorhanden(ilDummy) Then
                    peGurtHoeheL = BSrollber(piBereichNr).eMasse(7)
                    peGurtHoeheR = BSrollber(piBereichNr).eMasse(8)
                End If
            End If
        ElseIf (Asc_C(CSaftmerk.aktion3) And 128) > 0 Then
            ' --- Rollladen ohne Gruppe ist eine Bedienung vorhanden
            ilDummy = 0
            If Not MBRO_BedienungVorhanden(ilDummy) Then
                peGurtHoeheL = BSrollber(piBereichNr).eMasse(7)
                peGurtHoeheR = BSrollber(piBereichNr).eMasse(8)
            End If
        Else
            ' --- Rollladengruppe ist nicht bedient
            ' --- Es ist keine Bedienung vorhanden
        End If

PROC_EXIT:
        '-----------------------------------------------------------------------
        csFehlerzeile = ilOldFZl
        '-----------------------------------------------------------------------
    End Sub


    ''' <summary>
    ''' Measures range piIdx of ptKastenBer along window or guide extents, selected by iLaengebezug
    ''' of the box system of BSrollallg(1); any other iLaengebezug yields a base of 0 before the
    ''' corrections.
    ''' </summary>
    Public Function MBRO_Kastenlaenge(ByRef piIdx As Short, ByRef ptKastenBer() As Kastenbereich) As Single
        '-----------------------------------------------------------------------
        Const klProc As Integer = klModulID + 8
        Dim ilOldFZl As Integer : ilOldFZl = csFehlerzeile : csFehlerzeile = klProc
        '-----------------------------------------------------------------------
        Dim eoE As Single
        '-----------------------------------------------------------------------
        eoE = 0

        Select Case SRSsyskasten(BSrollallg(1).iPtrKastenSystem).iLaengebezug
            Case 1 ' Bezug zur FL
                eoE = ptKastenBer(piIdx).eFensterX(2) - ptKastenBer(piIdx).eFensterX(1)
            Case 2 ' Bezug zur Führungslage
                eoE = ptKastenBer(piIdx).eFuehrX(2) - ptKastenBer(piIdx).eFuehrX(1)
        End Select

        ' Example: eFensterX 100 to 1300 with iLaengebezug 1 gives 1200; an sKz still at Chr(3)
        ' adds both eKastenKorr(1) and eKastenKorr(2), e.g. 15 each for 1230.
        If (Asc_C(ptKastenBer(piIdx).sKz) And 1) = 1 Then
            eoE = eoE + BSrollallg(1).eKastenKorr(1)
        End If

        If (Asc_C(ptKastenBer(piIdx).sKz) And 2) = 2 Then
            eoE = eoE + BSrollallg(1).eKastenKorr(2)
        End If

        MBRO_Kastenlaenge = eoE

        '-----------------------------------------------------------------------
PROC_EXIT:
        '-----------------------------------------------------------------------
        csFehlerzeile = ilOldFZl
        '-----------------------------------------------------------------------
    End Function


    ''' <summary>
    ''' Appends to piAnzOrd without resetting it, so the caller must pass 0 and a fresh array to get
    ''' a list of only the current entries; slot 0 of piBerOrd is never filled.
    ''' </summary>
    Public Sub MBRO_SortierungRolladenbereiche(ByRef piAnzOrd As Short, ByRef piBerOrd() As Short)
        '-----------------------------------------------------------------------
        Const klProc As Integer = klModulID + 10
        Dim ilOldFZl As Integer : ilOldFZl = csFehlerzeile : csFehlerzeile = klProc
        '-----------------------------------------------------------------------
        Dim ilIdxR, ilIdxA As Short
        '-----------------------------------------------------------------------
        For ilIdxR = 1 To BSrollz(1).iAnzBer
            ' Entries with sKz "F" or with the bit of value 2 in sKz are left out of the order.
            If (BSrollber(ilIdxR).sKz <> "F") And (Asc_C(BSrollber(ilIdxR).sKz) And 2) = 0 Then
                piAnzOrd = piAnzOrd + 1
                ReDim Preserve piBerOrd(piAnzOrd)
                piBerOrd(piAnzOrd) = ilIdxR
            End If
        Next

        ' Exchange sort by tAufd.ax ascending: after each outer pass position ilIdxR holds the
        ' smallest remaining value; equal values may change relative order.
        For ilIdxR = 1 To piAnzOrd - 1
            For ilIdxA = ilIdxR + 1 To piAnzOrd
                If BSrollber(piBerOrd(ilIdxA)).tAufd.ax < BSrollber(piBerOrd(ilIdxR)).tAufd.ax Then
                    Swap(piBerOrd(ilIdxR), piBerOrd(ilIdxA))
                End If
            Next
        Next

        '-----------------------------------------------------------------------
PROC_EXIT:
        '-----------------------------------------------------------------------
        csFehlerzeile = ilOldFZl
        '-----------------------------------------------------------------------
    End Sub


    ''' <summary>
    ''' Merges adjacent sorted positions with identical iBedienBereich and iBedienGruppe into one
    ''' Bedienbereich run; ptBedienBer must already have an element 1 and piBerOrd must hold at
    ''' least one position.
    ''' </summary>
    Public Sub MBRO_zusammenbedienteRolladenbereiche(ByRef piAnzBedBer As Short,
                                                     ByRef ptBedienBer() As Bedienbereich,
                                                     ByRef piAnzOrd As Short,
                                                     ByRef piBerOrd() As Short)
        '-----------------------------------------------------------------------
        Const klProc As Integer = klModulID + 12
        Dim ilOldFZl As Integer : ilOldFZl = csFehlerzeile : csFehlerzeile = klProc
        '-----------------------------------------------------------------------
        Dim ilIdxR As Short
        Dim ilBedienBer, ilBedienGruppe As Short
        '-----------------------------------------------------------------------
        ' --- Rollladenbereiche, die eine gemeinsame Bedienung haben,
        ' --  werden im Gurtweg-Fenster als ein Rollladenbereich behandelt
        piAnzBedBer = 1
        ptBedienBer(piAnzBedBer).iRollberVon = 1
        ptBedienBer(piAnzBedBer).iRollberBis = 1

        ilBedienBer = BSrollber(piBerOrd(1)).iBedienBereich
        ilBedienGruppe = BSrollber(piBerOrd(1)).iBedienGruppe

        ' Only neighbours are compared, so groups A, A, B, A give runs 1..2, 3..3 and 4..4; a
        ' group that reappears later opens a new run.
        For ilIdxR = 2 To piAnzOrd
            If BSrollber(piBerOrd(ilIdxR)).iBedienBereich = ilBedienBer And
                    BSrollber(piBerOrd(ilIdxR)).iBedienGruppe = ilBedienGruppe Then
                ptBedienBer(piAnzBedBer).iRollberBis = ilIdxR
            Else
                piAnzBedBer = piAnzBedBer + 1
                ReDim Preserve ptBedienBer(piAnzBedBer)
                Initialize(ptBedienBer)
                ptBedienBer(piAnzBedBer).iRollberVon = ilIdxR
                ptBedienBer(piAnzBedBer).iRollberBis = ilIdxR
                ilBedienBer = BSrollber(piBerOrd(ilIdxR)).iBedienBereich
                ilBedienGruppe = BSrollber(piBerOrd(ilIdxR)).iBedienGruppe
            End If
        Next

        '-----------------------------------------------------------------------
PROC_EXIT:
        '-----------------------------------------------------------------------
        csFehlerzeile = ilOldFZl
        '-----------------------------------------------------------------------
    End Sub


    ''' <summary>
    ''' Records the operation area and running number on BSrollber(piIdxBer) and, outside mode 1,
    ''' creates the matching BSrollbedien entry the first time an area number exceeds iAnzBedien.
    ''' </summary>
    Public Sub MBRO_fuelleBedienungBereich(ByRef piModus As Short,
                                           ByRef piIdx As Short,
                                           ByRef piAnzOrd As Short,
                                           ByRef piIdxBer As Short,
                                           ByRef piBedienungsBereich As Short,
                                           ByRef piLfdNrBedienung As Short,
                                           piAnzKopie As Short)
        '-----------------------------------------------------------------------
        Const klProc As Integer = klModulID + 14
        Dim ilOldFZl As Integer : ilOldFZl = csFehlerzeile : csFehlerzeile = klProc
        '-----------------------------------------------------------------------
        BSrollber(piIdxBer).iBedienBereich = piBedienungsBereich
        BSrollber(piIdxBer).iLfdNrBedien = piLfdNrBedienung

        ' Mode 1 only relabels the entry; the group link and BSrollbedien stay untouched.
        If piModus = 1 Then GoTo PROC_EXIT

        BSrollber(piIdxBer).iBedienGruppe = piBedienungsBereich

        ' An area already backed by a BSrollbedien entry stops here, so one entry is appended per
        ' area as long as area numbers rise by one, as MBRO_InitialisierungBedienung issues them.
        If piBedienungsBereich <= BSrollz(1).iAnzBedien Then GoTo PROC_EXIT

        BSrollz(1).iAnzBedien = BSrollz(1).iAnzBedien + 1
        ReDim Preserve BSrollbedien(BSrollz(1).iAnzBedien)
        Initialize(BSrollbedien)

        ' New entries take the system, start operation, side and belt height from BSrollallg(1);
        ' iPtrBedienung stays at its initialized value when the system has no operations.
        BSrollbedien(BSrollz(1).iAnzBedien).iPtrBedienSystem = BSrollallg(1).iPtrBedienSystem

        If BSrollallg(1).iPtrBedienSystem > 0 Then
            If SRSsysbedien(BSrollallg(1).iPtrBedienSystem).iAnzBedien > 0 Then
                BSrollbedien(BSrollz(1).iAnzBedien).iPtrBedienung =
                    SRSsysbedien(BSrollallg(1).iPtrBedienSystem).iStartBedien
            End If
        End If

        ' Example with piAnzKopie 2 and three positions: an area starting at position 1 gets side
        ' 1, one starting at the last position gets side 2, one in between gets the general side;
        ' piAnzKopie 1 always uses the general side.
        If piAnzKopie = 1 Then
            BSrollbedien(BSrollz(1).iAnzBedien).iBedienSeite = BSrollallg(1).iBedienSeite
        ElseIf piIdx = 1 Then
            ' --- Die erste Bedienung gehört zur Bedienseite 1
            BSrollbedien(BSrollz(1).iAnzBedien).iBedienSeite = 1
        ElseIf piIdx = piAnzOrd Then
            ' --- Die letzte Bedienung gehört zur Bedienseite 2
            BSrollbedien(BSrollz(1).iAnzBedien).iBedienSeite = 2
        Else
            BSrollbedien(BSrollz(1).iAnzBedien).iBedienSeite = BSrollallg(1).iBedienSeite
        End If

        ' A general side of 0 is stored as side 1, so every new entry ends with a nonzero
        ' iBedienSeite.
        If BSrollbedien(BSrollz(1).iAnzBedien).iBedienSeite = 0 Then
            BSrollbedien(BSrollz(1).iAnzBedien).iBedienSeite = 1
        End If

        BSrollbedien(BSrollz(1).iAnzBedien).eGurthoehe = BSrollallg(1).eGurthoehe

        '-----------------------------------------------------------------------
PROC_EXIT:
        '-----------------------------------------------------------------------
        csFehlerzeile = ilOldFZl
        '-----------------------------------------------------------------------
    End Sub


    ''' <summary>
    ''' Returns a mounting dimension for the side given by piLage (32 selects left/iIdL, any other
    ''' value the right side) or 0 when no branch yields one.
    ''' </summary>
    Public Function MBRO_InitMontagemass(ByRef pbKunst As Boolean,
                                         ByRef piLage As Short,
                                         ByRef piIdx As Short) As Single
        '-----------------------------------------------------------------------
        Const klProc As Integer = klModulID + 16
        Dim ilOldFZl As Integer : ilOldFZl = csFehlerzeile : csFehlerzeile = klProc
        '-----------------------------------------------------------------------
        Dim ilIdxR As Short
        Dim ilIdxRahmen As Short
        Dim eoMass As Single
        Dim slLage As String = ""
        Dim tlKoord As New echtkoord
        Dim tlAusbld As New Datenausbldupdate
        '-----------------------------------------------------------------------
        MBRO_InitMontagemass = 0
        eoMass = 0

        ' With the switch set the value comes straight from rollmasse(2) for piLage 32 or
        ' rollmasse(3) otherwise, and pbKunst is not consulted.
        If gtSchalter.bMontagemassAusPosGrd Then
            If piLage = 32 Then
                eoMass = CSaftmerk.rollmasse(2)
            Else
                eoMass = CSaftmerk.rollmasse(3)
            End If
        ElseIf pbKunst Then
            ' And binds tighter than Or: the early exit returns 0 when piLage 32 meets the
            ' iRolladenKz bit 4096 or piLage 128 meets bit 8192.
            If piLage = 32 And (BSrollallg(1).iRolladenKz And 4096) > 0 Or
                    piLage = 128 And (BSrollallg(1).iRolladenKz And 8192) > 0 Then
                GoTo PROC_EXIT
            End If

            If piIdx > 0 Then
                If piLage = 32 Then
                    ilIdxRahmen = BSrollber(piIdx).iIdL
                Else
                    ilIdxRahmen = BSrollber(piIdx).iIdR
                End If
            ElseIf piLage = 32 Then
                ' Without a given entry the first unfiltered BSrollber entry whose side id is
                ' below 1000 is taken, and its index is written back to the caller through piIdx.
                For ilIdxR = 1 To BSrollz(1).iAnzBer
                    If (BSrollber(ilIdxR).sKz <> "F") And (Asc_C(BSrollber(ilIdxR).sKz) And 2) = 0 AndAlso
                            BSrollber(ilIdxR).iIdL < 1000 Then
                        ilIdxRahmen = BSrollber(ilIdxR).iIdL
                        piIdx = ilIdxR
                        Exit For
                    End If
                Next
            Else
                For ilIdxR = 1 To BSrollz(1).iAnzBer
                    If (BSrollber(ilIdxR).sKz <> "F") And (Asc_C(BSrollber(ilIdxR).sKz) And 2) = 0 AndAlso
                            BSrollber(ilIdxR).iIdR < 1000 Then
                        ilIdxRahmen = BSrollber(ilIdxR).iIdR
                        piIdx = ilIdxR
                        Exit For
                    End If
                Next
            End If

            ' Only ids 1..999 that also lie within btz index bldraster; larger ids and 0 leave the
            ' result at 0.
            If ilIdxRahmen > 0 And ilIdxRahmen < 1000 And ilIdxRahmen <= btz Then
                tlKoord.ax = bldraster(ilIdxRahmen).ax
                tlKoord.ex = bldraster(ilIdxRahmen).ex
                ' ay and ey are taken crosswise from bldraster, so tlKoord's vertical extent is
                ' reversed relative to the raster entry.
                tlKoord.ay = bldraster(ilIdxRahmen).ey
                tlKoord.ey = bldraster(ilIdxRahmen).ay
                ' The last character of ken and the coordinates give the position string,
                ' MBLU_profnrausSTD maps it to a profile number, and Rahmenaenderungensuchen may
                ' then change tlAusbld.ptr(1) before it is read.
                slLage = ALLG_BestimmeLageKunst(Right(bldraster(ilIdxRahmen).ken.ToString(), 1), tlKoord, False)
                tlAusbld.ptr(1) = MBLU_profnrausSTD(1, slLage)
                Rahmenaenderungensuchen(tlAusbld, 1, 2, 0, "B", ilIdxRahmen, " ", " ", 0,
                                        BS1z.rahmupd, BS1bldupd, False, False)
                If tlAusbld.ptr(1) > 0 Then
                    ' The value is reached through the profile's iPtrHP and its second iPtrFalzKz
                    ' to eSoMontage; a ptr(1) of 0 keeps the result at 0.
                    eoMass = SSKhpfakz(SSKhp(SSKhpv(tlAusbld.ptr(1)).iPtrHP).iPtrFalzKz(2)).eSoMontage
                End If
            End If
        End If

        MBRO_InitMontagemass = eoMass

        '-----------------------------------------------------------------------
PROC_EXIT:
        '-----------------------------------------------------------------------
        csFehlerzeile = ilOldFZl
        '-----------------------------------------------------------------------
    End Function


    ''' <summary>
    ''' Renumbers operation areas over the sorted entries; in mode 2 it first saves and clears
    ''' BSrollbedien, and with iRolladenKz bit 1024 it checks the new numbering against
    ''' ptKopieBereich and then puts the saved list back.
    ''' </summary>
    Public Sub MBRO_InitialisierungBedienung(ByRef piModus As Short,
                                             ByRef piAnzKopBer As Short,
                                             ByRef ptKopieBereich() As RolladenBereichKopie,
                                             ByRef BS0prs() As Tprs)
        '-----------------------------------------------------------------------
        Const klProc As Integer = klModulID + 18
        Dim ilOldFZl As Integer : ilOldFZl = csFehlerzeile : csFehlerzeile = klProc
        '-----------------------------------------------------------------------
        Dim ilIdxR, ilIdxK As Short
        Dim ilBedienBer, ilLfdNr As Short
        Dim ilAnzBedienAlt As Short
        Dim ilAnzOrd As Short
        Dim blGleicheAnzahl As Boolean
        Dim blFehler As Boolean
        ' ilAnzOrd starts at 0, which MBRO_SortierungRolladenbereiche relies on because it appends
        ' to the count it receives.
        Dim ilBerOrd(1) As Short
        '-----------------------------------------------------------------------
        MBRO_SortierungRolladenbereiche(ilAnzOrd, ilBerOrd)

        Dim tlBedienAlt(0) As TROLLbediengruppe
        Initialize(tlBedienAlt)

        If piModus = 2 Then
            ' The comparison uses the total BSrollz(1).iAnzBer, not the filtered ilAnzOrd, so
            ' filtered-out entries still count toward equal size.
            If piAnzKopBer > 0 And piAnzKopBer = BSrollz(1).iAnzBer Then
                blGleicheAnzahl = True
            End If

            ' --- bisherige Bedienungen merken
            ilAnzBedienAlt = BSrollz(1).iAnzBedien
            ' Saved entries are clones, so rebuilding BSrollbedien below does not alter what is
            ' restored later.
            If ilAnzBedienAlt > 0 Then
                ReDim tlBedienAlt(ilAnzBedienAlt)
                Initialize(tlBedienAlt)
                For ilIdxR = 1 To ilAnzBedienAlt
                    tlBedienAlt(ilIdxR) = BSrollbedien(ilIdxR).Clone()
                Next
            End If

            BSrollz(1).iAnzBedien = 0
            ReDim BSrollbedien(1)
            Initialize(BSrollbedien)
        End If

        ilBedienBer = 1
        ' ilAnzBedienAlt is passed as piAnzKopie; outside mode 2 it stays 0, which gives new
        ' entries the first/last side rule rather than the general side.
        ilLfdNr = 1
        MBRO_fuelleBedienungBereich(piModus, 1, ilAnzOrd, ilBerOrd(1), ilBedienBer, ilLfdNr, ilAnzBedienAlt)

        For ilIdxR = 2 To ilAnzOrd
            ' Example over four positions where only position 3 splits: areas 1, 1, 2, 2 with
            ' running numbers 1, 2, 1, 2.
            If MBRO_TeilenBedienung(ilIdxR, ilBerOrd, BS0prs) Then
                ilBedienBer = ilBedienBer + 1
                ilLfdNr = 1
            Else
                ilLfdNr = ilLfdNr + 1
            End If
            MBRO_fuelleBedienungBereich(piModus, ilIdxR, ilAnzOrd, ilBerOrd(ilIdxR), ilBedienBer, ilLfdNr, ilAnzBedienAlt)
        Next

        ' Each sorted entry is matched against copy entries by iIdL and iIdR; the first match with
        ' the same area accepts it, the first match with a different area fails the check, and an
        ' entry with no match passes.
        If piModus = 2 And (BSrollallg(1).iRolladenKz And 1024) > 0 Then
            If blGleicheAnzahl Then
                For ilIdxR = 1 To ilAnzOrd
                    For ilIdxK = 1 To piAnzKopBer
                        If BSrollber(ilBerOrd(ilIdxR)).iIdL = ptKopieBereich(ilIdxK).iIdL And
                                BSrollber(ilBerOrd(ilIdxR)).iIdR = ptKopieBereich(ilIdxK).iIdR Then
                            If ptKopieBereich(ilIdxK).iBedienBereich = BSrollber(ilBerOrd(ilIdxR)).iBedienBereich Then
                                Exit For
                            End If
                            ' Sets the flag and jumps out of both loops at once, since a single
                            ' mismatch decides the result.
                            blFehler = True
                            GoTo PRUEF_ENDE
                        End If
                    Next
                Next
            Else
                blFehler = True
            End If
PRUEF_ENDE:

            ' On a failed check the message number depends on xiProgramm and the procedure exits,
            ' leaving the newly built BSrollbedien in place instead of the saved list.
            If blFehler Then
                If xiProgramm = 2 Then
                    ALLG_FEHL_aufnehmen(2, 410, 0, "", 779, False)
                Else
                    ALLG_FEHL_aufnehmen(2, 550, 0, "", 779, False)
                End If
                ALLG_FEHL_auswerten(0)
                GoTo PROC_EXIT
            End If

            ' --- bisherige Bedienungen wiederherstellen
            BSrollz(1).iAnzBedien = ilAnzBedienAlt
            ' Restores the saved operations; the area and group numbers written to BSrollber in
            ' this call stay as newly assigned.
            ReDim BSrollbedien(BSrollz(1).iAnzBedien)
            Initialize(BSrollbedien)
            For ilIdxR = 1 To ilAnzBedienAlt
                BSrollbedien(ilIdxR) = tlBedienAlt(ilIdxR).Clone()
            Next
        End If

        '-----------------------------------------------------------------------
PROC_EXIT:
        '-----------------------------------------------------------------------
        csFehlerzeile = ilOldFZl
        '-----------------------------------------------------------------------
    End Sub


    ''' <summary>
    ''' Decides whether sorted position piIdxOrd starts a new operation area; piIdxOrd must be at
    ''' least 2 because the predecessor is read.
    ''' </summary>
    Public Function MBRO_TeilenBedienung(ByRef piIdxOrd As Short,
                                         ByRef piBerOrd() As Short,
                                         ByRef BS0prs() As Tprs) As Boolean
        '-----------------------------------------------------------------------
        Const klProc As Integer = klModulID + 20
        Dim ilOldFZl As Integer : ilOldFZl = csFehlerzeile : csFehlerzeile = klProc
        '-----------------------------------------------------------------------
        Dim ilIdxProfil As Short
        '-----------------------------------------------------------------------
        MBRO_TeilenBedienung = True

        ' A change of iIdO from the predecessor always splits.
        If BSrollber(piBerOrd(piIdxOrd)).iIdO <> BSrollber(piBerOrd(piIdxOrd - 1)).iIdO Then GoTo PROC_EXIT

        ' A profile on the left (iIdL 1001..1999) splits when its kz has a bit with value 8 or 16
        ' or its prstab ident has the bit with value 32, the same ident test that splits box
        ' ranges.
        If BSrollber(piBerOrd(piIdxOrd)).iIdL > 1000 And BSrollber(piBerOrd(piIdxOrd)).iIdL < 2000 Then
            ilIdxProfil = BSrollber(piBerOrd(piIdxOrd)).iIdL - 1000
            If (Asc_C(BS0prs(ilIdxProfil).kz) And 24) > 0 Then GoTo PROC_EXIT
            If (Asc_C(prstab(ilIdxProfil).ident) And 32) = 32 Then GoTo PROC_EXIT
        End If

        MBRO_TeilenBedienung = False

        '-----------------------------------------------------------------------
PROC_EXIT:
        '-----------------------------------------------------------------------
        csFehlerzeile = ilOldFZl
        '-----------------------------------------------------------------------
    End Function


    ''' <summary>
    ''' Unlike the roller order, this resets piAnzOrd to 0, so any prior content of the list is
    ''' replaced; only entries with sKz "F" are excluded.
    ''' </summary>
    Public Sub SortierungFliegengitterbereiche(ByRef piAnzOrd As Short, ByRef piBerOrd() As Short)
        '-----------------------------------------------------------------------
        Const klProc As Integer = klModulID + 22
        Dim ilOldFZl As Integer : ilOldFZl = csFehlerzeile : csFehlerzeile = klProc
        '-----------------------------------------------------------------------
        Dim ilIdxR, ilIdxA As Short
        Dim ilIdNrR(2) As Short
        Dim ilIdNrA(2) As Short
        '-----------------------------------------------------------------------
        piAnzOrd = 0

        For ilIdxA = 1 To BSallgF(0).iBer
            If BSbereichF(ilIdxA).sKz <> "F" Then
                piAnzOrd = piAnzOrd + 1
                ReDim Preserve piBerOrd(piAnzOrd)
                piBerOrd(piAnzOrd) = ilIdxA
            End If
        Next

        For ilIdxR = 1 To piAnzOrd - 1
            For ilIdxA = ilIdxR + 1 To piAnzOrd
                ' Ids are fetched inside the inner loop because a swap replaces piBerOrd(ilIdxR),
                ' and the comparison must use the id of the entry now at that position.
                IdNr_Fliegengitter(piBerOrd(ilIdxR), ilIdNrR)
                IdNr_Fliegengitter(piBerOrd(ilIdxA), ilIdNrA)
                If ilIdNrA(1) < ilIdNrR(1) Then
                    Swap(piBerOrd(ilIdxR), piBerOrd(ilIdxA))
                End If
            Next
        Next

        '-----------------------------------------------------------------------
PROC_EXIT:
        '-----------------------------------------------------------------------
        csFehlerzeile = ilOldFZl
        '-----------------------------------------------------------------------
    End Sub


    ''' <summary>
    ''' Same filtering and exchange sort as the insect-screen order, over BSbereichJ and
    ''' IdNr_Jalousie ids.
    ''' </summary>
    Public Sub SortierungJalousiebereiche(ByRef piAnzOrd As Short, ByRef piBerOrd() As Short)
        '-----------------------------------------------------------------------
        Const klProc As Integer = klModulID + 24
        Dim ilOldFZl As Integer : ilOldFZl = csFehlerzeile : csFehlerzeile = klProc
        '-----------------------------------------------------------------------
        Dim ilIdxR, ilIdxA As Short
        Dim ilIdNrR(2) As Short
        Dim ilIdNrA(2) As Short
        '-----------------------------------------------------------------------
        piAnzOrd = 0

        For ilIdxA = 1 To BSallgJ(0).iBer
            If BSbereichJ(ilIdxA).sKz <> "F" Then
                piAnzOrd = piAnzOrd + 1
                ReDim Preserve piBerOrd(piAnzOrd)
                piBerOrd(piAnzOrd) = ilIdxA
            End If
        Next

        For ilIdxR = 1 To piAnzOrd - 1
            For ilIdxA = ilIdxR + 1 To piAnzOrd
                IdNr_Jalousie(piBerOrd(ilIdxR), ilIdNrR)
                IdNr_Jalousie(piBerOrd(ilIdxA), ilIdNrA)
                ' Orders by the first id, and on equal first ids by the second id, e.g. (2,5)
                ' comes before (2,7) and after (1,9).
                If ilIdNrA(1) < ilIdNrR(1) Then
                    Swap(piBerOrd(ilIdxR), piBerOrd(ilIdxA))
                ElseIf ilIdNrA(1) = ilIdNrR(1) AndAlso ilIdNrA(2) < ilIdNrR(2) Then
                    Swap(piBerOrd(ilIdxR), piBerOrd(ilIdxA))
                End If
            Next
        Next

        '-----------------------------------------------------------------------
PROC_EXIT:
        '-----------------------------------------------------------------------
        csFehlerzeile = ilOldFZl
        '-----------------------------------------------------------------------
    End Sub

End Module
