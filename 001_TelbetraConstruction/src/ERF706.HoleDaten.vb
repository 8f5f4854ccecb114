' Reads and maintains the filling data of the window rows: glass weight per square metre,
' thickness, Ug and Psi values, sketch names and descriptive texts, plus the slot lists for
' generator objects, generator fields, door-fill items and image buffers. Most readers branch on
' the low four bits of the fill code of a BSfuellDaten entry, where 1 is a normal item, 2 a glass
' product in gtGlasProdukt, 8 a door filling held in BSfuellitem, and anything else a
' standard-text product. Door-fill items sit in one flat list, split into blocks by records with
' iId 1 that carry the ebene/rang text; items are appended at the end and whole blocks are removed
' by compaction. Each routine saves csFehlerzeile, sets its own constant and restores the saved
' value on every normal exit, so nested calls leave the caller's value intact.
Imports Telbetra.Construction.Text
Imports Telbetra.Construction.Types

Public Module erf706

    ''' <summary>
    ''' Returns True only when the glass data of the row matches product piPtr: the four header
    ''' fields must be equal, and each group whose change bit is set in either change mask must also
    ''' match field by field. A group whose bit is clear in both masks is not compared.
    ''' </summary>
    Public Function FLLG_GlasProdukt_GleichMitGrunddaten(
            ByVal piIdx As Short,
            ByVal piPtr As Short) As Boolean

        ' ------------------------------------------------------------
        ' Prüfe, ob die Produktdaten die gleichen sind, wie die
        ' Grunddaten
        '
        ' Eingabe:
        '   piIdx           Index in BSzeile
        '   piPtr           Pointer in gtGlasProdukt()
        '
        ' Rückgabe:
        '   TRUE/FALSE
        ' ------------------------------------------------------------

        Const C_AKT_GWS As Integer = 6186062

        Dim iPtr As Short
        Dim i As Short
        Dim AltFehler As Integer

        ' The caller's csFehlerzeile is saved here and restored at LG_Ende, so it is reset even
        ' when a mismatch jumps there.
        AltFehler = csFehlerzeile
        csFehlerzeile = C_AKT_GWS

        ' The result starts as False, and every mismatch path leaves it that way.
        FLLG_GlasProdukt_GleichMitGrunddaten = False

        ' Row 0 holds the base data. When the flag of the previous row is set, the row takes its
        ' data from row 0. Example: piIdx = 3 with bGlasNehmeDatenFlg(2) = True compares row 0;
        ' with that flag False it compares row 3; piIdx = 0 always compares row 0.
        If piIdx > 0 Then
            If CSaftmerk.bGlasNehmeDatenFlg(piIdx - 1) = True Then
                iPtr = 0
            Else
                iPtr = piIdx
            End If
        Else
            iPtr = piIdx
        End If

        ' The nested Ifs require the feature mask, the out-of-date flag and both permission fields
        ' to be equal. If any of them differs, control falls straight to LG_Ende with False.
        If CSaftmerk.iGlasMerkmale(iPtr) = gtGlasProdukt(piPtr).iMerkmale Then
            If CSaftmerk.bGlasTWOutOfDate(iPtr) = gtGlasProdukt(piPtr).bTechWerteOutOfDate Then
                If CSaftmerk.sGlasPermittedAt(iPtr) = gtGlasProdukt(piPtr).sPermittedAt Then
                    If CSaftmerk.sGlasPermittedBy(iPtr) = gtGlasProdukt(piPtr).sPermittedBy Then

                        ' Glasgruppe
                        '   1. Dichataufbau
                        '   2. Metallmontage
                        '
                        If (CSaftmerk.iGlasProduktChange(iPtr) And 1) > 0 _
                        OrElse (gtGlasProdukt(piPtr).iChByte And 1) > 0 Then
                            ' Bit 1 of either mask triggers this group. Thickness, rotation and
                            ' short name of all four glass layers must agree, and the first
                            ' difference jumps to LG_Ende.
                            For i = 0 To 3
                                If CSaftmerk.tGlas(iPtr, i).eDicke <> gtGlasProdukt(piPtr).tGlas(i).eDicke _
                                OrElse CSaftmerk.tGlas(iPtr, i).bGedreht <> gtGlasProdukt(piPtr).tGlas(i).bGedreht _
                                OrElse CSaftmerk.tGlas(iPtr, i).sKbez <> gtGlasProdukt(piPtr).tGlas(i).sKbez Then GoTo LG_Ende
                            Next

                            ' The three gap entries are compared by thickness and gas text.
                            For i = 0 To 2
                                If CSaftmerk.tSZR(iPtr, i).eDicke <> gtGlasProdukt(piPtr).tSZR(i).eDicke _
                                OrElse CSaftmerk.tSZR(iPtr, i).sGas <> gtGlasProdukt(piPtr).tSZR(i).sGas Then GoTo LG_Ende
                            Next

                            ' All listed technical values are compared with plain inequality. Any
                            ' one difference ends the comparison with False.
                            If CSaftmerk.tTW(iPtr).dG <> gtGlasProdukt(piPtr).tTW.dG _
                            OrElse CSaftmerk.tTW(iPtr).dRA <> gtGlasProdukt(piPtr).tTW.dRA _
                            OrElse CSaftmerk.tTW(iPtr).dSC <> gtGlasProdukt(piPtr).tTW.dSC _
                            OrElse CSaftmerk.tTW(iPtr).dTL <> gtGlasProdukt(piPtr).tTW.dTL _
                            OrElse CSaftmerk.tTW(iPtr).dRL <> gtGlasProdukt(piPtr).tTW.dRL _
                            OrElse CSaftmerk.tTW(iPtr).dUG <> gtGlasProdukt(piPtr).tTW.dUG _
                            OrElse CSaftmerk.tTW(iPtr).dRW <> gtGlasProdukt(piPtr).tTW.dRW _
                            OrElse CSaftmerk.tTW(iPtr).iWS <> gtGlasProdukt(piPtr).tTW.iWS Then GoTo LG_Ende
                        End If

                        ' Glasgruppe
                        '   3. Verarbeitung
                        '
                        If (CSaftmerk.iGlasProduktChange(iPtr) And 2) > 0 _
                        OrElse (gtGlasProdukt(piPtr).iChByte And 2) > 0 Then
                            ' Bit 2 of either mask triggers the processing check. The empty Then
                            ' branch means a difference leaves the result False, and only full
                            ' agreement sets True. Example: iGlasProduktChange = 2 and iChByte = 0
                            ' skip the glass group and decide here.
                            If CSaftmerk.tRV(iPtr).bDruckAusgleich <> gtGlasProdukt(piPtr).tRV.bDruckAusgleich _
                            OrElse CSaftmerk.tRV(iPtr).sAbstFarbe <> gtGlasProdukt(piPtr).tRV.sAbstFarbe _
                            OrElse CSaftmerk.tRV(iPtr).sAbstHalter <> gtGlasProdukt(piPtr).tRV.sAbstHalter _
                            OrElse CSaftmerk.tRV(iPtr).sDichtArt <> gtGlasProdukt(piPtr).tRV.sDichtArt _
                            OrElse CSaftmerk.tRV(iPtr).sSekDicht <> gtGlasProdukt(piPtr).tRV.sSekDicht Then
                            Else
                                FLLG_GlasProdukt_GleichMitGrunddaten = True
                            End If
                        Else
                            ' With bit 2 clear in both masks, the processing fields are not
                            ' compared, so passing the earlier checks is enough for True.
                            FLLG_GlasProdukt_GleichMitGrunddaten = True
                        End If

                    End If ' permited by
                End If ' permited at
            End If ' Daten OUT OF DATE
        End If ' Merkmale

' Every GoTo on a mismatch lands here, so the saved csFehlerzeile is restored on all paths.
LG_Ende:

        csFehlerzeile = AltFehler

    End Function

    ''' <summary>
    ''' Picks a sketch name by fallback order. The entered sketch fields of the fill entry take
    ''' precedence over the sketches stored in the glass product. The max search starts from
    ''' sSkizze, the min search starts from sSkizze2, and each falls back through the other sources.
    ''' </summary>
    Public Function FLLG_HoleGlasSkizze(
            ByVal piWas As Short,
            ByVal piFuPtr As Short) As String

        ' ------------------------------------------------------------
        ' Hole ersten verfuegbaren Skizzennamen
        '
        ' Eingabe:
        '   piWas           1 = Max. Skizzennamen
        '                   2 = Min. Skizzennamen
        '   piFuPtr         Zähler in BSfuellDaten()
        '
        ' Rückgabe:
        '   Skizzennamen
        ' ------------------------------------------------------------

        Const C_AKT_GWS As Integer = 6186063

        Dim AltFehler As Integer
        Dim sSkizze As String
        Dim sSkGlas As String
        Dim sSkGlas2 As String
        Dim sMerk As String

        AltFehler = csFehlerzeile
        csFehlerzeile = C_AKT_GWS

        sSkizze = String.Empty
        sSkGlas = String.Empty
        sSkGlas2 = String.Empty
        sMerk = String.Empty

        ' Product sketches are looked up only for glass products (kind 2). For every other kind
        ' both stay empty and drop out of the fallback chain.
        If (Asc_C(BSfuellDaten(piFuPtr).sFuellkz) And 15) = 2 Then
            sSkGlas = FLLG_HoleGlasProduktSkizze(1, BSfuellDaten(piFuPtr).iPtrGPakt)
            sSkGlas2 = FLLG_HoleGlasProduktSkizze(2, BSfuellDaten(piFuPtr).iPtrGPakt)
        End If

        ' Only 1 selects the max search; any other value of piWas runs the min search.
        If piWas = 1 Then

            ' Maximalen Skizzennamen finden

            If Trim$(BSfuellDaten(piFuPtr).tFuEin.sSkizze.Value) <> "" Then
                sMerk = Trim$(BSfuellDaten(piFuPtr).tFuEin.sSkizze.Value)
            Else
                If sSkGlas <> "" Then
                    sMerk = sSkGlas
                Else
                    If Trim$(BSfuellDaten(piFuPtr).tFuEin.sSkizze2.Value) <> "" Then
                        sMerk = Trim$(BSfuellDaten(piFuPtr).tFuEin.sSkizze2.Value)
                    Else
                        If sSkGlas2 <> "" Then
                            sMerk = sSkGlas2
                        End If
                    End If
                End If
            End If
        Else

            ' Minimalen Skizzennamen finden

            If Trim$(BSfuellDaten(piFuPtr).tFuEin.sSkizze2.Value) <> "" Then
                sMerk = Trim$(BSfuellDaten(piFuPtr).tFuEin.sSkizze2.Value)
            Else
                If sSkGlas2 <> "" Then
                    sMerk = sSkGlas2
                Else
                    If Trim$(BSfuellDaten(piFuPtr).tFuEin.sSkizze.Value) <> "" Then
                        sMerk = Trim$(BSfuellDaten(piFuPtr).tFuEin.sSkizze.Value)
                    Else
                        If sSkGlas <> "" Then
                            sMerk = sSkGlas
                        End If
                    End If
                End If
            End If
        End If

        sSkizze = sMerk

        FLLG_HoleGlasSkizze = sSkizze

LG_Ende:

        csFehlerzeile = AltFehler

    End Function


    ''' <summary>
    ''' Scans the four glass layers of product piPtr for a non-empty sketch, front to back for piWas
    ''' = 1 and back to front otherwise. Example: layer 0 empty, layer 1 = "A", layer 3 = "B"
    ''' returns "A" for max and "B" for min. An empty string is returned when all four are empty.
    ''' </summary>
    Public Function FLLG_HoleGlasProduktSkizze(
            ByVal piWas As Short,
            ByVal piPtr As Short) As String

        ' ------------------------------------------------------------
        ' Hole erste verfuegbare Skizzennummer aus Glasdaten
        '
        ' Eingabe:
        '   piWas           1 = Max. Skizzennamen
        '                   2 = Min. Skizzennamen
        '   piPtr           Zähler in gtGlasProdukt()
        '
        ' Rückgabe:
        '   Skizzennamen
        ' ------------------------------------------------------------

        Const C_AKT_GWS As Integer = 6186064

        Dim AltFehler As Integer
        Dim i As Short

        AltFehler = csFehlerzeile
        csFehlerzeile = C_AKT_GWS

        FLLG_HoleGlasProduktSkizze = ""

        ' The result is preset to an empty string, so a product without any sketch yields "".
        If piWas = 1 Then

            ' Max. Skizze

            For i = 0 To 3
                If gtGlasProdukt(piPtr).tGlas(i).sSkizze <> "" Then
                    FLLG_HoleGlasProduktSkizze = gtGlasProdukt(piPtr).tGlas(i).sSkizze
                    Exit For
                End If
            Next
        Else

            ' Min. Skizze

            For i = 3 To 0 Step -1
                If gtGlasProdukt(piPtr).tGlas(i).sSkizze <> "" Then
                    FLLG_HoleGlasProduktSkizze = gtGlasProdukt(piPtr).tGlas(i).sSkizze
                    Exit For
                End If
            Next
        End If

LG_Ende:

        csFehlerzeile = AltFehler

    End Function


    ''' <summary>
    ''' Unlike FLLG_HoleGlasSkizze, this checks only the entered field that matches piWas, and then
    ''' only the product sketch of the same direction. It never crosses over to the other field.
    ''' Example: piWas = 1 with sSkizze blank and sSkizze2 filled still returns the product's max
    ''' sketch or "".
    ''' </summary>
    Public Function FLLG_HoleGlasSkizzeText(
            ByVal piWas As Short,
            ByVal piFuPtr As Short) As String

        ' ------------------------------------------------------------
        ' Hole erste verfuegbare Skizzennummer
        '
        ' Eingabe:
        '   piWas           1 = Max. Skizzennamen
        '                   2 = Min. Skizzennamen
        '   piFuPtr         Zähler in BSfuellDaten()
        '
        ' Rückgabe:
        '   Skizzennamen
        ' ------------------------------------------------------------

        Const C_AKT_GWS As Integer = 6186065

        Dim AltFehler As Integer
        Dim sText As String

        AltFehler = csFehlerzeile
        csFehlerzeile = C_AKT_GWS

        sText = String.Empty

        If piWas = 1 Then
            If Trim$(BSfuellDaten(piFuPtr).tFuEin.sSkizze.Value) <> "" Then
                sText = Trim$(BSfuellDaten(piFuPtr).tFuEin.sSkizze.Value)
            End If
        Else
            If Trim$(BSfuellDaten(piFuPtr).tFuEin.sSkizze2.Value) <> "" Then
                sText = Trim$(BSfuellDaten(piFuPtr).tFuEin.sSkizze2.Value)
            End If
        End If

        ' This early return restores csFehlerzeile itself, because it leaves before the common
        ' exit.
        If sText <> "" Then
            csFehlerzeile = AltFehler
            Return sText
        End If


        ' The fallback to product sketches applies only to glass products. Other kinds return ""
        ' when the entered field is blank.
        If (Asc_C(BSfuellDaten(piFuPtr).sFuellkz) And 15) = 2 Then
            sText = FLLG_HoleGlasProduktSkizze(piWas, BSfuellDaten(piFuPtr).iPtrGPakt)
        End If

        csFehlerzeile = AltFehler
        Return sText

    End Function

    ''' <summary>
    ''' Returns the weight per square metre for fill entry piFuPtr. A stored weight is preferred,
    ''' and otherwise it is estimated as total thickness times 2.5; piFeldNr is not read.
    ''' </summary>
    Public Function FLLG_GewichtQm(
            ByVal piFeldNr As Integer,
            ByVal piFuPtr As Short,
            Optional ByVal pbRechneMitStandardWert As Boolean = True) As Single

        ' ------------------------------------------------------------
        ' Gewicht pro Quadratmeter ermitteln
        ' ------------------------------------------------------------

        Const C_AKT_GWS As Integer = 6186066

        Dim AltFehler As Integer
        Dim iDicke As Short
        Dim iMass As Short
        Dim fGewichtQm As Single

        AltFehler = csFehlerzeile
        csFehlerzeile = C_AKT_GWS

        ' Entry 0 is treated as "no filling" and yields weight 0 without touching the arrays.
        If piFuPtr = 0 Then
            FLLG_GewichtQm = 0
            csFehlerzeile = AltFehler
            Exit Function
        End If


        ' The kind is taken from the low four bits of the code Asc_C returns for sFuellkz, for
        ' example 2 for a glass product and 8 for a door filling.
        Select Case Asc_C(BSfuellDaten(piFuPtr).sFuellkz) And 15

            Case 2

                ' ------------------------------------------------------------
                ' Glasprodukt
                ' ------------------------------------------------------------

                fGewichtQm = gtGlasProdukt(BSfuellDaten(piFuPtr).iPtrGPakt).dGewicht

                ' The thickness estimate replaces a zero stored weight only when
                ' pbRechneMitStandardWert is set and the product is not a sandwich. A sandwich
                ' product or a False flag returns the stored value, even when it is 0.
                If fGewichtQm = 0 _
                    AndAlso pbRechneMitStandardWert _
                    AndAlso gtGlasProdukt(BSfuellDaten(piFuPtr).iPtrGPakt).bSandwich = False Then

                    Dim fGesDicke As Single = 0

                    For iDicke = 0 To 3
                        fGesDicke = fGesDicke + gtGlasProdukt(BSfuellDaten(piFuPtr).iPtrGPakt).tGlas(iDicke).eDicke
                    Next

                    ' Example: glass thicknesses 4, 0, 4, 0 sum to 8, giving 8 * 2.5 = 20.
                    fGewichtQm = fGesDicke * 2.5
                End If

            ' Nothing is assigned for door fillings, so fGewichtQm keeps its initial 0 and the
            ' result is 0.
            Case 8

                ' ------------------------------------------------------------
                ' Tuerfuellung
                ' ------------------------------------------------------------

            Case Else

                ' ------------------------------------------------------------
                ' Standardtext-Produkt
                ' ------------------------------------------------------------

                If BSfuellDaten(piFuPtr).tStd.iGewicht = 0 Then
                    ' Only the odd-numbered thickness entries are summed (1, 3, 5, ...). Example:
                    ' iAnzDicke = 3 with iDicke = 4, 16, 4 sums 4 + 4 = 8, giving 20.
                    iMass = 0
                    For iDicke = 1 To BSfuellDaten(piFuPtr).iAnzDicke Step 2
                        iMass = iMass + BSfuellDaten(piFuPtr).iDicke(iDicke)
                    Next iDicke

                    fGewichtQm = iMass * 2.5
                Else
                    ' A non-zero stored weight is returned unchanged, whatever the thickness
                    ' entries say.
                    fGewichtQm = BSfuellDaten(piFuPtr).tStd.iGewicht
                End If

        End Select

        FLLG_GewichtQm = fGewichtQm

        csFehlerzeile = AltFehler

    End Function


    ''' <summary>
    ''' Fills peUg, pePsi and piAnzDicke according to the kind of fill entry piFuPtr. Both values
    ''' then go through ALLG_Runden with 3. piFeldNr is used only for door fillings, to find their
    ''' item block.
    ''' </summary>
    Public Sub FLLG_HoleUwWertDaten(
            ByVal piFeldNr As Short,
            ByVal piFuPtr As Short,
            ByRef peUg As Single,
            ByRef pePsi As Single,
            ByRef piAnzDicke As Short)

        ' ------------------------------------------------------------
        ' Hole Uw, Psiwert, Anzahl Dicken aus Glaspaketen
        '
        ' Eingabe:
        '   piFeldNr        Index in BSzeile
        '   piFuPtr         Pointer in BSfuellDaten
        ' Ausgabe:
        '   peUg            UG-Wert
        '   pePsi           Psi-Wert
        '   piAnzDicke      Anzahl der Dicken
        ' ------------------------------------------------------------

        Const C_AKT_GWS As Integer = 6186068

        Dim AltFehler As Integer
        Dim iDicke As Short
        Dim AnzDicke As Short

        AltFehler = csFehlerzeile
        csFehlerzeile = C_AKT_GWS

        ' The kind uses the same low-four-bit test as the other routines in this module.
        Select Case Asc_C(BSfuellDaten(piFuPtr).sFuellkz) And 15

            Case 1

                ' 'Normaler Posten

                peUg = BSfuellDaten(piFuPtr).eUgWert
                pePsi = BSfuellDaten(piFuPtr).ePsiwert
                ' A normal item always reports one layer.
                piAnzDicke = 1

            Case 2

                ' 'Normales Glaspaket

                peUg = gtGlasProdukt(BSfuellDaten(piFuPtr).iPtrGPakt).tTW.dUG

                Dim iPsiNr As Short

                ' dPsi of the product has slots 0 to 4: slot 4 for sandwich products, and slots 0
                ' to 3 chosen by the material type for all others. A material outside the four
                ' cases leaves iPsiNr at its default 0.
                If gtGlasProdukt(BSfuellDaten(piFuPtr).iPtrGPakt).bSandwich Then
                    ' Bei Sandwichprodukten ist der Psi-Wert Tueraufbau immer 0, weil schon alle Gläser einzeln mit Ihrer Dicke durchgerechnet werden
                    iPsiNr = 4
                Else
                    ' Bei Monoprodukten wird der im Tueraufbau definierte Psi-Wert verwendet.
                    Select Case CSaftmerk.material.MaterialType
                        Case MaterialType.Aluminum : iPsiNr = 0
                        Case MaterialType.Wood : iPsiNr = 1
                        Case MaterialType.WoodAluminum : iPsiNr = 2
                        Case MaterialType.Plastics : iPsiNr = 3
                        Case Else ' Fehler: ohne ident. Material keinen Glasaufbau und keinen Psi-Wert!
                    End Select
                End If

                ' The chosen slot is read from the product's technical values.
                pePsi = gtGlasProdukt(BSfuellDaten(piFuPtr).iPtrGPakt).tTW.dPsi(iPsiNr)

                piAnzDicke = 0

                ' Layers are counted as non-zero glass thicknesses plus non-zero gap thicknesses.
                ' Example: 4 / 16 / 4 counts 2 glasses + 1 gap = 3.
                For iDicke = 0 To 3
                    If gtGlasProdukt(BSfuellDaten(piFuPtr).iPtrGPakt).tGlas(iDicke).eDicke > 0 Then
                        piAnzDicke = piAnzDicke + 1
                    End If
                Next iDicke


                For iDicke = 0 To 2
                    If gtGlasProdukt(BSfuellDaten(piFuPtr).iPtrGPakt).tSZR(iDicke).eDicke > 0 Then
                        piAnzDicke = piAnzDicke + 1
                    End If
                Next iDicke

                ' A single layer has no edge bond, so Psi is forced to 0, except for sandwich
                ' products (slot 4), whose value is kept.
                If piAnzDicke = 1 AndAlso iPsiNr < 4 Then
                    pePsi = 0
                End If

            Case 8

                ' SONDERBEARBEITUNG TUERFUELLUNG

                FLLG_HoleTuerFuellungsDatenBereich(BSfeldueb(piFeldNr).ebene & BSfeldueb(piFeldNr).rang, _
                                                   AnzDicke, iDicke)

                ' The loop reuses AnzDicke as its counter and iDicke as its end. The helper filled
                ' both with the first and last index of this row's block in BSfuellitem.
                For AnzDicke = AnzDicke To iDicke

                    If BSfuellitem(AnzDicke).iId = 15 Then
                        ' Item id 15 supplies Ug and id 6 supplies Psi. A later matching item
                        ' overwrites an earlier one, and if neither id occurs the caller's
                        ' incoming values stay.
                        peUg = StringTools.Val(BSfuellitem(AnzDicke).sItem)
                    End If

                    If BSfuellitem(AnzDicke).iId = 6 Then
                        pePsi = StringTools.Val(BSfuellitem(AnzDicke).sItem)
                    End If


                Next AnzDicke

                ' A door filling is always reported as one layer.
                piAnzDicke = 1

            Case Else

                ' 'Standardtext-Glas

                peUg = BSfuellDaten(piFuPtr).tStd.eUgWert
                pePsi = BSfuellDaten(piFuPtr).tStd.ePsiWert
                ' Standard-text products take the layer count stored with the entry rather than
                ' counting thicknesses.
                piAnzDicke = BSfuellDaten(piFuPtr).iAnzDicke

                ' As with glass products, a single layer drops Psi to 0.
                If piAnzDicke = 1 Then
                    pePsi = 0
                End If
        End Select

        ' The rounding runs after every branch, so all kinds return values treated the same way.
        peUg = ALLG_Runden(peUg, 3)
        pePsi = ALLG_Runden(pePsi, 3)

        csFehlerzeile = AltFehler

    End Sub


    ''' <summary>
    ''' Hands out a slot in BSfuellobj, starting at 1. The first slot whose bBelegt is False is
    ''' replaced by a fresh object and reused; only when none is free does the array grow by one.
    ''' </summary>
    Public Function FLLG_HoleFuellObjektPtr() As Short

        ' ------------------------------------------------------------
        ' Hole Pointer in BSfuellobj()
        '
        ' Rückgabe:
        '   Pointer
        ' ------------------------------------------------------------

        Const C_AKT_GWS As Integer = 6186070

        Dim AltFehler As Integer
        Dim i As Short

        AltFehler = csFehlerzeile
        csFehlerzeile = C_AKT_GWS

        ' A reused slot gets a new FuellungsGeneratorObjekt, so nothing of the previous occupant's
        ' data carries over.
        For i = 1 To BSz.iFuellObj
            If BSfuellobj(i).bBelegt = False Then
                BSfuellobj(i) = New FuellungsGeneratorObjekt
                FLLG_HoleFuellObjektPtr = i
                csFehlerzeile = AltFehler
                Exit Function
            End If
        Next

        ' The count in BSz and the array bound are raised together, so the new last index equals
        ' the returned pointer.
        BSz.iFuellObj = BSz.iFuellObj + 1
        ReDim Preserve BSfuellobj(BSz.iFuellObj)
        Utility.Initialize(BSfuellobj)
        FLLG_HoleFuellObjektPtr = BSz.iFuellObj

        csFehlerzeile = AltFehler

    End Function

    ''' <summary>
    ''' Same slot scheme as FLLG_HoleFuellObjektPtr, applied to BSfuellflg and the count
    ''' BSz.iFuellFlg.
    ''' </summary>
    Public Function FLLG_HoleFuellFeldPtr() As Short

        ' ------------------------------------------------------------
        ' Hole Pointer in BSfuellflg()
        '
        ' Rückgabe:
        '   Pointer
        ' ------------------------------------------------------------

        Const C_AKT_GWS As Integer = 6186072

        Dim AltFehler As Integer
        Dim i As Short

        AltFehler = csFehlerzeile
        csFehlerzeile = C_AKT_GWS

        For i = 1 To BSz.iFuellFlg
            If BSfuellflg(i).bBelegt = False Then
                BSfuellflg(i) = New FuellungsGeneratorFeld
                FLLG_HoleFuellFeldPtr = i
                csFehlerzeile = AltFehler
                Exit Function
            End If
        Next

        BSz.iFuellFlg = BSz.iFuellFlg + 1
        ReDim Preserve BSfuellflg(BSz.iFuellFlg)
        Utility.Initialize(BSfuellflg)
        FLLG_HoleFuellFeldPtr = BSz.iFuellFlg

        csFehlerzeile = AltFehler

    End Function

    ''' <summary>
    ''' Removes the block of one row from BSfuellitem. The block starts at the iId 1 record whose
    ''' text equals psEbeneRang and runs up to the record before the next iId 1 record, or to the
    ''' end. The remaining records are then moved down.
    ''' </summary>
    Public Sub FLLG_LoescheTuerFuellungsDatenBereich(
            ByVal psEbeneRang As String)

        ' ------------------------------------------------------------
        ' Bereich in BSfuellitem() loeschen
        '
        ' Eingabe:
        '   psEbeneRang         Ebene Rang
        ' ------------------------------------------------------------

        Const C_AKT_GWS As Integer = 6186074

        Dim AltFehler As Integer
        Dim Sprung As Short
        Dim i As Short
        Dim pipAnfang As Short
        Dim piBisSatz As Short
        Dim merken() As Boolean

        AltFehler = csFehlerzeile
        csFehlerzeile = C_AKT_GWS

        ' An empty list returns immediately, leaving count and array untouched.
        If BSz.iFuellDat = 0 Then
            csFehlerzeile = AltFehler
            Exit Sub
        End If

        ' merken marks the records to drop, indexed like BSfuellitem up to the current count.
        ReDim merken(BSz.iFuellDat)

        ' The first matching header sets the start, and the block end is provisionally the last
        ' record.
        For i = 1 To BSz.iFuellDat
            If BSfuellitem(i).iId = 1 _
            AndAlso BSfuellitem(i).sItem = psEbeneRang Then
                pipAnfang = i
                piBisSatz = BSz.iFuellDat
                Exit For
            End If
        Next

        ' The next iId 1 record after the start is the following row's header, so the block ends
        ' just before it.
        For i = pipAnfang + 1 To BSz.iFuellDat
            If BSfuellitem(i).iId = 1 Then
                piBisSatz = i - 1
                Exit For
            End If
        Next

        ' Every record from the header through the block end is marked for removal.
        For i = pipAnfang To piBisSatz
            merken(i) = True
        Next i

        Sprung = 0

        ' The unmarked records are cloned down to consecutive positions from 1 in their original
        ' order. Example: 6 records with the block at 3..4 keep 1, 2, 5, 6 as 1..4.
        For i = 1 To BSz.iFuellDat
            If Not merken(i) Then
                Sprung = Sprung + 1
                BSfuellitem(Sprung) = BSfuellitem(i).Clone
            End If
        Next i

        ' Only the count shrinks. Array entries past the new count stay allocated but lie outside
        ' BSz.iFuellDat.
        BSz.iFuellDat = Sprung

        csFehlerzeile = AltFehler

    End Sub


    ''' <summary>
    ''' Appends one item at the end of BSfuellitem. An appended item belongs to the block of the
    ''' last iId 1 record before it, so a row's header has to be added before its items.
    ''' </summary>
    Public Sub FLLG_TuerFuellungsItemHinzu(
            ByVal piId As Short,
            ByVal piLfdNr As Short,
            ByRef psItem As String)

        ' ------------------------------------------------------------
        ' Neues Item in BSfuellitem() hinzufuegen
        '
        ' Eingabe:
        '   piId        ID
        '   piLfdNr     Lfd. Nr. innerhalb der Ebene/Rang
        '   psItem      Wert
        ' ------------------------------------------------------------

        Const C_AKT_GWS As Integer = 6186076

        Dim AltFehler As Integer

        AltFehler = csFehlerzeile
        csFehlerzeile = C_AKT_GWS

        ' The count and the array grow together, so the new record sits at index BSz.iFuellDat.
        BSz.iFuellDat = BSz.iFuellDat + 1
        ReDim Preserve BSfuellitem(BSz.iFuellDat)
        Utility.Initialize(BSfuellitem)

        BSfuellitem(BSz.iFuellDat).iId = piId
        BSfuellitem(BSz.iFuellDat).iLfdNr = piLfdNr
        ' A trimmed copy of the text is stored, and the caller's psItem is not changed.
        BSfuellitem(BSz.iFuellDat).sItem = Trim$(psItem)

        csFehlerzeile = AltFehler

    End Sub


    ''' <summary>
    ''' Builds the generator URL for a producer. It prepares the transaction key, the call mode and
    ''' the position GUIDs, then hands off to the builder for that producer. Token and session key
    ''' are written back into ptObj except on the branch with its own builder.
    ''' </summary>
    Public Sub FLLG_FuellungsGenerator_URL(
            ByVal piIdxObj As Short,
            ByVal psProduzent As String,
            ByVal piAnz As Short,
            ByRef ptBearb() As FuellungsGeneratorBearbeitung,
            ByRef ptObj As FuellungsGeneratorObjekt,
            ByRef ptKoord(,) As bildkoord,
            ByRef psUrl As String,
            Optional ByVal pbBatch As Boolean = False)

        ' ------------------------------------------------------------
        ' Füllungsgenerator fuer Produzent aufrufen
        '
        ' Eingabe:
        '   piIdxObj        Pointer in BSfuellObj()
        '   psProduzent     Produzent
        '   piAnz           Anzahl Posten in ptBearb()
        '   ptBearb()       Bearbeitungsdaten der abgehenden Posten
        '   ptObj           Objektdaten
        ' Ausgabe:
        '   psUrl           Url
        ' ------------------------------------------------------------

        Const C_AKT_GWS As Integer = 6186078

        Dim AltFehler As Integer
        Dim i As Short
        Dim iPtrK As Short
        Dim sToken As String
        Dim sSessKey As String
        Dim sTransKey As String
        Dim sAufruf As String


        AltFehler = csFehlerzeile
        csFehlerzeile = C_AKT_GWS


        sTransKey = String.Empty
        sSessKey = String.Empty

        ' An existing generator object (piIdxObj > 0) reuses its transaction key with mode "O".
        ' Otherwise a new GUID becomes the key, is stored in ptObj, and the mode is "N".
        If piIdxObj > 0 Then
            sTransKey = BSfuellobj(piIdxObj).sTransKey
            sAufruf = "O"

        Else
            sTransKey = Guid.NewGuid().ToString()
            ptObj.sTransKey = sTransKey
            sAufruf = "N"
        End If

        ' Batch mode overrides either mode with "B".
        If pbBatch = True Then
            sAufruf = "B"
        End If

        '12.10.2016
        'Prüfen ob die Positionen Guids haben, falls nicht, generieren
        For i = 1 To piAnz
            ' Only checked positions without an sPos get a new GUID. ptBearb is read from index 1
            ' to piAnz.
            If ptBearb(i).bChecked = True AndAlso ptBearb(i).sPos = "" Then
                ptBearb(i).sPos = Guid.NewGuid().ToString()
            End If
        Next i

        '04.03.2018
        'Index auf den Konfigurator finden, der den Produzenten unterstuetzt
        iPtrK = FLLG_IdxKonfigurator(psProduzent)
        ' The token comes from the configurator entry found for the producer, and that same index
        ' is passed on to the builder.
        sToken = gtTuerKonfiguratorInfo(iPtrK).sToken

        ' The producer name is matched in upper case, so its spelling case does not affect which
        ' builder is chosen.
        Select Case UCase$(psProduzent)

            Case "NORVIVEX", "DPI"

                ' Two producer names share this builder, which fills sSessKey for storing in ptObj
                ' afterwards.
                ptObj.sToken = sToken

                FLLG_FuellungsGenerator_URL_Norvivex(iPtrK, _
                                                      sToken, _
                                                      sTransKey, _
                                                      sSessKey, _
                                                      sAufruf, _
                                                      piAnz, _
                                                      ptBearb, _
                                                      ptKoord, _
                                                      psUrl)

                ptObj.sSessionKey = sSessKey

            Case "DORMENIA"
                ' This builder receives no session key, and ptObj gets neither the token nor a
                ' session key on this branch.
                FLLG_FuellungsGenerator_URL_Dormenia(iPtrK, _
                                                     psProduzent, _
                                                     sToken, _
                                                     sTransKey, _
                                                     sAufruf, _
                                                     piAnz, _
                                                     ptBearb, _
                                                     ptKoord, _
                                                     psUrl)

            Case Else

                ptObj.sToken = sToken

                FLLG_FuellungsGenerator_URL_Allg(iPtrK, _
                                                 psProduzent, _
                                                 sToken, _
                                                 sTransKey, _
                                                 sSessKey, _
                                                 sAufruf, _
                                                 piAnz, _
                                                 ptBearb, _
                                                 ptKoord, _
                                                 psUrl)

                ' The session key produced by the generic builder is stored on the object, just as
                ' on the first branch.
                ptObj.sSessionKey = sSessKey

        End Select

        csFehlerzeile = AltFehler

    End Sub


    ''' <summary>
    ''' Writes short name, description and supplier into psText(1) to psText(3), so the caller's
    ''' array must reach index 3. Fields a branch does not assign keep the caller's values.
    ''' </summary>
    Public Sub FLLG_HoleKbezBezLieferant(
            ByVal piFeldNr As Short,
            ByVal piFuPtr As Short,
            ByRef psText() As String,
            Optional ByVal pbInfo As Boolean = False)

        ' ------------------------------------------------------------
        ' Hole Kurzbezeichnung, Bezeichnung, Broduzent,zeugnis aus der
        ' Tuerfuellung
        '
        ' Eingabe:
        '   piFeldNr        Index in BSzeile
        '   piFuPtr         Pointer in BSfuellDaten
        '   psText          Kbez, Text, Lieferant
        '   pbInfo          TRUE = mit Senzorinfos
        ' ------------------------------------------------------------

        Const C_AKT_GWS As Integer = 6186080

        Dim AltFehler As Integer
        Dim i As Short
        Dim iPtrCfg As Short
        Dim s1 As String
        Dim sEbRa As String
        Dim pib As Short
        Dim pie As Short

        AltFehler = csFehlerzeile
        csFehlerzeile = C_AKT_GWS

        s1 = String.Empty

        ' An index beyond the array returns without changing psText.
        If piFuPtr > UBound(BSfuellDaten) Then
            csFehlerzeile = AltFehler
            Exit Sub
        End If

        Select Case Asc_C(BSfuellDaten(piFuPtr).sFuellkz) And 15

            Case 2

                ' 'Glasprodukte

                If BSfuellDaten(piFuPtr).iPtrGPakt > 0 Then
                    ' Texts come from the current product only when iPtrGPakt is above 0;
                    ' otherwise psText is left as passed in.
                    psText(1) = RTrim$(gtGlasProdukt(BSfuellDaten(piFuPtr).iPtrGPakt).sProdukt)
                    psText(2) = RTrim$(gtGlasProdukt(BSfuellDaten(piFuPtr).iPtrGPakt).sProduktBez)
                    psText(3) = RTrim$(gtGlasProdukt(BSfuellDaten(piFuPtr).iPtrGPakt).sLieferant)
                    ' With pbInfo set and an entry product present, that product's name is
                    ' appended in brackets to the short name.
                    If pbInfo And BSfuellDaten(piFuPtr).iPtrGPein > 0 Then
                        psText(1) = psText(1) & "  [" & RTrim$(gtGlasProdukt(BSfuellDaten(piFuPtr).iPtrGPein).sProdukt) & "  ]"
                    End If
                End If

            Case 8

                ' 'Tuerfuellungen

                If piFeldNr > 0 Then

                    ' The row's door-fill block is addressed by ebene followed by rang, the same
                    ' text its iId 1 header carries.
                    sEbRa = BSfeldueb(piFeldNr).ebene & BSfeldueb(piFeldNr).rang

                    ' The producer is filled only when a generator object exists for this row.
                    iPtrCfg = FLLG_SucheTuerFuellungsObjekt(sEbRa)

                    If iPtrCfg > 0 Then
                        psText(3) = BSfuellobj(iPtrCfg).sProduzent
                    End If

                    FLLG_HoleTuerFuellungsDatenBereich(sEbRa, _
                                                       pib, _
                                                       pie)

                    ' Item id 2 gives the short name and id 3 the description. A later duplicate
                    ' overwrites an earlier one.
                    For i = pib To pie

                        If BSfuellitem(i).iId = 2 Then
                            psText(1) = BSfuellitem(i).sItem
                        End If

                        If BSfuellitem(i).iId = 3 Then
                            psText(2) = BSfuellitem(i).sItem
                        End If

                    Next i

                End If

            Case Else

                ' ' Standardtext-Produkt
                psText(1) = RTrim$(BSfuellDaten(piFuPtr).tFuEin.sStandard.Value)
                ' Standard-text products take short name and first text line from the entered
                ' data, and the supplier field is filled from CSaftmerk.glas.
                psText(2) = RTrim$(BSfuellDaten(piFuPtr).tFuEin.sText(1).Value)
                psText(3) = CSaftmerk.glas.Value

                ' ' Glasart einfügen
                If pbInfo AndAlso (Asc_C(BSfuellDaten(piFuPtr).sFuellkz) And 15) = 0 Then
                    ' The glass type is appended only when the low four bits are exactly 0, not
                    ' for the other kinds that also land in Case Else.
                    psText(1) = psText(1) & "  [" & RTrim$(BSfuellDaten(piFuPtr).tStd.sEinGlasArt.Value) & "  ]"
                End If

        End Select

        csFehlerzeile = AltFehler

    End Sub


    ''' <summary>
    ''' Stores an image buffer in BSjpg and returns its index. The first slot from 1 that is Nothing
    ''' or whose first byte is 0 is reused; otherwise the array grows by one.
    ''' </summary>
    Public Function FLLG_HoleJpgPtr(
            ByRef pyPuffer() As Byte) As Short

        ' ------------------------------------------------------------
        ' Hole Pointer in BSjpg()
        '
        ' Eingabe:
        '   pyPuffer        DateiDaten
        ' Rückgabe:
        '   Pointer vorher oder bei vorheriger Initialisierung neu
        ' ------------------------------------------------------------

        Const C_AKT_GWS As Integer = 6186082

        Dim AltFehler As Integer
        Dim i As Short
        Dim IncPtr As Short

        AltFehler = csFehlerzeile
        csFehlerzeile = C_AKT_GWS

        ' A missing buffer yields 0, which no stored slot ever uses.
        If pyPuffer Is Nothing Then
            FLLG_HoleJpgPtr = 0
            csFehlerzeile = AltFehler
            Exit Function
        End If

        For i = 1 To BSz.iJpg
            ' A slot counts as free when it is Nothing or its first byte is 0.
            If BSjpg(i) Is Nothing OrElse BSjpg(i)(0) = 0 Then
                IncPtr = i
                Exit For
            End If
        Next i

        ' No free slot was found, so the count and the array grow together and the new last index
        ' is used.
        If IncPtr = 0 Then
            BSz.iJpg = BSz.iJpg + 1
            ReDim Preserve BSjpg(BSz.iJpg)
            IncPtr = BSz.iJpg
        End If

        ' The caller's array is stored as given, without copying it into the slot.
        BSjpg(IncPtr) = pyPuffer

        FLLG_HoleJpgPtr = IncPtr

        csFehlerzeile = AltFehler

    End Function

    ''' <summary>
    ''' Returns the total thickness for fill entry piFuPtr. The source depends on the kind of entry,
    ''' and door fillings can optionally report their block measure instead.
    ''' </summary>
    Public Function FLLG_HoleGlasDicke(
            ByVal piFeldNr As Short,
            ByVal piFuPtr As Short,
            Optional ByVal pbHoleBlockmass As Boolean = False) As Single

        ' ------------------------------------------------------------
        ' Glasdicke ermitteln
        '
        ' Eingabe:
        '   piFeldNr        ZeilenPtr
        '   piFuPtr         Pointer in BsfuellDaten()
        '   pbHoleBlockmass TRUE = Blockmass holen (bei Tuerfüllungen)
        '
        ' Rückgabe:
        '   Glasdicke
        ' ------------------------------------------------------------

        Const C_AKT_GWS As Integer = 6186084

        Dim AltFehler As Integer
        Dim s1 As String
        Dim iVon As Short
        Dim iBis As Short
        Dim bGef As Boolean
        Dim eDicke As Single = 0.0F  ' Dicke
        Dim Sw As Short
        Dim i As Short

        AltFehler = csFehlerzeile
        csFehlerzeile = C_AKT_GWS

        s1 = String.Empty

        ' Sw holds the kind, using the same low-four-bit test as the other routines.
        Sw = Asc_C(BSfuellDaten(piFuPtr).sFuellkz) And 15

        Select Case Sw

            Case 1

                ' ' Normaler Posten

                For i = 1 To 10
                    ' Normal items always sum all ten table thicknesses, and empty rows contribute
                    ' 0.
                    eDicke = eDicke + BSfuellDaten(piFuPtr).tTabelle(i).iDicke
                Next

            Case 2

                ' ' Gewähltes Glasprodukt

                If BSfuellDaten(piFuPtr).iPtrGPakt > 0 Then
                    ' A glass product's stored total thickness is used as is, and without a
                    ' product pointer the result stays 0.
                    eDicke = gtGlasProdukt(BSfuellDaten(piFuPtr).iPtrGPakt).eDicke
                End If

            Case 8

                ' Tuerfuellung

                If piFeldNr > 0 Then

                    FLLG_HoleTuerFuellungsDatenBereich(BSfeldueb(piFeldNr).ebene _
                                                       & BSfeldueb(piFeldNr).rang, _
                                                       iVon, _
                                                       iBis)
                    bGef = False
                    ' With pbHoleBlockmass set, the first item with id 19 supplies the value.
                    ' Unlike FLLG_HoleUwWertDaten, the first match wins here.
                    If pbHoleBlockmass Then
                        For i = iVon To iBis
                            If BSfuellitem(i).iId = 19 Then
                                eDicke = StringTools.Val(BSfuellitem(i).sItem)
                                bGef = True
                                Exit For
                            End If
                        Next i
                    End If

                    ' When no block measure was requested or none was found, the first item with
                    ' id 7 is used. If neither exists, the result stays 0.
                    If bGef = False Then
                        For i = iVon To iBis
                            If BSfuellitem(i).iId = 7 Then
                                eDicke = StringTools.Val(BSfuellitem(i).sItem)
                                Exit For
                            End If
                        Next i
                    End If
                End If

            Case Else

                ' Standard-text products sum every thickness entry up to iAnzDicke, unlike the
                ' weight estimate, which uses only the odd ones. Example: 4, 16, 4 gives 24.
                For i = 1 To BSfuellDaten(piFuPtr).iAnzDicke
                    eDicke = eDicke + BSfuellDaten(piFuPtr).iDicke(i)
                Next
        End Select

        FLLG_HoleGlasDicke = eDicke

        csFehlerzeile = AltFehler

    End Function

End Module
