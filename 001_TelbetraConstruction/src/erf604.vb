' Queries and checks on the Sprossen field and bar tables held in shared arrays such as BSsprfeld,
' BSsprfeldseite, BSspr and BSsprbenutzer. Field sides form rings linked through wptr, which
' several functions walk from a field's fptr until they come back to it. Bars refer to user
' records through ptrben, or through iPtrBenAkt when the record has typeingabe 700. A connection
' or side value above 5000 in magnitude encodes a BSspr index plus 5000. Every routine saves the
' shared csFehlerzeile, sets it to klModulID plus its own even offset, and restores it before each
' exit, so nested calls hand the caller's marker back intact.
Imports Telbetra.Construction.Types


Module erf604
    
#Region "Konstanten"

    Const klModul As Short = 6158
    'Globale Konstante zum übergeben an eApp.Error
    ' 2018/02/09: Max Modulzeilen: xxxxxxx = "6158000 - 6158499"
    Const klModulID As Integer = (klModul * 1000)

#End Region

#Region "Sprossenfeld Diverses"

#Region "Sprossenfeldteilung / -seiten Anzahl"
    '!***************************************************************************
    '! Funktionsname: SPRfeldseitenanz                 Datum: 12.04.05
    '!**************************************************************************
    '! Funktion: Teilung bzw. Anzahl der Seiten des Sprossenfeldes.
    '!
    '!           Übergabe: piFeldNr = Index Sprossenfeld
    '!
    '!**************************************************************************
    Function SPR_feldseitenanz(ByRef piFeldNr As Short) As Short

        Dim zaehler As Short
        Dim ende As Short
        Dim fptr As Short
        Dim anzahl As Short
        'ABCM #6158002
        Dim merkerZeile As Integer = csFehlerzeile
        csFehlerzeile = (klModulID + 2)
        'ENDE ABCM

        Dim wptr As Short

        '###################################################################
        'Init Vars
        fptr = BSsprfeld(piFeldNr).fptr
        ' Sides form a ring: each BSsprfeldseite entry's wptr names the next side, and the field's
        ' fptr is one side on that ring.
        wptr = fptr
        anzahl = 1
        '###################################################################
        'Anzahl der Seiten
        wptr = BSsprfeldseite(wptr).wptr
        ' The start side is already counted, so the loop counts the remaining sides until the walk
        ' is back at fptr. For a ring 10 -> 11 -> 12 -> 10, anzahl goes 1, 2, 3 and the result is
        ' 3. A side whose wptr points to itself gives 1.
        While (fptr <> wptr)
            anzahl = anzahl + 1
            wptr = BSsprfeldseite(wptr).wptr
        End While
        '###################################################################
        'Return
        SPR_feldseitenanz = anzahl
        'ABCM #6158002
        csFehlerzeile = merkerZeile
        'ENDE ABCM
    End Function
#End Region

#Region "Sprossenfeld: Index aus Feldnummer"
    '!****************************************************************************
    '! Funktion: Index Sprossenfeld                    Datum: 10.08.06
    '!           aus Feldnummer holen
    '!
    '! Übergabe: Feldnummer, Verbund
    '!                      
    '!****************************************************************************
    Public Function SPR_indexfeldnummer(ByVal psFeld As String, ByVal pbVerbund As Boolean, Optional ByVal pbSprosseUeberlappend As Boolean = False) As Short
        '########################################################################################################################
        'Deklarationen
        Dim iIdx As Short
        Dim zaehler As Short
        Dim iMerkMaske As Short
        'ABCM #6158004
        Dim merkerZeile As Integer = csFehlerzeile
        csFehlerzeile = (klModulID + 4)
        'ENDE ABCM

        '########################################################################################################################
        'SprVariFeld durchsuchen
        'wenn Verbund SprVariFeld.AEmerk Bit32=1 (Def Abbüge-Sprossenfelder mit 7. char F)

        If pbVerbund = True Then
            ' Only bit value 4 of the flag character is compared. A Verbund search therefore
            ' matches entries with that bit set, and a non-Verbund search matches entries with it
            ' clear.
            iMerkMaske = 4
        Else
            iMerkMaske = 0
        End If

        ' 0 is returned when no field matches, since table indices start at 1.
        iIdx = 0
        ' Linear search over fields 1 to BSz.sprueb. The first entry whose uf and psFeld agree in
        ' their first five characters and whose flag bit matches wins.
        For zaehler = 1 To BSz.sprueb
            If BSsprfeld(zaehler).kz = "F" Then
                'Beim speichern ist pbSprosseUeberlappend = True
                If pbSprosseUeberlappend = True Then
                    ' Fields with kz "F" are eligible only when pbSprosseUeberlappend is set. For
                    ' them the flag bit is read from sMerkKz instead of kz.
                    If (Left(BSsprfeld(zaehler).uf.ToString(), 5) = Left(psFeld, 5)) And (Asc_C(BSsprfeld(zaehler).sMerkKz) And 4) = iMerkMaske Then
                        'übereinstimmung gefunden
                        iIdx = zaehler
                        Exit For
                    End If
                End If
            End If
            ' All other fields always take part, with the flag bit read from kz itself.
            If BSsprfeld(zaehler).kz <> "F" Then
                'Bei HM-Feldern reicht die Erkennung von "SF"
                If Left(BSsprfeld(zaehler).uf.ToString(), 5) = Left(psFeld, 5) And (Asc_C(BSsprfeld(zaehler).kz) And 4) = iMerkMaske Then
                    'übereinstimmung gefunden
                    iIdx = zaehler
                    Exit For
                End If
            End If
        Next
        '########################################################################################################################
        'Return
        SPR_indexfeldnummer = iIdx
        'ABCM #6158004
        csFehlerzeile = merkerZeile
        'ENDE ABCM
    End Function

#End Region

    ''' <summary>
    ''' Returns the highest position from 5 down to 1 whose uf character differs from
    ''' Text.StringTools.Chr(0). For example, it returns 2 when only the first two of five
    ''' characters differ. If all five equal it, the preset 5 stays. Mid yields an empty string past
    ''' the end, which also differs, so a uf shorter than five characters gives 5.
    ''' </summary>
    Function SPR_Feldteilungsstufe(ByRef piSprFeldNr As Short) As Short
        Dim iLauf As Short
        'ABCM #6158006
        Dim merkerZeile As Integer = csFehlerzeile
        csFehlerzeile = (klModulID + 6)
        'ENDE ABCM

        SPR_Feldteilungsstufe = 5
        For iLauf = 5 To 1 Step -1
            If Mid(BSsprfeld(piSprFeldNr).uf.ToString(), iLauf, 1) <> Text.StringTools.Chr(0) Then
                SPR_Feldteilungsstufe = iLauf
                Exit For
            End If
        Next
        'ABCM #6158006
        csFehlerzeile = merkerZeile
        'ENDE ABCM
    End Function

#End Region

#Region "Sprossen Genau prüfen"


    ''' <summary>
    ''' Checks Sprossen of types 2, 4 and 5 whose variant carries an inner bar. Every generated side
    ''' bar they connect to must also carry one if it is of type 2, 4 or 5. The first mismatch
    ''' records error 410 and evaluates it at once when xiProgramm is 2, otherwise it records error
    ''' 400. The routine then leaves without touching merkmal3.
    ''' </summary>
    Public Sub SPR_PruefeInnen()

        '#########################################################################################
        'Deklarationen
        'ABCM #6158008
        Dim merkerZeile As Integer = csFehlerzeile
        csFehlerzeile = (klModulID + 8)
        'ENDE ABCM

        Dim iIdx As Short
        Dim iLauf As Short
        Dim iLaufErzeugteSp As Short
        Dim iSprIdx As Short
        Dim iSprIdxErzeugt As Short
        Dim bMatIstHolz As Boolean
        Dim bKommtVor As Boolean
        Dim bMerkmal3SetzenHolzh As Boolean

        '#########################################################################################
        'init Vars
        bKommtVor = False
        bMerkmal3SetzenHolzh = False
        ' The material decides which variant table SPR_PruefeInnen_KommtVor reads.
        bMatIstHolz = CSaftmerk.material.IsWoodOrWoodAluminum

        '#########################################################################################
        'Sprossen durchgehen
        For iLauf = 1 To BSz.sprosse

            If (BSspr(iLauf).kz <> "F" And BSspr(iLauf).breite > 0) Then
                iSprIdx = ALLG_SprossenTyp(iLauf)
                If (iSprIdx = 2) OrElse (iSprIdx = 4) OrElse _
                    (iSprIdx = 5) Then
                    If SPR_PruefeInnen_KommtVor(bMatIstHolz, iLauf) = True Then
                        bMerkmal3SetzenHolzh = True
                        '#########################################################################################
                        'ErzeugteSeitensp. abprüfen
                        For iIdx = 1 To 2
                            For iLaufErzeugteSp = 1 To 2
                                ' Connections form a 2 by 2 table per bar. Magnitudes above 5000
                                ' refer to generated bars, so both -5007 and 5007 point to
                                ' BSspr(7). Smaller values are ignored by this check.
                                Select Case Math.Abs(BSspr(iLauf).verbindung(iLaufErzeugteSp, iIdx))
                                    Case Is > 5000
                                        iSprIdxErzeugt = Math.Abs(BSspr(iLauf).verbindung(iLaufErzeugteSp, iIdx)) - 5000
                                        iSprIdx = ALLG_SprossenTyp(iSprIdxErzeugt)
                                        If (iSprIdx = 2) OrElse (iSprIdx = 4) OrElse _
                                            (iSprIdx = 5) Then
                                            If SPR_PruefeInnen_KommtVor(bMatIstHolz, iSprIdxErzeugt) = False Then
                                                If xiProgramm = 2 Then
                                                    ALLG_FEHL_aufnehmen(2, 410, 0, "", 3080, False)
                                                    ALLG_FEHL_auswerten(0)
                                                Else
                                                    ALLG_FEHL_aufnehmen(2, 400, 0, "", 3080, False)
                                                End If
                                                ' The marker is restored here because the early exit
                                                ' skips the normal end of the routine.
                                                csFehlerzeile = merkerZeile
                                                Exit Sub
                                            End If
                                        End If
                                End Select
                            Next
                        Next
                    End If
                End If
            End If
        Next
        ' This is reached only when no mismatch ended the routine early. Bit value 16 of merkmal3
        ' is then set in program mode 2 if at least one checked bar had an inner bar.
        If xiProgramm = 2 And bMerkmal3SetzenHolzh = True Then
            ALLG_SetzeBit(CSaftmerk.merkmal3, 16, 1)
        End If
        'ABCM #6158008
        csFehlerzeile = merkerZeile
        'ENDE ABCM
    End Sub

    ''' <summary>
    ''' True when the bar's selected variant has an inner bar, meaning the looked-up value is above
    ''' 0. With pbHolz set it reads SSHsprvar.qptr2, otherwise SSKsprvar.iStdPtr(2). Both ByRef
    ''' arguments are only read.
    ''' </summary>
    Function SPR_PruefeInnen_KommtVor(ByRef pbHolz As Boolean, ByRef piIdx As Short) As Boolean

        '###########################################################################################
        'Deklarationen
        'ABCM #6158010
        Dim merkerZeile As Integer = csFehlerzeile
        csFehlerzeile = (klModulID + 10)
        'ENDE ABCM

        Dim iIdxBen As Short
        Dim iVarPtr As Short
        SPR_PruefeInnen_KommtVor = False

        '###########################################################################################
        'IdxBen
        iIdxBen = SPR_IndexBenutzerAusBSspr(piIdx)


        '###########################################################################################
        'Variantenptr
        If (Asc_C(BSspr(piIdx).kz) And &H2) = &H2 Then
            ' Slot 1 wins when kz has bit &H2. Otherwise bit &H80 of kztyp selects slot 2, and if
            ' neither bit is set it falls back to slot 1.
            iVarPtr = 1
        ElseIf (Asc_C(BSspr(piIdx).kztyp) And &H80) > 0 Then
            iVarPtr = 2
        Else
            iVarPtr = 1
        End If


        '###########################################################################################
        'Schauen, ob die  Sprossenvariante eine Sprosseninnensprosse hat
        'pplus Bit=2 bzw. pminus bit=128 (und BSsprbenutzer.pwert3.x ptr)
        If pbHolz = True Then
            If SSHsprvar(BSsprbenutzer(iIdxBen).daten.variante(iVarPtr)).qptr2 > 0 Then
                SPR_PruefeInnen_KommtVor = True
            End If
        Else
            If SSKsprvar(BSsprbenutzer(iIdxBen).daten.variante(iVarPtr)).iStdPtr(2) > 0 Then
                SPR_PruefeInnen_KommtVor = True
            End If
        End If


        '###########################################################################################
        'Return
        'ABCM #6158010
        csFehlerzeile = merkerZeile
        'ENDE ABCM
    End Function

    ''' <summary>
    ''' When the user record at ptrben has typeingabe 700, the bar's own iPtrBenAkt is returned
    ''' instead of ptrben. Any other type returns ptrben unchanged. SPR_PruefeInnen_KommtVor reads
    ''' variants through this index.
    ''' </summary>
    Function SPR_IndexBenutzerAusBSspr(ByVal piIdx As Short) As Short

        '############################################################################################
        'ABCM #6158012
        Dim merkerZeile As Integer = csFehlerzeile
        csFehlerzeile = (klModulID + 12)
        'ENDE ABCM

        If BSsprbenutzer(BSspr(piIdx).ptrben).daten.typeingabe = 700 Then
            SPR_IndexBenutzerAusBSspr = BSspr(piIdx).iPtrBenAkt
        Else
            SPR_IndexBenutzerAusBSspr = BSspr(piIdx).ptrben
        End If
        'ABCM #6158012
        csFehlerzeile = merkerZeile
        'ENDE ABCM
    End Function
    ''' <summary>
    ''' Makes the same choice as SPR_IndexBenutzerAusBSspr but for an HSspr entry; the user record
    ''' is still looked up in BSsprbenutzer.
    ''' </summary>
    Function SPR_IndexBenutzerAusHSspr(ByVal piIdx As Short) As Short

        '############################################################################################
        'ABCM #6158014
        Dim merkerZeile As Integer = csFehlerzeile
        csFehlerzeile = (klModulID + 14)
        'ENDE ABCM

        If BSsprbenutzer(HSspr(piIdx).ptrben).daten.typeingabe = 700 Then
            SPR_IndexBenutzerAusHSspr = HSspr(piIdx).iPtrBenAkt
        Else
            SPR_IndexBenutzerAusHSspr = HSspr(piIdx).ptrben
        End If
        'ABCM #6158014
        csFehlerzeile = merkerZeile
        'ENDE ABCM
    End Function

    ''' <summary>
    ''' Builds a signature of the field by concatenating typ and kurs of each side in ring order
    ''' from fptr, so fields with the same side sequence and the same start side give equal strings.
    ''' With pbMitSeiten set, the side indices are also returned in piIdx(1..piAnz).
    ''' </summary>
    Public Function SPR_TypKursSprossenfeld(ByVal piFeldNr As Short, ByVal pbMitSeiten As Boolean, _
                                                ByRef piAnz As Short, ByRef piIdx() As Short) As String
        '###################################################################################################
        ' Deklaration
        Dim iLauf As Short
        Dim iPtr As Short
        Dim sVergleichString As String = String.Empty
        'ABCM #6158016
        Dim merkerZeile As Integer = csFehlerzeile
        csFehlerzeile = (klModulID + 16)
        'ENDE ABCM

        '###################################################################################################
        piAnz = 0
        iPtr = BSsprfeld(piFeldNr).fptr
        iLauf = iPtr
        ' Do ... Loop Until runs once before testing, so the start side is included even when it
        ' is the only side on the ring.
        Do
            If pbMitSeiten = True Then
                piAnz = piAnz + 1
                ' The array grows by one on each pass and slot 0 stays unused. For three sides,
                ' piAnz ends at 3 and piIdx holds them in walk order. Without pbMitSeiten, piAnz
                ' stays 0 and piIdx is left as passed.
                ReDim Preserve piIdx(piAnz)
                piIdx(piAnz) = iLauf
            End If
            sVergleichString = sVergleichString & BSsprfeldseite(iLauf).typ & BSsprfeldseite(iLauf).kurs
            iLauf = BSsprfeldseite(iLauf).wptr
        Loop Until iLauf = iPtr

        '###################################################################################################
        ' Return
        SPR_TypKursSprossenfeld = sVergleichString
        'ABCM #6158016
        csFehlerzeile = merkerZeile
        'ENDE ABCM
    End Function

    ''' <summary>
    ''' True when any side of the field came from a bar whose user record has typeingabe 500 or 700.
    ''' The walk stops at the first such side.
    ''' </summary>
    Function SPR_SprossenfeldKombiGebilde(ByVal piFeldNr As Short) As Boolean
        Dim iLauf As Short
        Dim iPtr As Short
        Dim iPtrBen As Short

        'ABCM #6158018
        Dim merkerZeile As Integer = csFehlerzeile
        csFehlerzeile = (klModulID + 18)
        'ENDE ABCM


        SPR_SprossenfeldKombiGebilde = False
        '#######################################################################################################################
        'Suchen, obn ein simuliertes Sprossengebilde in Form 700 ein Feld enthält
        iPtr = BSsprfeld(piFeldNr).fptr
        iLauf = iPtr
        Do
            ' An urseite beyond ±5000 encodes the source bar as its magnitude minus 5000, so -5012
            ' means BSspr(12). Other sides are skipped.
            If System.Math.Abs(BSsprfeldseite(iLauf).urseite) > 5000 Then
                iPtrBen = System.Math.Abs(BSsprfeldseite(iLauf).urseite) - 5000
                If (BSsprbenutzer(BSspr(iPtrBen).ptrben).daten.typeingabe = 500) OrElse _
                    (BSsprbenutzer(BSspr(iPtrBen).ptrben).daten.typeingabe = 700) Then
                    SPR_SprossenfeldKombiGebilde = True
                    Exit Do
                End If
            End If
            iLauf = BSsprfeldseite(iLauf).wptr
        Loop Until iLauf = iPtr
        csFehlerzeile = merkerZeile
    End Function

    ''' <summary>
    ''' Returns True as soon as a side line of a typeingabe 700 bar has an end point outside its
    ''' field's box. Bars of other input types and "F" entries are not checked.
    ''' </summary>
    Public Function SPR_PruefeObGebildeAusserhalb() As Boolean
        '##########################################################################################################
        'ABCM #6158018
        Dim merkerZeile As Integer = csFehlerzeile
        csFehlerzeile = (klModulID + 18)
        'ENDE ABCM

        Dim iLaufSpr As Short
        Dim iLaufSeite As Short
        Dim iIdxBen As Short
        Dim iIdxFeld As Short
        Dim bFehlerGefunden As Boolean
        Dim koord As New echtkoord
        '#########################################################################################################
        ' Init Vars
        SPR_PruefeObGebildeAusserhalb = False
        bFehlerGefunden = False
        '#########################################################################################################
        'Schauen alle Benutzersprossen durch
        For iLaufSpr = 1 To BSz.sprosse
            If BSspr(iLaufSpr).kz <> "F" Then
                '#########################################################################################################
                'Koordinaten ermitteln
                iIdxBen = BSspr(iLaufSpr).ptrben

                ' #855
                If BSsprbenutzer(iIdxBen).daten.typeingabe = 700 Then
                    ' The field is looked up by the user record's feld text, with bit &H80 of
                    ' daten.kz serving as the Verbund flag.
                    iIdxFeld = SPR_indexfeldnummer(BSsprbenutzer(iIdxBen).feld.Value, (Asc_C(BSsprbenutzer(iIdxBen).daten.kz) And &H80) > 0)
                    ' GRZ_sprossenfeld fills koord. Its ax..ex and ay..ey serve as the allowed x
                    ' and y ranges for both side lines below.
                    GRZ_sprossenfeld(iIdxFeld, koord, False)
                    '#########################################################################################################
                    'schauen, ob die Kurven rausschauen
                    For iLaufSeite = 1 To 2
                        '#########################################################################################################
                        'Seitenlinie aussen
                        If BSspr(iLaufSpr).seiteLiRe(iLaufSeite).ax < (koord.ax) Or BSspr(iLaufSpr).seiteLiRe(iLaufSeite).ax > (koord.ex) Then
                            ' The bounds are inclusive, so a point lying exactly on the edge
                            ' passes. With ax=0 and ex=500, a start x of -2 fails.
                            bFehlerGefunden = True
                        ElseIf BSspr(iLaufSpr).seiteLiRe(iLaufSeite).ex < (koord.ax) Or BSspr(iLaufSpr).seiteLiRe(iLaufSeite).ex > (koord.ex) Then
                            bFehlerGefunden = True
                        ElseIf BSspr(iLaufSpr).seiteLiRe(iLaufSeite).ay < (koord.ay) Or BSspr(iLaufSpr).seiteLiRe(iLaufSeite).ay > (koord.ey) Then
                            bFehlerGefunden = True
                        ElseIf BSspr(iLaufSpr).seiteLiRe(iLaufSeite).ey < (koord.ay) Or BSspr(iLaufSpr).seiteLiRe(iLaufSeite).ey > (koord.ey) Then
                            bFehlerGefunden = True
                        End If
                        If bFehlerGefunden = True Then
                            SPR_PruefeObGebildeAusserhalb = True
                            csFehlerzeile = merkerZeile      '  ABCM #
                            Exit Function
                        End If
                    Next
                End If
            End If
        Next
        csFehlerzeile = merkerZeile      '  ABCM #
    End Function

#Region "§SPR_ZuvielErzeugtesSprossenfeld"
    ''' <summary>
    ''' True when at least two later fields share piIdx's first uf character and division level and
    ''' overlap its maus rectangle.
    ''' </summary>
    Public Function SPR_ZuvielErzeugtesSprossenfeld(ByVal piIdx As Short) As Boolean
        '############################################################################################################
        'Deklarationen
        'ABCM #6158020
        Dim merkerZeile As Integer = csFehlerzeile
        csFehlerzeile = (klModulID + 20)
        'ENDE ABCM

        Dim iLauf As Short
        Dim iAnz As Short
        Dim iFeldSeiteTeilungsStufe As Short
        Dim sFeldTeilungsVergleichString As String = String.Empty
        SPR_ZuvielErzeugtesSprossenfeld = False

        '############################################################################################################
        'Feldseite Merken
        If (Asc(BSsprfeld(piIdx).kz) And &H1) > 0 Then        ' Ist eine Sprosse vorlage
            csFehlerzeile = merkerZeile
            Exit Function
        End If

        iFeldSeiteTeilungsStufe = SPR_Feldteilungsstufe(piIdx)
        sFeldTeilungsVergleichString = Left(BSsprfeld(piIdx).uf.Value, 1)

        '############################################################################################################
        'Mehr als 2 Sprossen Erzeugte Seitensprossen
        iAnz = 0
        ' Only indices after piIdx are compared. Overlap uses strict comparisons, so rectangles
        ' that merely touch don't count. With piIdx spanning x 0..100, a field at 50..150 counts
        ' and one at 100..200 does not. The loop stops at the second hit.
        For iLauf = piIdx + 1 To BSz.sprueb
            'Feldteilung und Feldteilungstufe vergleichen UND zwischen den Feldern liegen
            If (sFeldTeilungsVergleichString = Left(BSsprfeld(iLauf).uf.Value, 1)) AndAlso _
                (iFeldSeiteTeilungsStufe = SPR_Feldteilungsstufe(iLauf)) AndAlso _
                (BSsprfeld(iLauf).maus.ax < BSsprfeld(piIdx).maus.ex) AndAlso _
                (BSsprfeld(iLauf).maus.ex > BSsprfeld(piIdx).maus.ax) AndAlso _
                (BSsprfeld(iLauf).maus.ay < BSsprfeld(piIdx).maus.ey) AndAlso _
                (BSsprfeld(iLauf).maus.ey > BSsprfeld(piIdx).maus.ay) Then


                iAnz = iAnz + 1
                If iAnz = 2 Then
                    SPR_ZuvielErzeugtesSprossenfeld = True
                    Exit For
                End If
            End If
        Next
        'ABCM #6158020
        csFehlerzeile = merkerZeile
        'ENDE ABCM
    End Function
#End Region

#End Region

End Module
