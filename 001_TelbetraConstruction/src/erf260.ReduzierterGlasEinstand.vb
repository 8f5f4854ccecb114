' Determines which bars and field sides lead to a reduced glass inset. It also collects the glass
' thickness ranges and side position codes that this check reads. VTMF_PruefeRedGlasEinst walks
' every field, field side, glass and glass side, and turns each side into a coded number with
' VTMF_PruefeRedGlasEinst_Nr. VTMF_PruefeRedGlasEinst_Do decodes each new number, appends one
' BSredGlas entry for it, and marks the entry reduced when a standard threshold, corner joint,
' cross bar or post connection test hits. VTMF_ReduzierterGlasEinstand later looks entries up by
' number. All routines share module-level arrays such as BSfeldueb, BSglas, BSspr, BS1prs and
' BSredGlas, and each one saves csFehlerzeile, writes its own marker value and restores the
' caller's value on every exit path.
Imports Telbetra.Construction.Types
Imports Telbetra.Construction.Elemente
Imports Telbetra.Construction.ToolExtensions

Partial Module erf260

    '-----------------------------------------------------------------------------------------------------------------------
    ' Sub: VTMF_Glasdicke_Feld
    ' Datum: 05.06.2007
    ' Parameter:    piFeldNr As Short       Feldnr
    '               piFeldIdx As Short      Feldseite
    '-----------------------------------------------------------------------------------------------------------------------
    Sub VTMF_Glasdicke_Feld(ByRef piFeldNr As Short, ByRef piFeldIdx As Short)
        ' -- Variablendeklaration --

        Dim lptr As Short, lptr0 As Short, liFibSeite As Short
        ' Holds the thickness of the most recent glass with fuptr > 0. The frame check after the
        ' loop reads this, so it sees only the last contributing glass, or 0 when none
        ' contributed.
        Dim lfGlasdickeFeld As Single

        Dim liFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6093024

        ' gptr of the given side is the entry into a circular list of glasses linked through
        ' BSglas.wptr. A value of 0 or below means the side has no glass, and nothing is changed.
        lptr0 = BSfeldueb(piFeldNr).gptr(piFeldIdx) : lptr = lptr0

        If lptr > 0 Then '1
            Do '2
                ' Glasses without fuptr are still walked, because the ring must be followed back
                ' to lptr0, but they add nothing to the range.
                If BSglasupd(lptr).fuptr > 0 Then '3
                    lfGlasdickeFeld = FLLG_HoleGlasDicke(piFeldNr, BSglasupd(lptr).fuptr, True)

                    ' eGlasdicke(side, 1) and (side, 2) form a running minimum and maximum that
                    ' are only narrowed or widened here, never reset, so their starting values
                    ' must already be in place. Example: with min 24 and max 24, a glass of 32
                    ' raises the maximum to 32 and leaves the minimum at 24.
                    If lfGlasdickeFeld < BSfeldueb(piFeldNr).eGlasdicke(piFeldIdx, 1) Then '4
                        BSfeldueb(piFeldNr).eGlasdicke(piFeldIdx, 1) = lfGlasdickeFeld
                    End If '4
                    If lfGlasdickeFeld > BSfeldueb(piFeldNr).eGlasdicke(piFeldIdx, 2) Then '5
                        BSfeldueb(piFeldNr).eGlasdicke(piFeldIdx, 2) = lfGlasdickeFeld
                    End If '5
                End If '3
                ' Advances around the glass ring; the loop ends only when wptr leads back to the
                ' starting glass.
                lptr = BSglas(lptr).wptr
            Loop While lptr <> lptr0  '2
            ' When hz has bit value 64 set, the frame record named by the character code of
            ' bldueb(1) gets its range widened by the same thickness.
            If (Asc_C(BSfeldueb(piFeldNr).hz) And 64) > 0 Then  ' --- An Rahmen anliegend ? ---
                liFibSeite = Asc_C(BSfeldueb(piFeldNr).bldueb(1))
                If lfGlasdickeFeld < BS1bldueb(liFibSeite).eGlasdicke(1) Then
                    BS1bldueb(liFibSeite).eGlasdicke(1) = lfGlasdickeFeld
                End If
                If lfGlasdickeFeld > BS1bldueb(liFibSeite).eGlasdicke(2) Then
                    BS1bldueb(liFibSeite).eGlasdicke(2) = lfGlasdickeFeld
                End If
            End If
        End If '1

        csFehlerzeile = liFehlerzeileAlt
    End Sub


    '-----------------------------------------------------------------------------------------------------------------------
    ' Sub: VTMF_LageFeldseite
    ' Datum: 05.09.95
    ' Verwendete Funktionen: P12:8614,1
    '                        VTMF_LageFeldseite_Feld
    ' Verwendung: Setzt Lage von FibFelseiten fest, noch mit Abfrage für Polygon
    ' Anmerkung: erst Feldseite1 dann Feldseite2 behandeln!!
    ' Änderung: 13.02.1996    Auch Polygonfelder auslassen
    '           18.09.1997    7 Neue Lagen
    '-----------------------------------------------------------------------------------------------------------------------
    Sub VTMF_LageFeldseite()
        ' -- Variablendeklaration --


        Dim liFeldSeite As Short   ' Indizes

        Dim liFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6093026

        ' Side 1 is always processed before side 2, and side 2 is processed only when the code of
        ' kz is above 90. The same rule decides the number of sides in VTMF_PruefeRedGlasEinst.
        For liFl As Short = 1 To BSz.feldueb
            liFeldSeite = 1            ' Immer erst Feldseite 1 rechnen
            VTMF_LageFeldseite_Feld(liFl, liFeldSeite)  ' Feldseite1

            If Asc_C(BSfeldueb(liFl).kz) > 90 Then
                liFeldSeite = 2
                VTMF_LageFeldseite_Feld(liFl, liFeldSeite)  ' Feldseite2
            End If
        Next liFl

        csFehlerzeile = liFehlerzeileAlt

    End Sub



    '-----------------------------------------------------------------------------------------------------------------------
    ' Sub: VTMF_LageFeldseite_Feld
    ' Datum: 05.09.95
    ' Verwendete Funktionen:  S1844,925
    '                         S6618,8563
    ' Verwendung: Setzt Lage von FibFelseiten fest, FibFeld evtl. bis 2 Seiten
    ' Parameter: piFeldNr As Short       Feldnummer (Fibase)
    '            piFeldIdx As Short      Feldseitenindex
    ' Anmerkung: 
    '            - <CP-NO-LONG> ist Name einer Fibase-Konstanten (Long Integer) die Länge des Namens
    '               ist der Konstante entnehmbar
    ' Änderung: 26.01.1996: Neue Feldlage 4,5,6,7  (0,1,2,3,4 reicht nicht mehr aus)
    '           18.09.1997    7 Neue Lagen
    '-----------------------------------------------------------------------------------------------------------------------
    Sub VTMF_LageFeldseite_Feld(ByRef piFeldNr As Short, ByRef piFeldIdx As Short)
        ' -- Variablendeklaration --


        Dim lptr0 As Short  ' Erster Zeiger des Rechtecks LU - im Uhrzeigersinn
        Dim lptr As Short
        Dim lbyLage As Byte

        Dim lfYmin As Single

        Dim liFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6093028    ' Merker auf Zeile

        ' fptr of the side is the entry into a circular BS1felds list. Nachfolgerflg with argument
        ' 4 steps through this list, and the same call closes the loop below.
        lptr0 = BSfeldueb(piFeldNr).fptr(piFeldIdx) : lptr = lptr0

        ' If the start side has kz bit value 4 set, both the current pointer and the stop pointer
        ' move to its successor. The ring is then walked exactly once, starting from that
        ' successor.
        If (Asc_C(BS1felds(lptr).kz) And 4) = 4 Then
            lptr = Nachfolgerflg(lptr, 4, BS1felds, False)
            lptr0 = lptr
        End If

        Do
            ' Kurs characters 1, 3/9, 5 and 7 map to fixed codes. Kurs 2, 4, 6 and 0 are split by
            ' the slope of the outer edge.
            Select Case BS1felds(lptr).kurs
                Case "1"c
                    lbyLage = 11

                    ' Annahme: Kurs 3 =  o.r. – u.l.         Kurs 9 = o.l. - u.r.
                Case "3"c, "9"c
                    lbyLage = 33

                Case "5"c
                    lbyLage = 55

                Case "7"c
                    lbyLage = 77

                ' Hier wird jetzt keine Abfrage mit linker Untergrenze gemacht, da diese durch
                ' Fensterkästen eingeführt werden kann !
                Case Else
                    ' Absolute slope dy/dx of the outer edge, rounded to three decimals. Example:
                    ' ax 0, ay 0, ex 1000, ey 400 gives 0.4, so kurs "2" yields 31; with ey 1500
                    ' the slope is 1.5 and the code is 13.
                    lfYmin = Math.Abs((BS1felds(lptr).aussen.ey - BS1felds(lptr).aussen.ay) /
                                      (BS1felds(lptr).aussen.ex - BS1felds(lptr).aussen.ax))

                    lfYmin = ALLG_Runden(lfYmin, 3)

                    Select Case BS1felds(lptr).kurs
                        Case "2"c
                            If lfYmin < 1 Then      ' Holm-Ecke
                                lbyLage = 31
                            Else                    '  Rechte-Hälfte
                                lbyLage = 13
                            End If

                        Case "4"c
                            If lfYmin < 1 Then      ' Holme Unten
                                lbyLage = 35
                            Else                    ' Rechte-Hälfte
                                lbyLage = 53
                            End If

                        Case "6"c
                            If lfYmin < 1 Then      ' Holme Unten
                                lbyLage = 75
                            Else                    'Punkt 43
                                lbyLage = 57
                            End If

                        Case "0"c
                            If lfYmin < 1 Then      ' 28.11.01
                                lbyLage = 71            ' Holme links
                            Else                    ' 28.11.01
                                lbyLage = 17            ' Holme rechts
                            End If
                        ' For any other kurs, lbyLage is left unchanged. Because it is declared
                        ' once outside the loop, the side receives the previous side's code, or 0
                        ' if it is the first side.
                        Case Else    ' Kein Kurs
                    End Select
            End Select
            ' The code is stored on the side before stepping on, so every side in the ring gets a
            ' value.
            BS1felds(lptr).yLage = lbyLage
            lptr = Nachfolgerflg(lptr, 4, BS1felds, False)
        Loop While lptr <> lptr0    ' Feldrundflaeche geschlossen?

        csFehlerzeile = liFehlerzeileAlt

    End Sub


#Region "12000er - Redgen"
    '-----------------------------------------------------------------------------------------------------------------------
    ' Date: 16.04.2013
    ' Literature: Redgen - Reduzierter Glaseinstand der 12000er Sprossen.txt
    '-----------------------------------------------------------------------------------------------------------------------
    Sub VTMF_PruefeRedGlasEinst(ByRef pbReduzierterGlasEinstand As Boolean)

        '----- Variablendeklaration 

        'Fehlerzeile anpassen
        Dim liFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6093030

        '----- Ausführbarer Code

        'Feldindizes
        Dim liFeld As Short

        'Zeiger der Feldseite
        Dim liPtrGlas As Short
        'Zeiger auf Glasseite
        Dim liPtrGlasseite As Short

        'Hilfsvariablen für Schleifenzähler
        Dim liStart As Short
        Dim liPos As Short

        'Verbund
        Dim lbVerbund As Boolean
        'Felder die die Spross' anliegen
        Dim lbFib As Boolean
        'FeldSeite
        Dim liIdxFeldSeite As Short
        Dim lbGedreht As Boolean

        ' lbVerbund is read once per field from bit value 64 of hz and is reused for all its sides
        ' and glasses.
        For liFeld = 1 To BSz.feldueb
            lbVerbund = (Asc_C(BSfeldueb(liFeld).hz) And 64) = 64

            ' One side is checked, or two when the code of kz is above 90. This matches the rule
            ' in VTMF_LageFeldseite.
            Dim schleifenVal As Short
            'Prüfen ob FibFeldseiten vorhanden sind
            If Asc_C(BSfeldueb(liFeld).kz) > 90 Then
                schleifenVal = 2
            Else
                schleifenVal = 1
            End If

            ' lbFib is True only while the second side is processed.
            For liIdxFeldSeite = 1 To schleifenVal
                'Feldseiten herausfinden die an BSFeld anliegen
                lbFib = liIdxFeldSeite = 2
                'Glasgruppe holen
                liPtrGlas = BSfeldueb(liFeld).gptr(liIdxFeldSeite)

                liPtrGlasseite = liPtrGlas

                'Alle Glaseiten durchgehen
                If liPtrGlasseite > 0 Then

                    ' The outer ring walks glasses through BSglas.wptr starting at gptr. The inner
                    ' ring walks each glass's sides through BSglasseite.wptr starting at aptr.
                    ' Both loops end only when they return to their start.
                    Do 'Kreisring
                        'Alle Seiten des Glases durchgehen
                        liStart = BSglas(liPtrGlasseite).aptr
                        liPos = liStart
                        Do 'Kreisring
                            Dim sKurs As String

                            ' The side's kurs, together with tKoord, goes to ALLG_LinksOben. Its
                            ' result selects between the left/top and right/bottom number bands in
                            ' VTMF_PruefeRedGlasEinst_Nr.
                            sKurs = BSglasseite(liPos).sKurs.ToString

                            'Linke obere Sprosse benötigt um sich eine Spross' zu merken
                            Dim lbLO As Boolean = ALLG_LinksOben(sKurs, BSglasseite(liPos).tKoord, 0, lbGedreht)


                            'Der eigentliche Redgen-Durchlauf
                            Dim liNr As Short = VTMF_PruefeRedGlasEinst_Nr(lbFib, lbVerbund, lbLO, liFeld, BSglasseite(liPos).urseite)

                            'Nummer prüfen
                            If VTMF_PruefeRedGlasEinst_Pruefen(liNr) Then

                                ' Runs only for numbers that VTMF_PruefeRedGlasEinst_Pruefen has
                                ' not yet found in BSredGlas. Several glass sides that map to the
                                ' same bar or post therefore produce a single entry.
                                Call VTMF_PruefeRedGlasEinst_Do(lbFib, lbVerbund, liFeld, liIdxFeldSeite, BSglasseite(liPos).urseite, liNr, lbLO, lbGedreht)
                            End If

                            'Nächste Seite
                            liPos = BSglasseite(liPos).wptr
                        Loop While liPos <> liStart 'Kreisring

                        'Nächstes Glas
                        liPtrGlasseite = BSglas(liPtrGlasseite).wptr
                    Loop While liPtrGlasseite <> liPtrGlas 'Kreisring

                End If
            Next liIdxFeldSeite

        Next liFeld

        'Global prüfen ob RedGlaseinstand vorhanden
        For liPos = 1 To BSz.iRedGlas
            ' Any single reduced entry sets the ByRef flag and jumps to the exit. The flag is
            ' never set to False here, so the caller's value stands when no entry is reduced.
            If (BSredGlas(liPos).bReduziert = True) Then
                'Eine True genügt wenn reduziert
                pbReduzierterGlasEinstand = True
                GoTo redgEmdeExit
            End If
        Next


' Both the full scan and the early jump end here, so csFehlerzeile is restored on either path.
redgEmdeExit:
        'Zurücksetzen für anderen Aufruf innerhalb der Prozedur.
        csFehlerzeile = liFehlerzeileAlt

    End Sub

    ''' <summary>
    ''' Decodes piNr into a position liPosHs, an end liLageHs, a signed cross search number liLageQs
    ''' and a standard pointer liDon. It then appends one BSredGlas entry with iNr = piNr. The first
    ''' check that hits marks the entry reduced and leaves the routine.
    ''' </summary>
    Sub VTMF_PruefeRedGlasEinst_Do(ByRef pbVerbund As Boolean, ByRef pbFib As Boolean, ByRef piFeldNr As Short, ByRef piFeldIdx As Short, ByRef piFeldSeite As Short, ByRef piNr As Short, ByRef pbLinksOben As Boolean, ByRef pbGedreht As Boolean)
        'Fehlerzeile anpassen
        Dim liFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6093032

        'Variablendeklarationen
        Dim liBenutzer As Short
        Dim liVariante As Short
        Dim liDon As Short
        Dim liStufe As Short
        Dim liPosHs As Short
        Dim liLageHs As Short
        Dim liLageQs As Short

        Dim eMin As Single
        Dim sKurs As String = String.Empty



        'Ist das Feld mit einem Fibase Feld verbunden, so wird die makimale Glasdicke des Fibase Feldes angenommen
        If pbFib Then
            ' When pbFib is set, the frame record named by bldueb(1) supplies index 2. Otherwise
            ' the field side supplies index 2, which is the largest thickness as widened by
            ' VTMF_Glasdicke_Feld.
            eMin = BS1bldueb(Asc_C(BSfeldueb(piFeldNr).bldueb(1))).eGlasdicke(2)
        Else
            eMin = BSfeldueb(piFeldNr).eGlasdicke(piFeldIdx, 2)
        End If


        'Stufe ermitteln
        Select Case piNr
            '20 - Zwischenpfostensprosse eMitte
            Case Is > 22000
                ' The Cases are tested from the highest threshold down, so the first matching band
                ' wins. The 22000 case also takes 27000 numbers and splits them here. Example:
                ' 27005 gives liPosHs 5, liLageHs 2, liLageQs 5005; 22005 gives 5, 1 and -5005.
                If piNr > 27000 Then
                    liPosHs = piNr - 27000
                    liLageHs = 2
                    liLageQs = 5000 + liPosHs
                Else
                    liPosHs = piNr - 22000
                    liLageHs = 1
                    liLageQs = -(5000 + liPosHs)
                End If

                'Benötigte Sprossbenutzer und Variante herausfinden

                If (Asc_C(BSspr(liPosHs).kztyp) And 128) = 128 Then
                    ' Bit value 128 of kztyp selects stage 2, otherwise stage 1. The stage indexes
                    ' the user's variant array.
                    liStufe = 2
                Else
                    liStufe = 1
                End If

                liVariante = BSsprbenutzer(SPR_IndexBenutzerAusBSspr(liPosHs)).daten.variante(liStufe)


                ' For the 22000/27000 band, the standard comes from the variant's Zwischen
                ' pointer. For the 12000/17000 band below, it comes from the user's qptr instead.
                liDon = SSKsprvar(liVariante).iStdPtr(SprossenStufe.Zwischen)
                '10 - Eckverbindungssprossen eMite
            Case Is > 12000
                If piNr > 17000 Then
                    liPosHs = piNr - 17000
                    liLageHs = 2
                    liLageQs = 5000 + liPosHs
                Else
                    liPosHs = piNr - 12000
                    liLageHs = 1
                    liLageQs = -(5000 + liPosHs)
                End If

                'Benötigte Sprossbenutzer und Variante herausfinden
                If (Asc_C(BSspr(liPosHs).kztyp) And 128) = 128 Then
                    liStufe = 2
                Else
                    liStufe = 1
                End If
                liDon = BSsprbenutzer(SPR_IndexBenutzerAusBSspr(liPosHs)).daten.qptr(liStufe)
            '6-Standardsprossen eMitte:
            Case Is > 7000
                ' In the 7000 band, liPosHs is the glass side's urseite rather than a value taken
                ' from piNr. Example: 7004 reads stdptr of BS1einl(4).
                liPosHs = piFeldSeite
                liDon = BS1einl(piNr - 7000).stdptr
            '5-Doppelsprossen eMitte:
            Case Is > 5000
                ' In the 5000 band, the field side at piNr - 5000 supplies both the position and
                ' the standard.
                liPosHs = piNr - 5000
                liDon = BS1felds(liPosHs).stdptr
                '4-LüStoSpr. links Stelle größer - rechts Stelle kleiner
            Case Is > 4000
                liLageHs = 2
                liPosHs = BS1pfueb(piNr - 4000).pnr
                ' The 4000 band reads the last part of the post, at tptr + anzt - 1. Example: tptr
                ' 10 with anzt 3 gives part 12. The 3000 band below reads the first part, at tptr.
                liDon = BS1pfteil(BS1pfueb(piNr - 4000).tptr + BS1pfueb(piNr - 4000).anzt - 1).stdptr
                '3-PFO:Zwischensprossen eMitte:
            Case Is > 3000
                liLageHs = 1
                liPosHs = BS1pfueb(piNr - 3000).pnr
                liDon = BS1pfteil(BS1pfueb(piNr - 3000).tptr).stdptr
                '2-Zwischensprossen rechte Hälfte:
            Case Is > 2000
                ' The 2000 and 1000 bands share the prs position and standard and differ only in
                ' liLageHs, 2 or 1.
                liLageHs = 2
                liPosHs = piNr - 2000
                liDon = BS1prs(piNr - 2000).stdptr
                '1-Zwischensprossen linke Hälfte:
            Case Is > 1000
                liLageHs = 1
                liPosHs = piNr - 1000
                liDon = BS1prs(piNr - 1000).stdptr
                '0 - Ecksprosse eMitte:
            Case Is > 0
                ' A piNr of 0 or below matches no Case, so liDon and liPosHs stay 0. The second
                ' Select also skips such a number, and its entry is recorded as not reduced.
                liPosHs = piNr
                liDon = BS1bld(piNr).stdptr
        End Select

        'Zählvariable erhöhen
        BSz.iRedGlas = BSz.iRedGlas + 1
        'Speicher für nächsten entsprechend anpassen
        ReDim Preserve BSredGlas(BSz.iRedGlas)
        'Speicher initialisieren
        Utility.Initialize(BSredGlas)

        'Seite freischalten
        BSredGlas(BSz.iRedGlas).iNr = piNr

        'Prüfen ob Standard zu keinem redGlasEinstand führt 
        If liDon > 0 AndAlso SSKhp(SSKhpv(liDon).iPtrHP).eRedGlasAb > 0 AndAlso SSKhp(SSKhpv(liDon).iPtrHP).eRedGlasAb <= eMin Then
            'Glaseinstand
            BSredGlas(BSz.iRedGlas).bReduziert = True
            ' Reaching this line means the standard's eRedGlasAb is positive and at most eMin, for
            ' example 24 against an eMin of 28. The entry was appended with iNr set before this
            ' test, so later duplicates are skipped in either case.
            csFehlerzeile = liFehlerzeileAlt
            Exit Sub
        End If

        'Je nach Stufe das Eingabe indizieren
        Select Case piNr
            '20 - Zwischenpfostensprosse eMitte
            '10 - Eckverbindungssprossen eMitte
            Case Is > 12000

                'Ecken auf Reduzierten Glaseinstand überprüfen
                For liBenutzer = 1 To 2
                    ' Covers every number above 12000, that is all four bar bands. Both values 1
                    ' and 2 are tried, and bit value 1 of STDK_Eckverb_RedGlasEinstand marks a
                    ' reducing corner.
                    sKurs = STDK_Eckverb_Sprosse(liPosHs, liBenutzer, BSspr, 0, False, False)
                    If STDK_Eckverb_RedGlasEinstand(sKurs) And 1 Then
                        BSredGlas(BSz.iRedGlas).bReduziert = True
                        csFehlerzeile = liFehlerzeileAlt
                        Exit Sub
                    End If
                Next liBenutzer
                ' When pbGedreht is set, the search number's sign flips, e.g. 5005 becomes -5005.
                ' A different end is then matched against the bars' verbindung entries.
                If pbGedreht Then
                    liLageQs = -liLageQs
                End If
                'Eine Querspross' prüfen
                If VTMF_ReduziertDurchQuerSprosse(pbVerbund, piFeldNr, liLageQs) Then BSredGlas(BSz.iRedGlas).bReduziert = True

            '6-Standardsprossen eMitte:
            '5-Doppelsprossen eMitte:
            Case Is > 5000
                'Eine Querspross' prüfen
                If VTMF_ReduziertDurchQuerSprosse(pbVerbund, piFeldNr, liPosHs) Then BSredGlas(BSz.iRedGlas).bReduziert = True

            '4-LüStoSpr. l Stelle größer - r Stelle kleiner
            '3-PFO:Zwischensprossen eMitte:
            '2-Zwischensprossen rechte Hälfte:
            '1-Zwischensprossen linke Hälfte:
            Case Is > 1000

                'Prüfen auf Ende oder Pfosten am Ende
                For liBenutzer = 1 To 2
                    ' Covers the 1000 to 4000 bands. Both ends of prs liPosHs are tested with
                    ' pyWas 1, which selects bit value 1 of the corner result.
                    If VTMF_ReduziertDurchAnschlussPfosten(1, liPosHs, liBenutzer) Then
                        BSredGlas(BSz.iRedGlas).bReduziert = True
                        csFehlerzeile = liFehlerzeileAlt
                        Exit Sub
                    End If
                Next liBenutzer

                ' liLageHs (1 or 2) selects the post slot of fib fields that lie along this prs.
                If VTMF_ReduziertEntlangAnlFibFelder(liPosHs, liLageHs) Then BSredGlas(BSz.iRedGlas).bReduziert = True

                '0 - Ecksprosse eMitte:
            Case Is > 0
                ' Lage 0 makes VTMF_ReduziertEntlangAnlFibFelder read the frame index
                ' BS1AnlfIdxBld instead of a post slot.
                If VTMF_ReduziertEntlangAnlFibFelder(liPosHs, 0) Then BSredGlas(BSz.iRedGlas).bReduziert = True
        End Select

        csFehlerzeile = liFehlerzeileAlt
    End Sub

    ''' <summary>
    ''' Codes one glass side from its urseite. Bands: 1000/2000 + prs, 3000/4000 + pfueb index, 5000
    ''' + field side, 7000 + insert, 12000/17000 + bar for ALLG_SprossenTyp 1, and 22000/27000 + bar
    ''' for other types. Within each pair, the lower band is used when pbLinksOben is set. A fib snr
    ''' of 1000 or less is returned unchanged.
    ''' </summary>
    Function VTMF_PruefeRedGlasEinst_Nr(ByRef pbVerbund As Boolean, ByRef pbFib As Boolean, ByRef pbLinksOben As Boolean, ByRef piFeldNr As Short, ByRef piUrseite As Short) As Short
        '----- Variablendeklaration

        'Fehlerzeile anpassen
        Dim liFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6093034

        'Element
        Dim liPfueb As Short
        Dim liPos As Short
        Dim liUrNr As Short

        '----- Ausführbarer Code

        '5000 Sprossen
        If piUrseite > 5000 Then
            'Sprossenpos.
            liPos = piUrseite - 5000

            Dim liAnzahl As Short
            Dim liErsteHsprQuer As Short
            Dim liErsteHspr As Short
            Dim liErsteSprQuer As Short
            Dim liErsteSpr As Short
            'Benutzer der Hilfssprosse
            Dim liPtrBen As Short = SPR_IndexBenutzerAusHSspr(liPos)
            Dim lbBeideRichtungen As Boolean

            'Schalterstufe der Sprosse
            Select Case BSsprbenutzer(liPtrBen).daten.typeingabe
                'Gitter
                Case 500
                    lbBeideRichtungen = False
                    ' Both directions are counted only when kz has bit values 1 and 2 both set and
                    ' both anzahl entries are positive.
                    If (Asc_C(BSsprbenutzer(liPtrBen).daten.kz) And 3) = 3 AndAlso (BSsprbenutzer(liPtrBen).daten.anzahl(1) > 0 And BSsprbenutzer(liPtrBen).daten.anzahl(2) > 0) Then
                        lbBeideRichtungen = True
                    End If

                    If lbBeideRichtungen Then
                        'Erste Sprosse je Kurs suchen
                        liErsteHspr = VTMF_PruefeRedGlasEinst_Nr_IdxSpr(pbLinksOben, True, False, True, "1", liPtrBen)
                        liErsteHsprQuer = VTMF_PruefeRedGlasEinst_Nr_IdxSpr(pbLinksOben, True, False, True, "3", liPtrBen)
                        liErsteSpr = VTMF_PruefeRedGlasEinst_Nr_IdxSpr(pbLinksOben, False, False, True, "1", liPtrBen)
                        liErsteSprQuer = VTMF_PruefeRedGlasEinst_Nr_IdxSpr(pbLinksOben, False, False, True, "3", liPtrBen)
                        liAnzahl = BSsprbenutzer(liPtrBen).daten.anzahl(1)
                        ' Helpers before the first kurs "3" helper map one to one onto kurs "1"
                        ' bars. Example: first helper 2, first bar 10, liPos 5 gives 13.
                        If liPos < liErsteHsprQuer Then
                            liUrNr = liErsteSpr + liPos - liErsteHspr
                        Else
                            ' Each cross bar accounts for anzahl(1) + 1 helpers. Example:
                            ' anzahl(1) 2, first cross helper 10, first cross bar 20, liPos 16
                            ' gives 20 + 6 \ 3 = 22.
                            liUrNr = liErsteSprQuer + (liPos - liErsteHsprQuer) \ (liAnzahl + 1)
                        End If
                    Else
                        'Erste Sprosse des Benutzers suchen
                        liErsteHspr = VTMF_PruefeRedGlasEinst_Nr_IdxSpr(pbLinksOben, True, False, False, String.Empty, liPtrBen)
                        liErsteSpr = VTMF_PruefeRedGlasEinst_Nr_IdxSpr(pbLinksOben, False, False, False, String.Empty, liPtrBen)
                        ' With a single direction the offset is linear. Example: first helper 2,
                        ' first bar 10, liPos 5 gives 13.
                        liUrNr = liErsteSpr + (liPos - liErsteHspr)
                    End If

                    'Nummer nach Sprossentyp
                    If ALLG_SprossenTyp(liUrNr) = 1 Then
                        ' Grid bars of type 1 land in 12000/17000 and all other types in
                        ' 22000/27000. VTMF_PruefeRedGlasEinst_Do decodes these bands in the same
                        ' order.
                        If pbLinksOben Then
                            liUrNr = 12000 + liUrNr
                        Else
                            liUrNr = 17000 + liUrNr
                        End If
                    ElseIf pbLinksOben Then
                        liUrNr = 22000 + liUrNr
                    Else
                        liUrNr = 27000 + liUrNr
                    End If

                'Zwischensprosse
                Case 600 To 623
                    ' Bar users typed 600 to 623 use the first bar matching the helper's kurs,
                    ' already coded by type. Any other user takes its first bar regardless of
                    ' kurs.
                    liUrNr = VTMF_PruefeRedGlasEinst_Nr_IdxSpr(pbLinksOben, False, True, True, HSspr(liPos).kurs.ToString, liPtrBen)

                'Sonstige Sprossen
                Case Else
                    liUrNr = VTMF_PruefeRedGlasEinst_Nr_IdxSpr(pbLinksOben, False, True, False, String.Empty, liPtrBen)
            End Select

        '3000 PFO/LüSto/Pfosten
        Else
            ' A side carrying inserts is coded from the topmost insert. The
            ' ALLG_SetzeHoleSchalterBldeinleger calls with 1 and with 2 bracket that lookup.
            If BS1felds(piUrseite).anzeinl > 0 Then
                'Einleger
                ALLG_SetzeHoleSchalterBldeinleger(1, False)

                liUrNr = ALLG_EINL_ObersterEinleger(pbVerbund, piFeldNr, piUrseite, 0, BS1fz.einlf + 1, BS1bld, BS1felds, BS1einlf, BS1einl, True, False, 0)

                ALLG_SetzeHoleSchalterBldeinleger(2, True)

                ' Shifts insert results above 5000 into the 7000 band, so _Do reads them from
                ' BS1einl instead of treating them as field sides. Example: 5004 becomes 7004.
                If liUrNr > 5000 Then
                    liUrNr = 7000 + (liUrNr - 5000)
                End If
            ElseIf pbFib Then

                'Fib_Nr setzen -> BSFeld
                liUrNr = BSurfelds(BS1felds(piUrseite).snr).snr

                ' snr values above 1000 name a prs. If its stdptr is above 5000 it is treated as a
                ' post and recoded by its pfueb index; otherwise it stays in the 1000/2000 bands.
                If liUrNr > 1000 Then

                    'Feldseite hat sich als Mitbewohner eingetragen
                    liPos = liUrNr - 1000

                    'Ist es ein Pfosten oder Querprofil
                    If BS1prs(liPos).stdptr > 5000 Then

                        'Ist es Links oder Rechts
                        For liPfueb = 1 To BS1z.pfu
                            ' The first pfueb with this pnr wins. If none matches, liUrNr keeps
                            ' 1000 + pos.
                            If BS1pfueb(liPfueb).pnr = liPos Then
                                If pbLinksOben Then
                                    liUrNr = 3000 + liPfueb
                                Else
                                    liUrNr = 4000 + liPfueb
                                End If
                                Exit For
                            End If
                        Next
                    Else
                        If pbLinksOben Then
                            liUrNr = 1000 + liPos 'prs= 1000 + pos Prs
                        Else
                            liUrNr = 2000 + liPos 'prs= 2000 + pos Prs
                        End If
                    End If
                End If
            Else
                ' Plain field sides are coded as 5000 + position, which _Do reads from BS1felds.
                liUrNr = 5000 + piUrseite 'Feld = 5000 + Feldpos
            End If
        End If

        'Rückgabe
        VTMF_PruefeRedGlasEinst_Nr = liUrNr

        'Zurücksetzen
        csFehlerzeile = liFehlerzeileAlt

    End Function

    ''' <summary>
    ''' Returns the first helper or bar index belonging to piPtrBen, filtered by kurs only when
    ''' pbMitKurs is set. With pbMitTyp the bar index is coded into the 12000 to 27000 bands. The
    ''' result is 0 when nothing matches.
    ''' </summary>
    Function VTMF_PruefeRedGlasEinst_Nr_IdxSpr(ByVal pbLinksOben As Boolean, ByVal pbHsprosse As Boolean, ByVal pbMitTyp As Boolean, ByVal pbMitKurs As Boolean, ByVal psKurs As String, ByVal piPtrBen As Integer) As Short
        '----- Variablendeklaration
        Dim liFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6093036

        'Zählvariable
        Dim liPos As Short
        Dim liRet As Short

        '----- Execute
        'Je nach Spige suchen
        If pbHsprosse Then
            'Hilfsspross'
            For liPos = 1 To BSz.Hsprosse
                If SPR_IndexBenutzerAusHSspr(liPos) = piPtrBen AndAlso (Not pbMitKurs Or (pbMitKurs And HSspr(liPos).kurs = psKurs)) Then
                    liRet = liPos
                    Exit For
                End If
            Next liPos
        Else
            'Einzelsprosse
            For liPos = 1 To BSz.sprosse
                'Gefunden/Richtiger Typ? Oder keine Hilfsspross'?
                If SPR_IndexBenutzerAusBSspr(liPos) = piPtrBen AndAlso (Not pbMitKurs Or (pbMitKurs And BSspr(liPos).kurs = psKurs)) Then
                    'Mit Typst odeer ohne?
                    If pbMitTyp Then
                        ' Same type and pbLinksOben coding as in VTMF_PruefeRedGlasEinst_Nr, so
                        ' numbers from either path compare equal in BSredGlas.
                        If ALLG_SprossenTyp(liPos) = 1 Then
                            If pbLinksOben Then
                                liRet = 12000 + liPos
                            Else
                                liRet = 17000 + liPos
                            End If
                        Else
                            If pbLinksOben Then
                                liRet = 22000 + liPos
                            Else
                                liRet = 27000 + liPos
                            End If
                        End If
                    Else
                        liRet = liPos
                    End If
                    Exit For
                End If
            Next liPos
        End If

        'Rückgabe
        VTMF_PruefeRedGlasEinst_Nr_IdxSpr = liRet

        'Zurücksetzen
        csFehlerzeile = liFehlerzeileAlt

    End Function

    ''' <summary>
    ''' Returns True only when no BSredGlas entry carries piNr yet, using a linear scan over
    ''' BSz.iRedGlas entries.
    ''' </summary>
    Function VTMF_PruefeRedGlasEinst_Pruefen(ByRef piNr As Short) As Boolean
        '----- Variablendeklaration

        'Fehlerzeile anpassen
        Dim liFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6093038

        'Zählvariable
        Dim liPos As Short


        '----- Ausführbarer Code

        'Standardannahme
        VTMF_PruefeRedGlasEinst_Pruefen = True

        'Vorhandene Nummern suchen
        For liPos = 1 To BSz.iRedGlas
            If BSredGlas(liPos).iNr = piNr Then
                VTMF_PruefeRedGlasEinst_Pruefen = False
                Exit For
            End If
        Next liPos

        'Zurücksetzen
        csFehlerzeile = liFehlerzeileAlt

    End Function

    ''' <summary>
    ''' Checks one end (piLage 1 or 2) of prs piNr. When nothing is attached there, the corner joint
    ''' at that end is fetched through vbptr, and pyWas selects which bit of the corner result
    ''' counts.
    ''' </summary>
    Function VTMF_ReduziertDurchAnschlussPfosten(ByRef pyWas As Byte, ByRef piNr As Short, ByRef piLage As Short) As Boolean


        '----- Variablendeklaration

        'Fehlerzeile anpassen
        Dim liFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6093040

        'Hilfsvariable
        Dim aliLage(2) As Short
        'Verbundstring
        Dim sKurs As String = String.Empty


        '----- Execute

        'Standardannahme
        VTMF_ReduziertDurchAnschlussPfosten = False

        'Das Array wird gebraucht um zu unterscheiden ob Links- oder Rechts angeschlossen wird
        aliLage(1) = 3
        ' Two bits per end: mask 3 for end 1, mask 12 for end 2.
        aliLage(2) = 12

        'Prüfen ob was angeschlossen ist 
        '0 - Nichts
        '2 - Pfosten
        Select Case (Asc_C(BS1prs(piNr).hz) And aliLage(piLage))
            ' Only a masked value of 0 leads to the corner test. Masked values of 2 and 3, and any
            ' other non-zero value, leave the result False. Example: hz code 5 at end 1 gives 5
            ' And 3 = 1, so the result is False.
            Case 0
                'Eckverbindung holen
                sKurs = STDK_Eckverb_Get(BS1iverb(BS1prs(piNr).vbptr(piLage)).ptr, 1)

                'Wenn es sich um den richtigen Anschluss handelt
                If STDK_Eckverb_RedGlasEinstand(sKurs) And pyWas Then
                    VTMF_ReduziertDurchAnschlussPfosten = True
                End If
            Case 2
            Case 3

        End Select

        'Zurücksetzen
        csFehlerzeile = liFehlerzeileAlt

    End Function

    Function VTMF_ReduziertDurchQuerSprosse(ByRef pbVerbund As Boolean, ByRef piFeldNr As Short, ByRef piSuchNr As Short) As Boolean
        '----- Variablendeklaration

        'Fehlerzeile anpassen
        Dim liFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6093042

        Dim liPosSpr As Short
        Dim liStufe As Short
        Dim liVerb As Short
        Dim liRechts As Short

        'Verbundstring
        Dim sKurs As String = String.Empty

        '----- Execute

        If pbVerbund Then
            ' Compared below with bit value 32 of each bar's kz. Bars are thereby limited to those
            ' whose bit matches the pbVerbund state.
            liRechts = 32
        Else
            liRechts = 0
        End If

        'Alle Sprossen durchsuchen
        For liPosSpr = 1 To BSz.sprosse
            'Keine Hilfssprossen

            If BSspr(liPosSpr).kz <> "F" And Asc_C(Left(BSspr(liPosSpr).feldnr.ToString, 1)) = piFeldNr And (Asc_C(BSspr(liPosSpr).kz) And 32) = liRechts Then
                ' Bars reaching this test have already passed the filter above: kz is not "F", the
                ' first character of feldnr has the code piFeldNr, and kz bit 32 matches liRechts.
                ' Of those, only ALLG_SprossenTyp below 3 go on to the connection check.
                If ALLG_SprossenTyp(liPosSpr) < 3 Then

                    'Verbindungen der Sprosse bis zur letzen benutzten Stufe überprüfen
                    For liStufe = 1 To 2

                        'Für die Ecken am Anfang und am Ende hat die Sprosse eine Verbindung
                        For liVerb = 1 To 2
                            ' verbindung holds, per end and stage, the number each bar end is
                            ' joined to. A match whose corner result has bit value 2 set ends the
                            ' search with True.
                            If BSspr(liPosSpr).verbindung(liVerb, liStufe) = piSuchNr Then
                                'Ecke berechnen
                                sKurs = STDK_Eckverb_Sprosse(liPosSpr, liStufe, BSspr, 0, False, False)
                                If STDK_Eckverb_RedGlasEinstand(sKurs) And 2 Then
                                    VTMF_ReduziertDurchQuerSprosse = True
                                    csFehlerzeile = liFehlerzeileAlt
                                    Exit Function
                                End If
                            End If
                        Next liVerb

                    Next liStufe
                End If
            End If
        Next liPosSpr

        ' Reached only when no end of any filtered bar hit.
        VTMF_ReduziertDurchQuerSprosse = False

        'Zurücksetzen
        csFehlerzeile = liFehlerzeileAlt

    End Function

    ''' <summary>
    ''' Collects the fib fields lying along a frame element (piLage 0) or along one end of a post.
    ''' For each field with bit value 64 in hz, it tests cross bars and the posts before and after
    ''' the field side, stopping at the first hit.
    ''' </summary>
    Function VTMF_ReduziertEntlangAnlFibFelder(ByRef piNr As Short, ByRef piLage As Short) As Boolean
        Dim liFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6093044

        Dim liPos As Short
        Dim liFeldNr As Short
        Dim liFeldSeite As Short
        Dim liPosPf As Short
        Dim liLagePf As Short
        Dim liMax As Short
        Dim laAnl(1) As AnliegendeFelderErf
        ' If no index block has entries, liMax stays 0 and the scan loop below is skipped, giving
        ' False.
        Utility.Initialize(laAnl)


        VTMF_ReduziertEntlangAnlFibFelder = False

        If piLage = 0 Then
            If BS1AnlfIdxBld(piNr).iAnzFeld > 0 Then
                liMax = BS1AnlfIdxBld(piNr).iAnzFeld
                ReDim laAnl(liMax)
                Utility.Initialize(laAnl)
                For liPos = 1 To liMax
                    laAnl(liPos) = BS1AnlfBld(BS1AnlfIdxBld(piNr).iPtrDaten + liPos - 1).Clone
                Next liPos
            End If
        Else
            ' Posts use two index slots each. Example: piNr 3 with piLage 2 reads slot (3 - 1) * 2
            ' + 2 = 6.
            If BS1AnlfIdxPf((piNr - 1) * 2 + piLage).iAnzFeld > 0 Then
                liMax = BS1AnlfIdxPf((piNr - 1) * 2 + piLage).iAnzFeld
                ReDim laAnl(liMax)
                Utility.Initialize(laAnl)
                For liPos = 1 To liMax
                    ' Copies iAnzFeld consecutive records starting at iPtrDaten, cloned so the
                    ' local list is separate from the shared array.
                    laAnl(liPos) = BS1AnlfPf(BS1AnlfIdxPf((piNr - 1) * 2 + piLage).iPtrDaten + liPos - 1).Clone
                Next liPos
            End If
        End If

        'Feld durchlaufen
        For liPos = 1 To liMax
            'Nur Felder die einen Verbund haben sind interessant
            If (Asc_C(BSfeldueb(laAnl(liPos).iFeldNr).hz) And 64) = 64 Then

                'Eventuell befindet sich in der lage liegend  eine Querspross'

                'Auf Verbundsprossen bis links untere Seite prüfen
                If VTMF_ReduziertDurchQuerSprosse(False, laAnl(liPos).iFeldNr, laAnl(liPos).iFeldSeite) Then
                    VTMF_ReduziertEntlangAnlFibFelder = True
                    Exit For
                End If

                'Vorgänger der Feldseite(mit 4er-Dreh. nehmen - Gedrehte Fenster)
                liFeldSeite = laAnl(liPos).iFeldSeite
                ' Looks at the predecessor of the field side. A BSurfelds snr above 1000 marks it
                ' as a post at position snr - 1000.
                liFeldNr = Vorgaengerflg(liFeldSeite, 4, BS1felds)
                'Ist es ein Pfosten(Durchlaufen)?
                If BSurfelds(BS1felds(liFeldNr).snr).snr > 1000 Then
                    liPosPf = BSurfelds(BS1felds(liFeldNr).snr).snr - 1000
                    ' VTMF_ReduziertEntlangAnlFibFelder_LagePf finds which end of that post is
                    ' joined to this field side. It returns 0 when neither end is, and the post
                    ' test is then skipped.
                    liLagePf = VTMF_ReduziertEntlangAnlFibFelder_LagePf(laAnl(liPos).iFeldSeite, liPosPf)

                    'Wenn Pfosten Anschluss, prüfen ob RedGlaseinstand
                    If liLagePf > 0 Then
                        ' pyWas 2 tests bit value 2 of the corner result, unlike the value 1 used
                        ' by _Do.
                        If VTMF_ReduziertDurchAnschlussPfosten(2, liPosPf, liLagePf) Then
                            VTMF_ReduziertEntlangAnlFibFelder = True
                            Exit For
                        End If
                    End If
                End If
                'Nachfolger der Feldseite(mit 4er-Dreh. nehmen - Gedrehte Fenster)
                liFeldNr = Nachfolgerflg(laAnl(liPos).iFeldSeite, 4, BS1felds, False)
                'Ist es ein Pfosten(Wenn dreh)?
                If BSurfelds(BS1felds(liFeldNr).snr).snr > 1000 Then
                    'Pfostensuchnr
                    liPosPf = BSurfelds(BS1felds(liFeldNr).snr).snr - 1000

                    'Pfosten liegend oder stehend
                    liLagePf = VTMF_ReduziertEntlangAnlFibFelder_LagePf(laAnl(liPos).iFeldSeite, liPosPf)
                    ' Wenn Pfosten Anschluss, prüfen ob RedGlaseinstand
                    If liLagePf > 0 Then
                        ' Same post test for the successor side, so a field side can be reduced by
                        ' a post at either neighbour.
                        If VTMF_ReduziertDurchAnschlussPfosten(2, liPosPf, liLagePf) Then
                            VTMF_ReduziertEntlangAnlFibFelder = True
                            Exit For
                        End If
                    End If
                End If
            End If
        Next liPos

        csFehlerzeile = liFehlerzeileAlt
    End Function

    ''' <summary>
    ''' Returns 1 or 2 for the first end of post piPnr whose hz bits are clear, whose vbptr is set,
    ''' and whose joint names the snr of field side piIdx in tnr(1) or tnr(2). Returns 0 when no end
    ''' qualifies.
    ''' </summary>
    Function VTMF_ReduziertEntlangAnlFibFelder_LagePf(ByRef piIdx As Short, ByRef piPnr As Short) As Short
        Dim liFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6093046

        Dim liSuch As Short
        Dim liLage As Short
        Dim laiSuchLage(2) As Short


        'Standardannahme
        VTMF_ReduziertEntlangAnlFibFelder_LagePf = 0
        'Nummer der Fibzifferngruppe
        liSuch = BSurfelds(BS1felds(piIdx).snr).snr


        'Prüfen ob Pfosten liegnd

        laiSuchLage(1) = 3
        laiSuchLage(2) = 12

        ' End 1 is tested before end 2, so end 1 wins when both would match.
        For liLage = 1 To 2

            'Pfostenanscluss' horizontal
            If (Asc_C(BS1prs(piPnr).hz) And laiSuchLage(liLage)) = 0 Then
                'und auch definiert?
                If BS1prs(piPnr).vbptr(liLage) > 0 Then
                    'Ist es die gesuchte Fib-Ziffer?
                    If BS1iverb(BS1prs(piPnr).vbptr(liLage)).tnr(1) = liSuch Or BS1iverb(BS1prs(piPnr).vbptr(liLage)).tnr(2) = liSuch Then
                        VTMF_ReduziertEntlangAnlFibFelder_LagePf = liLage
                        Exit For
                    End If
                End If
            End If
        Next liLage

        csFehlerzeile = liFehlerzeileAlt

    End Function

    ''' <summary>
    ''' Looks up the first BSredGlas entry with iNr equal to piNr and returns its flag. Numbers that
    ''' were never recorded give False.
    ''' </summary>
    Function VTMF_ReduzierterGlasEinstand(ByVal piNr As Integer) As Boolean
        '----- Variablendeklaration
        'Fehlerzeile anpassen
        Dim liFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6093048

        'Zählvariable
        Dim liPos As Short

        '----- Ausführbarer Code

        'Standardannahme
        VTMF_ReduzierterGlasEinstand = False

        'Vorhandene Nummern suchen
        For liPos = 1 To BSz.iRedGlas
            If BSredGlas(liPos).iNr = piNr Then
                VTMF_ReduzierterGlasEinstand = BSredGlas(liPos).bReduziert
                Exit For
            End If
        Next liPos

        'Zurücksetzen
        csFehlerzeile = liFehlerzeileAlt
    End Function
#End Region


    ' 27.09.2011 - Fehler vor. SSK 07tv
    Sub VTMF_setzeBitSprosseVorhanden(ByRef piDummy As Short)
        ' -- Variablendeklaration --
        Dim liFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6093050

        Dim liPtr As Short
        Dim liFeldNr As Short

        ' ALLG_SetzeBit is first called with 128 and 0 for every field, so only fields reached in
        ' the second loop get the call with 1.
        For liPtr = 1 To BSz.feldueb
            ALLG_SetzeBit(BSfeldueb(liPtr).jz, 128, 0)
        Next liPtr

        ' bis SSK 07tv
        For liPtr = 1 To BSz.sprosse
            ' Only bars with kz not "F" and kz bit 32 clear count. Their field is named by the
            ' code of the first character of feldnr.
            If BSspr(liPtr).kz <> "F" And (Asc_C(BSspr(liPtr).kz) And 32) = 0 Then
                liFeldNr = Asc_C(Mid(BSspr(liPtr).feldnr.ToString, 1, 1))
                ALLG_SetzeBit(BSfeldueb(liFeldNr).jz, 128, 1)
            End If
        Next liPtr
        csFehlerzeile = liFehlerzeileAlt

    End Sub

End Module
