' Computes the rectangles that describe one filling of a field, using module-level tables shared
' with the rest of the module. The main routine walks three circular side lists in turn: glass
' sides, frame sides and glazing-bead sides. From them it collects pointers to the sides with
' particular course codes, then uses the fill variant to decide how columns 1 to 4 of ptKoord are
' filled. Those columns come either from the _Einsatz helper or from the caller's outer dimensions
' plus deduction or allowance arrays. The helper copies height from the first pair of located
' sides and width from the second pair into one column. Both routines save the global
' csFehlerzeile, set their own marker and restore it before returning, so the caller's marker
' survives the call.
Imports Telbetra.Framework
Imports Telbetra.Framework.ApplicationServices
Imports Telbetra.Construction.Systeme
Imports Telbetra.Framework.Basics
Imports Telbetra.Framework.Basics.CsBase
Imports Telbetra.Framework.Configuration
Imports Telbetra.Construction.Gateways
Imports System.Data.SqlClient
Imports Telbetra.Construction.Types
Imports Telbetra.Construction.Enumerations
Imports Telbetra.Framework.Lizenzierung
Imports PKL_DI_EW_Objects
Imports PKL_DI_EW_Enumerations
Imports System.IO.Path
Imports System.ServiceModel
Imports System.Reflection
Imports Telbetra.Framework.Interop
Imports Telbetra.Framework.Ipc
Imports Telbetra.Framework.Ipc.MessageCoding

Partial Public Module erf706
    ''' <summary>
    ''' Fills row piIdx of ptKoord for field piFeldNr. Column 0 holds the filling's bounds, column 1
    ''' the inner layer, column 2 the outer layer, and columns 3 and 4 copies chosen by the variant.
    ''' piWoMass returns flags for where each layer came from: 1 or 2 for column 2 (lookup or
    ''' offsets), 4 or 8 for column 1. peKorrInnen and peKorrAussen receive the offset used for each
    ''' edge, indexed like peAussen. Entries a branch does not touch keep the caller's values.
    ''' </summary>
    Public Sub FLLG_FuellungsGenerator_AufrufWerte(piIdx As Short,
                                           ByRef piOeffnungsRichtung As Short,
                                           ByRef piWoMass As Short,
                                           ByRef peKorrAussen As Single(),
                                           ByRef peKorrInnen As Single(),
                                           ByVal piFeldNr As Short,
                                           ByRef peAussen As Single(,),
                                           ByRef peAbzug As Single(,),
                                           ByRef peZugabe As Single(,),
                                           ByRef ptKoord As Types.bildkoord(,),
                                           Optional ByVal pbNehmeFuellVariante As Boolean = False,
                                           Optional ByVal piFuellVariante As Short = 0)
        ' Keeps the caller's error-line marker; the routine has no early exit, so the restore at
        ' the end runs whenever no called routine throws.
        Dim alt As Integer = csFehlerzeile
        csFehlerzeile = 6186020

        Dim ilop1 As Short
        Dim iLoop As Short
        Dim iptr As Short
        Dim iUrsprung As Short

        ' Side pointers by course code. Slots 0 and 1 first receive the glass sides "1" and "3"
        ' for column 0, then are overwritten by the frame sides "1", "3", "5" and "7" in slots
        ' 0–3. A slot with no match keeps its previous value.
        Dim iPtrLageFeld(3) As Short
        ' Bead-side pointers paired with frame slots 0 and 1; the value 0 means no bead was found,
        ' which the _Einsatz helper tests before using the bead.
        Dim iPtrLageGLL(1) As Short

        Dim iWasMaterial As Short

        Dim iGll As Short

        Dim iSystemholzSB0 As Boolean

        Dim bIstEinsatz As Boolean

        iWasMaterial = CSaftmerk.material.IsWoodOrWoodAluminum

        ' Bit 64 of the field's hz character marks an insert. It decides below whether a layer
        ' comes from the _Einsatz lookup with an ay override or from offsets on all four edges.
        bIstEinsatz = (Asc_C(BSfeldueb(piFeldNr).hz) And 64) = 64

        iSystemholzSB0 = False
        ' A field without a fitting (bptr 0) is treated as not having picture style "G".
        If BSfeldupd(piFeldNr).bptr > 0 Then
            If BSbeschlag(BSfeldupd(piFeldNr).bptr).sBildStil = "G" Then
                iSystemholzSB0 = True
            End If
        End If

        ' Style "G" gives opening direction 2 and, in the variants below, swaps the layer numbers
        ' passed to the _Einsatz helper.
        If iSystemholzSB0 Then
            piOeffnungsRichtung = 2
        Else
            piOeffnungsRichtung = 1
        End If

        'Glasfüllung suchen
        iGll = BSfeldueb(piFeldNr).gptr(1)

        Dim iFuellVariante As Short
        ' If no variant is passed and the glass update has no door filling, iFuellVariante stays
        ' at the Short default 0, which selects the variant-0 branch.
        If pbNehmeFuellVariante Then
            iFuellVariante = piFuellVariante
        ElseIf BSglasupd(iGll).bHatTuerFuellung Then

            Dim bIdx As Short

            ' Tür- oder Paneelfüllungsfeld ermitteln:
            ' Hier muss gesucht werden, da mehrere Tür- oder Paneelfüllungsfelder auf einem Glas-Update liegen können.
            bIdx = FLLG_SucheTuerFuellungsFeld(BSglasupd(iGll).ebene & BSglasupd(iGll).rang)

            iFuellVariante = BSfuellflg(bIdx).iFuellVariante
        End If

        'untere Seite aus Sicht der Füllung bestimmen
        iUrsprung = BSglas(iGll).aptr
        ' Goes round the ring of glass sides via wptr until it is back at aptr, storing course "1"
        ' in slot 0 and course "3" in slot 1; if a code occurs twice, the last side visited wins.
        iptr = iUrsprung
        Do
            If BSglasseite(iptr).sKurs = "1" Then
                iPtrLageFeld(0) = iptr
            ElseIf BSglasseite(iptr).sKurs = "3" Then
                iPtrLageFeld(1) = iptr
            End If
            iptr = BSglasseite(iptr).wptr
        Loop Until iptr = iUrsprung

        'Grenzen der Füllung setzen
        ptKoord(piIdx, 0).ax = FLLG_FuellungsGenerator_Runden(BSglasseite(iPtrLageFeld(1)).tKoord.ax)
        ' Horizontal bounds (ax, ex) come from the course-"3" side and vertical bounds (ay, ey)
        ' from the course-"1" side, each passed through FLLG_FuellungsGenerator_Runden.
        ptKoord(piIdx, 0).ay = FLLG_FuellungsGenerator_Runden(BSglasseite(iPtrLageFeld(0)).tKoord.ay)
        ptKoord(piIdx, 0).ex = FLLG_FuellungsGenerator_Runden(BSglasseite(iPtrLageFeld(1)).tKoord.ex)
        ptKoord(piIdx, 0).ey = FLLG_FuellungsGenerator_Runden(BSglasseite(iPtrLageFeld(0)).tKoord.ey)

        'untere Seite aus Sicht der Glasleisten bestimmen
        iUrsprung = BSfeldueb(piFeldNr).fptr(1)
        ' The frame ring starts at the field's first frame pointer, which may be moved on by one
        ' step below.
        iptr = iUrsprung

        ' Wenn die Füllung unter einer mittleren Glasleiste liegt, dann liegt sie entweder
        ' oberhalb oder unterhalb der mittleren Glasleiste. Es ist also sicher zu stellen,
        ' dass der erste zu verwendende Rahmen der oberen oder der unteren Glasleiste zugehörig ist.
        '
        ' Dies geschieht mit der aktuellen Implementierung sicher :-)
        If (Asc_C(BS1felds(iptr).kz) And 4) = 4 Then
            ' The successor also becomes the ring origin, so the loop below stops when it returns
            ' to this side instead of to the flagged one.
            iptr = erfz06.Nachfolgerflg(iptr, 4, BS1felds, False)
            iUrsprung = iptr
        End If

        Do
            ' Walks the frame sides with erfz06.Nachfolgerflg and stores courses "1", "3", "5" and
            ' "7" in slots 0–3; from here on, slots 0 and 1 no longer hold glass sides.
            If BS1felds(iptr).kurs = "1" Then
                iPtrLageFeld(0) = iptr
            ElseIf BS1felds(iptr).kurs = "3" Then
                iPtrLageFeld(1) = iptr
            ElseIf BS1felds(iptr).kurs = "5" Then
                iPtrLageFeld(2) = iptr
            ElseIf BS1felds(iptr).kurs = "7" Then
                iPtrLageFeld(3) = iptr
            End If
            iptr = erfz06.Nachfolgerflg(iptr, 4, BS1felds, False)
        Loop Until iptr = iUrsprung

        'Glasleiste finden
        For iLoop = 1 To BSz.iGllfeld
            ' Only bead fields with bit 1 of sKz clear and belonging to this field are scanned; if
            ' several qualify, the pointers from the last one win.
            If (Asc_C(BSgllfeld(iLoop).sKz) And 1) = 0 Then
                If BSgllfeld(iLoop).iFeldNr = piFeldNr Then
                    iUrsprung = BSgllfeld(iLoop).iPtrSeite
                    ilop1 = iUrsprung
                    Do
                        ' Bead sides are matched to frame sides by iUrSeite, so iPtrLageGLL(0)
                        ' pairs with the course-"1" frame side and iPtrLageGLL(1) with course "3".
                        If BSgllfelds(ilop1).iUrSeite = iPtrLageFeld(0) Then
                            iPtrLageGLL(0) = ilop1
                        ElseIf BSgllfelds(ilop1).iUrSeite = iPtrLageFeld(1) Then
                            iPtrLageGLL(1) = ilop1
                        End If
                        ilop1 = BSgllfelds(ilop1).iWptr
                    Loop Until ilop1 = iUrsprung
                End If
            End If
        Next iLoop

        ' Flags are added with Or below; variant -1, and any value not listed, leaves piWoMass 0
        ' and writes only column 0.
        piWoMass = 0
        Select Case iFuellVariante
            Case -1 'Glasfüllung 1 eingesetzt

            Case 0
                ' In variant 0, columns 3 and 4 start from the bounds, while columns 1 and 2 are
                ' filled entirely by the _Einsatz helper and no offsets or flags are used.
                ptKoord(piIdx, 3) = ptKoord(piIdx, 0).Clone()
                ptKoord(piIdx, 4) = ptKoord(piIdx, 0).Clone()

                ' With style "G", column 1 reads layer 2 and column 2 reads layer 1; otherwise
                ' each column reads the layer with its own number.
                If iSystemholzSB0 Then
                    'alt nicht ICE-Erprobter System-Holz-Beschlag ist entfernt!!!
                    FLLG_FuellungsGenerator_AufrufWerte_Einsatz(piIdx, piFeldNr, 1, 2, iPtrLageFeld, iPtrLageGLL, ptKoord)
                    FLLG_FuellungsGenerator_AufrufWerte_Einsatz(piIdx, piFeldNr, 2, 1, iPtrLageFeld, iPtrLageGLL, ptKoord)
                Else
                    FLLG_FuellungsGenerator_AufrufWerte_Einsatz(piIdx, piFeldNr, 1, 1, iPtrLageFeld, iPtrLageGLL, ptKoord)
                    FLLG_FuellungsGenerator_AufrufWerte_Einsatz(piIdx, piFeldNr, 2, 2, iPtrLageFeld, iPtrLageGLL, ptKoord)
                End If

                ' Reproduzierung, des Verhaltens

            Case 1
                ' In variant 1, column 3 repeats the bounds, and column 4 later repeats whatever
                ' column 2 ends up holding.
                ptKoord(piIdx, 3) = ptKoord(piIdx, 0).Clone()

                If iSystemholzSB0 Then
                    'alt nicht ICE-Erprobter System-Holz-Beschlag ist entfernt!!!
                    If bIstEinsatz Then
                        ' Lage Innen vorhanden, darum Einsatz

                        FLLG_FuellungsGenerator_AufrufWerte_Einsatz(piIdx, piFeldNr, 1, 2, iPtrLageFeld, iPtrLageGLL, ptKoord)
                        ' Hier die 3. Koord null setzen => kommt ein Fehler? Nein!
                        ptKoord(piIdx, 1).ay = FLLG_FuellungsGenerator_Runden(peAussen(piIdx, 3) + peAbzug(piIdx, 3))
                        ' After the lookup only ay is replaced, by peAussen(i,3)+peAbzug(i,3), so
                        ' the other three edges keep the bead or frame values; flag 4 marks a
                        ' looked-up inner layer.
                        peKorrInnen(3) = peAbzug(piIdx, 3)
                        piWoMass = piWoMass Or 4

                    Else
                        ' With no insert, every edge moves inward by its deduction. peAussen index
                        ' 0 gives ax, 3 gives ay, 2 gives ex and 1 gives ey. For example,
                        ' peAussen(i,0)=100 with peAbzug(i,0)=4 gives ax 104, and
                        ' peAussen(i,2)=900 with 4 gives ex 896.
                        ptKoord(piIdx, 1).ax = FLLG_FuellungsGenerator_Runden(peAussen(piIdx, 0) + peAbzug(piIdx, 0))
                        peKorrInnen(0) = peAbzug(piIdx, 0)
                        ptKoord(piIdx, 1).ay = FLLG_FuellungsGenerator_Runden(peAussen(piIdx, 3) + peAbzug(piIdx, 3))
                        peKorrInnen(3) = peAbzug(piIdx, 3)
                        ptKoord(piIdx, 1).ex = FLLG_FuellungsGenerator_Runden(peAussen(piIdx, 2) - peAbzug(piIdx, 2))
                        peKorrInnen(2) = peAbzug(piIdx, 2)
                        ptKoord(piIdx, 1).ey = FLLG_FuellungsGenerator_Runden(peAussen(piIdx, 1) - peAbzug(piIdx, 1))
                        peKorrInnen(1) = peAbzug(piIdx, 1)
                        piWoMass = piWoMass Or 8
                    End If

                    If bIstEinsatz Then
                        ' Lage Innen vorhanden, darum Einsatz
                        FLLG_FuellungsGenerator_AufrufWerte_Einsatz(piIdx, piFeldNr, 2, 1, iPtrLageFeld, iPtrLageGLL, ptKoord)
                        ' Hier die 3. Koord null setzen => kommt ein Fehler? Nein!
                        ptKoord(piIdx, 2).ay = FLLG_FuellungsGenerator_Runden(peAussen(piIdx, 3) + peAbzug(piIdx, 3))
                        ' The outer layer gets the same ay override and the deduction is recorded
                        ' in peKorrAussen(3); flag 1 marks a looked-up outer layer.
                        peKorrAussen(3) = peAbzug(piIdx, 3)
                        piWoMass = piWoMass Or 1

                    Else
                        ' With style "G" and no insert, the outer layer grows by the allowance
                        ' instead of shrinking. Outer values 100 and 900 with allowance 3 give ax
                        ' 97 and ex 903, and flag 2 is set.
                        ptKoord(piIdx, 2).ax = FLLG_FuellungsGenerator_Runden(peAussen(piIdx, 0) - peZugabe(piIdx, 0))
                        peKorrAussen(0) = peZugabe(piIdx, 0)
                        ptKoord(piIdx, 2).ay = FLLG_FuellungsGenerator_Runden(peAussen(piIdx, 3) - peZugabe(piIdx, 3))
                        peKorrAussen(3) = peZugabe(piIdx, 3)
                        ptKoord(piIdx, 2).ex = FLLG_FuellungsGenerator_Runden(peAussen(piIdx, 2) + peZugabe(piIdx, 2))
                        peKorrAussen(2) = peZugabe(piIdx, 2)
                        ptKoord(piIdx, 2).ey = FLLG_FuellungsGenerator_Runden(peAussen(piIdx, 1) + peZugabe(piIdx, 1))
                        peKorrAussen(1) = peZugabe(piIdx, 1)
                        piWoMass = piWoMass Or 2
                    End If
                Else
                    ' Without style "G", variant 1 always fills column 1 from layer 1; this path
                    ' sets no flag and writes no peKorrInnen entry.
                    FLLG_FuellungsGenerator_AufrufWerte_Einsatz(piIdx, piFeldNr, 1, 1, iPtrLageFeld, iPtrLageGLL, ptKoord)
                    If bIstEinsatz Then
                        ' Lage Innen vorhanden, darum Einsatz
                        FLLG_FuellungsGenerator_AufrufWerte_Einsatz(piIdx, piFeldNr, 2, 2, iPtrLageFeld, iPtrLageGLL, ptKoord)
                        ' Hier die 3. Koord null setzen => kommt ein Fehler? Nein!
                        ptKoord(piIdx, 2).ay = FLLG_FuellungsGenerator_Runden(peAussen(piIdx, 3) + peAbzug(piIdx, 3))
                        peKorrAussen(3) = peAbzug(piIdx, 3)
                        piWoMass = piWoMass Or 1

                    Else
                        ' Here the outer layer shrinks by the deduction on all four edges, the
                        ' same arithmetic the "G" branch applies to the inner layer.
                        ptKoord(piIdx, 2).ax = FLLG_FuellungsGenerator_Runden(peAussen(piIdx, 0) + peAbzug(piIdx, 0))
                        peKorrAussen(0) = peAbzug(piIdx, 0)
                        ptKoord(piIdx, 2).ay = FLLG_FuellungsGenerator_Runden(peAussen(piIdx, 3) + peAbzug(piIdx, 3))
                        peKorrAussen(3) = peAbzug(piIdx, 3)
                        ptKoord(piIdx, 2).ex = FLLG_FuellungsGenerator_Runden(peAussen(piIdx, 2) - peAbzug(piIdx, 2))
                        peKorrAussen(2) = peAbzug(piIdx, 2)
                        ptKoord(piIdx, 2).ey = FLLG_FuellungsGenerator_Runden(peAussen(piIdx, 1) - peAbzug(piIdx, 1))
                        peKorrAussen(1) = peAbzug(piIdx, 1)
                        piWoMass = piWoMass Or 2
                    End If
                End If
                ' Column 4 mirrors the outer layer, whichever way it was obtained.
                ptKoord(piIdx, 4) = ptKoord(piIdx, 2).Clone()

                ' First Lage
            Case 2
                ' Lage Innen vorhanden, darum Einsatz

                If iSystemholzSB0 Then
                    'alt nicht ICE-Erprobter System-Holz-Beschlag ist entfernt!!!
                    If bIstEinsatz Then
                        ' Lage Innen vorhanden, darum Einsatz

                        FLLG_FuellungsGenerator_AufrufWerte_Einsatz(piIdx, piFeldNr, 1, 2, iPtrLageFeld, iPtrLageGLL, ptKoord)
                        ' Hier die 3. Koord null setzen => kommt ein Fehler? Nein!
                        ptKoord(piIdx, 1).ay = FLLG_FuellungsGenerator_Runden(peAussen(piIdx, 3) + peAbzug(piIdx, 3))
                        ' Variant 2 with style "G" computes both layers exactly as variant 1 does;
                        ' only the copies at the end differ.
                        peKorrInnen(3) = peAbzug(piIdx, 3)
                        piWoMass = piWoMass Or 4
                    Else
                        ptKoord(piIdx, 1).ax = FLLG_FuellungsGenerator_Runden(peAussen(piIdx, 0) + peAbzug(piIdx, 0))
                        peKorrInnen(0) = peAbzug(piIdx, 0)
                        ptKoord(piIdx, 1).ay = FLLG_FuellungsGenerator_Runden(peAussen(piIdx, 3) + peAbzug(piIdx, 3))
                        peKorrInnen(3) = peAbzug(piIdx, 3)
                        ptKoord(piIdx, 1).ex = FLLG_FuellungsGenerator_Runden(peAussen(piIdx, 2) - peAbzug(piIdx, 2))
                        peKorrInnen(2) = peAbzug(piIdx, 2)
                        ptKoord(piIdx, 1).ey = FLLG_FuellungsGenerator_Runden(peAussen(piIdx, 1) - peAbzug(piIdx, 1))
                        peKorrInnen(1) = peAbzug(piIdx, 1)
                        piWoMass = piWoMass Or 8
                    End If

                    If bIstEinsatz Then
                        ' Outer layer for an insert: layer 1 lookup into column 2, then the ay
                        ' override, then flag 1.
                        FLLG_FuellungsGenerator_AufrufWerte_Einsatz(piIdx, piFeldNr, 2, 1, iPtrLageFeld, iPtrLageGLL, ptKoord)
                        ptKoord(piIdx, 2).ay = FLLG_FuellungsGenerator_Runden(peAussen(piIdx, 3) + peAbzug(piIdx, 3))
                        peKorrAussen(3) = peAbzug(piIdx, 3)
                        piWoMass = piWoMass Or 1
                    Else
                        ' Same growth by the allowance as in variant 1, recorded in peKorrAussen.
                        ptKoord(piIdx, 2).ax = FLLG_FuellungsGenerator_Runden(peAussen(piIdx, 0) - peZugabe(piIdx, 0))
                        peKorrAussen(0) = peZugabe(piIdx, 0)
                        ptKoord(piIdx, 2).ay = FLLG_FuellungsGenerator_Runden(peAussen(piIdx, 3) - peZugabe(piIdx, 3))
                        peKorrAussen(3) = peZugabe(piIdx, 3)
                        ptKoord(piIdx, 2).ex = FLLG_FuellungsGenerator_Runden(peAussen(piIdx, 2) + peZugabe(piIdx, 2))
                        peKorrAussen(2) = peZugabe(piIdx, 2)
                        ptKoord(piIdx, 2).ey = FLLG_FuellungsGenerator_Runden(peAussen(piIdx, 1) + peZugabe(piIdx, 1))
                        peKorrAussen(1) = peZugabe(piIdx, 1)
                        piWoMass = piWoMass Or 2
                    End If
                Else
                    ' Without style "G", variant 2 reverses the directions used in variant 1. The
                    ' inner layer grows by the allowance (flag 8), and the outer layer below
                    ' shrinks by the deduction (flag 2).
                    If bIstEinsatz Then

                        FLLG_FuellungsGenerator_AufrufWerte_Einsatz(piIdx, piFeldNr, 1, 1, iPtrLageFeld, iPtrLageGLL, ptKoord)
                        ptKoord(piIdx, 1).ay = FLLG_FuellungsGenerator_Runden(peAussen(piIdx, 3) + peAbzug(piIdx, 3))
                        peKorrInnen(3) = peAbzug(piIdx, 3)
                        piWoMass = piWoMass Or 4
                    Else
                        ' For example, peAussen(i,3)=50 with peZugabe(i,3)=2 gives ay 48, and each
                        ' allowance is stored in peKorrInnen at the same index.
                        ptKoord(piIdx, 1).ax = FLLG_FuellungsGenerator_Runden(peAussen(piIdx, 0) - peZugabe(piIdx, 0))
                        peKorrInnen(0) = peZugabe(piIdx, 0)
                        ptKoord(piIdx, 1).ay = FLLG_FuellungsGenerator_Runden(peAussen(piIdx, 3) - peZugabe(piIdx, 3))
                        peKorrInnen(3) = peZugabe(piIdx, 3)
                        ptKoord(piIdx, 1).ex = FLLG_FuellungsGenerator_Runden(peAussen(piIdx, 2) + peZugabe(piIdx, 2))
                        peKorrInnen(2) = peZugabe(piIdx, 2)
                        ptKoord(piIdx, 1).ey = FLLG_FuellungsGenerator_Runden(peAussen(piIdx, 1) + peZugabe(piIdx, 1))
                        peKorrInnen(1) = peZugabe(piIdx, 1)
                        piWoMass = piWoMass Or 8
                    End If

                    If bIstEinsatz Then

                        ' The outer layer for an insert reads layer 2 into column 2 before the ay
                        ' override and flag 1.
                        FLLG_FuellungsGenerator_AufrufWerte_Einsatz(piIdx, piFeldNr, 2, 2, iPtrLageFeld, iPtrLageGLL, ptKoord)
                        ptKoord(piIdx, 2).ay = FLLG_FuellungsGenerator_Runden(peAussen(piIdx, 3) + peAbzug(piIdx, 3))
                        peKorrAussen(3) = peAbzug(piIdx, 3)
                        piWoMass = piWoMass Or 1
                    Else
                        ' Inward move by the deduction; peAussen(i,1)=600 with peAbzug(i,1)=5
                        ' gives ey 595.
                        ptKoord(piIdx, 2).ax = FLLG_FuellungsGenerator_Runden(peAussen(piIdx, 0) + peAbzug(piIdx, 0))
                        peKorrAussen(0) = peAbzug(piIdx, 0)
                        ptKoord(piIdx, 2).ay = FLLG_FuellungsGenerator_Runden(peAussen(piIdx, 3) + peAbzug(piIdx, 3))
                        peKorrAussen(3) = peAbzug(piIdx, 3)
                        ptKoord(piIdx, 2).ex = FLLG_FuellungsGenerator_Runden(peAussen(piIdx, 2) - peAbzug(piIdx, 2))
                        peKorrAussen(2) = peAbzug(piIdx, 2)
                        ptKoord(piIdx, 2).ey = FLLG_FuellungsGenerator_Runden(peAussen(piIdx, 1) - peAbzug(piIdx, 1))
                        peKorrAussen(1) = peAbzug(piIdx, 1)
                        piWoMass = piWoMass Or 2
                    End If
                End If

                ' Variant 2 copies both layers, inner into column 3 and outer into column 4, so
                ' neither repeats the bounds in column 0.
                ptKoord(piIdx, 3) = ptKoord(piIdx, 1).Clone()
                ptKoord(piIdx, 4) = ptKoord(piIdx, 2).Clone()
        End Select

        ' Puts back the marker saved on entry.
        csFehlerzeile = alt
    End Sub

    ' Für den Einsatz, welcher nur durch Folga_PF berücksichtigt wird, siehe auch Folga_PF!
    Public Sub FLLG_FuellungsGenerator_AufrufWerte_Einsatz(piIdx As Short,
                                        piFeldNr As Short,
                                        piWas As Short,
                                        piLage As Short,
                                        ByRef piIdxLage As Short(),
                                        ByRef piIdxGll As Short(),
                                        ByRef ptKoord As Types.bildkoord(,))

        ' Fills column piWas of row piIdx from layer piLage. Height and width are chosen
        ' separately, so one can come from a glazing bead and the other from a frame side. The
        ' previous error-line marker is saved here and restored at the end.
        Dim alt As Integer = csFehlerzeile
        csFehlerzeile = 6186022

        Dim bHatGll As Boolean = False

        'Höhe?
        If piIdxGll(0) > 0 AndAlso BSglasleiste(piIdxGll(0)).iStdPtr(piLage) > 0 Then
            bHatGll = True
        End If
        If bHatGll Then
            ' CShort rounds to the nearest whole number with halves going to even, so 12.5 gives
            ' 12 and 13.5 gives 14. Values outside −32768..32767 raise an OverflowException.
            ptKoord(piIdx, piWas).ay = CShort(BSglasleiste(piIdxGll(0)).tInnen(piLage).ay)
            ptKoord(piIdx, piWas).ey = CShort(BSglasleiste(piIdxGll(0)).tInnen(piLage).ey)
        Else
            ptKoord(piIdx, piWas).ay = CShort(BS1felds(piIdxLage(0)).innen.ay)
            ptKoord(piIdx, piWas).ey = CShort(BS1felds(piIdxLage(0)).innen.ey)
        End If

        'breite
        bHatGll = False
        If piIdxGll(1) > 0 AndAlso BSglasleiste(piIdxGll(1)).iStdPtr(piLage) > 0 Then
            bHatGll = True
        End If
        If bHatGll Then
            ' Width comes from the bead in slot 1 under the same test as the height; otherwise it
            ' comes from the inner ax/ex of the course-"3" frame side.
            ptKoord(piIdx, piWas).ax = CShort(BSglasleiste(piIdxGll(1)).tInnen(piLage).ax)
            ptKoord(piIdx, piWas).ex = CShort(BSglasleiste(piIdxGll(1)).tInnen(piLage).ex)
        Else
            ptKoord(piIdx, piWas).ax = CShort(BS1felds(piIdxLage(1)).innen.ax)
            ptKoord(piIdx, piWas).ex = CShort(BS1felds(piIdxLage(1)).innen.ex)
        End If
        ' Restores the marker that was active when the helper was called.
        csFehlerzeile = alt
    End Sub

End Module
