' Fetches product data for one glass from the glass gateway and writes the outcome into the shared
' table gtGlasProdukt, the error list and program status bits. The request is built from the input
' slot. When the glass entry asks for it, the request is also serialized as change data. The
' result is evaluated after the gateway call: old errors of the glass are deleted, a returned
' product goes to a fresh or to the input slot, and permission fields are copied between the two
' slots. A reported glass error may trigger a permission request, and the product errors are
' evaluated last.
Imports Telbetra.Construction.Gateways
Imports Telbetra.Construction.Gateways.StdGlas
Imports Telbetra.Construction.Types
Imports Telbetra.Framework

Namespace Services.Outgoing
    ''' <summary>
    ''' Service zum Abholen der Produktdaten3:
    ''' S28002
    ''' </summary>
    Public NotInheritable Class StdGlasGetProduktDataService
        Inherits StdGlasBase

#Region "Properties"
#End Region

#Region "Constructors"
        Private Sub New()
        End Sub

#End Region

#Region "Methods"

        ''' <summary>
        ''' Abholen des Produktdaten3 und Auswerten des Ergebnisses
        ''' </summary>
        ''' <param name="piIdxEin">Eingabe Index für ein GP</param>
        ''' <param name="piIdxAkt">Ausgabe Index für ein GP</param>
        ''' <param name="piGlasNr">Die Glasnummer für die die Produktdaten geholt werden</param>
        ''' <param name="pbVerwendeRandverbundVorgabe">Verwende Randverbund Vorgabe</param>
        Public Shared Sub Execute(ByRef piIdxEin As Short, ByRef piIdxAkt As Short, piGlasNr As Short, pbVerwendeRandverbundVorgabe As Boolean)
            ' Working slot index. It starts as piIdxEin and becomes a freshly taken slot when a
            ' product is returned for a glass number above zero.
            Dim piIdx As Short
            Dim liIdxFehler As Short, liFehlerGlas As Short
            ' Only element 1 is ever set, to the glass number, just before the product error
            ' evaluation.
            Dim psp_GrpPTR(1) As Short
            Dim lbOk As Boolean, lbPermitted As Boolean
            Dim oGateway As IStdGlasGateway = SingletonBase(Of GatewayProvider, Lazy(Of GatewayProvider)).Instance.GetStdGlasGateway()

            Dim oRequest As [Global].GetProduktDataRequest = GetInputProduktRequest(piIdxEin, piGlasNr, pbVerwendeRandverbundVorgabe)
            ' Change data is produced only when the glass entry exists and requests it, and only
            ' if the request flags a changed pane build-up, outdated technical values or a changed
            ' edge seal. The request is then transformed and streamed into a byte array on the
            ' glass entry.
            If BSglasK3Tec(piGlasNr) IsNot Nothing AndAlso BSglasK3Tec(piGlasNr).bCreateK3TecChangeData Then
                If oRequest.ScheibenAufbauChanged.Value Or oRequest.TechWerteOutOfDate.Value Or oRequest.RandVerbundChanged.Value Then
                    Dim oK3TecRequest As New [Global].GetProduktDataRequestK3Tec(oRequest)
                    Dim oK3TecData As Framework.Exchange.ExchangeItemDictionary = SingletonBase(Of GatewayProvider, Lazy(Of GatewayProvider)).Instance.Transformer.Transform(oK3TecRequest)
                    Dim oStream As New Framework.IO.ExchangeItemStream()
                    oStream.WriteItem(oK3TecData)
                    BSglasK3Tec(piGlasNr).K3TecChangeData = oStream.ToArray()
                End If
            End If
            ' This is set after the change data was serialized, so the handle is assigned only
            ' after that data has been taken.
            oRequest.ParentWindowHandle = SingletonBase(Of SystemSettings, Lazy(Of SystemSettings)).Instance.ParentWindowHandle.Handle

            Dim oResult As [Global].GetProduktDataResult = Nothing
            Using oCookieProxy = New ErrorHandlerCookieProxy(ErrorHandlerCookieProxy.Mode.Collect)
                oResult = oGateway.GetProduktData(oRequest)
            End Using

            ' --- Löschen aller Fehler des jeweiligen Glases
            ALLG_FEHL_KlassNr_GLAS(liFehlerGlas, 0, 86)
            ' liFehlerGlas is first filled by the class call with 86 and then passed as both
            ' bounds of the deletion for this glass number. The same pair recurs below with 85 and
            ' again with 86.
            ALLG_FEHL_loeschen(3, liFehlerGlas, liFehlerGlas, piGlasNr, 0)

            piIdx = piIdxEin

            ' The input slot's status and error text fields are reset on every call, even when no
            ' product comes back.
            gtGlasProdukt(piIdx).bPrfStatusSetzen = False
            gtGlasProdukt(piIdx).sFehlerTexte = String.Empty
            gtGlasProdukt(piIdx).sFehlerKode = String.Empty
            gtGlasProdukt(piIdx).sFehlerTyp = String.Empty
            ' A missing GlasWithError value counts as no error.
            Dim lbGlasFehler As Boolean = oResult.GlasWithError.GetValueOrDefault

            '---IndexProdukt
            lbOk = False
            ' lbOk records whether a product was returned; it later gates the permission request.
            If oResult.Produkt IsNot Nothing Then
                lbOk = True

                '--------------------------------------------------------------------
                If piGlasNr > 0 Then
                    ' For a glass number above zero, a new slot from FLLG_HoleGlasProduktIndex
                    ' becomes both the working and the output index. Otherwise the input slot is
                    ' reused, so piIdx, piIdxAkt and piIdxEin are all equal.
                    piIdx = FLLG_HoleGlasProduktIndex()
                    piIdxAkt = piIdx
                Else
                    piIdxAkt = piIdxEin
                End If
                '--------------------------------------------------------------------

                gtGlasProdukt(piIdxAkt).bBelegt = True
                ' The comparison sizes are carried over from the input slot; when both indexes are
                ' the same this changes nothing.
                gtGlasProdukt(piIdxAkt).eVglGroesse(0) = gtGlasProdukt(piIdxEin).eVglGroesse(0)
                gtGlasProdukt(piIdxAkt).eVglGroesse(1) = gtGlasProdukt(piIdxEin).eVglGroesse(1)
                ' At this point piIdx always equals piIdxAkt, so the flags land on the output
                ' slot.
                gtGlasProdukt(piIdx).bValid = oResult.GlasValid.GetValueOrDefault
                If piGlasNr > 0 AndAlso gtGlasProdukt(piIdx).bValid = False Then
                    ALLG_FEHL_KlassNr_GLAS(liFehlerGlas, 0, 86)
                    ALLG_FEHL_aufnehmen(1, liFehlerGlas, piGlasNr, "", 8017, False) '--- Glas unbestellbar
                End If
                gtGlasProdukt(piIdx).bNeedsPermission = oResult.NeedsPermission.GetValueOrDefault
                gtGlasProdukt(piIdx).bFolgeGlas = oResult.IstFolgeProdukt.GetValueOrDefault

                ''---Standard/Sonderglas
                AuswertenProdukt(piIdx, oResult.Produkt)

                ' When a new slot was taken, its two print texts are copied back into the input
                ' slot.
                If piGlasNr > 0 AndAlso piIdxEin <> piIdxAkt Then
                    gtGlasProdukt(piIdxEin).sDruckTextErf(0) = gtGlasProdukt(piIdxAkt).sDruckTextErf(0)
                    gtGlasProdukt(piIdxEin).sDruckTextErf(1) = gtGlasProdukt(piIdxAkt).sDruckTextErf(1)
                End If

                ' A permission date longer than five characters counts as an existing permission.
                ' Without a current glass error, that permission is cleared and the class-85 error
                ' of the glass is deleted.
                If piGlasNr > 0 AndAlso gtGlasProdukt(piIdx).sPermittedAt.Length > 5 Then
                    If lbGlasFehler = False Then 'wenn Fehler geändert wurde, Fehler rausnehmen
                        gtGlasProdukt(piIdx).sPermittedBy = ""
                        gtGlasProdukt(piIdx).sPermittedAt = ""
                        ALLG_FEHL_KlassNr_GLAS(liFehlerGlas, 0, 85)
                        ALLG_FEHL_loeschen(3, liFehlerGlas, liFehlerGlas, piGlasNr, 0)
                    End If
                    PruefeGleicheZeiger(piGlasNr, piIdxEin, 0)
                    If lbGlasFehler = False AndAlso piIdxEin <> piIdxAkt Then
                        gtGlasProdukt(piIdxEin).sPermittedBy = ""
                        gtGlasProdukt(piIdxEin).sPermittedAt = ""
                        gtGlasProdukt(piIdxEin).bNeedsPermission = False
                    End If
                End If
            End If

            ' This is computed after the branch above, so a permission cleared there makes
            ' lbPermitted False.
            lbPermitted = gtGlasProdukt(piIdxAkt).sPermittedAt.Length > 5

            If lbGlasFehler Then
                'Programmabbruch, wenn keine Freigabe möglich
                If xiProgramm = 1 AndAlso (Asc_C(CSaftmerk.merkmal3) And 4) = 0 Then
                    ' A permission request is sent only when xiProgramm is 1, bit 4 of merkmal3 is
                    ' clear, the product needs permission and a product was returned.
                    If gtGlasProdukt(piIdx).bNeedsPermission Then
                        If lbOk Then
                            Dim oPermission As [Global].GetPermissionResult = StdGlasGetPermissionService.Execute(oResult.GetFehler)
                            ' A missing CallReturn counts as refused, which leaves the errors and
                            ' the permission fields untouched.
                            If oPermission.CallReturn.GetValueOrDefault Then
                                'Programmabbruch ist verhindert, Systemgrenzen jetzt löschen
                                ALLG_SetzeBit(CSaftmerk.gstatus, 64 + 128, TypeBitBedingung.AB_SICHER_NO)
                                gtSchalter.bProgrammAenderung = True

                                'Fehlerflag muss rein physisch (Fehler 86) gelöscht werden
                                ALLG_FEHL_KlassNr_GLAS(liFehlerGlas, 0, 86)
                                ALLG_FEHL_loeschen(3, liFehlerGlas, liFehlerGlas, piGlasNr, 0)
                                gtGlasProdukt(piIdxAkt).sPermittedBy = oPermission.PermittedBy
                                gtGlasProdukt(piIdxAkt).sPermittedAt = oPermission.PermittedAt
                                If piGlasNr > 0 Then
                                    PruefeGleicheZeiger(piGlasNr, piIdxEin, piIdxAkt)
                                End If
                                ' When a new slot was taken, the input slot receives the same
                                ' permitter and date and is marked as needing permission.
                                If piIdxEin <> piIdxAkt Then
                                    gtGlasProdukt(piIdxEin).sPermittedBy = gtGlasProdukt(piIdxAkt).sPermittedBy
                                    gtGlasProdukt(piIdxEin).sPermittedAt = gtGlasProdukt(piIdxAkt).sPermittedAt
                                    gtGlasProdukt(piIdxEin).bNeedsPermission = True
                                End If
                            End If
                        End If
                    End If
                End If

                'Fehlerbehandlung Maske67_ProduktSuche: Tabpage2_Validating, := 5
                'GL_FEHLER_GEMAPPED_04
                psp_GrpPTR(1) = piGlasNr
                ' The error evaluation targets the working slot only when its first comparison
                ' size is 0; otherwise slot 0 is passed.
                If gtGlasProdukt(piIdx).eVglGroesse(0) = 0 Then
                    liIdxFehler = piIdx
                Else
                    liIdxFehler = 0
                End If
                ' lbPermitted still holds its value from before the permission request, so a
                ' permission granted earlier in this call is not seen here.
                AuswertenProduktFehler(liIdxFehler, psp_GrpPTR, oResult.GetFehler, True, lbOk, False, lbPermitted)
            End If
        End Sub

#End Region
    End Class
End Namespace
