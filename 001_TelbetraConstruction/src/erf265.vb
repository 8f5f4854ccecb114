' Computes the outer glass contour and the clear-opening (light) contour of each field ring. It
' offsets each edge of a ring by its profile widths and deductions, then intersects neighbouring
' offset edges to get the corner points. MBGL_Ablauf drives the glass pass: per field it calls
' MBGL_Glas or MBGL_GlasBeiFib, which use MBGL_AbzugGlas for the deduction and MBGL_bogenzeiger
' for offset arcs, and then MBGL_GlasKorrektur, which drops edges whose offset corners have
' crossed. MBGL_pruefeobGlasOk then records an error for rings left invalid, and MBGLL_Ablauf with
' MBGLL_Licht does a similar pass for light dimensions on the inner lines. All routines work on
' shared global arrays (BS1felds, BSurfelds, BSfeldueb, BSbogen and others) and report failures
' through ALLG_FEHL_aufnehmen and xiFehlanz. Each routine saves the global csFehlerzeile, sets it
' to its own code and restores it on every exit path.
Imports Telbetra.Construction.Types

Public Module erf265

#Region "Konstante"
    ''' <summary>
    ''' Module number; klModulID is this value times 1000, and each routine adds its own even offset
    ''' to it to form the code it puts into csFehlerzeile.
    ''' </summary>
    Private Const klModul As Short = 6098
    Private Const klModulID As Integer = 6098000
#End Region

#Region "GlasMass"
    ''' <summary>
    ''' Runs the glass pass over the fields listed in piFlgIndex(1..piAnzind); element 0 is never
    ''' read. For each field the first ring (fptr(1)) is offset and then corrected. A field whose kz
    ''' character code exceeds 90 also has its second ring (fptr(2)) processed the same way with
    ''' composite flag 128. Processing stops after any call that leaves xiFehlanz above zero, so
    ''' later fields keep their previous values.
    ''' </summary>
    Public Sub MBGL_Ablauf(ByRef piAnzind As Short, ByRef piFlgIndex() As Short)
        Const klFunk As Integer = klModulID + 2
        Dim lintMerkFehlerzeile As Integer
        lintMerkFehlerzeile = csFehlerzeile       'Fehlerzeile global merken
        csFehlerzeile = klFunk
        '⌐------------------------------------------------------------------┐
        '¦  Die Berechnung der Glasaussenmasse erfolgt einheitlich         ¦
        '¦  innerhalb einer Schleife,wobei 0 bedeutet,dass vorderer Flügel ¦
        '¦  die Hinterabzugskorrektur erfolgen muss.Die oberen 3 Punkte    ¦
        '¦  bei STUFEN oder nichts bei SCHIEBE.                            ¦
        '¦  1 bedeutet,dass hinterer Flügel,bei normalen Flügeln und       ¦
        '¦  STUFEN,die eckigen 4 Punkte des Oberlichtes die Hinterabzugs-  ¦
        '¦  korrektur bekommen.Ansonsten,also 3 Punkte,generell hinterer  ¦
        '¦  Flügel                                                          ¦
        '¦  2 bedeutet,dass lt. Spider ergänzter vorderer Flügel mit       ¦
        '¦  Hinterabzugskorrektur versehen werden muss,anstatt des 1.Füll-¦
        '¦  ungszaehtel1.H oder des oberen hinteren Flügels               ¦
        '¦                                                                ¦
        '¦  Leistungsverzeichnis aufbereiten. Es werden die glasrelevanten ¦
        '¦  Maße berechnet,die für die Darstellung und die Soll-Maß-Anzeige ¦
        '¦  erforderlich sind.                                             ¦
        '⌐------------------------------------------------------------------⌐
        Dim liFNr, liFNrN As Short
        Dim lbHolzAlu As Boolean

        lbHolzAlu = False
        ' Wood and wood-aluminium are both treated as wood for the deduction lookup in
        ' MBGL_AbzugGlas.
        If CSaftmerk.material.IsWoodOrWoodAluminum Then lbHolzAlu = True
        For liFNr = 1 To piAnzind
            liFNrN = piFlgIndex(liFNr)
            ' Bit 64 of hz marks a Fib field; the masked value (64 or 0) is passed as the Boolean
            ' pbFib, so it arrives as True or False.
            If (Asc_C(BSfeldueb(liFNrN).hz) And 64) = 64 Then                           'Fibwerte?
                MBGL_GlasBeiFib(lbHolzAlu, liFNrN, Asc_C(BSfeldueb(liFNrN).hz) And 64, BSfeldueb(liFNrN).anz, BSfeldueb(liFNrN).fptr(1), 0)
            Else
                MBGL_Glas(lbHolzAlu, liFNrN, Asc_C(BSfeldueb(liFNrN).hz) And 64, BSfeldueb(liFNrN).anz, BSfeldueb(liFNrN).fptr(1), 0)
            End If
            ' Checked after each step because the called Subs report intersection failures only by
            ' adding to the global error list.
            If xiFehlanz > 0 Then
                csFehlerzeile = lintMerkFehlerzeile
                Exit Sub
            End If
            ' The correction must follow the offset pass, since it works on the glasax/glasay
            ' corners just written and relies on the &H20 marks the offset pass has cleared.
            MBGL_GlasKorrektur(Asc_C(BSfeldueb(liFNrN).hz) And 64, BSfeldueb(liFNrN).anz, BSfeldueb(liFNrN).fptr(1))
            If xiFehlanz > 0 Then
                csFehlerzeile = lintMerkFehlerzeile
                Exit Sub
            End If
            ' The second ring goes through MBGL_Glas even for Fib fields, with piVerbund 128, so
            ' MBGL_AbzugGlas matches only inserts whose kz bit 128 is set.
            If Asc_C(BSfeldueb(liFNrN).kz) > 90 Then
                MBGL_Glas(lbHolzAlu, liFNrN, Asc_C(BSfeldueb(liFNrN).hz) And 64, BSfeldueb(liFNrN).anz, BSfeldueb(liFNrN).fptr(2), 128)
                If xiFehlanz > 0 Then
                    csFehlerzeile = lintMerkFehlerzeile
                    Exit Sub
                End If
                MBGL_GlasKorrektur(Asc_C(BSfeldueb(liFNrN).hz) And 64, BSfeldueb(liFNrN).anz, BSfeldueb(liFNrN).fptr(2))
                If xiFehlanz > 0 Then
                    csFehlerzeile = lintMerkFehlerzeile
                    Exit Sub
                End If
            End If
        Next liFNr
        csFehlerzeile = lintMerkFehlerzeile
    End Sub

    '''<summary>Funktion zur Ermittlung des Hinterabzuges bei Aussenmaßen</summary>
    '''<remarks>Die ersten drei Parameter beziehen sich auf den aktuellen Flügel,der
    '''in Bearbeitung ist.
    '''pbHolz = True,wenn Holz
    '''pbfib = True,wenn Fib
    '''psFalz = Profil der anliegenden Einlagerung,damit die Falztiefe berücksichtigt
    '''wird.
    '''</remarks>
    Public Function MBGL_AbzugGlas(ByRef pbHolz As Boolean, ByRef pbFib As Boolean, ByRef piFeldNr As Short, ByRef piSeite As Short, ByRef piVerbund As Short, ByRef psFalz As String) As Single
        ' Returns the glazing deduction for one edge (piSeite) of field piFeldNr, minus the
        ' wood-aluminium thickness correction. It writes the profile number of the rebate it used
        ' into psFalz. If the edge carries inserts, the matching insert's rebate decides.
        ' Otherwise the edge's own profile decides, or for plastic Fib edges the Fib or frame the
        ' edge sits on.
        Const klFunk As Integer = klModulID + 4
        Dim lintMerkFehlerzeile As Integer
        lintMerkFehlerzeile = csFehlerzeile       'Fehlerzeile global merken
        '⌐--------------------------------------------------------------------⌐
        csFehlerzeile = klFunk
        Dim liAnlSW As Short
        Dim liAnlZwNr As Short
        Dim liAnlStdptr(2) As Short
        Dim lbLinksOben As Boolean
        Dim lsAnlEb As String = String.Empty
        Dim lsAnlKE As String = String.Empty
        Dim leGlasabz As Single

        Dim liI As Short
        Dim liAnl As Short
        Dim lbReduzEinstand As Boolean

        ' Cleared first, so every path that finds no rebate profile, including all plastic paths,
        ' returns an empty psFalz.
        psFalz = String.Empty
        ' The left/top orientation of the edge selects which side's pointer of a Fib profile is
        ' used further down.
        lbLinksOben = ALLG_LinksOben(BS1felds(piSeite).kurs.ToString, BS1felds(piSeite).aussen, 0, False)

        ' The reduced glass seat applies to plastic only; for wood lbReduzEinstand stays False,
        ' and the wood branches never read it.
        If pbHolz = False Then                                              'Kunststoff RED-Einstand
            ' The composite state is handed on as a Boolean (piVerbund = 128) together with
            ' orientation, field and edge.
            lbReduzEinstand = VTMF_ReduzierterGlasEinstand(VTMF_PruefeRedGlasEinst_Nr(piVerbund = 128, pbFib, lbLinksOben, piFeldNr, piSeite))
        End If


        '## Glaskorrektut für Aluminium / (Holz/Holz-Alu)
        Dim leKorrWert As Single = 0
        ' The correction is subtracted at the end and is zero unless the correction switch is on
        ' and the material is wood-aluminium.
        If CSaftmerk.bAluGlasDickeKorrektur AndAlso CSaftmerk.material.IsWoodAluminum Then
            leKorrWert = MBGL_AbzugEinstandGlasBeiHolzAlu(piFeldNr, pbFib, lbLinksOben, piSeite)
        End If


        leGlasabz = 0
        ' With inserts on the edge, only an insert in the same level, composite state, parent and
        ' corner span as this edge can supply the deduction; with no match leGlasabz stays 0 and
        ' psFalz stays empty.
        If BS1felds(piSeite).anzeinl > 0 Then
            ' Both keys are plain string concatenations, e.g. ebene 1 and rang 2 give "12"; the
            ' insert side builds its key the same way, so the comparisons line up.
            lsAnlEb = BSfeldueb(piFeldNr).ebene.ToString & BSfeldueb(piFeldNr).rang.ToString
            lsAnlKE = BS1felds(piSeite).anfecke.ToString & BS1felds(piSeite).endecke.ToString
            ' Parent numbers above 1000 are used as they are (the Fib branch below takes 1000 off
            ' such values to get a Fib number). Values from 1 to 1000 are resolved through the
            ' frame table, and 0 means no parent.
            If BSurfelds(BS1felds(piSeite).snr).snr > 0 Then
                If BSurfelds(BS1felds(piSeite).snr).snr > 1000 Then
                    liAnlZwNr = BSurfelds(BS1felds(piSeite).snr).snr
                Else
                    liAnlZwNr = BS1bld(BSurfelds(BS1felds(piSeite).snr).snr).snr
                End If
            Else
                liAnlZwNr = 0
            End If
            ' Walks the insert list from the last entry down, so the highest-numbered matching
            ' insert wins; zero entries are empty slots and are passed over.
            For liAnlSW = BS1fz.einlf To 1 Step -1
                If BS1einlf(liAnlSW) > 0 Then
                    ' Only inserts with kz bits 1 and 8 both clear are considered.
                    If (Asc_C(BS1einl(BS1einlf(liAnlSW)).kz) And 9) = 0 Then     'FB
                        If lsAnlEb = BS1einl(BS1einlf(liAnlSW)).ebene.ToString & BS1einl(BS1einlf(liAnlSW)).rang.ToString Then    'Ebene gleich
                            ' Only bit 128 is compared, so piVerbund must be 0 or 128 to match at
                            ' all.
                            If (Asc_C(BS1einl(BS1einlf(liAnlSW)).kz) And 128) = piVerbund Then                                    'Verbund gleich
                                If liAnlZwNr = BS1einl(BS1einlf(liAnlSW)).zwnr And lsAnlKE = BS1einl(BS1einlf(liAnlSW)).anfecke.ToString & BS1einl(BS1einlf(liAnlSW)).endecke.ToString Then
                                    If pbHolz Then
                                        If pbFib Then
                                            ' For wood the rebate value comes from
                                            ' STDH_HoleFalzWert, with the insert index passed as a
                                            ' negative number; the no-insert path below passes the
                                            ' positive edge index instead.
                                            leGlasabz = STDH_HoleFalzWert(1, 2, piFeldNr, False, BS1einl(BS1einlf(liAnlSW)).iStdI, -BS1einlf(liAnlSW), 0, 0, False, 0)
                                            psFalz = SSHbldi(BS1einl(BS1einlf(liAnlSW)).iStdI).profnr.ToString
                                        Else
                                            leGlasabz = STDH_HoleFalzWert(1, 1, piFeldNr, CBool(piVerbund = 128), BS1einl(BS1einlf(liAnlSW)).iStdI, -BS1einlf(liAnlSW), 0, 0, False, 0)
                                            psFalz = SSHflgi(BS1einl(BS1einlf(liAnlSW)).iStdI).profnr.ToString
                                        End If
                                    Else            'Kunststoff
                                        ' For plastic the deduction is read from the first rebate
                                        ' entry of the insert's main profile, reduced or normal
                                        ' according to lbReduzEinstand.
                                        If lbReduzEinstand Then
                                            leGlasabz = SSKhpfakz(SSKhp(SSKhpv(BS1einl(BS1einlf(liAnlSW)).stdptr).iPtrHP).iPtrFalzKz(1)).eVgGlasRed
                                        Else
                                            leGlasabz = SSKhpfakz(SSKhp(SSKhpv(BS1einl(BS1einlf(liAnlSW)).stdptr).iPtrHP).iPtrFalzKz(1)).eVgGlas
                                        End If
                                        Exit For
                                    End If
                                    Exit For
                                End If
                            End If
                        End If
                    End If
                End If
            Next liAnlSW
        Else
            ' No inserts: wood uses the edge's own profile index iStdI and leaves the deduction at
            ' 0 when that index is 0.
            If pbHolz = True Then 'Holz?
                liAnl = BS1felds(piSeite).iStdI
                If liAnl > 0 Then
                    If pbFib = True Then
                        leGlasabz = STDH_HoleFalzWert(1, 2, piFeldNr, False, liAnl, piSeite, 0, 0, False, 0)
                        psFalz = SSHbldi(liAnl).profnr.ToString
                    Else
                        leGlasabz = STDH_HoleFalzWert(1, 1, piFeldNr, CBool(piVerbund = 128), liAnl, piSeite, 0, 0, False, 0)
                        psFalz = SSHflgi(liAnl).profnr.ToString
                    End If
                End If
            Else    'Kunststoff
                ' Plastic Fib edge: the deduction comes from what the edge sits on, a Fib profile
                ' (parent above 1000) or a frame; with no parent it is 0.
                If pbFib = True Then   'Fib?
                    If BSurfelds(BS1felds(piSeite).snr).snr > 0 Then
                        If BSurfelds(BS1felds(piSeite).snr).snr > 1000 Then         'Fib?
                            liI = BSurfelds(BS1felds(piSeite).snr).snr - 1000       'Fibnr
                            liAnl = BS1prs(liI).stdptr
                            ' A Fib pointer above 5000 is split into separate left and right
                            ' system pointers in liAnlStdptr(1) and (2), which are then read with
                            ' rebate index 1. A smaller pointer is used directly, with the rebate
                            ' index taken from the Fib's yIdxFaKz(1) or (2).
                            If liAnl > 5000 Then
                                ALLG_PRS_KUNST_SystemStdPtrLR(liI, BS1z, BS1pfueb, BS1pfteil, liAnlStdptr, 0, 0, 0)
                            End If
                            ' Left/top edges take side 1, all others side 2.
                            If lbLinksOben Then
                                If liAnl > 5000 Then
                                    liAnl = liAnlStdptr(1)
                                    If lbReduzEinstand Then
                                        leGlasabz = SSKhpfakz(SSKhp(SSKhpv(liAnl).iPtrHP).iPtrFalzKz(1)).eVgGlasRed
                                    Else
                                        leGlasabz = SSKhpfakz(SSKhp(SSKhpv(liAnl).iPtrHP).iPtrFalzKz(1)).eVgGlas
                                    End If
                                Else
                                    If lbReduzEinstand Then
                                        leGlasabz = SSKhpfakz(SSKhp(SSKhpv(liAnl).iPtrHP).iPtrFalzKz(BS1prs(liI).yIdxFaKz(1))).eVgGlasRed
                                    Else
                                        leGlasabz = SSKhpfakz(SSKhp(SSKhpv(liAnl).iPtrHP).iPtrFalzKz(BS1prs(liI).yIdxFaKz(1))).eVgGlas
                                    End If
                                End If
                            Else
                                If liAnl > 5000 Then
                                    liAnl = liAnlStdptr(2)
                                    If lbReduzEinstand Then
                                        leGlasabz = SSKhpfakz(SSKhp(SSKhpv(liAnl).iPtrHP).iPtrFalzKz(1)).eVgGlasRed
                                    Else
                                        leGlasabz = SSKhpfakz(SSKhp(SSKhpv(liAnl).iPtrHP).iPtrFalzKz(1)).eVgGlas
                                    End If
                                Else
                                    If lbReduzEinstand Then
                                        leGlasabz = SSKhpfakz(SSKhp(SSKhpv(liAnl).iPtrHP).iPtrFalzKz(BS1prs(liI).yIdxFaKz(2))).eVgGlasRed
                                    Else
                                        leGlasabz = SSKhpfakz(SSKhp(SSKhpv(liAnl).iPtrHP).iPtrFalzKz(BS1prs(liI).yIdxFaKz(2))).eVgGlas
                                    End If
                                End If
                            End If
                        Else
                            ' Parent from 1 to 1000: the frame's profile pointer, read at its
                            ' first rebate entry.
                            liAnl = BS1bld(BSurfelds(BS1felds(piSeite).snr).snr).stdptr          'Blendrahmen
                            If lbReduzEinstand Then
                                leGlasabz = SSKhpfakz(SSKhp(SSKhpv(liAnl).iPtrHP).iPtrFalzKz(1)).eVgGlasRed
                            Else
                                leGlasabz = SSKhpfakz(SSKhp(SSKhpv(liAnl).iPtrHP).iPtrFalzKz(1)).eVgGlas
                            End If
                        End If
                    Else
                        leGlasabz = 0
                    End If
                Else    'Kunststoff
                    ' Plastic non-Fib edge: its own profile pointer, first rebate entry.
                    liAnl = BS1felds(piSeite).stdptr
                    If lbReduzEinstand Then
                        leGlasabz = SSKhpfakz(SSKhp(SSKhpv(liAnl).iPtrHP).iPtrFalzKz(1)).eVgGlasRed
                    Else
                        leGlasabz = SSKhpfakz(SSKhp(SSKhpv(liAnl).iPtrHP).iPtrFalzKz(1)).eVgGlas
                    End If
                End If
            End If
        End If     'Einlagerung anliegend?
        psFalz = Trim(psFalz)


        ' Example: a rebate deduction of 12.5 and a wood-aluminium correction of 1.5 return 11.
        MBGL_AbzugGlas = leGlasabz - leKorrWert

        csFehlerzeile = lintMerkFehlerzeile
    End Function
    '''-----------------------------------------------------------------------------
    ''' <summary>Funktion zum Zurückliefern eines bogenzeigers,wenn es sich um einen
    ''' Bogen handelt oder wenn es lt Attribute auf einer Stossechse liegt.ALLG!!!!</summary>
    Public Function MBGL_bogenzeiger(ByVal psTyp As String, ByVal piBogPtr As Integer, ByVal peAbzug As Double) As Short
        ' Copies arc piBogPtr into a fresh BSbogen slot from BOG_zeigerholen, keeping its flags,
        ' priority and centre, with the radius moved by peAbzug. Type "a" moves it outward; any
        ' other type moves it inward. Example: radius 500 and offset 18 give 518 for "a" and 482
        ' otherwise. The source arc is not changed; callers store the returned index as gptr or
        ' iPtrL.
        Const klFunk As Integer = klModulID + 6
        Dim lintMerkFehlerzeile As Integer
        lintMerkFehlerzeile = csFehlerzeile       'Fehlerzeile global merken
        '⌐------------------------------------------------------------------⌐
        csFehlerzeile = klFunk
        Dim liBogZgr As Short
        Dim liBogPtr As Short = 0
        liBogZgr = BOG_zeigerholen(liBogPtr)
        BSbogen(liBogZgr).kz = BSbogen(piBogPtr).kz
        BSbogen(liBogZgr).vorrang = BSbogen(piBogPtr).vorrang
        BSbogen(liBogZgr).mpx = BSbogen(piBogPtr).mpx
        BSbogen(liBogZgr).mpy = BSbogen(piBogPtr).mpy
        If psTyp = "a" Then
            BSbogen(liBogZgr).radius = CSng(BSbogen(piBogPtr).radius + peAbzug)
        Else    'i
            BSbogen(liBogZgr).radius = CSng(BSbogen(piBogPtr).radius - peAbzug)
        End If
        '-------------------------------------------------------------------------------
        '26.5 03.03.2017 "Liste Achsauflage"
        '-- Wenn ein Achslager vorliegt (Dimension B in Liste Achsauflage) bei GLaskorrektur
        '   keinen Minus setzen.
        If CSaftmerk.achsmass <> 0 Then BSbogen(liBogZgr).radius = BSbogen(piBogPtr).radius

        ' With a nonzero axis dimension the radius has just been reset to the original, so the
        ' offset has no effect. A negative radius is recorded with code 232, but the new pointer
        ' is still returned.
        If BSbogen(liBogZgr).radius < 0 Then
            Call ALLG_FEHL_aufnehmen(2, 400, 0, "", 232, False) 'Fehler in Abzugsberechnung!!!
        End If
        MBGL_bogenzeiger = liBogZgr
        csFehlerzeile = lintMerkFehlerzeile
    End Function
    '''-----------------------------------------------------------------------------
    ''' <summary>Verschiebungsschnittkorrektur für fest oder ohne Verrieglung.</summary>
    ''' <remarks>pbholz = True für Holz/Holz-Alu
    '''piFanz= Anzahl der Flügel in einem Feld(Zw-Riegel)
    '''</remarks>
    Public Sub MBGL_Glas(ByRef pbHolz As Boolean, ByRef piFeldNr As Short, ByRef pbFib As Boolean, ByRef piFanz As Short, ByRef piIdx As Short, ByRef piVerbund As Short)
        ' Computes the glass corner points of one ring of BS1felds elements. Each edge is offset
        ' by its width plus insert width minus the glazing deduction and intersected with its
        ' successor. The intersection is stored as glasax/glasay of the successor, so each element
        ' holds its own start corner. A single-element ring (piFanz = 1) has no corners: only the
        ' offset arc is built, from eBreiteER without the insert width.
        Const klFunk As Integer = klModulID + 8
        Dim lintMerkFehlerzeile As Integer
        lintMerkFehlerzeile = csFehlerzeile       'Fehlerzeile global merken
        '⌐------------------------------------------------------------------⌐
        csFehlerzeile = klFunk
        Dim liBst As Short
        Dim liFd1, liFd2, liAnzBs13, liNaNr As Short
        Dim lsI As String
        Dim liStdptr(2) As Short

        Dim leBreit1, leBreit2 As Single
        Dim leBx(3) As Single
        Dim leBy(3) As Single
        If piFanz = 1 Then
            ' sAnlFalz receives the rebate profile number through the ByRef psFalz parameter.
            BS1felds(piIdx).abzglas = MBGL_AbzugGlas(pbHolz, pbFib, piFeldNr, piIdx, piVerbund, BS1felds(piIdx).sAnlFalz)
            ' Example: width 30 and deduction 12 give an arc offset of 18.
            leBreit1 = BS1felds(piIdx).eBreiteER - BS1felds(piIdx).abzglas
            BS1felds(piIdx).gptr = MBGL_bogenzeiger(BS1felds(piIdx).sTypiER.ToString, BS1felds(piIdx).iPtrI, leBreit1)   '17.12.2009 26.3
            csFehlerzeile = lintMerkFehlerzeile
            Exit Sub
        End If

        liNaNr = piIdx
        liFd1 = liNaNr

        ' A start element with kz bit 4 is skipped, so the loops below begin and end at the next
        ' element the successor walk accepts.
        If (Asc_C(BS1felds(liFd1).kz) And 4) = 4 Then
            liFd1 = Nachfolgerflg(liFd1, 4, BS1felds, False)
            liNaNr = liFd1
        End If

        'KZ-Flag zur Glaskorrektur zurücksetzen
        Do
            ' Clears the &H20 marks left by an earlier MBGL_GlasKorrektur run; that routine uses
            ' them to exclude dropped edges, which would otherwise stay excluded even if they are
            ' valid now.
            ALLG_SetzeBit(BS1felds(liFd1).kz, &H20S, 0)
            liFd1 = Nachfolgerflg(liFd1, 4, BS1felds, False)
        Loop Until liFd1 = liNaNr

        ' Example: width 30, insert width 5 and deduction 12 give an offset of 23 for this edge.
        Do
            leBreit1 = BS1felds(liFd1).eBreiteER + BS1felds(liFd1).eEinlbrER
            ' The deduction is stored on the element and computed again when the element is liFd2
            ' of the previous step or liFd1 of the next, each time with the same arguments.
            BS1felds(liFd1).abzglas = MBGL_AbzugGlas(pbHolz, pbFib, piFeldNr, liFd1, piVerbund, BS1felds(liFd1).sAnlFalz)
            leBreit1 = leBreit1 - BS1felds(liFd1).abzglas

            liFd2 = Nachfolgerflg(liFd1, 4, BS1felds, False)

            leBreit2 = BS1felds(liFd2).eBreiteER + BS1felds(liFd2).eEinlbrER
            BS1felds(liFd2).abzglas = MBGL_AbzugGlas(pbHolz, pbFib, piFeldNr, liFd2, piVerbund, BS1felds(liFd2).sAnlFalz)
            leBreit2 = leBreit2 - BS1felds(liFd2).abzglas

            lsI = " "
            ' Intersects the two offset edges, each given by type, course, outer line, arc pointer
            ' and offset; a return value of 1 means success, and the first result point is the
            ' shared corner.
            liBst = Verschiebungsschnitt(lsI, BS1felds(liFd1).sTypiER, BS1felds(liFd1).kurs, BS1felds(liFd1).tAussenER, BS1felds(liFd1).iPtrI, leBreit1, BS1felds(liFd2).sTypiER, BS1felds(liFd2).kurs, BS1felds(liFd2).tAussenER, BS1felds(liFd2).iPtrI, leBreit2, 0, leBx, leBy, liAnzBs13, liStdptr)
            ' Rounded to three decimals before it is stored.
            leBx(1) = ALLG_Runden(leBx(1), 3)
            leBy(1) = ALLG_Runden(leBy(1), 3)
            If liBst = 1 Then
                BS1felds(liFd2).glasax = leBx(1)
                BS1felds(liFd2).glasay = leBy(1)
            Else            'Fehler
                ' A failed intersection records code 232 and returns, leaving the corners already
                ' written in place.
                Call ALLG_FEHL_aufnehmen(2, 400, 0, "", 232, False) 'Fehler in Abzugsberechnung!!!
                csFehlerzeile = lintMerkFehlerzeile
                Exit Sub
            End If

            ' Straight edges ("l") need no offset arc.
            If Not BS1felds(liFd1).sTypiER = "l" Then
                BS1felds(liFd1).gptr = MBGL_bogenzeiger(BS1felds(liFd1).sTypiER.ToString, BS1felds(liFd1).iPtrI, leBreit1)   '17.12.2009 26.3
            End If
            ' The loop ends when the walk returns to the start, so each accepted element serves
            ' once as liFd1 and once as liFd2.
            liFd1 = liFd2
        Loop Until liFd1 = liNaNr

        csFehlerzeile = lintMerkFehlerzeile
    End Sub
    '''-----------------------------------------------------------------------------
    ''' <summary>Verschiebungsschnittkorrktur für Flügel die Fib sind.</summary>
    ''' <remarks>pbholz = True für Holz
    '''piFanz= (1)Flügelanzahl(wenn Schiebe),(0) bei Standard oder STufe
    '''pbfib = Bst steht in Fib oder ein Flügel in einem Fib
    '''</remarks>
    Public Sub MBGL_GlasBeiFib(ByRef pbHolz As Boolean, ByRef piFeldNr As Short, ByRef pbFib As Boolean, ByRef piFanz As Short, ByRef piFptr As Short, ByRef piVerbund As Short)
        ' Variant of MBGL_Glas for rings inside a Fib. The offset of each element adds its parent
        ' BSurfelds entry's width and signed shift eVschM to its own breite and insert width. The
        ' intersection uses the parent's line and arc. Elements whose parent has kz bit 4 set are
        ' marked &H20 and stepped over with MBGL_Nachfolgerflg.
        Const klFunk As Integer = klModulID + 10
        Dim lintMerkFehlerzeile As Integer
        lintMerkFehlerzeile = csFehlerzeile       'Fehlerzeile global merken
        '⌐------------------------------------------------------------------⌐
        Dim liFd1, liFd2, liStm, liStm2, liVorz, liVoNr, liKz, liAnzBs13 As Short
        Dim lsI As String
        Dim liStdptr(2) As Short
        Dim leBreit1, leBreit2 As Single
        Dim leBx(3) As Single
        Dim leBy(3) As Single
        csFehlerzeile = klFunk
        ' Single element: the offset is breite minus the deduction, with no parent terms.
        If piFanz = 1 Then
            BS1felds(piFptr).abzglas = MBGL_AbzugGlas(pbHolz, pbFib, piFeldNr, piFptr, piVerbund, BS1felds(piFptr).sAnlFalz)
            leBreit1 = BS1felds(piFptr).breite - BS1felds(piFptr).abzglas
            BS1felds(piFptr).gptr = MBGL_bogenzeiger(BS1felds(piFptr).sTypiER.ToString, BS1felds(piFptr).iPtrI, leBreit1)   '17.12.2009 26.3
            csFehlerzeile = lintMerkFehlerzeile
            Exit Sub
        End If
        liVoNr = piFptr
        liFd1 = liVoNr
        'Zuerst kz vollständig zurücksetzen
        Do
            ALLG_SetzeBit(BS1felds(liFd1).kz, &H20S, 0)
            liFd1 = BS1felds(liFd1).wptr
        Loop Until liFd1 = liVoNr

        ' After the clear loop liFd1 is back at the start. If the start's parent is flagged, the
        ' start is marked and moved on to the next unflagged element, which then also becomes the
        ' loop's end point.
        If (Asc_C(BSurfelds(BS1felds(liFd1).snr).kz) And 4) = 4 Then
            ALLG_SetzeBit(BS1felds(liFd1).kz, &H20S, 1)
            liFd1 = MBGL_Nachfolgerflg(liFd1)
            liVoNr = liFd1
        End If

        Do
            liStm = BS1felds(liFd1).snr
            ' The sign from VTMF_VorzeichenVschM decides whether the parent's shift widens or
            ' narrows the offset.
            liVorz = VTMF_VorzeichenVschM(liStm)

            leBreit1 = BSurfelds(liStm).eBreiteER + liVorz * BSurfelds(liStm).eVschM + BS1felds(liFd1).breite + BS1felds(liFd1).eEinlbrER
            BS1felds(liFd1).abzglas = MBGL_AbzugGlas(pbHolz, pbFib, piFeldNr, liFd1, piVerbund, BS1felds(liFd1).sAnlFalz)
            ' Example: parent width 40, sign -1, shift 5, own width 10 and insert width 2 give 47;
            ' minus a deduction of 12 this is 35.
            leBreit1 = leBreit1 - BS1felds(liFd1).abzglas

            liFd2 = BS1felds(liFd1).wptr

            ' The directly following element is marked if its parent is flagged, and the walk
            ' moves on to the next element whose parent is unflagged.
            If (Asc_C(BSurfelds(BS1felds(liFd2).snr).kz) And 4) = 4 Then
                ALLG_SetzeBit(BS1felds(liFd2).kz, &H20S, 1)
                liFd2 = MBGL_Nachfolgerflg(liFd2)
            End If
            liStm2 = BS1felds(liFd2).snr
            liVorz = VTMF_VorzeichenVschM(liStm2)
            leBreit2 = BSurfelds(liStm2).eBreiteER + liVorz * BSurfelds(liStm2).eVschM + BS1felds(liFd2).breite + BS1felds(liFd2).eEinlbrER
            BS1felds(liFd2).abzglas = MBGL_AbzugGlas(pbHolz, pbFib, piFeldNr, liFd2, piVerbund, BS1felds(liFd2).sAnlFalz)
            leBreit2 = leBreit2 - BS1felds(liFd2).abzglas
            '-------------------------------------------------------------
            '17.3 04.01.2016 "Fehler nach Jahreswechsel 2015/2016"
            If (Asc_C(BSurfelds(liStm).kz) And 2) = 2 Then      'Anschlag
                ' For a stop parent, merkmal9 bit 128 and the parent's start point in gtSpezDat
                ' are set for the next Verschiebungsschnitt call.
                ALLG_SetzeBit(CSaftmerk.merkmal9, 128, 1)
                gtSpezDat.eVx = BSurfelds(liStm).aussen.ax
                gtSpezDat.eVy = BSurfelds(liStm).aussen.ay
            End If

            lsI = " "
            ' Unlike MBGL_Glas, the intersection uses the parents' types, courses, outer lines and
            ' arc pointers with the combined offsets.
            liKz = Verschiebungsschnitt(lsI, BSurfelds(liStm).sTypER, BSurfelds(liStm).kurs, BSurfelds(liStm).aussen, BSurfelds(liStm).iPtrER, leBreit1, BSurfelds(liStm2).sTypER, BSurfelds(liStm2).kurs, BSurfelds(liStm2).aussen, BSurfelds(liStm2).iPtrER, leBreit2, 0, leBx, leBy, liAnzBs13, liStdptr)
            ' Cleared for every pair, whether or not it was set above.
            ALLG_SetzeBit(CSaftmerk.merkmal9, 128, 0)
            leBx(1) = ALLG_Runden(leBx(1), 3)
            leBy(1) = ALLG_Runden(leBy(1), 3)
            If liKz = 1 Then 'OK
                BS1felds(liFd2).glasax = leBx(1)
                BS1felds(liFd2).glasay = leBy(1)
            Else            'Fehler
                Call ALLG_FEHL_aufnehmen(2, 400, 0, "", 232, False) 'Fehler in Abzugsberechnung!!!
                csFehlerzeile = lintMerkFehlerzeile
                Exit Sub
            End If
            ' The check uses the element's own type, but the offset arc is built from the parent's
            ' arc and type.
            If Not BS1felds(liFd1).sTypiER = "l" Then
                BS1felds(liFd1).gptr = MBGL_bogenzeiger(BSurfelds(liStm).sTypER.ToString, BSurfelds(liStm).iPtrER, leBreit1)   '17.12.2009 26.3
            End If
            liFd1 = liFd2
        Loop Until liFd1 = liVoNr
        csFehlerzeile = lintMerkFehlerzeile

    End Sub
    '''-----------------------------------------------------------------------------
    ''' <summary>Korrekturfunktion,wenn die Verschiebungskorrektur,zwei Punkte sich nicht
    ''' schneiden.</summary>
    ''' <remarks>piFanz= (1)Flügelanzahl(wenn Schiebe)
    '''</remarks>
    Public Sub MBGL_GlasKorrektur(ByRef pbFib As Boolean, ByRef piFanz As Short, ByRef piFptr As Short)
        ' Repairs a ring after the offset pass where an edge has turned over: its glass edge
        ' points against its reference line. Such an edge is dropped by marking it &H20, and its
        ' neighbours are intersected directly. Each pass of the outer loop handles the first such
        ' edge it finds and then starts again. Marked elements are never tested again, so the loop
        ' ends once a pass finds none. Single-element rings are left untouched.
        Const klFunk As Integer = klModulID + 12
        Dim lintMerkFehlerzeile As Integer
        lintMerkFehlerzeile = csFehlerzeile       'Fehlerzeile global merken
        csFehlerzeile = klFunk
        '⌐------------------------------------------------------------------⌐
        '-Glasaussenmasse die sich bei Verschiebungsschnittkorrektur nicht schneiden-
        Dim liFd1, liFd2, liFd3, liVoNr, liNaNr, liFeKz, liBsz, liAnz As Short
        Dim lbweiter, lbNach, lbVor As Boolean
        Dim lsI As String
        Dim liStdptr(2) As Short
        Dim leBx(3) As Single
        Dim leBy(3) As Single
        Dim lux As New echtkoord
        Dim luy As New echtkoord
        Dim luz As New echtkoord
        Dim luw As New echtkoord

        If piFanz = 1 Then
            csFehlerzeile = lintMerkFehlerzeile
            Exit Sub                        'nur bei Schiebe
        End If
        ' Fib rings exclude only marked elements (bit 32); other rings also exclude elements with
        ' kz bit 4 (32 + 4 = 36).
        If pbFib Then
            liFeKz = 32         'Anschlagsbit
        Else
            liFeKz = 36        'Anschlag Bit + Fibende Bit
        End If


        liNaNr = piFptr
        ' The start is chosen anew on each pass, because the previous start may have just been
        ' marked.
        Do 'neue Vorgaeinger und nachfolgerbestimmung,wenn Fib oder Rücksprung ins Fib,oder Fibende
            lbweiter = True
            lbNach = False
            lbVor = False

            liFd1 = liNaNr
            ' Elements with hz bit 8 are excluded as well.
            If (Asc_C(BS1felds(liFd1).kz) And liFeKz) > 0 OrElse (Asc_C(BS1felds(liFd1).hz) And 8) > 0 Then
                liFd1 = Nachfolgerflg(liFd1, liFeKz, BS1felds, False)
                liNaNr = liFd1
            End If

            Do
                If ((Asc_C(BS1felds(liFd1).kz) And liFeKz) = 0) AndAlso ((Asc_C(BS1felds(liFd1).hz) And 8) = 0) Then    'Anschlag bei Baugr,Anpass,FibAnfang und in Bst.undefined ausgesch.
                    ' The tested edge runs from this element's glass corner to its successor's. It
                    ' is compared with the parent's outer line in Fib rings and with the element's
                    ' own outer line otherwise.
                    lux.ax = BS1felds(liFd1).glasax
                    lux.ay = BS1felds(liFd1).glasay
                    liFd2 = Nachfolgerflg(liFd1, liFeKz, BS1felds, False)
                    lux.ex = BS1felds(liFd2).glasax
                    lux.ey = BS1felds(liFd2).glasay

                    If pbFib Then
                        luz = BSurfelds(BS1felds(liFd1).snr).aussen.Clone()
                    Else
                        luz = BS1felds(liFd1).aussen.Clone()
                    End If

                    ' A reversed edge is dropped and the edges before and after it are intersected
                    ' instead, with zero offset, since their arcs in gptr are already offset.
                    If Richtungumgekehrt(luz, lux, 1.0) Then
                        lbweiter = False
                        ALLG_SetzeBit(BS1felds(liFd1).kz, &H20S, 1)     'Aufzeichnung,das Fd1 auch geändert wurde

                        luy.ax = lux.ex
                        luy.ay = lux.ey
                        liFd3 = Nachfolgerflg(liFd2, liFeKz, BS1felds, False)
                        luy.ex = BS1felds(liFd3).glasax
                        luy.ey = BS1felds(liFd3).glasay
                        luw.ex = lux.ax
                        luw.ey = lux.ay
                        liVoNr = Vorgaengerflg(liFd1, liFeKz, BS1felds)
                        luw.ax = BS1felds(liVoNr).glasax
                        luw.ay = BS1felds(liVoNr).glasay
                        lsI = " "
                        ' luw is the predecessor's edge ending at the dropped corner, luy the
                        ' successor's edge from liFd2 to liFd3; the intersection becomes liFd2's
                        ' new corner.
                        liBsz = Verschiebungsschnitt(lsI, BS1felds(liVoNr).sTypiER, BS1felds(liVoNr).kurs, luw, BS1felds(liVoNr).gptr, 0, BS1felds(liFd2).sTypiER, BS1felds(liFd2).kurs, luy, BS1felds(liFd2).gptr, 0, 0, leBx, leBy, liAnz, liStdptr)
                        leBx(1) = ALLG_Runden(leBx(1), 3)
                        leBy(1) = ALLG_Runden(leBy(1), 3)

                        If liBsz = 1 Then
                            BS1felds(liFd2).glasax = leBx(1)
                            BS1felds(liFd2).glasay = leBy(1)
                        Else
                            ' If the neighbours do not meet, a neighbour whose own edge is also
                            ' reversed is dropped as well, the successor (lbNach) taking
                            ' precedence over the predecessor (lbVor).
                            If pbFib Then
                                luz = BSurfelds(BS1felds(liFd2).snr).aussen.Clone()
                            Else
                                luz = BS1felds(liFd2).aussen.Clone()
                            End If

                            If Richtungumgekehrt(luz, luy, 1.0) Then
                                ALLG_SetzeBit(BS1felds(liFd2).kz, &H20S, 1)
                                lbNach = True
                            Else

                                If pbFib Then
                                    luz = BSurfelds(BS1felds(liVoNr).snr).aussen.Clone()
                                Else
                                    luz = BS1felds(liVoNr).aussen.Clone()
                                End If

                                If Richtungumgekehrt(luz, luw, 1.0) Then
                                    ALLG_SetzeBit(BS1felds(liVoNr).kz, &H20S, 1)
                                    lbVor = True
                                Else
                                    'Sonderf.,wenn beide Bst.gleich gedreht sind,der Schnitt,muss eigentlich zu ihrem hohlbereich sein
                                    If (BS1felds(liFd2).sTypiER = "l") And (BS1felds(liVoNr).sTypiER = "l") Then
                                        ' Both neighbours straight and neither reversed: the one
                                        ' with the shorter parent outer line is dropped. In any
                                        ' other case code 233 is recorded and the routine stops.
                                        If (AbstandAnachB(BSurfelds(BS1felds(liVoNr).snr).aussen.ax, BSurfelds(BS1felds(liVoNr).snr).aussen.ay, BSurfelds(BS1felds(liVoNr).snr).aussen.ex, BSurfelds(BS1felds(liVoNr).snr).aussen.ey) < (AbstandAnachB(BSurfelds(BS1felds(liFd2).snr).aussen.ax, BSurfelds(BS1felds(liFd2).snr).aussen.ay, BSurfelds(BS1felds(liFd2).snr).aussen.ex, BSurfelds(BS1felds(liFd2).snr).aussen.ey))) Then
                                            ALLG_SetzeBit(BS1felds(liVoNr).kz, &H20S, 1)
                                            lbVor = True
                                        Else
                                            ALLG_SetzeBit(BS1felds(liFd2).kz, &H20S, 1)
                                            lbNach = True
                                        End If
                                    Else    'Fehler
                                        Call ALLG_FEHL_aufnehmen(2, 400, 0, "", 233, False) 'Fehler in Abzugsberechnung!!!
                                        csFehlerzeile = lintMerkFehlerzeile
                                        Exit Sub
                                    End If

                                End If
                            End If
                        End If
                        ' Only one collapsed edge is handled per pass; lbweiter is now False, so
                        ' the outer loop runs another pass.
                        Exit Do
                    End If
                End If
                liFd1 = Nachfolgerflg(liFd1, liFeKz, BS1felds, False)

            Loop Until liFd1 = liNaNr

            ' A neighbour was dropped too, so the intersection moves one edge further on that
            ' side, using the next successor edge or the preceding predecessor edge; the result
            ' again becomes liFd2's corner.
            If lbNach Or lbVor Then
                'Verschiebungskorrektur am 1.oder nochGrösseren Sprung
                If lbNach Then
                    liFd2 = Nachfolgerflg(liFd2, liFeKz, BS1felds, False)
                    luy.ax = BS1felds(liFd2).glasax
                    luy.ay = BS1felds(liFd2).glasay
                    liFd3 = Nachfolgerflg(liFd2, liFeKz, BS1felds, False)
                    luy.ex = BS1felds(liFd3).glasax
                    luy.ey = BS1felds(liFd3).glasay
                Else
                    luw.ex = BS1felds(liVoNr).glasax
                    luw.ey = BS1felds(liVoNr).glasay
                    liVoNr = Vorgaengerflg(liVoNr, liFeKz, BS1felds)
                    luw.ax = BS1felds(liVoNr).glasax
                    luw.ay = BS1felds(liVoNr).glasay
                End If
                lsI = " "
                liBsz = Verschiebungsschnitt(lsI, BS1felds(liVoNr).sTypiER, BS1felds(liVoNr).kurs, luw, BS1felds(liVoNr).gptr, 0, BS1felds(liFd2).sTypiER, BS1felds(liFd2).kurs, luy, BS1felds(liFd2).gptr, 0, 0, leBx, leBy, liAnz, liStdptr)
                leBx(1) = ALLG_Runden(leBx(1), 3)
                leBy(1) = ALLG_Runden(leBy(1), 3)
                If liBsz = 1 Then
                    BS1felds(liFd2).glasax = leBx(1)
                    BS1felds(liFd2).glasay = leBy(1)
                Else
                    ' Failure here records code 233 and ends the correction.
                    Call ALLG_FEHL_aufnehmen(2, 400, 0, "", 233, False) 'Fehler in Abzugsberechnung!!!
                    csFehlerzeile = lintMerkFehlerzeile
                    Exit Sub
                End If
            End If
        Loop Until lbweiter
        csFehlerzeile = lintMerkFehlerzeile
    End Sub
    '''-----------------------------------------------------------------------------
    ''' <summary>findet den Nachfolger,bei Fib oder eckigen 4 Punkten</summary>
    ''' <remarks>piidx = alidiposition im Feld
    ''' </remarks>
    Public Function MBGL_Nachfolgerflg(ByRef piIdx As Short) As Short
        ' Follows wptr from piIdx to the next element whose parent has kz bit 4 clear. If the walk
        ' comes back round to piIdx first, piIdx is returned.
        Const klFunk As Integer = klModulID + 14
        Dim lintMerkFehlerzeile As Integer
        lintMerkFehlerzeile = csFehlerzeile       'Fehlerzeile global merken
        '⌐------------------------------------------------------------------⌐
        csFehlerzeile = klFunk
        Dim liFd As Short
        Dim liStm As Short
        liFd = piIdx
        Do
            liFd = BS1felds(liFd).wptr
            liStm = BS1felds(liFd).snr
        Loop Until ((Asc_C(BSurfelds(liStm).kz) And 4) = 0) Or (liFd = piIdx)
        MBGL_Nachfolgerflg = liFd
        csFehlerzeile = lintMerkFehlerzeile
    End Function
    '''-----------------------------------------------------------------------------
    Public Sub MBGL_pruefeobGlasOk(ByRef piAnzind As Short, ByRef piFlgIndex() As Short)
        ' Checks the result of the glass pass for each listed field and records error 5058 at most
        ' once per ring, after clearing that field's earlier errors of the class. Non-Fib rings
        ' fail when an element has kz bit 1 set while bits 4 and &H20 are both clear. Fib rings
        ' fail at the first element with kz bit 4 whose parent has kz bits 1 and 2 both clear.
        Const klFunk As Integer = klModulID + 16
        Dim lintMerkFehlerzeile As Integer
        lintMerkFehlerzeile = csFehlerzeile       'Fehlerzeile global merken
        '⌐------------------------------------------------------------------⌐
        Dim liFNr, liFNrN, liZFd, liFd, liNach, liLinksOben, liVor, liNach1 As Short

        csFehlerzeile = klFunk
        For liFNr = 1 To piAnzind
            liFNrN = piFlgIndex(liFNr)
            If (Asc_C(BSfeldueb(liFNrN).hz) And (&H40S)) = &H40S Then 'Fibwerte?
                ' liZFd is filled by ALLG_FEHL_KlassNr_FELD and then used both to clear and to
                ' record this field's errors.
                Call ALLG_FEHL_KlassNr_FELD(liZFd, 1, 58)
                Call ALLG_FEHL_loeschen(3, liZFd, liZFd, liFNrN, 0)
                liFd = BSfeldueb(liFNrN).fptr(1)
                liVor = liFd
                Do
                    If ((Asc_C(BS1felds(liFd).kz) And 4) = 4) And (Asc_C(BSurfelds(BS1felds(liFd).snr).kz) And 3) = 0 Then   'Fib MIT AddBst
                        liNach = Nachfolgerflg(liFd, 4, BS1felds, False)
                        liLinksOben = Vonrechtsoderlinks("O", 0, BSurfelds(BS1felds(liFd).snr).aussen.ax, BSurfelds(BS1felds(liFd).snr).aussen.ay, BSurfelds(BS1felds(liFd).snr).aussen.ex, BSurfelds(BS1felds(liFd).snr).aussen.ey, BS1felds(liNach).aussen.ax, BS1felds(liNach).aussen.ay)
                        liNach1 = Vonrechtsoderlinks("O", 0, BSurfelds(BS1felds(liFd).snr).aussen.ax, BSurfelds(BS1felds(liFd).snr).aussen.ay, BSurfelds(BS1felds(liFd).snr).aussen.ex, BSurfelds(BS1felds(liFd).snr).aussen.ey, BS1felds(liNach).glasax, BS1felds(liNach).glasay)
                        Call ALLG_FEHL_aufnehmen(1, liZFd, liFNrN, "", 5058, False) 'Fehler!!!
                        Exit Do
                    End If
                    liFd = BS1felds(liFd).wptr
                Loop Until liFd = liVor

            Else
                liVor = BSfeldueb(liFNrN).fptr(1)
                liFd = liVor
                Call ALLG_FEHL_KlassNr_FELD(liZFd, 1, 58)
                Call ALLG_FEHL_loeschen(3, liZFd, liZFd, liFNrN, 0)
                Do
                    ' Example: kz &H01 masks to &H01 and fails; &H21 or &H05 mask to other values
                    ' and pass, so dropped or excluded elements are not reported.
                    If (Asc_C(BS1felds(liFd).kz) And (&H1S Or &H4S Or &H20S)) = &H1S Then 'Glasungueltig?  'Oberlichtmass verwenden,bei ZR und Fib Aufteilungen
                        Call ALLG_FEHL_aufnehmen(1, liZFd, liFNrN, "", 5058, False) 'Fehler!!!
                        Exit Do
                    End If
                    liFd = BS1felds(liFd).wptr
                Loop Until liFd = liVor
                ' The second ring is classified with 2 instead of 1, so its errors are cleared and
                ' recorded separately from the first ring's.
                If Asc_C(BSfeldueb(liFNrN).kz) > 90 Then   'Oberlicht mit klasifizieren
                    liVor = BSfeldueb(liFNrN).fptr(2)
                    Call ALLG_FEHL_KlassNr_FELD(liZFd, 2, 58)
                    Call ALLG_FEHL_loeschen(3, liZFd, liZFd, liFNrN, 0)
                    liFd = liVor
                    Do
                        If (Asc_C(BS1felds(liFd).kz) And (&H1S Or &H4S Or &H20S)) = &H1S Then 'Glasungueltig?  'Oberlichtmass verwenden,bei ZR und Fib Aufteilungen
                            Call ALLG_FEHL_aufnehmen(1, liZFd, liFNrN, "", 5058, False) 'Fehler!!!
                            Exit Do
                        End If
                        liFd = BS1felds(liFd).wptr
                    Loop Until liFd = liVor
                End If
            End If
        Next liFNr
        csFehlerzeile = lintMerkFehlerzeile
    End Sub
#End Region

#Region "LichtMass"
    Public Sub MBGLL_Ablauf()
        ' Light pass over every field 1..BSz.feldueb, not a selected list. It handles the first
        ' ring without the composite flag and, for fields whose kz character code exceeds 90, the
        ' second ring with it.
        Const klFunk As Integer = klModulID + 18
        Dim lintMerkFehlerzeile As Integer
        lintMerkFehlerzeile = csFehlerzeile       'Fehlerzeile global merken
        '⌐------------------------------------------------------------------⌐
        Dim liFNr As Short

        '------------------------------------------------------------------⌐
        csFehlerzeile = klFunk

        For liFNr = 1 To BSz.feldueb
            ' Declared inside the loop and set explicitly, so each field starts out non-composite.
            Dim lbVerbund As Boolean = False
            MBGLL_Licht(liFNr, lbVerbund, BSfeldueb(liFNr).anz, BSfeldueb(liFNr).fptr(1))
            'Pruefen,ob geteilt ist(Zw-Riegel)Oberbst werden beim berechneten Lichten eh nicht berücksichtigt
            If Asc_C(BSfeldueb(liFNr).kz) > 90 Then
                lbVerbund = True
                MBGLL_Licht(liFNr, lbVerbund, BSfeldueb(liFNr).anz, BSfeldueb(liFNr).fptr(2))
            End If
        Next liFNr
        csFehlerzeile = lintMerkFehlerzeile
    End Sub
    '''-----------------------------------------------------------------------------
    ''' <summary>Funktion zur Berechnung des Lichtmasses.</summary>
    ''' <remarks>piFanz= (1)Flügelanzahl(wenn Schiebe)
    ''' </remarks>
    Public Sub MBGLL_Licht(ByRef piFeldNr As Short, ByRef pbVerbund As Boolean, ByRef piFanz As Short, ByRef piIdx As Short)
        ' Computes the light polygon of one ring on the inner lines. Each edge is offset by its
        ' width, insert width and the hollow spacing from Gll_EinstandImLichten, and each pair of
        ' neighbours is intersected. The result is the end point of liFd1's tLicht and the start
        ' point of liFd2's tLicht. Failure is flagged by a bit in the field's jz, not through the
        ' error list.
        Const klFunk As Integer = klModulID + 20
        Dim lintMerkFehlerzeile As Integer
        lintMerkFehlerzeile = csFehlerzeile       'Fehlerzeile global merken
        '⌐------------------------------------------------------------------⌐
        Dim liFd1, liFd2, liBst, liNaNr, liFeKz As Short
        Dim lsI As String
        Dim liStdptr(2) As Short
        Dim leBx(3) As Single
        Dim leBy(3) As Single
        Dim leBreit1, leBreit2 As Single

        Dim lsFeldnummer As String
        Dim leZwAbstHI As Single
        Dim leZwAbstHF As Single
        Dim liBndNew As Short

        csFehlerzeile = klFunk

        ' Single element: only the offset arc is built, from eBreiteER plus the hollow spacing,
        ' and it is stored in iPtrL.
        If piFanz = 1 Then
            lsFeldnummer = Telbetra.Construction.Text.StringTools.Chr(piFeldNr)

            leZwAbstHI = Gll_EinstandImLichten(lsFeldnummer, pbVerbund, piIdx, BS1felds(piIdx).kurs.ToString, False, String.Empty, 0, 0, 0, 0, 0)

            leBreit1 = BS1felds(piIdx).eBreiteER + leZwAbstHI
            BS1felds(piIdx).iPtrL = MBGL_bogenzeiger(BS1felds(piIdx).sTypiER.ToString, BS1felds(piIdx).iPtrI, leBreit1) '17.12.2009 26.3
            csFehlerzeile = lintMerkFehlerzeile
            Exit Sub
        End If

        'Innenbemassung, da Lichtmaß
        If pbVerbund = True Then
            ' Separate jz bits for the composite ring (32) and the plain ring (16) let both
            ' results of one field be flagged independently.
            liFeKz = 32S
        Else
            liFeKz = 16S
        End If

        liNaNr = piIdx
        liFd1 = liNaNr
        ' An adaptor-piece start (kz bit 1) is skipped; the successor walk uses mask 1 throughout
        ' this routine.
        If (Asc_C(BS1felds(liFd1).kz) And 1) = 1 Then 'Anpassteil?
            liFd1 = Nachfolgerflg(liFd1, 1, BS1felds, False)
            liNaNr = liFd1
        End If

        ' Cleared before the walk, so a flag left by an earlier run does not survive a successful
        ' one.
        Call ALLG_SetzeBit(BSfeldueb(piFeldNr).jz, liFeKz, 0)

        Do
            ' The field number is passed to Gll_EinstandImLichten as the character Chr(piFeldNr).
            lsFeldnummer = Telbetra.Construction.Text.StringTools.Chr(piFeldNr)


            '###################################################################################
            ' 7.2  Zentrale Hohlbereichsverrechnung von Lichten | 25.07.2017
            '------------------------------------------------------
            ' Zusammenfassung:
            ' Die Lichtmaßhohlbereiche (allgemein Hohlbereiche) wurden 
            ' früher an verschiedenen Stellen im Programm berechnet- Nun wird
            ' eine zentrale Funktion bedient.

            leZwAbstHI = Gll_EinstandImLichten(lsFeldnummer, pbVerbund, liFd1, BS1felds(liFd1).kurs.ToString,
                                         False, String.Empty, 0, 0, 0, 0, 0)
            ' Elements of typ "l" use only the hollow spacing as offset; the others add eBreiteER
            ' and eEinlbrER, e.g. 20 + 4 + 3 = 27.
            If BS1felds(liFd1).typ = "l" Then
                leBreit1 = leZwAbstHI
            Else
                leBreit1 = BS1felds(liFd1).eBreiteER + BS1felds(liFd1).eEinlbrER + leZwAbstHI
            End If
            liFd2 = Nachfolgerflg(liFd1, 1, BS1felds, False)
            lsFeldnummer = Telbetra.Construction.Text.StringTools.Chr(piFeldNr)

            leZwAbstHF = Gll_EinstandImLichten(lsFeldnummer, pbVerbund, liFd2, BS1felds(liFd2).kurs.ToString,
                                         False, String.Empty, 0, 0, 0, 0, 0)
            If BS1felds(liFd2).typ = "l" Then
                leBreit2 = leZwAbstHF
            Else
                leBreit2 = BS1felds(liFd2).eBreiteER + BS1felds(liFd2).eEinlbrER + leZwAbstHF
            End If

            '###################################################################################

            '---------------------------------------------
            lsI = " "
            ' Intersects on the inner lines (innen), not the outer lines used by the glass pass.
            liBst = Verschiebungsschnitt(lsI, BS1felds(liFd1).sTypiER, BS1felds(liFd1).kurs, BS1felds(liFd1).innen, BS1felds(liFd1).iPtrI, leBreit1, BS1felds(liFd2).sTypiER, BS1felds(liFd2).kurs, BS1felds(liFd2).innen, BS1felds(liFd2).iPtrI, leBreit2, 0, leBx, leBy, liBndNew, liStdptr)
            leBx(1) = ALLG_Runden(leBx(1), 3)
            leBy(1) = ALLG_Runden(leBy(1), 3)

            If liBst = 1 Then
                BS1felds(liFd1).tLicht.ex = leBx(1)
                BS1felds(liFd1).tLicht.ey = leBy(1)
                BS1felds(liFd2).tLicht.ax = leBx(1)
                BS1felds(liFd2).tLicht.ay = leBy(1)
            Else
                ' A failed intersection flags the ring in jz and returns without the direction
                ' check below.
                Call ALLG_SetzeBit(BSfeldueb(piFeldNr).jz, liFeKz, 1)
                csFehlerzeile = lintMerkFehlerzeile
                Exit Sub
            End If

            If Not BS1felds(liFd1).sTypiER = "l" Then
                BS1felds(liFd1).iPtrL = MBGL_bogenzeiger(BS1felds(liFd1).sTypiER.ToString, BS1felds(liFd1).iPtrI, leBreit1) '17.12.2009 26.3
            End If
            'Richtung wird im Ausgabemodul kontrolliert
            liFd1 = liFd2
        Loop Until liFd1 = liNaNr

        'jetzt prüfen ob die Licht-Pkte noch einen Rahmen ergeben
        liFd1 = liNaNr
        Do
            ' Once all corners exist, the first light edge found reversed against its inner line
            ' flags the ring as invalid and ends the check.
            If Richtungumgekehrt(BS1felds(liFd1).innen, BS1felds(liFd1).tLicht, 1.0) Then
                Call ALLG_SetzeBit(BSfeldueb(piFeldNr).jz, liFeKz, 1)
                Exit Do
            End If
            liFd1 = Nachfolgerflg(liFd1, 1, BS1felds, False)
        Loop Until liFd1 = liNaNr
        csFehlerzeile = lintMerkFehlerzeile

    End Sub
#End Region

    '''-----------------------------------------------------------------------------
    ''' <summary>Funktion zur Ermittlung des reduzierten Glaseinstandes bei Holz-Alu.</summary>
    Public Function MBGL_AbzugEinstandGlasBeiHolzAlu(ByVal piFeldNr As Short, ByVal pbFib As Boolean, ByVal pbLinksOben As Boolean, ByVal piIdx As Short) As Single
        ' Returns the reduced glass seat (eVgGlasRed) for edge piIdx, read from the BS2 data set,
        ' which MBGL_AbzugGlas subtracts as the wood-aluminium correction. The source is the
        ' topmost insert if the edge has inserts. Otherwise it is the Fib or frame the edge sits
        ' on for Fib fields, and the edge's own profile for the rest.
        Const klFunk As Integer = klModulID + 22
        Dim lintMerkFehlerzeile As Integer
        lintMerkFehlerzeile = csFehlerzeile       'Fehlerzeile global merken
        csFehlerzeile = klFunk
        '⌐------------------------------------------------------------------⌐
        Dim liNr, liAnl, liZwNr As Short
        Dim liStdptr(2) As Short
        Dim leAbzug As Single = 0

        If BS2felds(piIdx).anzeinl > 0 Then
            ' aktion2 bit 1 is set only around the ALLG_EINL_ObersterEinleger call and cleared
            ' right after it.
            ALLG_SetzeBit(CSaftmerk.aktion2, 1, 1)
            liNr = ALLG_EINL_ObersterEinleger(False, piFeldNr, piIdx, 0, BS2fz.einlf + 1, BS2bld, BS2felds, BS2einlf, BS2einl, True, False, 0)
            ALLG_SetzeBit(CSaftmerk.aktion2, 1, 0)
            ' Only results above 5000 are used, with 5000 taken off to get the insert index (5003
            ' gives insert 3); otherwise the deduction stays 0.
            If liNr > 5000 Then
                liNr = liNr - 5000
                leAbzug = SSKhpfakz(SSKhp(SSKhpv(BS2einl(liNr).stdptr).iPtrHP).iPtrFalzKz(1)).eVgGlasRed
            End If
        ElseIf pbFib Then   'Fib?
            ' A parent number above 1000 is a Fib (number minus 1000); any other value is used as
            ' a frame index.
            liZwNr = IAANS_FluegelSuchen_ZwNrAlu(piIdx, BS2felds)
            If liZwNr > 1000 Then
                liNr = liZwNr - 1000       'Fibnr
                liAnl = BS2prs(liNr).stdptr
                ' As in MBGL_AbzugGlas, a Fib pointer above 5000 is split into left and right
                ' system pointers, which are read with rebate index 1.
                If liAnl > 5000 Then
                    ALLG_PRS_KUNST_SystemStdPtrLR(liNr, BS2z, BS2pfueb, BS2pfteil, liStdptr, 0, 0, 0)
                End If
                If pbLinksOben Then
                    If liAnl > 5000 Then
                        liAnl = liStdptr(1)
                        leAbzug = SSKhpfakz(SSKhp(SSKhpv(liAnl).iPtrHP).iPtrFalzKz(1)).eVgGlasRed
                    Else
                        leAbzug = SSKhpfakz(SSKhp(SSKhpv(liAnl).iPtrHP).iPtrFalzKz(BS2prs(liNr).yIdxFaKz(1))).eVgGlasRed
                    End If
                ElseIf liAnl > 5000 Then
                    liAnl = liStdptr(2)
                    leAbzug = SSKhpfakz(SSKhp(SSKhpv(liAnl).iPtrHP).iPtrFalzKz(1)).eVgGlasRed
                Else
                    leAbzug = SSKhpfakz(SSKhp(SSKhpv(liAnl).iPtrHP).iPtrFalzKz(BS2prs(liNr).yIdxFaKz(2))).eVgGlasRed
                End If
            Else    'Blendrahmen
                leAbzug = SSKhpfakz(SSKhp(SSKhpv(BS2bld(liZwNr).stdptr).iPtrHP).iPtrFalzKz(1)).eVgGlasRed
            End If
        Else
            leAbzug = SSKhpfakz(SSKhp(SSKhpv(BS2felds(piIdx).stdptr).iPtrHP).iPtrFalzKz(1)).eVgGlasRed
        End If
        MBGL_AbzugEinstandGlasBeiHolzAlu = leAbzug
        csFehlerzeile = lintMerkFehlerzeile
    End Function

End Module
