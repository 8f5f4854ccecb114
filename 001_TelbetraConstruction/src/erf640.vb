' Rebuilds and evaluates the Sprossen data held in the shared BS*, HS* and gt* arrays.
' SPR_B_Ausgangsfelder frees the old arcs, empties the Sprossen arrays and creates one Sprossen
' field per field overview. Each field gets a ring of field-edge sides (BSsprfeld) and a ring of
' glass-edge sides (HSsprfeld), linked by wptr. SPR_berechnung walks the user-entry list
' BSsprbenutzer from its head (zptr -1) to its tail (wptr -1), resolves each entry's side
' references in the rebuilt fields and dispatches it by typeingabe. SPR_UmrBerechnung then stores
' the outlines of every Sprosse as blocks in gtSprUmr. Each routine saves csFehlerzeile in ii and
' restores it on every exit.
Imports Telbetra.Construction.Text
Imports Telbetra.Construction.Types

Public Module erf640
    '#########################################################################################
    '#   Modul-Name      : erf640.BAS                                                        #
    '#   Void-Namen      : teilweise global/private                                          #
    '#   Parameterliste  :                                                                   #
    '#   Aufgabe         : Sprossenstatistik                                                 #
    '#   Datum           : 05.11.91                                                          #
    '#########################################################################################
    '   enthaltene Funktionen / Subroutinen :
    '    SPR_berechnung      DimalierteEingabe, darauf aufbauend SprossenbereichAufteilen und FuellenUmrissbildung und Detailliertesysteme DetSys126()
    '   deklarierte Sonderfunktionen :

    '#########################################################################################
    'Def-Anweisungen und alle Konstanten sowie Typdeklarationen nur als Modul
    Private Const klModul As Short = 6177
    Private Const klModulID As Integer = klModul * 1000

    ''' <summary>
    ''' Discards all computed Sprossen and rebuilds the Sprossen fields from the field overviews;
    ''' piDummy is not read. The order matters: every arc referenced by the old side and Sprosse
    ''' records is flagged free before the arrays are shrunk, because after the ReDim the pointers
    ''' to those arcs are lost.
    ''' </summary>
    Public Sub SPR_B_Ausgangsfelder(ByRef piDummy As Short)
        Dim ii As Integer
        Dim lLastchild As Integer
        Dim i, ifeld, ifuehrungsbogen, iWFeld As Short
        ii = csFehlerzeile
        ' The call to SPR_BezugSprGll that follows runs while BSspr still holds the previous
        ' Sprossen, since it reads their positions and their user entries to fill gtBezSprGll
        ' before the arrays are emptied below.
        csFehlerzeile = 6177002

        '***** Vorbereitung der Ausgangsfelder
        Call SPR_BezugSprGll()

        'alle SprossenfeldÜbersicht-Bögen löschen
        For i = 1 To CShort(Erfz22.Minimum(BSz.sprfeld, UBound(BSsprfeldseite)))
            ' Both the side's own arc (ptr) and its clear-span arc (iPtrL, created by
            ' SPR_SprfeldLicht) are freed. The loop bound is the smaller of the stored count and
            ' the array's upper bound, so a count larger than the array cannot index past its end.
            If BSsprfeldseite(i).ptr > 0 Then BSbogen(BSsprfeldseite(i).ptr).kz = "F"
            If BSsprfeldseite(i).iPtrL > 0 Then BSbogen(BSsprfeldseite(i).iPtrL).kz = "F"
        Next i

        'alle EinzelSprossen-Bögen löschen
        For i = 1 To BSz.sprosse
            For ifeld = 1 To 2
                ' Each BSspr record can reference two arcs, ptrbogen(1) and ptrbogen(2); a value
                ' of 0 means there is no arc.
                If BSspr(i).ptrbogen(ifeld) > 0 Then BSbogen(BSspr(i).ptrbogen(ifeld)).kz = "F"
            Next ifeld
        Next i

        For i = 1 To CShort(Erfz22.Minimum(BSz.hsprfeld, UBound(HSsprfeldseite)))
            If HSsprfeldseite(i).ptr > 0 Then BSbogen(HSsprfeldseite(i).ptr).kz = "F"
        Next i

        For i = 1 To BSz.Hsprosse
            If HSspr(i).ptrbogen > 0 Then BSbogen(HSspr(i).ptrbogen).kz = "F"
        Next i

        ' All Sprossen counts are zeroed and every Sprossen array is shrunk to index 1 and
        ' initialized. The rebuild below grows BSsprfeld, HSsprfeld and both side arrays again
        ' through ReDim Preserve, starting from these zero counts.
        BSz.sprosse = 0
        BSz.sprueb = 0
        BSz.sprfeld = 0

        BSz.Hsprosse = 0
        BSz.hsprfeld = 0
        BSz.hsprueb = 0

        ReDim BSspr(1)
        Utility.Initialize(BSspr)
        ReDim HSspr(1)
        Utility.Initialize(HSspr)
        ReDim BSsprfeld(1)
        Utility.Initialize(BSsprfeld)
        ReDim HSsprfeld(1)
        Utility.Initialize(HSsprfeld)
        ReDim BSsprfeldseite(1)
        Utility.Initialize(BSsprfeldseite)
        ReDim HSsprfeldseite(1)
        Utility.Initialize(HSsprfeldseite)

        For i = 1 To BSz.feldueb
            ' The walk around the field's BS1felds ring starts at fptr(1). If that entry carries
            ' bit 1, the start is moved to its successor via Nachfolgerflg with mask 1, so the
            ' walk begins on a side that is actually copied.
            ifuehrungsbogen = BSfeldueb(i).fptr(1)
            If (Asc_C(BS1felds(ifuehrungsbogen).kz) And 1) = 1 Then
                ifuehrungsbogen = Nachfolgerflg(ifuehrungsbogen, 1, BS1felds, False)
            End If
            Call SPR_feldueberblickfuellen(False, i, ifuehrungsbogen, 0)
        Next i

        For iWFeld = 1 To BSz.sprueb
            ' Links the non-Verbund Sprossen fields 1..sprueb into a ring: wptr points forward and
            ' rptr points backward, and the two ends are closed afterwards. Example with three
            ' fields: wptr 1→2→3→1 and rptr 1→3, 2→1, 3→2.
            BSsprfeld(iWFeld).wptr = iWFeld + 1
            BSsprfeld(iWFeld).rptr = iWFeld - 1
        Next iWFeld
        ' Closes the ring. With sprueb = 1, both pointers of field 1 point to itself.
        BSsprfeld(1).rptr = BSz.sprueb
        BSsprfeld(BSz.sprueb).wptr = 1
        For i = 1 To BSz.sprueb
            ' SPR_B_FeldGMR and SPR_SprfeldLicht walk the side ring of field i that
            ' SPR_feldueberblickfuellen closed. They fill the selection rectangle and the
            ' clear-span lines of every side.
            Call SPR_B_FeldGMR(i)
            Call SPR_SprfeldLicht(i)
        Next i


        ' lLastchild is the first index the Verbund pass will append. Because of it, the Verbund
        ' fields get a ring of their own, separate from the one built above. Example: three normal
        ' and two Verbund fields give the rings 1→2→3→1 and 4→5→4.
        lLastchild = BSz.sprueb + 1
        For i = 1 To BSz.feldueb
            ' wenn pbVerbund=true (2) dann Verbundfelder bearbeiten
            If (Asc_C(BSfeldueb(i).kz) > 90) Then
                ' Only overviews whose kz character has a code above 90 get this second, Verbund
                ' Sprossen field. It is walked from fptr(2) instead of fptr(1), with the same
                ' bit-1 start adjustment.
                ifuehrungsbogen = BSfeldueb(i).fptr(2)
                If (Asc_C(BS1felds(ifuehrungsbogen).kz) And 1) = 1 Then
                    ifuehrungsbogen = Nachfolgerflg(ifuehrungsbogen, 1, BS1felds, False)
                End If
                Call SPR_feldueberblickfuellen(True, i, ifuehrungsbogen, 0)
            End If
        Next i


        ' This block is skipped when no Verbund field was appended. Otherwise the ring linking and
        ' the per-field computation above are repeated for lLastchild..sprueb only.
        If (lLastchild <= BSz.sprueb) Then
            For iWFeld = lLastchild To BSz.sprueb
                BSsprfeld(iWFeld).wptr = iWFeld + 1
                BSsprfeld(iWFeld).rptr = iWFeld - 1
            Next iWFeld
            BSsprfeld(lLastchild).rptr = BSz.sprueb
            BSsprfeld(BSz.sprueb).wptr = lLastchild
            For i = lLastchild To BSz.sprueb
                Call SPR_B_FeldGMR(i)
                Call SPR_SprfeldLicht(i)
            Next i
        End If

        csFehlerzeile = ii
    End Sub

    '##########################################################################################################

    Public Sub SPR_B_FeldGMR(ByRef i As Short)

        ' Computes the selection rectangle BSsprfeld(i).maus of Sprossen field i. It walks the
        ' side ring from fptr and records for each side a key made of typ and kurs, its start
        ' point, and the start point of the following side as its end point. When the side has an
        ' arc, the arc data are recorded too. The ring must be closed, because the walk only ends
        ' when it gets back to fptr.
        Dim ii As Integer
        Dim lAnz, lSeite1, lSeite2, lSeiten As Short
        Dim sKurse, sTyp As String
        Dim tecke As mausrechteck()

        ii = csFehlerzeile
        csFehlerzeile = 6177004

        sTyp = ""
        sKurse = ""

        ReDim tecke(1)
        Utility.Initialize(tecke)
        lAnz = 0
        lSeite1 = BSsprfeld(i).fptr
        lSeite2 = lSeite1
        Do
            lAnz = lAnz + 1
            ReDim Preserve tecke(lAnz)
            Utility.Initialize(tecke)
            tecke(lAnz).ken = BSsprfeldseite(lSeite2).typ.ToString() & BSsprfeldseite(lSeite2).kurs.ToString()
            tecke(lAnz).koord.ax = BSsprfeldseite(lSeite2).ax
            tecke(lAnz).koord.ay = BSsprfeldseite(lSeite2).ay
            sTyp = sTyp & BSsprfeldseite(lSeite2).typ.ToString()
            sKurse = sKurse & BSsprfeldseite(lSeite2).kurs.ToString()
            lSeiten = BSsprfeldseite(lSeite2).wptr
            tecke(lAnz).koord.ex = BSsprfeldseite(lSeiten).ax
            tecke(lAnz).koord.ey = BSsprfeldseite(lSeiten).ay

            If (BSsprfeldseite(lSeite2).ptr > 0) Then
                tecke(lAnz).mpx = BSbogen(BSsprfeldseite(lSeite2).ptr).mpx
                tecke(lAnz).mpy = BSbogen(BSsprfeldseite(lSeite2).ptr).mpy
                tecke(lAnz).radius = BSbogen(BSsprfeldseite(lSeite2).ptr).radius
            End If
            lSeite2 = BSsprfeldseite(lSeite2).wptr
        Loop Until lSeite2 = lSeite1

        ' Shortcut for an axis-parallel rectangle: exactly four sides, all of typ "l", whose
        ' course sequence is a rotation of 1-3-5-7, which is what the substring test against
        ' "1357135" accepts. Example: the courses "5713" are found, "1375" are not. The rectangle
        ' then runs from the start of the course-1 side to the start of the course-5 side. Any
        ' other shape is handed to GMR_mausrechteck.
        If (lAnz = 4 And sTyp = "llll" And InStr("1357135", sKurse) > 0) Then
            For lSeite2 = 1 To lAnz
                If Right(tecke(lSeite2).ken.ToString(), 1) = "1" Then
                    BSsprfeld(i).maus.ax = tecke(lSeite2).koord.ax
                    BSsprfeld(i).maus.ay = tecke(lSeite2).koord.ay
                ElseIf Right(tecke(lSeite2).ken.ToString(), 1) = "5" Then
                    BSsprfeld(i).maus.ex = tecke(lSeite2).koord.ax
                    BSsprfeld(i).maus.ey = tecke(lSeite2).koord.ay
                End If
            Next lSeite2
        Else
            Call GMR_mausrechteck(lAnz, tecke, 12, BSsprfeld(i).maus)
        End If

        csFehlerzeile = ii
    End Sub

    ''' <summary>
    ''' Unlinks from the BSsprbenutzer list every user entry that belongs to Sprossen field feldnr
    ''' or to any field below it. The entry's feld key must start with the field's uf prefix, and
    ''' its kz bit 128 must match the field's Verbund bit (kz bit 4). Unlinked entries get zptr and
    ''' wptr 0, which later loops treat as removed.
    ''' </summary>
    Public Sub SPR_Benutzerinfeldloeschen(ByRef feldnr As Short)

        Dim ii As Integer
        Dim ip, anzfz, i As Short
        Dim kz As Short
        ii = csFehlerzeile
        csFehlerzeile = 6177006

        kz = 0
        If (Asc_C(BSsprfeld(feldnr).kz) And 4) = 4 Then kz = 128
        ' ip is the length of the uf key before its first null character, at most 5. Example: uf =
        ' Chr(3) & Chr(2) & Chr(0) & … gives InStr 3 and ip 2, so every feld key starting with
        ' Chr(3) & Chr(2) matches, including those of deeper levels.
        anzfz = InStr(Microsoft.VisualBasic.Left(BSsprfeld(feldnr).uf.ToString(), 5), StringTools.Chr(0))
        If (anzfz = 0) Then
            ip = 5
        Else
            ip = anzfz - 1
        End If
        For i = 1 To BSz.sprben
            If (BSsprbenutzer(i).zptr <> 0) Then
                If (Mid$(BSsprbenutzer(i).feld.ToString(), 1, ip) = Mid$(BSsprfeld(feldnr).uf.ToString(), 1, ip)) And (Asc_C(BSsprbenutzer(i).daten.kz) And 128) = kz Then
                    Dim vor1, nach1 As Short
                    ' Doubly linked unlink, with -1 marking either end of the list. Removing the
                    ' head (zptr -1) leaves its successor with zptr -1, which makes that successor
                    ' the new head that SPR_berechnung searches for.
                    vor1 = BSsprbenutzer(i).zptr
                    nach1 = BSsprbenutzer(i).wptr
                    If (nach1 <> -1) Then BSsprbenutzer(nach1).zptr = vor1
                    If (vor1 <> -1) Then BSsprbenutzer(vor1).wptr = nach1
                    BSsprbenutzer(i).zptr = 0
                    BSsprbenutzer(i).wptr = 0
                End If

            End If
        Next i
        csFehlerzeile = ii

    End Sub
    '##########################################################################################################
    Public Sub SPR_berechnung(ByRef psEinstieg As String, ByRef piAnzind As Short, ByRef piFlgIndex() As Short, Optional ByRef piFehler As Short = 0)
        'Berechnung der Sprossenstatistik
        Dim ii As Integer
        ' Recomputes the Sprossen of the fields listed in piFlgIndex(1..piAnzind). The fields are
        ' rebuilt first; then the user entries are processed in list order. An entry is resolved
        ' and computed when its first feld character equals one of those field numbers. When an
        ' entry fails to compute, the error is logged and no later entry is processed. In this
        ' routine, piFehler is only passed to the mirror callback.
        Dim i, iategnr, iUfeldnr, iBenut, iind, iEinfeld, iPFeld, iSpiegel, iLoeschen, iEingabe, iKorrInd As Short
        Dim SaFNr As String = String.Empty
        Dim sprosseneingabe As New SprossenEingabe
        Dim lAchsKorrektur As Boolean(,)
        'Feldueberblicksueberschreiben sind immer vorhanden

        ii = csFehlerzeile
        csFehlerzeile = 6177008
        ' bHatSprossen is cleared for the selected fields here and set again below for each
        ' selected field that receives a user entry.
        For iEinfeld = 1 To piAnzind
            BSfeldueb(piFlgIndex(iEinfeld)).bHatSprossen = False
        Next iEinfeld

        ' CSaftmerk.uniint holds the index of the user entry being processed. SPR_straffen remaps
        ' side references only in entries 1..uniint, so the value is 0 outside processing.
        CSaftmerk.uniint = 0

        Call SPR_B_Ausgangsfelder(-1)


        ' Finds the list head (zptr -1). Without a head there is nothing to compute, and the
        ' fields stay in the rebuilt, empty state.
        iBenut = 0
        For i = 1 To BSz.sprben
            If (BSsprbenutzer(i).zptr = -1) Then
                iBenut = i
                Exit For
            End If
        Next i

        If (iBenut = 0) Then
            csFehlerzeile = ii
            Exit Sub
        End If

        ' One lock flag per user entry and per key level. SPR_PflickenFuerAchsmass uses it so that
        ' a later entry is relabelled at most once per level during this run.
        ReDim lAchsKorrektur(BSz.sprben, 4)

        iEingabe = iBenut
        Do
            If (gtSchalter.bSpiegelnSprossen) Then
                Callbacks.UEB_Spiegeln_SprBenutzerUmsetzen.Invoke(iEingabe, piFehler)
                If (piFehler > 0) Then
                    csFehlerzeile = ii
                    Exit Sub
                End If
            End If

            ' Feldkennung bei Spiegelung anpassen
            For iEinfeld = 1 To BSz.feldueb
                ' Sets the first feld character to the index of the field overview whose ebene &
                ' rang equals the entry's flgid, so the key's first level follows the current
                ' overview numbering.
                If (BSsprbenutzer(iEingabe).flgid = BSfeldueb(iEinfeld).ebene.ToString() & BSfeldueb(iEinfeld).rang.ToString()) Then
                    BSsprbenutzer(iEingabe).feld = BSsprbenutzer(iEingabe).feld.Replace(1, 1, StringTools.Chr(iEinfeld))
                    Exit For
                End If
            Next iEinfeld

            For iind = 1 To piAnzind
                iUfeldnr = piFlgIndex(iind)
                ' The entry is computed only when its first key character equals a selected field
                ' number. A field number listed twice in piFlgIndex would run the block twice.
                If (Asc_C(Mid$(BSsprbenutzer(iEingabe).feld.ToString(), 1, 1)) = iUfeldnr) Then
                    gbSprossenUeberlappung = BSsprbenutzer(iEingabe).daten.bUeberlappend
                    BSfeldueb(iUfeldnr).bHatSprossen = True
                    CSaftmerk.uniint = iEingabe

                    ' iPFeld is the Sprossen field index for the full key, with the Verbund choice
                    ' taken from kz bit 128. All adjustments below work on sprosseneingabe,
                    ' obtained from daten.Clone().
                    iPFeld = SPR_indexfeldnummer(BSsprbenutzer(iEingabe).feld.ToString(), (Asc_C(BSsprbenutzer(iEingabe).daten.kz) And 128) > 0, False)
                    sprosseneingabe = New SprossenEingabe
                    sprosseneingabe = BSsprbenutzer(iEingabe).daten.Clone()
                    ' For glass products, type-6 widths are set from the system data here. A
                    ' following axis-measure step sets both widths back to 0.
                    If gbGlasProdukt Then Spr_berechnung_PruefeTyp6(iEingabe, sprosseneingabe)

                    ' With an axis measure in effect, both widths are zeroed. Entries with none of
                    ' the kz bits 16, 32 and 64 (mask 112) may be moved to a sibling field by
                    ' SPR_PflickenFuerAchsmass, which can change iPFeld and the keys of later
                    ' entries.
                    If (CSaftmerk.achsmass <> 0) Then
                        sprosseneingabe.breite(1) = 0
                        sprosseneingabe.breite(2) = 0
                        If (Asc_C(sprosseneingabe.kz) And 112) = 0 Then Call SPR_PflickenFuerAchsmass(iPFeld, sprosseneingabe, iEingabe, lAchsKorrektur)
                    End If

                    ' With kz bit 64 clear, the five position references are side numbers. Each is
                    ' resolved to a side index in field iPFeld by SPR_seitennummersuchen, which
                    ' uses the stored number string to pick the n-th matching side. In deletion
                    ' mode the callback handles the references instead.
                    If (Asc_C(sprosseneingabe.kz) And 64) = 0 Then
                        If gtSchalter.bLoeschenSprosse Then
                            Callbacks.ESP_PflickenBeiLoeschen.Invoke(iEingabe, iPFeld, sprosseneingabe)
                        Else
                            sprosseneingabe.ezlage.seite1 = SPR_seitennummersuchen(0, "", sprosseneingabe.ezlage.seite1, iPFeld, sprosseneingabe.sSeite1Nr.ToString(), Nothing)
                            sprosseneingabe.ezlage.seite2 = SPR_seitennummersuchen(0, "", sprosseneingabe.ezlage.seite2, iPFeld, sprosseneingabe.sSeite2Nr.ToString(), Nothing)
                            sprosseneingabe.ezlage.ecke1 = SPR_seitennummersuchen(0, "", sprosseneingabe.ezlage.ecke1, iPFeld, sprosseneingabe.sEcke1Nr.ToString(), Nothing)
                            sprosseneingabe.ezlage.ecke2 = SPR_seitennummersuchen(0, "", sprosseneingabe.ezlage.ecke2, iPFeld, sprosseneingabe.sEcke2Nr.ToString(), Nothing)
                            sprosseneingabe.ezlage.vonseite = SPR_seitennummersuchen(0, "", sprosseneingabe.ezlage.vonseite, iPFeld, sprosseneingabe.sVonseiteNr.ToString(), Nothing)
                        End If
                    Else
                        ' With kz bit 64 set, mitfeld holds two 2-character field keys (ebene &
                        ' rang) at positions 1 and 3. Each is replaced by an overview index via
                        ' SPR_feldsuchen. seite1 and seite2 are then looked up as BS1felds sides
                        ' of those fields, but only where the index read back is positive.
                        SaFNr = SPR_feldsuchen(sprosseneingabe.mitfeld.ToString(), 1)
                        sprosseneingabe.mitfeld = sprosseneingabe.mitfeld.Replace(1, 2, SaFNr)
                        SaFNr = SPR_feldsuchen(sprosseneingabe.mitfeld.ToString(), 3)
                        sprosseneingabe.mitfeld = sprosseneingabe.mitfeld.Replace(3, 2, SaFNr)
                        If StringTools.GetInt16(Mid$(sprosseneingabe.mitfeld.ToString(), 1, 2)) > 0 Then _
                                sprosseneingabe.ezlage.seite1 = SPR_feldseitesuchen(StringTools.GetInt16(Mid$(sprosseneingabe.mitfeld.ToString(), 1, 2)), sprosseneingabe.ezlage.seite1, (Asc_C(sprosseneingabe.kz) And 128))
                        If StringTools.GetInt16(Mid$(sprosseneingabe.mitfeld.ToString(), 3, 2)) > 0 Then _
                                sprosseneingabe.ezlage.seite2 = SPR_feldseitesuchen(StringTools.GetInt16(Mid$(sprosseneingabe.mitfeld.ToString(), 3, 2)), sprosseneingabe.ezlage.seite2, (Asc_C(sprosseneingabe.kz) And 128))
                    End If
                    ' berechnung Vorsatzsprosse bei SpArt U
                    If SPR_VorsatzsprosseBeiU(sprosseneingabe) Then
                        ' A Vorsatz system on a wood-aluminium construction yields code 36 without
                        ' computing anything. That code is logged below as 900 + 36 = 936.
                        iategnr = 36
                    ElseIf iPFeld = 0 Then
                        ' Berechnung einer neuen Sprosse
                        iategnr = 3
                    Else
                        ' Dispatch on typeingabe: 500 is a combination, 70–78 and 90–92 are single
                        ' Sprossen, 600–623 are special types and 700 is a Gebilde. A positive
                        ' result from any routine is treated as a failure code below. csanzeige is
                        ' emptied before the Gebilde call so that any message text comes from that
                        ' call.
                        Select Case sprosseneingabe.typeingabe
                            Case 500
                                iategnr = SPR_B_Kombination(iPFeld, sprosseneingabe)
                            Case 70 To 78, 90 To 92
                                iategnr = SPR_B_Einzelsprosse(iPFeld, sprosseneingabe)
                            Case 600 To 623
                                iategnr = SPR_B_Sondertypen(iPFeld, sprosseneingabe)
                            Case 700
                                csanzeige = ""
                                iategnr = SPR_B_Gebilde(iPFeld, sprosseneingabe)
                        End Select
                    End If
                    ' Codes above 500 are logged unchanged together with the text in csanzeige.
                    ' Smaller codes are logged as 900 + code, so the code 3 for a missing field
                    ' becomes 903.
                    If iategnr > 0 Then
                        If iategnr > 500 Then
                            Call ALLG_FEHL_aufnehmen(2, 400, 0, csanzeige, iategnr, False)
                            csanzeige = ""
                        Else
                            Call ALLG_FEHL_aufnehmen(2, 400, 0, String.Empty, 900 + iategnr, False)
                        End If

                        ' During interactive input the flag is cleared and the routine returns at
                        ' once, without the summary message and without changing the list.
                        If gtSchalter.bSprossenEingabe Then
                            gtSchalter.bSprossenEingabe = False
                            csFehlerzeile = ii
                            Exit Sub
                        End If

                        ' In program mode 2, the failing entry and every entry after it are cut
                        ' off. If the failing entry is the head, the whole list is emptied;
                        ' otherwise its predecessor becomes the tail (wptr -1) and the entry
                        ' itself is unlinked.
                        If xiProgramm = 2 Then
                            If BSsprbenutzer(iEingabe).zptr = -1 Then
                                BSz.sprben = 0
                                ReDim BSsprbenutzer(1)
                                Utility.Initialize(BSsprbenutzer)
                            Else
                                BSsprbenutzer(BSsprbenutzer(iEingabe).zptr).wptr = -1
                                BSsprbenutzer(iEingabe).zptr = 0
                                BSsprbenutzer(iEingabe).wptr = 0
                            End If
                        End If
                        If xiProgramm = 2 Then
                            Call ALLG_FEHL_aufnehmen(2, 400, 0, String.Empty, 959, False)
                        Else
                            Call ALLG_FEHL_aufnehmen(2, 400, 0, String.Empty, 957, False)
                        End If
                        ' After the summary message (959 in program mode 2, otherwise 957) has
                        ' been evaluated, the entry loop ends, so later entries are not computed
                        ' in this run.
                        Call ALLG_FEHL_auswerten(0)
                        Exit Do
                    End If
                    If (gtSchalter.bSpiegelnSprossen) Then
                        ' Achsweise gegenüberstellen, enthält Spiegelfeld Glas?
                        Callbacks.UEB_Spiegeln_SprFelderAbgleichen.Invoke(iEingabe)
                    End If
                End If
            Next iind
            ' Moves to the next entry, skipping all entries whose typeingabe is above 700; -1 ends
            ' the walk.
            iEingabe = BSsprbenutzer(iEingabe).wptr
            While iEingabe <> -1
                If BSsprbenutzer(iEingabe).daten.typeingabe <= 700 Then Exit While
                iEingabe = BSsprbenutzer(iEingabe).wptr
            End While
        Loop While (iEingabe <> -1)
        ' Mirror mode applies to one run only. uniint returns to 0 so that SPR_straffen no longer
        ' touches user entries.
        gtSchalter.bSpiegelnSprossen = False
        CSaftmerk.uniint = 0

        Call SPR_VorsatzrahmenFeld(piAnzind, piFlgIndex)

        ' Bit 128 of merkmal11 requests removal of the BSvstprof rows belonging to Sprossen whose
        ' user entry has bDeleteVstAufbau set. The bit is cleared before SPR_AufbauNrLoeschen
        ' runs.
        If (Asc_C(CSaftmerk.merkmal11) And 128) > 0 Then
            Call ALLG_SetzeBit(CSaftmerk.merkmal11, 128, 0)
            Call SPR_AufbauNrLoeschen()
        End If

        csFehlerzeile = ii
    End Sub
    ''' <summary>
    ''' Returns the BS1felds index of the side of field overview feld whose Urfeld number equals
    ''' snr. It returns 0 when snr is not positive or no side matches. verbund &gt; 0 selects the
    ''' Verbund ring (fptr(2)). The Urfeld number is the BSurfelds number itself when it exceeds
    ''' 1000, otherwise the number of the BS1bld entry it points to; SPR_seitennummersuchen uses the
    ''' same rule.
    ''' </summary>
    Public Function SPR_feldseitesuchen(ByRef feld As Short, ByRef snr As Short, ByRef verbund As Short) As Short
        '*************************************************************************
        '* Löschen der entsprechenden Einzelsprosse, bzw. Anlegen eines Nachbarn *
        '*       Suchen der Feldnummer in einem Seitenfeldinfo des Sprossenfeldes
        '*************************************************************************
        Dim iFlPtr As Short

        Dim ii As Integer
        Dim i, ius1 As Short
        ii = csFehlerzeile
        csFehlerzeile = 6177010
        iFlPtr = 1
        SPR_feldseitesuchen = 0
        If verbund > 0 Then iFlPtr = 2
        If snr > 0 Then
            ius1 = BSfeldueb(feld).fptr(iFlPtr)
            i = ius1
            ' A start entry carrying bit 1 is replaced by its successor, and that successor also
            ' becomes the stop marker of the walk.
            If (Asc_C(BS1felds(i).kz) And 1) = 1 Then
                i = Nachfolgerflg(i, 1, BS1felds, False)
                ius1 = i
            End If
            Do
                ' nur Snr vom Hauptfeld interessant
                Dim iSNr As Short
                If BSurfelds(BS1felds(i).snr).snr > 1000 Then
                    iSNr = BSurfelds(BS1felds(i).snr).snr
                Else
                    iSNr = BS1bld(BSurfelds(BS1felds(i).snr).snr).snr
                End If
                If snr = iSNr Then
                    SPR_feldseitesuchen = i
                    Exit Do
                End If
                i = Nachfolgerflg(i, 1, BS1felds, False)
            Loop While ius1 <> i
        End If

        csFehlerzeile = ii
    End Function

    ''' <summary>
    ''' Maps the two-character key ebene &amp; rang at position start of mitfeld to the index of the
    ''' matching field overview, returned through StringTools.GetString. Without a match, GetString
    ''' of 0 is returned. The caller reads the result back with StringTools.GetInt16 and only looks
    ''' up sides when it is positive.
    ''' </summary>
    Public Function SPR_feldsuchen(ByVal mitfeld As String, ByVal start As Integer) As String
        '*************************************************************************
        '*       Suchen der Feldnummer in einem Seitenfeldinfo des Sprossenfeldes
        '*************************************************************************
        Dim ii As Integer
        Dim i As Short
        Dim hvstring As String = String.Empty

        ii = csFehlerzeile
        csFehlerzeile = 6177012
        SPR_feldsuchen = StringTools.GetString(CShort(0))
        hvstring = Mid(mitfeld, start, 2)
        For i = 1 To BSz.feldueb
            If (BSfeldueb(i).ebene.ToString() & BSfeldueb(i).rang.ToString() = hvstring) Then
                SPR_feldsuchen = StringTools.GetString(i)
                Exit For
            End If
        Next i
        csFehlerzeile = ii
    End Function

    ''' <summary>
    ''' Appends one BSsprfeld and one HSsprfeld entry for field overview piFeldNr and builds their
    ''' side rings from the BS1felds ring starting at piStart. The field-edge ring takes entries
    ''' without bit 1, the glass-edge ring entries without bit 32. piIdx returns the new BSsprfeld
    ''' index. The uf key is Chr(piFeldNr) followed by four nulls, a top-level key that other
    ''' routines compare by prefix.
    ''' </summary>
    Public Sub SPR_feldueberblickfuellen(ByRef pbVerbund As Boolean, ByRef piFeldNr As Short, ByRef piStart As Short, ByRef piIdx As Short)
        Dim ii As Integer
        Dim i, iAltSeite, iNeuSeite, iErstSeite, iIdx As Short
        Dim feld, ienthaus, ienthausnr As Short
        ii = csFehlerzeile
        csFehlerzeile = 6177013

        BSz.sprueb = BSz.sprueb + 1
        ReDim Preserve BSsprfeld(BSz.sprueb)
        Utility.Initialize(BSsprfeld)
        piIdx = BSz.sprueb
        BSsprfeld(piIdx).kz = StringTools.Chr(0)
        BSsprfeld(piIdx).uf = StringTools.Chr(piFeldNr) & New String(ControlChars.NullChar, 4)
        ' kz bit 4 marks a Verbund field. Bit 2 marks a non-Verbund field whose overview kz code
        ' is above 90.
        If pbVerbund Then
            Call ALLG_SetzeBit(BSsprfeld(piIdx).kz, 4, 1)
        ElseIf Asc_C(BSfeldueb(piFeldNr).kz) > 90 Then
            Call ALLG_SetzeBit(BSsprfeld(piIdx).kz, 2, 1)
        End If
        'INDEXSUCHE:
        ienthaus = SuchinType_BSsprfeldseite(BSsprfeldseite, BSz.sprfeld)
        ' The first side's index is predicted with the same free-slot search, or the next append
        ' position, that SPR_feldueberblickfuellen_Feld uses. fptr therefore points at the slot
        ' where the first copied side is written.
        iNeuSeite = ienthaus
        If iNeuSeite = 0 Then iNeuSeite = BSz.sprfeld + 1
        iAltSeite = iNeuSeite
        BSsprfeld(piIdx).fptr = iNeuSeite
        feld = piStart
        Do
            If ((Asc_C(BS1felds(feld).kz) And 1) = 0) Then
                ' Argument order: iAltSeite is the previous side, ienthausnr receives the slot
                ' just written, and iNeuSeite is passed as the first side. This way the callee
                ' does not link the first side to itself.
                Call SPR_feldueberblickfuellen_Feld(feld, iAltSeite, ienthausnr, iNeuSeite)
            End If
            feld = Nachfolgerflg(feld, 1, BS1felds, False)
        Loop Until feld = piStart

        ' Closes the ring: the last side written points back to the first. Example: sides written
        ' into slots 7, 8 and 9 give 7→8 and 8→9 from the calls, then 9→7 here.
        BSsprfeldseite(ienthausnr).wptr = iNeuSeite

        BSz.hsprueb = BSz.hsprueb + 1
        ReDim Preserve HSsprfeld(BSz.hsprueb)
        Utility.Initialize(HSsprfeld)
        iIdx = BSz.hsprueb

        HSsprfeld(iIdx).kz = StringTools.Chr(0)
        HSsprfeld(iIdx).uf = StringTools.Chr(piFeldNr) & New String(ControlChars.NullChar, 4)
        'INDEXSUCHE:
        ienthaus = SuchinType_BSsprfeldseite(HSsprfeldseite, BSz.hsprfeld)
        iNeuSeite = ienthaus
        If iNeuSeite = 0 Then iNeuSeite = BSz.hsprfeld + 1
        iAltSeite = iNeuSeite
        HSsprfeld(iIdx).fptr = iNeuSeite
        If pbVerbund Then
            Call ALLG_SetzeBit(HSsprfeld(iIdx).kz, 4, 1)
        ElseIf Asc_C(BSfeldueb(piFeldNr).kz) > 90 Then
            Call ALLG_SetzeBit(HSsprfeld(iIdx).kz, 2, 1)
        End If
        HSsprfeld(iIdx).fptr = iNeuSeite
        i = piStart

        ' For the glass ring, a start entry carrying bit 32 is replaced by its successor, which
        ' also becomes the stop marker.
        If (Asc_C(BS1felds(i).kz) And 32) = 32 Then
            i = Nachfolgerflg(i, 32, BS1felds, False)
        End If
        feld = i

        Do
            If ((Asc_C(BS1felds(feld).kz) And 32) = 0) Then Call SPR_feldueberblickfuellen_Glas(feld, iAltSeite, ienthausnr, iNeuSeite)
            feld = Nachfolgerflg(feld, 32, BS1felds, False)
        Loop While feld <> i
        ' Closes the glass-edge ring the same way as the field-edge ring above.
        HSsprfeldseite(ienthausnr).wptr = iNeuSeite
        csFehlerzeile = ii

    End Sub

    ''' <summary>
    ''' Writes one field-edge side for BS1felds entry piNf into BSsprfeldseite. It reuses a slot
    ''' found by SuchinType_BSsprfeldseite or appends a new one. The side is linked after piAltSeite
    ''' unless it is the first side piErstSeite. On return, piAltSeite and piNeuSeite both hold the
    ''' slot just written.
    ''' </summary>
    Public Sub SPR_feldueberblickfuellen_Feld(ByRef piNf As Short, ByRef piAltSeite As Short, ByRef piNeuSeite As Short, ByRef piErstSeite As Short)
        Dim ii As Integer
        Dim ibogen, iseite As Short
        ii = csFehlerzeile
        csFehlerzeile = 6177014

        iseite = SuchinType_BSsprfeldseite(BSsprfeldseite, BSz.sprfeld)
        If iseite > 0 Then
            piNeuSeite = iseite
            TypeInit(iseite, BSsprfeldseite)
        Else
            BSz.sprfeld = BSz.sprfeld + 1
            ReDim Preserve BSsprfeldseite(BSz.sprfeld)
            Utility.Initialize(BSsprfeldseite)
            piNeuSeite = BSz.sprfeld
        End If
        If piNeuSeite <> piErstSeite Then BSsprfeldseite(piAltSeite).wptr = piNeuSeite
        BSsprfeldseite(piNeuSeite).kz = StringTools.Chr(0)
        BSsprfeldseite(piNeuSeite).typ = BS1felds(piNf).sTypiER
        ' kurs is the direction code of the inner edge as computed by Richtung, stored as a
        ' character.
        BSsprfeldseite(piNeuSeite).kurs = ChrW(Richtung(BS1felds(piNf).innen.ax, BS1felds(piNf).innen.ay, BS1felds(piNf).innen.ex, BS1felds(piNf).innen.ey, 0))
        BSsprfeldseite(piNeuSeite).urseite = piNf
        BSsprfeldseite(piNeuSeite).ax = BS1felds(piNf).innen.ax
        BSsprfeldseite(piNeuSeite).ay = BS1felds(piNf).innen.ay
        BSsprfeldseite(piNeuSeite).ptr = BS1felds(piNf).iPtrI
        ' The field's arc is copied into a new BSbogen entry, which SPR_B_Ausgangsfelder frees
        ' through ptr. The radius moves away from the edge by the width plus eEinlbrER: inward for
        ' any typ other than "a", outward for "a". Example: radius 500, width 60 and 15 give 425
        ' for "i" and 575 for "a". With an axis measure the original radius is kept.
        If (BS1felds(piNf).iPtrI > 0) Then
            ibogen = BOG_zeigerholen(0)
            BSsprfeldseite(piNeuSeite).ptr = ibogen
            BSbogen(ibogen).kz = BSbogen(BS1felds(piNf).iPtrI).kz
            BSbogen(ibogen).vorrang = BSbogen(BS1felds(piNf).iPtrI).vorrang
            BSbogen(ibogen).mpx = BSbogen(BS1felds(piNf).iPtrI).mpx
            BSbogen(ibogen).mpy = BSbogen(BS1felds(piNf).iPtrI).mpy
            If BS1felds(piNf).sTypiER <> "a" Then
                BSbogen(ibogen).radius = BSbogen(BS1felds(piNf).iPtrI).radius - BS1felds(piNf).eBreiteER - BS1felds(piNf).eEinlbrER
            Else
                BSbogen(ibogen).radius = BSbogen(BS1felds(piNf).iPtrI).radius + BS1felds(piNf).eBreiteER + BS1felds(piNf).eEinlbrER
            End If

            If CSaftmerk.achsmass Then
                BSbogen(ibogen).radius = BSbogen(BS1felds(piNf).iPtrI).radius
            End If
        End If

        piAltSeite = piNeuSeite
        csFehlerzeile = ii
    End Sub

    ''' <summary>
    ''' Glass-edge counterpart of SPR_feldueberblickfuellen_Feld with the same slot reuse and
    ''' linking, writing into HSsprfeldseite. The start point is the glass point (glasax/glasay) and
    ''' kurs is copied from BS1felds. The arc from gptr is copied with its radius unchanged.
    ''' </summary>
    Public Sub SPR_feldueberblickfuellen_Glas(ByRef piNf As Short, ByRef piAltSeite As Short, ByRef piNeuSeite As Short, ByRef piErstSeite As Short)
        Dim ii As Integer
        Dim ibogen, iseite As Short

        ii = csFehlerzeile
        csFehlerzeile = 6177015

        iseite = SuchinType_BSsprfeldseite(HSsprfeldseite, BSz.hsprfeld)
        If iseite > 0 Then
            piNeuSeite = iseite
            TypeInit(iseite, HSsprfeldseite)
        Else
            BSz.hsprfeld = BSz.hsprfeld + 1
            ReDim Preserve HSsprfeldseite(BSz.hsprfeld)
            Utility.Initialize(HSsprfeldseite)
            piNeuSeite = BSz.hsprfeld
        End If

        If piNeuSeite <> piErstSeite Then HSsprfeldseite(piAltSeite).wptr = piNeuSeite
        HSsprfeldseite(piNeuSeite).kz = StringTools.Chr(0)
        HSsprfeldseite(piNeuSeite).typ = BS1felds(piNf).sTypiER
        HSsprfeldseite(piNeuSeite).kurs = BS1felds(piNf).kurs
        HSsprfeldseite(piNeuSeite).urseite = piNf
        HSsprfeldseite(piNeuSeite).ax = BS1felds(piNf).glasax
        HSsprfeldseite(piNeuSeite).ay = BS1felds(piNf).glasay
        HSsprfeldseite(piNeuSeite).ptr = BS1felds(piNf).gptr
        If (BS1felds(piNf).gptr > 0) Then
            ibogen = BOG_zeigerholen(0)
            HSsprfeldseite(piNeuSeite).ptr = ibogen
            BSbogen(ibogen).kz = BSbogen(BS1felds(piNf).gptr).kz
            BSbogen(ibogen).vorrang = BSbogen(BS1felds(piNf).gptr).vorrang
            BSbogen(ibogen).mpx = BSbogen(BS1felds(piNf).gptr).mpx
            BSbogen(ibogen).mpy = BSbogen(BS1felds(piNf).gptr).mpy
            BSbogen(ibogen).radius = BSbogen(BS1felds(piNf).gptr).radius
        End If
        piAltSeite = piNeuSeite
        csFehlerzeile = ii
    End Sub

    ''' <summary>
    ''' Rebuilds the side ring of one Sprossen field in ptSprfeldseite from field overview piFeldNr.
    ''' psKz "S" uses inner-edge points and skips BS1felds entries with bit 1; any other value uses
    ''' glass points and skips bit 32. The old ring starting at piStartSeite is flagged free
    ''' together with its arcs first. New sides reuse slots or are appended, growing piZsprfeld.
    ''' </summary>
    Public Sub SPR_initsprfeld(ByRef psKz As String, ByRef piFeldNr As Short, ByRef pbVerbund As Short, ByRef piStartSeite As Short, ByRef piZsprfeld As Short, ByRef ptSprfeldseite() As Tsprossenfeldseite)
        Dim ii As Integer
        Dim i, iseite, inseite, iseiteNeu, i1, isnr As Short
        Dim inseiten(), ibogen, ifeld As Short

        ii = csFehlerzeile
        csFehlerzeile = 6177016
        'alle sprosßen der angezeigten Fläche löschen
        If psKz = "S" Then
            isnr = 1
        Else
            isnr = 32
        End If
        iseite = piStartSeite
        i = iseite
        Do
            ' The old ring must be closed, because the walk only stops when it returns to
            ' piStartSeite.
            ptSprfeldseite(i).kz = "F"
            If (ptSprfeldseite(i).ptr > 0) Then BSbogen(ptSprfeldseite(i).ptr).kz = "F"
            i = ptSprfeldseite(i).wptr
        Loop Until i = iseite

        ifeld = 1
        If (pbVerbund <> 0) Then ifeld = 2
        iseite = BSfeldueb(piFeldNr).fptr(ifeld)
        i = iseite
        If (Asc_C(BS1felds(i).kz) And isnr) = isnr Then
            i = Nachfolgerflg(i, isnr, BS1felds, False)
            iseite = i
        End If
        Dim ianz As Short = 0
        ReDim inseiten(1)
        Do
            inseite = SuchinType_BSsprfeldseite(ptSprfeldseite, piZsprfeld)
            If (inseite > 0) Then
                iseiteNeu = inseite
                TypeInit(inseite, ptSprfeldseite)
            Else
                piZsprfeld = piZsprfeld + 1
                iseiteNeu = piZsprfeld
                ReDim Preserve ptSprfeldseite(piZsprfeld)
                Utility.Initialize(ptSprfeldseite)
            End If
            ' Slot indices are collected in walk order and linked into a ring only after the walk,
            ' so the ring follows the walk order whatever slots the search hands out. piStartSeite
            ' receives the slot of the start entry. Example: slots 4, 9 and 2 give 4→9, 9→2 and
            ' 2→4.
            ianz = ianz + 1
            ReDim Preserve inseiten(ianz)
            inseiten(ianz) = iseiteNeu
            If i = iseite Then piStartSeite = iseiteNeu
            ptSprfeldseite(iseiteNeu).kz = StringTools.Chr(0)
            ptSprfeldseite(iseiteNeu).typ = BS1felds(i).typ
            ptSprfeldseite(iseiteNeu).kurs = BS1felds(i).kurs
            ptSprfeldseite(iseiteNeu).urseite = i
            If psKz = "S" Then
                ptSprfeldseite(iseiteNeu).ax = BS1felds(i).innen.ax
                ptSprfeldseite(iseiteNeu).ay = BS1felds(i).innen.ay
            Else
                ptSprfeldseite(iseiteNeu).ax = BS1felds(i).glasax
                ptSprfeldseite(iseiteNeu).ay = BS1felds(i).glasay
            End If
            ptSprfeldseite(iseiteNeu).ptr = BS1felds(i).ptr
            If (BS1felds(i).ptr > 0) Then
                ibogen = BOG_zeigerholen(0)
                ptSprfeldseite(iseiteNeu).ptr = ibogen
                BSbogen(ibogen).kz = BSbogen(BS1felds(i).ptr).kz
                BSbogen(ibogen).vorrang = BSbogen(BS1felds(i).ptr).vorrang
                BSbogen(ibogen).mpx = BSbogen(BS1felds(i).ptr).mpx
                BSbogen(ibogen).mpy = BSbogen(BS1felds(i).ptr).mpy
                ' The arc radius is moved by breite plus einlbr, outward for typ "a" and inward
                ' otherwise; with an axis measure the original radius is kept.
                If BS1felds(i).typ <> "a" Then
                    BSbogen(ibogen).radius = BSbogen(BS1felds(i).ptr).radius - BS1felds(i).breite - BS1felds(i).einlbr
                Else
                    BSbogen(ibogen).radius = BSbogen(BS1felds(i).ptr).radius + BS1felds(i).breite + BS1felds(i).einlbr
                End If
                If CSaftmerk.achsmass Then
                    BSbogen(ibogen).radius = BSbogen(BS1felds(i).ptr).radius
                End If
            End If

            i = Nachfolgerflg(i, isnr, BS1felds, False)
        Loop Until i = iseite
        For ibogen = 1 To ianz
            i1 = ibogen + 1
            If (ibogen = ianz) Then i1 = 1
            ptSprfeldseite(inseiten(ibogen)).wptr = inseiten(i1)
        Next ibogen

        csFehlerzeile = ii

    End Sub

    ''' <summary>
    ''' Deletes the Sprossen of Sprossen field feldnr and of all fields below it; with kz "B" their
    ''' user entries are unlinked too. feldnr 0 rebuilds everything and empties the whole user list.
    ''' Deleted records are only flagged "F". BSspr is then compacted by SPR_straffen, which also
    ''' remaps the 5000 + index references.
    ''' </summary>
    Public Sub SPR_loeschesprosse(ByRef kz As String, ByRef feldnr As Short)
        '**************************************************************************
        '*        Lösche alle Sprossen im Bereich der angeklickten Sprosse        *
        '*        WICHTIG: Hauptprosse löschen dann die dazugehörigen Neben- und Vorsatzsprossen ! 
        '**************************************************************************
        Dim ii As Integer
        Dim ip, i0, i, i1, i2, isprospt, anzfz, i4, i3, ir, ifveb, ISprosse, ienthaus, ibog, ibogen, iteil As Short
        Dim uisprossentyp, uibogen, uienthaus As Short

        ii = csFehlerzeile
        csFehlerzeile = 6177020
        Call ALLG_SetzeBit(CSaftmerk.gstatus, 192, 1)
        If (feldnr = 0) Then
            Call SPR_B_Ausgangsfelder(-1)
            BSz.sprben = 0
            ReDim BSsprbenutzer(1)
            Utility.Initialize(BSsprbenutzer)
            csFehlerzeile = ii
            Exit Sub
        End If

        ' ip is the key prefix length, as in SPR_Benutzerinfeldloeschen. Every record whose key
        ' shares these ip characters lies in feldnr or below it.
        anzfz = InStr(Microsoft.VisualBasic.Left(BSsprfeld(feldnr).uf.ToString(), 5), StringTools.Chr(0))
        If (anzfz = 0) Then
            ip = 5
        Else
            ip = anzfz - 1
        End If

        ' i1 is the value that bit 32 of a Sprosse's kz must have: 32 for a Verbund field, 0
        ' otherwise. Verbund and normal Sprossen with the same key are therefore deleted
        ' separately.
        If (Asc_C(BSsprfeld(feldnr).kz) And 4) = 4 Then
            i1 = 32
        Else
            i1 = 0
        End If
        ' Alle Einzelsprossen löschen
        For i = 1 To BSz.Hsprosse
            If (HSspr(i).kz <> "F") Then
                If (Mid$(HSspr(i).feldnr.ToString(), 1, ip) = Mid$(BSsprfeld(feldnr).uf.ToString(), 1, ip)) Then
                    If (Asc_C(HSspr(i).kz) And 32) = i1 Then
                        HSspr(i).kz = "F"
                        ' Straight Sprossen (typ "l") have no arc. For other types the arc is
                        ' flagged free unless it is already free.
                        If (HSspr(i).typ <> "l") Then
                            uibogen = HSspr(i).ptrbogen
                            If uibogen > 0 Then
                                If BSbogen(uibogen).kz <> "F" Then BSbogen(uibogen).kz = "F"
                            End If
                        End If
                    End If
                End If
            End If
        Next i
        For i = 1 To BSz.sprosse
            If (BSspr(i).kz <> "F") Then
                If (Mid$(BSspr(i).feldnr.ToString(), 1, ip) = Mid$(BSsprfeld(feldnr).uf.ToString(), 1, ip)) Then
                    If (Asc_C(BSspr(i).kz) And 32) = i1 Then
                        BSspr(i).kz = "F"
                        If (BSspr(i).typ(1) <> "l") Then
                            For i2 = 1 To 2
                                uibogen = BSspr(i).ptrbogen(i2)
                                If uibogen > 0 Then
                                    If BSbogen(uibogen).kz <> "F" Then BSbogen(uibogen).kz = "F"
                                End If
                            Next i2
                        End If
                    End If
                End If
            End If
        Next i

        ' With ip = 5 the key is full, so no deeper field exists. Otherwise every Sprossen field
        ' whose key continues the prefix with a non-null character lies below feldnr. It is
        ' removed with its whole side ring and the ring's arcs.
        If (ip < 5) Then
            ' Sprossenrahmen löschen
            For i = 1 To BSz.hsprueb
                If (HSsprfeld(i).kz <> "F") Then
                    If (Mid$(HSsprfeld(i).uf.ToString(), 1, ip) = Mid$(BSsprfeld(feldnr).uf.ToString(), 1, ip)) And (Asc_C(Mid$(HSsprfeld(i).uf.ToString(), ip + 1, 1))) > 0 Then
                        HSsprfeld(i).kz = "F"
                        '   ' alle Seiten ungültig machen
                        uienthaus = HSsprfeld(i).fptr
                        iteil = uienthaus
                        Do
                            HSsprfeldseite(iteil).kz = "F"
                            If (HSsprfeldseite(iteil).ptr > 0) Then
                                BSbogen(HSsprfeldseite(iteil).ptr).kz = "F"
                            End If
                            iteil = HSsprfeldseite(iteil).wptr
                        Loop While (iteil <> uienthaus)
                    End If
                End If
            Next i

            For i = 1 To BSz.sprueb
                If (BSsprfeld(i).kz <> "F") Then
                    If (Mid$(BSsprfeld(i).uf.ToString(), 1, ip) = Mid$(BSsprfeld(feldnr).uf.ToString(), 1, ip)) And (Asc_C(Mid$(BSsprfeld(i).uf.ToString(), ip + 1, 1))) > 0 Then
                        BSsprfeld(i).kz = "F"
                        HSsprfeld(i).kz = "F"
                        '   ' alle Seiten ungültig machen
                        uienthaus = BSsprfeld(i).fptr
                        iteil = uienthaus
                        Do
                            BSsprfeldseite(iteil).kz = "F"
                            If (BSsprfeldseite(iteil).ptr > 0) Then
                                BSbogen(BSsprfeldseite(iteil).ptr).kz = "F"
                            End If
                            iteil = BSsprfeldseite(iteil).wptr
                        Loop While (iteil <> uienthaus)
                    End If
                End If
            Next i
        End If

        ' Splices feldnr back into the field ring past the removed sub-fields: its successor
        ' becomes the next field not flagged "F", and both neighbours point to feldnr. feldnr
        ' itself is not flagged, because its character after the prefix is the null that fixed ip,
        ' so the search stops at feldnr at the latest.
        ir = BSsprfeld(feldnr).rptr
        iteil = BSsprfeld(feldnr).wptr

        If (BSsprfeld(iteil).kz = "F") Then
            Do
                iteil = BSsprfeld(iteil).wptr
            Loop While (BSsprfeld(iteil).kz = "F")
        End If
        BSsprfeld(ir).wptr = feldnr
        BSsprfeld(iteil).rptr = feldnr
        BSsprfeld(feldnr).wptr = iteil
        Call ALLG_SetzeBit(BSsprfeld(feldnr).kz, 1, 0)
        If kz = "B" Then
            Call SPR_Benutzerinfeldloeschen(feldnr)
        End If
        ' Compaction runs only when Sprosse records exist; iDummy is just a placeholder argument.
        If (BSz.sprosse > 0) Then
            Dim iDummy As Short = -1
            Call SPR_straffen(iDummy)
        End If
        csFehlerzeile = ii
    End Sub
    ''' <summary>
    ''' Moves a user entry to a sibling Sprossen field on the same level when some of its position
    ''' references are missing in field piFeldNr. Each time a reference is missing, the field's key
    ''' goes onto the sSperre list and the next untried sibling is tried. piFeldNr changes only when
    ''' a field with every reference found is reached. Later entries that use the old sibling are
    ''' then relabelled.
    ''' </summary>
    Public Sub SPR_PflickenFuerAchsmass(ByRef piFeldNr As Short, ByRef ptEingabe As SprossenEingabe, ByRef piIdxBen As Short, ByRef pbSperreAchs(,) As Boolean)
        '***********************************************************************************************
        '*  Prüft für die eingegeben Position, ob der Laufende oder stehende Eintrag                   *
        '*  wegfällt (spiegelung/Butzenteilung) und setzt den entsprechenden Eintrag auf Laufende/stehende
        '*  Achsmaß wurde offline eingegeben, dabei wurde Butzenteilung entsprechend gespiegelt und die
        '*  darunterliegenden Sprossen wurden nicht angefasst!                                         *
        '*  Butzen ist laufend, aber an die laufende Eingabe hängt eine stehende Butzenteilung an  
        '***********************************************************************************************
        Dim ii As Integer
        Dim sNeuesFeld As String = String.Empty
        Dim sAltesTeil As String = String.Empty
        Dim cAltesFeld As Text.FixedString = New Text.FixedString(1)
        Dim cNeuesFeld As Text.FixedString = New Text.FixedString(1)
        Dim ToEingabe As SprossenEingabe = New SprossenEingabe
        Dim pbVorhanden As Boolean
        Dim i, iFeldNrAlt, iFeldNrVergleich, iOhneAchs, iAchsLage As Short
        Dim iAnzSperre As Integer
        Dim sSperre(1) As String
        Dim bMit, bVon As Boolean
        ii = csFehlerzeile
        csFehlerzeile = 6177022
        Utility.Initialize(sSperre, String.Empty)
        iFeldNrAlt = piFeldNr
        sAltesTeil = BSsprbenutzer(piIdxBen).feld.ToString()

        ' iOhneAchs is the parent prefix length: the position of the first null minus 2, or 4 for
        ' a key without a null. Example: feld = a, b, c, null puts the null at 4, so iOhneAchs is
        ' 2, sAltesTeil is a & b, and the sibling character sits at position 3. A one-character
        ' key gives a value below 1, and the routine returns at once.
        iOhneAchs = 4
        For i = 1 To 5
            If (Mid$(sAltesTeil, i, 1) = StringTools.Chr(0)) Then
                iOhneAchs = i - 2
                If (iOhneAchs < 1) Then
                    csFehlerzeile = ii
                    Exit Sub
                End If
                sAltesTeil = Microsoft.VisualBasic.Left(sAltesTeil, iOhneAchs)
                Exit For
            End If
        Next i

        ' Entry kz bit 128 corresponds to field kz bit 4 (Verbund). iAchsLage holds that bit in
        ' field form for the sibling comparison below.
        If (Asc_C(BSsprbenutzer(piIdxBen).daten.kz) And 128) > 0 Then
            iAchsLage = 4
        Else
            iAchsLage = 0
        End If

        iFeldNrVergleich = piFeldNr
        cAltesFeld = Mid$(BSsprfeld(iFeldNrVergleich).uf.ToString(), iOhneAchs + 1, 1)
        iAnzSperre = 0
        Do
            ToEingabe = ptEingabe
            pbVorhanden = False
            If (ToEingabe.ezlage.seite1 > 0) Then
                ' The course for seite1 comes from bits 2–4 of schnittbogen, the course for seite2
                ' from bits 5–7, and both side searches compare the course. Example: code 76 gives
                ' (76 And 28) \ 4 = 3 and (76 And 224) \ 32 = 2.
                sNeuesFeld = (Asc_C(ToEingabe.ezlage.schnittbogen) And 28) \ 4
                ToEingabe.ezlage.seite1 = SPR_seitennummersuchen(-1, sNeuesFeld, ToEingabe.ezlage.seite1, iFeldNrVergleich, ToEingabe.sSeite1Nr.ToString(), bVon)
                ' bVon reports that the side was not found. One missing reference is enough to
                ' reject this field, so the remaining checks are skipped.
                If (bVon) Then
                    pbVorhanden = True
                    GoTo SPR_PflickenFuerAchsmass_Weiter
                End If
            End If
            If (ToEingabe.ezlage.seite2 > 0) Then
                sNeuesFeld = (Asc_C(ToEingabe.ezlage.schnittbogen) And 224) \ 32
                ToEingabe.ezlage.seite2 = SPR_seitennummersuchen(-1, sNeuesFeld, ToEingabe.ezlage.seite2, iFeldNrVergleich, ToEingabe.sSeite2Nr.ToString(), bVon)
                If (bVon) Then
                    pbVorhanden = True
                    GoTo SPR_PflickenFuerAchsmass_Weiter
                End If
            End If

            If (ToEingabe.ezlage.ecke1 > 0) Then
                ToEingabe.ezlage.ecke1 = SPR_seitennummersuchen(0, "", ToEingabe.ezlage.ecke1, iFeldNrVergleich, ToEingabe.sEcke1Nr.ToString(), bVon)
                If (bVon) Then
                    pbVorhanden = True
                    GoTo SPR_PflickenFuerAchsmass_Weiter
                End If
            End If
            If (ToEingabe.ezlage.ecke2 > 0) Then
                ToEingabe.ezlage.ecke2 = SPR_seitennummersuchen(0, "", ToEingabe.ezlage.ecke2, iFeldNrVergleich, ToEingabe.sEcke2Nr.ToString(), bVon)
                If (bVon) Then
                    pbVorhanden = True
                    GoTo SPR_PflickenFuerAchsmass_Weiter
                End If
            End If
            If (ToEingabe.ezlage.vonseite > 0) Then
                ToEingabe.ezlage.vonseite = SPR_seitennummersuchen(0, "", ToEingabe.ezlage.vonseite, iFeldNrVergleich, ToEingabe.sVonseiteNr.ToString(), bVon)
                If (bVon) Then pbVorhanden = True
            End If
SPR_PflickenFuerAchsmass_Weiter:
            ' For a rejected field, its key goes into sSperre so it is never tried again. The
            ' search takes the first non-free sibling with the same prefix, a non-null character
            ' after it and the same Verbund bit.
            If (pbVorhanden) Then
                iAnzSperre = iAnzSperre + 1
                ReDim Preserve sSperre(iAnzSperre)
                Utility.Initialize(sSperre, String.Empty)
                sSperre(iAnzSperre) = BSsprfeld(iFeldNrVergleich).uf.ToString()
                Dim bAchsVorhanden As Boolean
                bAchsVorhanden = False
                For i = 1 To BSz.sprueb
                    If (BSsprfeld(i).kz <> "F") Then
                        If (Microsoft.VisualBasic.Left(BSsprfeld(i).uf.ToString(), iOhneAchs) = sAltesTeil) And Mid$(BSsprfeld(i).uf.ToString(), iOhneAchs + 1, 1) <> StringTools.Chr(0) Then
                            If ((Asc_C(BSsprfeld(i).kz) And 4) = iAchsLage) Then
                                If SPR_PflickenFuerAchsmass_KeineSperre(BSsprfeld(i).uf.ToString(), iAnzSperre, sSperre) Then
                                    iFeldNrVergleich = i
                                    cNeuesFeld = Mid$(BSsprfeld(i).uf.ToString(), iOhneAchs + 1, 1)
                                    bAchsVorhanden = True
                                    Exit For
                                End If
                            End If
                        End If
                    End If
                Next i
                ' When no untried sibling is left, piFeldNr keeps its original value and no
                ' relabelling follows.
                If (Not bAchsVorhanden) Then
                    ' nichts weiter bekommen
                    Exit Do
                End If
            Else
                ' Every reference was found in this field, so it becomes the entry's field.
                piFeldNr = iFeldNrVergleich
                Exit Do
            End If

        Loop
        ' ggf. alle stehenden Sprossen umlegen
        If (piFeldNr <> iFeldNrAlt) And iOhneAchs < 4 Then
            ' Later entries in the list whose key has the old sibling character at this level,
            ' plus a further level below it, get the new sibling character. pbSperreAchs(i,
            ' iOhneAchs) makes sure each entry is changed at most once per level during the whole
            ' run of SPR_berechnung.
            i = BSsprbenutzer(piIdxBen).wptr
            Do While (i <> -1)
                If (Mid$(BSsprbenutzer(i).feld.ToString(), iOhneAchs + 1, 1) = cAltesFeld.Value) And (Mid$(BSsprbenutzer(i).feld.ToString(), iOhneAchs + 2, 1) <> StringTools.Chr(0)) AndAlso Not pbSperreAchs(i, iOhneAchs) Then
                    pbSperreAchs(i, iOhneAchs) = True
                    BSsprbenutzer(i).feld = BSsprbenutzer(i).feld.Replace(iOhneAchs + 1, 1, cNeuesFeld.Value)
                End If
                i = BSsprbenutzer(i).wptr
            Loop
        End If
        csFehlerzeile = ii
    End Sub
    ''' <summary>
    ''' Linear search of psSperre(1..piAnzSperre). It returns False on an exact key match and True
    ''' otherwise, including for an empty list.
    ''' </summary>
    Public Function SPR_PflickenFuerAchsmass_KeineSperre(ByVal psFeld As String, ByVal piAnzSperre As Integer, ByRef psSperre() As String) As Boolean
        '***********************************************************************************************
        '* Vergleich, ob die aktuelle Feldkennung nicht in die Sperrenliste eingetragen wurde
        '* Rückgabe bestanden (True) oder nicht (False) bei Sperrenfeldern
        '***********************************************************************************************
        Dim ii As Integer
        Dim i As Integer
        ii = csFehlerzeile
        csFehlerzeile = 6177024
        SPR_PflickenFuerAchsmass_KeineSperre = True
        For i = 1 To piAnzSperre
            If (psSperre(i) = psFeld) Then
                SPR_PflickenFuerAchsmass_KeineSperre = False
                Exit For
            End If
        Next i
        csFehlerzeile = ii
    End Function
    ''' <summary>
    ''' Resolves the side number piSnr to a BSsprfeldseite index in the ring of Sprossen field
    ''' piFeldNr. A side matches when its origin number equals piSnr; with pbVglKurs -1 its kurs
    ''' must also equal psKurs, while 0 ignores the course. The first character code of psLfdNr
    ''' picks which match is returned. With pbSucheLfdNr, the piSnr-th side in ring order is
    ''' returned instead. Without a match, piSnr comes back unchanged and pbNichtGefunden is True.
    ''' </summary>
    Public Function SPR_seitennummersuchen(ByVal pbVglKurs As Integer, ByVal psKurs As String, ByVal piSnr As Integer, ByVal piFeldNr As Integer, ByVal psLfdNr As String, ByRef pbNichtGefunden As Boolean, Optional ByRef piLfdNrFeld As Short = 0, Optional ByVal pbSucheLfdNr As Boolean = False) As Short
        '***********************************************************************************************
        '* Aufsuchen der Seite eines Deltafelds iSnr mit Nummer    
        '* Sucht auch in benachbarten Feldern                                                        *
        ' alternativ
        'alle Seiten die die Sprosseninfos enthalten können
        'alle Seiten auf Kurs
        'Laufende Nummer vom Anfang
        '***********************************************************************************************
        Dim ii As Integer
        Dim i, iseite, istart, iCount, iSicher As Short
        ii = csFehlerzeile
        csFehlerzeile = 6177026
        SPR_seitennummersuchen = piSnr
        ' Values between 3000 and 5000 are returned unchanged, and pbNichtGefunden and piLfdNrFeld
        ' are left as the caller passed them.
        If (piSnr > 3000 And piSnr < 5000) Then
            csFehlerzeile = ii 'noetig wegen Rückgabewert keine Sprossenposition
            Exit Function
        End If
        piLfdNrFeld = 0
        pbNichtGefunden = False
        iCount = 0
        ' Example: a psLfdNr starting with Chr(2) skips the first matching side and returns the
        ' second.
        iSicher = Asc_C(psLfdNr)
        If (piSnr > 0) Then
            pbNichtGefunden = True
            iseite = BSsprfeld(piFeldNr).fptr
            i = iseite
            Do
                piLfdNrFeld = piLfdNrFeld + 1

                If (pbSucheLfdNr) Then
                    If (piLfdNrFeld <> piSnr) Then GoTo SPR_seitennummersuchen_Weiter
                    SPR_seitennummersuchen = i
                    pbNichtGefunden = False
                    csFehlerzeile = ii
                    Exit Function
                Else
                    ' Origins below 5000 are BS1felds entries, translated to their Urfeld number.
                    ' Values of 5000 and above reference a Sprosse as 5000 + BSspr index and are
                    ' compared directly, so such a piSnr finds the sides bordering that Sprosse.
                    istart = System.Math.Abs(BSsprfeldseite(i).urseite)
                    If (istart < 5000) Then
                        ' Urfeld ermitteln
                        If (BSurfelds(BS1felds(istart).snr).snr > 1000) Then
                            istart = BSurfelds(BS1felds(istart).snr).snr
                        Else
                            istart = BS1bld(BSurfelds(BS1felds(istart).snr).snr).snr
                        End If
                    End If
                    If (piSnr = istart) Then
                        'pbVglKurs sagt ob auch der Kurs verglichen wird oder nicht
                        If (pbVglKurs = 0) Or (pbVglKurs = -1) And (BSsprfeldseite(i).kurs = psKurs) Then
                            iCount = iCount + 1
                            If (iCount = iSicher) Then
                                SPR_seitennummersuchen = i
                                pbNichtGefunden = False
                                csFehlerzeile = ii
                                Exit Function
                            End If
                        End If
                    End If
                End If
SPR_seitennummersuchen_Weiter:
                i = BSsprfeldseite(i).wptr
            Loop Until i = iseite
        End If

        csFehlerzeile = ii
    End Function

    '##########################################################################################################
    Public Sub SPR_straffen(ByRef piDummy As Short)
        ' Compacts BSspr by dropping records flagged "F" and rewrites every reference of the form
        ' 5000 + index. That covers connections between Sprossen, the side references and tPos
        ' entries of user entries 1..CSaftmerk.uniint (except combinations, typeingabe 500), and
        ' the origins of Sprossen field sides. References to dropped records keep their old value.
        Dim ii As Integer
        Dim i, i5, i6, i1, j, iSnr As Short
        Dim [is] As Short()
        ii = csFehlerzeile
        csFehlerzeile = 6177028
        ' [is] maps an old index to its new index, with 0 for dropped records. Example: four
        ' records with record 2 freed give is = 1, 0, 2, 3. Reference 5003 becomes 5002, and 5002
        ' stays as it is because its target is gone.
        ReDim [is](BSz.sprosse)
        i5 = 0
        j = 0
        For i = 1 To BSz.sprosse
            If (BSspr(i).kz = "F") Then
                i5 = i5 + 1
            Else
                j = j + 1
                BSspr(j) = BSspr(i).Clone()
                [is](i) = j
            End If
        Next i
        BSz.sprosse = j
        ' The slots behind the new count still hold records that have already been moved forward,
        ' so they are flagged free.
        For i = (j + 1) To UBound([is])
            BSspr(i).kz = "F"
        Next i

        For i = 1 To BSz.sprosse
            i1 = 1
            Do
                i6 = 1
                Do
                    ' Connection values keep their sign; only the magnitude 5000 + index is
                    ' remapped.
                    j = System.Math.Abs(BSspr(i).verbindung(i1, i6))
                    If (j > 5000) Then
                        If ([is](j - 5000) > 0) Then BSspr(i).verbindung(i1, i6) = System.Math.Sign(BSspr(i).verbindung(i1, i6)) * ([is](j - 5000) + 5000)
                    End If
                    i6 = i6 + 1
                Loop While (i6 <= 2)
                i1 = i1 + 1
            Loop While (i1 <= 2)
        Next i

        For i = 1 To CSaftmerk.uniint
            ' Only linked entries are remapped: both pointers 0 marks an unlinked entry.
            ' Combination entries are skipped.
            If (BSsprbenutzer(i).zptr <> 0) Or (BSsprbenutzer(i).wptr <> 0) Then
                If BSsprbenutzer(i).daten.typeingabe <> 500 Then
                    If (BSsprbenutzer(i).daten.ezlage.ecke1 > 5000) Then
                        If ([is](BSsprbenutzer(i).daten.ezlage.ecke1 - 5000) > 0) Then
                            BSsprbenutzer(i).daten.ezlage.ecke1 = 5000 + [is](BSsprbenutzer(i).daten.ezlage.ecke1 - 5000)
                        End If
                    End If
                    If (BSsprbenutzer(i).daten.ezlage.ecke2 > 5000) Then
                        If ([is](BSsprbenutzer(i).daten.ezlage.ecke2 - 5000) > 0) Then
                            BSsprbenutzer(i).daten.ezlage.ecke2 = 5000 + [is](BSsprbenutzer(i).daten.ezlage.ecke2 - 5000)
                        End If
                    End If
                    If (BSsprbenutzer(i).daten.ezlage.seite1 > 5000) Then
                        If ([is](BSsprbenutzer(i).daten.ezlage.seite1 - 5000) > 0) Then
                            BSsprbenutzer(i).daten.ezlage.seite1 = 5000 + [is](BSsprbenutzer(i).daten.ezlage.seite1 - 5000)
                        End If
                    End If
                    If (BSsprbenutzer(i).daten.ezlage.seite2 > 5000) Then
                        If ([is](BSsprbenutzer(i).daten.ezlage.seite2 - 5000) > 0) Then
                            BSsprbenutzer(i).daten.ezlage.seite2 = 5000 + [is](BSsprbenutzer(i).daten.ezlage.seite2 - 5000)
                        End If
                    End If
                    If (BSsprbenutzer(i).daten.ezlage.vonseite > 5000) Then
                        If ([is](BSsprbenutzer(i).daten.ezlage.vonseite - 5000) > 0) Then
                            BSsprbenutzer(i).daten.ezlage.vonseite = 5000 + [is](BSsprbenutzer(i).daten.ezlage.vonseite - 5000)
                        End If
                    End If
                    'EZ-Lagen sind in der Eingabe selbst:
                    For i6 = 1 To 2
                        If (BSsprbenutzer(i).tPos(i6).iSnr > 5000) Then
                            If ([is](BSsprbenutzer(i).tPos(i6).iSnr - 5000) > 0) Then
                                BSsprbenutzer(i).tPos(i6).iSnr = 5000 + [is](BSsprbenutzer(i).tPos(i6).iSnr - 5000)
                            End If
                        End If
                    Next i6
                End If
            End If
        Next i
        ' Field sides with urseite beyond ±5000 border a Sprosse. They are remapped with their
        ' sign kept, as for the connections.
        For i = 1 To BSz.sprfeld
            If (BSsprfeldseite(i).kz <> "F") Then
                iSnr = System.Math.Abs(BSsprfeldseite(i).urseite)
                If (iSnr > 5000) Then
                    If ([is](iSnr - 5000) > 0) Then BSsprfeldseite(i).urseite = System.Math.Sign(BSsprfeldseite(i).urseite) * ([is](System.Math.Abs(BSsprfeldseite(i).urseite) - 5000) + 5000)
                End If
            End If
        Next i
        csFehlerzeile = ii
    End Sub
    ''' <summary>
    ''' Rebuilds gtSprUmr from scratch. For each live Sprosse, UMRI_Sprosse supplies the basic
    ''' outline, stored as the block iPtrA/iAnzA. Type-dependent offset outlines are appended as
    ''' further blocks: aluminium (type 1, and types 2, 4, 5 as well), inner (2, 4, 5), Vorsatz (3)
    ''' and glass (6). Each block is a contiguous range of gtSprUmr, addressed by a start index and
    ''' a count on the Sprosse.
    ''' </summary>
    Public Sub SPR_UmrBerechnung()
        Dim ii As Integer
        Dim i, iIdxU, iind, ISprosse As Short
        Dim pbHolz, pbVorsatzsprosse As Boolean
        Dim bKeinDiff As Boolean
        Dim pbInnen As Boolean

        ii = csFehlerzeile
        csFehlerzeile = 6177030

        BSz.iSprUmr = 0
        ReDim gtSprUmr(1)
        Utility.Initialize(gtSprUmr)

        ' pbInnen is True in program mode 2 and is passed on to UMRI_Sprosse.
        pbInnen = (xiProgramm = 2)
        If CSaftmerk.material.IsWoodOrWoodAluminum Then
            pbHolz = True
        Else
            pbHolz = False
        End If

        For i = 1 To BSz.sprosse
            If (BSspr(i).kz <> "F") Then

                Dim iAnzAktuell, iBen As Short
                Dim UmrAktuell() As UmrissSeite

                iAnzAktuell = 0
                ReDim UmrAktuell(1)
                Utility.Initialize(UmrAktuell)
                Call UMRI_Sprosse(i, iAnzAktuell, UmrAktuell, bKeinDiff, iBen, pbInnen)

                ' bKeinDiff from UMRI_Sprosse is logged as 981 and ends the whole outline run.
                ' Outside interactive input, the owning entry iBen and all following entries are
                ' cut from the list, and BSz.sprosse is cut before the first Sprosse of iBen.
                ' Example: with Sprossen 1–6, where 4 is the first of iBen, sprosse becomes 3.
                If (bKeinDiff) Then
                    Call ALLG_FEHL_aufnehmen(2, 400, 0, String.Empty, 981, False)

                    If (gtSchalter.bSprossenEingabe) Then
                        gtSchalter.bSprossenEingabe = False
                    Else
                        If BSsprbenutzer(iBen).zptr = -1 Then
                            BSz.sprben = 0
                            ReDim BSsprbenutzer(1)
                            Utility.Initialize(BSsprbenutzer)
                            BSz.sprosse = 0
                        Else
                            BSsprbenutzer(BSsprbenutzer(iBen).zptr).wptr = -1
                            BSsprbenutzer(iBen).zptr = 0
                            BSsprbenutzer(iBen).wptr = 0
                            For iind = 1 To BSz.sprosse
                                If (SPR_IndexBenutzerAusBSspr(iind) = iBen) Then
                                    BSz.sprosse = iind - 1
                                    Exit For
                                End If
                            Next
                        End If
                        If xiProgramm = 2 Then
                            Call ALLG_FEHL_aufnehmen(2, 400, 0, String.Empty, 959, False)
                        Else
                            Call ALLG_FEHL_aufnehmen(2, 400, 0, String.Empty, 957, False)
                        End If

                        Call ALLG_FEHL_auswerten(0)
                    End If
                    csFehlerzeile = ii
                    Exit Sub
                ElseIf (iAnzAktuell > 0) Then
                    ' The block starts at the next free position, after the current BSz.iSprUmr
                    ' entries.
                    BSspr(i).iAnzA = iAnzAktuell
                    BSspr(i).iPtrA = BSz.iSprUmr + 1
                    BSz.iSprUmr = BSz.iSprUmr + iAnzAktuell
                    ReDim Preserve gtSprUmr(BSz.iSprUmr)
                    Utility.Initialize(gtSprUmr)
                    For ISprosse = 1 To iAnzAktuell
                        gtSprUmr(BSspr(i).iPtrA + ISprosse - 1) = UmrAktuell(ISprosse).Clone()
                    Next

                    ' The extra outlines read the basic block just stored. The glass outline also
                    ' moves iPtrA to its own new block.
                    Select Case (ALLG_SprossenTyp(i))
                        Case 1
                            If CSaftmerk.material.IsWoodAluminum Then
                                Call SPR_UmrBerechnung_Alu(i, iAnzAktuell, UmrAktuell)
                            End If
                        Case 2, 4, 5
                            Call SPR_UmrBerechnung_Innen(pbHolz, i, iAnzAktuell, UmrAktuell)
                            If CSaftmerk.material.IsWoodAluminum Then
                                Call SPR_UmrBerechnung_Alu(i, iAnzAktuell, UmrAktuell)
                            End If
                        Case 3
                            Call SPR_UmrBerechnung_Vorsatz(pbHolz, i, iAnzAktuell, UmrAktuell)
                        Case 6
                            ' Glass outlines are computed only when the first field overview has a
                            ' positive eGlasdicke(1, 2).
                            If BSfeldueb(1).eGlasdicke(1, 2) > 0 Then
                                Call SPR_UmrBerechnung_Glas(pbHolz, i, iAnzAktuell, UmrAktuell)
                            End If
                    End Select
                End If
            End If
        Next i

        csFehlerzeile = ii
    End Sub

    ''' <summary>
    ''' Computes the aluminium outline of Sprosse piIdx as the block iPtrAlu/iAnzAlu appended to
    ''' gtSprUmr. Each side of the basic outline ptUmriss is offset, and the corners are recomputed
    ''' by ALLG_koord and ALLG_koordkorrektur. Nothing is written when SPR_UmrBerechnung_DiffmassAlu
    ''' finds no aluminium system or when the corner computation records errors (xiFehlanz &gt; 0).
    ''' </summary>
    Public Sub SPR_UmrBerechnung_Alu(ByRef piIdx As Short, ByRef piAnz As Short, ByRef ptUmriss() As UmrissSeite)
        Dim ii As Integer
        Dim i, anz, iv, ibogen As Short
        Dim pbAlu As Boolean
        Dim diffmass, ergmass As Single

        ii = csFehlerzeile
        csFehlerzeile = 6177032

        pbAlu = False
        diffmass = SPR_UmrBerechnung_DiffmassAlu(piIdx, pbAlu)
        If (Not pbAlu) Then
            csFehlerzeile = ii
            Exit Sub
        End If

        anz = piAnz
        Dim koordfeld(anz) As koordinatenfeld
        Utility.Initialize(koordfeld)
        For i = 1 To piAnz
            koordfeld(i).typ = ptUmriss(i).sTyp
            ' For longitudinal sides after the first, typ "a" and "i" are swapped before the
            ' offset is applied.
            If ((ptUmriss(i).bLaengsSeite) And (i > 1)) Then
                If (koordfeld(i).typ = "a") Then
                    koordfeld(i).typ = "i"
                ElseIf (koordfeld(i).typ = "i") Then
                    koordfeld(i).typ = "a"
                End If
            End If
            ' Each side runs from the end point of its predecessor to its own end point. yVorg is
            ' a position within the block, matching the 1-based array passed in.
            koordfeld(i).koord.ax = ptUmriss(ptUmriss(i).yVorg).ePx
            koordfeld(i).koord.ay = ptUmriss(ptUmriss(i).yVorg).ePy
            koordfeld(i).koord.ex = ptUmriss(i).ePx
            koordfeld(i).koord.ey = ptUmriss(i).ePy
            ' Sides shorter than 0.1 in both x and y get kz bit 1. They take part in the corner
            ' computation but are not copied into the result.
            If (Math.Abs(koordfeld(i).koord.ax - koordfeld(i).koord.ex) < 0.1) And (Math.Abs(koordfeld(i).koord.ay - koordfeld(i).koord.ey) < 0.1) Then Call ALLG_SetzeBit(koordfeld(i).kz, 1, 1)
            koordfeld(i).kurs = ptUmriss(i).sKurs

            ' aufnehmen der eventuellen Bögen
            If (ptUmriss(i).sTyp <> "l") Then
                ' Arcs are put into temporary BSbogen entries for the corner computation and
                ' flagged free again in the copy loop.
                iv = 0
                ibogen = BOG_zeigerholen(iv)
                BSbogen(ibogen).mpx = ptUmriss(i).eMpx
                BSbogen(ibogen).mpy = ptUmriss(i).eMpy
                BSbogen(ibogen).radius = ptUmriss(i).eRad
                koordfeld(i).ptr = ibogen
            End If
            ' Offsets: longitudinal sides move by half the width difference, mitre sides not at
            ' all, and sides against another Sprosse (iUrNr beyond ±5000) by minus half that
            ' Sprosse's difference. Field sides move by the field's own difference. Example:
            ' diffmass 8 gives 4 on each longitudinal side.
            If (ptUmriss(i).bLaengsSeite) Then
                koordfeld(i).abzug = diffmass / 2
            ElseIf (ptUmriss(i).bSprGehrung) Then
                koordfeld(i).abzug = 0
            ElseIf (Math.Abs(ptUmriss(i).iUrNr) > 5000) Then
                Dim iSprUr As Short = Math.Abs(ptUmriss(i).iUrNr) - 5000
                Dim pbAluSpr As Boolean = False
                Dim diffmassspr As Single = SPR_UmrBerechnung_DiffmassAlu(iSprUr, pbAluSpr)
                koordfeld(i).abzug = -diffmassspr / 2
            Else
                koordfeld(i).abzug = SPR_UmrBerechnung_DiffmassAluFeld(ptUmriss(i).iUrNr)
            End If
        Next i

        Call ALLG_koord(anz, koordfeld, False, False, False)
        Call ALLG_koordkorrektur(anz, koordfeld, 1, False, False, False)

        If xiFehlanz > 0 Then
            csFehlerzeile = ii
            Exit Sub
        End If
        'alle Punkte kopieren
        BSspr(piIdx).iPtrAlu = BSz.iSprUmr + 1
        BSspr(piIdx).iAnzAlu = 0
        For i = 1 To anz
            If (Not CBool(Asc_C(koordfeld(i).kz) And 1)) Then
                BSspr(piIdx).iAnzAlu = BSspr(piIdx).iAnzAlu + 1
                BSz.iSprUmr = BSz.iSprUmr + 1
                ReDim Preserve gtSprUmr(BSz.iSprUmr)
                Utility.Initialize(gtSprUmr)
                gtSprUmr(BSz.iSprUmr) = ptUmriss(i).Clone()
                gtSprUmr(BSz.iSprUmr).ePx = koordfeld(i).berech.ex
                gtSprUmr(BSz.iSprUmr).ePy = koordfeld(i).berech.ey
                ' For arc sides the radius grows by the offset for typ "a" and shrinks for any
                ' other typ. Example: radius 300 with offset 4 becomes 304 for "a" and 296
                ' otherwise.
                If (koordfeld(i).typ <> "l") Then
                    If (koordfeld(i).typ = "a") Then
                        gtSprUmr(BSz.iSprUmr).eRad = gtSprUmr(BSz.iSprUmr).eRad + koordfeld(i).abzug
                    Else
                        gtSprUmr(BSz.iSprUmr).eRad = gtSprUmr(BSz.iSprUmr).eRad - koordfeld(i).abzug
                    End If
                End If
            End If
            If (koordfeld(i).ptr > 0) Then BSbogen(koordfeld(i).ptr).kz = "F"
        Next i
        ' The new block gets its own predecessor chain, because skipped degenerate sides shift the
        ' positions.
        Call SPR_Umrechnung_yVorg(BSspr(piIdx).iAnzAlu, BSspr(piIdx).iPtrAlu)
        csFehlerzeile = ii
    End Sub

    ''' <summary>
    ''' Width difference for the inner outline of Sprosse piIdx. It uses variant 2 of the Sprosse's
    ''' user entry when kztyp bit 128 is set, else variant 1. pbInnen is set True only when an inner
    ''' system exists. Wood: the SSHspr456 difference, plus breite − eUrBreite for wood-aluminium.
    ''' Other materials: Sprosse width minus the profile width via iStdPtr(2), e.g. 26 − 20 = 6.
    ''' </summary>
    Public Function SPR_UmrBerechnung_Diffmass(ByRef pbHolz As Boolean, ByRef piIdx As Short, ByRef pbInnen As Boolean) As Single
        Dim ii As Integer
        Dim i, j, ivar As Short
        Dim rDiffmass As Single
        ii = csFehlerzeile
        csFehlerzeile = 6177034

        rDiffmass = 0
        If (Asc_C(BSspr(piIdx).kztyp) And 128) = 128 Then
            i = 2
        Else
            i = 1
        End If
        ivar = BSsprbenutzer(SPR_IndexBenutzerAusBSspr(piIdx)).daten.variante(i)

        If (ivar > 0) Then
            If pbHolz Then
                If (SSHsprvar(ivar).qptr2 > 0) Then
                    pbInnen = True
                    rDiffmass = SSHspr456(SSHsprvar(ivar).ptr).diffmass
                    If CSaftmerk.material.IsWoodAluminum Then _
                         rDiffmass = rDiffmass + SSHsprvar(ivar).breite - SSHsprvar(ivar).eUrBreite
                End If

            Else
                If (SSKsprvar(ivar).iStdPtr(2) > 0) Then
                    pbInnen = True
                    rDiffmass = BSspr(piIdx).breite - SSKhp(SSKhpv(SSKsprvar(ivar).iStdPtr(2)).iPtrHP).eBreite
                End If
            End If
        End If

        SPR_UmrBerechnung_Diffmass = rDiffmass
        csFehlerzeile = ii
    End Function

    ''' <summary>
    ''' Chooses the variant the same way as SPR_UmrBerechnung_Diffmass, but maps it through
    ''' STDH_HoleAluVariante and uses the profile of iStdPtr(1). pbAlu reports whether such a
    ''' profile exists; otherwise 0 is returned.
    ''' </summary>
    Public Function SPR_UmrBerechnung_DiffmassAlu(ByRef piIdx As Short, ByRef pbAlu As Boolean) As Single
        Dim ii As Integer
        Dim i, j, ivar, ivar2 As Short
        Dim rDiffmass As Single
        ii = csFehlerzeile
        csFehlerzeile = 6177036

        rDiffmass = 0
        If (Asc_C(BSspr(piIdx).kztyp) And 128) = 128 Then
            i = 2
        Else
            i = 1
        End If
        ivar = BSsprbenutzer(SPR_IndexBenutzerAusBSspr(piIdx)).daten.variante(i)

        If (ivar > 0) Then
            ivar2 = STDH_HoleAluVariante(ivar)
            If (ivar2 > 0) Then
                If (SSKsprvar(ivar2).iStdPtr(1) > 0) Then
                    pbAlu = True
                    rDiffmass = BSspr(piIdx).breite - SSKhp(SSKhpv(SSKsprvar(ivar2).iStdPtr(1)).iPtrHP).eBreite
                End If
            End If
        End If

        SPR_UmrBerechnung_DiffmassAlu = rDiffmass
        csFehlerzeile = ii
    End Function

    ''' <summary>
    ''' Offset between the two edges BS1felds and BS2felds of field side piIdx; 0 for piIdx of 0 or
    ''' less. For straight sides, the perpendicular from the BS2felds inner start point onto the
    ''' BS1felds inner line gives the distance, negated when Vonrechtsoderlinks reports -1. For arc
    ''' sides it is the difference of the two radii, each moved by width plus einlbr.
    ''' </summary>
    Public Function SPR_UmrBerechnung_DiffmassAluFeld(ByRef piIdx As Short) As Single
        Dim ii As Integer
        Dim der, die As Single
        Dim aufmass As Single
        ii = csFehlerzeile
        csFehlerzeile = 6177038

        aufmass = 0
        If piIdx > 0 Then
            If (BS1felds(piIdx).typ = "l") Then
                ' Lot fällen auf die gegenüberliegende Seite BS2felds
                Call Lot(BS1felds(piIdx).innen.ax, BS1felds(piIdx).innen.ay, BS1felds(piIdx).innen.ex, BS1felds(piIdx).innen.ey, BS2felds(piIdx).innen.ax, BS2felds(piIdx).innen.ay, der, die)
                aufmass = AbstandAnachB(BS2felds(piIdx).innen.ax, BS2felds(piIdx).innen.ay, der, die)
                If (aufmass <> 0) Then
                    If (Vonrechtsoderlinks("O", 0, BS1felds(piIdx).innen.ax, BS1felds(piIdx).innen.ay, BS1felds(piIdx).innen.ex, BS1felds(piIdx).innen.ey, BS2felds(piIdx).innen.ax, BS2felds(piIdx).innen.ay) = -1) Then aufmass = -aufmass
                End If
            Else
                Dim bogenradius, bogenradius2 As Single
                If (BS1felds(piIdx).typ = "a") Then
                    bogenradius = BSbogen(BS1felds(piIdx).ptr).radius + BS1felds(piIdx).breite + BS1felds(piIdx).einlbr
                    bogenradius2 = BSbogen(BS2felds(piIdx).ptr).radius + BS2felds(piIdx).breite + BS2felds(piIdx).einlbr
                    ' Example for "a": 400+50+10 = 460 and 420+50+10 = 480 give 20. For another
                    ' typ, 400−60 = 340 and 420−60 = 360 give −20.
                    aufmass = bogenradius2 - bogenradius
                Else
                    bogenradius = BSbogen(BS1felds(piIdx).ptr).radius - BS1felds(piIdx).breite - BS1felds(piIdx).einlbr
                    bogenradius2 = BSbogen(BS2felds(piIdx).ptr).radius - BS2felds(piIdx).breite - BS2felds(piIdx).einlbr
                    aufmass = bogenradius - bogenradius2
                End If

            End If
        End If

        SPR_UmrBerechnung_DiffmassAluFeld = aufmass
        csFehlerzeile = ii
    End Function

    ''' <summary>
    ''' Glass outline of Sprosse piIdx. The basic block becomes the inner block (iPtrI/iAnzI take
    ''' the iPtrA values), and the new offset block replaces iPtrA/iAnzA. Longitudinal sides are not
    ''' moved. Other sides are moved by the Einstand of the neighbouring Sprosse or field side, less
    ''' the spacer value eAbstand(1) where it is applied.
    ''' </summary>
    Public Sub SPR_UmrBerechnung_Glas(ByRef pbHolz As Boolean, ByRef piIdx As Short, ByRef piAnz As Short, ByRef ptUmriss() As UmrissSeite)
        Dim ii As Integer
        Dim i, anz, j, isystem, ibogen, itmp3, itmp4 As Short
        Dim diffmass, eAbstand() As Single
        Dim pbRiegelAueen As Boolean
        Dim pbHzb As Boolean

        ii = csFehlerzeile
        csFehlerzeile = 6177040

        ReDim eAbstand(1)

        ' eAbstand(1) stays 0 unless a glass product with exact type-6 Sprossen fills it.
        If gbGlasProdukt AndAlso gbExakteTyp6Sprossen Then Call SCHB_EinstaendeAbstHalter(BSspr(piIdx).gptr9, eAbstand)

        BSspr(piIdx).iPtrI = BSspr(piIdx).iPtrA
        BSspr(piIdx).iAnzI = BSspr(piIdx).iAnzA

        anz = piAnz
        Dim koordfeld(anz) As koordinatenfeld
        Utility.Initialize(koordfeld)

        For i = 1 To piAnz
            koordfeld(i).typ = ptUmriss(i).sTyp
            If ((ptUmriss(i).bLaengsSeite) And (i > 1)) Then
                If (koordfeld(i).typ = "a") Then
                    koordfeld(i).typ = "i"
                ElseIf (koordfeld(i).typ = "i") Then
                    koordfeld(i).typ = "a"
                End If
            End If
            koordfeld(i).koord.ax = ptUmriss(ptUmriss(i).yVorg).ePx
            koordfeld(i).koord.ay = ptUmriss(ptUmriss(i).yVorg).ePy
            koordfeld(i).koord.ex = ptUmriss(i).ePx
            koordfeld(i).koord.ey = ptUmriss(i).ePy
            If (Math.Abs(koordfeld(i).koord.ax - koordfeld(i).koord.ex) < 0.1) And (Math.Abs(koordfeld(i).koord.ay - koordfeld(i).koord.ey) < 0.1) Then Call ALLG_SetzeBit(koordfeld(i).kz, 1, 1)
            koordfeld(i).kurs = ptUmriss(i).sKurs

            ' aufnehmen der eventuellen Bögen
            If (ptUmriss(i).sTyp <> "l") Then
                itmp3 = 0
                ibogen = BOG_zeigerholen(itmp3)
                BSbogen(ibogen).mpx = ptUmriss(i).eMpx
                BSbogen(ibogen).mpy = ptUmriss(i).eMpy
                BSbogen(ibogen).radius = ptUmriss(i).eRad
                koordfeld(i).ptr = ibogen
            End If
            koordfeld(i).abzug = 0
            If (Not ptUmriss(i).bLaengsSeite) Then
                If (Math.Abs(ptUmriss(i).iUrNr) > 5000) Then
                    itmp4 = Math.Abs(ptUmriss(i).iUrNr) - 5000
                    Select Case ALLG_SprossenTyp(itmp4)
                        ' A straight type 1 or 3 neighbour uses its glass Einstand less
                        ' eAbstand(1). Arc neighbours of these types keep offset 0.
                        Case 1, 3
                            If (BSspr(itmp4).typ(1) = "l") Then
                                koordfeld(i).abzug = SPR_UmrBerechnung_Glas_Einstand(itmp4, koordfeld(i))
                                koordfeld(i).abzug = koordfeld(i).abzug - eAbstand(1)
                            End If
                        Case 5
                            ' For a straight type 5 neighbour, the offset is half the difference
                            ' between that Sprosse's width and its system width (SSHspr456 for
                            ' wood, eMass otherwise). Example: 30 and 22 give 4.
                            If (BSspr(itmp4).typ(1) = "l") Then
                                ' Bogen Sprosse ist direkt von Glasseite abhängig
                                ' Einstand unterschiedet sich um Durchmesser Sprosse/2
                                itmp3 = 1
                                If (Asc_C(BSspr(itmp4).kztyp) And 128) = 128 Then
                                    itmp3 = 2
                                End If
                                isystem = BSsprbenutzer(SPR_IndexBenutzerAusBSspr(itmp4)).daten.variante(itmp3)
                                Dim breite As Single
                                If (pbHolz) Then
                                    breite = SSHspr456(SSHsprvar(isystem).ptr).breite
                                Else
                                    breite = SSKsprvar(isystem).eMass
                                End If
                                koordfeld(i).abzug = (BSspr(itmp4).breite - breite) / 2
                            End If

                    End Select
                Else
                    ' Field sides without an origin keep 0. A glass side bordering a Sprosse
                    ' (urseite above 5000) uses that Sprosse's Einstand; other sides use the
                    ' abzglas of the originating BS1felds entry. eAbstand(1) is subtracted in both
                    ' cases.
                    If (ptUmriss(i).iUrNr = 0) Then
                        koordfeld(i).abzug = 0
                    Else
                        If (BSglasseite(ptUmriss(i).iUrNr).urseite > 5000) Then
                            itmp4 = BSglasseite(ptUmriss(i).iUrNr).urseite - 5000
                            koordfeld(i).abzug = SPR_UmrBerechnung_Glas_Einstand(itmp4, koordfeld(i))
                        Else
                            koordfeld(i).abzug = BS1felds(BSglasseite(ptUmriss(i).iUrNr).urseite).abzglas
                        End If
                        koordfeld(i).abzug = koordfeld(i).abzug - eAbstand(1)
                    End If
                End If
            End If
        Next i
        ' regeln auf die glasecken Hauptsystem aneinanderketten
        ' bei Dreisystemen muessten nur die eingehenden Seiten vom Aufwand her vergroessert
        ' nachdem alle Seiten vorhanden, dann regeln
        ' Annahme, da System aneinanderkettung nur in Sprossenhoehe moeglich ist, kann man
        ' die Sprossenberechnung ggf. zu systemberechnung umfunktionieren und z.Z. den neuen
        ' Primärpunkt auf dem Aufpunkt platzieren, da sonst wegen der TTPX-Ueberarbeitung
        ' Luecken in den Sprossen auftreten

        ' allerdings ist dann aber der Primaerpunkt nicht unbedingt der Aufpunkt ...

        If (anz = 3) Then
            ' For three-sided outlines, all offsets are negated when Vonrechtsoderlinks reports 1
            ' at none of the three corners.
            pbRiegelAueen = True
            For j = 1 To anz
                i = j + 1
                If i > anz Then i = 1

                If (Vonrechtsoderlinks("O", 0, koordfeld(j).koord.ax, koordfeld(j).koord.ay, koordfeld(j).koord.ex, koordfeld(j).koord.ey, koordfeld(i).koord.ex, koordfeld(i).koord.ey) = 1) Then
                    pbRiegelAueen = False
                    Exit For
                End If
            Next j
            If pbRiegelAueen Then
                For j = 1 To anz
                    koordfeld(j).abzug = -koordfeld(j).abzug
                Next j
            End If
        End If

        Call ALLG_koord(anz, koordfeld, False, False, False)
        Call ALLG_koordkorrektur(anz, koordfeld, 1, False, False, False)

        If xiFehlanz > 0 Then
            csFehlerzeile = ii
            Exit Sub
        End If

        'alle Punkte kopieren
        BSspr(piIdx).iPtrA = BSz.iSprUmr + 1
        BSspr(piIdx).iAnzA = 0
        For i = 1 To anz
            ' Same copying as for the aluminium block, except that the result is written to
            ' iPtrA/iAnzA.
            If Not CBool(Asc_C(koordfeld(i).kz) And 1) Then
                BSspr(piIdx).iAnzA = BSspr(piIdx).iAnzA + 1
                BSz.iSprUmr = BSz.iSprUmr + 1
                ReDim Preserve gtSprUmr(BSz.iSprUmr)
                Utility.Initialize(gtSprUmr)
                gtSprUmr(BSz.iSprUmr) = ptUmriss(i).Clone()
                gtSprUmr(BSz.iSprUmr).ePx = koordfeld(i).berech.ex
                gtSprUmr(BSz.iSprUmr).ePy = koordfeld(i).berech.ey

                If (koordfeld(i).typ <> "l") Then
                    If (koordfeld(i).typ = "a") Then
                        gtSprUmr(BSz.iSprUmr).eRad = gtSprUmr(BSz.iSprUmr).eRad + koordfeld(i).abzug
                    Else
                        gtSprUmr(BSz.iSprUmr).eRad = gtSprUmr(BSz.iSprUmr).eRad - koordfeld(i).abzug
                    End If

                End If
            End If
            If (koordfeld(i).ptr > 0) Then BSbogen(koordfeld(i).ptr).kz = "F"
        Next i
        Call SPR_Umrechnung_yVorg(BSspr(piIdx).iAnzA, BSspr(piIdx).iPtrA)
        csFehlerzeile = ii
    End Sub
    ''' <summary>
    ''' Einstand of Sprosse piIdxSpr against side ptSeite, as returned by
    ''' SPR_StegbreiteUndEinstandGlas. The key passed is 12000 or 17000 plus the index for type 1
    ''' Sprossen and 22000 or 27000 plus the index otherwise, taking the lower value when
    ''' ALLG_LinksOben returns True. Example: type 1, True and index 7 give 12007. Bit 128 of the kz
    ''' copy is replaced by bit 128 of kztyp.
    ''' </summary>
    Public Function SPR_UmrBerechnung_Glas_Einstand(ByRef piIdxSpr As Short, ByRef ptSeite As koordinatenfeld) As Single
        Dim ii As Integer
        Dim i, i1 As Short
        Dim bInnenEstoss As Boolean
        Dim eMass As Single
        Dim sKennung As String = String.Empty

        ii = csFehlerzeile
        csFehlerzeile = 6177042

        bInnenEstoss = ALLG_LinksOben(ptSeite.kurs.ToString(), ptSeite.koord, 0, False)
        If ALLG_SprossenTyp(piIdxSpr) = 1 Then
            If bInnenEstoss Then
                i = 12000 + piIdxSpr
            Else
                i = 17000 + piIdxSpr
            End If
        Else
            If bInnenEstoss Then
                i = 22000 + piIdxSpr
            Else
                i = 27000 + piIdxSpr
            End If
        End If
        sKennung = BSspr(piIdxSpr).kz
        Call ALLG_SetzeBit(sKennung, 128, 0)

        If (Asc_C(BSspr(piIdxSpr).kztyp) And 128) > 0 Then Call ALLG_SetzeBit(sKennung, 128, 1)
        ' Ermittlung für die Durchmesser der vorhandenen Sprossensysteme     
        Call SPR_StegbreiteUndEinstandGlas(i, piIdxSpr, sKennung, bInnenEstoss, 0, eMass, False)
        SPR_UmrBerechnung_Glas_Einstand = eMass

        csFehlerzeile = ii

    End Function
    ''' <summary>
    ''' Inner outline of Sprosse piIdx as the block iPtrI/iAnzI, built like the aluminium outline.
    ''' It is skipped when SPR_UmrBerechnung_Diffmass finds no inner system. Field sides are not
    ''' moved, and SCHB_PruefeIdentischeSeiten runs on the sides before the corner computation.
    ''' </summary>
    Public Sub SPR_UmrBerechnung_Innen(ByRef pbHolz As Boolean, ByRef piIdx As Short, ByRef piAnz As Short, ByRef ptUmriss() As UmrissSeite)
        Dim ii As Integer
        Dim i, anz, j, iv, ibogen As Short
        Dim diffmass, altx, alty, neux, neuy, ux, uy, bogenradius As Single
        Dim pbRiegelAuen As Boolean
        Dim pbInnen As Boolean


        ii = csFehlerzeile
        csFehlerzeile = 6177044
        pbInnen = False
        diffmass = SPR_UmrBerechnung_Diffmass(pbHolz, piIdx, pbInnen)
        If (Not pbInnen) Then
            csFehlerzeile = ii
            Exit Sub
        End If

        anz = piAnz
        Dim koordfeld(anz) As koordinatenfeld
        Utility.Initialize(koordfeld)

        For i = 1 To piAnz
            koordfeld(i).typ = ptUmriss(i).sTyp
            If ((ptUmriss(i).bLaengsSeite) And (i > 1)) Then
                If (koordfeld(i).typ = "a") Then
                    koordfeld(i).typ = "i"
                ElseIf (koordfeld(i).typ = "i") Then
                    koordfeld(i).typ = "a"
                End If
            End If
            koordfeld(i).koord.ax = ptUmriss(ptUmriss(i).yVorg).ePx
            koordfeld(i).koord.ay = ptUmriss(ptUmriss(i).yVorg).ePy
            koordfeld(i).koord.ex = ptUmriss(i).ePx
            koordfeld(i).koord.ey = ptUmriss(i).ePy
            If (Math.Abs(koordfeld(i).koord.ax - koordfeld(i).koord.ex) < 0.1) And (Math.Abs(koordfeld(i).koord.ay - koordfeld(i).koord.ey) < 0.1) Then Call ALLG_SetzeBit(koordfeld(i).kz, 1, 1)
            koordfeld(i).kurs = ptUmriss(i).sKurs

            ' aufnehmen der eventuellen Bögen
            If (ptUmriss(i).sTyp <> "l") Then
                iv = 0
                ibogen = BOG_zeigerholen(iv)
                BSbogen(ibogen).mpx = ptUmriss(i).eMpx
                BSbogen(ibogen).mpy = ptUmriss(i).eMpy
                BSbogen(ibogen).radius = ptUmriss(i).eRad
                koordfeld(i).ptr = ibogen
            End If
            If (ptUmriss(i).bLaengsSeite) Then
                ' Longitudinal sides move by half the inner width difference. Sides against
                ' another Sprosse move by minus half of that Sprosse's own difference.
                koordfeld(i).abzug = diffmass / 2
            ElseIf (Math.Abs(ptUmriss(i).iUrNr) > 5000) Then
                Dim iSprUr As Short = Math.Abs(ptUmriss(i).iUrNr) - 5000
                Dim pbInnenSpr As Boolean = False
                Dim diffmassspr As Single = SPR_UmrBerechnung_Diffmass(pbHolz, iSprUr, pbInnenSpr)
                koordfeld(i).abzug = -diffmassspr / 2
            Else
                koordfeld(i).abzug = 0
            End If
        Next i

        Call SCHB_PruefeIdentischeSeiten(anz, koordfeld)
        Call ALLG_koord(anz, koordfeld, False, False, False)
        Call ALLG_koordkorrektur(anz, koordfeld, 1, False, False, False)
        If xiFehlanz > 0 Then
            csFehlerzeile = ii
            Exit Sub
        End If

        'alle Punkte kopieren
        BSspr(piIdx).iPtrI = BSz.iSprUmr + 1
        BSspr(piIdx).iAnzI = 0
        For i = 1 To anz
            If Not CBool(Asc_C(koordfeld(i).kz) And 1) Then
                BSspr(piIdx).iAnzI = BSspr(piIdx).iAnzI + 1
                BSz.iSprUmr = BSz.iSprUmr + 1
                ReDim Preserve gtSprUmr(BSz.iSprUmr)
                Utility.Initialize(gtSprUmr)
                gtSprUmr(BSz.iSprUmr) = ptUmriss(i).Clone()
                gtSprUmr(BSz.iSprUmr).ePx = koordfeld(i).berech.ex
                gtSprUmr(BSz.iSprUmr).ePy = koordfeld(i).berech.ey

                If (koordfeld(i).typ <> "l") Then
                    If (koordfeld(i).typ = "a") Then
                        gtSprUmr(BSz.iSprUmr).eRad = gtSprUmr(BSz.iSprUmr).eRad + koordfeld(i).abzug
                    Else
                        gtSprUmr(BSz.iSprUmr).eRad = gtSprUmr(BSz.iSprUmr).eRad - koordfeld(i).abzug
                    End If

                End If
            End If
            If (koordfeld(i).ptr > 0) Then BSbogen(koordfeld(i).ptr).kz = "F"
        Next i
        Call SPR_Umrechnung_yVorg(BSspr(piIdx).iAnzI, BSspr(piIdx).iPtrI)
        csFehlerzeile = ii
    End Sub
    ''' <summary>
    ''' Vorsatz outline of Sprosse piIdx as the block iPtrV/iAnzV. The Sprosse's key is shortened
    ''' one level at a time until SPR_keineSeiteVorsatzsprosse accepts the field. That field's
    ''' BSvssprfeld entry supplies the system and the frame sides. Without such an entry iFeldV is
    ''' 0, and the offset and origin lookups return 0.
    ''' </summary>
    Public Sub SPR_UmrBerechnung_Vorsatz(ByRef pbHolz As Boolean, ByRef piIdx As Short, ByRef piAnz As Short, ByRef ptUmriss() As UmrissSeite)
        Dim ii As Integer
        Dim i, anz, j, iv, ibogen, iFeld, iNrUr, iFeldV, ifeldnr, irueckw As Short
        Dim altx, alty, neux, neuy As Single
        Dim pbRiegelAuen As Boolean
        Dim SaNr As String = String.Empty

        ii = csFehlerzeile
        csFehlerzeile = 6177046

        ' iFeld is the key length before the first null, or 5 without a null. Example: a
        ' three-level key first tests the full key, then nulls position 3 and tests the two-level
        ' key, and so on upward.
        iFeld = InStr(Microsoft.VisualBasic.Left(BSspr(piIdx).feldnr.ToString(), 5), StringTools.Chr(0)) - 1
        If iFeld = -1 Then iFeld = 5

        SaNr = BSspr(piIdx).feldnr.ToString()
        Do
            ifeldnr = SPR_indexfeldnummer(SaNr, (Asc_C(BSspr(piIdx).kz) And 32) <> 0, False)
            Mid$(SaNr, iFeld, 1) = StringTools.Chr(0)
            iFeld = iFeld - 1
        Loop Until (SPR_keineSeiteVorsatzsprosse(ifeldnr))

        iFeldV = 0
        For i = 1 To BSz.vssprueb
            If BSvssprfeld(i).feldnr = ifeldnr Then
                iFeldV = i
                Exit For
            End If
        Next i

        anz = piAnz
        Dim koordfeld(anz) As koordinatenfeld
        Utility.Initialize(koordfeld)

        For i = 1 To piAnz
            koordfeld(i).typ = ptUmriss(i).sTyp
            If ((ptUmriss(i).bLaengsSeite) And (i > 1)) Then
                If (koordfeld(i).typ = "a") Then
                    koordfeld(i).typ = "i"
                ElseIf (koordfeld(i).typ = "i") Then
                    koordfeld(i).typ = "a"
                End If
            End If
            koordfeld(i).koord.ax = ptUmriss(ptUmriss(i).yVorg).ePx
            koordfeld(i).koord.ay = ptUmriss(ptUmriss(i).yVorg).ePy
            koordfeld(i).koord.ex = ptUmriss(i).ePx
            koordfeld(i).koord.ey = ptUmriss(i).ePy
            If (Math.Abs(koordfeld(i).koord.ax - koordfeld(i).koord.ex) < 0.1) And (Math.Abs(koordfeld(i).koord.ay - koordfeld(i).koord.ey) < 0.1) Then Call ALLG_SetzeBit(koordfeld(i).kz, 1, 1)
            koordfeld(i).kurs = ptUmriss(i).sKurs

            ' aufnehmen der eventuellen Bögen
            If (ptUmriss(i).sTyp <> "l") Then
                iv = 0
                ibogen = BOG_zeigerholen(iv)
                BSbogen(ibogen).mpx = ptUmriss(i).eMpx
                BSbogen(ibogen).mpy = ptUmriss(i).eMpy
                BSbogen(ibogen).radius = ptUmriss(i).eRad
                koordfeld(i).ptr = ibogen
            End If

            If (ptUmriss(i).bLaengsSeite) Then
                'keine Mittelsprosse am Vorsatz  der Mittelprosse Feldabmass nehmen
                koordfeld(i).abzug = 0
            Else

                ' Longitudinal sides, sides without an origin and sides against another Vorsatz
                ' Sprosse (type 3) are not moved. Other Sprossen and field sides move by the
                ' Vorsatz width from SPR_UmrBerechnung_Vorsatz_Diffmass.
                iNrUr = Math.Abs(ptUmriss(i).iUrNr)
                If (iNrUr > 5000) Then
                    iNrUr = iNrUr - 5000
                    Select Case ALLG_SprossenTyp(iNrUr)
                        Case 3
                            koordfeld(i).abzug = 0
                        Case Else
                            koordfeld(i).abzug = SPR_UmrBerechnung_Vorsatz_Diffmass(pbHolz, iFeldV, i, koordfeld)
                    End Select
                ElseIf iNrUr = 0 Then
                    koordfeld(i).abzug = 0
                Else
                    koordfeld(i).abzug = SPR_UmrBerechnung_Vorsatz_Diffmass(pbHolz, iFeldV, i, koordfeld)
                End If
            End If
        Next i

        Call ALLG_koord(anz, koordfeld, False, False, False)
        Call ALLG_koordkorrektur(anz, koordfeld, 1, False, False, False)

        If xiFehlanz > 0 Then
            csFehlerzeile = ii
            Exit Sub
        End If
        'alle Punkte kopieren
        BSspr(piIdx).iPtrV = BSz.iSprUmr + 1
        BSspr(piIdx).iAnzV = 0
        For i = 1 To anz
            If Not CBool(Asc_C(koordfeld(i).kz) And 1) Then
                BSspr(piIdx).iAnzV = BSspr(piIdx).iAnzV + 1
                BSz.iSprUmr = BSz.iSprUmr + 1
                ReDim Preserve gtSprUmr(BSz.iSprUmr)
                Utility.Initialize(gtSprUmr)
                gtSprUmr(BSz.iSprUmr) = ptUmriss(i).Clone()
                gtSprUmr(BSz.iSprUmr).ePx = koordfeld(i).berech.ex
                gtSprUmr(BSz.iSprUmr).ePy = koordfeld(i).berech.ey
                ' Origins are rewritten to frame sides of the Vorsatz field. A field side gets the
                ' frame side nearest to its new corner point. A non-Vorsatz Sprosse gets the frame
                ' side nearest to the midpoint of its first seiteLiRe side. Type 3 origins keep
                ' the value copied with the side.
                iNrUr = Math.Abs(ptUmriss(i).iUrNr)
                Select Case iNrUr
                    Case 0
                        gtSprUmr(BSz.iSprUmr).iUrNr = 0
                    Case Is < 5000 ' berechnete Sprossenseite
                        gtSprUmr(BSz.iSprUmr).iUrNr = SPR_UmrBerechnung_Vorsatz_UrNr(iFeldV, ptUmriss(i).iUrNr, koordfeld(i).berech.ex, koordfeld(i).berech.ey)
                    Case Else
                        ifeldnr = iNrUr - 5000
                        If ALLG_SprossenTyp(ifeldnr) <> 3 Then
                            altx = (BSspr(ifeldnr).seiteLiRe(1).ax + BSspr(ifeldnr).seiteLiRe(1).ex) / 2
                            alty = (BSspr(ifeldnr).seiteLiRe(1).ay + BSspr(ifeldnr).seiteLiRe(1).ey) / 2
                            gtSprUmr(BSz.iSprUmr).iUrNr = SPR_UmrBerechnung_Vorsatz_UrNr(iFeldV, iNrUr, altx, alty)
                        End If
                End Select

                If (koordfeld(i).typ <> "l") Then
                    If (koordfeld(i).typ = "a") Then
                        gtSprUmr(BSz.iSprUmr).eRad = gtSprUmr(BSz.iSprUmr).eRad + koordfeld(i).abzug
                    Else
                        gtSprUmr(BSz.iSprUmr).eRad = gtSprUmr(BSz.iSprUmr).eRad - koordfeld(i).abzug
                    End If

                End If
            End If
            If (koordfeld(i).ptr > 0) Then BSbogen(koordfeld(i).ptr).kz = "F"
        Next i
        Call SPR_Umrechnung_yVorg(BSspr(piIdx).iAnzV, BSspr(piIdx).iPtrV)
        csFehlerzeile = ii
    End Sub
    ''' <summary>
    ''' Width by which a Vorsatz outline side is moved. Wood: the width of the Vorsatz system at the
    ''' position that ALLG_BestimmeLageHolz derives from the side's course and coordinates, less
    ''' eflg of the part when one is attached (aptr &gt; 0). Other materials: minus the system's
    ''' eMass when iStdPtr(3) is set. It is 0 when piIdxUeb is 0 or no system applies.
    ''' </summary>
    Public Function SPR_UmrBerechnung_Vorsatz_Diffmass(ByRef pbHolz As Boolean, ByRef piIdxUeb As Short, ByRef piIdx As Short, ByRef ptFeld() As koordinatenfeld) As Single
        Dim ii As Integer
        Dim ysystemnr, usystemnr As Short
        Dim ueDiffmass As Single

        ii = csFehlerzeile
        csFehlerzeile = 6177048
        SPR_UmrBerechnung_Vorsatz_Diffmass = 0
        If piIdxUeb = 0 Then
            csFehlerzeile = ii
            Exit Function
        End If

        If (pbHolz) Then
            ysystemnr = BSvssprfeld(piIdxUeb).sysptr
            If (ysystemnr > 0) Then
                usystemnr = ALLG_BestimmeLageHolz(ptFeld(piIdx).kurs.ToString(), ptFeld(piIdx).koord)
                If (SSHvssys(ysystemnr).qptr(usystemnr) > 0) Then
                    ueDiffmass = SSHvssys(ysystemnr).breite(usystemnr)

                    '   da im Teil enthalten:
                    If SSHsprrq(SSHvssys(ysystemnr).qptr(usystemnr)).aptr > 0 Then _
                        ueDiffmass = ueDiffmass - SSHsprra(SSHsprrq(SSHvssys(ysystemnr).qptr(usystemnr)).aptr).eflg
                End If
            End If
        Else
            ysystemnr = BSvssprfeld(piIdxUeb).sysptr
            If ysystemnr > 0 Then
                If SSKsprvar(ysystemnr).iStdPtr(3) > 0 Then
                    ueDiffmass = -SSKsprvar(ysystemnr).eMass
                End If
            End If
        End If

        SPR_UmrBerechnung_Vorsatz_Diffmass = ueDiffmass
        csFehlerzeile = ii

    End Function
    ''' <summary>
    ''' Returns the index of the BSvssprfeldseite side nearest to point (peX, peY) among the
    ''' candidate sides of Vorsatz field piIdxUeb, or 0. Candidates are every side for a Sprosse
    ''' origin (piUrNr above 5000), sides with the same typ and kurs for a straight field side, and
    ''' sides with the same typ for an arc field side. The distance is measured to the foot of the
    ''' perpendicular, on the line (Lot) or on the arc (LotBogen).
    ''' </summary>
    Public Function SPR_UmrBerechnung_Vorsatz_UrNr(ByRef piIdxUeb As Short, ByRef piUrNr As Short, ByRef peX As Single, ByRef peY As Single) As Short
        Dim ii As Integer
        Dim rej, ju, j2, j3, j5, inenn As Short, pbTesten As Boolean, deltax, deltay, eMin As Single, ec As New echtkoord
        Dim aisp(1) As Short, aisa(1) As Single
        Dim feldKezVgl As String = String.Empty
        Dim kursVgl As String = String.Empty

        ii = csFehlerzeile
        csFehlerzeile = 6177050

        SPR_UmrBerechnung_Vorsatz_UrNr = 0

        If piIdxUeb = 0 Then
            csFehlerzeile = ii
            Exit Function
        End If

        If (piUrNr < 5000) Then
            feldKezVgl = BS1felds(piUrNr).sTypiER.ToString()
            kursVgl = BS1felds(piUrNr).kurs.ToString()
        End If

        inenn = BSvssprfeld(piIdxUeb).fptr
        If inenn > 0 Then
            j2 = inenn
            ' bei Sprossenrahmen Verbund (oder Split) Beginn einmal verschieben
            If (Asc_C(BSvssprfeldseite(j2).kz) And 1) = 1 Then
                j2 = ALLG_NachfolgerSprRahmen(j2, 1, BSvssprfeldseite)
                inenn = j2
            End If

            Do
                j5 = ALLG_NachfolgerSprRahmen(j2, 1, BSvssprfeldseite)
                pbTesten = False
                If (piUrNr > 5000) Then
                    pbTesten = True
                    feldKezVgl = BSvssprfeldseite(j2).typ.ToString()
                ElseIf (feldKezVgl = "l") Then
                    If (BSvssprfeldseite(j2).typ.ToString() = feldKezVgl And BSvssprfeldseite(j2).kurs.ToString() = kursVgl) Then
                        pbTesten = True
                    End If
                ElseIf (BSvssprfeldseite(j2).typ.ToString() = feldKezVgl) Then
                    ' Laufende ist Innen- oder Zubehör
                    pbTesten = True
                End If
                If (pbTesten) Then
                    ec.ax = BSvssprfeldseite(j2).ix
                    ec.ay = BSvssprfeldseite(j2).iy
                    ec.ex = BSvssprfeldseite(j5).ix
                    ec.ey = BSvssprfeldseite(j5).iy
                    If feldKezVgl = "l" Then
                        Call Lot(ec.ax, ec.ay, ec.ex, ec.ey, peX, peY, deltay, deltax)
                    Else
                        Call LotBogen(feldKezVgl, ec.ax, ec.ay, ec.ex, ec.ey, BSbogen(BSvssprfeldseite(j2).ptr).mpx, BSbogen(BSvssprfeldseite(j2).ptr).mpy, BSbogen(BSvssprfeldseite(j2).ptr).radius, BSvssprfeldseite(j2).breite, peX, peY, deltay, deltax, False, 0, 0)
                    End If
                    rej = rej + 1
                    ReDim Preserve aisp(rej)
                    aisp(rej) = j2
                    ReDim Preserve aisa(rej)
                    aisa(rej) = AbstandAnachB(peX, peY, deltay, deltax)
                End If
                j2 = j5
            Loop Until j2 = inenn
            ' eMin starts at 1000000. The smallest distance wins, and the first side wins a tie;
            ' without candidates 0 is returned.
            eMin = 1000000
            For ju = 1 To rej
                If aisa(ju) < eMin Then
                    j3 = aisp(ju)
                    eMin = aisa(ju)
                End If
            Next ju

        End If
        SPR_UmrBerechnung_Vorsatz_UrNr = j3

        csFehlerzeile = ii
    End Function
    ''' <summary>
    ''' Writes the predecessor chain of a block of piAnz outline sides starting at piPtr, as
    ''' positions within the block. The first side points to the last and every other side to the
    ''' one before it. Example: piAnz 4 gives yVorg 4, 1, 2, 3.
    ''' </summary>
    Public Sub SPR_Umrechnung_yVorg(ByVal piAnz As Integer, ByVal piPtr As Integer)
        Dim ji As Integer
        Dim ii As Integer
        ii = csFehlerzeile
        csFehlerzeile = 6177052
        For ji = 1 To piAnz
            If ji = 1 Then
                gtSprUmr(piPtr + ji - 1).yVorg = piAnz
            Else
                gtSprUmr(piPtr + ji - 1).yVorg = ji - 1
            End If
        Next
        csFehlerzeile = ii
    End Sub
    ''' <summary>
    ''' True only for wood-aluminium constructions where one of the two variants is an SSHsprvar
    ''' system of typ "3". SPR_berechnung then reports code 36 for the entry instead of computing
    ''' it.
    ''' </summary>
    Public Function SPR_VorsatzsprosseBeiU(ByRef ptEingabe As SprossenEingabe) As Boolean
        Dim i As Short
        Dim ii As Integer
        ii = csFehlerzeile
        csFehlerzeile = 6177054

        SPR_VorsatzsprosseBeiU = False
        If (CSaftmerk.material.IsWoodAluminum) Then
            For i = 1 To 2
                If (ptEingabe.variante(i) > 0) Then
                    If (SSHsprvar(ptEingabe.variante(i)).typ = "3") Then
                        SPR_VorsatzsprosseBeiU = True
                        Exit For
                    End If
                End If
            Next i
        End If

        csFehlerzeile = ii
    End Function

    ' Sprossenfeldgrenzen bestimmen z.B. im Sprossenfeld 6 enthaltene Sprossen abgedeckt
    Public Sub SPR_SprfeldLicht(ByRef piSprFeldNr As Short)
        ' Computes the clear-span line tLicht of every side of Sprossen field piSprFeldNr. Each
        ' side is moved inward by its Einstand from Gll_EinstandImLichten, and adjacent moved
        ' sides are intersected by Verschiebungsschnitt. The intersection ends one side's tLicht
        ' and starts the next side's. Arc sides also get an offset arc in iPtrL, which
        ' SPR_B_Ausgangsfelder frees.
        Dim ii As Integer
        Dim brei As Single
        Dim buka, bukb As Single
        Dim sprmarkkurz As Single
        Dim pASeiten(3) As Single, pBSeiten(3) As Single
        Dim iNSprossen As Short
        Dim iVergAnz As Short
        Dim iVergBogen(2) As Short
        Dim koordSprossa, koordSprossb As echtkoord
        Dim feldKenn As String
        Dim bKennZ As Boolean
        Dim pbInnenA As Boolean
        Dim pbInnenB As Boolean
        Dim iSeiteA As Short
        Dim iSeiteB As Short

        'Diffmass ist das Aufmass am gesamten Feld, also doppelter Abstand
        ' alles nach links oder unten drehen, Sprossen werden bei oben und unten
        ' nach links gerechnet

        ii = csFehlerzeile
        csFehlerzeile = 6177056

        ' When BSz.sprfeld is 1, the span is laid horizontally across the arc, from ax + buka to
        ' ax + 2·radius − buka. Example: ax 0, radius 300 and buka 20 give 20 to 580.
        If BSz.sprfeld = 1 Then
            feldKenn = BSsprfeld(piSprFeldNr).uf.ToString()
            bKennZ = (Asc_C(BSsprfeld(piSprFeldNr).kz) And 4) = 4
            buka = Gll_EinstandImLichten(feldKenn, bKennZ, BSsprfeldseite(1).urseite, BSsprfeldseite(1).kurs.ToString(), False, "", 0, 0, 0, 0, 0)
            BSsprfeldseite(1).iPtrL = MBFL_neuerbogen(BSsprfeldseite(1).ptr, buka, "i")
            BSsprfeldseite(1).tLicht.ax = BSsprfeldseite(1).ax + buka
            BSsprfeldseite(1).tLicht.ay = BSsprfeldseite(1).ay
            BSsprfeldseite(1).tLicht.ex = BSsprfeldseite(1).ax + BSbogen(BSsprfeldseite(1).ptr).radius * 2 - buka
            BSsprfeldseite(1).tLicht.ey = BSsprfeldseite(1).ay
            csFehlerzeile = ii
            Exit Sub
        End If

        iNSprossen = BSsprfeld(piSprFeldNr).fptr 'Anfang wird gebraucht um Radius aufzunehmen

        'Umrechnen für Bögen der Seite, damit Seite wie Linie liegt
        koordSprossa = New echtkoord
        koordSprossb = New echtkoord

        iSeiteA = iNSprossen

        Do
            iSeiteB = BSsprfeldseite(iSeiteA).wptr
            koordSprossa.ax = BSsprfeldseite(iSeiteA).ax
            koordSprossa.ay = BSsprfeldseite(iSeiteA).ay
            koordSprossa.ex = BSsprfeldseite(iSeiteB).ax
            koordSprossa.ey = BSsprfeldseite(iSeiteB).ay

            feldKenn = BSsprfeld(piSprFeldNr).uf.ToString()
            pbInnenA = (Asc_C(BSsprfeld(piSprFeldNr).kz) And 4) = 4
            bKennZ = True
            ' buka is the Einstand of side A and bukb that of the following side B. Each uses its
            ' own side's start point and the start of the next side as end point.
            buka = Gll_EinstandImLichten(feldKenn, pbInnenA, BSsprfeldseite(iSeiteA).urseite, BSsprfeldseite(iSeiteA).kurs.ToString(), bKennZ, BSsprfeldseite(iSeiteA).typ.ToString(), koordSprossa.ax, koordSprossa.ay, koordSprossa.ex, koordSprossa.ey, BSsprfeldseite(iSeiteA).ptr)

            koordSprossb.ax = BSsprfeldseite(iSeiteB).ax
            koordSprossb.ay = BSsprfeldseite(iSeiteB).ay
            koordSprossb.ex = BSsprfeldseite(BSsprfeldseite(iSeiteB).wptr).ax
            koordSprossb.ey = BSsprfeldseite(BSsprfeldseite(iSeiteB).wptr).ay

            pbInnenB = (Asc_C(BSsprfeld(piSprFeldNr).kz) And 4) = 4
            bukb = Gll_EinstandImLichten(BSsprfeld(piSprFeldNr).uf.ToString(), pbInnenB, BSsprfeldseite(iSeiteB).urseite, BSsprfeldseite(iSeiteB).kurs.ToString(), True, BSsprfeldseite(iSeiteB).typ.ToString(), koordSprossb.ax, koordSprossb.ay, koordSprossb.ex, koordSprossb.ey, BSsprfeldseite(iSeiteB).ptr)

            sprmarkkurz = bukb
            brei = Verschiebungsschnitt(" ", BSsprfeldseite(iSeiteA).typ, BSsprfeldseite(iSeiteA).kurs, koordSprossa, BSsprfeldseite(iSeiteA).ptr, buka, BSsprfeldseite(iSeiteB).typ, BSsprfeldseite(iSeiteB).kurs, koordSprossb, BSsprfeldseite(iSeiteB).ptr, sprmarkkurz, 0, pASeiten, pBSeiten, iVergAnz, iVergBogen)

            ' Intersection coordinates are rounded to three decimals. A result other than 1 ends
            ' the routine and leaves the later sides without a tLicht corner.
            pASeiten(1) = ALLG_Runden(pASeiten(1), 3)
            pBSeiten(1) = ALLG_Runden(pBSeiten(1), 3)
            If brei = 1 Then
                BSsprfeldseite(iSeiteA).tLicht.ex = pASeiten(1)
                BSsprfeldseite(iSeiteA).tLicht.ey = pBSeiten(1)
                BSsprfeldseite(iSeiteB).tLicht.ax = pASeiten(1)
                BSsprfeldseite(iSeiteB).tLicht.ay = pBSeiten(1)
            Else 'logische Fehler
                csFehlerzeile = ii
                Exit Sub
            End If
            If Not BSsprfeldseite(iSeiteA).typ = "l" Then
                BSsprfeldseite(iSeiteA).iPtrL = MBFL_neuerbogen(BSsprfeldseite(iSeiteA).ptr, buka, BSsprfeldseite(iSeiteA).typ)
            End If
            iSeiteA = iSeiteB
        Loop Until iSeiteA = iNSprossen

        iNSprossen = BSsprfeld(piSprFeldNr).fptr 'Anfang wird gebraucht um Radius aufzunehmen
        iSeiteA = iNSprossen

        Do
            iSeiteB = BSsprfeldseite(iSeiteA).wptr
            koordSprossa.ax = BSsprfeldseite(iSeiteA).ax
            koordSprossa.ay = BSsprfeldseite(iSeiteA).ay
            koordSprossa.ex = BSsprfeldseite(iSeiteB).ax
            koordSprossa.ey = BSsprfeldseite(iSeiteB).ay

            ' Second pass: the first side whose clear span runs against the side's own direction
            ' gets kz bit 1, and the check stops there.
            If Richtungumgekehrt(koordSprossa, BSsprfeldseite(iSeiteA).tLicht, 1) Then
                Call ALLG_SetzeBit(BSsprfeldseite(iSeiteA).kz, 1, 1)
                csFehlerzeile = ii
                Exit Sub
            End If
            iSeiteA = iSeiteB
        Loop Until iSeiteA = iNSprossen

        csFehlerzeile = ii
    End Sub

    ''' <summary>
    ''' Builds gtBezSprGll, the largest Einstand values per user entry, Lage and row of Sprossen.
    ''' Only entries of typeingabe 70 (Lage 1), 72 (Lage 2) and 500 (both) with a variant of system
    ''' typ "1" take part. Their Sprossen of that Lage are collected and numbered by row in
    ''' SPR_BezugSprGll_SucheSprossen, and each new row number starts a record.
    ''' </summary>
    Public Sub SPR_BezugSprGll()
        Dim ii As Integer
        Dim iPtrBen As Short
        Dim i, ilage, iSpr As Short
        Dim istegrb As Single
        Dim ends As Short
        Dim iStegVgl As Short
        Dim aidxSpr(1) As Short, aLfdNr(1) As Short, hVerg As Short, iAnzSpr As Short
        Dim pbHolz As Boolean
        Dim iLagen(2) As Short
        Dim sStegVgl(2, 2) As String

        ii = csFehlerzeile
        csFehlerzeile = 6177058

        Utility.Initialize(sStegVgl, String.Empty)

        BSz.iBezSprGll = 0
        ReDim gtBezSprGll(1)
        Utility.Initialize(gtBezSprGll)

        'Suchschlüssel aufbauen
        sStegVgl(1, 1) = "5"
        ' Courses checked per Lage: Lage 1 uses "5" and "1", Lage 2 uses "3" and "7". The first of
        ' each pair fills eLuRo(0) and the second fills eLuRo(1).
        sStegVgl(1, 2) = "1"
        sStegVgl(2, 1) = "3"
        sStegVgl(2, 2) = "7"

        ' Suche erste Sprosse mit Variante bei 500 linker, bei 600 ff je nach Variante
        iPtrBen = 0
        For i = 1 To BSz.sprben
            If BSsprbenutzer(i).zptr = -1 Then
                iPtrBen = i
                Exit For
            End If
        Next i

        If iPtrBen > 0 Then
            i = iPtrBen
            Do
                Select Case BSsprbenutzer(i).daten.typeingabe
                    Case 70
                        ends = 1
                        iLagen(1) = 1
                    Case 72
                        ends = 1
                        iLagen(1) = 2
                    Case 500
                        ends = 2
                        iLagen(1) = 1
                        iLagen(2) = 2
                    Case Else
                        ends = 0
                End Select

                ' ends is the number of Lagen checked for this entry: 1 for types 70 and 72, 2 for
                ' combinations, and 0 for anything else.
                For ilage = 1 To ends
                    'Bezug nur bei Haupsystem
                    If BSsprbenutzer(i).daten.variante(ilage) > 0 Then
                        pbHolz = False
                        If CSaftmerk.material.IsWoodOrWoodAluminum Then
                            If SSHsprvar(BSsprbenutzer(i).daten.variante(ilage)).typ = "1" Then
                                pbHolz = True
                            End If
                        Else
                            If SSKsprvar(BSsprbenutzer(i).daten.variante(ilage)).sTyp = "1" Then
                                pbHolz = True
                            End If
                        End If

                        If pbHolz Then
                            iAnzSpr = 0
                            ReDim aidxSpr(1)
                            ReDim aLfdNr(1)
                            Call SPR_BezugSprGll_SucheSprossen(i, iLagen(ilage), iAnzSpr, aidxSpr, aLfdNr)
                            hVerg = 0
                            'Sprossenstoss bestimmt durch genau einen Parameter, dass darauf alles passt je Lage
                            For iSpr = 1 To iAnzSpr
                                ' Records are created only when the row number changes, which
                                ' relies on the sorted order from SPR_BezugSprGll_SucheSprossen.
                                ' Example: x values 100, 100.5 and 300 give rows 1, 1, 2, hence
                                ' two records. The first record keeps the larger Einstand values
                                ' of the first two Sprossen.
                                If aLfdNr(iSpr) <> hVerg Then
                                    BSz.iBezSprGll += 1
                                    ReDim Preserve gtBezSprGll(BSz.iBezSprGll)
                                    Utility.Initialize(gtBezSprGll)

                                    gtBezSprGll(BSz.iBezSprGll).iPtrBen = i
                                    gtBezSprGll(BSz.iBezSprGll).iLage = iLagen(ilage)
                                    gtBezSprGll(BSz.iBezSprGll).iLfdNr = aLfdNr(iSpr)
                                    'Hauptsystem jetzt berücksichtigt
                                    hVerg = aLfdNr(iSpr)
                                End If
                                'jetzt müssen eILu und eIRo 2 Werte bekommen

                                For iStegVgl = 1 To 2
                                    ' The Sprosse is passed as 5000 + its BSspr index. A value
                                    ' replaces the stored one only when it is larger, so the
                                    ' record keeps the row's maximum.
                                    istegrb = Gll_EinstandImLichten(BSsprbenutzer(i).feld.ToString(), (Asc_C(BSsprbenutzer(i).daten.kz) And 128) = 128, 5000 + aidxSpr(iSpr), sStegVgl(iLagen(ilage), iStegVgl), False, "", 0, 0, 0, 0, 0)
                                    If istegrb > gtBezSprGll(BSz.iBezSprGll).eLuRo(iStegVgl - 1) Then gtBezSprGll(BSz.iBezSprGll).eLuRo(iStegVgl - 1) = istegrb
                                Next iStegVgl

                            Next iSpr
                        End If
                    End If
                Next ilage
                i = BSsprbenutzer(i).wptr
            Loop While i <> -1
        End If
        csFehlerzeile = ii
    End Sub

    ''' <summary>
    ''' Collects into piIdxSpr the live Sprossen of user entry piPtrBen whose kurs is "1" (Lage 1)
    ''' or "3" (any other Lage). It sorts them by the x (Lage 1) or y coordinate of their first
    ''' seiteLiRe start point and numbers them in piLfdNr. piAnz is added to, so the caller resets
    ''' it to 0.
    ''' </summary>
    Public Sub SPR_BezugSprGll_SucheSprossen(ByRef piPtrBen As Short, ByRef piLage As Short, ByRef piAnz As Short, ByRef piIdxSpr() As Short, ByRef piLfdNr() As Short)
        Dim ii As Integer
        Dim sSucheNach As String = String.Empty
        Dim iSpr, iSpr2 As Short
        ii = csFehlerzeile
        csFehlerzeile = 6177060

        If piLage = 1 Then
            sSucheNach = "1"
        Else
            sSucheNach = "3"
        End If

        For iSpr = 1 To BSz.sprosse
            If BSspr(iSpr).kz <> "F" Then
                If (SPR_IndexBenutzerAusBSspr(iSpr) = piPtrBen) Then
                    If BSspr(iSpr).kurs = sSucheNach Then
                        piAnz += 1
                        ReDim Preserve piIdxSpr(piAnz)
                        piIdxSpr(piAnz) = iSpr
                    End If
                End If
            End If
        Next iSpr
        ' Sprossen sortieren, schrittweise bei 0 beginnend bis alle fertig
        If piLage = 1 Then
            ' Exchange sort on the index list; the Sprosse records themselves are not moved.
            For iSpr = 1 To piAnz - 1
                For iSpr2 = iSpr + 1 To piAnz
                    If BSspr(piIdxSpr(iSpr)).seiteLiRe(1).ax > BSspr(piIdxSpr(iSpr2)).seiteLiRe(1).ax Then
                        Call Swap(piIdxSpr(iSpr), piIdxSpr(iSpr2))
                    End If
                Next
            Next
        Else
            For iSpr = 1 To piAnz - 1
                For iSpr2 = iSpr + 1 To piAnz
                    If BSspr(piIdxSpr(iSpr)).seiteLiRe(1).ay > BSspr(piIdxSpr(iSpr2)).seiteLiRe(1).ay Then
                        Call Swap(piIdxSpr(iSpr), piIdxSpr(iSpr2))
                    End If
                Next
            Next
        End If

        If piAnz > 0 Then
            ReDim piLfdNr(piAnz)
            piLfdNr(1) = 1

            ' Neighbours less than 1 apart in the sorted coordinate share a row number; any larger
            ' gap starts the next number. The first Sprosse is always row 1.
            For iSpr = 2 To piAnz
                If piLage = 1 Then
                    If Math.Abs(BSspr(piIdxSpr(iSpr)).seiteLiRe(1).ax - BSspr(piIdxSpr(iSpr - 1)).seiteLiRe(1).ax) < 1 Then
                        piLfdNr(iSpr) = piLfdNr(iSpr - 1)
                    Else
                        piLfdNr(iSpr) = piLfdNr(iSpr - 1) + 1
                    End If
                Else
                    If Math.Abs(BSspr(piIdxSpr(iSpr)).seiteLiRe(1).ay - BSspr(piIdxSpr(iSpr - 1)).seiteLiRe(1).ay) < 1 Then
                        piLfdNr(iSpr) = piLfdNr(iSpr - 1)
                    Else
                        piLfdNr(iSpr) = piLfdNr(iSpr - 1) + 1
                    End If
                End If
            Next
        End If

        csFehlerzeile = ii

    End Sub

    ''' <summary>
    ''' Returns the Einstand pair of the first gtBezSprGll record matching the user entry, Lage and
    ''' row number. Both values are 0 when no record matches.
    ''' </summary>
    Public Sub SPR_BezugSprGll_HoleEinstand(ByRef piPtrBen As Short, ByRef piLage As Short, ByRef piLfdNr As Short, ByRef peLU As Single, ByRef peRO As Single)
        Dim ii As Integer
        Dim i As Short
        ii = csFehlerzeile
        csFehlerzeile = 6177062
        peLU = 0
        peRO = 0

        For i = 1 To BSz.iBezSprGll
            ' nur dann
            If gtBezSprGll(i).iPtrBen = piPtrBen And gtBezSprGll(i).iLage = piLage And gtBezSprGll(i).iLfdNr = piLfdNr Then
                peLU = gtBezSprGll(i).eLuRo(0)
                peRO = gtBezSprGll(i).eLuRo(1)
                Exit For
            End If
        Next

        csFehlerzeile = ii

    End Sub

    ''' <summary>
    ''' True as soon as one user entry has a variant of system typ "1": both variants are checked
    ''' for typeingabe 500, only the first otherwise. The typ is read from SSHsprvar when pbHolz is
    ''' set, else from SSKsprvar. An empty list gives False.
    ''' </summary>
    Public Function SPR_GlasteilendeSprossenDa(ByRef pbHolz As Boolean) As Boolean
        Dim ii As Integer
        Dim ends As Short
        Dim ilage As Short
        Dim i, iPtrBen As Short

        ii = csFehlerzeile
        csFehlerzeile = 6177060

        SPR_GlasteilendeSprossenDa = False


        ' Suche erste Sprosse mit Variante bei 500 linker, bei 600 ff je nach Variante
        iPtrBen = 0
        For i = 1 To BSz.sprben
            If BSsprbenutzer(i).zptr = -1 Then
                iPtrBen = i
                Exit For
            End If
        Next i

        If iPtrBen > 0 Then
            i = iPtrBen
            Do
                Select Case BSsprbenutzer(i).daten.typeingabe
                    Case 500
                        ends = 2
                    Case Else
                        ends = 1
                End Select

                For ilage = 1 To ends
                    'für Kennung nur bei Haupsystem prüfen
                    If BSsprbenutzer(i).daten.variante(ilage) > 0 Then

                        If pbHolz Then
                            If SSHsprvar(BSsprbenutzer(i).daten.variante(ilage)).typ <> "1" Then GoTo WeiterDurchlauf
                            SPR_GlasteilendeSprossenDa = True
                            GoTo Exit_SPR_GlasteilendeSprossenDa
                        Else
                            If SSKsprvar(BSsprbenutzer(i).daten.variante(ilage)).sTyp = "1" Then
                                SPR_GlasteilendeSprossenDa = True
                                GoTo Exit_SPR_GlasteilendeSprossenDa
                            End If
                        End If
                    End If
WeiterDurchlauf:
                Next ilage

                i = BSsprbenutzer(i).wptr
            Loop While i <> -1
        End If
Exit_SPR_GlasteilendeSprossenDa:
        csFehlerzeile = ii
    End Function

    ''' <summary>
    ''' For variants of system typ "6" (both for typeingabe 500, the first otherwise), the width is
    ''' replaced by the eBreite of a gtSysSpr entry. That entry is found through the user entry's
    ''' system key when one is set, or through the variant's wiener index otherwise. An index of 0
    ''' or less leaves the width unchanged. piIdx is the BSsprbenutzer entry holding the keys.
    ''' </summary>
    Public Sub Spr_berechnung_PruefeTyp6(ByVal piIdx As Short, ByRef ptEingabe As SprossenEingabe)
        Dim ii As Integer
        Dim i, ds, k As Short
        Dim pi As String = String.Empty

        ii = csFehlerzeile
        csFehlerzeile = 6177062

        If ptEingabe.typeingabe = 500 Then
            ds = 2
        Else
            ds = 1
        End If

        For i = 1 To ds
            If CSaftmerk.material.IsWoodOrWoodAluminum Then
                pi = CStr(SSHsprvar(ptEingabe.variante(i)).typ)
                k = SSHspr456(SSHsprvar(ptEingabe.variante(i)).ptr).wiener
            Else
                pi = CStr(SSKsprvar(ptEingabe.variante(i)).sTyp)
                k = SSKsprvar(ptEingabe.variante(i)).iWiener
            End If
            If pi = "6" Then
                If Trim(BSsprbenutzer(piIdx).tWiener(i).sSystemKey) <> "" Then
                    k = FLLG_ServiceGlasGetSystemSprosse(BSsprbenutzer(piIdx).tWiener(i).sSystemKey)
                    If k > 0 Then
                        ptEingabe.breite(i) = gtSysSpr(k).eBreite
                    End If
                Else
                    ' Breite des Sprossensystems unterscheidet sich zur Eingabeseite
                    ' Eingabeseite als Mass benutzen nicht Mitte Glasleiste bei liegender Sprossenaufteilung
                    ' Deshalb... Schiebeglas systemseitig erstmal nur eines
                    If k > 0 Then
                        ptEingabe.breite(i) = gtSysSpr(k).eBreite
                    End If
                End If
            End If
        Next i

        csFehlerzeile = ii

    End Sub

    ''' <summary>
    ''' Removes from BSvstprof the rows with iWas 7 whose seven-value id equals that of a live
    ''' Sprosse whose user entry has bDeleteVstAufbau set. Only the first matching row per Sprosse
    ''' is marked. The remaining rows move up in their old order, and every bDeleteVstAufbau flag is
    ''' cleared afterwards.
    ''' </summary>
    Public Sub SPR_AufbauNrLoeschen()
        Dim ii As Integer

        ' Sprossen nach relevanten Aufbauten oder dem vollständigen Löschen check
        Dim iStmp(6) As Short
        Dim lDel(), iAktAufbau As Short
        Dim iAktVstProz, iAnzBeiHaupSp As Short
        Dim ibesty As Short

        Dim ki As Integer
        Dim iAktAufbauProfil As Short


        ii = csFehlerzeile
        csFehlerzeile = 6177064

        ReDim lDel(BSz.iVstProf)

        For iAktAufbau = 1 To BSz.sprosse
            If BSspr(iAktAufbau).kz <> "F" Then
                If BSsprbenutzer(BSspr(iAktAufbau).ptrben).bDeleteVstAufbau Then
                    Call ALLG_SprossenId(iAktAufbau, iStmp, True)
                    ' passende Vorstoszeilen selektieren,
                    For iAktVstProz = 1 To BSz.iVstProf
                        If (BSvstprof(iAktVstProz).iWas = 7) Then
                            iAktAufbauProfil = iAktVstProz
                            For ki = 0 To 6
                                If BSvstprof(iAktVstProz).iId(ki) <> iStmp(ki) Then
                                    iAktAufbauProfil = 0
                                    Exit For
                                End If
                            Next ki
                            If iAktAufbauProfil > 0 Then
                                lDel(iAktAufbauProfil) = 1
                                Exit For
                            End If
                        End If
                    Next iAktVstProz
                End If
            End If
        Next iAktAufbau

        ' Example: five rows with rows 2 and 4 marked keep rows 1, 3 and 5 as 1, 2 and 3, and
        ' iVstProf becomes 3.
        iAnzBeiHaupSp = 0
        For iAktVstProz = 1 To BSz.iVstProf
            If (lDel(iAktVstProz) = 0) Then
                iAnzBeiHaupSp = iAnzBeiHaupSp + 1
                BSvstprof(iAnzBeiHaupSp) = BSvstprof(iAktVstProz).Clone()
            End If
        Next iAktVstProz
        BSz.iVstProf = iAnzBeiHaupSp

        For ibesty = 1 To BSz.sprben
            BSsprbenutzer(ibesty).bDeleteVstAufbau = False
        Next ibesty

        csFehlerzeile = ii
    End Sub

End Module
