' Builds and checks special fork-shaped glazing bars (type codes 600–603, 610–613 and 620–623)
' inside rectangular bar fields, working on the module-wide tables BSsprfeld, BSsprfeldseite and
' BSspr and their HS counterparts HSsprfeld, HSsprfeldseite and HSspr. SPR_B_Sondertypen is the
' entry point. It rejects unsuitable fields with numeric error codes, dispatches by type code to a
' leg builder, then aligns the field structure through SPR_B_Sondertypen_FelderAngleichen. The
' remaining routines are geometric helpers: placing a reference point from a typed measure,
' finding a field side by its course code, correcting the seat of a fork leg, and producing the
' endpoints or glass-dividing segments of single legs. Every routine saves the global
' csFehlerzeile, puts its own csThisSub code there and writes the saved value back before each
' return.
Imports Telbetra.Construction.Types
Imports Telbetra.Construction.Text
Imports Telbetra.Construction.Utility.Math
Imports Telbetra.Construction.Utility
Imports Telbetra.Construction.Enums
Public Module erf630
    Const klModul As Short = 6175
    ''' <summary>
    ''' Each routine's csThisSub equals this ID plus a distinct even offset (2, 4, 6 …), which keeps
    ''' the codes of this module in one block.
    ''' </summary>
    Const klModulID As Integer = 6175000

    ' Spr-Prüfung, ob bei Bestellkz "3" oder "a" letzte (Glas-) Teilung an UrRahmenseite geht
    Public Function SPR_B_checkglasteilend(ByRef nr As Short) As Boolean
        Dim sk As Boolean
        Dim sfnr As Short
        Const csThisSub As Integer = 6175002

        ' The caller's marker is kept here and written back on exit, so nested calls leave
        ' csFehlerzeile as they found it.
        Dim csFehlerzeileZwischenspeicher As Integer
        csFehlerzeileZwischenspeicher = csFehlerzeile
        csFehlerzeile = csThisSub


        ' Starts from True and turns False only when the side's urseite points at a bar. An
        ' absolute value above 5000 names the BSspr entry at that value minus 5000 (for example
        ' −5012 gives entry 12), and that bar's kz character must have bit 8 clear for the result
        ' to be False. Sides with an absolute urseite of 5000 or less always pass.
        sk = True
        If (Math.Abs(BSsprfeldseite(nr).urseite) > 5000) Then
            sfnr = Math.Abs(BSsprfeldseite(nr).urseite) - 5000
            If ((Asc_C(BSspr(sfnr).kz) And 8) = 0) Then
                sk = False
            End If
        End If

        csFehlerzeile = csFehlerzeileZwischenspeicher

        Return sk
    End Function
    Public Sub SPR_B_gabelbezugspunkt(ByRef feldnr As Short, ByRef index As Short, ByRef eingabe As SprossenEingabe, ByRef punkt As Single, ByRef minmax As echtkoord)
        Dim seite As Short

        Const csThisSub As Integer = 6175004

        Dim csFehlerzeileZwischenspeicher As Integer
        csFehlerzeileZwischenspeicher = csFehlerzeile
        csFehlerzeile = csThisSub


        Dim teil As Single
        Dim nn As Short
        Dim uf As Short
        Dim feld As Short
        Dim c As Short
        Dim z As String
        Dim zae As Single
        Dim nen As Single
        Dim merkz As Short


        z = ""

        ' The measure is either a fraction such as "1/3" or a plain length. merkz records which
        ' form it is, and that later selects relative or absolute placement.
        z = eingabe.mass(index).ToString()

        merkz = InStr(z, "/")
        If merkz > 0 Then
            ' Numerator and denominator are read with Val and converted through CShort, so "1/3"
            ' gives teil ≈ 0.333. A denominator of 0 yields an infinite or NaN Single.
            zae = CShort(Val(Mid(z, 1, merkz - 1)))
            nen = CShort(Val(Mid(z, merkz + 1)))
            teil = zae / nen
        Else
            teil = CSng(Val(z))
        End If
        ' The bezug character packs two settings per measure. For the first measure, bits 0–1 pick
        ' the reference frame and bits 2–3 the edge; for the second measure, bits 4–5 and bits 6–7
        ' do the same. Example: code 41 (binary 0010 1001) gives seite 1, c 2 for index 1 and
        ' seite 2, c 0 for index 2.
        If index = 1 Then
            seite = Asc_C(eingabe.ezlage.bezug) And 3
            c = (Asc_C(eingabe.ezlage.bezug) And 12) \ 4
        Else
            seite = (Asc_C(eingabe.ezlage.bezug) And 48) \ 16
            c = (Asc_C(eingabe.ezlage.bezug) And 192) \ 64
        End If

        ' The reference frame fills minmax with bounds. 0 uses the bar field itself; 1 uses a
        ' field chosen through fptr(1) or fptr(2) of the BSfeldueb entry, depending on kz bit 4; 2
        ' uses the frame reached through bldueb(1). A value of 3 leaves minmax as passed in.
        Select Case seite
            Case 0
                Call GRZ_sprossenfeld(feldnr, minmax, False)
            Case 1
                ' The character code of the first uf character is used as the BSfeldueb index.
                uf = Asc_C(Mid(BSsprfeld(feldnr).uf.ToString(), 1, 1))
                If (Asc_C(BSsprfeld(feldnr).kz) And 4) <> 4 Then
                    feld = BSfeldueb(uf).fptr(1)
                Else
                    feld = BSfeldueb(uf).fptr(2)
                End If
                Call GRZ_feld(feld, minmax, BS1felds, "I", " ", 0, 0, 0, False)
            Case 2
                uf = Asc_C(Mid(BSsprfeld(feldnr).uf.ToString(), 1, 1))
                nn = Asc_C(BSfeldueb(uf).bldueb(1))
                feld = BS1bldueb(nn).ptr
                Call GRZ_blendrahmen(feld, minmax, BS1bld, "A", " ", 0, 0, 0, False)
        End Select

        ' c picks the edge the distance is measured from: 0 back from ey toward ay, 1 back from ex
        ' toward ax, 2 forward from ay, 3 forward from ax. A fraction scales the full span.
        ' Example: ay = 0, ey = 1200, measure "1/3", c = 0 gives 1200 − 1200 × 0.333 = 800, while
        ' measure "300" with c = 2 gives 300.
        Select Case c
            Case 0
                If merkz > 0 Then
                    punkt = minmax.ey - (minmax.ey - minmax.ay) * teil
                Else
                    punkt = minmax.ey - teil
                End If
            Case 1
                If merkz > 0 Then
                    punkt = minmax.ex - (minmax.ex - minmax.ax) * teil
                Else
                    punkt = minmax.ex - teil
                End If
            Case 2
                If merkz > 0 Then
                    punkt = minmax.ay + (minmax.ey - minmax.ay) * teil
                Else
                    punkt = minmax.ay + teil
                End If
            Case 3
                If merkz > 0 Then
                    punkt = minmax.ax + (minmax.ex - minmax.ax) * teil
                Else
                    punkt = minmax.ax + teil
                End If
        End Select

        csFehlerzeile = csFehlerzeileZwischenspeicher
    End Sub

    Public Function SPR_B_holefeldseitennr(ByRef feldnr As Short, ByRef kurs As String) As Short
        Dim seit As Short
        Dim i As Short
        Const csThisSub As Integer = 6175006

        Dim csFehlerzeileZwischenspeicher As Integer
        csFehlerzeileZwischenspeicher = csFehlerzeile
        csFehlerzeile = csThisSub

        ' Walks the circular side list of the field, starting at fptr and following wptr until it
        ' comes back to the start, and returns the first side whose kurs equals the given code. A
        ' result of 0 means no side matched. The loop ends only if the wptr chain closes back on
        ' fptr.
        SPR_B_holefeldseitennr = 0
        i = BSsprfeld(feldnr).fptr
        seit = i
        Do
            If CStr(BSsprfeldseite(seit).kurs) = kurs Then
                SPR_B_holefeldseitennr = seit
                csFehlerzeile = csFehlerzeileZwischenspeicher
                ' The jump skips the second restore because the marker was already written back
                ' just above.
                GoTo ho
            End If
            seit = BSsprfeldseite(seit).wptr
        Loop Until i = seit
        csFehlerzeile = csFehlerzeileZwischenspeicher
ho:
    End Function
    Public Sub SPR_B_SitzGabel(ByRef breite As Single, ByRef s1 As String, ByRef s2 As String, ByRef x1 As Single, ByRef y1 As Single, ByRef x2 As Single, ByRef y2 As Single, ByRef sitz1 As Short, ByRef sitz2 As Short)
        Const csThisSub As Integer = 6175008

        Dim csFehlerzeileZwischenspeicher As Integer
        csFehlerzeileZwischenspeicher = csFehlerzeile
        csFehlerzeile = csThisSub


        ' Seat codes are the character codes of s1 and s2. The direction of the leg from (x1, y1)
        ' to (x2, y2) decides which end has 1 and 3 swapped: directions 1–4 swap them in sitz1,
        ' directions 0 and 5–7 in sitz2. Other seat values stay unchanged.
        sitz1 = Asc_C(s1)
        sitz2 = Asc_C(s2)

        Select Case CShort(Richtung(CDbl(x1), CDbl(y1), CDbl(x2), CDbl(y2), 0))
            Case 1, 2, 3, 4
                If sitz1 = 1 Then
                    sitz1 = 3
                ElseIf sitz1 = 3 Then
                    sitz1 = 1
                End If
            Case 0, 5, 6, 7
                If sitz2 = 1 Then
                    sitz2 = 3
                ElseIf sitz2 = 3 Then
                    sitz2 = 1
                End If
        End Select

        ' Seats adding up to 4 (such as 1 and 3, or 2 and 2) need no correction. Otherwise the
        ' offset from SPR_B_Abstandverdrehung is divided by the leg length, its arcsine is handed
        ' to SPR_B_rotation, and the point returned there replaces x2, y2.
        If (sitz1 <> 4 - sitz2) Then

            Dim laenge As Single = Math.Sqrt((y1 - y2) ^ 2 + (x1 - x2) ^ 2)
            Dim winkel As Single = SPR_B_Abstandverdrehung(breite, 0, 0, sitz1, sitz2) / laenge
            Dim xneu As Single
            Dim yneu As Single

            SPR_B_rotation(SPR_arcsin(winkel), x1, y1, x2, y2, xneu, yneu)
            x2 = xneu
            y2 = yneu

        End If

        csFehlerzeile = csFehlerzeileZwischenspeicher
    End Sub

    Public Function SPR_B_Sondertypen(ByRef piFeldNr As Short, ByRef ptEingabe As SprossenEingabe) As Short
        Dim idx As Short
        Dim iError As Short
        Dim iFall1 As Short
        Dim iFall2 As Short

        Const csThisSub As Integer = 6175010

        Dim csFehlerzeileZwischenspeicher As Integer
        csFehlerzeileZwischenspeicher = csFehlerzeile
        csFehlerzeile = csThisSub


        ' Returns 0 on success, or an error number: 23 if the field is not a rectangle; 20 when kz
        ' bit 4 is set but the first five uf characters contain no Chr(0); the code from
        ' SPR_B_istsprossevorhanden; 32 if a glass-dividing variant meets a non-dividing field;
        ' the leg builder's code; or the SPR_B_Felder or SPR_B_Glasfelder result minus 900 (923
        ' gives 23).
        SPR_B_Sondertypen = 0


        If Not SPR_B_Rechteck(piFeldNr) Then
            ' Sondersprossen können nur in Rechtecken eingeflochten werden
            SPR_B_Sondertypen = 23
            csFehlerzeile = csFehlerzeileZwischenspeicher
            Exit Function
        ElseIf (Asc_C(ptEingabe.kz) And 4) = 4 AndAlso InStr(Left(BSsprfeld(piFeldNr).uf.ToString(), 5), Chr(0)) = 0 Then
            ' Sondersprossen können nur in ersten Blendrahmenfeldern eingeflochten werden
            SPR_B_Sondertypen = 20
            csFehlerzeile = csFehlerzeileZwischenspeicher
            Exit Function
        End If
        iError = SPR_B_istsprossevorhanden(BSsprfeld(piFeldNr).uf.ToString(), piFeldNr)
        If iError > 0 Then
            SPR_B_Sondertypen = iError
            csFehlerzeile = csFehlerzeileZwischenspeicher
            Exit Function
        End If

        Dim iGlas As Short
        ' iGlas becomes 1 only for a glass-dividing first variant. Only then is iFall1 taken from
        ' the glass-field mapping; it is handed on to the leg builders.
        If SPR_B_istglasteilend(ptEingabe.variante(1)) Then iGlas = 1
        ' GLASTEILUNG
        ' 1. Durchlauf
        If iGlas = 1 Then
            iFall1 = SPR_B_Gebilde_GlasfeldZuSprfeld(piFeldNr)
            If SPR_nichtglasteilend(piFeldNr) Then
                SPR_B_Sondertypen = 32
                csFehlerzeile = csFehlerzeileZwischenspeicher
                Exit Function
            End If
        End If
        ' Sondersprossen-Blöcke
        Select Case ptEingabe.typeingabe
            ' Type codes map to a case index 1–4: for example 602 gives idx 3 for SPR_B_STGabel1,
            ' and 611 gives idx 2 for SPR_B_STGabel2. Codes outside the three blocks build nothing
            ' and leave iError at 0.
            Case 600 To 603
                idx = ptEingabe.typeingabe - 599
                iError = SPR_B_STGabel1(piFeldNr, idx, ptEingabe, iGlas, iFall1)
            Case 610 To 613
                idx = ptEingabe.typeingabe - 609
                iError = SPR_B_STGabel2(piFeldNr, idx, ptEingabe, iGlas, iFall1)
            Case 620 To 623
                idx = ptEingabe.typeingabe - 619
                iError = SPR_B_STGabel3(piFeldNr, idx, ptEingabe, iGlas, iFall1)
        End Select

        If iError > 0 Then
            SPR_B_Sondertypen = iError
            csFehlerzeile = csFehlerzeileZwischenspeicher
            Exit Function
        End If

        ' Felder angleichen in der Feldstruktur
        ' --> wegen der Prüfung SPR_B_Anfangspruefung()
        If (Asc_C(ptEingabe.kz) And 4) = 4 Then
            ' The field structure is rebuilt first, then the glass fields for glass-dividing
            ' variants, and only after both succeed are the fields aligned. A nonzero iFall2 from
            ' either step stops here.
            Call SPR_B_Felder(piFeldNr, iFall2, False)
            If iFall2 > 0 Then
                SPR_B_Sondertypen = iFall2 - 900
                csFehlerzeile = csFehlerzeileZwischenspeicher
                Exit Function
            End If
            If iGlas = 1 Then
                Call SPR_B_Glasfelder(piFeldNr, iFall2, False, 0)
                If iFall2 > 0 Then
                    SPR_B_Sondertypen = iFall2 - 900
                    csFehlerzeile = csFehlerzeileZwischenspeicher
                    Exit Function
                End If
            End If
            SPR_B_Sondertypen_FelderAngleichen(piFeldNr)
        End If
        ' Grows HSsprfeld and its counter to BSz.sprueb when the HS table is shorter than the BS
        ' table.
        If BSz.hsprueb < BSz.sprueb Then
            BSz.hsprueb = BSz.sprueb
            ReDim Preserve HSsprfeld(BSz.hsprueb)
            Initialize(HSsprfeld)
        End If

        csFehlerzeile = csFehlerzeileZwischenspeicher
    End Function


    ' Prog: SPR_B_Sondertypen_FelderAngleichen()
    ' Desc: Felder angleichen in der Feldstruktur nötig wegen der Prüfung SPR_B_Anfangspruefung()
    ' Date: 09.08.2007
    Public Sub SPR_B_Sondertypen_FelderAngleichen(ByRef piFeldNr As Short)
        Dim i As Short
        Dim j As Short
        Dim iBlIdx As Short                     ' Blendrahmen-Feldnummer
        Dim iBlRahmenZaehler As Short
        Dim i16StartsprRahmen As Short          ' Neue Startsprosse des Blendrahmens (BV-Richtung)
        Dim iSprIdx As Short                    ' Index der Sprossen/Pfosten des Blendrahmenfeldes
        Dim iSprRahmenZaehler As Short          ' Zähler für die Sprossen des Blendrahmenfeldes
        Dim i16FelderAngleichenKz As Short
        Dim sUFTeil As String
        Dim smBl_RahmenBV As String
        Dim smSpr_RahmenBV As String
        Dim tBlFelderAngleichen() As FelderAngleichen
        Dim tSprFelderAngleichen() As FelderAngleichen
        Const csThisSub As Integer = 6175012

        Dim csFehlerzeileZwischenspeicher As Integer
        csFehlerzeileZwischenspeicher = csFehlerzeile
        csFehlerzeile = csThisSub

        ' Index 0 stays unused; entries from 1 upward are added as matching fields are found.
        ReDim tBlFelderAngleichen(1)
        ReDim tSprFelderAngleichen(1)
        Initialize(tBlFelderAngleichen)
        Initialize(tSprFelderAngleichen)

        ' Feldart bestimmen (kz und feldtiefe)
        If (Asc_C(BSsprfeld(piFeldNr).kz) And 4) = 4 Then
            i16FelderAngleichenKz = 4
        Else
            i16FelderAngleichenKz = 0
        End If
        ' i is the division level of the field. Candidates must share the first i uf characters,
        ' have the same kz bit 4 value and have a character other than Chr(0) at position i + 1.
        i = SPR_Feldteilungsstufe(piFeldNr)

        sUFTeil = Left(BSsprfeld(piFeldNr).uf.ToString(), i)
        ' ::: Blendrahmenfelder finden, die an Sondersprossen angeglichen werden müssen
        '     Sie sind als "Startsprosse" vorhanden, und müssen beim ersten Durchlaufen also
        '     wie "Sprossenfelder behandelt werden"
        For iBlIdx = 1 To BSz.sprueb
            ' Fields whose kz is "F" are skipped.
            If CStr(BSsprfeld(iBlIdx).kz) <> "F" AndAlso (Left(BSsprfeld(iBlIdx).uf.ToString(), i) = sUFTeil And (Asc_C(BSsprfeld(iBlIdx).kz) And 4) = i16FelderAngleichenKz) AndAlso Mid(BSsprfeld(iBlIdx).uf.ToString(), (i + 1), 1) <> Chr(0) Then
                ' Merken des angleichenden Blendrahmenfeldes und seines BV-Kursüberblickes
                iBlRahmenZaehler += 1
                ReDim Preserve tBlFelderAngleichen(iBlRahmenZaehler)
                Initialize(tBlFelderAngleichen)
                tBlFelderAngleichen(iBlRahmenZaehler).iIdx = iBlIdx
                i16StartsprRahmen = BSsprfeld(iBlIdx).fptr
                j = i16StartsprRahmen
                smBl_RahmenBV = ""
                Do
                    ' Only the even course codes 0, 2, 4 and 6 are collected, in ring order from
                    ' the start side.
                    If InStr("0246", BSsprfeldseite(j).kurs.ToString()) > 0 Then
                        smBl_RahmenBV = smBl_RahmenBV & BSsprfeldseite(j).kurs.ToString()
                    End If
                    j = (BSsprfeldseite(j).wptr)
                Loop Until i16StartsprRahmen = j
                ' Doubling the sequence lets InStr find a rotated version. "0246" doubled is
                ' "02460246", which contains "4602" and "6024".
                tBlFelderAngleichen(iBlRahmenZaehler).sKurs = smBl_RahmenBV & smBl_RahmenBV               '"02464602464" 
            End If
        Next iBlIdx

        ' ::: Sprossenfelder finden, die an den Startsprossen der sondertypenanzugleichenden, angefügten Rahmenfelder angeglichen werden müssen
        '     Bei dieser Neueinteilung, ist das Feld somit als Blendrahmen-Feld umgewandelt worden, 
        '     und hat an den erzeugten Startsprossen den Löwenanteil der Koordinaten, die es im alten
        '     Spross-Feld auch schon hatte. 
        '     Diese Höhe ist exakt dem Abstand des Sondersteines, zur Spross bemessen. 
        '
        '     Es erfolgt eine Feststellung der Kursentsprechungen der Feldaußenseiten von Start- und Endsprosse beim Sprossenfeld,
        '     sowie Angleichung der Sprosssenfeld-BV-Analogien zu den Blendrahmen- und Sprossen- Feld-BV-Analogien. 
        '     (Bei Sondersprosse "_C" kann es sonst von oben nach unten sogar verschoben sein !!!)
        For iSprIdx = 1 To BSz.hsprueb
            If CStr(HSsprfeld(iSprIdx).kz) <> "F" AndAlso (Left(HSsprfeld(iSprIdx).uf.ToString(), i) = sUFTeil And (Asc_C(HSsprfeld(iSprIdx).kz) And 4) = i16FelderAngleichenKz) AndAlso Mid(HSsprfeld(iSprIdx).uf.ToString(), (i + 1), 1) <> Chr(0) Then
                ' Merken des angleichenden Spross/Pfostenfeldes und seines BV-Kurs-Überblick
                iSprRahmenZaehler += 1
                ReDim Preserve tSprFelderAngleichen(iSprRahmenZaehler)
                Initialize(tSprFelderAngleichen)
                tSprFelderAngleichen(iSprRahmenZaehler).iIdx = iSprIdx
                i16StartsprRahmen = HSsprfeld(iSprIdx).fptr
                j = i16StartsprRahmen
                smSpr_RahmenBV = ""
                Do
                    If InStr("0246", HSsprfeldseite(j).kurs.ToString()) > 0 Then
                        smSpr_RahmenBV = smSpr_RahmenBV & HSsprfeldseite(j).kurs.ToString()
                    End If
                    j = (HSsprfeldseite(j).wptr)
                Loop Until i16StartsprRahmen = j
                ' The HS sequence stays single because it is the one searched for inside the
                ' doubled BS sequence.
                tSprFelderAngleichen(iSprRahmenZaehler).sKurs = smSpr_RahmenBV         '  "02"
            End If
        Next iSprIdx
        ' Matching runs only when both passes found the same nonzero number of fields; otherwise
        ' nothing is changed.
        If iSprRahmenZaehler > 0 And iBlRahmenZaehler = iSprRahmenZaehler Then
            Dim iStartSprTemp() As Short
            Dim iGefundenerFeldzeiger() As Short
            ReDim iStartSprTemp(iSprRahmenZaehler)
            ' The start pointers are copied before any fptr is overwritten, so the assignments
            ' below read the original values.
            For i = 1 To iSprRahmenZaehler
                iStartSprTemp(i) = HSsprfeld(tSprFelderAngleichen(i).iIdx).fptr   ' die Startsprossen des Sondersteines suchen
            Next i
            ReDim iGefundenerFeldzeiger(iSprRahmenZaehler)
            For i = 1 To iBlRahmenZaehler
                For j = 1 To iSprRahmenZaehler
                    ' Each collected BS field takes the first HS field whose course sequence
                    ' occurs inside its own. Positions without a match keep 0 and are skipped
                    ' below.
                    If InStr(tBlFelderAngleichen(i).sKurs, tSprFelderAngleichen(j).sKurs) > 0 Then
                        iGefundenerFeldzeiger(i) = tSprFelderAngleichen(j).iIdx
                        Exit For
                    End If
                Next j
            Next i
            ' Endlich: Das Blendrahmen-Feld kriegt in die Feldzeiger der Startsprosse die Startsprosse des ehemaligen Sprossen-Rahmenfeldes als Startsprosse
            For i = 1 To iSprRahmenZaehler
                ' The HS field found for position i receives the start pointer saved for the i-th
                ' collected HS field.
                If iGefundenerFeldzeiger(i) > 0 Then HSsprfeld(iGefundenerFeldzeiger(i)).fptr = iStartSprTemp(i)  ' Blendrahmenfeld_FPTR auf Spr.-Rahmenfeld_FPTR
            Next i
        End If

        csFehlerzeile = csFehlerzeileZwischenspeicher
    End Sub


    Public Sub SPR_B_STGabel1glas(ByRef feldnr As Short, ByRef fall As Short, ByRef eingabe As SprossenEingabe, ByRef merkvb() As Short)
        Const csThisSub As Integer = 6175014

        Dim csFehlerzeileZwischenspeicher As Integer
        csFehlerzeileZwischenspeicher = csFehlerzeile
        csFehlerzeile = csThisSub


        Dim i As Short
        Dim spr(3) As Short
        Dim nr As Short
        Dim vb1 As Short
        Dim vb2 As Short
        Dim vb3 As Short
        Dim schnitt(2) As schnitteglas
        Dim px1 As Single
        Dim py1 As Single
        Dim polx As Single
        Dim poly As Single
        Dim glaskoord As New neukoord
        ' Builds three glass-dividing segments, one per bar in merkvb(1..3), records each with
        ' SPR_B_AufnehmenGlas into spr(1..3), and then links them through verbindung, where an
        ' index plus 5000 refers to another bar.
        Initialize(schnitt)
        glaskoord.typ = "l"c
        ' The midline of bar merkvb(1) is the average of its left and right side lines, and the
        ' glass segment follows it.
        glaskoord.ax = (BSspr(merkvb(1)).seiteLiRe(1).ax + BSspr(merkvb(1)).seiteLiRe(2).ax) / 2
        glaskoord.ay = (BSspr(merkvb(1)).seiteLiRe(1).ay + BSspr(merkvb(1)).seiteLiRe(2).ay) / 2
        glaskoord.ex = (BSspr(merkvb(1)).seiteLiRe(1).ex + BSspr(merkvb(1)).seiteLiRe(2).ex) / 2
        glaskoord.ey = (BSspr(merkvb(1)).seiteLiRe(1).ey + BSspr(merkvb(1)).seiteLiRe(2).ey) / 2
        Call SPR_B_STGabel1glas_Aussenpkt(fall, glaskoord, px1, py1, polx, poly)
        ' SPR_B_SchnittGlasseite fills schnitt(1) and schnitt(2) with the midline's crossings with
        ' the glass field, and KurzPunkt compares them with the outer point px1, py1. On result 1
        ' the first crossing is moved to the outer point, otherwise the second. The other end
        ' moves to polx, poly and is joined to merkvb(2) + 5000, while vb1 keeps the connection of
        ' the end moved outward.
        Call SPR_B_SchnittGlasseite(False, True, 0, 0, feldnr, glaskoord, schnitt, i)
        ' Korrektur ???
        If KurzPunkt(schnitt(1).seite.xs, schnitt(1).seite.ys, schnitt(2).seite.xs, schnitt(2).seite.ys, px1, py1, px1, py1) = 1 Then
            schnitt(1).seite.xs = px1
            schnitt(1).seite.ys = py1
            schnitt(2).seite.xs = polx
            schnitt(2).seite.ys = poly
            schnitt(2).seite.vb = merkvb(2) + 5000
            vb1 = schnitt(1).seite.vb
        Else
            schnitt(2).seite.xs = px1
            schnitt(2).seite.ys = py1
            schnitt(1).seite.xs = polx
            schnitt(1).seite.ys = poly
            schnitt(1).seite.vb = merkvb(2) + 5000
            vb1 = schnitt(2).seite.vb
        End If

        Call SPR_B_AufnehmenGlas(1, feldnr, eingabe, schnitt, i, glaskoord, 0, spr(1))
        ' 2. Durchlauf
        glaskoord.ax = (BSspr(merkvb(2)).seiteLiRe(1).ax + BSspr(merkvb(2)).seiteLiRe(2).ax) / 2
        glaskoord.ay = (BSspr(merkvb(2)).seiteLiRe(1).ay + BSspr(merkvb(2)).seiteLiRe(2).ay) / 2
        glaskoord.ex = (BSspr(merkvb(2)).seiteLiRe(1).ex + BSspr(merkvb(2)).seiteLiRe(2).ex) / 2
        glaskoord.ey = (BSspr(merkvb(2)).seiteLiRe(1).ey + BSspr(merkvb(2)).seiteLiRe(2).ey) / 2
        Call SPR_B_STGabel1glas_Aussenpkt(fall, glaskoord, px1, py1, polx, poly)
        Call SPR_B_SchnittGlasseite(False, True, 0, 0, feldnr, glaskoord, schnitt, i)
        ' Korrektur ???
        If KurzPunkt(schnitt(1).seite.xs, schnitt(1).seite.ys, schnitt(2).seite.xs, schnitt(2).seite.ys, px1, py1, px1, py1) = 1 Then
            schnitt(1).seite.xs = px1
            schnitt(1).seite.ys = py1
            schnitt(2).seite.xs = polx
            schnitt(2).seite.ys = poly
            schnitt(2).seite.vb = merkvb(1) + 5000
            vb2 = schnitt(1).seite.vb
        Else
            schnitt(2).seite.xs = px1
            schnitt(2).seite.ys = py1
            schnitt(1).seite.xs = polx
            schnitt(1).seite.ys = poly
            schnitt(1).seite.vb = merkvb(1) + 5000
            vb2 = schnitt(2).seite.vb
        End If
        Call SPR_B_AufnehmenGlas(1, feldnr, eingabe, schnitt, i, glaskoord, 0, spr(2))
        ' spr(1) and spr(2) are cross-linked with +5000 references, and each keeps its outer
        ' connection in the other slot. Fall 2 swaps the two slots of spr(1) and fall 4 those of
        ' spr(2); falls 1 and 3 use the same layout.
        Select Case fall
            Case 1
                HSspr(spr(1)).verbindung(1) = vb1
                HSspr(spr(1)).verbindung(2) = spr(2) + 5000
                HSspr(spr(2)).verbindung(1) = spr(1) + 5000
                HSspr(spr(2)).verbindung(2) = vb2
            Case 2
                HSspr(spr(1)).verbindung(2) = vb1
                HSspr(spr(1)).verbindung(1) = spr(2) + 5000
                HSspr(spr(2)).verbindung(1) = spr(1) + 5000
                HSspr(spr(2)).verbindung(2) = vb2
            Case 3
                HSspr(spr(1)).verbindung(1) = vb1
                HSspr(spr(1)).verbindung(2) = spr(2) + 5000
                HSspr(spr(2)).verbindung(1) = spr(1) + 5000
                HSspr(spr(2)).verbindung(2) = vb2
            Case 4
                HSspr(spr(1)).verbindung(1) = vb1
                HSspr(spr(1)).verbindung(2) = spr(2) + 5000
                HSspr(spr(2)).verbindung(1) = vb2
                HSspr(spr(2)).verbindung(2) = spr(1) + 5000
        End Select
        ' Third pass for merkvb(3). Its outer point is the start of its midline for falls 1 and 2
        ' and the end for falls 3 and 4. The inner point is the start of spr(1) when spr(1)'s
        ' verbindung(1) refers to spr(2), and its end otherwise.
        glaskoord.ax = (BSspr(merkvb(3)).seiteLiRe(1).ax + BSspr(merkvb(3)).seiteLiRe(2).ax) / 2
        glaskoord.ay = (BSspr(merkvb(3)).seiteLiRe(1).ay + BSspr(merkvb(3)).seiteLiRe(2).ay) / 2
        glaskoord.ex = (BSspr(merkvb(3)).seiteLiRe(1).ex + BSspr(merkvb(3)).seiteLiRe(2).ex) / 2
        glaskoord.ey = (BSspr(merkvb(3)).seiteLiRe(1).ey + BSspr(merkvb(3)).seiteLiRe(2).ey) / 2
        nr = (CShort(Richtung(CDbl(glaskoord.ax), CDbl(glaskoord.ay), CDbl(glaskoord.ex), CDbl(glaskoord.ey), 0)) Mod 4)
        Select Case fall
            Case 1, 2
                px1 = glaskoord.ax
                py1 = glaskoord.ay
                If Math.Abs(HSspr(spr(1)).verbindung(1)) = 5000 + spr(2) Then
                    polx = HSspr(spr(1)).seite.ax
                    poly = HSspr(spr(1)).seite.ay
                Else
                    polx = HSspr(spr(1)).seite.ex
                    poly = HSspr(spr(1)).seite.ey
                End If
            Case 3, 4
                px1 = glaskoord.ex
                py1 = glaskoord.ey
                If Math.Abs(HSspr(spr(1)).verbindung(1)) = 5000 + spr(2) Then
                    polx = HSspr(spr(1)).seite.ax
                    poly = HSspr(spr(1)).seite.ay
                Else
                    polx = HSspr(spr(1)).seite.ex
                    poly = HSspr(spr(1)).seite.ey
                End If
        End Select

        Call SPR_B_SchnittGlasseite(False, True, 0, 0, feldnr, glaskoord, schnitt, i)
        ' Korrektur ???
        If KurzPunkt(schnitt(1).seite.xs, schnitt(1).seite.ys, schnitt(2).seite.xs, schnitt(2).seite.ys, px1, py1, px1, py1) = 1 Then
            schnitt(1).seite.xs = px1
            schnitt(1).seite.ys = py1
            schnitt(2).seite.xs = polx
            schnitt(2).seite.ys = poly
            schnitt(2).seite.vb = merkvb(1) + 5000
            vb3 = schnitt(1).seite.vb
        Else
            schnitt(2).seite.xs = px1
            schnitt(2).seite.ys = py1
            schnitt(1).seite.xs = polx
            schnitt(1).seite.ys = poly
            schnitt(1).seite.vb = merkvb(1) + 5000
            vb3 = schnitt(2).seite.vb
        End If
        Call SPR_B_AufnehmenGlas(1, feldnr, eingabe, schnitt, i, glaskoord, 0, spr(3))
        ' spr(3) links to spr(1) in one slot and to its outer connection in the other. For falls 1
        ' and 2 the outer connection sits in slot 1; for falls 3 and 4 it sits in slot 2.
        Select Case fall
            Case 1, 2
                HSspr(spr(3)).verbindung(1) = vb3
                HSspr(spr(3)).verbindung(2) = spr(1) + 5000
            Case 3, 4
                HSspr(spr(3)).verbindung(1) = spr(1) + 5000
                HSspr(spr(3)).verbindung(2) = vb3
        End Select

        csFehlerzeile = csFehlerzeileZwischenspeicher
    End Sub

    Public Sub SPR_B_STGabel1glas_Aussenpkt(ByRef piFall As Short, ByRef ptGlaskoord As neukoord, ByRef pePx1 As Single, ByRef pePy1 As Single, ByRef pePx2 As Single, ByRef pePy2 As Single)
        Dim viRichtung As Short

        Const csThisSub As Integer = 6175016

        Dim csFehlerzeileZwischenspeicher As Integer
        csFehlerzeileZwischenspeicher = csFehlerzeile
        csFehlerzeile = csThisSub


        ' Direction codes are folded with Mod 4 and 0 becomes 4. So 0 and 4 give 4, 2 and 6 give
        ' 2, and odd codes give 1 or 3; for example Richtung 6 gives 2.
        viRichtung = Richtung(CDbl(ptGlaskoord.ax), CDbl(ptGlaskoord.ay), CDbl(ptGlaskoord.ex), CDbl(ptGlaskoord.ey), 0)
        viRichtung = viRichtung Mod 4
        If viRichtung = 0 Then viRichtung = 4
        ' Returns the outer point in pePx1/pePy1 and the opposite end in pePx2/pePy2. Fall 2
        ' always takes the end as outer point and fall 4 the start. Falls 1 and 3 depend on the
        ' folded direction and mirror each other; for folded direction 1 or 3 they leave all four
        ' outputs unchanged.
        Select Case piFall
            Case 1 ' GEÄ. % 90° / 180° / 90°
                If viRichtung = 4 Then
                    pePx1 = ptGlaskoord.ax
                    pePy1 = ptGlaskoord.ay
                    pePx2 = ptGlaskoord.ex
                    pePy2 = ptGlaskoord.ey
                ElseIf viRichtung = 2 Then
                    pePx1 = ptGlaskoord.ex
                    pePy1 = ptGlaskoord.ey
                    pePx2 = ptGlaskoord.ax
                    pePy2 = ptGlaskoord.ay
                End If
            Case 2 ' GEÄ. % 90°
                pePx1 = ptGlaskoord.ex
                pePy1 = ptGlaskoord.ey
                pePx2 = ptGlaskoord.ax
                pePy2 = ptGlaskoord.ay
            Case 3 ' GEÄ. % 180° / 90°
                If viRichtung = 4 Then
                    pePx1 = ptGlaskoord.ex
                    pePy1 = ptGlaskoord.ey
                    pePx2 = ptGlaskoord.ax
                    pePy2 = ptGlaskoord.ay
                ElseIf viRichtung = 2 Then
                    pePx1 = ptGlaskoord.ax
                    pePy1 = ptGlaskoord.ay
                    pePx2 = ptGlaskoord.ex
                    pePy2 = ptGlaskoord.ey
                End If
            Case 4 ' GEÄ. % 90°
                pePx1 = ptGlaskoord.ax
                pePy1 = ptGlaskoord.ay
                pePx2 = ptGlaskoord.ex
                pePy2 = ptGlaskoord.ey
        End Select

        csFehlerzeile = csFehlerzeileZwischenspeicher
    End Sub


    Public Sub SPR_B_STGabelsprosse3(ByRef feldnr As Short, ByRef fall As Short, ByRef spr1 As Short, ByRef spr2 As Short, ByRef breite As Single, ByRef grenzen As echtkoord, ByRef bezugx As Single, ByRef bezugy As Single, ByRef ptSchnitte() As schnitte)
        Dim minx As Single
        Dim miny As Single
        Dim maxx As Single
        Dim maxy As Single
        Dim greturnx As Single
        Dim greturny As Single
        Dim schnittx As Single
        Dim schnitty As Single
        Dim seite As Short

        Dim h As Single

        Const csThisSub As Integer = 6175018

        Dim csFehlerzeileZwischenspeicher As Integer
        csFehlerzeileZwischenspeicher = csFehlerzeile
        csFehlerzeile = csThisSub


        ' Each case takes the field side with course 7, 1, 3 or 5, reads the bounds of bar spr1,
        ' and places a leg of width breite around the reference coordinate. The leg is vertical at
        ' bezugx for falls 1 and 3 and horizontal at bezugy for falls 2 and 4. Example: bezugx =
        ' 500 and breite = 40 give edges at x = 480 and x = 520.
        Select Case fall
            Case 1
                seite = SPR_B_holefeldseitennr(feldnr, "7")
                Call SPR_B_holesprossenwerte(spr1, 2, minx, maxx, miny, maxy, greturnx, greturny, h)
                ' The h returned by SPR_B_holesprossenwerte is replaced by the first edge
                ' position.
                h = bezugx - breite / 2
                ' A vertical line through x = h, given by two points on it, is intersected with
                ' the bar described by the bounds, and the crossing comes back in schnittx,
                ' schnitty.
                Call Schnittlinielinie(CDbl(h), CDbl(0), CDbl(h), CDbl(100), CDbl(minx), CDbl(maxx), CDbl(miny), CDbl(maxy), schnittx, schnitty, False)
                ' ptSchnitte(1) holds the field-edge ends of the two leg edges and ptSchnitte(2)
                ' their bar ends. The second edge is offset by breite and takes the same y as the
                ' first edge's crossing. Field-edge ends carry the side's urseite; bar ends carry
                ' a 5000 + bar reference.
                ptSchnitte(1).seite(1).xs = h
                ptSchnitte(1).seite(1).ys = grenzen.ay
                ptSchnitte(1).seite(1).vb = BSsprfeldseite(seite).urseite
                ptSchnitte(2).seite(1).xs = schnittx
                ptSchnitte(2).seite(1).ys = schnitty
                ptSchnitte(2).seite(1).vb = 5000 + spr1
                ptSchnitte(1).seite(2).xs = h + breite
                ptSchnitte(1).seite(2).ys = grenzen.ay
                ptSchnitte(1).seite(2).vb = BSsprfeldseite(seite).urseite
                ptSchnitte(2).seite(2).xs = h + breite
                ptSchnitte(2).seite(2).ys = schnitty
                ptSchnitte(2).seite(2).vb = 5000 + spr2
            Case 2
                seite = SPR_B_holefeldseitennr(feldnr, "1")
                Call SPR_B_holesprossenwerte(spr1, 1, minx, maxx, miny, maxy, greturnx, greturny, h)
                ' Horizontal case: the first edge lies at bezugy + breite/2 and the second at h −
                ' breite, with both bar ends taking the x of the first crossing.
                h = bezugy + breite / 2
                Call Schnittlinielinie(CDbl(0), CDbl(h), CDbl(100), CDbl(h), CDbl(minx), CDbl(maxx), CDbl(miny), CDbl(maxy), schnittx, schnitty, False)
                ptSchnitte(1).seite(1).xs = grenzen.ax
                ptSchnitte(1).seite(1).ys = h
                ptSchnitte(1).seite(1).vb = BSsprfeldseite(seite).urseite
                ptSchnitte(2).seite(1).xs = schnittx
                ptSchnitte(2).seite(1).ys = schnitty
                ptSchnitte(2).seite(1).vb = -(5000 + spr1)
                ptSchnitte(1).seite(2).xs = grenzen.ax
                ptSchnitte(1).seite(2).ys = h - breite
                ptSchnitte(1).seite(2).vb = BSsprfeldseite(seite).urseite
                ptSchnitte(2).seite(2).xs = schnittx
                ptSchnitte(2).seite(2).ys = h - breite
                ptSchnitte(2).seite(2).vb = 5000 + spr2
            Case 3
                seite = SPR_B_holefeldseitennr(feldnr, "3")
                Call SPR_B_holesprossenwerte(spr1, 1, minx, maxx, miny, maxy, greturnx, greturny, h)
                h = bezugx - breite / 2
                Call Schnittlinielinie(CDbl(h), CDbl(0), CDbl(h), CDbl(100), CDbl(minx), CDbl(maxx), CDbl(miny), CDbl(maxy), schnittx, schnitty, False)
                ptSchnitte(1).seite(1).xs = h
                ptSchnitte(1).seite(1).ys = grenzen.ey
                ptSchnitte(1).seite(1).vb = BSsprfeldseite(seite).urseite
                ptSchnitte(2).seite(1).xs = schnittx
                ptSchnitte(2).seite(1).ys = schnitty
                ptSchnitte(2).seite(1).vb = -(5000 + spr1)
                ptSchnitte(1).seite(2).xs = h + breite
                ptSchnitte(1).seite(2).ys = grenzen.ey
                ptSchnitte(1).seite(2).vb = BSsprfeldseite(seite).urseite
                ptSchnitte(2).seite(2).xs = h + breite
                ptSchnitte(2).seite(2).ys = schnitty
                ptSchnitte(2).seite(2).vb = -(5000 + spr2)
            Case 4
                seite = SPR_B_holefeldseitennr(feldnr, "5")
                Call SPR_B_holesprossenwerte(spr1, 1, minx, maxx, miny, maxy, greturnx, greturny, h)
                h = bezugy + breite / 2
                Call Schnittlinielinie(CDbl(0), CDbl(h), CDbl(100), CDbl(h), CDbl(minx), CDbl(maxx), CDbl(miny), CDbl(maxy), schnittx, schnitty, False)
                ptSchnitte(1).seite(1).xs = grenzen.ex
                ptSchnitte(1).seite(1).ys = h
                ptSchnitte(1).seite(1).vb = BSsprfeldseite(seite).urseite
                ptSchnitte(2).seite(1).xs = schnittx
                ptSchnitte(2).seite(1).ys = schnitty
                ptSchnitte(2).seite(1).vb = -(5000 + spr1)
                ptSchnitte(1).seite(2).xs = grenzen.ex
                ptSchnitte(1).seite(2).ys = h - breite
                ptSchnitte(1).seite(2).vb = BSsprfeldseite(seite).urseite
                ptSchnitte(2).seite(2).xs = schnittx
                ptSchnitte(2).seite(2).ys = h - breite
                ptSchnitte(2).seite(2).vb = 5000 + spr2
        End Select

        csFehlerzeile = csFehlerzeileZwischenspeicher
    End Sub

End Module
