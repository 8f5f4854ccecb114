' Reads three kinds of data from one shared, line-based input stream into the module-wide SSA
' arrays: the sections of a roll profile, cached substructure values, and the order-number
' generation tables. Each reader takes lines with Input_C until EOF_C and splits each one into a
' key and a value with STDK_HoleDaten. It then acts on the key and stops at its closing key, such
' as "/Allg", so one stream can be read section by section. The roll profile readers all write
' into SSArollprof(SSAz.iRollProf), so the caller must reserve that slot before calling them. Each
' routine saves csFehlerzeile, sets its own value and puts back the saved one before every return.
Imports Telbetra.Construction.Text
Imports Telbetra.Construction.Types

Partial Public Module erf110n

    '------------------------------------------------------------------------------
    ' Prozedur: STDK_RollProfil_Allg
    '------------------------------------------------------------------------------
    '  !! Daten für Rollprofil analog zur STD-Datei einlesen
    '  < iIdx:      Index eines bereits definierten Profils (0: keine Definition enthalten)
    '------------------------------------------------------------------------------
    Public Sub STDK_RollProfil_Allg(ByRef piIdx As Int16)

        ' Saves the caller's csFehlerzeile so it can be put back on both exits, including the
        ' early return on a duplicate Kbez.
        Dim lFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6023394

        Dim I      As Int16
        Dim sRead  As String = String.Empty
        Dim sInput As String = String.Empty
        Dim sWert  As String = String.Empty

        ' 0 tells the caller that a new profile was read into the current slot; only a duplicate
        ' Kbez changes it.
        piIdx = 0

        While Not EOF_C()

            sInput = Input_C()
            STDK_HoleDaten(sInput, sRead, sWert)

            ' Keys not listed here are skipped; the loop ends at "/Allg" or at end of input.
            Select Case sRead

                Case "Aktiv"

                    If sWert = "0" Then
                        If xiProgramm = 1 And (Asc_C(CSaftmerk.gstatus) And 1) = 0 Then Continue While
                    End If

                Case "Kbez"
                    ' Checks every profile stored below the current slot. Example: with
                    ' SSAz.iRollProf = 5 and profile 3 already holding the same Kbez, the count
                    ' drops to 4, which gives the slot back, piIdx becomes 3 and reading stops at
                    ' once, leaving the rest of the section in the stream.
                    For I = 1 To SSAz.iRollProf - 1
                        If (SSArollprof(I).sKbez = sWert) Then
                            SSAz.iRollProf -= 1
                            piIdx = I
                            csFehlerzeile = lFehlerzeile
                            Return
                        End If
                    Next
                    ' No duplicate was found, so the key is kept for the new profile; fields read
                    ' before Kbez have already gone into this same slot.
                    SSArollprof(SSAz.iRollProf).sKbez = sWert

                Case "Bez"
                    SSArollprof(SSAz.iRollProf).sBez = sWert

                Case "Online"
                    SSArollprof(SSAz.iRollProf).sOnline = sWert

                Case "Kennung"
                    SSArollprof(SSAz.iRollProf).sKennung = sWert

                Case "TypNr"
                    ' Val reads only the leading number of the text, so an empty or non-numeric
                    ' value stores 0.
                    SSArollprof(SSAz.iRollProf).iTypNr = Val(sWert)

                Case "BestKode"
                    SSArollprof(SSAz.iRollProf).sBestellkode = sWert

                Case "EanKode"
                    SSArollprof(SSAz.iRollProf).sEankode = sWert

                Case "OptiKalk"
                    SSArollprof(SSAz.iRollProf).iOptiKalk = Val(sWert)

                Case "ProfGewKlasse"
                    ' Turns the weight class key into its 1-based index in SSAgewicht, taking the
                    ' first match; an unknown key leaves iPtrGewKl as it was.
                    For I = 1 To SSAz.iGewicht
                        If (SSAgewicht(I).sKey = sWert) Then SSArollprof(SSAz.iRollProf).iPtrGewKl = I : Exit For
                    Next

                Case "Drucktext1"
                    ' Print texts are stored 0-based: Drucktext1 goes to index 0 and Drucktext2 to
                    ' index 1.
                    SSArollprof(SSAz.iRollProf).sDruckText(0) = sWert

                Case "Drucktext2"
                    SSArollprof(SSAz.iRollProf).sDruckText(1) = sWert

                Case "/Allg"
                    Exit While

            End Select

        End While

        csFehlerzeile = lFehlerzeile
    End Sub

    '------------------------------------------------------------------------------
    ' Prozedur: STDK_RollProfil_Masse
    '------------------------------------------------------------------------------
    '  !! Maße des Rollprofiles einlesen
    '------------------------------------------------------------------------------
    Public Sub STDK_RollProfil_Masse()

        Dim lFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6023396

        Dim sRead  As String = String.Empty
        Dim sInput As String = String.Empty
        Dim sWert  As String = String.Empty

        While Not EOF_C()

            sInput = Input_C()
            STDK_HoleDaten(sInput, sRead, sWert)

            ' Every value in this section is numeric and parsed with Val; unknown keys are ignored
            ' and "/Masse" ends the section.
            Select Case sRead

                Case "Breite"
                    SSArollprof(SSAz.iRollProf).eBreite   = Val(sWert)

                Case "InnenBreite"
                    SSArollprof(SSAz.iRollProf).eBrI      = Val(sWert)

                Case "Dicke"
                    SSArollprof(SSAz.iRollProf).eDicke    = Val(sWert)

                Case "TechAbw"
                    SSArollprof(SSAz.iRollProf).eTechAbw  = Val(sWert)

                Case "MechAbw"
                    SSArollprof(SSAz.iRollProf).eMechAbw  = Val(sWert)

                Case "Gewicht"
                    SSArollprof(SSAz.iRollProf).eKgLfm    = Val(sWert)

                Case "Nippel"
                    SSArollprof(SSAz.iRollProf).eNippelmass = Val(sWert)

                Case "Nutbreite"
                    SSArollprof(SSAz.iRollProf).eNutbreite  = Val(sWert)

                Case "Nuttiefe"
                    SSArollprof(SSAz.iRollProf).eNuttiefe   = Val(sWert)

                Case "EinstandMass"
                    SSArollprof(SSAz.iRollProf).eEinstZusatz= Val(sWert)

                Case "TechAbwBeschichtung"
                    ' The three deviation values share one array: TechAbwBeschichtung goes to
                    ' index 0, TechAbwEloxal to 1 and MechAbwBeschichtung to 2.
                    SSArollprof(SSAz.iRollProf).eTechMechAbw(0) = Val(sWert)

                Case "TechAbwEloxal"
                    SSArollprof(SSAz.iRollProf).eTechMechAbw(1) = Val(sWert)

                Case "MechAbwBeschichtung"
                    SSArollprof(SSAz.iRollProf).eTechMechAbw(2) = Val(sWert)

                Case "/Masse"
                    Exit While

            End Select

        End While

        csFehlerzeile = lFehlerzeile
    End Sub

    '------------------------------------------------------------------------------
    ' Prozedur: STDK_RollProfil_Verwendung
    '------------------------------------------------------------------------------
    '  !! Verwendung (Unterkonstruktionssystem) einlesen
    '------------------------------------------------------------------------------
    Public Sub STDK_RollProfil_Verwendung()

        Dim lFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6023398

        Dim sRead  As String = String.Empty
        Dim sInput As String = String.Empty
        Dim sWert  As String = String.Empty

        While Not EOF_C()

            sInput = Input_C()
            STDK_HoleDaten(sInput, sRead, sWert)

            Select Case sRead

                ' The system keys are bit flags OR-ed into yVerw, and their values are not read.
                ' Example: BldSystem and FibSystem in the same section give 1 Or 8 = 9. Flags are
                ' only added here, never cleared.
                Case "BldSystem"
                    SSArollprof(SSAz.iRollProf).yVerw = SSArollprof(SSAz.iRollProf).yVerw Or 1

                Case "FlgSystem"
                    SSArollprof(SSAz.iRollProf).yVerw = SSArollprof(SSAz.iRollProf).yVerw Or 2

                Case "VbFlgSystem"
                    SSArollprof(SSAz.iRollProf).yVerw = SSArollprof(SSAz.iRollProf).yVerw Or 4

                Case "FibSystem"
                    SSArollprof(SSAz.iRollProf).yVerw = SSArollprof(SSAz.iRollProf).yVerw Or 8

                Case "FarbKz" '            ! Farbkennzeichen
                    SSArollprof(SSAz.iRollProf).yFarbKz = Val(sWert)

                Case "MengenEinh" '        ! Mengeneinheit
                    ' Only the value 1 is kept as 1; any other value, including empty text that
                    ' Val reads as 0, sets unit 5.
                    If Val(sWert) = 1 Then
                        SSArollprof(SSAz.iRollProf).yEinheit = 1
                    Else
                        SSArollprof(SSAz.iRollProf).yEinheit = 5
                    End If

                Case "/Verwendung"
                    Exit While

            End Select

        End While

        csFehlerzeile = lFehlerzeile
    End Sub

    '------------------------------------------------------------------------------
    ' Funktion: STDK_VerbinderKz
    '------------------------------------------------------------------------------
    '  !! Suchen Index des Verbinders aus der Tabelle
    '  > psVbKz: Bezeichnung Verbinder KZ.
    '  < Pointer Index des Verbinders aus Verbindertabelle (0: nicht vorhanden)
    '------------------------------------------------------------------------------
    Public Function STDK_VerbinderKz(psVbKz As String) As Int16

        Dim lFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6023400

        ' Stays 0 when no connector has this Kbez or when the table is empty (SSAz.iVb = 0).
        STDK_VerbinderKz = 0

        Dim iVb As Int16

        ' Linear search over the 1-based connector table; the first match wins.
        For iVb = 1 To SSAz.iVb
            If SSAverb(iVb).sKbez = psVbKz Then
                STDK_VerbinderKz = iVb
                Exit For
            End If
        Next

        csFehlerzeile = lFehlerzeile
    End Function

    '------------------------------------------------------------------------------
    ' Funktion: STDK_UfWertProfil
    '------------------------------------------------------------------------------
    '  !! Wert Unterkonstruktion Profil versorgen
    '  > piKombiNr:   Kombinations-Nummer
    '  > piAnz:       Anzahl der Elemente der Unterkonstruktion
    '  > ptUfZeile:   Struktur (Array) für Unterkonstruktionsdaten
    '  > piGlasdicke: Minimale und Maximale Glasdicke
    ' <> pbExist:     Wert vorhanden?
    ' <> ptUfDz:      Strukturen Daten für Verbundelemente
    '  < Unterkonstruktionswert Profil
    '  Bemerkung: Für Aluplus wird zusätzlich die liste für Verbundelement benutzt
    '------------------------------------------------------------------------------
    Public Function STDK_UfWertProfil(piKombiNr As Int16, _
                                      piAnz As Int16, _
                                      ByRef ptUfZeile() As UfWertAufrufListeZeile, _
                                      ByRef piGlasDicke As Int16(), _
                                      ByRef pbExist As Boolean, _
                                      ByRef ptUfDz() As UfWertDaemmzonendaten) As Single

        Dim iStdPtr As Int16
        Dim iFehler As Int16

        Dim lFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6023402

        Dim I       As Int16
        Dim J       As Int16
        Dim bGlei   As Boolean

        Dim sInfo   As String = String.Empty
        Dim sRead   As String = String.Empty
        Dim sInput  As String = String.Empty
        Dim sWert   As String = String.Empty
        Dim stVstVar As String = String.Empty

        STDK_UfWertProfil = 0
        ' The trimmed variant text is the first part of the cache key and is also what new entries
        ' store.
        stVstVar = Trim(CSaftmerk.sVstVar)
        'Liste durchlaufen und schauen ob Unterkonstruktionszeile schon dafür definert ist
        For I = 1 To SSAz.iUfListe
            ' A cached entry matches only if variant, combination number and row count are equal
            ' and every one of its rows agrees with the request.
            If SSAlisteUf(I).sVerstVar = stVstVar Then
                If SSAlisteUf(I).iKombiNr = piKombiNr Then
                    If SSAlisteUf(I).iAnz = piAnz Then
                        bGlei = True
                        For J = 1 To piAnz
                            ' An entry's rows are stored one after another in SSAzeileUf from
                            ' lStart, and ptUfZeile is 1-based, so request row J is compared with
                            ' stored row lStart + J - 1 on iWas, iStdPtr and iAufbauNr.
                            If (SSAzeileUf(SSAlisteUf(I).lStart + J - 1).iWas <> ptUfZeile(J).iWas) OrElse
                               (SSAzeileUf(SSAlisteUf(I).lStart + J - 1).iStdPtr <> ptUfZeile(J).iStdPtr) OrElse
                               (SSAzeileUf(SSAlisteUf(I).lStart + J - 1).iAufbauNr <> ptUfZeile(J).iAufbauNr) Then
                                bGlei = False
                                Exit For
                            End If
                        Next

                        'Wert für gleiche Zeile gefunden
                        If bGlei Then
                            ' For entries marked as existing with a nonzero maximum, a positive
                            ' maximum must enclose the requested range. Example: stored 4..30
                            ' serves a request for 6..24, but not one for 2..24, because 4 > 2. A
                            ' negative maximum skips the entry. A maximum of 0 accepts any
                            ' thickness.
                            If SSAlisteUf(I).bExist Then
                                If SSAlisteUf(I).iMaxGlasDicke Then
                                    If SSAlisteUf(I).iMaxGlasDicke > 0 Then
                                        If (SSAlisteUf(I).iMinGlasDicke > piGlasDicke(0)) OrElse (piGlasDicke(1) > SSAlisteUf(I).iMaxGlasDicke) Then
                                            Continue For
                                        End If
                                    Else
                                        Continue For
                                    End If
                                End If
                            Else
                                ' Entries not marked as existing match only the exact thickness
                                ' range they were created for.
                                If (SSAlisteUf(I).iGlasDickeVon <> piGlasDicke(0)) OrElse (SSAlisteUf(I).iGlasDickeBis <> piGlasDicke(1)) Then
                                    Continue For
                                End If
                            End If
                            ' Cache hit: returns the stored value and existence flag without
                            ' opening the service.
                            STDK_UfWertProfil = SSAlisteUf(I).eUf
                            pbExist = SSAlisteUf(I).bExist
                            csFehlerzeile = lFehlerzeile
                            Exit Function
                        End If
                    End If
                End If
            End If
        Next

        ' Neu anlegen im Speicher
        SSAz.iUfListe += 1
        ' Cache miss: a new list entry is added and piAnz rows are reserved after the current end.
        ' Example: with SSAz.iUfZeile = 10 and piAnz = 3, lStart becomes 11, rows 11 to 13 are
        ' used, and iUfZeile becomes 13.
        ReDim Preserve SSAlisteUf(SSAz.iUfListe)
        Utility.Initialize(SSAlisteUf)

        SSAlisteUf(SSAz.iUfListe).sVerstVar   = stVstVar
        SSAlisteUf(SSAz.iUfListe).iKombiNr    = piKombiNr
        SSAlisteUf(SSAz.iUfListe).iGlasDickeVon = piGlasDicke(0)
        SSAlisteUf(SSAz.iUfListe).iGlasDickeBis = piGlasDicke(1)
        SSAlisteUf(SSAz.iUfListe).lStart      = SSAz.iUfZeile + 1
        SSAlisteUf(SSAz.iUfListe).iAnz        = piAnz
        SSAz.iUfZeile                        += piAnz
        ReDim Preserve SSAzeileUf(SSAz.iUfZeile)
        Utility.Initialize(SSAzeileUf)

        For I = 1 To piAnz
            ' Rows are cloned so the cache keeps its own copies, independent of later changes to
            ' the caller's array.
            SSAzeileUf(SSAlisteUf(SSAz.iUfListe).lStart + I - 1) = ptUfZeile(I).Clone()
        Next

        Dim sParameter(1) As String
        Utility.Initialize(sParameter, String.Empty)

        'Gesuchte Unterkonstruktion abholen Profil
        STDK_ParameterHinzu(piKombiNr.ToString(), iStdPtr, sParameter)
        STDK_ParameterHinzu(piGlasDicke(0).ToString(), iStdPtr, sParameter)
        STDK_ParameterHinzu(piGlasDicke(1).ToString(), iStdPtr, sParameter)

        'Aluplus
        If CSaftmerk.material.IsAluPlus Then
            'Nur Breite von Verbundelement
            STDK_ParameterHinzu(LTrim(Str(ptUfDz(0).eGesamtbreite)), iStdPtr, sParameter)
            ' For AluPlus only the first composite element is sent: total width, then for each of
            ' its two parts the Kbez, the width and the negated bNichtOk flag.
            STDK_ParameterHinzu(ptUfDz(0).sKbez(0), iStdPtr, sParameter)
            STDK_ParameterHinzu(LTrim(Str(ptUfDz(0).eBreite(0))), iStdPtr, sParameter)
            STDK_ParameterHinzu(GetString(Not ptUfDz(0).bNichtOk(0)), iStdPtr, sParameter)
            STDK_ParameterHinzu(ptUfDz(0).sKbez(1), iStdPtr, sParameter)
            STDK_ParameterHinzu(LTrim(Str(ptUfDz(0).eBreite(1))), iStdPtr, sParameter)
            STDK_ParameterHinzu(GetString(Not ptUfDz(0).bNichtOk(1)), iStdPtr, sParameter)
        Else
            ' The untrimmed variant text is sent here, while the cache key uses the trimmed one.
            STDK_ParameterHinzu(CSaftmerk.sVstVar, iStdPtr, sParameter)
        End If

        'Standardvorschrift öffnen
        STDK_Service_Open(45, 3, String.Empty, iStdPtr, sParameter, sInfo, iFehler)

        ' On an open error the function returns 0. The new list entry and its copied rows stay in
        ' place, and pbExist is not changed.
        If Not (iFehler = 0) Then
            ' Fehler
            csFehlerzeile = lFehlerzeile
            Exit Function
        End If

        Do Until EOF_C()

            ' Benötigte Vorschrift abholen
            sInput = Input_C()

            ' Eingeleseenen String zerlegen
            STDK_HoleDaten(sInput, sRead, sWert)

            Select Case sRead
                Case "Exist"
                    ' Only "1" means existing; any other value stores False, both in the caller's
                    ' flag and in the cache entry.
                    pbExist = (sWert = "1")
                    SSAlisteUf(SSAz.iUfListe).bExist = pbExist
                Case "Ufwert" ' Pflichtfeld!
                    ' The value is stored in the cache entry and becomes the return value; if the
                    ' key comes more than once, the last one wins.
                    SSAlisteUf(SSAz.iUfListe).eUf = Val(sWert)
                    STDK_UfWertProfil = SSAlisteUf(SSAz.iUfListe).eUf
                Case "MinGlasdicke"
                    ' Minimum and maximum are not used in this call; they decide later cache hits
                    ' for this entry.
                    SSAlisteUf(SSAz.iUfListe).iMinGlasDicke = Val(sWert)          'min. Glasdicke [mm]
                Case "MaxGlasdicke"
                    SSAlisteUf(SSAz.iUfListe).iMaxGlasDicke = Val(sWert)          'max. Glasdicke [mm]

                Case Else
            End Select
        Loop

        ' Closed only on the success path, after the whole reply has been read.
        STDK_Service_Close(sInfo)

        csFehlerzeile = lFehlerzeile
    End Function

    '------------------------------------------------------------------------------
    ' Prozedur: STDK_BestellNrGenerierung
    '------------------------------------------------------------------------------
    '  !! Bestellnummern-Generierung Tabellen
    '------------------------------------------------------------------------------
    Public Sub STDK_BestellNrGenerierung()
        Dim iStdPtr As Int16
        Dim bSkip As Boolean

        ' Vorgabe Fehlerbehandlung
        Dim lFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6023404

        Dim sInfo   As String = String.Empty
        Dim sRead   As String = String.Empty
        Dim sInput  As String = String.Empty
        Dim sWert   As String = String.Empty
        Dim sParameter(1) As String
        Utility.Initialize(sParameter, String.Empty)

        ' In this call the last argument receives the open status, which is tested below;
        ' sHerstellerKunst selects the data, and the same value is stamped on every table read.
        STDK_Service_Open(56, 4096, CSaftmerk.sHerstellerKunst, 0, sParameter, sInfo, iStdPtr)

        ' A nonzero status is recorded with ALLG_FEHL_aufnehmen, with first argument 4 when
        ' xiProgramm is 1 and 2 otherwise, and no tables are read.
        If Not (iStdPtr = 0) Then
            ' Fehler erfz28
            If xiProgramm = 1 Then
                Call ALLG_FEHL_aufnehmen(4, 7007, 12, String.Empty, iStdPtr, False)
            Else
                Call ALLG_FEHL_aufnehmen(2, 7007, 12, String.Empty, iStdPtr, False)
            End If
            csFehlerzeile = lFehlerzeile
            Exit Sub
        End If

        Do Until EOF_C()

            ' Benötigte Vorschrift abholen (und lesen eingabe file)
            sInput = Input_C()

            If Not bSkip Then

                ' Eingeleseenen String zerlegen
                STDK_HoleDaten(sInput, sRead, sWert)

                ' Zweig in Abhängigkeit von gelesenem Stichwort
                Select Case sRead

                    Case "Ausftabelle" '      ! Input Ausfractungs Tabelle
                        ' The table reader takes lines up to "/Ausftabelle", so this loop then
                        ' goes on with the next key after the table.
                        Call STDK_BestellNrGenerierung_AusfTab()

                End Select
            End If
        Loop

        ' Service Close
        STDK_Service_Close(sInfo)

        csFehlerzeile = lFehlerzeile
    End Sub

    '------------------------------------------------------------------------------
    ' Prozedur: STDK_BestellNrGenerierung_AusfTab
    '------------------------------------------------------------------------------
    '  !! Bestellnummern-Generierung Ausfractungs Tabelle
    '------------------------------------------------------------------------------
    Public Sub STDK_BestellNrGenerierung_AusfTab()

        ' Vorgabe Fehlerbehandlung
        Dim lFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6023406

        Dim sRead  As String = String.Empty
        Dim sInput As String = String.Empty
        Dim sWert  As String = String.Empty
        Dim sHersteller As String = String.Empty
        Dim sMeldung As String = String.Empty

        ' Reads one table section; a "Tabnr" key may appear more than once, and each one starts a
        ' new table.
        Do Until EOF_C()

            sInput = Input_C()
            STDK_HoleDaten(sInput, sRead, sWert)

            Select Case sRead

                Case "Tabnr" '             ! Tabellennummer
                    'neue Tabelle (Ausf TAB)
                    SSAz.iBestTab += 1
                    ReDim Preserve SSAbestnrTab(SSAz.iBestTab)
                    Utility.Initialize(SSAbestnrTab)
                    SSAbestnrTab(SSAz.iBestTab).iTabNr   = Val(sWert)
                    SSAbestnrTab(SSAz.iBestTab).sHersteller = CSaftmerk.sHerstellerKunst
                    SSAbestnrTab(SSAz.iBestTab).iAnzV    = 0
                    SSAbestnrTab(SSAz.iBestTab).iPtrV    = SSAz.iBestVor + 1


                Case "Vorschrift" '        ! Vorschrift
                    'Vorschriften
                    'im Auftragsspeicher die neuen Werte eintragen
                    SSAbestnrTab(SSAz.iBestTab).iAnzV += 1
                    SSAz.iBestVor += 1
                    ReDim Preserve SSAbestnrVor(SSAz.iBestVor)
                    Utility.Initialize(SSAbestnrVor)

                    ' The sub-reader reads the rule's own lines from the same stream before
                    ' control comes back here.
                    STDK_BestellNrGenerierung_AusfTab_Vorschrift()

                Case "/Ausftabelle"
                    Exit Do

            End Select
        Loop

        csFehlerzeile = lFehlerzeile
    End Sub

End Module
