' Collects, for one field, the profile elements that can take a handle and sorts them into four
' lists (U, O, R, L) of Griffhilfseite entries, each holding an element index and a pair of
' extents eLU/eRO. It walks the ring of elements in BS1felds from the field's first element,
' following Nachfolgerflg and classifying each element by its kurs code. Extents come either from
' the outer contour or from the hardware rebate (beschax/beschay plus the successor's value), and
' arc elements of typ "i" add extents derived from the arc centre and radius in BSbogen. Each list
' is then sorted ascending by eLU, and the one matching MBBS_GriffLage goes to
' SKO_Griffsitz_Daten_OU or SKO_Griffsitz_Daten_LR. GRZ_feld runs before the walk because the
' bounding point pPunkt it is given is read by kurs "9" and passed on to both routines.
Imports Microsoft.VisualBasic
Imports System.Math
Imports Telbetra.Framework
Imports Telbetra.Framework.Services.FileSystem
Imports Telbetra.Construction.IO
Imports Telbetra.Construction.Preisdaten
Imports Telbetra.Construction.DBAbfragen
Imports Telbetra.Construction.Definitions
Imports Telbetra.Construction.UserMessages
Imports Telbetra.Construction.Utility
Imports Telbetra.Construction.Types
Imports Telbetra.Construction.GraphicsProvider
Partial Module erf166
#Region "Vereinigung Kunde 05.10.2004 von erfz01.vb"
    ''' <summary>
    ''' Outputs are the ByRef arguments ptRecht1, ptRecht2 and peGriffsitz, set here or by the
    ''' called routine; if the field has no element pointer (bptr = 0), the sub returns at once and
    ''' leaves peGriffsitz and both rectangles as the caller passed them.
    ''' </summary>
    Public Sub SKO_Griffsitz_Daten(ByRef pbFluegelAussenSichtbar As Boolean, ByRef piFeldNr As Short, ByRef ptRecht1 As echtkoord, ByRef ptRecht2 As echtkoord, ByRef peGriffsitz As Single, Optional ByRef pbNurGriffsitz As Boolean = False, Optional ByRef pbBezugBeschlagsfalz As Boolean = False)
        '-----------------------------------------------------------------------------------------------
        '! Bezeichnung : Bestimmung der Griffseiten unter Beachtung der Griffhöhe
        '               (Griffseiten lassen sich bei Griffhöhe Null / <>Null unterscheiden, da sie sich aufgrund von
        '               Stulpleisten etc. nicht direkt feststellen lassen)
        '               und  der Lage der Griffhöhe
        '               Bezugspunkt Beschlagsfalz (nicht wie bisher Außenkante) beim Griffsitz
        '               bei den Griffhilfsseiten  ptr3, ptr4, ptr6
        '               Als neue Griffhilfsseiten ausser ptr3, ptr4, ptr6 -> ptr5 und ptr7
        '!
        '! Aufrufe     : = Telbetra.Construction.SKO_Griffsitz_Daten_OU   in erfz01.vb
        '!            : = Telbetra.Construction.SKO_Griffsitz_Daten_LR   in erfz01.vb
        '!
        '------------------------------------------------------------------------------------------------
        Dim csProzedur As Integer = csFehlerzeile
        ' The previous csFehlerzeile is kept in csProzedur and restored at LEAVE_HERE, so both the
        ' early exit and the normal end hand the caller's value back.
        csFehlerzeile = 6049012
        Dim ii As Short
        Dim k As Short
        Dim nFnr1 As Short
        Dim nFnr3 As Short
        Dim nFnr0 As Short
        Dim nFnr9 As Short
        Dim me0 As Boolean
        Dim mitgr As Boolean
        Dim np As Short
        Dim nPtr1 As Short
        Dim icase As Short
        Dim nKz1 As Short
        Dim eGriffsitz As Single
        Dim sGriffLage As String = String.Empty
        Dim pPunkt As echtkoord = New echtkoord
        ' Each list starts with bounds 0 to 1 and is grown with ReDim Preserve to its counter;
        ' entries are written from index 1 upward, so index 0 is never filled and the sort loops
        ' also start at 1.
        Dim GrhilfsseitenL(1) As Griffhilfseite
        Utility.Initialize(GrhilfsseitenL)
        Dim GrhilfsseitenO(1) As Griffhilfseite
        Utility.Initialize(GrhilfsseitenO)
        Dim GrhilfsseitenR(1) As Griffhilfseite
        Utility.Initialize(GrhilfsseitenR)
        Dim GrhilfsseitenU(1) As Griffhilfseite
        Utility.Initialize(GrhilfsseitenU)

        ' nFnr1, nFnr3, nFnr9 and nFnr0 count the entries in the U, O, R and L lists; a count of 0
        ' or 1 skips sorting for that list.
        nFnr1 = 0 : nFnr3 = 0 : nFnr0 = 0 : nFnr9 = 0
        If BSfeldupd(piFeldNr).bptr = 0 Then GoTo LEAVE_HERE 'Kein Element Balkon vorhanden
        ' me0 is True when either of the two low bits of the character code of hz is set; with
        ' yGriffSichtbar = 1 and matching iStulpfolge bits it suppresses kurs 1, 3, 5 and 7
        ' entries below.
        me0 = ((Asc_C(BSfeldueb(piFeldNr).hz) And &H3) > 0)  ' 'Memoryfeld
        ii = BSfeldueb(piFeldNr).iStulpfolge
        eGriffsitz = BSfeldupd(piFeldNr).eGriffsitz
        ' sGriffLage picks, after collection, which single list is used: "1" uses O, "2" uses L,
        ' "3" uses U, "4" uses R; any other value calls neither routine.
        sGriffLage = MBBS_GriffLage(piFeldNr)
        nPtr1 = BSfeldueb(piFeldNr).fptr(1)   ' //liefert Erstes Feld Element 1 das Feld 1 ( bei Balkon gibts nur 2 Felder 1+3 )
        ' The rebate flag sets both the GRZ_feld mode ("B" versus "A") and the mask icase (&H84
        ' versus &H4); the same mask is used for every Nachfolgerflg call and for the start test
        ' below, so both modes walk the ring consistently.
        If pbBezugBeschlagsfalz Then
            GRZ_feld(BSfeldueb(piFeldNr).fptr(1), pPunkt, BS1felds, "B", " ", 0, 0, 0, False)  ''Ü Bezugskante den Beschlagsfalz
            icase = &H84
        Else
            GRZ_feld(BSfeldueb(piFeldNr).fptr(1), pPunkt, BS1felds, "A", " ", 0, 0, 0, False)  ''Ü Bezugskante den Rahmen
            icase = &H4
        End If
        k = nPtr1

        ' If the first element carries any of the icase bits, the walk starts at its successor
        ' instead, and nPtr1 is moved with it because nPtr1 is also the stop marker of the loop.
        If (Asc_C(BS1felds(k).kz) And icase) > 0 Then
            k = Nachfolgerflg(k, icase, BS1felds, False)
            nPtr1 = k
        End If

' Loop head: each pass classifies element k, then advances to its successor; the loop ends when
' the successor equals nPtr1 again, so each element of the ring is visited once.
nf:
        ' The successor index is only needed for rebate extents, where an entry runs from this
        ' element's rebate coordinate to the next element's; in outer-edge mode nKz1 is never
        ' read.
        If pbBezugBeschlagsfalz Then
            nKz1 = Nachfolgerflg(k, icase, BS1felds, False) 'Nachfolger
        End If
        Select Case BS1felds(k).kurs
            Case "1"
                mitgr = True
                ' Mask &HA tests bits 1 and 3 of iStulpfolge. With all three conditions true, this
                ' element is left out of every list, including the extra arc entries.
                If me0 AndAlso ((ii And &HA) > 0) AndAlso BSfeldupd(piFeldNr).yGriffSichtbar = 1 Then
                    mitgr = False
                End If
                If mitgr Then
                    nFnr1 = nFnr1 + 1
                    ' Each new entry grows the list by one slot and is then addressed by the new
                    ' count, so the counters always equal the highest filled index.
                    ReDim Preserve GrhilfsseitenU(nFnr1)
                    Utility.Initialize(GrhilfsseitenU)
                    GrhilfsseitenU(nFnr1).iIdx = k
                    If pbBezugBeschlagsfalz Then
                        ' For kurs "1", eLU/eRO are y values: with a rebate they run from this
                        ' element's beschay to the successor's beschay, otherwise from aussen.ay
                        ' to aussen.ey.
                        GrhilfsseitenU(nFnr1).eLU = BS1felds(k).beschay
                        GrhilfsseitenU(nFnr1).eRO = BS1felds(nKz1).beschay
                    Else
                        GrhilfsseitenU(nFnr1).eLU = BS1felds(k).aussen.ay
                        GrhilfsseitenU(nFnr1).eRO = BS1felds(k).aussen.ey
                    End If
                    ' Elements of typ "i" are arcs (their ptr indexes BSbogen); a kurs "1" arc
                    ' also yields x-extents for the O and L lists, starting at the arc's leftmost
                    ' point mpx - radius.
                    If BS1felds(k).typ = "i" Then
                        nFnr3 = nFnr3 + 1
                        ReDim Preserve GrhilfsseitenO(nFnr3)
                        Utility.Initialize(GrhilfsseitenO)
                        GrhilfsseitenO(nFnr3).iIdx = k
                        If pbBezugBeschlagsfalz Then
                            ' With a rebate, the arc start is moved inward by eAbzBes; for example
                            ' mpx = 500, radius = 300, eAbzBes = 20 gives eLU = 500 - 300 + 20 =
                            ' 220, against 200 on the outer edge.
                            GrhilfsseitenO(nFnr3).eLU = BSbogen(BS1felds(k).ptr).mpx - BSbogen(BS1felds(k).ptr).radius + BS1felds(k).eAbzBes  '           (K) 1
                            GrhilfsseitenO(nFnr3).eRO = BS1felds(nKz1).beschax
                        Else
                            GrhilfsseitenO(nFnr3).eLU = BSbogen(BS1felds(k).ptr).mpx - BSbogen(BS1felds(k).ptr).radius  '           (K) 1
                            GrhilfsseitenO(nFnr3).eRO = BS1felds(k).aussen.ex
                        End If
                        nFnr0 = nFnr0 + 1
                        ReDim Preserve GrhilfsseitenL(nFnr0)
                        Utility.Initialize(GrhilfsseitenL)
                        GrhilfsseitenL(nFnr0).iIdx = k
                        If pbBezugBeschlagsfalz Then
                            GrhilfsseitenL(nFnr0).eLU = BSbogen(BS1felds(k).ptr).mpx - BSbogen(BS1felds(k).ptr).radius + BS1felds(k).eAbzBes  '           (K) 1
                            GrhilfsseitenL(nFnr0).eRO = BS1felds(nKz1).beschax
                        Else
                            GrhilfsseitenL(nFnr0).eLU = BSbogen(BS1felds(k).ptr).mpx - BSbogen(BS1felds(k).ptr).radius   '           (K) 1
                            GrhilfsseitenL(nFnr0).eRO = BS1felds(k).aussen.ex
                        End If
                    End If
                End If
            ' kurs "2" is never suppressed; it adds one y-extent entry to U and one x-extent entry
            ' to O for the same element.
            Case "2"
                nFnr1 = nFnr1 + 1
                ReDim Preserve GrhilfsseitenU(nFnr1)
                Utility.Initialize(GrhilfsseitenU)
                GrhilfsseitenU(nFnr1).iIdx = k
                If pbBezugBeschlagsfalz Then
                    GrhilfsseitenU(nFnr1).eLU = BS1felds(k).beschay
                    GrhilfsseitenU(nFnr1).eRO = BS1felds(nKz1).beschay
                Else
                    GrhilfsseitenU(nFnr1).eLU = BS1felds(k).aussen.ay
                    GrhilfsseitenU(nFnr1).eRO = BS1felds(k).aussen.ey
                End If
                nFnr3 = nFnr3 + 1
                ReDim Preserve GrhilfsseitenO(nFnr3)
                Utility.Initialize(GrhilfsseitenO)
                GrhilfsseitenO(nFnr3).iIdx = k
                If pbBezugBeschlagsfalz Then
                    GrhilfsseitenO(nFnr3).eLU = BS1felds(k).beschax
                    GrhilfsseitenO(nFnr3).eRO = BS1felds(nKz1).beschax
                Else
                    GrhilfsseitenO(nFnr3).eLU = BS1felds(k).aussen.ax
                    GrhilfsseitenO(nFnr3).eRO = BS1felds(k).aussen.ex
                End If
            Case "3"
                mitgr = True

                ' Same suppression test as kurs "1" (bits 1 and 3); if mitgr stays True the
                ' element goes to O and, for an arc, also to U and R.
                If me0 AndAlso ((ii And &HA) > 0) AndAlso BSfeldupd(piFeldNr).yGriffSichtbar = 1 Then
                    mitgr = False
                End If
                If mitgr Then
                    nFnr3 = nFnr3 + 1
                    ReDim Preserve GrhilfsseitenO(nFnr3)
                    Utility.Initialize(GrhilfsseitenO)
                    GrhilfsseitenO(nFnr3).iIdx = k
                    If pbBezugBeschlagsfalz Then
                        GrhilfsseitenO(nFnr3).eLU = BS1felds(k).beschax
                        GrhilfsseitenO(nFnr3).eRO = BS1felds(nKz1).beschax
                    Else
                        GrhilfsseitenO(nFnr3).eLU = BS1felds(k).aussen.ax
                        GrhilfsseitenO(nFnr3).eRO = BS1felds(k).aussen.ex
                    End If
                    If BS1felds(k).typ = "i" Then
                        nFnr1 = nFnr1 + 1
                        ReDim Preserve GrhilfsseitenU(nFnr1)
                        Utility.Initialize(GrhilfsseitenU)
                        GrhilfsseitenU(nFnr1).iIdx = k
                        If pbBezugBeschlagsfalz Then
                            GrhilfsseitenU(nFnr1).eLU = BS1felds(k).beschay
                            ' Here the arc end is its topmost point mpy + radius, reduced by
                            ' eAbzBes in rebate mode; e.g. mpy = 400, radius = 250, eAbzBes = 20
                            ' gives eRO = 630.
                            GrhilfsseitenU(nFnr1).eRO = BSbogen(BS1felds(k).ptr).mpy + BSbogen(BS1felds(k).ptr).radius - BS1felds(k).eAbzBes
                        Else
                            GrhilfsseitenU(nFnr1).eLU = BS1felds(k).aussen.ay
                            GrhilfsseitenU(nFnr1).eRO = BSbogen(BS1felds(k).ptr).mpy + BSbogen(BS1felds(k).ptr).radius
                        End If
                        nFnr9 = nFnr9 + 1
                        ReDim Preserve GrhilfsseitenR(nFnr9)
                        Utility.Initialize(GrhilfsseitenR)
                        GrhilfsseitenR(nFnr9).iIdx = k
                        If pbBezugBeschlagsfalz Then
                            GrhilfsseitenR(nFnr9).eLU = BS1felds(k).beschay
                            GrhilfsseitenR(nFnr9).eRO = BSbogen(BS1felds(k).ptr).mpy + BSbogen(BS1felds(k).ptr).radius - BS1felds(k).eAbzBes
                        Else
                            GrhilfsseitenR(nFnr9).eLU = BS1felds(k).aussen.ay
                            GrhilfsseitenR(nFnr9).eRO = BSbogen(BS1felds(k).ptr).mpy + BSbogen(BS1felds(k).ptr).radius
                        End If
                    End If
                End If
            ' kurs "4" adds to O and R; the R entry has its extents in reverse order compared with
            ' U and O entries.
            Case "4"
                nFnr3 = nFnr3 + 1
                ReDim Preserve GrhilfsseitenO(nFnr3)
                Utility.Initialize(GrhilfsseitenO)
                GrhilfsseitenO(nFnr3).iIdx = k
                If pbBezugBeschlagsfalz Then
                    GrhilfsseitenO(nFnr3).eLU = BS1felds(k).beschax
                    GrhilfsseitenO(nFnr3).eRO = BS1felds(nKz1).beschax
                Else
                    GrhilfsseitenO(nFnr3).eLU = BS1felds(k).aussen.ax
                    GrhilfsseitenO(nFnr3).eRO = BS1felds(k).aussen.ex
                End If

                nFnr9 = nFnr9 + 1
                ReDim Preserve GrhilfsseitenR(nFnr9)
                Utility.Initialize(GrhilfsseitenR)
                GrhilfsseitenR(nFnr9).iIdx = k
                If pbBezugBeschlagsfalz Then
                    ' In rebate mode the R entry runs from the successor's beschay to this
                    ' element's, the reverse of the U entries.
                    GrhilfsseitenR(nFnr9).eLU = BS1felds(nKz1).beschay
                    GrhilfsseitenR(nFnr9).eRO = BS1felds(k).beschay
                Else
                    ' Outer-edge R entries store ey as eLU and ay as eRO; an element with ay = 100
                    ' and ey = 900 gives eLU = 900, eRO = 100, and the later sort uses that 900.
                    GrhilfsseitenR(nFnr9).eLU = BS1felds(k).aussen.ey
                    GrhilfsseitenR(nFnr9).eRO = BS1felds(k).aussen.ay
                End If
            Case "5"
                mitgr = True
                ' kurs "5" and "7" use mask &H6 (bits 1 and 2) instead of &HA, so a different set
                ' of iStulpfolge bits suppresses these elements.
                If me0 AndAlso ((ii And &H6) > 0) AndAlso BSfeldupd(piFeldNr).yGriffSichtbar = 1 Then
                    mitgr = False
                End If
                If mitgr Then
                    nFnr9 = nFnr9 + 1
                    ReDim Preserve GrhilfsseitenR(nFnr9)
                    Utility.Initialize(GrhilfsseitenR)
                    GrhilfsseitenR(nFnr9).iIdx = k
                    If pbBezugBeschlagsfalz Then
                        GrhilfsseitenR(nFnr9).eLU = BS1felds(nKz1).beschay
                        GrhilfsseitenR(nFnr9).eRO = BS1felds(k).beschay
                    Else
                        GrhilfsseitenR(nFnr9).eLU = BS1felds(k).aussen.ey
                        GrhilfsseitenR(nFnr9).eRO = BS1felds(k).aussen.ay
                    End If
                    If BS1felds(k).typ = "i" Then
                        nFnr3 = nFnr3 + 1
                        ReDim Preserve GrhilfsseitenO(nFnr3)
                        Utility.Initialize(GrhilfsseitenO)
                        GrhilfsseitenO(nFnr3).iIdx = k
                        If pbBezugBeschlagsfalz Then
                            GrhilfsseitenO(nFnr3).eLU = BS1felds(k).beschax
                            ' For a kurs "5" arc the O and L entries end at the rightmost arc
                            ' point mpx + radius, reduced by eAbzBes in rebate mode.
                            GrhilfsseitenO(nFnr3).eRO = BSbogen(BS1felds(k).ptr).mpx + BSbogen(BS1felds(k).ptr).radius - BS1felds(k).eAbzBes
                        Else
                            GrhilfsseitenO(nFnr3).eLU = BS1felds(k).aussen.ax
                            GrhilfsseitenO(nFnr3).eRO = BSbogen(BS1felds(k).ptr).mpx + BSbogen(BS1felds(k).ptr).radius
                        End If
                        nFnr0 = nFnr0 + 1
                        ReDim Preserve GrhilfsseitenL(nFnr0)
                        Utility.Initialize(GrhilfsseitenL)
                        GrhilfsseitenL(nFnr0).iIdx = k
                        If pbBezugBeschlagsfalz Then
                            GrhilfsseitenL(nFnr0).eLU = BS1felds(k).beschax
                            GrhilfsseitenL(nFnr0).eRO = BSbogen(BS1felds(k).ptr).mpx + BSbogen(BS1felds(k).ptr).radius - BS1felds(k).eAbzBes
                        Else
                            GrhilfsseitenL(nFnr0).eLU = BS1felds(k).aussen.ax
                            GrhilfsseitenL(nFnr0).eRO = BSbogen(BS1felds(k).ptr).mpx + BSbogen(BS1felds(k).ptr).radius
                        End If
                    End If
                End If
            ' kurs "6" is never suppressed; it adds to R and L, both with reversed extents (ey→ay
            ' and ex→ax, or successor→this element with a rebate).
            Case "6"
                nFnr9 = nFnr9 + 1
                ReDim Preserve GrhilfsseitenR(nFnr9)
                Utility.Initialize(GrhilfsseitenR)
                GrhilfsseitenR(nFnr9).iIdx = k
                If pbBezugBeschlagsfalz Then
                    GrhilfsseitenR(nFnr9).eLU = BS1felds(nKz1).beschay
                    GrhilfsseitenR(nFnr9).eRO = BS1felds(k).beschay
                Else
                    GrhilfsseitenR(nFnr9).eLU = BS1felds(k).aussen.ey
                    GrhilfsseitenR(nFnr9).eRO = BS1felds(k).aussen.ay
                End If
                nFnr0 = nFnr0 + 1
                ReDim Preserve GrhilfsseitenL(nFnr0)
                Utility.Initialize(GrhilfsseitenL)
                GrhilfsseitenL(nFnr0).iIdx = k
                If pbBezugBeschlagsfalz Then
                    GrhilfsseitenL(nFnr0).eLU = BS1felds(nKz1).beschax
                    GrhilfsseitenL(nFnr0).eRO = BS1felds(k).beschax
                Else
                    GrhilfsseitenL(nFnr0).eLU = BS1felds(k).aussen.ex
                    GrhilfsseitenL(nFnr0).eRO = BS1felds(k).aussen.ax
                End If
            ' kurs "7" adds a reversed x-extent entry to L and, for an arc, y-extent entries to U
            ' and R starting at the arc's lowest point mpy - radius.
            Case "7"
                mitgr = True
                If me0 AndAlso ((ii And &H6) > 0) AndAlso BSfeldupd(piFeldNr).yGriffSichtbar = 1 Then
                    mitgr = False
                End If
                If mitgr Then
                    nFnr0 = nFnr0 + 1
                    ReDim Preserve GrhilfsseitenL(nFnr0)
                    Utility.Initialize(GrhilfsseitenL)
                    GrhilfsseitenL(nFnr0).iIdx = k
                    If pbBezugBeschlagsfalz Then
                        GrhilfsseitenL(nFnr0).eLU = BS1felds(nKz1).beschax
                        GrhilfsseitenL(nFnr0).eRO = BS1felds(k).beschax
                    Else
                        GrhilfsseitenL(nFnr0).eLU = BS1felds(k).aussen.ex
                        GrhilfsseitenL(nFnr0).eRO = BS1felds(k).aussen.ax
                    End If
                    If BS1felds(k).typ = "i" Then
                        nFnr1 = nFnr1 + 1
                        ReDim Preserve GrhilfsseitenU(nFnr1)
                        Utility.Initialize(GrhilfsseitenU)
                        GrhilfsseitenU(nFnr1).iIdx = k
                        If pbBezugBeschlagsfalz Then
                            ' As in kurs "1", eAbzBes is added to the start of the arc in rebate
                            ' mode, moving it inward; mpy = 400, radius = 250, eAbzBes = 20 gives
                            ' eLU = 170.
                            GrhilfsseitenU(nFnr1).eLU = BSbogen(BS1felds(k).ptr).mpy - BSbogen(BS1felds(k).ptr).radius + BS1felds(k).eAbzBes
                            GrhilfsseitenU(nFnr1).eRO = BS1felds(nKz1).beschay
                        Else
                            GrhilfsseitenU(nFnr1).eLU = BSbogen(BS1felds(k).ptr).mpy - BSbogen(BS1felds(k).ptr).radius
                            GrhilfsseitenU(nFnr1).eRO = BS1felds(k).aussen.ey
                        End If
                        nFnr9 = nFnr9 + 1
                        ReDim Preserve GrhilfsseitenR(nFnr9)
                        Utility.Initialize(GrhilfsseitenR)
                        GrhilfsseitenR(nFnr9).iIdx = k
                        If pbBezugBeschlagsfalz Then
                            GrhilfsseitenR(nFnr9).eLU = BSbogen(BS1felds(k).ptr).mpy - BSbogen(BS1felds(k).ptr).radius + BS1felds(k).eAbzBes
                            GrhilfsseitenR(nFnr9).eRO = BS1felds(nKz1).beschay
                        Else
                            GrhilfsseitenR(nFnr9).eLU = BSbogen(BS1felds(k).ptr).mpy - BSbogen(BS1felds(k).ptr).radius
                            GrhilfsseitenR(nFnr9).eRO = BS1felds(k).aussen.ey
                        End If
                    End If
                End If
            ' kurs "0" is never suppressed; it adds a reversed x-extent entry to L and a forward
            ' y-extent entry to U.
            Case "0"
                nFnr0 = nFnr0 + 1
                ReDim Preserve GrhilfsseitenL(nFnr0)
                Utility.Initialize(GrhilfsseitenL)
                GrhilfsseitenL(nFnr0).iIdx = k
                If pbBezugBeschlagsfalz Then
                    GrhilfsseitenL(nFnr0).eLU = BS1felds(nKz1).beschax
                    GrhilfsseitenL(nFnr0).eRO = BS1felds(k).beschax
                Else
                    GrhilfsseitenL(nFnr0).eLU = BS1felds(k).aussen.ex
                    GrhilfsseitenL(nFnr0).eRO = BS1felds(k).aussen.ax
                End If
                nFnr1 = nFnr1 + 1
                ReDim Preserve GrhilfsseitenU(nFnr1)
                Utility.Initialize(GrhilfsseitenU)
                GrhilfsseitenU(nFnr1).iIdx = k
                If pbBezugBeschlagsfalz Then
                    GrhilfsseitenU(nFnr1).eLU = BS1felds(k).beschay
                    GrhilfsseitenU(nFnr1).eRO = BS1felds(nKz1).beschay
                Else
                    GrhilfsseitenU(nFnr1).eLU = BS1felds(k).aussen.ay
                    GrhilfsseitenU(nFnr1).eRO = BS1felds(k).aussen.ey
                End If
            ' kurs "9" adds one entry to each of the four lists, using the bounding values of
            ' pPunkt rather than this element's data, and makes no rebate/outer-edge distinction
            ' here; that choice was already made in the GRZ_feld call.
            Case "9"
                nFnr1 = nFnr1 + 1
                ReDim Preserve GrhilfsseitenU(nFnr1)
                Utility.Initialize(GrhilfsseitenU)
                GrhilfsseitenU(nFnr1).iIdx = k
                GrhilfsseitenU(nFnr1).eLU = pPunkt.ay
                GrhilfsseitenU(nFnr1).eRO = pPunkt.ey

                nFnr3 = nFnr3 + 1
                ReDim Preserve GrhilfsseitenO(nFnr3)
                Utility.Initialize(GrhilfsseitenO)
                GrhilfsseitenO(nFnr3).iIdx = k
                GrhilfsseitenO(nFnr3).eLU = pPunkt.ax
                GrhilfsseitenO(nFnr3).eRO = pPunkt.ex

                nFnr9 = nFnr9 + 1
                ReDim Preserve GrhilfsseitenR(nFnr9)
                Utility.Initialize(GrhilfsseitenR)
                GrhilfsseitenR(nFnr9).iIdx = k
                GrhilfsseitenR(nFnr9).eLU = pPunkt.ay
                GrhilfsseitenR(nFnr9).eRO = pPunkt.ey

                nFnr0 = nFnr0 + 1
                ReDim Preserve GrhilfsseitenL(nFnr0)
                Utility.Initialize(GrhilfsseitenL)
                GrhilfsseitenL(nFnr0).iIdx = k
                GrhilfsseitenL(nFnr0).eLU = pPunkt.ax
                GrhilfsseitenL(nFnr0).eRO = pPunkt.ex
        End Select
        ' Advance to the successor with the same mask icase; returning to nPtr1 means the whole
        ' ring has been visited.
        k = Nachfolgerflg(k, icase, BS1felds, False)
        If k <> nPtr1 Then GoTo nf

        ' Sortieren
        If nFnr1 > 1 Then
            ' Exchange sort ascending by eLU over indices 1 to nFnr1: for eLU values 700, 200,
            ' 450, pass 1 swaps to 200, 700, 450 and pass 2 swaps to 200, 450, 700. Equal eLU
            ' values are never swapped.
            For np = 1 To (nFnr1 - 1)
                For k = np + 1 To nFnr1
                    If GrhilfsseitenU(k).eLU < GrhilfsseitenU(np).eLU Then
                        Swap(GrhilfsseitenU(np), GrhilfsseitenU(k))
                    End If
                Next
            Next
        End If
        ' Same ascending eLU sort for the O list.
        If nFnr3 > 1 Then
            For np = 1 To (nFnr3 - 1)
                For k = np + 1 To nFnr3
                    If GrhilfsseitenO(k).eLU < GrhilfsseitenO(np).eLU Then
                        Swap(GrhilfsseitenO(np), GrhilfsseitenO(k))
                    End If
                Next
            Next
        End If
        ' Same sort for the R list; reversed R entries are ordered by their larger stored value ey
        ' (or the successor's beschay).
        If nFnr9 > 1 Then
            For np = 1 To (nFnr9 - 1)
                For k = np + 1 To nFnr9
                    If GrhilfsseitenR(k).eLU < GrhilfsseitenR(np).eLU Then
                        Swap(GrhilfsseitenR(np), GrhilfsseitenR(k))
                    End If
                Next
            Next
        End If
        ' Same sort for the L list; reversed L entries are ordered by their ex (or the successor's
        ' beschax).
        If nFnr0 > 1 Then
            For np = 1 To (nFnr0 - 1)
                For k = np + 1 To nFnr0
                    If GrhilfsseitenL(k).eLU < GrhilfsseitenL(np).eLU Then
                        Swap(GrhilfsseitenL(np), GrhilfsseitenL(k))
                    End If
                Next
            Next
        End If

        ' The chosen list is passed with its count, so the called routine reads entries 1 to that
        ' count; O and L go to the _OU routine, U and R to the _LR routine, together with pPunkt,
        ' the handle height and the output rectangles.
        Select Case sGriffLage
            Case "1"
                SKO_Griffsitz_Daten_OU(pPunkt, sGriffLage, pbFluegelAussenSichtbar, eGriffsitz, nFnr3, GrhilfsseitenO, ptRecht1, ptRecht2, pbNurGriffsitz)
            Case "2"
                SKO_Griffsitz_Daten_OU(pPunkt, sGriffLage, pbFluegelAussenSichtbar, eGriffsitz, nFnr0, GrhilfsseitenL, ptRecht1, ptRecht2, pbNurGriffsitz)
            Case "3"
                SKO_Griffsitz_Daten_LR(pPunkt, sGriffLage, pbFluegelAussenSichtbar, eGriffsitz, nFnr1, GrhilfsseitenU, ptRecht1, ptRecht2, pbNurGriffsitz)
            Case "4"
                SKO_Griffsitz_Daten_LR(pPunkt, sGriffLage, pbFluegelAussenSichtbar, eGriffsitz, nFnr9, GrhilfsseitenR, ptRecht1, ptRecht2, pbNurGriffsitz)
        End Select

        ' peGriffsitz gets whatever eGriffsitz holds after the dispatch; when sGriffLage matches
        ' no case, this is the value read from BSfeldupd unchanged.
        peGriffsitz = eGriffsitz

LEAVE_HERE:
        ' Restoring csFehlerzeile here is the only exit path, reached both by the GoTo for a
        ' missing element pointer and by falling through.
        csFehlerzeile = csProzedur
    End Sub
#End Region

End Module
