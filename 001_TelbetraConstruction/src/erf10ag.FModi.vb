' Loads construction reference modes from the master-data service into the BSfmodus array, and
' compares the order's material price list with the data kept from the previous position.
' AUFT_LesenFModi fills BSfmodus only while BSkbz.iModus is still zero. It turns each reference
' into a unit number, selection and default bit masks, and dimension-line flags. Later calls only
' reset per-entry state. AUFT_VergleicheMatPrXH0 notes in gtVerglGrdDat whether the price list or
' its timestamp changed, then hands over to XH0_DatumZeit. Both routines save csFehlerzeile, set
' their own error position and put the saved value back before leaving.
Imports System.Data.SqlClient
Imports System.Math

Imports Telbetra.Construction.Gateways.Technic2D.ConstructionData
Imports Telbetra.Construction.Globals
Imports Telbetra.Construction.Services.Outgoing
Imports Telbetra.Construction.Tables
Imports Telbetra.Construction.Text
Imports Telbetra.Construction.Types

Partial Module erf10ag

    '=== Unterprogramme: Stammdaten übertragen
    Sub AUFT_LesenFModi()

        ' The caller's error position is kept here so that every normal exit below can restore it.
        Dim error_pos = csFehlerzeile
        csFehlerzeile = 6_401_020 '6_401_0xx


        '=== Eingänge mit Flag vormerken

        If BSkbz.iModus > 0 Then
            ' Entries are already loaded, so the service is not queried again; only the per-entry
            ' start index and default marker are cleared for the new run.
            For i = 1 To BSkbz.iModus
                BSfmodus(i).iStartI = 0
                BSfmodus(i).bDefault = False

            Next

            csFehlerzeile = error_pos
            Exit Sub

        End If


        '=== Nachricht an Stammdatenverwaltung

        Try

            ' BSkbz.iModus is known to be zero at this point, so the array is built from index 1
            ' upward and index 0 is never filled by this loop.
            Dim constructionReferenceList = GetConstructionReferenceListService.Execute()

            For Each constructionReference In constructionReferenceList.GetReferences()

                ' The counter is raised before the resize, so BSkbz.iModus is both the entry count
                ' and the index of the entry being filled.
                BSkbz.iModus += 1

                ReDim Preserve BSfmodus(BSkbz.iModus)
                Initialize(BSfmodus)

                'Parameter
                BSfmodus(BSkbz.iModus).sKbez = Trim(constructionReference.ShortTerm)	'gekürzt
                ' Skips the first character and reads the leading digits with Val, so "M12" gives
                ' 12 and a short term without digits after its first character gives 0.
                BSfmodus(BSkbz.iModus).iNr = Val(Mid(constructionReference.ShortTerm, 2))      'Numerischer Code
                BSfmodus(BSkbz.iModus).bFIausgabe = constructionReference.SingleClosure.GetValueOrDefault()        'Ausgabe je Flügel
                BSfmodus(BSkbz.iModus).iBezugsArt = constructionReference.Reference

                ' The unit number only tells how eKorrBrHo is to be read: 1 for the configuration
                ' and cutout groups, 3 for the centred group, and 2 for every other reference
                ' kind.
                Select Case BSfmodus(BSkbz.iModus).iBezugsArt

                    Case 3, 8, 11, 12, 14 'Konfiguration
                        BSfmodus(BSkbz.iModus).iEinheitNr = 1 'iEinheitNr: Einheit von eKorrBrHo

                    Case 16, 18, 20, 22, 25, 27, 29 'Ausschnitt
                        BSfmodus(BSkbz.iModus).iEinheitNr = 1 'iEinheitNr: Einheit von eKorrBrHo

                    Case 1, 5, 6, 10, 24, 26, 28 'Mittig
                        BSfmodus(BSkbz.iModus).iEinheitNr = 3

                    Case Else
                        BSfmodus(BSkbz.iModus).iEinheitNr = 2

                End Select


                ' Maps the service's selection code to a bit mask. 63 sets all six low bits and is
                ' the fallback for unknown codes. Reference kinds above 15 match no case, so
                ' iAuswahl is not set in this block for them.
                Select Case BSfmodus(BSkbz.iModus).iBezugsArt

                    Case 0
                        Select Case constructionReference.Selection
                            Case 1
                                BSfmodus(BSkbz.iModus).iAuswahl = 16
                            Case 2
                                BSfmodus(BSkbz.iModus).iAuswahl = 32
                            Case Else
                                BSfmodus(BSkbz.iModus).iAuswahl = 63
                        End Select

                    ' Kind 1 ignores the selection code and always allows every bit.
                    Case 1
                        BSfmodus(BSkbz.iModus).iAuswahl = 63

                    ' For kinds 2 and 3, selection 4 gives 6, which combines bits 2 and 4.
                    Case 2, 3
                        Select Case constructionReference.Selection
                            Case 1
                                BSfmodus(BSkbz.iModus).iAuswahl = 1
                            Case 2
                                BSfmodus(BSkbz.iModus).iAuswahl = 2
                            Case 3
                                BSfmodus(BSkbz.iModus).iAuswahl = 4
                            Case 4
                                BSfmodus(BSkbz.iModus).iAuswahl = 6
                            Case 5
                                BSfmodus(BSkbz.iModus).iAuswahl = 8
                            Case 6
                                BSfmodus(BSkbz.iModus).iAuswahl = 32
                            Case 7
                                BSfmodus(BSkbz.iModus).iAuswahl = 16
                            Case Else
                                BSfmodus(BSkbz.iModus).iAuswahl = 63
                        End Select

                    Case 4, 5
                        Select Case constructionReference.Selection
                            Case 1
                                BSfmodus(BSkbz.iModus).iAuswahl = 1
                            Case 2
                                BSfmodus(BSkbz.iModus).iAuswahl = 6
                            Case 3
                                BSfmodus(BSkbz.iModus).iAuswahl = 4
                            Case Else
                                BSfmodus(BSkbz.iModus).iAuswahl = 63
                        End Select

                    Case 6
                        Select Case constructionReference.Selection
                            Case 1
                                BSfmodus(BSkbz.iModus).iAuswahl = 1
                            Case 2
                                BSfmodus(BSkbz.iModus).iAuswahl = 6
                            Case Else
                                BSfmodus(BSkbz.iModus).iAuswahl = 63
                        End Select

                    Case 7, 8
                        Select Case constructionReference.Selection
                            Case 1
                                BSfmodus(BSkbz.iModus).iAuswahl = 1
                            Case 2
                                BSfmodus(BSkbz.iModus).iAuswahl = 2
                            Case 3
                                BSfmodus(BSkbz.iModus).iAuswahl = 4
                            Case Else
                                BSfmodus(BSkbz.iModus).iAuswahl = 63
                        End Select

                    Case 9, 10, 11
                        Select Case constructionReference.Selection
                            Case 1
                                BSfmodus(BSkbz.iModus).iAuswahl = 1
                            Case 2
                                BSfmodus(BSkbz.iModus).iAuswahl = 2
                            Case Else
                                BSfmodus(BSkbz.iModus).iAuswahl = 63
                        End Select

                    Case 12, 13, 14, 15
                        Select Case constructionReference.Selection
                            Case 1
                                BSfmodus(BSkbz.iModus).iAuswahl = 1
                            Case 2
                                BSfmodus(BSkbz.iModus).iAuswahl = 2
                            Case Else
                                BSfmodus(BSkbz.iModus).iAuswahl = 63
                        End Select

                End Select


                ' The default code is mapped to a bit mask by one of two tables. Any code outside
                ' 1 to 7 gives 0, and the delivery step below then leaves it at 0.
                Select Case BSfmodus(BSkbz.iModus).iBezugsArt

                    ' Kinds 12 and 13 use their own table. In it, code 1 gives 31 and code 7 gives
                    ' 24 (8 + 16).
                    Case 12, 13

                        Select Case constructionReference.Default

                            Case 1
                                BSfmodus(BSkbz.iModus).iDefault = 31
                            Case 2
                                BSfmodus(BSkbz.iModus).iDefault = 1
                            Case 3
                                BSfmodus(BSkbz.iModus).iDefault = 2
                            Case 4
                                BSfmodus(BSkbz.iModus).iDefault = 4
                            Case 5
                                BSfmodus(BSkbz.iModus).iDefault = 8
                            Case 6
                                BSfmodus(BSkbz.iModus).iDefault = 16
                            Case 7
                                BSfmodus(BSkbz.iModus).iDefault = 24

                            Case Else
                                BSfmodus(BSkbz.iModus).iDefault = 0

                        End Select

                    ' For all other kinds, code 6 gives 12 (4 + 8) and code 7 gives 3 (1 + 2).
                    Case Else

                        Select Case constructionReference.Default

                            Case 1
                                BSfmodus(BSkbz.iModus).iDefault = 63
                            Case 2
                                BSfmodus(BSkbz.iModus).iDefault = 2
                            Case 3
                                BSfmodus(BSkbz.iModus).iDefault = 4
                            Case 4
                                BSfmodus(BSkbz.iModus).iDefault = 8
                            Case 5
                                BSfmodus(BSkbz.iModus).iDefault = 1
                            Case 6
                                BSfmodus(BSkbz.iModus).iDefault = 12
                            Case 7
                                BSfmodus(BSkbz.iModus).iDefault = 3

                            Case Else
                                BSfmodus(BSkbz.iModus).iDefault = 0

                        End Select

                End Select


                ' The default masks never exceed 63, so adding a delivery value from 64 upward
                ' only sets higher bits. For example, kind 2 with default 6 gives 12, and delivery
                ' kind 0 turns it into 972. Delivery kinds outside 0 to 4 add nothing.
                If BSfmodus(BSkbz.iModus).iDefault <> 0 Then

                    Select Case constructionReference.DefaultDeliveryKind

                        Case 0
                            ' 960 is 64 + 128 + 256 + 512, which sets the bits of all four other
                            ' delivery kinds at once.
                            BSfmodus(BSkbz.iModus).iDefault += 960
                        Case 1
                            BSfmodus(BSkbz.iModus).iDefault += 64
                        Case 2
                            BSfmodus(BSkbz.iModus).iDefault += 128
                        Case 3
                            BSfmodus(BSkbz.iModus).iDefault += 256
                        Case 4
                            BSfmodus(BSkbz.iModus).iDefault += 512

                    End Select

                End If

                '=== Parameter für Massausgabe

                If constructionReference.OutsideDimension Then _
                    BSfmodus(BSkbz.iModus).iMassLinie = BSfmodus(BSkbz.iModus).iMassLinie Or &H1S    'außen

                ' Each true property ORs its own bit into iMassLinie, so several dimension lines
                ' can be active together. For example, outside plus glass dimension gives &H9.
                If constructionReference.ClearDimension Then _
                    BSfmodus(BSkbz.iModus).iMassLinie = BSfmodus(BSkbz.iModus).iMassLinie Or &H2S 'Bestellmass

                If constructionReference.Filler Then _
                    BSfmodus(BSkbz.iModus).iMassLinie = BSfmodus(BSkbz.iModus).iMassLinie Or &H4S   'Füllungsmaß

                If constructionReference.Attachment Then _
                    BSfmodus(BSkbz.iModus).iMassLinie = BSfmodus(BSkbz.iModus).iMassLinie Or &H20S 'Einschub

                If constructionReference.Shutterbox Then _
                    BSfmodus(BSkbz.iModus).iMassLinie = BSfmodus(BSkbz.iModus).iMassLinie Or &H40S 'Rolladenkasten

                If constructionReference.GlassDimensions Then _
                    BSfmodus(BSkbz.iModus).iMassLinie = BSfmodus(BSkbz.iModus).iMassLinie Or &H8S   'Glasmaß

                If constructionReference.GlassClearance Then _
                    BSfmodus(BSkbz.iModus).iMassLinie = BSfmodus(BSkbz.iModus).iMassLinie Or &H10S   'lichtes Glasmaß

                If constructionReference.FittingDiscount Then _
                    BSfmodus(BSkbz.iModus).iMassLinie = BSfmodus(BSkbz.iModus).iMassLinie Or &H80S  'Beschlagabzüge

                ' Width and Height must carry values here, because Nullable.Value throws when
                ' empty and only ExchangeException is caught below. Dividing by 1000 turns 25 into
                ' 0.025.
                BSfmodus(BSkbz.iModus).eKorrBrHo(0) = constructionReference.Width.Value / 1000.0F
                BSfmodus(BSkbz.iModus).eKorrBrHo(1) = constructionReference.Height.Value / 1000.0F

                'Bezeichnung - Systemtexte
                BSfmodus(BSkbz.iModus).sBez(0) = constructionReference.Description1
                BSfmodus(BSkbz.iModus).sBez(1) = constructionReference.Description2

            Next

        Catch ex As Framework.Exchange.ExchangeException

            '<<< AUFT_LesenFModi: Modus 1xx: 9_2_2_13 Bezugsmodi >>>
            ALLG_FEHL_aufnehmen(2, _
                                1, _
                                12, _
                                ex.Message, _
                                95, _
                                False)

        End Try


        ' If the service failed part-way, the entries added before the failure stay in BSfmodus
        ' and are counted in BSkbz.iModus.
        csFehlerzeile = error_pos
    End Sub


    '=== Stammdaten: Materialpreisliste
    Sub AUFT_VergleicheMatPrXH0()
        Dim sTestZeit As String
        Dim error_pos As Integer

        ' The caller's error position is restored at the end, after XH0_DatumZeit has run.
        error_pos = csFehlerzeile
        csFehlerzeile = 6_401_020 '6_401_0xx
        sTestZeit = String.Empty

        '=== Prüfen, ob Auftragsanfangsdaten:

        '--- Unterschied
        If (gtVerglGrdDat.sMatPrListe > " ") Then
            ' A change is only reported when an earlier price list was stored, that is, when the
            ' stored text sorts above a blank. On the first call no change bit is set.
            If (Trim(CSaftmerk.matpreis.Value) <> gtVerglGrdDat.sMatPrListe) _
            Then
                ' Bit &H2 marks a changed material price list among the other change reasons in
                ' iPrfAendGrd.
                gtDaten67.iPrfAendGrd = gtDaten67.iPrfAendGrd Or &H2S
            End If
        End If

        '=== Neue Position

        '--- Initialisierung "Materialpreisliste":
        gtVerglGrdDat.bStammdatenInitialisieren(5) = False

        '--- Unterschied neue, alte Daten:
        If (Trim(CSaftmerk.matpreis.ToString()) <> gtVerglGrdDat.sMatPrListe) Then
            ' Index 5 of bStammdatenInitialisieren and of sDatumZeit belongs to the material price
            ' list.
            gtVerglGrdDat.bStammdatenInitialisieren(5) = True
        End If

        '--- Materialpreisliste übertragen:
        gtVerglGrdDat.sMatPrListe = Trim(CSaftmerk.matpreis.ToString())

        '=== Material-Preisliste und (Liste) prüfen?

        '------------------------------------------------------------
        '--- keine Initialisierung Material-Preisliste
        If (gbIstFolgePosition = True) Then
            ' A follow-up position with an unchanged list keeps the stored timestamp, so the
            ' timestamp check below finds no difference. A first position or a changed list takes
            ' the current time.
            If (gtVerglGrdDat.bStammdatenInitialisieren(5) = False) Then
                '--- Datum = Zeitpunkt der ersten Verwendung

                sTestZeit = gtVerglGrdDat.sDatumZeit(5)
            Else
                '--- bei Abweichung: Datum = ak Zeit
                sTestZeit = STMP_DatumZeit()
            End If
        Else
            '--- bei Erstposition: Datum = ak Zeit
            sTestZeit = STMP_DatumZeit()
        End If

        '--- Unterschied?
        If (gtVerglGrdDat.sDatumZeit(5) <> sTestZeit) Then
            ' Re-initialisation is forced whenever the stored timestamp differs from the chosen
            ' one, even if the list text itself is unchanged.
            Loggen("MATPR <>")

            ' This flag may already be True from the text comparison above; it is only ever raised
            ' here, never cleared.
            gtVerglGrdDat.bStammdatenInitialisieren(5) = True
        End If

        '--- Datum übertragen:
        gtVerglGrdDat.sDatumZeit(5) = sTestZeit
        '------------------------------------------------------------

        '--- XH0:
        gtVerglGrdDat.bStammdatenInitialisieren(2) = False
        ' The XH0 flag is cleared before XH0_DatumZeit runs, so any value that routine sets is not
        ' overwritten afterwards.
        XH0_DatumZeit()
        ' This is the only exit of the routine, so the restore always runs unless an exception
        ' leaves it.
        csFehlerzeile = error_pos
    End Sub

End Module
