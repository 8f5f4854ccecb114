' Computes glazing allowances, program numbers and sketch names for frame, sash and insert
' profiles, and maintains the glass thicknesses stored on the construction data. STDH_HoleFalzWert
' and STDH_HoleFalzSkizzePgmNr follow the same path. They decode the field from piFeldNr, take a
' glass thickness and a row range from the profile record, optionally subtract the aluminium
' correction, pick the first matching SSHgdt row, and then adjust the profile's base value with
' that row. STDH_HoleEinstandKopplungEinleger derives these arguments for one insert.
' STDH_VglTabDicken caches one SSHvgldicken entry per comparison-table number, filled record by
' record through STDH_VglTabDicken_PruefeGlasleiste. On each normal exit, every routine restores
' the caller's csFehlerzeile, which it had replaced with its own code.
Imports Telbetra.Construction.Types
Imports Telbetra.Construction.Text

Partial Public Module Erf122
    ''' <summary>
    ''' Returns a Single for the profile record piIdx, chosen by piWas and piWo. The field's glass
    ''' thickness, optionally reduced by the aluminium correction, selects the first matching SSHgdt
    ''' row in the record's range. That row then corrects the base value, adds to it or supplies it
    ''' outright. With no field, no thickness or no matching row, only the base value is returned;
    ''' for requests 7 and 8 that means 0.
    ''' </summary>
    Public Function STDH_HoleFalzWert(piWas As Short, piWo As Short, piFeldNr As Short, ByVal pbVerbund As Boolean, ByVal piIdx As Integer, _
                                      Optional ByVal piKennIdx As Short = 0,
                                      Optional ByVal piIdxVar As Short = 0, Optional piIdxBen As Short = 0,
                                      Optional pbHSprosse As Boolean = False,
                                      Optional ByRef peKorrGlasDicke As Single = 0) As Single
        'piWas: 1-Glas, 2-Leiste, 3-Dichtung, 4-Feder, 5-Falz od. mit/ohne-Kette,
        '       6-Anfr. Zugabe Hobel
        '       7=Anfr. Zugabe Endprof.
        '       8=Anfrage Holefalzwert
        'piWo: 1-Fenster, 2-Blend, 3-Einlage, 4=feste Einlage
        'piFeldNr: Feldnummer absteigend
        '          ggfs. + 1000 bei horiz. Feldteilung
        'pbVerbund: Verbundbetrieb true/false
        'piIdx: Index zu SSHflgi, SSHbldi, Index zu SSHfeinla
        'piKennIdx: Index zu SSHholzprofkenn
        'piIdxVar: variablen Index des nächst anliegenden Bendbreite
        'piIdxBen(neu)

        Dim lSicherFehlerzeile As Integer

        Dim liZaehl, liAnz As Short
        Dim liDicke As Short
        Dim lbGefunden, bHorizontal As Boolean
        Dim liLageHalter, liLageBlend, liArtblend, liArtBlend2 As Short
        Dim lrGlasdicke, lrKorrGd As Single
        Dim liIndexGd As Short

        lSicherFehlerzeile = csFehlerzeile
        csFehlerzeile = 6030048

        ' Stays 0 for piWas/piWo combinations not handled below, and for requests 7 and 8 when no
        ' row matches.
        STDH_HoleFalzWert = 0.0!

        ' With piFeldNr 0 or negative, thickness and row range stay 0, so the scan is skipped.
        If piFeldNr > 0 Then

            ' Values above 1000 mark a horizontally divided field: 1003 gives field 3, horizontal.
            ' Below 1000, bit 64 of the field's hz character decides.
            If piFeldNr > 1000 Then
                liLageHalter = piFeldNr - 1000
                bHorizontal = True
            Else
                liLageHalter = piFeldNr
                bHorizontal = (Asc_C(BSfeldueb(liLageHalter).hz) And 64) = 64
            End If
            ' The first character of bldueb selects the BS1bldueb entry that supplies the frame
            ' thickness.
            liArtblend2 = Asc_C(BSfeldueb(liLageHalter).bldueb(1))
            Select Case piWo
                Case 2, 4       'Blend,feste Einlage
                    ' Frame and fixed insert get a thickness and row range only for horizontal
                    ' fields; otherwise lrGlasdicke stays 0 and no row can match.
                    If bHorizontal Then
                        ' Request 8 reads the thickness from the field record instead of the
                        ' BS1bldueb entry.
                        If piWas = 8 Then
                            lrGlasdicke = BSfeldueb(liLageHalter).eGlasdicke(1, 2)
                        Else
                            lrGlasdicke = BS1bldueb(liArtblend2).eGlasdicke(2)
                        End If

                        If piWo = 2 Then
                            liAnz = SSHbldi(piIdx).iAnzGd
                            liZaehl = SSHbldi(piIdx).iStartGd
                        Else
                            liAnz = SSHfeinla(piIdx).iAnzGd
                            liZaehl = SSHfeinla(piIdx).iStartGd
                        End If
                    End If
                Case 3, 1       'Einlage,flg.Flügel,
                    ' pbVerbund chooses between the two thickness rows stored on the field.
                    If pbVerbund Then
                        lrGlasdicke = BSfeldueb(liLageHalter).eGlasdicke(2, 2)
                    Else
                        lrGlasdicke = BSfeldueb(liLageHalter).eGlasdicke(1, 2)
                    End If
                    If piWo = 1 Then    'Flügel
                        liZaehl = SSHflgi(piIdx).iStartGd
                        liAnz = SSHflgi(piIdx).iAnzGd
                    Else
                        liZaehl = SSHfeinla(piIdx).iStartGd
                        liAnz = SSHfeinla(piIdx).iAnzGd
                    End If
            End Select
        End If

        ' Glasdicke korrigieren wenn mit Aluprofil gearbeitet wird
        If CSaftmerk.bAluGlasDickeKorrektur Then
            ' The correction needs a thickness and a nonzero piKennIdx; the reduced thickness is
            ' what the row scan compares.
            If lrGlasdicke > 0.0! Then
                ' Mit Aluprofil gearbeitet?
                If piKennIdx <> 0 Then
                    Select Case piWo
                        Case 1, 2, 3, 4
                            ' peKorrGlasDicke is ByRef and only ever raised, so the caller
                            ' collects the largest correction over several calls and must set its
                            ' start value.
                            lrKorrGd = STDK_KorrekturGlasdickeBeiHolzAlu(liLageHalter, piKennIdx, piIdxVar, 0, pbHSprosse)
                            ' Maximal aufgetretenen Wert feststellen
                            If lrKorrGd > peKorrGlasDicke Then peKorrGlasDicke = lrKorrGd
                            lrGlasdicke -= lrKorrGd
                        Case Else

                    End Select
                End If
            End If
        End If

        ' liIndexGd 0 means no match, and every use below tests > 0, so row 0 of SSHgdt can never
        ' be selected.
        lbGefunden = False
        liIndexGd = 0

        If lrGlasdicke > 0.0 Then
            ' The end bound is evaluated once from the start value: start 5 with count 3 scans
            ' rows 5, 6 and 7, and a count of 0 scans nothing.
            For liZaehl = liZaehl To liZaehl + liAnz - 1
                ' iOpDicke names how the field thickness is compared with the row's eGlasDicke,
                ' and the first row that passes wins. Thickness 24 against a row with op 0 and
                ' value 28 matches, because 24 < 28.
                Select Case SSHgdt(liZaehl).iOpDicke
                    Case 0  'kleiner
                        If lrGlasdicke < SSHgdt(liZaehl).eGlasDicke Then lbGefunden = True
                    Case 1  'groesser
                        If lrGlasdicke > SSHgdt(liZaehl).eGlasDicke Then lbGefunden = True
                    Case 2  'kleiner gleich
                        If lrGlasdicke <= SSHgdt(liZaehl).eGlasDicke Then lbGefunden = True
                    Case 3  'groesser gleich
                        If lrGlasdicke >= SSHgdt(liZaehl).eGlasDicke Then lbGefunden = True
                    Case 4  'gleich
                        ' Equality allows 0.01 because the Single thickness may carry rounding
                        ' after the correction; 'ungleich' compares exactly.
                        If Math.Abs(lrGlasdicke - SSHgdt(liZaehl).eGlasDicke) < 0.01 Then lbGefunden = True
                    Case 5  'ungleich
                        If lrGlasdicke <> SSHgdt(liZaehl).eGlasDicke Then lbGefunden = True
                End Select
                If lbGefunden Then
                    liIndexGd = liZaehl
                    Exit For
                End If
            Next
        End If

        ' Each branch takes the base value from the profile record of piIdx: SSHbldi for frame,
        ' SSHflgi for sash, SSHfeinla otherwise.
        Select Case piWo                 'modellabhaengig
            Case 2  'Zuschlag Dichtungsnut, Federnut fuer Blend
                Select Case piWas
                    Case 1  'Zuschlag Dichtungsnut rahmenseitig
                        STDH_HoleFalzWert = SSHbldi(piIdx).eGlas
                        ' Requests 1 to 5 each test their own iAuswahlMass bit (2, 4, 8, 16, 32)
                        ' before subtracting eKorrMass, so a negative eKorrMass enlarges the
                        ' value. Base 10 with bit 2 set and eKorrMass 1.5 gives 8.5.
                        If liIndexGd > 0 And (SSHgdt(liIndexGd).iAuswahlMass And 2) > 0 Then 'Korrekturwert addieren oder abziehen
                            STDH_HoleFalzWert -= SSHgdt(liIndexGd).eKorrMass
                        End If
                    Case 2  'Zuschlag Dichtungsnut blendenbreitenseitig
                        STDH_HoleFalzWert = SSHbldi(piIdx).eglasl
                        If liIndexGd > 0 And (SSHgdt(liIndexGd).iAuswahlMass And 4) > 0 Then 'Korrekturwert addieren oder abziehen
                            STDH_HoleFalzWert -= SSHgdt(liIndexGd).eKorrMass
                        End If
                    Case 3  'Zuschlag Dichtungsnut beidseitig
                        STDH_HoleFalzWert = SSHbldi(piIdx).eglasd
                        If liIndexGd > 0 And (SSHgdt(liIndexGd).iAuswahlMass And 8) > 0 Then 'Korrekturwert addieren oder abziehen
                            STDH_HoleFalzWert -= SSHgdt(liIndexGd).eKorrMass
                        End If
                    Case 4  'Zuschlag Federnut
                        STDH_HoleFalzWert = SSHbldi(piIdx).eglasf
                        If liIndexGd > 0 And (SSHgdt(liIndexGd).iAuswahlMass And 16) > 0 Then 'Korrekturwert addieren oder abziehen
                            STDH_HoleFalzWert -= SSHgdt(liIndexGd).eKorrMass
                        End If
                    Case 5  'Falz
                        STDH_HoleFalzWert = SSHbldi(piIdx).sFalz
                        If liIndexGd > 0 And (SSHgdt(liIndexGd).iAuswahlMass And 32) > 0 Then 'Korrekturwert addieren oder abziehen
                            STDH_HoleFalzWert -= SSHgdt(liIndexGd).eKorrMass
                        End If
                        'Zugabe für HOBEL
                    Case 6  'Zuschlag Hobel rahmenseitig
                        ' The hobel allowance is added with no iAuswahlMass bit test.
                        STDH_HoleFalzWert = SSHbldi(piIdx).eZuBrHobel
                        If liIndexGd > 0 Then 'zus.Zugabe für Hobelbreite addieren
                            STDH_HoleFalzWert += SSHgdt(liIndexGd).eZugabeHobel
                        End If
                    ' Requests 7 and 8 have no base value and depend entirely on a matched row.
                    Case 7  'Zugabe für Endprofil
                        If liIndexGd > 0 Then 'Zugabe für Endprofil ausgeben
                            STDH_HoleFalzWert = SSHgdt(liIndexGd).eZugabeEndprofil
                        End If
                    Case 8 'Holefalzwert
                        If liIndexGd > 0 Then
                            ' The matched row and the possibly reduced thickness go to
                            ' STDH_HoleFalzWert_Formel.
                            STDH_HoleFalzWert = STDH_HoleFalzWert_Formel(liIndexGd, lrGlasdicke)
                        End If
                End Select
            Case 1  'Flügel
                Select Case piWas
                    Case 1  'Zuschlag Dichtungsnut
                        STDH_holeFalzWert = SSHflgi(piIdx).eGlas
                        If liIndexGd > 0 AndAlso (SSHgdt(liIndexGd).iAuswahlMass And 2) > 0 Then 'Korrekturwert addieren oder abziehen
                            STDH_HoleFalzWert -= SSHgdt(liIndexGd).eKorrMass
                        End If

                    Case 2  'Zuschlag Dichtungsnut
                        STDH_HoleFalzWert = SSHflgi(piIdx).eglasl
                        If liIndexGd > 0 AndAlso (SSHgdt(liIndexGd).iAuswahlMass And 4) > 0 Then 'Korrekturwert addieren oder abziehen
                            STDH_HoleFalzWert -= SSHgdt(liIndexGd).eKorrMass
                        End If

                    Case 3  'Zuschlag Dichtungsnut
                        STDH_HoleFalzWert = SSHflgi(piIdx).eglasd
                        If liIndexGd > 0 AndAlso (SSHgdt(liIndexGd).iAuswahlMass And 8) > 0 Then 'Korrekturwert addieren oder abziehen
                            STDH_HoleFalzWert -= SSHgdt(liIndexGd).eKorrMass
                        End If

                    Case 4  'Zuschlag Federnut
                        STDH_holeFalzWert = SSHflgi(piIdx).eglasf
                        If liIndexGd > 0 AndAlso (SSHgdt(liIndexGd).iAuswahlMass And 16) > 0 Then 'Korrekturwert addieren oder abziehen
                            STDH_HoleFalzWert -= SSHgdt(liIndexGd).eKorrMass
                        End If

                    Case 5  'Zuschlag Kette
                        STDH_holeFalzWert = SSHflgi(piIdx).emkette
                        If liIndexGd > 0 AndAlso (SSHgdt(liIndexGd).iAuswahlMass And 32) > 0 Then 'Korrekturwert addieren oder abziehen
                            STDH_HoleFalzWert -= SSHgdt(liIndexGd).eKorrMass
                        End If
                    Case 6  'Zuschlag Hobel rahmenseitig
                        STDH_HoleFalzWert = SSHflgi(piIdx).eZuBrHobel
                        If liIndexGd > 0 Then 'zus.Zugabe für Hobelbreite addieren
                            STDH_HoleFalzWert += SSHgdt(liIndexGd).eZugabeHobel
                        End If
                    Case 7  'Zugabe für Endprofil
                        If liIndexGd > 0 Then 'Zugabe für Endprofil ausgeben
                            STDH_HoleFalzWert = SSHgdt(liIndexGd).eZugabeEndprofil
                        End If
                    Case 8 'Holefalzwert
                        If liIndexGd > 0 Then
                            STDH_HoleFalzWert = STDH_HoleFalzWert_Formel(liIndexGd, lrGlasdicke)
                        End If
                End Select
            ' Reached for piWo 3, 4 and any other value; requests 1 to 4 have no case here and
            ' return 0.
            Case Else   'Einlage, feste Einlage
                Select Case piWas
                    Case 5  'Zuschlag Kopplung
                        STDH_HoleFalzWert = SSHfeinla(piIdx).eKoppl
                        ' For inserts, eKorrMass is subtracted whenever a row matched, without an
                        ' iAuswahlMass test.
                        If liIndexGd > 0 Then
                            STDH_HoleFalzWert -= SSHgdt(liIndexGd).eKorrMass
                        End If
                    Case 6  'Zuschlag Hobel rahmenseitig
                        STDH_HoleFalzWert = SSHfeinla(piIdx).eZuBrHobel
                        If liIndexGd > 0 Then 'zus.Zugabe für Hobelbreite addieren
                            STDH_HoleFalzWert += SSHgdt(liIndexGd).eZugabeHobel
                        End If
                    Case 7  'Zugabe für Endprofil
                        If liIndexGd > 0 Then
                            STDH_HoleFalzWert = SSHgdt(liIndexGd).eZugabeEndprofil
                        End If
                    Case 8 'Holefalzwert
                        If liIndexGd > 0 Then
                            STDH_HoleFalzWert = STDH_HoleFalzWert_Formel(liIndexGd, lrGlasdicke)
                        End If
                End Select
        End Select

        csFehlerzeile = lSicherFehlerzeile
        Return STDH_HoleFalzWert
    End Function


    ''' <summary>
    ''' Resolves thickness and row exactly like STDH_HoleFalzWert but returns text: the program
    ''' number for piWas 9 or the sketch for piWas 10. A matched row overrides the profile record's
    ''' value when its iPgmNr is nonzero or its sSkizze is not empty. Unlike STDH_HoleFalzWert, the
    ''' frame thickness always comes from BS1bldueb, and the aluminium correction is neither tracked
    ''' nor reported. Other piWas values return an empty string.
    ''' </summary>
    Public Function STDH_HoleFalzSkizzePgmNr(piWas As Short, piWo As Short, piFeldNr As Short, ByVal pbVerbund As Boolean, ByVal piIdx As Integer, _
                                      Optional ByVal piKennIdx As Short = 0, _
                                      Optional ByVal piIdxVar As Short = 0, Optional piIdxBen As Short = 0) As String
        'piWas: 9 - Programmnummer , 10 - Skizze
        'piWo: 1-Fenster, 2-Blend, 3-Einlage, 4=feste Einlage
        'piFeldNr: Feldnummer absteigend
        '          ggfs. + 1000 bei horiz. Feldteilung
        'pbVerbund: Verbundbetrieb true/false
        'piIdx: Index zu SSHflgi, SSHbldi, Index zu SSHfeinla
        'piKennIdx: Index zu SSHholzprofkenn
        'piIdxVar: variablen Index des nächst anliegenden Bendbreite
        'piIdxBen(neu)

        Dim lSicherFehlerzeile As Integer

        Dim liZaehl, liAnz As Short
        Dim liDicke As Short
        Dim lbGefunden, bHorizontal As Boolean
        Dim liLageHalter, liLageBlend, liArtblend, liArtBlend2 As Short
        Dim lrGlasdicke, lrKorrGd As Single
        Dim liIndexGd As Short

        lSicherFehlerzeile = csFehlerzeile
        csFehlerzeile = 6030050

        ' An empty string is what callers get for any piWas other than 9 or 10.
        STDH_HoleFalzSkizzePgmNr = String.Empty

        If piFeldNr > 0 Then

            If piFeldNr > 1000 Then
                liLageHalter = piFeldNr - 1000
                bHorizontal = True
            Else
                liLageHalter = piFeldNr
                bHorizontal = (Asc_C(BSfeldueb(liLageHalter).hz) And 64) = 64
            End If
            liArtblend2 = Asc_C(BSfeldueb(liLageHalter).bldueb(1))
            Select Case piWo
                Case 2, 4       'Blend,feste Einlage
                    If bHorizontal Then
                        lrGlasdicke = BS1bldueb(liArtblend2).eGlasdicke(2)

                        If piWo = 2 Then
                            liAnz = SSHbldi(piIdx).iAnzGd
                            liZaehl = SSHbldi(piIdx).iStartGd
                        Else
                            liAnz = SSHfeinla(piIdx).iAnzGd
                            liZaehl = SSHfeinla(piIdx).iStartGd
                        End If
                    End If
                Case 3, 1       'Einlage,flg.Flügel,
                    If pbVerbund Then
                        lrGlasdicke = BSfeldueb(liLageHalter).eGlasdicke(2, 2)
                    Else
                        lrGlasdicke = BSfeldueb(liLageHalter).eGlasdicke(1, 2)
                    End If
                    If piWo = 1 Then    'Flügel
                        liZaehl = SSHflgi(piIdx).iStartGd
                        liAnz = SSHflgi(piIdx).iAnzGd
                    Else
                        liZaehl = SSHfeinla(piIdx).iStartGd
                        liAnz = SSHfeinla(piIdx).iAnzGd
                    End If
            End Select
        End If

        ' Glasdicke korrigieren wenn mit Aluprofil gearbeitet wird
        If CSaftmerk.bAluGlasDickeKorrektur Then
            If lrGlasdicke > 0.0! Then
                ' Mit Aluprofil gearbeitet?
                If piKennIdx <> 0 Then
                    Select Case piWo
                        Case 1, 2, 3, 4
                            ' The last argument is False here, where STDH_HoleFalzWert passes
                            ' pbHSprosse.
                            lrKorrGd = STDK_KorrekturGlasdickeBeiHolzAlu(liLageHalter, piKennIdx, piIdxVar, 0, False)
                            lrGlasdicke -= lrKorrGd
                        Case Else

                    End Select
                End If
            End If
        End If

        lbGefunden = False
        liIndexGd = 0

        If lrGlasdicke > 0.0 Then
            For liZaehl = liZaehl To liZaehl + liAnz - 1
                Select Case SSHgdt(liZaehl).iOpDicke
                    Case 0  'kleiner
                        If lrGlasdicke < SSHgdt(liZaehl).eGlasDicke Then lbGefunden = True
                    Case 1  'groesser
                        If lrGlasdicke > SSHgdt(liZaehl).eGlasDicke Then lbGefunden = True
                    Case 2  'kleiner gleich
                        If lrGlasdicke <= SSHgdt(liZaehl).eGlasDicke Then lbGefunden = True
                    Case 3  'groesser gleich
                        If lrGlasdicke >= SSHgdt(liZaehl).eGlasDicke Then lbGefunden = True
                    Case 4  'gleich
                        If Math.Abs(lrGlasdicke - SSHgdt(liZaehl).eGlasDicke) < 0.01 Then lbGefunden = True
                    Case 5  'ungleich
                        If lrGlasdicke <> SSHgdt(liZaehl).eGlasDicke Then lbGefunden = True
                End Select
                If lbGefunden Then
                    liIndexGd = liZaehl
                    Exit For
                End If
            Next
        End If

        Select Case piWo                 'modellabhaengig
            Case 2  'Blend
                Select Case piWas
                    Case 9
                        ' The profile's sPrgNr is the default, replaced by a matched row's nonzero
                        ' iPgmNr.
                        STDH_HoleFalzSkizzePgmNr = SSHbldi(piIdx).sPrgNr.ToString
                        If liIndexGd > 0 AndAlso SSHgdt(liIndexGd).iPgmNr <> 0 Then
                            STDH_HoleFalzSkizzePgmNr = SSHgdt(liIndexGd).iPgmNr.ToString
                        End If
                    Case 10
                        ' The sketch defaults to the profile's skizze, replaced by a matched row's
                        ' non-empty sSkizze.
                        STDH_HoleFalzSkizzePgmNr = SSHbldi(piIdx).skizze.ToString
                        If liIndexGd > 0 AndAlso SSHgdt(liIndexGd).sSkizze <> "" Then
                            STDH_HoleFalzSkizzePgmNr = SSHgdt(liIndexGd).sSkizze
                        End If
                End Select
            Case 1  'Flügel
                Select Case piWas
                    Case 9  'Programmnummer
                        STDH_HoleFalzSkizzePgmNr = SSHflgi(piIdx).sPrgNr.ToString
                        If liIndexGd > 0 AndAlso SSHgdt(liIndexGd).iPgmNr <> 0 Then
                            STDH_HoleFalzSkizzePgmNr = SSHgdt(liIndexGd).iPgmNr.ToString
                        End If
                    Case 10  'Skizze
                        STDH_HoleFalzSkizzePgmNr = SSHflgi(piIdx).skizze.ToString
                        If liIndexGd > 0 AndAlso SSHgdt(liIndexGd).sSkizze <> "" Then
                            STDH_HoleFalzSkizzePgmNr = SSHgdt(liIndexGd).sSkizze
                        End If
                End Select
            Case Else   'Einlage, feste Einlage
                Select Case piWas
                    Case 9  'Programmnummer
                        STDH_HoleFalzSkizzePgmNr = SSHfeinla(piIdx).sPrgNr.ToString
                        If liIndexGd > 0 AndAlso SSHgdt(liIndexGd).iPgmNr <> 0 Then
                            STDH_HoleFalzSkizzePgmNr = SSHgdt(liIndexGd).iPgmNr.ToString
                        End If
                    Case 10  'Skizze
                        STDH_HoleFalzSkizzePgmNr = SSHfeinla(piIdx).skizze.ToString
                        If liIndexGd > 0 AndAlso SSHgdt(liIndexGd).sSkizze <> "" Then
                            STDH_HoleFalzSkizzePgmNr = SSHgdt(liIndexGd).sSkizze
                        End If
                End Select
        End Select

        csFehlerzeile = lSicherFehlerzeile
        Return STDH_HoleFalzSkizzePgmNr
    End Function


    ''' <summary>
    ''' Returns the coupling allowance of insert piIdx in BS0einl by encoding its field and kind as
    ''' arguments for STDH_HoleFalzWert with request 5.
    ''' </summary>
    Public Function STDH_HoleEinstandKopplungEinleger(piIdx As Short, ByRef BS0einl As Teinleger()) As Single
        Dim lSicherFehlerzeile As Integer
        Dim liFeldNr As Short
        Dim liKennz, bHorizontal As Boolean
        Dim liWo As Short

        lSicherFehlerzeile = csFehlerzeile
        csFehlerzeile = 6030052

        ' The field number is derived from the insert's ebene and rang.
        liFeldNr = ALLG_FeldAusEbeneRang(BS0einl(piIdx).ebene, BS0einl(piIdx).rang)
        bHorizontal = (Asc_C(BSfeldueb(liFeldNr).hz) And 64) = 64
        ' Bit 128 of the insert's kz is passed on as pbVerbund, which selects the second thickness
        ' row.
        liKennz = (Asc_C(BS0einl(piIdx).kz) And 128) = 128
        ' A horizontal field becomes field + 1000 with piWo 4, otherwise piWo 3, matching the
        ' decoding in STDH_HoleFalzWert: field 2 horizontal gives 1002.
        If bHorizontal Then
            liFeldNr += 1000
            liWo = 4
        Else
            liWo = 3
        End If
        ' The negated insert index goes in as piKennIdx; it is nonzero for any index but 0, so the
        ' aluminium correction can apply. iStdA is the SSHfeinla index.
        STDH_HoleEinstandKopplungEinleger = STDH_HoleFalzWert(5, liWo, liFeldNr, liKennz, BS0einl(piIdx).iStdA, -piIdx)

        csFehlerzeile = lSicherFehlerzeile
    End Function

    ''' <summary>
    ''' Returns the 1-based SSHvgldicken index for the comparison table named by field piFeldNr,
    ''' building the entry on first request. Returns 0 when the field names no table or table 5
    ''' cannot be opened.
    ''' </summary>
    Public Function STDH_VglTabDicken(ByVal piFeldNr As Short) As Short
        Dim lSicherFehlerzeile As Integer

        Dim liZaehl As Short
        Dim liStatus As Short
        Dim liBtrFeld As Short
        Dim libtrPos As Short
        Dim liLangA As Integer

        ' variable Bereiche
        Dim lsVglTab, lsTxtn As String
        Dim ltBtrKeyB As Byte14 = New Byte14

        Dim ltVerglSeite As UMTBtrVglTabSeite = New UMTBtrVglTabSeite
        Dim liGdanz, liLage As Short
        Dim liGd(0) As Short

        ' Global
        lSicherFehlerzeile = csFehlerzeile
        csFehlerzeile = 6030054

        ' variable Initialisierungen
        STDH_VglTabDicken = 0
        lsVglTab = ""
        lsTxtn = ""
        liGdanz = 0
        liLage = 0

        ' Einstand HALTEPROFIL
        ' p. raus ----  arbeitsfolge für Glasleisten bzw. Glashalteprofil suchen
        lsVglTab = Microsoft.VisualBasic.Trim$(gtVergl(BSfeldueb(piFeldNr).iPtrVgltab).sProfNr.Value)
        If lsVglTab = "" Then
            csFehlerzeile = lSicherFehlerzeile
            Exit Function
        End If

        ' ist VGLTAB-Nummer bereits bekannt
        With SSHz
            ' A linear search through the entries already built; a hit returns without reading the
            ' table.
            For liZaehl = 1 To .iVglTabDicke Step 1
                If SSHvgldicken(liZaehl).sVglTab = lsVglTab Then
                    STDH_VglTabDicken = liZaehl
                    csFehlerzeile = lSicherFehlerzeile
                    Exit Function
                End If
            Next liZaehl
        End With

        ' Öffnen der Haupttabelle
        If TPoffen(5) = False Then
            ' Table 5 is opened on demand; if it is still closed, 0 is returned and no entry is
            ' added.
            Call STDH_OeffneSH5(-1)
            If TPoffen(5) = False Then
                csFehlerzeile = lSicherFehlerzeile
                Exit Function
            End If
        End If

        ' The entry is appended and stamped with the table number before any record is read, so a
        ' table without records is cached too and not read again.
        SSHz.iVglTabDicke += 1
        ReDim Preserve SSHvgldicken(SSHz.iVglTabDicke)
        Utility.Initialize(SSHvgldicken)

        SSHvgldicken(SSHz.iVglTabDicke).sVglTab = lsVglTab            ' setze Vergleichstabellennummer in neuen Satz
        STDH_VglTabDicken = SSHz.iVglTabDicke                         ' und hole neu vergebene Indexnummer

        liGdanz = 0
        liGd(0) = 0
        liLage = 0
        liBtrFeld = 255
        libtrPos = 1

        ' ------------------------------------------------------------------------------------
        ' Lesen notwendiger Informationen zum aktuellen Feldnummer
        ' Zugriff ueber den Key Satzart numerisch
        ' *** Verguetung und Glasdicke
        liStatus = 0

        ' The key is built from the table number. The record read with operation 8 is therefore
        ' checked below for a matching short name before it is used.
        Call AufbauBtrKeyAllg(lsVglTab, 0, True, 12, 0, False, 0, 0, False, "", 0, ltBtrKeyB.y)
        liLangA = ltVerglSeite.SizeOf
        ' The upper bound is SizeOf, so the buffer holds one byte more than the record.
        Dim buff(liLangA) As Byte
        liStatus = BTRCALL(8, gtTPblk(5).y, buff, liLangA, ltBtrKeyB.y, liBtrFeld, libtrPos)                                ' auf jedenfall nach Vergütung suchen
        ' nun muessen alle Saetze des entsprechenden Types gelesen werden

        If liStatus = 0 Then
            Call ltVerglSeite.Deserialize(buff)
            Call ALLG_ByteInString(True, False, lsTxtn, 0, 0, ltVerglSeite.sKurzBez.y)

            If Microsoft.VisualBasic.Trim(lsTxtn) = lsVglTab Then
                ' csAnzeigeWoher carries "/" plus the table number only while the record is
                ' checked, then is cleared.
                csAnzeigeWoher = "/" & lsVglTab
                STDH_VglTabDicken_PruefeGlasleiste(liLage, piFeldNr, liGdanz, liGd, ltVerglSeite)     ' Prüfung ob GLASLEISTE fehlt und ihr über das Feld zu erreichen ist
                csAnzeigeWoher = ""
            End If

            ' Further records are read with operation 6 until a nonzero status or a record of
            ' another table. Records of one table must therefore follow each other in key order.
            ' liLage, liGdanz and liGd accumulate across all records.
            Do
                liLangA = ltVerglSeite.SizeOf
                ReDim buff(liLangA)
                liStatus = BTRCALL(6, gtTPblk(5).y, buff, liLangA, ltBtrKeyB.y, liBtrFeld, libtrPos)
                If liStatus <> 0 Then Exit Do
                Call ltVerglSeite.Deserialize(buff)
                Call ALLG_ByteInString(True, False, lsTxtn, 0, 0, ltVerglSeite.sKurzBez.y)

                If Microsoft.VisualBasic.Trim(lsTxtn) <> lsVglTab Then Exit Do
                csAnzeigeWoher = "/" & lsVglTab
                STDH_VglTabDicken_PruefeGlasleiste(liLage, piFeldNr, liGdanz, liGd, ltVerglSeite)
                csAnzeigeWoher = ""
            Loop
        End If


        csFehlerzeile = lSicherFehlerzeile
        Exit Function
    End Function

    ''' <summary>
    ''' Handles one comparison-table record: appends its glass thickness to piGlasDicken. If either
    ''' of the two named beads or holding profiles resolves to an index above 0, it records a
    ''' fill-thickness range in the newest SSHvgldicken entry. It writes at SSHz.iVglTabDicke, so it
    ''' relies on STDH_VglTabDicken having just appended that entry.
    ''' </summary>
    Public Sub STDH_VglTabDicken_PruefeGlasleiste(ByRef piLage As Short, piFeldNr As Short, ByRef piAnz As Short, ByRef piGlasDicken As Short(), ByRef ptPuffer As UMTBtrVglTabSeite)
        ' variable Bereiche
        Dim lsTxtn, lsTxta As String
        Dim liZaehl As Short
        Dim liHalter(2) As Short

        ' Global
        Dim lSicherFehlerzeile As Integer
        lSicherFehlerzeile = csFehlerzeile
        csFehlerzeile = 6030056

        ' variable Initialisierungen
        lsTxta = ""
        lsTxtn = ""

        ' Speichern der Glasdicke aus der Tabelle VGLTAB
        Call ALLG_ByteInString(True, False, lsTxta, 0, 0, ptPuffer.sGlasdicke.y)
        ' The comma becomes a dot so Val parses it; CShort then rounds to an integer, halves to
        ' even: "24,5" gives 24.
        lsTxta = Replace(lsTxta, ",", ".")
        ' Index piAnz receives this record's thickness and index piAnz - 1 holds the previous one,
        ' which is 0 for the first record.
        piAnz += 1
        ReDim Preserve piGlasDicken(piAnz)
        piGlasDicken(piAnz) = CShort(StringTools.Val(lsTxta))
        ' ----------------------------------------------

        For liZaehl = 1 To 2
            Call ALLG_ByteInString(True, False, lsTxta, 0, 0, ptPuffer.sGlasleiste(liZaehl - 1).y)
            Call ALLG_ByteInString(True, False, lsTxtn, 0, 0, ptPuffer.sKzGlash(liZaehl - 1).y)
            ' Marker "1" looks the name up as a holding profile; anything else looks it up as a
            ' glazing bead.
            If lsTxtn = "1" Then
                liHalter(liZaehl) = STDH_Glashalteprofil(lsTxta)
            Else
                liHalter(liZaehl) = STDH_Glasleiste(lsTxta)
            End If

            If liHalter(liZaehl) > 0 Then
                ' Bit 1 of piLage marks that a holder was already found. The lower bound is set
                ' once, to the thickness before the first hit; the upper bound takes the latest
                ' hit. Records 16, 20, 24 with holders at 20 and 24 give 16 and 24; a hit on the
                ' first record gives lower bound 0.
                If (piLage And 1) = 0 Then
                    SSHvgldicken(SSHz.iVglTabDicke).iFuellStaerke(0) = piGlasDicken(piAnz - 1)
                    SSHvgldicken(SSHz.iVglTabDicke).iFuellStaerke(1) = piGlasDicken(piAnz)
                    piLage = piLage Or 1
                Else
                    SSHvgldicken(SSHz.iVglTabDicke).iFuellStaerke(1) = piGlasDicken(piAnz)
                End If
            End If

        Next

        csFehlerzeile = lSicherFehlerzeile
        Exit Sub
    End Sub


    ''' <summary>
    ''' Subtracts the aluminium correction from peGlasDicke and stores the remaining wood thickness
    ''' wherever it is larger than the value held. Depending on piIdx, the targets are sash bars,
    ''' the topmost insert of a field side, a division, a frame or the field side itself.
    ''' </summary>
    Public Sub STDH_KorrekturGlasdickeBeiHolzAlu(piFeldNr As Short, piIdx As Short, peGlasDicke As Single, piLageLO As Short)
        Dim lSicherFehlerzeile As Integer
        Dim liZaehl As Short
        Dim liIndex, liHz, liErgebnis, liArtBenzugsmassKz As Short
        Dim liLageLO As Short
        Dim lbAlu As Boolean
        Dim lrAluGd, lrHolzGd As Single
        Dim lsKurs As String

        lSicherFehlerzeile = csFehlerzeile
        csFehlerzeile = 6030058

        ' Mit Aluprofil gearbeitet?
        If piIdx > 5000 Then
            liIndex = piIdx - 5000

            ' Ermitteln Art des Benzugsmasses:
            If (Asc_C(HSspr(liIndex).kz) And 128) = 128 Then
                liArtBenzugsmassKz = 2
            Else
                liArtBenzugsmassKz = 1
            End If
        End If

        lrAluGd = STDK_KorrekturGlasdickeBeiHolzAlu(piFeldNr, piIdx, liArtBenzugsmassKz, 0, True)

        ' peGlasDicke 28 with a correction of 4 gives 24.
        lrHolzGd = peGlasDicke - lrAluGd

        ' lbAlu is bit 64 of the field's hz, the test used for horizontal fields elsewhere; it
        ' picks the division/frame branch below.
        lbAlu = ((Asc_C(BSfeldueb(piFeldNr).hz) And 64) = 64)

        If piIdx > 5000 Then
            ' Benennung und Kurs bestimmen
            liHz = HSspr(liIndex).ptrben
            lsKurs = HSspr(liIndex).kurs
            ' Bei Profilprogramm(en) durch alle Holzsprossen den maximalen Glasdickenwert bestimmen
            For liZaehl = 1 To BSz.sprosse Step 1
                If BSspr(liZaehl).kz <> "F" Then     'Hoehenmaß
                    If BSspr(liZaehl).ptrben = liHz And BSspr(liZaehl).kurs = lsKurs Then  'gleiche Benennung und Kurs
                        ' Each store here and below only raises: a stored 22 becomes 24, while a
                        ' stored 26 stays.
                        If lrHolzGd > BSspr(liZaehl).eGlasDicke(piLageLO - 1) Then BSspr(liZaehl).eGlasDicke(piLageLO - 1) = lrHolzGd
                    End If
                End If
            Next
        Else
            ' A negative piIdx is an insert index, converted to its field side; otherwise piIdx
            ' already is the field side.
            If piIdx < 0 Then
                liIndex = Math.Abs(piIdx)
                liIndex = ALLG_FeldseiteDesEinlegers(1, piFeldNr, False, BS1einl(liIndex).zwnr, BS1einl(liIndex).anfecke, BS1einl(liIndex).endecke, BS1felds)
            Else
                liIndex = piIdx
            End If

            ' Einleger
            liLageLO = VARH_LageFeldSeite(liIndex)
            If BS1felds(liIndex).anzeinl > 0 Then      'Falls die gewählte Seite, auch einen Einleger beinhaltet
                ' A result above 5000 is an insert index offset by 5000; any other result changes
                ' nothing.
                liErgebnis = ALLG_EINL_ObersterEinleger(False, piFeldNr, liIndex, 0, BS1fz.einlf + 1, BS1bld, BS1felds, BS1einlf, BS1einl, True, False, 0)
                If liErgebnis > 5000 Then
                    liErgebnis -= 5000
                    If lrHolzGd > BS1einl(liErgebnis).eGlasDicke Then BS1einl(liErgebnis).eGlasDicke = lrHolzGd
                End If
            ElseIf lbAlu Then
                ' An snr above 1000 in the original field side marks a division: snr - 1000
                ' indexes BS1prs, with slot 0 for liLageLO 1 or 3 and slot 1 otherwise.
                If BSurfelds(BS1felds(liIndex).snr).snr > 1000 Then ' Teilung
                    liIndex = BSurfelds(BS1felds(liIndex).snr).snr - 1000
                    If liLageLO = 1 Or liLageLO = 3 Then
                        liZaehl = 0
                    Else
                        liZaehl = 1
                    End If
                    If lrHolzGd > BS1prs(liIndex).eGlasDicke(liZaehl) Then BS1prs(liIndex).eGlasDicke(liZaehl) = lrHolzGd
                Else ' Falt- oder UF-Feld ohne Teilung:
                    ' Without a division, snr indexes the frame in BS1bld.
                    liIndex = BSurfelds(BS1felds(liIndex).snr).snr
                    If lrHolzGd > BS1bld(liIndex).eGlasDicke Then BS1bld(liIndex).eGlasDicke = lrHolzGd
                End If
            Else
                If lrHolzGd > BS1felds(liIndex).eGlasDicke Then BS1felds(liIndex).eGlasDicke = lrHolzGd
            End If
        End If

        csFehlerzeile = lSicherFehlerzeile
        Exit Sub
    End Sub

End Module
