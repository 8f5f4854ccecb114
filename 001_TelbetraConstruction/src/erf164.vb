' Derives the outline of a construction part from one of several side arrays (frame, sash field,
' intermediate frame, glass, muntin field and base field sides), copies the chosen sides into a
' berechnungbildgrenzen list, and calls RahmenGrenzen four times to fill the bounding box ax, ex,
' ay, ey. The length and area routines then pass that list to GRZ_lfmqm when the evaluation code
' is "Q" or "L". Ring-linked sides are walked from a start index through a successor function
' until it comes back to the start, first skipping a start side whose flag character has the
' selected bit set. Every routine saves the shared csFehlerzeile, sets it to klModulID plus its
' own offset, and writes the saved value back before it returns.
Option Explicit On 

Imports Telbetra.Construction.Types
Imports Telbetra.Construction.Text

Public Module erf164
    '******************************************************************************
    '* Projekt     : BAUELEMENTE
    '* Baugruppe   : BAU40                                            Version : 1.18
    '* Dateiname   : ERF164.BAS
    '* Inhalt      : Generell
    '******************************************************************************

    Private Const klModul As Short = 6047                                           '4.95
    ''' <summary>
    ''' Base of the values written to csFehlerzeile: each routine adds its own small offset, for
    ''' example 002 in GRZ_allgfeld and 018 in GRZ_lfmqm, so the value set identifies the routine of
    ''' this module that set it.
    ''' </summary>
    Private Const klModulID As Integer = 6047000

    ''' <summary>
    ''' Builds the outline from a koordinatenfeld array that has already been computed, reading each
    ''' entry's berech coordinates, and returns the bounds and, for "Q" or "L", length and area.
    ''' Only the first anzseiten entries are read, and an entry takes part when bit 1 of its kz
    ''' character is clear. GRZ_SPRR_Berechnung and GRZ_Blendrahmen_MitWechselprofilen fill kz with
    ''' Chr(0), so all of their entries are included. The rectangle flag is passed to GRZ_lfmqm as a
    ''' literal False, so its result does not reach the caller.
    ''' </summary>
    Public Sub GRZ_allgfeld(ByRef anzseiten As Short, ByRef feld() As koordinatenfeld, ByRef minmax As echtkoord, ByRef auswert As String, ByRef qm As Single, ByRef lfm As Single, ByRef stueckart As Short)
        '******************************************************************************
        '* Prozedur  : GRZ_lfmqm
        '* Datum     : 20.11.1995
        '* Aufgabe   :                                                      Version : 1.18
        '*           : Generelle Berechnung der lfm/qm
        '*-----------------------------------------------------------------------------
        'In        : anzseiten, feld, auswert 
        'Out       : minmax , qm , lfm
        '*-----------------------------------------------------------------------------
        '* Parameter : 
        '* Units     :
        '******************************************************************************
        Dim alterFZ As Integer                                                          '4.95
        ' The caller's csFehlerzeile is kept in alterFZ and written back at the end, so after a
        ' nested GRZ_ routine returns, the outer routine's value is in place again.
        alterFZ = csFehlerzeile                                                         '4.95 13.02.96
        csFehlerzeile = klModulID + 002                                                 '4.95

        Dim i As Short
        Dim anz As Short
        Dim bildlg() As berechnungbildgrenzen
        ' Element 0 stays unused: sides are stored from index 1 and anz counts them. When no side
        ' matches, the array keeps its two slots and anz reaches RahmenGrenzen as 0.
        ReDim bildlg(1)
        Initialize(bildlg)
        For i = 1 To anzseiten
            If (Asc_C(feld(i).kz) And 1) = 0 Then                 '               12.12.94 
                anz = anz + 1
                ReDim Preserve bildlg(anz)
                Initialize(bildlg)
                bildlg(anz).typ = feld(i).typ
                bildlg(anz).kurs = feld(i).kurs
                bildlg(anz).ptr = feld(i).ptr
                bildlg(anz).abzug = feld(i).abzug
                bildlg(anz).koord = feld(i).berech.Clone
                If auswert = "Q" And bildlg(anz).ptr > 0 Then                           '5.94
                    bildlg(anz).mpx = BSbogen(bildlg(anz).ptr).mpx
                    bildlg(anz).mpy = BSbogen(bildlg(anz).ptr).mpy
                    bildlg(anz).radius = BSbogen(bildlg(anz).ptr).radius
                End If
            End If
        Next
        'Rahmen ermitteln
        RahmenGrenzen("X", "<", minmax.ax, anz, bildlg)
        RahmenGrenzen("X", ">", minmax.ex, anz, bildlg)
        RahmenGrenzen("Y", "<", minmax.ay, anz, bildlg)
        RahmenGrenzen("Y", ">", minmax.ey, anz, bildlg)                      '112
        ' InStr gives the position of auswert within "QL". So "Q", "L" and "QL" trigger the length
        ' and area step, while a blank such as " ", passed by GRZ_KombiSprossenfeld, yields 0 and
        ' only the bounds are set.
        If InStr("QL", auswert) > 0 Then
            GRZ_lfmqm(auswert, False, anz, bildlg, qm, lfm, stueckart)
        End If

        csFehlerzeile = alterFZ                                                         '4.95
    End Sub

    ''' <summary>
    ''' Follows the same outline-and-measure pattern as GRZ_allgfeld, but walks a ring of
    ''' Tbldfeldseite entries from piStart with Nachfolgerbldfeld. psKz "A" takes the tEinlg
    ''' coordinates and "I" the tInnen coordinates. Any other value leaves iKZ at 0 and the
    ''' coordinates as initialised. The deduction is 0 for every side, and pbRechteck receives the
    ''' rectangle result of GRZ_lfmqm.
    ''' </summary>
    Public Sub GRZ_bldfeld(ByRef psKz As String, ByRef piStart As Short, ByRef ptMinmax As echtkoord, ByRef BS0bldfelds() As Tbldfeldseite, ByVal psAuswert As String, ByRef peQm As Single, ByRef peLfm As Single, ByRef piStueckart As Short, Optional ByRef pbRechteck As Boolean = False)
        ' Zweck  : Generelle Berechnung der lfm/qm aufgrund von Fensterrahmen-Sichtmaßen
        '*-----------------------------------------------------------------------------

        Dim alterFZ As Integer                                                          '4.95
        alterFZ = csFehlerzeile                                                         '4.95 13.02.96
        csFehlerzeile = klModulID + 004                                                 '1.99

        Dim i As Short
        Dim i0 As Short
        Dim anz As Short
        Dim bildlg() As berechnungbildgrenzen
        ReDim bildlg(1)
        Initialize(bildlg)

        Dim iKZ As Short
        ' iKZ is the bit mask tested on the start side and handed to Nachfolgerbldfeld. For "A" it
        ' is 0, so the And test below can never be positive and the start side is used as given.
        Select Case psKz
            Case "A"
                iKZ = 0
            Case "I"
                iKZ = 1
        End Select
        i0 = piStart

        If i0 > 0 Then
            i = i0
            If (Asc_C(BS0bldfelds(i).sKz) And iKZ) > 0 Then
                i = Nachfolgerbldfeld(i, iKZ, BS0bldfelds)
                ' The side that was skipped to also becomes the stop mark, so the walk ends when
                ' the successor chain comes back to the first side actually recorded.
                i0 = i
            End If
            ' The loop ends only when Nachfolgerbldfeld leads back to i0, so the sides must form a
            ' closed ring through it.
            Do
                anz = anz + 1
                ReDim Preserve bildlg(anz)
                Initialize(bildlg)
                bildlg(anz).typ = BS0bldfelds(i).sTyp
                bildlg(anz).kurs = BS0bldfelds(i).sKurs
                bildlg(anz).ptr = BS0bldfelds(i).iPtr
                bildlg(anz).abzug = 0.0#
                Select Case psKz
                    Case "A"
                        bildlg(anz).koord = BS0bldfelds(i).tEinlg.Clone            '1.95
                    Case "I"
                        bildlg(anz).koord = BS0bldfelds(i).tInnen.Clone            '1.95
                End Select
                ' Unlike GRZ_allgfeld, this routine loads arc centre and radius for every arc
                ' side, whatever psAuswert is.
                If bildlg(anz).ptr > 0 Then
                    bildlg(anz).mpx = BSbogen(bildlg(anz).ptr).mpx '5.94
                    bildlg(anz).mpy = BSbogen(bildlg(anz).ptr).mpy '5.94
                    bildlg(anz).radius = BSbogen(bildlg(anz).ptr).radius '5.94
                End If
                i = Nachfolgerbldfeld(i, iKZ, BS0bldfelds)
            Loop Until i = i0
        End If

        'Rahmen ermitteln
        RahmenGrenzen("X", "<", ptMinmax.ax, anz, bildlg)             '5.95
        RahmenGrenzen("X", ">", ptMinmax.ex, anz, bildlg)            '5.95
        RahmenGrenzen("Y", "<", ptMinmax.ay, anz, bildlg)             '5.95
        RahmenGrenzen("Y", ">", ptMinmax.ey, anz, bildlg)            '5.95

        If InStr("QL", psAuswert) > 0 Then
            GRZ_lfmqm(psAuswert, pbRechteck, anz, bildlg, peQm, peLfm, piStueckart)
        End If

        csFehlerzeile = alterFZ
    End Sub

    ''' <summary>
    ''' Builds the outline of a frame ring of Tblendrahmen sides. kz "A" uses the outer coordinates
    ''' and typ with no deduction; kz "I" uses the inner coordinates, sTypER as shape type and
    ''' eBreiteER as deduction. For "I", GRZ_Blendrahmen_MitWechselprofilen is tried first, and when
    ''' it succeeds its results stand. A frame that ends up with a single recorded side gets kurs
    ''' "9" before the bounds are taken.
    ''' </summary>
    Public Sub GRZ_blendrahmen(ByRef piStart As Short, ByRef minmax As echtkoord, ByRef BS0bld() As Tblendrahmen, ByRef kz As String, ByRef auswert As String, ByRef qm As Single, ByRef lfm As Single, ByRef stueckart As Short, Optional ByRef pbRechteck As Boolean = False)
        ' Zweck  : Generelle Berechnung der lfm/qm aufgrund von Rahmen
        '*-----------------------------------------------------------------------------

        Dim alterFZ As Integer
        alterFZ = csFehlerzeile
        csFehlerzeile = klModulID + 006

        Dim i As Short
        Dim anz As Short
        Dim bildlg() As berechnungbildgrenzen
        ReDim bildlg(1)
        Initialize(bildlg)

        'V0609
        If kz = "I" Then
            If GRZ_Blendrahmen_MitWechselprofilen(piStart, minmax, BS0bld, auswert, qm, lfm, stueckart) Then
                csFehlerzeile = alterFZ
                Exit Sub
            End If
        End If

        i = piStart
        qm = 0.0
        lfm = 0.0

        Dim iKZ As Short
        Select Case kz
            Case "A"
                iKZ = 0
            Case "I"
                iKZ = 1
        End Select

        If i > 0 Then
            Dim i0 As Short
            i0 = i
            ' Here i holds the stop mark and i0 the moving index, the reverse of GRZ_bldfeld. Both
            ' are moved together when the start side is skipped.
            If (Asc_C(BS0bld(i0).kz) And iKZ) > 0 Then '14.11.95
                i0 = Nachfolgerbld(i0, iKZ, BS0bld) '14.11.95
                i = i0
            End If
            Do
                ' For "A", a side whose kz has bit 128 set is left out but the walk still moves
                ' past it, so anz can end below the number of sides in the ring. For "I", every
                ' side reached by the walk is recorded.
                If kz <> "A" Or (Asc_C(BS0bld(i0).kz) And 128) = 0 Then       '5.94
                    anz = anz + 1
                    ReDim Preserve bildlg(anz)
                    Initialize(bildlg)
                    If kz = "A" Then
                        bildlg(anz).typ = BS0bld(i0).typ
                    Else
                        bildlg(anz).typ = BS0bld(i0).sTypER
                    End If
                    bildlg(anz).kurs = BS0bld(i0).kurs
                    If kz = "A" Then
                        bildlg(anz).koord = BS0bld(i0).aussen.Clone
                        bildlg(anz).abzug = 0
                    Else
                        bildlg(anz).koord = BS0bld(i0).innen.Clone
                        bildlg(anz).abzug = BS0bld(i0).eBreiteER
                        ' With bit 64 set, GRZ_Blendrahmen_Identitaet rebuilds the inner segment
                        ' from the neighbouring sides' inner corners, replacing this side's own
                        ' innen values.
                        If (Asc_C(BS0bld(i0).kz) And 64) > 0 Then
                            GRZ_Blendrahmen_Identitaet(i0, bildlg(anz).koord, BS0bld)
                        End If
                    End If
                    bildlg(anz).ptr = BS0bld(i0).ptr
                    If auswert = "Q" And bildlg(anz).ptr > 0 Then
                        bildlg(anz).mpx = BSbogen(bildlg(anz).ptr).mpx        '5.94
                        bildlg(anz).mpy = BSbogen(bildlg(anz).ptr).mpy        '5.94
                        bildlg(anz).radius = BSbogen(bildlg(anz).ptr).radius  '5.94
                    End If
                End If
                i0 = Nachfolgerbld(i0, iKZ, BS0bld)
            Loop Until i0 = i
        End If

        '$$S4 Fall 1 Blendrahmen: kein Rahmen wegen der Breiten blOK
        If anz = 1 Then bildlg(anz).kurs = "9"c

        'Rahmen ermitteln
        RahmenGrenzen("X", "<", minmax.ax, anz, bildlg)               '5.95
        RahmenGrenzen("X", ">", minmax.ex, anz, bildlg)              '5.95
        RahmenGrenzen("Y", "<", minmax.ay, anz, bildlg)               '5.95
        RahmenGrenzen("Y", ">", minmax.ey, anz, bildlg)              '5.95

        If InStr("QL", auswert) > 0 Then
            GRZ_lfmqm(auswert, pbRechteck, anz, bildlg, qm, lfm, stueckart)
        End If

        csFehlerzeile = alterFZ
    End Sub

    ''' <summary>
    ''' Replaces ptKoord with a segment spanned between the inner coordinates of the previous and
    ''' the next frame side, with its direction set by this side's kurs. Kurs values other than "1",
    ''' "3", "5" and "7" leave ptKoord as passed. Example for kurs "1": a previous side whose inner
    ''' end is (60, 1140) and a next side whose inner start has y 60 give (60, 1140) to (60, 60), a
    ''' vertical line at the previous side's end x.
    ''' </summary>
    Public Sub GRZ_Blendrahmen_Identitaet(piIdx As Short, ByRef ptKoord As echtkoord, ByRef BS0bld() As Tblendrahmen)
        Dim alterFZ As Integer
        alterFZ = csFehlerzeile
        csFehlerzeile = klModulID + 007

        Dim piVor As Short
        Dim piNach As Short
        Dim iKL As Short = 1

        piVor = Vorgaengerbld(piIdx, iKL, BS0bld)
        ' iKL is set back to 1 before the second lookup, so the successor search uses the same
        ' mask as the predecessor search even if the first call changed it.
        iKL = 1
        piNach = Nachfolgerbld(piIdx, iKL, BS0bld)

        ' Kurs "3" gives a horizontal line at the previous side's end y, running to the next
        ' side's start x. Kurs "5" gives a vertical line at the next side's start x, from the
        ' previous end y to the next start y. Kurs "7" gives a horizontal line at the next side's
        ' start y, beginning at the previous side's end x.
        Select Case BS0bld(piIdx).kurs
            Case "1"c
                ptKoord.ax = BS0bld(piVor).innen.ex
                ptKoord.ay = BS0bld(piVor).innen.ey
                ptKoord.ex = ptKoord.ax
                ptKoord.ey = BS0bld(piNach).innen.ay
            Case "3"c
                ptKoord.ax = BS0bld(piVor).innen.ex
                ptKoord.ay = BS0bld(piVor).innen.ey
                ptKoord.ex = BS0bld(piNach).innen.ax
                ptKoord.ey = ptKoord.ay
            Case "5"c
                ptKoord.ay = BS0bld(piVor).innen.ey
                ptKoord.ax = BS0bld(piNach).innen.ax
                ptKoord.ex = ptKoord.ax
                ptKoord.ey = BS0bld(piNach).innen.ay
            Case "7"c
                ptKoord.ex = BS0bld(piNach).innen.ax
                ptKoord.ey = BS0bld(piNach).innen.ay
                ptKoord.ax = BS0bld(piVor).innen.ex
                ptKoord.ay = ptKoord.ey
        End Select

        csFehlerzeile = alterFZ
    End Sub

    ''' <summary>
    ''' Only sets the bounding box for an outline already held in ptBergrz, passing a count of 1 so
    ''' that just its first entry is read. No length or area is computed.
    ''' </summary>
    Public Sub GRZ_eineSeite(ByRef ptBergrz() As berechnungbildgrenzen, ByRef minmax As echtkoord)
        ' Zweck  : Generelle Berechnung der lfm/qm aufgrund von 1-Feld-Kopplung
        '*-----------------------------------------------------------------------------

        Dim alterFZ As Integer                                                          '4.95
        alterFZ = csFehlerzeile                                                         '4.95 13.02.96
        csFehlerzeile = klModulID + 008                                                 '4.95

        'Rahmen ermitteln
        RahmenGrenzen("X", "<", minmax.ax, 1, ptBergrz)                 '4.95
        RahmenGrenzen("X", ">", minmax.ex, 1, ptBergrz)                '4.95
        RahmenGrenzen("Y", "<", minmax.ay, 1, ptBergrz)                 '4.95
        RahmenGrenzen("Y", ">", minmax.ey, 1, ptBergrz)                '4.95

        csFehlerzeile = alterFZ                                                         '4.95
    End Sub

    ''' <summary>
    ''' Builds the outline of a sash field ring of Tfeldseite sides from a coordinate set chosen by
    ''' kz: "A" outer, "E" einlg, "I" inner, "L" tLicht, "G" the glass points and "B", "BH", "BK"
    ''' the beschax/beschay points. kz also chooses the skip mask, the shape type and arc pointer,
    ''' and the deduction. For "G" and the "B" variants, each segment runs from a side's own point
    ''' to the point of its successor, and for "G" kurs is recomputed from that pair.
    ''' </summary>
    Public Sub GRZ_feld(piStart As Integer, minmax As echtkoord, ByRef BS0felds() As Tfeldseite, kz As String, auswert As String, ByRef qm As Single, ByRef lfm As Single, ByRef stueckart As Short, Optional ByRef pbRechteck As Boolean = False)
        ' Datei  : ERF163.BAS
        ' Inhalt : GRZ_IVB621 - Generelle Berechnung der lfm/qm...
        '*-------------------------------------------------------------------------------------
        ' Datum  : 22.11.1995
        '*-------------------------------------------------------------------------------------

        Dim alterFZ As Integer                                                          '4.95
        alterFZ = csFehlerzeile                                                         '4.95 13.02.96
        csFehlerzeile = klModulID + 010                                                 '4.95

        Dim i As Integer, i0 As Integer, i1 As Integer
        Dim start As Integer
        Dim anz As Short
        Dim bildlg() As berechnungbildgrenzen
        ReDim bildlg(1)
        Initialize(bildlg)

        Dim iKZ As Integer

        start = piStart
        qm = 0.0
        lfm = 0.0
        ' The masks are bits tested against the start side's kz and passed to Nachfolgerflg. 132
        ' is bits 128 and 4 together, so a "B" start side with either bit set is skipped. An
        ' unlisted kz leaves iKZ at 0, so nothing is skipped and no coordinate set is copied.
        Select Case kz
            Case "A"
                iKZ = 4
            Case "E"
                iKZ = 2
            Case "I"
                iKZ = 1
            Case "L"
                iKZ = 1
            Case "G"
                iKZ = 32
            Case "B"
                iKZ = 132
            Case "BH"
                iKZ = 132
            Case "BK"
                iKZ = 132
        End Select

        If start > 0 Then
            i0 = start
            If (Asc_C(BS0felds(i0).kz) And iKZ) > 0 Then '14.11.95
                i0 = Nachfolgerflg(i0, iKZ, BS0felds, False) '14.11.95
                start = i0
            End If
            Do
                anz = anz + 1
                ReDim Preserve bildlg(anz)
                Initialize(bildlg)
                bildlg(anz).kurs = BS0felds(i0).kurs
                bildlg(anz).ptr = BS0felds(i0).ptr
                Select Case kz
                    Case "A", "B", "BH", "BK"
                        bildlg(anz).typ = BS0felds(i0).typ
                    Case "I"
                        ' When the inner shape type differs from typ, kurs is recomputed from the
                        ' inner segment by Richtung with zero tolerance, instead of taking the
                        ' side's stored kurs.
                        If BS0felds(i0).sTypiER <> BS0felds(i0).typ Then
                            bildlg(anz).kurs = CChar(Richtung(BS0felds(i0).innen.ax, BS0felds(i0).innen.ay, BS0felds(i0).innen.ex, BS0felds(i0).innen.ey, 0.0))
                        End If
                        bildlg(anz).typ = BS0felds(i0).sTypiER
                        bildlg(anz).ptr = BS0felds(i0).iPtrI
                    Case "L"
                        '11.06.1996
                        If BS0felds(i0).sTypiER <> BS0felds(i0).typ Then
                            bildlg(anz).kurs = CChar(Richtung(BS0felds(i0).innen.ax, BS0felds(i0).innen.ay, BS0felds(i0).innen.ex, BS0felds(i0).innen.ey, 0.0))
                        End If
                        bildlg(anz).typ = BS0felds(i0).sTypiER
                        bildlg(anz).ptr = BS0felds(i0).iPtrL
                    ' This branch covers "E", "G" and any unlisted kz. Here the einlg segment
                    ' decides kurs whenever sTypER differs from typ.
                    Case Else
                        If BS0felds(i0).sTypER <> BS0felds(i0).typ Then
                            bildlg(anz).kurs = CChar(Richtung(BS0felds(i0).einlg.ax, BS0felds(i0).einlg.ay, BS0felds(i0).einlg.ex, BS0felds(i0).einlg.ey, 0.0))
                        End If
                        bildlg(anz).typ = BS0felds(i0).sTypER
                End Select
                bildlg(anz).abzug = 0.0
                If kz = "A" Then
                    bildlg(anz).koord = BS0felds(i0).aussen.Clone         '5.94
                ElseIf kz = "E" Then
                    bildlg(anz).koord = BS0felds(i0).einlg.Clone         '5.94
                    bildlg(anz).abzug = BS0felds(i0).eBreiteER
                ElseIf kz = "I" Then
                    bildlg(anz).koord = BS0felds(i0).innen.Clone         '5.94
                    ' The inner deduction adds both widths: eBreiteER 68 and eEinlbrER 20 give 88.
                    ' "E" takes eBreiteER alone, and the other sets keep 0 unless a "B" variant
                    ' sets a value below.
                    bildlg(anz).abzug = BS0felds(i0).eBreiteER + BS0felds(i0).eEinlbrER
                ElseIf kz = "L" Then
                    bildlg(anz).koord = BS0felds(i0).tLicht.Clone         '5.94
                ElseIf kz = "G" Then
                    bildlg(anz).koord.ax = BS0felds(i0).glasax
                    bildlg(anz).koord.ay = BS0felds(i0).glasay
                    ' i1 is the next side under the same mask. Its glass point closes this
                    ' segment, so the segments chain point to point around the field.
                    i1 = Nachfolgerflg(i0, iKZ, BS0felds, False)
                    bildlg(anz).koord.ex = BS0felds(i1).glasax
                    bildlg(anz).koord.ey = BS0felds(i1).glasay
                    bildlg(anz).ptr = BS0felds(i0).gptr '5.94
                    ' This kurs is derived from the new segment with tolerance 0.001, where the
                    ' other recomputations in this routine use 0.
                    bildlg(anz).kurs = CChar(Richtung(bildlg(anz).koord.ax, bildlg(anz).koord.ay, bildlg(anz).koord.ex, bildlg(anz).koord.ey, 0.001))     '5.94
                ElseIf Left(kz, 1) = "B" Then
                    bildlg(anz).koord.ax = BS0felds(i0).beschax              '5.94
                    bildlg(anz).koord.ay = BS0felds(i0).beschay              '5.94
                    i1 = Nachfolgerflg(i0, iKZ, BS0felds, False)
                    bildlg(anz).koord.ex = BS0felds(i1).beschax              '5.94
                    bildlg(anz).koord.ey = BS0felds(i1).beschay              '5.94
                    ' The "B" deductions are looked up only when stdptr is positive. "BH" reads
                    ' ebeschl through iStdA when that index is positive. "BK" follows stdptr
                    ' through SSKhpv, SSKhp and iPtrFalzKz(2) to eFaBeschlag. Plain "B" keeps 0.
                    If BS0felds(i0).stdptr > 0 Then
                        If Right(kz, 1) = "H" Then
                            If (BS0felds(i0).iStdA > 0) Then                '$$4
                                bildlg(anz).abzug = SSHflga(BS0felds(i0).iStdA).ebeschl  '$$4
                            End If
                        ElseIf Right(kz, 1) = "K" Then
                            bildlg(anz).abzug = SSKhpfakz(SSKhp(SSKhpv(BS0felds(i0).stdptr).iPtrHP).iPtrFalzKz(2)).eFaBeschlag '$$4
                        End If
                    End If
                End If
                If auswert = "Q" And bildlg(anz).ptr > 0 Then
                    bildlg(anz).mpx = BSbogen(bildlg(anz).ptr).mpx '5.94
                    bildlg(anz).mpy = BSbogen(bildlg(anz).ptr).mpy '5.94
                    bildlg(anz).radius = BSbogen(bildlg(anz).ptr).radius '5.94
                End If
                ' The walk advances with the same mask as the skip test, so it stays on the sides
                ' chosen for this kz and ends on reaching start.
                i0 = Nachfolgerflg(i0, iKZ, BS0felds, False)
            Loop Until i0 = start
        End If

        'Rahmen ermitteln
        RahmenGrenzen("X", "<", minmax.ax, anz, bildlg)
        RahmenGrenzen("X", ">", minmax.ex, anz, bildlg)
        RahmenGrenzen("Y", "<", minmax.ay, anz, bildlg)              '112
        RahmenGrenzen("Y", ">", minmax.ey, anz, bildlg)             '5.95

        If InStr("QL", auswert) > 0 Then
            GRZ_lfmqm(auswert, pbRechteck, anz, bildlg, qm, lfm, stueckart)
        End If

        csFehlerzeile = alterFZ                                                         '4.95
    End Sub

    ''' <summary>
    ''' Builds the outline of an intermediate frame from the first BS0zzwbld entries of BS0zwbld,
    ''' taken in index order rather than along a successor ring. kz chooses the mask of entries to
    ''' leave out and the coordinate set: "L" luft, "A" aufdp, "B" aussen, and innen for "I" and
    ''' anything else. For "L" and "A" the arc pointer may come from lptr, depending on durchlauf
    ''' and the CSaftmerk settings.
    ''' </summary>
    Public Sub GRZ_fenster(ByRef durchlauf As Short, ByRef BS0zzwbld As Short, ByRef BS0zwbld() As Tzwblendrahmen, ByRef minmax As echtkoord, ByRef kz As String, ByRef auswert As String, ByRef qm As Single, ByRef lfm As Single, ByRef stueckart As Short, Optional ByRef pbRechteck As Boolean = False)
        ' Projekt: BAU40
        ' Modul  : erf163.bas
        ' Zweck  : Generelle Berechnung der lfm/qm aufgrund von Sprossenteilung und Blendrahmen
        ' Datum  : 22.11.95

        Dim alterFZ As Integer                                                          '4.95
        alterFZ = csFehlerzeile                                                         '4.95 13.02.96
        csFehlerzeile = klModulID + 012                                                 '4.95

        Dim i As Short
        Dim anz As Short
        Dim bildlg() As berechnungbildgrenzen
        ReDim bildlg(1)
        Initialize(bildlg)

        Dim iKZ As Short, lAblVar As Boolean

        qm = 0.0
        lfm = 0.0
        Select Case kz
            Case "B"
                iKZ = 2
            Case "I"
                iKZ = 1
            Case "L", "A"
                iKZ = 4
        End Select

        For i = 1 To BS0zzwbld
            ' An entry is taken when its kz has the mask bit clear. An unlisted kz leaves iKZ at
            ' 0, so every entry is taken.
            If (Asc_C(BS0zwbld(i).kz) And iKZ) = 0 Then
                anz = anz + 1
                ReDim Preserve bildlg(anz)
                Initialize(bildlg)
                bildlg(anz).typ = BS0zwbld(i).typ
                bildlg(anz).kurs = BS0zwbld(i).kurs

                If kz = "L" Then
                    bildlg(anz).koord = BS0zwbld(i).luft.Clone         '5.94
                ElseIf kz = "A" Then
                    bildlg(anz).koord = BS0zwbld(i).aufdp.Clone         '5.94
                ElseIf kz = "B" Then
                    bildlg(anz).koord = BS0zwbld(i).aussen.Clone         '5.94
                Else
                    bildlg(anz).koord = BS0zwbld(i).innen.Clone         '5.94
                    ' With bit 16 set, GRZ_Fenster_Identitaet rebuilds the inner segment from the
                    ' neighbouring entries, offset by this entry's breite.
                    If (Asc_C(BS0zwbld(i).kz) And 16) > 0 Then
                        GRZ_Fenster_Identitaet(i, bildlg(anz).koord, BS0zwbld)
                    End If
                End If

                ' In the first pass with a wood or wood-aluminium material, steuaufdH decides;
                ' otherwise steuaufdK decides. lAblVar is never cleared inside the loop, but it
                ' depends only on values the loop does not change, so it holds the same value for
                ' every entry.
                If durchlauf = 1 And CSaftmerk.material.IsWoodOrWoodAluminum Then
                    If CSaftmerk.steuaufdH = "I" Then lAblVar = True
                Else
                    If CSaftmerk.steuaufdK = "I" Then lAblVar = True
                End If
                bildlg(anz).abzug = 0
                ' With lAblVar set, "L" and "A" take the arc pointer from lptr and keep a zero
                ' deduction. Otherwise ptr is used, and only "I" deducts the entry's breite.
                If (lAblVar And (kz = "L" Or kz = "A")) Then
                    bildlg(anz).ptr = BS0zwbld(i).lptr              'V036.20.09.00
                Else
                    bildlg(anz).ptr = BS0zwbld(i).ptr
                    If kz = "I" Then bildlg(anz).abzug = BS0zwbld(i).breite
                End If

                If auswert = "Q" And bildlg(anz).ptr > 0 Then
                    bildlg(anz).mpx = BSbogen(bildlg(anz).ptr).mpx '5.94
                    bildlg(anz).mpy = BSbogen(bildlg(anz).ptr).mpy '5.94
                    bildlg(anz).radius = BSbogen(bildlg(anz).ptr).radius '5.94
                End If
            End If
        Next

        'Rahmen ermitteln
        RahmenGrenzen("X", "<", minmax.ax, anz, bildlg)
        RahmenGrenzen("X", ">", minmax.ex, anz, bildlg)
        RahmenGrenzen("Y", "<", minmax.ay, anz, bildlg)
        RahmenGrenzen("Y", ">", minmax.ey, anz, bildlg)
        If InStr("QL", auswert) > 0 Then
            GRZ_lfmqm(auswert, pbRechteck, anz, bildlg, qm, lfm, stueckart)
        End If

        csFehlerzeile = alterFZ                                                         '4.95
    End Sub

    ''' <summary>
    ''' Counterpart of GRZ_Blendrahmen_Identitaet for intermediate frame entries. ptKoord becomes a
    ''' segment between the inner coordinates of the previous and next entries, with one coordinate
    ''' offset by the entry's breite (pTiefe). Example for kurs "1": a next entry whose inner start
    ''' x is 100 and a breite of 40 give a vertical line at x 140, from the previous entry's end y
    ''' to the next entry's start y. Other kurs values leave ptKoord as passed.
    ''' </summary>
    Public Sub GRZ_Fenster_Identitaet(piIdx As Short, ByRef ptKoord As echtkoord, ByRef BS0zwbld() As Tzwblendrahmen)
        Dim alterFZ As Integer
        alterFZ = csFehlerzeile
        csFehlerzeile = klModulID + 013

        Dim piVor As Short
        Dim piNach As Short
        Dim iKL As Short = 1
        Dim pTiefe As Single = BS0zwbld(piIdx).breite
        Dim pnr As Short
        Dim idx As Short

        For idx = 1 To BSiz.idbp
            If BSidbp(idx).bldnr = piIdx Then
                pnr = BSidbp(idx).pnr
                Exit For
            End If
        Next idx

        piVor = Vorgaengerzwbld(piIdx, iKL, BS0zwbld)
        iKL = 1
        piNach = Nachfolgerzwbld(piIdx, iKL, BS0zwbld)

        ' Kurs "3" places the line at the next entry's start y minus breite. Kurs "5" places it at
        ' the previous entry's end x minus breite. Kurs "7" places it at the previous entry's end
        ' y plus breite. In each case the line's other coordinates come from the neighbours'
        ' corner values.
        Select Case BS0zwbld(piIdx).kurs
            Case "1"c
                ptKoord.ax = BS0zwbld(piNach).innen.ax + pTiefe
                ptKoord.ay = BS0zwbld(piVor).innen.ey
                ptKoord.ex = ptKoord.ax
                ptKoord.ey = BS0zwbld(piNach).innen.ay
            Case "3"c
                ptKoord.ax = BS0zwbld(piVor).innen.ex
                ptKoord.ay = BS0zwbld(piNach).innen.ay - pTiefe
                ptKoord.ex = BS0zwbld(piNach).innen.ax
                ptKoord.ey = ptKoord.ay
            Case "5"c
                ptKoord.ax = BS0zwbld(piVor).innen.ex - pTiefe
                ptKoord.ay = BS0zwbld(piVor).innen.ey
                ptKoord.ex = ptKoord.ax
                ptKoord.ey = BS0zwbld(piNach).innen.ay
            Case "7"c
                ptKoord.ax = BS0zwbld(piVor).innen.ex
                ptKoord.ay = BS0zwbld(piVor).innen.ey + pTiefe
                ptKoord.ex = BS0zwbld(piNach).innen.ax
                ptKoord.ey = ptKoord.ay
        End Select

        csFehlerzeile = alterFZ
    End Sub

    ''' <summary>
    ''' Builds the outline of glass pane schbnr from its BSglasseite ring, starting at
    ''' BSglas(schbnr).aptr. It uses the light coordinates when pbLicht is set and the pane
    ''' coordinates otherwise. The measurements come back through optional ByRef parameters, so
    ''' callers that only need the bounds can leave them out. A pane without a positive aptr records
    ''' no sides.
    ''' </summary>
    Public Sub GRZ_glas(ByRef schbnr As Short, ByRef minmax As echtkoord, ByRef auswert As String, Optional ByRef qm As Single = 0, Optional ByRef lfm As Single = 0, Optional ByRef stueckart As Short = 0, Optional ByRef pbLicht As Boolean = False, Optional ByRef pbRechteck As Boolean = False)

        Dim alterFZ As Integer                                                          '4.95
        alterFZ = csFehlerzeile                                                         '4.95 13.02.96
        csFehlerzeile = klModulID + 014                                                 '4.95

        Dim i As Short, i1 As Short, anz As Short, ikz As Short
        Dim bildlg() As berechnungbildgrenzen
        ReDim bildlg(1)
        Initialize(bildlg)

        ' pbLicht sets both the skip mask and the coordinate set. The mask is 1 for light and 0
        ' otherwise, and with 0 no start side is skipped.
        If pbLicht Then                                                                 '20.10.2008 V141
            ikz = 1                                                                     '20.10.2008 V141
        Else
            ikz = 0                                                                     '20.10.2008 V141
        End If
        qm = 0.0
        lfm = 0.0
        i1 = BSglas(schbnr).aptr
        If i1 > 0 Then
            i = i1
            If (Asc_C(BSglasseite(i).kz) And ikz) > 0 Then '14.11.95
                i = NachfolgerGlasseite(i, ikz) '14.11.95
                i1 = i
            End If
            Do
                anz = anz + 1
                ReDim Preserve bildlg(anz)
                Initialize(bildlg)
                bildlg(anz).typ = BSglasseite(i).typ
                If pbLicht Then                                                                 '20.10.2008 V141
                    bildlg(anz).koord = BSglasseite(i).tLicht.Clone          '5.94
                Else
                    bildlg(anz).koord = BSglasseite(i).tKoord.Clone          '5.94
                End If
                bildlg(anz).kurs = BSglasseite(i).sKurs
                bildlg(anz).ptr = BSglasseite(i).bptr
                If auswert = "Q" And bildlg(anz).ptr > 0 Then
                    bildlg(anz).mpx = BSbogen(bildlg(anz).ptr).mpx        '5.94
                    bildlg(anz).mpy = BSbogen(bildlg(anz).ptr).mpy        '5.94
                    bildlg(anz).radius = BSbogen(bildlg(anz).ptr).radius  '5.94

                    '20.10.2008 V141 wichtig f.d. Flgl.-Prfg. das Licht-Radius zu korrigieren
                    If pbLicht Then
                        If BSglasseite(i).typ = "a" Then
                            bildlg(anz).radius = bildlg(anz).radius + BSglasseite(i).abzglas
                        Else
                            bildlg(anz).radius = bildlg(anz).radius - BSglasseite(i).abzglas
                        End If
                    End If
                End If

                i = NachfolgerGlasseite(i, ikz) '14.11.95
            Loop Until i = i1

            '$$S4 Fall 1 Glasviereck: kein Rahmen wegen der Breiten blOK
            If anz = 1 Then bildlg(1).kurs = "9"c
        End If

        'Rahmen ermitteln
        RahmenGrenzen("X", "<", minmax.ax, anz, bildlg)
        RahmenGrenzen("X", ">", minmax.ex, anz, bildlg)
        RahmenGrenzen("Y", "<", minmax.ay, anz, bildlg)
        RahmenGrenzen("Y", ">", minmax.ey, anz, bildlg)
        If InStr("QL", auswert) > 0 Then
            GRZ_lfmqm(auswert, pbRechteck, anz, bildlg, qm, lfm, stueckart)

            ' When GRZ_lfmqm left stueckart at 0 and the pane has more than four sides, bit 8 is
            ' set here. stueckart is not cleared in this routine, so a non-zero value from the
            ' caller also prevents this.
            If stueckart = 0 And anz > 4 Then stueckart = 8 '$$4 03.04.96
        End If

        csFehlerzeile = alterFZ                                                         '4.95
    End Sub

    ''' <summary>
    ''' Finds the bounding box of a muntin field that may hold a vertical variant (piAnzS,
    ''' piVarPtrS) and a horizontal variant (piAnzw, piVarPtrW). GRZ_Sprossentyp turns each present
    ''' variant into "X" or "S", and an absent one becomes " ". The resulting pair of letters
    ''' chooses the plain field outline (GRZ_sprossenfeld), the outline with muntin deductions
    ''' (GRZ_SPRR_Berechnung via GRZ_allgfeld), or a mix of both. No length or area is produced, and
    ''' piFehler returns the error code from GRZ_SPRR_Berechnung.
    ''' </summary>
    Public Sub GRZ_KombiSprossenfeld(ByRef piAnzS As Short, ByRef piVarPtrS As Short, ByRef piAnzw As Short, ByRef piVarPtrW As Short, ByRef piSprFeldNr As Short, ByRef ptMinmax As echtkoord, ByRef piFehler As Short, ByRef BS0felds() As Tfeldseite, Optional ByRef pbGllLicht As Boolean = False)
        Dim altefz As Integer
        altefz = csFehlerzeile
        csFehlerzeile = klModulID + 016

        Dim iAnzTemp As Short
        Dim iSysPtr As Short
        Dim lHolz As Boolean
        Dim sTypS As String = ""
        Dim sTypW As String = ""

        Dim ptMinMaxSLic As New echtkoord
        Dim ptMinMaxWLic As New echtkoord

        'Generelle gültige Variablen setzen
        piFehler = 0

        'Materialanalyse Holz oder KS
        If CSaftmerk.material.IsWoodOrWoodAluminum Then
            lHolz = True
        End If

        'Fall 1: Ein oder mehrere Vertikale
        If piAnzS > 0 Then
            ' iSysPtr is shared by both calls and is written only when a result is "X". So with
            ' "XS" it keeps the vertical variant's pointer, with "SX" the horizontal one's, and
            ' with "XX" the horizontal call's value wins.
            sTypS = GRZ_Sprossentyp(lHolz, piVarPtrS, iSysPtr)
        Else
            sTypS = " "
        End If

        'Fall 2: Ein oder mehrere Horizontale
        If piAnzw > 0 Then
            sTypW = GRZ_Sprossentyp(lHolz, piVarPtrW, iSysPtr)
        Else
            sTypW = " "
        End If

        'für allg. Berechnung brauchen wir einen Variant um die allg. Variable zu übergeben
        Dim feld() As koordinatenfeld
        ReDim feld(1)
        Initialize(feld)

        ' Two blanks match no case, so ptMinmax is left as passed.
        Select Case sTypS & sTypW
            'Fall 0:       Nur Sprossenrahmen vorhanden
            Case "SS", " S", "S "
                GRZ_sprossenfeld(piSprFeldNr, ptMinmax, pbGllLicht)
            'Fall 1: Nur Vertikale vorhanden oder 2 oder mehr Vert. + Hor.
            Case "XX", " X", "X "
                '$$4 Fix zur 431 I 23.11.95
                iAnzTemp = 0
                GRZ_SPRR_Berechnung(lHolz, iSysPtr, piSprFeldNr, iAnzTemp, feld, piFehler)
                ' The blank auswert limits GRZ_allgfeld to the bounds step, so the zeros passed
                ' for qm, lfm and stueckart are not filled.
                GRZ_allgfeld(iAnzTemp, feld, ptMinmax, " ", 0, 0, 0)
            'Fall 2: 1 oder 2 Horizontale oder oder 2 oder mehr Vert. + Hor.
            Case "XS", "SX"
                GRZ_sprossenfeld(piSprFeldNr, ptMinMaxWLic, pbGllLicht)

                iAnzTemp = 0
                ReDim feld(1)
                Initialize(feld)
                GRZ_SPRR_Berechnung(lHolz, iSysPtr, piSprFeldNr, iAnzTemp, feld, piFehler)
                GRZ_allgfeld(iAnzTemp, feld, ptMinMaxSLic, " ", 0, 0, 0)

                ' The mixed case combines the two boxes. When the vertical variant is "X", the x
                ' range comes from the deduction-based outline (ptMinMaxSLic) and the y range from
                ' the plain field outline (ptMinMaxWLic). Otherwise the axes are swapped.
                If sTypS = "X" Then
                    ptMinmax.ax = ptMinMaxSLic.ax
                    ptMinmax.ex = ptMinMaxSLic.ex
                    ptMinmax.ay = ptMinMaxWLic.ay
                    ptMinmax.ey = ptMinMaxWLic.ey
                Else
                    ptMinmax.ax = ptMinMaxWLic.ax
                    ptMinmax.ex = ptMinMaxWLic.ex
                    ptMinmax.ay = ptMinMaxSLic.ay
                    ptMinmax.ey = ptMinMaxSLic.ey
                End If

        End Select

        csFehlerzeile = altefz
    End Sub

    ''' <summary>
    ''' Computes the perimeter lfm and, for auswert "Q", the area qm of the outline in
    ''' ptBergrz(1..anz), and reports through rechteck whether the outline passed the rectangle
    ''' test. It handles three cases: a four-sided rectangle; a full circle, meaning one side, or
    ''' two arcs for which Schnittkreiskreis returns -1; and any other outline, whose straight and
    ''' arc lengths are summed and whose area comes from QUAM_berechnung. stueckart is only ORed
    ''' with 8 or 16 here and never cleared.
    ''' </summary>
    Public Sub GRZ_lfmqm(auswert As String, ByRef rechteck As Boolean, ByRef anz As Short, ByRef ptBergrz() As berechnungbildgrenzen, ByRef qm As Single, ByRef lfm As Single, ByRef stueckart As Short)
        ' Projekt: BAU40
        ' Modul  : erf696.bas
        ' Zweck  : Generelle Berechnung der lfm/qm aufgrund von Rahmen
        ' Datum  : 22.11.95

        Dim alterFZ As Integer                                                          '4.95
        alterFZ = csFehlerzeile                                                         '4.95 13.02.96
        csFehlerzeile = klModulID + 018                                                 '4.95

        Dim i As Short
        Dim ecke As Single
        Dim complement As Boolean
        Dim stpx As Single, stpy As Single, stpx2 As Single, stpy2 As Single
        Dim tp As String = ""
        Dim tpkz As String = ""

        ' rechteck starts False, so a non-rectangle outline reports False to the caller even if
        ' True was passed in.
        rechteck = False               'anfangs. keine Ecken vorhanden
        If anz = 4 Then
            'ob die Elemente des Bildes ein Rechteck bilden
            For i = 1 To 4
                tp = tp + ptBergrz(i).typ.ToString()
                tpkz = tpkz + ptBergrz(i).kurs.ToString()
            Next
            ' All four sides must be straight ("l"), and the four kurs characters must occur in
            ' "1357135". That means a rotation of 1-3-5-7, such as "3571" or "7135"; "1375" and
            ' "1111" fail.
            If tp = "llll" And InStr("1357135", tpkz) > 0 Then  '5.94 kz L L L L - rechte Winkel
                rechteck = True
            End If
        End If

        If rechteck Then
            ' Only the first two sides are measured. When side 1 has kurs "1" or "5", its y extent
            ' and side 2's x extent are used; otherwise the roles swap. Example: side 1 from (0,0)
            ' to (0,1200) and side 2 from (0,1200) to (800,1200) give lfm 2*1200 + 2*800 = 4000
            ' and qm 1200*800 = 960000, which the scaling below turns into 4.0 and 0.96.
            If InStr("15", Left(tpkz, 1)) > 0 Then
                lfm = Math.Abs(ptBergrz(1).koord.ey - ptBergrz(1).koord.ay) * 2 + Math.Abs(ptBergrz(2).koord.ex - ptBergrz(2).koord.ax) * 2  '14.11.95
                If auswert = "Q" Then '14.11.95
                    qm = Math.Abs(ptBergrz(1).koord.ey - ptBergrz(1).koord.ay) * Math.Abs(ptBergrz(2).koord.ex - ptBergrz(2).koord.ax) '14.11.95
                End If
            Else
                lfm = Math.Abs(ptBergrz(1).koord.ex - ptBergrz(1).koord.ax) * 2 + Math.Abs(ptBergrz(2).koord.ey - ptBergrz(2).koord.ay) * 2
                If auswert = "Q" Then '14.11.95
                    qm = Math.Abs(ptBergrz(1).koord.ex - ptBergrz(1).koord.ax) * Math.Abs(ptBergrz(2).koord.ey - ptBergrz(2).koord.ay)
                End If
            End If
        Else
            lfm = 0
            complement = False
            'Falls 2 Bogenstücke, überprüfen ob Kreis
            If anz = 2 Then '14.11.95
                If ptBergrz(1).typ <> "l" And ptBergrz(2).typ <> "l" Then
                    If Schnittkreiskreis(ptBergrz(1).mpx, ptBergrz(1).mpy, ptBergrz(1).radius, ptBergrz(2).mpx, ptBergrz(2).mpy, ptBergrz(2).radius, stpx, stpy, stpx2, stpy2, 1.0, False, 0.5!) = -1 Then
                        'Kreis
                        complement = True
                    End If
                End If
            End If
            'Behandlung Kreise und Bögen
            If anz = 1 Or complement Then '14.11.95
                ' A full circle uses the first side's radius for both results and sets qm even
                ' when auswert is "L". Example: radius 500 gives lfm 3141.593 and qm 785398.25,
                ' which become 3.141593 and about 0.785 after scaling.
                lfm = 6.283186 * ptBergrz(1).radius
                qm = 3.141593 * ptBergrz(1).radius * ptBergrz(1).radius
                stueckart = stueckart Or 16 '01.01.00
            Else
                '3.95: Quadratfläche
                For i = 1 To anz                                            '14.11.95
                    ' A straight side adds its end-to-end distance from AbstandAnachB. A straight
                    ' side with kurs "2", "4", "6" or "0" also sets bit 8 of stueckart.
                    If ptBergrz(i).typ = "l" Then                           '14.11.95
                        lfm = lfm + AbstandAnachB(ptBergrz(i).koord.ax, ptBergrz(i).koord.ay, ptBergrz(i).koord.ex, ptBergrz(i).koord.ey) '14.11.95
                        'bei Dreieck oder Sechseck ist komplizierter
                        If InStr("2460", ptBergrz(i).kurs.ToString()) > 0 Then stueckart = stueckart Or 8 '01.01.00
                    Else
                        '$$S4 Fall NR/PAS Bogenwinkel nutzen
                        ecke = BOG_oeffnungswinkel(ptBergrz(i).typ.ToString(), ptBergrz(i).mpx, ptBergrz(i).mpy, ptBergrz(i).koord.ax, ptBergrz(i).koord.ay, ptBergrz(i).koord.ex, ptBergrz(i).koord.ey) '14.11.95
                        ' Arc length is the radius times the opening angle, taken as degrees and
                        ' converted with pi/180. Example: radius 400 and 90 give
                        ' 400*3.141593*90/180 = 628.32. Every arc side sets bit 16.
                        lfm = lfm + ptBergrz(i).radius * 3.141593 * ecke / 180 '14.11.95
                        stueckart = stueckart Or 16 '14.11.95
                    End If
                Next
                If auswert = "Q" Then '14.11.95
                    ' QUAM_berechnung receives the whole outline to compute the area. With auswert
                    ' "L", qm keeps the value it came in with on this path.
                    QUAM_berechnung(anz, ptBergrz, qm)
                End If
            End If
        End If

        ' The scaling applies on every path, so coordinates in millimetres give metres and square
        ' metres: 4000 becomes 4.0 and 960000 becomes 0.96.
        lfm /= 1000                                                     '114
        qm /= 1000000

        csFehlerzeile = alterFZ                                                         '4.95
    End Sub

    ''' <summary>
    ''' Sets only the bounding box of muntin field sprfeldnr. It walks BSsprfeldseite from
    ''' BSsprfeld(sprfeldnr).fptr along wptr until it is back at the start, so fptr must point into
    ''' a closed ring. Without pbGllLicht, each segment runs from a side's point to the next side's
    ''' point; with it, the stored tLicht segment and iPtrL are used. No side is skipped, no arc
    ''' data is loaded, and no length or area is computed.
    ''' </summary>
    Public Sub GRZ_sprossenfeld(ByRef sprfeldnr As Short, ByRef minmax As echtkoord, Optional ByRef pbGllLicht As Boolean = False)
        ' Projekt: BAU40
        ' Modul  : erf697.bas
        ' Zweck  : Generelle Berechnung der lfm/qm aufgrund von Flügelteilung + T5/V08
        ' Datum  : 22.11.95

        Dim alterFZ As Integer
        alterFZ = csFehlerzeile
        csFehlerzeile = klModulID + 020

        Dim i As Short, i0 As Short, i1 As Short, anz As Short
        Dim bildlg() As berechnungbildgrenzen
        ReDim bildlg(1)
        Initialize(bildlg)

        i0 = BSsprfeld(sprfeldnr).fptr
        i = i0
        Do
            anz = anz + 1
            ReDim Preserve bildlg(anz)
            Initialize(bildlg)
            bildlg(anz).typ = BSsprfeldseite(i).typ
            bildlg(anz).kurs = BSsprfeldseite(i).kurs
            i1 = BSsprfeldseite(i).wptr

            If pbGllLicht Then                                                  '20.10.2008 V141
                bildlg(anz).koord = BSsprfeldseite(i).tLicht.Clone
                bildlg(anz).ptr = BSsprfeldseite(i).iPtrL
            Else
                bildlg(anz).koord.ax = BSsprfeldseite(i).ax
                bildlg(anz).koord.ay = BSsprfeldseite(i).ay
                bildlg(anz).koord.ex = BSsprfeldseite(i1).ax
                bildlg(anz).koord.ey = BSsprfeldseite(i1).ay         '5.94
                bildlg(anz).ptr = BSsprfeldseite(i).ptr
            End If

            bildlg(anz).abzug = 0.0
            i = i1
        Loop Until i0 = i

        'Rahmen ermitteln
        RahmenGrenzen("X", "<", minmax.ax, anz, bildlg)
        RahmenGrenzen("X", ">", minmax.ex, anz, bildlg)
        RahmenGrenzen("Y", "<", minmax.ay, anz, bildlg)
        RahmenGrenzen("Y", ">", minmax.ey, anz, bildlg)

        csFehlerzeile = alterFZ                                                         '4.95
    End Sub

    ''' <summary>
    ''' Builds the outline of muntin frame sprrnr from its BSvssprfeldseite ring. kz "A" uses the
    ''' ax/ay points and any other kz the ix/iy points, with each segment ending at the successor's
    ''' point. kurs is recomputed from every segment. When fptr is not positive, nothing is computed
    ''' and minmax, qm and lfm are left as passed.
    ''' </summary>
    Public Sub GRZ_sprossenrahmen(ByRef kz As String, ByRef sprrnr As Short, ByRef minmax As echtkoord, ByRef auswert As String, ByRef qm As Single, ByRef lfm As Single, ByRef stueckart As Short)
        ' Projekt: BAU40
        ' Modul  : erf162.bas
        ' Zweck  : Generelle Berechnung der lfm/qm aufgrund von Sprossenteilung und Blendrahmen
        ' Datum  : 22.11.95

        Dim alterFZ As Integer
        alterFZ = csFehlerzeile
        csFehlerzeile = klModulID + 022

        Dim i As Short, i0 As Short, i1 As Short, anz As Short
        Dim bildlg() As berechnungbildgrenzen
        ReDim bildlg(1)
        Initialize(bildlg)
        Dim iKZ As Short

        Select Case kz
            Case "A"
                iKZ = 0
            Case "I"
                iKZ = 1
        End Select

        i0 = BSvssprfeld(sprrnr).fptr
        If i0 > 0 Then
            i = i0
            ' A flagged start side is skipped only for "I" (mask 1). The same mask goes to
            ' ALLG_NachfolgerSprRahmen for the whole walk.
            If iKZ = 1 And (Asc_C(BSvssprfeldseite(i).kz) And iKZ) = iKZ Then
                i = ALLG_NachfolgerSprRahmen(i, iKZ, BSvssprfeldseite)
                i0 = i
            End If
            Do
                anz = anz + 1
                ReDim Preserve bildlg(anz)
                Initialize(bildlg)

                bildlg(anz).typ = BSvssprfeldseite(i).typ
                If kz = "A" Then
                    bildlg(anz).koord.ax = BSvssprfeldseite(i).ax
                    bildlg(anz).koord.ay = BSvssprfeldseite(i).ay
                Else
                    bildlg(anz).koord.ax = BSvssprfeldseite(i).ix
                    bildlg(anz).koord.ay = BSvssprfeldseite(i).iy
                End If
                i1 = ALLG_NachfolgerSprRahmen(i, iKZ, BSvssprfeldseite)
                If kz = "A" Then
                    bildlg(anz).koord.ex = BSvssprfeldseite(i1).ax
                    bildlg(anz).koord.ey = BSvssprfeldseite(i1).ay
                    bildlg(anz).abzug = 0.0
                Else
                    bildlg(anz).koord.ex = BSvssprfeldseite(i1).ix
                    bildlg(anz).koord.ey = BSvssprfeldseite(i1).iy
                    ' The inner deduction is the breite of the successor side, whose point closes
                    ' the segment, not the breite of the current side.
                    bildlg(anz).abzug = BSvssprfeldseite(i1).breite
                End If
                bildlg(anz).kurs = CChar(Richtung(bildlg(anz).koord.ax, bildlg(anz).koord.ay, bildlg(anz).koord.ex, bildlg(anz).koord.ey, 0.0))     '5.94
                bildlg(anz).ptr = BSvssprfeldseite(i).ptr
                If auswert = "Q" And bildlg(anz).ptr > 0 Then
                    bildlg(anz).mpx = BSbogen(bildlg(anz).ptr).mpx            '5.94
                    bildlg(anz).mpy = BSbogen(bildlg(anz).ptr).mpy            '5.94
                    bildlg(anz).radius = BSbogen(bildlg(anz).ptr).radius      '5.94
                End If
                i = i1
            Loop Until i0 = i

            'Rahmen ermitteln
            RahmenGrenzen("X", "<", minmax.ax, anz, bildlg)
            RahmenGrenzen("X", ">", minmax.ex, anz, bildlg)
            RahmenGrenzen("Y", "<", minmax.ay, anz, bildlg)
            RahmenGrenzen("Y", ">", minmax.ey, anz, bildlg)
            If InStr("QL", auswert) > 0 Then GRZ_lfmqm(auswert, False, anz, bildlg, qm, lfm, stueckart)
        End If

        csFehlerzeile = alterFZ                                                         '4.95
    End Sub

    ''' <summary>
    ''' Classifies a muntin variant as "X" when its type code is "3" and as "S" otherwise, reading
    ''' SSHsprvar for wood and wood-aluminium materials and SSKsprvar for the rest. piSysPtr is
    ''' written only for "X": it receives qptr2 of the wood variant, or the variant index itself
    ''' otherwise. For "S" it keeps its value, so GRZ_KombiSprossenfeld retains the pointer from an
    ''' earlier "X" call.
    ''' </summary>
    Public Function GRZ_Sprossentyp(ByRef pbHolz As Boolean, ByRef piVarPtr As Short, ByRef piSysPtr As Short) As String
        '*---------------------------------------------------------------------------------------------------------------*
        '* Projekt: BAU40                                              Letzte Version  : 1.01f von 10.11.95
        '* Dateiname: erf110r.bas
        '*---------------------------------------------------------------------------------------------------------------*
        '* Aufgabe: Generelle Funktionen um den Typ der Sprosse herauszufinden.
        '*
        '* 1. Bestimmen der Art der Sprosse:X/S  "
        '    Y-Sprosse nicht unerstützt
        '*---------------------------------------------------------------------------------------------------------------*
        '* Funktionen:
        '*            GRZ_Sprossentyp     - Bestimmen der Art der Sprossen
        '*-*************************************************************************************************************-*

        Dim alterFZ As Integer
        alterFZ = csFehlerzeile
        csFehlerzeile = klModulID + 024

        If pbHolz Then
            If SSHsprvar(piVarPtr).typ = "3" Then
                piSysPtr = SSHsprvar(piVarPtr).qptr2
                GRZ_Sprossentyp = "X"
            Else
                GRZ_Sprossentyp = "S"
            End If
        Else
            If SSKsprvar(piVarPtr).sTyp = "3" Then
                piSysPtr = piVarPtr
                GRZ_Sprossentyp = "X"
            Else
                GRZ_Sprossentyp = "S"
            End If
        End If

        csFehlerzeile = alterFZ
    End Function

    ''' <summary>
    ''' Fills ptHilfsfeld(1..piAnzS) with the sides of muntin field piSprFeldNr. Each side gets kz
    ''' Chr(0), so GRZ_allgfeld includes all of them, and a deduction taken from muntin system
    ''' piSysPtr. piAnzS and ptHilfsfeld are reset on entry, so earlier contents are discarded.
    ''' ALLG_koord then processes the array, and if xiFehlanz is positive afterwards, piFehler
    ''' becomes 66.
    ''' </summary>
    Public Sub GRZ_SPRR_Berechnung(ByRef pbHolz As Boolean, ByRef piSysPtr As Short, ByRef piSprFeldNr As Short, ByRef piAnzS As Short, ByRef ptHilfsfeld() As koordinatenfeld, ByRef piFehler As Short)
        '*-*************************************************************************************************************-*
        '* Projekt: BAU40                                              Letzte Version  : 1.03b vom 12.12.96
        '* Dateiname: erf110r.bas
        '*-*************************************************************************************************************-*
        '* Aufgabe: Die ausl.fünf Funktionen ermitteln die Koordinaten der einzelnen Sprossen bzw. der Fl.feldteilung.
        '*          Eine der 5 : "ermittelt die Koordinaten der vert. Sprossen.
        '*          Die 2te : "                             "                     horizont.
        '*          Die 3te :    "
        '*          Die 4te :    "
        '*          Die 5te :    "
        '*
        '*-*************************************************************************************************************-*
        '*
        '* 3. Die vertikalen Sprossen berechnen
        '*-*************************************************************************************************************-*

        Dim alterFZ As Integer
        alterFZ = csFehlerzeile
        csFehlerzeile = klModulID + 026

        Dim i As Short, i0 As Short, i1 As Short

        piAnzS = 0
        ReDim ptHilfsfeld(1)
        Initialize(ptHilfsfeld)
        '
        '*-*************************************************************************************************************-*
        '* 3. Die vertikalen Sprossen berechnen
        '*-*************************************************************************************************************-*
        '
        'erstmal Koordinaten der Sprossen ermitteln, dann kurs mit Richtung()

        i0 = BSsprfeld(piSprFeldNr).fptr
        i = i0
        Do
            piAnzS = piAnzS + 1
            ReDim Preserve ptHilfsfeld(piAnzS)
            Initialize(ptHilfsfeld)
            i1 = BSsprfeldseite(i).wptr
            ptHilfsfeld(piAnzS).kz = StringTools.Chr(0)
            ptHilfsfeld(piAnzS).koord.ax = BSsprfeldseite(i).ax
            ptHilfsfeld(piAnzS).koord.ay = BSsprfeldseite(i).ay
            ptHilfsfeld(piAnzS).koord.ex = BSsprfeldseite(i1).ax
            ptHilfsfeld(piAnzS).koord.ey = BSsprfeldseite(i1).ay
            'Vorzeichen übernehmen
            If i = i1 Then
                ptHilfsfeld(piAnzS).kurs = BSsprfeldseite(i).kurs
            Else
                ptHilfsfeld(piAnzS).kurs = CChar(Richtung(ptHilfsfeld(piAnzS).koord.ax, ptHilfsfeld(piAnzS).koord.ay, ptHilfsfeld(piAnzS).koord.ex, ptHilfsfeld(piAnzS).koord.ey, 0.0))
            End If
            ptHilfsfeld(piAnzS).typ = BSsprfeldseite(i).typ
            ptHilfsfeld(piAnzS).ptr = BSsprfeldseite(i).ptr
            'Abzug: Länge der Sprossen

            '               20.08.97, V68 Sprosse nur abziehen, wenn nicht vorher schon gemacht
            '               s. BSvssprfeldseite(i)
            Dim lSpr As Short
            ' The initializer runs on every pass, so each side starts with the deduction enabled.
            Dim lAbzWahr As Boolean = True
            lSpr = Math.Abs(BSsprfeldseite(i).urseite)
            ' An urseite whose magnitude is above 5000 is reduced by 5000 and passed to
            ' ALLG_SprossenTyp, and a result of 3 disables the deduction. Example: urseite -5012
            ' gives lSpr 5012 and the call ALLG_SprossenTyp(12).
            If lSpr > 5000 Then
                If ALLG_SprossenTyp(lSpr - 5000) = 3 Then
                    lAbzWahr = False
                End If
            End If

            If piSysPtr > 0 And lAbzWahr Then
                If pbHolz Then
                    Dim pos As Short
                    ' For wood, the position from GRZ_SPRR_LageHolz selects both the pointer
                    ' qptr(pos) and the width breite(pos) of the system.
                    pos = GRZ_SPRR_LageHolz(ptHilfsfeld(piAnzS).kurs.ToString(), ptHilfsfeld(piAnzS).koord)
                    If (SSHvssys(piSysPtr).qptr(pos) > 0) Then                      '21.11.95
                        If SSHsprrq(SSHvssys(piSysPtr).qptr(pos)).aptr > 0 Then
                            ' The deduction is the system width minus eflg of the linked SSHsprra
                            ' entry: breite 56 and eflg 20 give 36. It stays at its initialised
                            ' value when either pointer is not positive.
                            ptHilfsfeld(piAnzS).abzug = -SSHsprra((SSHsprrq(SSHvssys(piSysPtr).qptr(pos)).aptr)).eflg + SSHvssys(piSysPtr).breite(pos)
                        End If
                    End If
                    'Ende Holz
                Else
                    'Beginn KS
                    If SSKsprvar(piSysPtr).iStdPtr(3) > 0 Then          '21.11.95
                        ' For other materials the deduction is the negated eMass, so eMass 30
                        ' gives -30. It is set only when iStdPtr(3) is positive.
                        ptHilfsfeld(piAnzS).abzug = -SSKsprvar(piSysPtr).eMass
                    End If
                End If
            Else                                                                '11.12.96
                ptHilfsfeld(piAnzS).abzug = 0                                   '11.12.96
            End If
            i = i1
        Loop Until i0 = i

        'erstmal Koordinaten der Sprossen ermitteln, dann kurs mit Richtung()
        'V33. Steuerung der Sprosse in Abhängigkeit von
        ' TIEFENPROFIL & ABZUG
        ' 28.07.97
        'Bogen ohne Winkel
        If piAnzS = 1 And ptHilfsfeld(piAnzS).typ = "k" Then
            ' A field consisting of a single arc side of typ "k" is replaced by the horizontal
            ' diameter of its circle, with kurs "9". Example: centre (500, 300) and radius 250
            ' give (250, 300) to (750, 300).
            ptHilfsfeld(piAnzS).kurs = "9"c
            ptHilfsfeld(piAnzS).koord.ax = BSbogen(ptHilfsfeld(piAnzS).ptr).mpx - BSbogen(ptHilfsfeld(piAnzS).ptr).radius
            ptHilfsfeld(piAnzS).koord.ay = BSbogen(ptHilfsfeld(piAnzS).ptr).mpy
            ptHilfsfeld(piAnzS).koord.ex = BSbogen(ptHilfsfeld(piAnzS).ptr).mpx + BSbogen(ptHilfsfeld(piAnzS).ptr).radius
            ptHilfsfeld(piAnzS).koord.ey = BSbogen(ptHilfsfeld(piAnzS).ptr).mpy
        End If
        ALLG_koord(piAnzS, ptHilfsfeld, False, False, False)
        ' After ALLG_koord, a positive xiFehlanz is turned into piFehler 66. The pending messages
        ' are then removed with ALLG_FEHL_Direktmeldungloeschen(-1) and the counter is set back to
        ' 0.
        If xiFehlanz > 0 Then piFehler = 66 : ALLG_FEHL_Direktmeldungloeschen(-1) : xiFehlanz = 0 '4.xx eingefügt 06.05.96

        csFehlerzeile = alterFZ                                                         '4.95
    End Sub

    ''' <summary>
    ''' Maps a muntin's kurs to a position from 1 to 4, which GRZ_SPRR_Berechnung uses as an index
    ''' into the wood system's qptr and breite arrays. Kurs "3" and "9" give 1, "5" gives 2, "7"
    ''' gives 3 and "1" gives 4. Kurs "2", "4", "6" and "0" choose between two positions by the
    ''' segment's steepness. Any other kurs returns 0.
    ''' </summary>
    Public Function GRZ_SPRR_LageHolz(ByVal psKurs As String, ByVal ptKoord As echtkoord) As Short
        '*---------------------------------------------------------------------------------------------------------*
        '* Funktionsdefinition
        '*-*********************************************************************************************************-*
        '* Funktionen:
        '*            GRZ_SPRR_LageHolz  - Funktion um die Lage der Sprossen (Holz) in einem Bauteil zu ermitteln
        '*  

        Dim alterFZ As Integer                                                          '4.95
        alterFZ = csFehlerzeile                                                         '4.95 13.02.96
        csFehlerzeile = klModulID + 028                                                 '4.95

        Dim rwinkel As Single
        Dim pol As String
        pol = psKurs
        Select Case pol
            'Pol 5,7,1,3,9
            Case "5"
                GRZ_SPRR_LageHolz = 2
            Case "7"
                GRZ_SPRR_LageHolz = 3
            Case "1"
                GRZ_SPRR_LageHolz = 4
            Case "3", "9"
                GRZ_SPRR_LageHolz = 1
            Case Else
                ' Steepness is |dy/dx| rounded to three decimals. Example for kurs "6": dy 300 and
                ' dx 600 give 0.5 and position 3, while dy 900 and dx 300 give 3 and position 2.
                rwinkel = (ptKoord.ey - ptKoord.ay) / (ptKoord.ex - ptKoord.ax)
                rwinkel = Math.Abs(rwinkel)
                rwinkel = ALLG_Runden(rwinkel, 3)
                Select Case pol
                    'Pol 2
                    Case "2"
                        If rwinkel < 1 Then
                            GRZ_SPRR_LageHolz = 1
                        Else
                            GRZ_SPRR_LageHolz = 4
                        End If
                    'Pol 4
                    Case "4"
                        If rwinkel < 1 Then
                            GRZ_SPRR_LageHolz = 1
                        Else
                            GRZ_SPRR_LageHolz = 2
                        End If
                    'Pol 6
                    Case "6"
                        If rwinkel < 1 Then
                            GRZ_SPRR_LageHolz = 3
                        Else
                            GRZ_SPRR_LageHolz = 2
                        End If
                    'Pol 8,0
                    Case "0"
                        If rwinkel < 1 Then
                            GRZ_SPRR_LageHolz = 3
                        Else
                            GRZ_SPRR_LageHolz = 4
                        End If
                End Select
        End Select

        csFehlerzeile = alterFZ                                                         '4.95
    End Function

    ''' <summary>
    ''' Builds the outline of the base field ring BSurfelds from piStart using the outer
    ''' coordinates, and returns the bounds and, for "Q" or "L", length and area. Mask 14 (bits 2, 4
    ''' and 8) is tested on the start side and passed to Nachfolgerurflg. With pbAchseBeiKopplung, a
    ''' side may take its segment from a BS1prs entry reached through BS1bld. stueckart is passed to
    ''' GRZ_lfmqm as a literal 0, so no shape bits come back.
    ''' </summary>
    Public Sub GRZ_Urfeld(ByRef piStart As Short, ByRef ptMinmax As echtkoord, ByRef psAuswert As String, ByRef peQm As Single, ByRef peLfm As Single, Optional ByVal pbAchseBeiKopplung As Boolean = False)
        '06.05.1999, Change für Kopplung bei NR-Systemen: man soll blos OKL einrechnen

        Dim alterFZ As Integer                                                          '4.95
        alterFZ = csFehlerzeile                                                         '4.95 13.02.96
        csFehlerzeile = klModulID + 030                                                 '4.95

        Dim i As Short
        Dim i0 As Short
        Dim anz As Short
        Dim iZBS As Short
        Dim bildlg() As berechnungbildgrenzen
        ReDim bildlg(1)
        Initialize(bildlg)

        i0 = piStart
        peQm = 0.0
        peLfm = 0.0
        If i0 > 0 Then
            i = i0
            'NULL-Bzw-00 : 29.8.2001
            If (Asc_C(BSurfelds(i).kz) And 14) > 0 Then
                ' The side that was skipped to becomes the stop mark for the walk.
                i = Nachfolgerurflg(i, 14)
                i0 = i
            End If
            Do
                anz = anz + 1
                ReDim Preserve bildlg(anz)
                Initialize(bildlg)
                bildlg(anz).typ = BSurfelds(i).typ
                bildlg(anz).kurs = BSurfelds(i).kurs
                '30.12.98 Änderung wegen Holzkastenfenster
                'Achtung wird auch in BAU50 eingesetzt.
                'Wenn NR, muß Flügelform aus Schlagleiste geholt werden.
                If CSaftmerk.material.IsWood AndAlso BSurfelds(i).snr > 0 AndAlso BSurfelds(i).snr < 1000 Then
                    ' For wood materials with snr between 1 and 999, when the BS1bld entry's
                    ' sTypER differs from its typ, this side takes its kurs from BS1felds at the
                    ' same index i.
                    If BS1bld(BSurfelds(i).snr).sTypER <> BS1bld(BSurfelds(i).snr).typ Then
                        bildlg(anz).kurs = BS1felds(i).kurs
                    End If
                End If
                bildlg(anz).ptr = BSurfelds(i).ptr
                bildlg(anz).abzug = 0.0

                Dim lOK As Boolean = False
                '06.05.1999, Change für Kopplung bei 987: man soll blos OKL einrechnen
                If pbAchseBeiKopplung Then
                    ' A BS1bld entry whose own snr is above 1000 gives the BS1prs index snr -
                    ' 1000, so 1003 gives 3. That entry's segment is used when (kz And 68) = 4,
                    ' that is, bit 4 set and bit 64 clear. lOK is re-initialised on each pass, so
                    ' a match does not carry over to the next side.
                    If BSurfelds(i).snr > 0 AndAlso BSurfelds(i).snr < 1000 AndAlso BS1bld(BSurfelds(i).snr).snr > 1000 Then
                        iZBS = CShort(BS1bld(BSurfelds(i).snr).snr - 1000)
                        If (Asc_C(BS1prs(iZBS).kz) And 68) = 4 Then lOK = True
                    End If
                End If
                If lOK Then
                    bildlg(anz).koord = BS1prs(iZBS).koord.Clone
                Else
                    bildlg(anz).koord = BSurfelds(i).aussen.Clone '$$S4 19.05.1998
                End If
                If psAuswert = "Q" AndAlso bildlg(anz).ptr > 0 Then
                    bildlg(anz).mpx = BSbogen(bildlg(anz).ptr).mpx          '5.94
                    bildlg(anz).mpy = BSbogen(bildlg(anz).ptr).mpy          '5.94
                    bildlg(anz).radius = BSbogen(bildlg(anz).ptr).radius    '5.94
                End If
                i = Nachfolgerurflg(i, 14)
            Loop Until i = i0
        End If

        'Rahmen ermitteln
        RahmenGrenzen("X", "<", ptMinmax.ax, anz, bildlg)             '5.95
        RahmenGrenzen("X", ">", ptMinmax.ex, anz, bildlg)            '5.95
        RahmenGrenzen("Y", "<", ptMinmax.ay, anz, bildlg)             '5.95
        RahmenGrenzen("Y", ">", ptMinmax.ey, anz, bildlg)            '5.95
        If InStr("QL", psAuswert) > 0 Then GRZ_lfmqm(psAuswert, False, anz, bildlg, peQm, peLfm, 0)

        csFehlerzeile = alterFZ                                                         '4.95
    End Sub


    ''' <summary>
    ''' Computes the inner frame outline for a frame in which at least one side has bit 1 set in jz.
    ''' A first walk only looks for such a side and returns False at once if there is none, leaving
    ''' all outputs untouched. Otherwise it builds a koordinatenfeld from the outer coordinates with
    ''' a deduction for each side, runs ALLG_koord and ALLG_koordkorrektur on it, and hands the
    ''' result to GRZ_allgfeld. It returns True only when neither step stopped and no errors were
    ''' counted.
    ''' </summary>
    Public Function GRZ_Blendrahmen_MitWechselprofilen(piStart As Short, ByRef ptMinmax As echtkoord, ByRef BS0bld() As Tblendrahmen, psAuswert As String, ByRef peQm As Single, ByRef peLfm As Single, ByRef piStueckart As Short) As Boolean
        '0609
        '25.08.08, V131, Add.Param: piStueckart
        GRZ_Blendrahmen_MitWechselprofilen = False
        Dim alterFZ As Integer = csFehlerzeile                                                         '4.95 13.02.96
        csFehlerzeile = klModulID + 032                                                 '4.95

        Dim i As Short, j As Short
        Dim i0 As Short
        Dim anz As Short
        Dim bildlg() As koordinatenfeld
        ReDim bildlg(1)
        Initialize(bildlg)
        Dim iKZ As Short

        Dim lWechsel As Boolean = False
        iKZ = 1
        i0 = piStart
        If i0 > 0 Then
            i = i0
            If (Asc_C(BS0bld(i).kz) And iKZ) > 0 Then
                i = Nachfolgerbld(i, iKZ, BS0bld)
                i0 = i
            End If
            Do
                ' Exit Do leaves i on the first side with the bit set. The second pass starts
                ' again from i0, not from that side.
                If (Asc_C(BS0bld(i).jz) And 1) > 0 Then
                    lWechsel = True
                    Exit Do
                Else
                    i = Nachfolgerbld(i, iKZ, BS0bld)
                End If
            Loop Until i = i0
        End If
        If Not lWechsel Then
            csFehlerzeile = alterFZ                      'V0715
            Exit Function
        End If
        Dim iTeileZahl As Short
        Dim Teil() As Short = {0, 0}

        ' The outputs are cleared here, so a later False result leaves qm and lfm at 0.
        ' GRZ_blendrahmen resets them again on its normal path.
        peQm = 0.0
        peLfm = 0.0
        If i0 > 0 Then
            i = i0
            ' i0 was already moved past a flagged start during the first walk, and this test is
            ' repeated for the side now at i0.
            If (Asc_C(BS0bld(i).kz) And iKZ) > 0 Then                              '18.02.98
                i = Nachfolgerbld(i, iKZ, BS0bld)
                i0 = i
            End If
            Do
                anz += 1
                ReDim Preserve bildlg(anz)
                Initialize(bildlg)
                bildlg(anz).kz = StringTools.Chr(0)
                bildlg(anz).koord = BS0bld(i).aussen.Clone
                bildlg(anz).kurs = BS0bld(i).kurs
                bildlg(anz).typ = BS0bld(i).typ
                bildlg(anz).ptr = BS0bld(i).ptr
                If (Asc_C(BS0bld(i).jz) And 1) > 0 Then
                    'Groesstes Wechselteil finden
                    iTeileZahl = 0 : Teil = {0, 0}
                    ' Teil and iTeileZahl are cleared before each call because they are reused for
                    ' every side. STDK_Wechselteile returns the part indices in
                    ' Teil(1..iTeileZahl), and the deduction becomes the largest breite among them
                    ' in BSblaustlg. Example: widths 60 and 72 give 72.
                    STDK_Wechselteile(i, iTeileZahl, Teil, BSstpz(1).iAnzTbl, BSteiltbl)
                    bildlg(anz).abzug = BSblaustlg(Teil(1)).breite
                    For j = 2 To iTeileZahl
                        If BSblaustlg(Teil(j)).breite > bildlg(anz).abzug Then
                            bildlg(anz).abzug = BSblaustlg(Teil(j)).breite
                        End If
                    Next
                Else
                    ' Sides without bit 1 in jz deduct their own breite.
                    bildlg(anz).abzug = BS0bld(i).breite
                End If
                i = Nachfolgerbld(i, iKZ, BS0bld)
            Loop Until i = i0
            Dim lstop As Boolean
            ' ALLG_koord and then ALLG_koordkorrektur must run before GRZ_allgfeld, because
            ' GRZ_allgfeld reads each entry's berech coordinates rather than koord. Both receive
            ' lstop, which starts False because it has no initializer.
            ALLG_koord(anz, bildlg, False, True, lstop)
            ALLG_koordkorrektur(anz, bildlg, 1.0, False, True, lstop)
            ' The result is committed only when both steps ran without stopping and xiFehlanz is
            ' 0. Otherwise the function returns False and GRZ_blendrahmen continues with its
            ' normal path.
            If Not lstop AndAlso xiFehlanz = 0 Then
                GRZ_allgfeld(anz, bildlg, ptMinmax, psAuswert, peQm, peLfm, piStueckart)
                GRZ_Blendrahmen_MitWechselprofilen = True
            End If
        End If

        csFehlerzeile = alterFZ                                                         '4.95
    End Function

End Module
