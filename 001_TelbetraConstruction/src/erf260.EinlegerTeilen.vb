' Cuts Einleger entries along a Sprosse and keeps track of those cuts, then manages correction
' values on BS1felds entries. MBFE_Teilen_UpdatenSprosse trims a BSsprteinl record to a cutting
' line and stores its two end edges in tKoord(0) and (1). MBFE_Teilen_Einleger then reads those
' edges to cut one Einleger into two new BS0zuseinl entries with connection records. Einleger
' references above 1000 address BS0zuseinl at the value minus 1000, and lower ones address
' BS0einl. Each BS0sprmeinl record links one reference to its two pieces, forming a tree that
' MBFE_HoleNichtGeteilteEinleger walks down and MBFE_UrIdx walks up. VTMF_KorrekturEinstFlg sets
' change bit 64 on a BS1felds entry, and VTMF_PruefeEinstFlg later reads and clears it; every
' procedure saves Public50.csFehlerzeile, sets its own number and restores the saved value before
' returning.
Imports Telbetra.Construction.Text
Imports Telbetra.Construction.Types

Partial Module erf260
    ''' <summary>
    ''' Trims BSsprteinl record piIdx to the cutting line ptIdx(iAnzDurch).tKoord(1). It records two
    ''' end edges of the Sprosse contour in gtSprUmr, intersects the cutting line with them and
    ''' moves one endpoint of each edge onto its intersection. When iId(6) is not 2, the two side
    ''' lines seiteLiRe(1) and (2) are cut the same way. iId(7) = 1 moves the contour's last point
    ''' and the side lines' start points; any other value moves the first point and the side lines'
    ''' end points.
    ''' </summary>
    Public Sub MBFE_Teilen_UpdatenSprosse(ByVal piIdx As Short, _
                                          ByRef ptIdx() As KanteEinleger)
        '---------------------------------------------------------------------------------------
        ' Prozedur : MBFE_Teilen_UpdatenSprosse
        ' DateTime : 23.01.2014
        '---------------------------------------------------------------------------------------
        Const csPROCNAME As String = "MBFE_Teilen_UpdatenSprosse(Short,KanteEinleger)"
        Dim liOldFehlerzeile As Integer = Public50.csFehlerzeile
        Public50.csFehlerzeile = 6093096
        '
        Dim liSp1 As Short
        Dim liSprIx As Short
        Dim liSprAbInd As Short
        Dim liSprAnz As Short
        Dim liSprID As Short
        Dim liIx1 As Short
        Dim liIx2 As Short
        Dim ldX(1) As Single
        Dim ldY(1) As Single
        Dim lsL1 As New echtkoord
        Dim lsL2 As New echtkoord
        Dim lsL3 As New echtkoord
        Dim lsL4 As New echtkoord
        '
        liSprIx = BSsprteinl(piIdx).iIdxSpr
        liSprID = BSsprteinl(piIdx).iId(7)
        ' liIx1 selects the ptIdx entry whose tKoord(1) is the line that every intersection below
        ' is taken against.
        liIx1 = BSsprteinl(piIdx).iAnzDurch
        '
        If BSsprteinl(piIdx).iId(6) <> 2 Then
            ' These copies are taken only when iId(6) is not 2, the same condition under which
            ' they are cut at the end.
            lsL1 = BSspr(liSprIx).seiteLiRe(1).Clone()
            lsL2 = BSspr(liSprIx).seiteLiRe(2).Clone()
        End If
        '
        If BSsprteinl(piIdx).iId(6) = 2 Then
            ' Both pairs give a start index and a count of consecutive gtSprUmr points. iId(6) = 2
            ' uses the iPtrAlu/iAnzAlu range; otherwise iPtrA/iAnzA is used.
            liSprAbInd = BSspr(liSprIx).iPtrAlu
            liSprAnz = BSspr(liSprIx).iAnzAlu
        Else
            liSprAbInd = BSspr(liSprIx).iPtrA
            liSprAnz = BSspr(liSprIx).iAnzA
        End If
        '
        For liSp1 = liSprAbInd + 1 To liSprAbInd + liSprAnz - 1
            ' Finds the first point after the range start that is flagged bLaengsSeite, searching
            ' up to the last point of the range. For example, start 20, count 8 and the flag first
            ' set at 23 gives liIx2 = 23, so the second end edge is 22 to 23.
            If gtSprUmr(liSp1).bLaengsSeite = True Then
                liIx2 = liSp1
                Exit For
            End If
        Next liSp1
        '
        lsL3.ex = gtSprUmr(liSprAbInd).ePx
        lsL3.ey = gtSprUmr(liSprAbInd).ePy
        lsL3.ax = gtSprUmr(liSprAbInd + liSprAnz - 1).ePx
        lsL3.ay = gtSprUmr(liSprAbInd + liSprAnz - 1).ePy
        lsL4.ax = gtSprUmr(liIx2).ePx
        lsL4.ay = gtSprUmr(liIx2).ePy
        lsL4.ex = gtSprUmr(liIx2 - 1).ePx
        lsL4.ey = gtSprUmr(liIx2 - 1).ePy
        BSsprteinl(piIdx).tKoord(0) = lsL3.Clone()
        BSsprteinl(piIdx).tKoord(1) = lsL4.Clone()

        ' Point 0 is where the cutting line meets lsL3, and point 1 is where it meets lsL4.
        Call erfz13.Schnittlinielinie(ptIdx(liIx1).tKoord(1).ax, ptIdx(liIx1).tKoord(1).ay, ptIdx(liIx1).tKoord(1).ex, ptIdx(liIx1).tKoord(1).ey, _
                                      lsL3.ax, lsL3.ay, lsL3.ex, lsL3.ey, _
                                      ldX(0), ldY(0), False)
        Call erfz13.Schnittlinielinie(ptIdx(liIx1).tKoord(1).ax, ptIdx(liIx1).tKoord(1).ay, ptIdx(liIx1).tKoord(1).ex, ptIdx(liIx1).tKoord(1).ey, _
                                      lsL4.ax, lsL4.ay, lsL4.ex, lsL4.ey, _
                                      ldX(1), ldY(1), False)
        '
        If liSprID = 1 Then
            ' With iId(7) = 1, the last point and point liIx2 are moved onto the cutting line.
            ' Otherwise the first point and liIx2 - 1 are moved, which are the other endpoints of
            ' the same two edges.
            gtSprUmr(liSprAbInd + liSprAnz - 1).ePx = ldX(0)
            gtSprUmr(liSprAbInd + liSprAnz - 1).ePy = ldY(0)
            gtSprUmr(liIx2).ePx = ldX(1)
            gtSprUmr(liIx2).ePy = ldY(1)
        Else
            gtSprUmr(liSprAbInd).ePx = ldX(0)
            gtSprUmr(liSprAbInd).ePy = ldY(0)
            gtSprUmr(liIx2 - 1).ePx = ldX(1)
            gtSprUmr(liIx2 - 1).ePy = ldY(1)
        End If

        ' The side lines are intersected with the same cutting line, using the copies taken at the
        ' start.
        If BSsprteinl(piIdx).iId(6) <> 2 Then
            Call erfz13.Schnittlinielinie(ptIdx(liIx1).tKoord(1).ax, ptIdx(liIx1).tKoord(1).ay, ptIdx(liIx1).tKoord(1).ex, ptIdx(liIx1).tKoord(1).ey, lsL1.ax, lsL1.ay, lsL1.ex, lsL1.ey, ldX(0), ldY(0), False)
            Call erfz13.Schnittlinielinie(ptIdx(liIx1).tKoord(1).ax, ptIdx(liIx1).tKoord(1).ay, ptIdx(liIx1).tKoord(1).ex, ptIdx(liIx1).tKoord(1).ey, lsL2.ax, lsL2.ay, lsL2.ex, lsL2.ey, ldX(1), ldY(1), False)
            '
            If liSprID = 1 Then
                BSspr(liSprIx).seiteLiRe(1).ax = ldX(0)
                BSspr(liSprIx).seiteLiRe(1).ay = ldY(0)
                BSspr(liSprIx).seiteLiRe(2).ax = ldX(1)
                BSspr(liSprIx).seiteLiRe(2).ay = ldY(1)
            Else
                BSspr(liSprIx).seiteLiRe(1).ex = ldX(0)
                BSspr(liSprIx).seiteLiRe(1).ey = ldY(0)
                BSspr(liSprIx).seiteLiRe(2).ex = ldX(1)
                BSspr(liSprIx).seiteLiRe(2).ey = ldY(1)
            End If
        End If
        '
        Public50.csFehlerzeile = liOldFehlerzeile
    End Sub
    '
    Public Sub MBFE_Teilen_Einleger(ByVal pbHolz As Boolean, _
                                    ByVal piIdxT As Short, _
                                    ByVal piIdx As Short, _
                                    ByRef ptIdx() As KanteEinleger, _
                                    ByRef BS0fz As Tfzaehler, _
                                    ByRef BS0einl() As Teinleger, _
                                    ByRef BS0zuseinl() As Teinleger, _
                                    ByRef BS0sprmeinl() As TsprosseMachtEinleger, _
                                    ByRef BS0z As Tzaehler, _
                                    ByRef BS0iverb() As Tiverbindung)
        '---------------------------------------------------------------------------------------
        ' Prozedur : MBFE_Teilen_Einleger
        ' DateTime : 23.01.2014
        '---------------------------------------------------------------------------------------
        Const csPROCNAME As String = "MBFE_Teilen_Einleger(Boolean,piIdxT,piIdx,KanteEinleger,Tfzaehler,Teinleger,Teinleger,TsprosseMachtEinleger,Tzaehler,Tiverbindung)"
        ' Cuts Einleger ptIdx(piIdx) at BSsprteinl record piIdxT into two pieces appended to
        ' BS0zuseinl. Each piece gets a BS0iverb connection holding the two points where one
        ' Sprosse end edge crosses the Einleger's edges, and a new BS0sprmeinl record links the
        ' original to both pieces. It expects tKoord(0) and (1) of piIdxT to hold the edges stored
        ' by MBFE_Teilen_UpdatenSprosse.
        Dim liOldFehlerzeile As Integer = Public50.csFehlerzeile
        Public50.csFehlerzeile = 6093098
        '
        Dim liSi As Short
        Dim liS As Short
        Dim liSeite As Short
        Dim liPtrEinl As Short
        Dim liIx As Short
        Dim liVerb(2) As Short
        Dim ldX(3) As Single
        Dim ldY(3) As Single
        Dim lsElEin(0) As Teinleger

        Utility.Initialize(lsElEin)
        '
        If ptIdx(piIdx).iPtr > 1000 Then
            liPtrEinl = ptIdx(piIdx).iPtr - 1000
            lsElEin(0) = BS0zuseinl(liPtrEinl).Clone()
            BS0zuseinl(liPtrEinl).bGeteilt = True
        Else
            liPtrEinl = ptIdx(piIdx).iPtr
            lsElEin(0) = BS0einl(liPtrEinl).Clone()
            BS0einl(liPtrEinl).bGeteilt = True
        End If
        '
        Call erfz13.Schnittlinielinie(BSsprteinl(piIdxT).tKoord(0).ax, BSsprteinl(piIdxT).tKoord(0).ay, BSsprteinl(piIdxT).tKoord(0).ex, BSsprteinl(piIdxT).tKoord(0).ey, _
                                      ptIdx(piIdx).tKoord(0).ax, ptIdx(piIdx).tKoord(0).ay, ptIdx(piIdx).tKoord(0).ex, ptIdx(piIdx).tKoord(0).ey, _
                                      ldX(0), ldY(0), False)
        ' Points 0 and 1 are Sprosse edge tKoord(0) crossed with the Einleger's tKoord(0) and
        ' tKoord(1). Points 2 and 3 are the same crossings for Sprosse edge tKoord(1).
        Call erfz13.Schnittlinielinie(BSsprteinl(piIdxT).tKoord(0).ax, BSsprteinl(piIdxT).tKoord(0).ay, BSsprteinl(piIdxT).tKoord(0).ex, BSsprteinl(piIdxT).tKoord(0).ey, _
                                      ptIdx(piIdx).tKoord(1).ax, ptIdx(piIdx).tKoord(1).ay, ptIdx(piIdx).tKoord(1).ex, ptIdx(piIdx).tKoord(1).ey, _
                                      ldX(1), ldY(1), False)
        Call erfz13.Schnittlinielinie(BSsprteinl(piIdxT).tKoord(1).ax, BSsprteinl(piIdxT).tKoord(1).ay, BSsprteinl(piIdxT).tKoord(1).ex, BSsprteinl(piIdxT).tKoord(1).ey, _
                                      ptIdx(piIdx).tKoord(0).ax, ptIdx(piIdx).tKoord(0).ay, ptIdx(piIdx).tKoord(0).ex, ptIdx(piIdx).tKoord(0).ey, _
                                      ldX(2), ldY(2), False)
        Call erfz13.Schnittlinielinie(BSsprteinl(piIdxT).tKoord(1).ax, BSsprteinl(piIdxT).tKoord(1).ay, BSsprteinl(piIdxT).tKoord(1).ex, BSsprteinl(piIdxT).tKoord(1).ey, _
                                      ptIdx(piIdx).tKoord(1).ax, ptIdx(piIdx).tKoord(1).ay, ptIdx(piIdx).tKoord(1).ex, ptIdx(piIdx).tKoord(1).ey, _
                                      ldX(3), ldY(3), False)

        ' Passes 1 and 2 each create one piece, and piece liSi uses corner slot 3 - liSi. The
        ' first piece therefore fills slot 2 and the second fills slot 1 of iEckNr, vbptr and eck.
        For liSi = 1 To 2
            BS0fz.iEinlZus = BS0fz.iEinlZus + 1
            ' Pieces are referenced as 1000 plus their BS0zuseinl index, the same encoding that is
            ' decoded at the top. For example, iEinlZus 6 before the loop gives references 1007
            ' and 1008, which liVerb keeps for the BS0sprmeinl record.
            liVerb(liSi) = 1000 + BS0fz.iEinlZus
            ReDim Preserve BS0zuseinl(BS0fz.iEinlZus)
            Call Utility.Initialize(BS0zuseinl)
            BS0zuseinl(BS0fz.iEinlZus) = lsElEin(0).Clone()
            BS0zuseinl(BS0fz.iEinlZus).iEckNr(3 - liSi) = piIdxT
            ' A nonzero index from SuchinType_BSiverb is reset with TypeInit and reused. A result
            ' of 0 makes BS0iverb grow by one slot instead.
            liIx = SuchinType_BSiverb(BS0iverb, BS0z.iverb)
            '
            If liIx = 0 Then
                BS0z.iverb = BS0z.iverb + 1
                ReDim Preserve BS0iverb(BS0z.iverb)
                Call Utility.Initialize(BS0iverb)
                liIx = BS0z.iverb
            Else
                Call TypeInit(liIx, BS0iverb)
            End If
            '
            BS0iverb(liIx).kz = StringTools.Chr(2)
            '
            For liS = 1 To 2
                ' liSeite picks the intersection pair for the connection. With iId(7) = 1 the
                ' first piece gets points 2 and 3 and the second gets 0 and 1; any other value
                ' gives the first piece 0 and 1 and the second 2 and 3.
                If BSsprteinl(piIdxT).iId(7) = 1 Then
                    liSeite = liS + 1 - ((liSi - 1) * 2)
                Else
                    liSeite = liS - 1 + ((liSi - 1) * 2)
                End If
                '
                BS0iverb(liIx).x(liS) = ldX(liSeite)
                BS0iverb(liIx).y(liS) = ldY(liSeite)
                BS0iverb(liIx).tnr(liS) = piIdxT
            Next liS
            '
            If pbHolz = False Then
                ' This block runs only when pbHolz is False. The connection ptr comes from
                ' SSKvorbeleg(1).yEckPtr(10), or 11 when that is not positive. The piece's kz goes
                ' to ALLG_SetzeBit with position (3 - liSi) * 2, which is 4 for the first piece
                ' and 2 for the second, and value 0.
                If SSKvorbeleg(1).yEckPtr(10) > 0 Then
                    BS0iverb(liIx).ptr = SSKvorbeleg(1).yEckPtr(10)
                Else
                    BS0iverb(liIx).ptr = 11
                End If
                With BS0zuseinl(BS0fz.iEinlZus)
                    Call ALLG_SetzeBit(.kz, (3 - liSi) * 2, 0)
                End With
            End If
            ' vbptr is set whatever pbHolz is, so each piece's corner slot points at its
            ' connection record in BS0iverb.
            BS0zuseinl(BS0fz.iEinlZus).vbptr(3 - liSi) = liIx
            '
            If pbHolz = False Then
                If SSKvorbeleg(1).yEckPtr(10) > 0 Then
                    BS0zuseinl(BS0fz.iEinlZus).eck(3 - liSi) = StringTools.Chr(SSKvorbeleg(1).yEckPtr(10))
                Else
                    BS0zuseinl(BS0fz.iEinlZus).eck(3 - liSi) = StringTools.Chr(11)
                End If
            End If
        Next liSi
        '
        BS0fz.iSprmEinl = BS0fz.iSprmEinl + 1
        ' The new record holds the original reference in iEinl(0), in the same 1000-offset form,
        ' and the two pieces in iEinl(1) and (2). iSchicht holds the ptIdx slot piIdx, which
        ' MBFE_Schicht returns later.
        ReDim Preserve BS0sprmeinl(BS0fz.iSprmEinl)
        Call Utility.Initialize(BS0sprmeinl)
        BS0sprmeinl(BS0fz.iSprmEinl).iSprNr = piIdxT
        BS0sprmeinl(BS0fz.iSprmEinl).iFeldSeite = ptIdx(0).iPtr
        BS0sprmeinl(BS0fz.iSprmEinl).iSchicht = piIdx
        BS0sprmeinl(BS0fz.iSprmEinl).iEinl(0) = ptIdx(piIdx).iPtr
        BS0sprmeinl(BS0fz.iSprmEinl).iEinl(1) = liVerb(1)
        BS0sprmeinl(BS0fz.iSprmEinl).iEinl(2) = liVerb(2)
        '
        Public50.csFehlerzeile = liOldFehlerzeile
    End Sub
    '
    Public Sub MBFE_HoleNichtGeteilteEinleger(ByVal piIdx As Short, _
                                              ByRef piAnz As Short, _
                                              ByRef piIdxEinl() As Short, _
                                              ByRef BS0fz As Tfzaehler, _
                                              ByRef BS0einl() As Teinleger, _
                                              ByRef BS0zuseinl() As Teinleger, _
                                              ByRef BS0sprmeinl() As TsprosseMachtEinleger)
        '---------------------------------------------------------------------------------------
        ' Prozedur : MBFE_HoleNichtGeteilteEinleger
        ' DateTime : 23.01.2014
        '---------------------------------------------------------------------------------------
        Const csPROCNAME As String = "MBFE_HoleNichtGeteilteEinleger(Short,piAnz,piIdxEinl,Tfzaehler,Teinleger,Teinleger,TsprosseMachtEinleger)"
        ' Collects every unsplit descendant of reference piIdx into piIdxEinl(1..piAnz). A work
        ' list starts with piIdx alone. A split entry gets the two pieces from its first matching
        ' BS0sprmeinl record inserted directly after it, and an unsplit entry is appended to the
        ' result, so the output follows the tree from left to right.
        Dim liOldFehlerzeile As Integer = Public50.csFehlerzeile
        Public50.csFehlerzeile = 6093100
        '
        Dim liSp1 As Short
        Dim liSp2 As Short
        Dim liAnz As Short
        Dim liIx1 As Short
        Dim liIdxEinl() As Short
        '
        liAnz = 1
        ReDim liIdxEinl(1)
        liIdxEinl(1) = piIdx
        liIx1 = 1
        piAnz = 0
        ' piIdxEinl is reset to two slots even when nothing is found, so callers must use piAnz
        ' rather than the array's upper bound.
        ReDim piIdxEinl(1)
        '
        Do While liIx1 <= liAnz
            ' For example, if 5 was split into 1001 and 1002, and 1001 into 1003 and 1004, the
            ' list grows from 5 to 5, 1001, 1002 and then to 5, 1001, 1003, 1004, 1002, returning
            ' 1003, 1004, 1002 with piAnz 3. A split entry without a matching record is neither
            ' expanded nor returned.
            If MBFE_HoleNichtGeteilteEinleger_Geteilt(liIdxEinl(liIx1), BS0einl, BS0zuseinl) Then
                For liSp1 = 1 To BS0fz.iSprmEinl
                    If BS0sprmeinl(liSp1).iEinl(0) = liIdxEinl(liIx1) Then
                        liAnz = liAnz + 2
                        ReDim Preserve liIdxEinl(liAnz)

                        ' Shifts the entries after the current one up by two. It works from the
                        ' top down so no entry is overwritten before it moves; liAnz - 2 is the
                        ' count before the list grew.
                        For liSp2 = liAnz - 2 To liIx1 + 1 Step -1
                            liIdxEinl(liSp2 + 2) = liIdxEinl(liSp2)
                        Next

                        For liSp2 = 1 To 2
                            liIdxEinl(liIx1 + liSp2) = BS0sprmeinl(liSp1).iEinl(liSp2)
                        Next
                        Exit For
                    End If
                Next
            Else
                piAnz = piAnz + 1
                ReDim Preserve piIdxEinl(piAnz)
                piIdxEinl(piAnz) = liIdxEinl(liIx1)
            End If
            ' The loop bound liAnz is read again on each pass, so pieces just inserted at liIx1 +
            ' 1 and + 2 are visited next.
            liIx1 = liIx1 + 1
        Loop
        '
        Public50.csFehlerzeile = liOldFehlerzeile
    End Sub
    '
    Public Function MBFE_HoleNichtGeteilteEinleger_Geteilt(ByVal piIdx As Short, _
                                                           ByRef BS0einl() As Teinleger, _
                                                           ByRef BS0zuseinl() As Teinleger) As Boolean
        '---------------------------------------------------------------------------------------
        ' Prozedur : MBFE_HoleNichtGeteilteEinleger_Geteilt
        ' DateTime : 23.01.2014
        '---------------------------------------------------------------------------------------
        Const csPROCNAME As String = "MBFE_HoleNichtGeteilteEinleger_Geteilt(Short,Teinleger,Teinleger)"
        ' Decodes a 1000-offset reference and returns that Einleger's bGeteilt flag. For example,
        ' 1001 reads BS0zuseinl(1), while 1000 and below read BS0einl at the value itself.
        Dim liOldFehlerzeile As Integer = Public50.csFehlerzeile
        Public50.csFehlerzeile = 6093102
        '
        If piIdx > 1000 Then
            MBFE_HoleNichtGeteilteEinleger_Geteilt = BS0zuseinl(piIdx - 1000).bGeteilt
        Else
            MBFE_HoleNichtGeteilteEinleger_Geteilt = BS0einl(piIdx).bGeteilt
        End If
        '
        Public50.csFehlerzeile = liOldFehlerzeile
    End Function
    '
    Public Function MBFE_UrIdx(ByVal piSuch As Short, _
                               ByRef BS0fz As Tfzaehler, _
                               ByRef BS0sprmeinl() As TsprosseMachtEinleger) As Short
        '---------------------------------------------------------------------------------------
        ' Prozedur : MBFE_UrIdx
        ' DateTime : 23.01.2014
        '---------------------------------------------------------------------------------------
        Const csPROCNAME As String = "MBFE_UrIdx(Short,Tfzaehler,TsprosseMachtEinleger)"
        ' Follows BS0sprmeinl records upward from BS0zuseinl index piSuch to the reference the
        ' cuts started from.
        Dim liOldFehlerzeile As Integer = Public50.csFehlerzeile
        Public50.csFehlerzeile = 6093104
        '
        Dim liSp1 As Short
        Dim liSp2 As Short
        Dim liSuch As Short
        Dim lbGef As Boolean
        '
        liSuch = 1000 + piSuch
        '
        Do
            lbGef = False

            ' Each pass finds the record listing liSuch as a piece and replaces liSuch with that
            ' record's iEinl(0). A value below 1000 is a BS0einl index and ends the search at
            ' once; 1000 or above starts another pass. If no record lists liSuch, the last
            ' reference reached is returned. For example, piSuch 3 becomes 1003, whose parent is
            ' 1001, whose parent is 5, so 5 is returned.
            For liSp1 = 1 To BS0fz.iSprmEinl
                For liSp2 = 1 To 2
                    If BS0sprmeinl(liSp1).iEinl(liSp2) = liSuch Then
                        liSuch = BS0sprmeinl(liSp1).iEinl(0)
                        If liSuch >= 1000 Then
                            lbGef = True
                        Else
                            Exit Do
                        End If
                        Exit For
                    End If
                Next
                ' The inner Exit For leaves only the liSp2 loop, so this line leaves the record
                ' loop and starts a new pass with the updated liSuch.
                If lbGef Then Exit For
            Next
        Loop While lbGef
        '
        MBFE_UrIdx = liSuch
        '
        Public50.csFehlerzeile = liOldFehlerzeile
    End Function
    '
    Public Function MBFE_Schicht(ByVal piIdx As Short, _
                                 ByRef BS0fz As Tfzaehler, _
                                 ByRef BS0sprmeinl() As TsprosseMachtEinleger) As Short
        '---------------------------------------------------------------------------------------
        ' Prozedur : MBFE_Schicht
        ' DateTime : 23.01.2014
        '---------------------------------------------------------------------------------------
        Const csPROCNAME As String = "MBFE_Schicht(Short,Tfzaehler,TsprosseMachtEinleger)"
        ' Returns iSchicht of the first BS0sprmeinl record that lists piIdx as one of its two
        ' pieces, or 0 when none does. piIdx must be given in the 1000-offset form that the
        ' records store.
        Dim liOldFehlerzeile As Integer = Public50.csFehlerzeile
        Public50.csFehlerzeile = 6093106
        '
        Dim liSp1 As Short
        Dim liSp2 As Short
        '
        For liSp1 = 1 To BS0fz.iSprmEinl
            For liSp2 = 1 To 2
                If BS0sprmeinl(liSp1).iEinl(liSp2) = piIdx Then
                    MBFE_Schicht = BS0sprmeinl(liSp1).iSchicht
                    ' The saved value is restored here because Exit Function skips the restore at
                    ' the end.
                    Public50.csFehlerzeile = liOldFehlerzeile
                    Exit Function
                End If
            Next
        Next
        '
        MBFE_Schicht = 0
        Public50.csFehlerzeile = liOldFehlerzeile
    End Function

#Region "VT_MultiForm.bas"
    Public Function VTMF_SprosseTeiltEinleger_Sprosse_Ok(ByVal piIdx As Short, _
                                                         ByVal piSnr As Short, _
                                                         ByRef BS0felds() As Tfeldseite) As Boolean
        '---------------------------------------------------------------------------------------
        ' Prozedur : VTMF_SprosseTeiltEinleger_Sprosse_Ok
        ' DateTime : 16.01.2014
        '---------------------------------------------------------------------------------------
        Const csPROCNAME As String = "VTMF_SprosseTeiltEinleger_Sprosse_Ok(Short,Short,Tfeldseite)"
        ' Returns True only when both seiteLiRe lines of BSspr(piIdx) cross the einlg line of
        ' BS0felds(piSnr) at points that erfz01.PunktinStrecke accepts for that segment.
        ' PunktinStrecke is called with True, 10.0 and False.
        Dim liOldFehlerzeile As Integer = Public50.csFehlerzeile
        Public50.csFehlerzeile = 6093108
        '
        Dim lbA As Boolean
        Dim ldX1 As Single
        Dim ldY1 As Single
        Dim ldX2 As Single
        Dim ldY2 As Single
        '
        lbA = False

        Call erfz13.Schnittlinielinie(BS0felds(piSnr).einlg.ax, BS0felds(piSnr).einlg.ay, _
                                      BS0felds(piSnr).einlg.ex, BS0felds(piSnr).einlg.ey, _
                                      BSspr(piIdx).seiteLiRe(1).ax, BSspr(piIdx).seiteLiRe(1).ay, _
                                      BSspr(piIdx).seiteLiRe(1).ex, BSspr(piIdx).seiteLiRe(1).ey, _
                                      ldX1, ldY1, False)
        If erfz01.PunktinStrecke(BS0felds(piSnr).einlg.ax, BS0felds(piSnr).einlg.ay, _
                                 BS0felds(piSnr).einlg.ex, BS0felds(piSnr).einlg.ey, _
                                 ldX1, ldY1, True, 10.0#, False) Then
            ' The second side line is tested only after the first passes, so lbA stays False after
            ' the first failure.
            Call erfz13.Schnittlinielinie(BS0felds(piSnr).einlg.ax, BS0felds(piSnr).einlg.ay, _
                                          BS0felds(piSnr).einlg.ex, BS0felds(piSnr).einlg.ey, _
                                          BSspr(piIdx).seiteLiRe(2).ax, BSspr(piIdx).seiteLiRe(2).ay, _
                                          BSspr(piIdx).seiteLiRe(2).ex, BSspr(piIdx).seiteLiRe(2).ey, _
                                          ldX2, ldY2, False)
            If erfz01.PunktinStrecke(BS0felds(piSnr).einlg.ax, BS0felds(piSnr).einlg.ay, _
                                     BS0felds(piSnr).einlg.ex, BS0felds(piSnr).einlg.ey, _
                                     ldX2, ldY2, True, 10.0#, False) Then
                lbA = True
            End If
        End If
        '
        VTMF_SprosseTeiltEinleger_Sprosse_Ok = lbA
        '
        Public50.csFehlerzeile = liOldFehlerzeile
    End Function
    '
    Public Sub VTMF_PruefeEinstFlg(ByRef pbEinstFlgBerechnung As Boolean, _
                                   ByRef pbEinstRahmenBerechnung As Boolean)
        '---------------------------------------------------------------------------------------
        ' Prozedur : VTMF_PruefeEinstFlg
        ' DateTime : 20.02.2014
        '---------------------------------------------------------------------------------------
        Const csPROCNAME As String = "VTMF_PruefeEinstFlg(Boolean,Boolean)"
        ' Reads and consumes change bit 64 on BS1felds(1..fseite). If any entry has the bit set,
        ' exactly one output becomes True; if none has it, both stay False. Afterwards the bit is
        ' cleared on every entry, so a second call without new changes returns both False.
        Dim liOldFehlerzeile As Integer = Public50.csFehlerzeile
        Public50.csFehlerzeile = 6093110
        '
        Dim liIx1 As Short
        '
        pbEinstFlgBerechnung = False
        pbEinstRahmenBerechnung = False
        '
        For liIx1 = 1 To BS1fz.fseite
            If (BS1felds(liIx1).iChange And 64) > 0 Then
                ' None of these conditions depends on the entry found, so the first flagged entry
                ' decides. pbEinstRahmenBerechnung is chosen when BSz.iSprTeinl is positive, the
                ' material test holds, tw or ts exceeds 2, or bit 2 of the merkmal character code
                ' is set; otherwise pbEinstFlgBerechnung is chosen.
                If BSz.iSprTeinl > 0 OrElse _
                      CSaftmerk.material.IsAluminumOrPlasticsOrWoodAluminiumOrAluPlus OrElse _
                      CSaftmerk.tw > 2 OrElse _
                      CSaftmerk.ts > 2 OrElse _
                      (Asc_C(CSaftmerk.merkmal) And 2) = 2 Then
                    pbEinstRahmenBerechnung = True
                Else
                    pbEinstFlgBerechnung = True
                End If
                Exit For
            End If
        Next
        '
        For liIx1 = 1 To BS1fz.fseite
            ' -1 - 64 is the bitwise complement of 64, so the And clears only that bit and keeps
            ' all the others.
            If (BS1felds(liIx1).iChange And 64) > 0 Then BS1felds(liIx1).iChange = BS1felds(liIx1).iChange And (-1 - 64)
        Next
        '
        Public50.csFehlerzeile = liOldFehlerzeile
    End Sub
    '
    Public Sub VTMF_KorrekturEinstFlg(ByVal piIdx As Short, _
                                      ByVal piWas As Short)
        '---------------------------------------------------------------------------------------
        ' Prozedur : VTMF_KorrekturEinstFlg
        ' DateTime : 20.02.2014
        '---------------------------------------------------------------------------------------
        Const csPROCNAME As String = "VTMF_KorrekturEinstFlg(Short,Short)"
        ' Compares the correction value of BS1felds(piIdx) with the change record found for it.
        ' When they differ, it writes the new value into the record and sets change bit 64, which
        ' VTMF_PruefeEinstFlg reads. piWas = 1 works on eKorrEinstBes; any other value works on
        ' eKorrEinstStd.
        Dim liOldFehlerzeile As Integer = Public50.csFehlerzeile
        Public50.csFehlerzeile = 6093112
        '
        Dim liFlg As Integer
        Dim liSnr As Short
        Dim lbCh As Boolean
        Dim lsAn As String = String.Empty
        Dim lsEn As String = String.Empty
        Dim lsNew As New Datenausbldupdate
        Dim lsOld As New Datenausbldupdate
        '
        liFlg = 32768 * piWas
        '
        If BSurfelds(BS1felds(piIdx).snr).snr > 0 Then
            If BSurfelds(BS1felds(piIdx).snr).snr > 1000 Then
                liSnr = BSurfelds(BS1felds(piIdx).snr).snr
            Else
                liSnr = BS1bld(BSurfelds(BS1felds(piIdx).snr).snr).snr
            End If
        Else
            liSnr = 0
        End If
        '
        lsAn = BS1felds(piIdx).anfecke
        lsEn = BS1felds(piIdx).endecke
        '
        Call erfz06.Rahmenaenderungensuchen(lsOld, 7, liFlg, -1, "F", liSnr, lsAn, lsEn, 0, BS1fz.feldsupd, BS1feldsupd, False, False)
        If piWas = 1 Then
            If BS1felds(piIdx).eKorrEinstBes <> lsOld.eKorrEinstBes Then
                lbCh = True
                lsOld.eKorrEinstBes = BS1felds(piIdx).eKorrEinstBes
            End If
        Else
            If BS1felds(piIdx).eKorrEinstStd <> lsOld.eKorrEinstStd Then
                lbCh = True
                lsOld.eKorrEinstStd = BS1felds(piIdx).eKorrEinstStd
            End If
        End If
        '
        If lbCh Then
            ' lbCh starts False, so nothing is flagged or written when the values already match.
            BS1felds(piIdx).iChange = BS1felds(piIdx).iChange Or 64
            Call erfz06.Rahmenaenderungupdate(lsNew, lsOld, 7, liFlg, "F", liSnr, lsAn, lsEn, BS1fz.feldsupd, BS1feldsupd, 0)
        End If
        '
        Public50.csFehlerzeile = liOldFehlerzeile
    End Sub
    '
    Public Sub VTMF_AngleichenReduzierteFluegel()
        '---------------------------------------------------------------------------------------
        ' Prozedur : VTMF_AngleichenReduzierteFluegel
        ' DateTime : 20.02.2014
        '---------------------------------------------------------------------------------------
        Const csPROCNAME As String = "VTMF_AngleichenReduzierteFluegel()"
        ' For each BS1felds entry whose kz character code has bit 4 clear, finds the first
        ' BSredFlg entry with the same iZwNr and the same start and end corner codes. It then sets
        ' eKorrEinstStd from the table reached through the entry's stdptr, and entries without a
        ' match keep their value. erf262.MBFL_aussen_Flucht(2) runs once after all entries.
        Dim liOldFehlerzeile As Integer = Public50.csFehlerzeile
        Public50.csFehlerzeile = 6093114
        '
        Dim liIx1 As Short
        Dim liIx2 As Short
        Dim liIzwNr As Short
        Dim lyAnf As Byte
        Dim lyEnd As Byte
        '
        For liIx1 = 1 To BS1fz.fseite
            If (Asc_C(BS1felds(liIx1).kz) And 4) = 0 Then
                ' The number is resolved as in VTMF_KorrekturEinstFlg, except that there is no
                ' test for a positive snr.
                If BSurfelds(BS1felds(liIx1).snr).snr > 1000 Then
                    liIzwNr = BSurfelds(BS1felds(liIx1).snr).snr
                Else
                    liIzwNr = BS1bld(BSurfelds(BS1felds(liIx1).snr).snr).snr
                End If
                '
                lyAnf = Asc_C(BS1felds(liIx1).anfecke)
                lyEnd = Asc_C(BS1felds(liIx1).endecke)
                '
                For liIx2 = 1 To BSz.iRedFlg
                    If BSredFlg(liIx2).iZwNr = liIzwNr Then
                        If BSredFlg(liIx2).yAnfEcke = lyAnf Then
                            If BSredFlg(liIx2).yEndEcke = lyEnd Then
                                ' stdptr selects an SSKhpv entry, whose iPtrHP selects an SSKhp
                                ' entry, whose iPtrFalzKz(2) selects an SSKhpfakz entry. The
                                ' matched BSredFlg entry's iIdx then picks the eFaKorr element.
                                BS1felds(liIx1).eKorrEinstStd = SSKhpfakz(SSKhp(SSKhpv(BS1felds(liIx1).stdptr).iPtrHP).iPtrFalzKz(2)).eFaKorr(BSredFlg(liIx2).iIdx)
                                Exit For
                            End If
                        End If
                    End If
                Next
            End If
        Next
        '
        Call erf262.MBFL_aussen_Flucht(2)
        '
        Public50.csFehlerzeile = liOldFehlerzeile
    End Sub
    '
    Public Sub VTMF_KorrekturenEntfernen(ByVal piWas As Short)
        '---------------------------------------------------------------------------------------
        ' Prozedur : VTMF_KorrekturenEntfernen
        ' DateTime : 20.02.2014
        '---------------------------------------------------------------------------------------
        Const csPROCNAME As String = "VTMF_KorrekturenEntfernen(Short)"
        ' Clears the correction on every BS1feldsupd record of type "F" and leaves other types
        ' untouched. piWas = 1 clears bit 512 and eKorrEinstBes; any other value clears bit 1024
        ' and eKorrEinstStd. This is the same piWas pairing that VTMF_KorrekturEinstFlg uses.
        Dim liOldFehlerzeile As Integer = Public50.csFehlerzeile
        Public50.csFehlerzeile = 6093116
        '
        Dim liIx1 As Short
        '
        If piWas = 1 Then
            For liIx1 = 1 To BS1fz.feldsupd
                If BS1feldsupd(liIx1).typ = "F" Then
                    BS1feldsupd(liIx1).iChange = BS1feldsupd(liIx1).iChange And (-1 - 512)
                    BS1feldsupd(liIx1).eKorrEinstBes = 0.0!
                End If
            Next
        Else
            For liIx1 = 1 To BS1fz.feldsupd
                If BS1feldsupd(liIx1).typ = "F" Then
                    BS1feldsupd(liIx1).iChange = BS1feldsupd(liIx1).iChange And (-1 - 1024)
                    BS1feldsupd(liIx1).eKorrEinstStd = 0.0!
                End If
            Next
        End If
        '
        Public50.csFehlerzeile = liOldFehlerzeile
    End Sub
#End Region

End Module
