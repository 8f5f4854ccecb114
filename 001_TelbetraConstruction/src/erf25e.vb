' Assigns profiles to the frame blocks they belong to. For each block overview entry,
' AUSW_PfiB_bestimmung first collects the block's frame sides from a circular list. It then keeps
' asking AUSW_PfiB_zuordnung whether each unassigned profile connects to a frame side or to an
' already assigned profile, and the table grows until a full pass adds nothing. zuordnung checks
' the profile's two ends through AUSW_PfiB_pruefeVerbindung, then checks profile-to-profile links
' through AUSW_PfiB_PfverbmitPf. Every routine saves csFehlerzeile, sets its own lisub code and
' restores the saved value on each exit.
Option Strict Off
Option Explicit On

Imports Telbetra.Construction.Text
Imports Telbetra.Construction.Types

Public Module erf25e

    Const klModul As Short = 6231
    ''' <summary>
    ''' Each routine's lisub is klModulID plus an even offset, so 6231002 through 6231010.
    ''' </summary>
    Const klModulID As Integer = 6231000

    '    Erfassung ... PFOSTEN , IVERBINDUNGEN , ZAEHLER

    Public Sub AUSW_PfiB_bestimmung(ByRef BS0z As Tzaehler, ByRef BS0bldueb() As Tbldueberblick, ByRef BS0bld() As Tblendrahmen _
            , ByRef BS0prs() As Tprs, ByRef BS0iverb() As Tiverbindung)

        Const lisub As Integer = 6231002
        Dim locSub As Integer

        ' AUSWERTUNG(6231000) = Pfosten im Block
        '                                         ==========================

        ' 1. Ebene => Feld 1
        ' 2. Ebene => Feld 2
        ' .
        ' .
        ' n.Ebene => Feld n-1

        Dim BSi1, BSi2, BSi3, BSi4, BSi5 As Short
        ' BStpfr is the block's side table, indexed from 1: frame side indices first, then 1000
        ' plus a profile index for each assigned profile.
        Dim BStpfr(1) As Short
        Dim BSmfld(1) As Boolean

        locSub = csFehlerzeile
        csFehlerzeile = lisub

        For BSi1 = 1 To BS0z.bldueb
            ' Ebeneblockfeldnummer ermitteln
            BSi2 = 0
            ReDim BStpfr(1)
            BSi3 = BS0bldueb(BSi1).ptr
BSi1fr1:
            ' The walk advances before testing, so the start element is handled last and ends the
            ' loop. For example, with ptr 5 and the list 5→7→9→5, it visits 7, 9, then 5.
            BSi3 = BS0bld(BSi3).wptr

            ' Only frame sides with bit &H80 clear enter the table. BSi4 then fixes how many
            ' leading entries are frame indices.
            If (Asc_C(BS0bld(BSi3).kz) And &H80) = 0 Then
                BSi2 = BSi2 + 1
                ReDim Preserve BStpfr(BSi2)
                BStpfr(BSi2) = BSi3
            End If

            If BSi3 <> BS0bldueb(BSi1).ptr Then GoTo BSi1fr1

            BSi4 = BSi2

            ' The flags are cleared per block, so they only stop a profile from being added twice
            ' to the same block.
            ReDim BSmfld(BS0z.PRS)

BSi2fr1:
            ' BSi5 snapshots the table length. Adding a profile can make others reachable through
            ' profile-to-profile links, so passes repeat until one adds nothing.
            BSi5 = BSi2

            For BSi3 = 1 To BS0z.PRS
                ' Mask 37 (&H25) requires kz bits 0, 2 and 5 to be clear.
                If (Asc_C(BS0prs(BSi3).kz) And 37) = 0 And Not BSmfld(BSi3) Then
                    ' BSi2 is the current table length, so profiles added earlier in this same
                    ' pass already count as partners.
                    If AUSW_PfiB_zuordnung(BSi3, BSi4, BSi2, BStpfr, BS0prs, BS0bld, BS0iverb) Then
                        ' The block number is stored as a character, and later blocks can
                        ' overwrite it.
                        BS0prs(BSi3).bldueb = Chr(BSi1)
                        AUSW_ZuordnungBlduebBeiWechselPfosten(BSi3, BS0prs)
                        BSi2 = BSi2 + 1
                        ReDim Preserve BStpfr(BSi2)
                        BStpfr(BSi2) = 1000 + BSi3
                        BSmfld(BSi3) = True
                    End If
                End If
            Next

            If BSi5 <> BSi2 Then GoTo BSi2fr1
        Next

        csFehlerzeile = locSub

    End Sub

    Public Function AUSW_PfiB_PfverbmitPf(ByRef piSnr As Short, ByRef piPnr As Short, ByRef BS0prs() As Tprs, ByRef BS0iverb() As Tiverbindung) As Boolean

        Const lisub As Integer = 6231004
        Dim locSub As Integer

        Dim BSi1, BSi2, BSi3 As Short

        locSub = csFehlerzeile
        csFehlerzeile = lisub

        AUSW_PfiB_PfverbmitPf = False

        ' End 1's connection type comes from hz bits 0-1 and end 2's from bits 2-3. A raw type 1
        ' therefore reads as 1 on end 1 and as 4 on end 2.
        For BSi1 = 1 To 2
            Dim lhz As Short
            If BSi1 = 1 Then
                lhz = Asc_C(BS0prs(piSnr).hz) And 3
            Else
                lhz = Asc_C(BS0prs(piSnr).hz) And 12
            End If
            Select Case lhz
                Case 0 'Pfostenverbindung
                    For BSi2 = 1 To 2
                        ' Type 0 matches when either partner of the inner connection at that end
                        ' is 1000 plus piPnr.
                        If BS0iverb(BS0prs(piSnr).vbptr(BSi1)).tnr(BSi2) = (1000 + piPnr) Then
                            AUSW_PfiB_PfverbmitPf = True
                            csFehlerzeile = locSub
                            Exit Function
                        End If
                    Next

                Case 1, 4 'Sonderprofil
                    ' Types 1 and 4 search the special-profile table for the pair in either order.
                    ' Any other type matches nothing, and the function returns False.
                    For BSi3 = 1 To BSzsondprs
                        For BSi2 = 1 To 2
                            If BSsondprs(BSi3).pnr(BSi2) = piSnr And BSsondprs(BSi3).pnr(3 - BSi2) = piPnr Then
                                AUSW_PfiB_PfverbmitPf = True
                                csFehlerzeile = locSub
                                Exit Function
                            End If
                        Next
                    Next
            End Select
        Next

        csFehlerzeile = locSub
    End Function


    Public Sub AUSW_PfiB_pruefeVerbindung(ByRef piVerbArt As Short, ByRef piVerbPtr As Short, ByRef piAnzBld As Short, ByRef piAnzTab As Short, ByRef piSeitenTab() As Short _
            , ByRef pbInBld As Boolean, ByRef BS0bld() As Tblendrahmen, ByRef BS0iverb() As Tiverbindung)

        Const lisub As Integer = 6231006

        Dim BSi1, BSi2 As Short
        Dim VerbTab(2) As Short
        Dim locSub As Integer
        locSub = csFehlerzeile
        csFehlerzeile = lisub

        ' pbInBld is only ever set True, so the caller must pass it in as False.
        Select Case piVerbArt
            Case 0 'Pfostenverbindung
                VerbTab(1) = BS0iverb(piVerbPtr).tnr(1)
                VerbTab(2) = BS0iverb(piVerbPtr).tnr(2)
                ' Both partners are compared against the whole table, both frame indices and
                ' 1000-offset profile entries.
                For BSi1 = 1 To 2
                    For BSi2 = 1 To piAnzTab
                        If VerbTab(BSi1) = piSeitenTab(BSi2) Then
                            pbInBld = True
                            csFehlerzeile = locSub
                            Exit Sub
                        End If
                    Next
                Next

            Case 1, 4
                ' Only the first piAnzBld entries are frame indices. kz bits 1-2 qualify vbptr(1)
                ' and bits 3-4 qualify vbptr(2); this case requires each field to be zero.
                For BSi2 = 1 To piAnzBld
                    If (Asc_C(BS0bld(piSeitenTab(BSi2)).kz) And &H6) = 0 Then
                        If BS0bld(piSeitenTab(BSi2)).vbptr(1) = piVerbPtr Then
                            pbInBld = True
                            csFehlerzeile = locSub
                            Exit Sub
                        End If
                    End If
                    If (Asc_C(BS0bld(piSeitenTab(BSi2)).kz) And &H18) = 0 Then
                        If BS0bld(piSeitenTab(BSi2)).vbptr(2) = piVerbPtr Then
                            pbInBld = True
                            csFehlerzeile = locSub
                            Exit Sub
                        End If
                    End If
                Next

            Case 2, 8
                For BSi2 = 1 To piAnzBld
                    ' Here the field must equal 2. For example, kz &H14 gives &H4 and &H10, so
                    ' both ends are compared.
                    If (Asc_C(BS0bld(piSeitenTab(BSi2)).kz) And &H6) = &H4 Then
                        If BS0bld(piSeitenTab(BSi2)).vbptr(1) = piVerbPtr Then
                            pbInBld = True
                            csFehlerzeile = locSub
                            Exit Sub
                        End If
                    End If
                    If (Asc_C(BS0bld(piSeitenTab(BSi2)).kz) And &H18) = &H10 Then
                        If BS0bld(piSeitenTab(BSi2)).vbptr(2) = piVerbPtr Then
                            pbInBld = True
                            csFehlerzeile = locSub
                            Exit Sub
                        End If
                    End If
                Next
        End Select

        csFehlerzeile = locSub
    End Sub


    Public Function AUSW_PfiB_zuordnung(ByRef piPnr As Short, ByRef piAnzBld As Short, ByRef piAnzTab As Short, ByRef piSeitenTab() As Short, ByRef BS0prs() As Tprs _
            , ByRef BS0bld() As Tblendrahmen, ByRef BS0iverb() As Tiverbindung) As Boolean

        Const lisub As Integer = 6231008
        Dim locSub As Integer

        Dim BSi1 As Short
        Dim BSf1 As Boolean
        Dim lhz As Short

        locSub = csFehlerzeile
        csFehlerzeile = lisub

        AUSW_PfiB_zuordnung = False

        lhz = Asc_C(BS0prs(piPnr).hz) And 3
        ' BSf1 starts False, and the second call reuses it only after the first call left it
        ' False.
        AUSW_PfiB_pruefeVerbindung(lhz, BS0prs(piPnr).vbptr(1), piAnzBld, piAnzTab, piSeitenTab, BSf1, BS0bld, BS0iverb)

        If BSf1 Then
            AUSW_PfiB_zuordnung = True
        Else
            lhz = Asc_C(BS0prs(piPnr).hz) And 12
            AUSW_PfiB_pruefeVerbindung(lhz, BS0prs(piPnr).vbptr(2), piAnzBld, piAnzTab, piSeitenTab, BSf1, BS0bld, BS0iverb)
            If BSf1 Then
                AUSW_PfiB_zuordnung = True
            Else
                ' Entries after piAnzBld are profiles, so 1000 is subtracted. The existing profile
                ' is passed first, so its own ends are searched for the candidate.
                For BSi1 = piAnzBld + 1 To piAnzTab
                    If AUSW_PfiB_PfverbmitPf(piSeitenTab(BSi1) - 1000, piPnr, BS0prs, BS0iverb) Then
                        AUSW_PfiB_zuordnung = True
                        Exit For
                    End If
                Next
            End If
        End If

        csFehlerzeile = locSub
    End Function


    Public Sub AUSW_ZuordnungBlduebBeiWechselPfosten(ByRef piPnr As Short, ByRef BS0prs() As Tprs)
        Const lisub As Integer = 6231010

        Dim locSub As Integer
        Dim BSi1, BSi2 As Short

        locSub = csFehlerzeile
        csFehlerzeile = lisub
        ' For each profile part, the inner loop finds the first BSteiltpf entry that came from
        ' this profile and names the part on either side. It copies bldueb to that part, and Exit
        ' For leaves only the inner loop.
        For BSi2 = 1 To BSstpz(1).iAnzPf
            For BSi1 = 1 To BSstpz(1).iAnzTpf
                If BSteiltpf(BSi1).iUrSeite = piPnr Then
                    If BSteiltpf(BSi1).iTeil(1) = BSi2 Or BSteiltpf(BSi1).iTeil(2) = BSi2 Then
                        BSpfaustlg(BSi2).bldueb = BS0prs(piPnr).bldueb
                        Exit For
                    End If
                End If
            Next BSi1
        Next BSi2

        csFehlerzeile = locSub
    End Sub

End Module
