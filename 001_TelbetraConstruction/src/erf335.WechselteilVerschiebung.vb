' Shifts the coordinates of parts stacked in a Wechselteile group so that parts accepted by
' STDK_Zprofil line up with a differing part, and picks the upper or lower part of such a stack.
' STPK_WechselteilVerschiebung takes each qualifying entry and gets its stack from
' STDK_Wechselteile. It derives an offset d1 from part widths, then asks
' STPD_WechselteilVerschiebung_Nach which way to move each accepted part. That function compares
' the field numbers adjacent to neighbouring parts and falls back on
' STPD_WechselteilVerschiebung_Stil. Every routine sets csFehlerzeile to its own code on entry and
' restores the caller's value before it returns.
Imports Telbetra.Construction.Types

Partial Public Module erf335

    ' ================================================================================
    ' ================================================================================
    Public Function STPK_Wechselgebilde_Wechselteil( _
                                        ByRef piPnr As Short, _
                                        ByRef piLage As Short) As Short

        Dim iebene As Short
        Dim idx As Short
        Dim iOldFehlerZeile As Integer

        ' STDK_Wechselteile fills index with the stack's part indices and iebene with their count,
        ' so index(1) is the upper part and index(iebene) the lower one returned below.
        Dim index(1) As Short

        ' ========================= Initialisierungen =========================
        iOldFehlerZeile = csFehlerzeile
        csFehlerzeile = 6114014
        ' =====================================================================
        '
        If piPnr > 1000 Then
            ' Numbers above 1000 address the profile tables after subtracting 1000, so 1003 looks
            ' up profile 3; smaller numbers go straight to the BSteiltbl tables.
            idx = piPnr - 1000
            STDK_Wechselteile(idx, iebene, index, BSstpz(1).iAnzTpf, BSteiltpf)
        Else
            STDK_Wechselteile(piPnr, iebene, index, BSstpz(1).iAnzTbl, BSteiltbl)
        End If
        '
        If piLage = 1 Then
            ' Oberes Teil
            STPK_Wechselgebilde_Wechselteil = index(1)

        Else
            ' Unteres Teil
            STPK_Wechselgebilde_Wechselteil = index(iebene)
        End If

        ' Restoring the saved value hands the caller back its own error line.
        csFehlerzeile = iOldFehlerZeile
    End Function


    ''' <summary>
    ''' Loops over entries 1 to BS1z.PRS and moves the accepted parts of each qualifying stack by
    ''' d1, along x when prstab kode is 1 and along y otherwise, with the y sign inverted.
    ''' </summary>
    Public Sub STPK_WechselteilVerschiebung()

        Dim idx As Short
        Dim i As Short
        Dim i2 As Short
        Dim iebene As Short
        Dim iStil As Short
        Dim lSBreite(2) As Single
        Dim d1 As Single
        Dim d2 As Single

        Dim bTest As Boolean
        Dim isbspg As Short

        Dim sStilNichtZ As String

        Dim iOldFehlerZeile As Integer
        ' ========================= Initialisierungen =========================
        iOldFehlerZeile = csFehlerzeile
        csFehlerzeile = 6114016
        sStilNichtZ = String.Empty

        ' =====================================================================
        '
        With BS1z
            For idx = 1 To .PRS
                ' An entry qualifies only when bit 2 of its jz code is set and its prstab kode is
                ' at most 2.
                If (Asc_C(BS1prs(idx).jz) And 2) > 0 And prstab(idx).kode <= 2 Then
                    Dim index(1) As Short
                    '
                    STDK_Wechselteile(idx, iebene, index, BSstpz(1).iAnzTpf, BSteiltpf)
                    '
                    bTest = True
                    ' These values are reset for each entry so that a previous stack's width or
                    ' style cannot carry over.
                    sStilNichtZ = String.Empty
                    d1 = 0
                    ' Only the first part that STDK_Zprofil rejects counts, because of Exit For:
                    ' its width becomes the reference d2 and its style becomes sStilNichtZ.
                    For i = 1 To iebene
                        If STDK_Zprofil(BSpfaustlg(index(i)).stdptr, "") Then
                            ' Standardprofil
                        Else
                            d2 = BSpfaustlg(index(i)).breite
                            bTest = False
                            sStilNichtZ = STPD_WechselteilVerschiebung_Stil(index(i), BSanlfIdxPf, BSAnlfPf)
                            Exit For
                        End If
                    Next
                    '
                    If bTest Then
                        ' Hier kommen Nur Maßteilungen in Frage
                        For isbspg = 1 To BSstpz(1).iAnzWg
                            ' When every part is accepted, the offset comes from the BSwg entry
                            ' whose iTeilt equals 3000 plus the upper part index; iUrGeteilt above
                            ' 1000 selects profile widths, otherwise BSblaustlg widths.
                            If BSwg(isbspg).iTeilt = 3000 + index(1) Then
                                If BSwg(isbspg).iUrGeteilt > 1000 Then
                                    lSBreite(1) = BSpfaustlg(BSwg(isbspg).iWteile(1)).breite
                                    lSBreite(2) = BSpfaustlg(BSwg(isbspg).iWteile(2)).breite
                                Else
                                    lSBreite(1) = BSblaustlg(BSwg(isbspg).iWteile(1)).breite
                                    lSBreite(2) = BSblaustlg(BSwg(isbspg).iWteile(2)).breite
                                End If
                                ' Half the width difference, negated: widths 60 and 40 give d1 =
                                ' -10. If no BSwg entry matches, d1 stays 0 and no part moves.
                                d1 = -Math.Abs(lSBreite(1) - lSBreite(2)) / 2
                                Exit For
                            End If
                        Next
                    End If
                    '
                    For i2 = 1 To iebene
                        If STDK_Zprofil(BSpfaustlg(index(i2)).stdptr, "") Then
                            ' Standardprofil
                            If bTest = False Then
                                ' And 24 tests bits 8 and 16, and a nonzero result counts as True.
                                ' With d2 = 80 and a part width of 60, d1 is the full 20 when
                                ' either bit is set and 10 otherwise.
                                If Asc_C(BSpfaustlg(index(i2)).kz) And 24 Then
                                    d1 = d2 - BSpfaustlg(index(i2)).breite
                                Else
                                    d1 = (d2 - BSpfaustlg(index(i2)).breite) / 2
                                End If
                            End If
                            iStil = STPD_WechselteilVerschiebung_Nach(i2, iebene, index, sStilNichtZ)
                            ' Directions 1 and 2 shift opposite ways. A result of 0, meaning both
                            ' sides are shared with neighbours, matches no case and leaves the
                            ' part in place.
                            Select Case iStil
                                Case 1
                                    If prstab(idx).kode = 1 Then
                                        BSpfaustlg(index(i2)).koord.ax = BSpfaustlg(index(i2)).koord.ax + d1
                                        BSpfaustlg(index(i2)).koord.ex = BSpfaustlg(index(i2)).koord.ex + d1
                                    Else
                                        BSpfaustlg(index(i2)).koord.ay = BSpfaustlg(index(i2)).koord.ay - d1
                                        BSpfaustlg(index(i2)).koord.ey = BSpfaustlg(index(i2)).koord.ey - d1
                                    End If
                                Case 2
                                    If prstab(idx).kode = 1 Then
                                        BSpfaustlg(index(i2)).koord.ax = BSpfaustlg(index(i2)).koord.ax - d1
                                        BSpfaustlg(index(i2)).koord.ex = BSpfaustlg(index(i2)).koord.ex - d1
                                    Else
                                        BSpfaustlg(index(i2)).koord.ay = BSpfaustlg(index(i2)).koord.ay + d1
                                        BSpfaustlg(index(i2)).koord.ey = BSpfaustlg(index(i2)).koord.ey + d1
                                    End If
                            End Select
                        End If 'STDK_Zprofil(BSpfaustlg(index(i2)).stdptr) Then
                    Next
                End If
            Next
        End With

        csFehlerzeile = iOldFehlerZeile
    End Sub

    ''' <summary>
    ''' Returns a bit set telling which way part piIdx of the stack piIdxW may move: bit k stays set
    ''' only if no neighbour shares a field on side k. If both bits survive, the style decides.
    ''' </summary>
    Public Function STPD_WechselteilVerschiebung_Nach( _
                           ByRef piIdx As Short, _
                           ByRef piAnz As Short, _
                           ByRef piIdxW() As Short, _
                           ByRef psStilNichtZ As String) As Short

        Dim iDrehrichtung As Short
        Dim i As Short
        Dim i2 As Short
        Dim k As Short
        Dim iIdx(2) As Short
        Dim s As String
        Dim s2 As String
        Dim sStil As String

        Dim iOldFehlerZeile As Integer
        ' ========================= Initialisierungen =========================
        iOldFehlerZeile = csFehlerzeile
        csFehlerzeile = 6114018
        s = String.Empty
        s2 = String.Empty
        sStil = String.Empty

        ' Starts with value 3, both bits set.
        iDrehrichtung = 3
        ' A missing neighbour at either end of the stack stays 0 and is skipped below.
        If piIdx > 1 Then iIdx(1) = piIdx - 1
        If piIdx < piAnz Then iIdx(2) = piIdx + 1
        '
        For k = 1 To 2
            s = "/"
            ' Each part owns two consecutive BSanlfIdxPf entries, one per side k, at (part - 1) *
            ' 2 + k. The part's field numbers are joined as "/a/b/".
            For i = 1 To BSanlfIdxPf((piIdxW(piIdx) - 1) * 2 + k).iAnzFeld
                s = s & CStr(BSanlfPf(BSanlfIdxPf((piIdxW(piIdx) - 1) * 2 + k).iPtrDaten + i - 1).iFeldNr) & "/"
            Next i
            For i2 = 1 To 2
                If iIdx(i2) > 0 Then
                    For i = 1 To BSanlfIdxPf((piIdxW(iIdx(i2)) - 1) * 2 + k).iAnzFeld
                        s2 = "/" & CStr(BSanlfPf(BSanlfIdxPf((piIdxW(iIdx(i2)) - 1) * 2 + k).iPtrDaten + i - 1).iFeldNr) & "/"
                        ' The slashes around each number prevent partial matches, so field 12 does
                        ' not match inside "/112/".
                        If InStr(s, s2) > 0 Then
                            ' A shared field clears bit k: 3 And Not 1 gives 2, and 3 And Not 2
                            ' gives 1.
                            iDrehrichtung = iDrehrichtung And Not k
                            Exit For
                        End If
                    Next i
                End If
            Next i2
        Next
        ' When no side is shared, a part whose style equals that of the first rejected part gets
        ' direction 2; any other part gets direction 1.
        If iDrehrichtung = 3 Then
            sStil = STPD_WechselteilVerschiebung_Stil(piIdxW(piIdx), BSanlfIdxPf, BSAnlfPf)
            If sStil = psStilNichtZ Then
                iDrehrichtung = 2
            Else
                iDrehrichtung = 1
            End If
        End If
        '
        STPD_WechselteilVerschiebung_Nach = iDrehrichtung


        csFehlerzeile = iOldFehlerZeile
    End Function

    Public Function STPD_WechselteilVerschiebung_Stil( _
                           ByRef piIdx As Short, _
                           ByRef BS0AnlfIdxPf() As IndexAnliegendeFelderErf, _
                           ByRef BS0AnlfPf() As AnliegendeFelderErf) As String

        Dim ips As Short

        Dim iOldFehlerZeile As Integer
        Dim s As String

        ' ========================= Initialisierungen =========================
        iOldFehlerZeile = csFehlerzeile
        csFehlerzeile = 6114019
        s = String.Empty

        ' Only the first field on side 1 of the part is checked, and only if that side has any
        ' fields at all.
        If BS0AnlfIdxPf((piIdx - 1) * 2 + 1).iAnzFeld > 0 Then
            ips = BS0AnlfPf(BS0AnlfIdxPf((piIdx - 1) * 2 + 1).iPtrDaten).iFeldNr
            If BSfeldupd(ips).bptr > 0 Then
                ' Returns "G" only when that field has a linked BSbeschlag entry whose sBildStil
                ' is "G"; every other case returns an empty string.
                If BSbeschlag(BSfeldupd(ips).bptr).sBildStil = "G" Then
                    s = "G"
                End If
            End If
        End If


        csFehlerzeile = iOldFehlerZeile
        Return s
    End Function

End Module
