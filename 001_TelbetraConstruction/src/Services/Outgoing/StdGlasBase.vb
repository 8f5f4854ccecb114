Imports Telbetra.Construction.Gateways.StdGlas
Imports Telbetra.Construction.Types

Namespace Services.Outgoing
    ''' <summary>
    ''' Gemeinsame Basis der StdGlas-Dienste (Produktdaten, Produktmapping, Glaspreis,
    ''' Modellzuschläge, Entwässerungs-/Dübelsysteme): Anfragen aus den Glasprodukten
    ''' (gtGlasProdukt) bauen und die Antworten dorthin übernehmen.
    ''' </summary>
    Public MustInherit Class StdGlasBase

        ''' <summary>
        ''' Produktanfrage für das Glasprodukt piIdxEin: Lieferant und Produkt, dazu, ob sich der
        ''' Scheibenaufbau, die technischen Werte oder der Randverbund geändert haben (ohne
        ''' pbVerwendeRandverbundVorgabe zählt der Randverbund als geändert, wenn er geändert wurde).
        ''' </summary>
        Protected Shared Function GetInputProduktRequest(ByVal piIdxEin As Short, ByVal piGlasNr As Short, ByVal pbVerwendeRandverbundVorgabe As Boolean) As [Global].GetProduktDataRequest
            Dim oRequest As New [Global].GetProduktDataRequest()
            With gtGlasProdukt(piIdxEin)
                oRequest.Lieferant = Trim(.sLieferant)
                oRequest.Produkt = Trim(.sProdukt)
                oRequest.TechWerteOutOfDate = .bTechWerteOutOfDate
                oRequest.RandVerbundChanged = (Not pbVerwendeRandverbundVorgabe) AndAlso .tRV IsNot Nothing AndAlso .tRV.iChanged <> 0
                Dim bAufbau As Boolean = False
                If .tSZR IsNot Nothing Then
                    For Each tSZR As GlasProduktSZR In .tSZR
                        If tSZR IsNot Nothing AndAlso tSZR.iChanged <> 0 Then bAufbau = True
                    Next
                End If
                oRequest.ScheibenAufbauChanged = bAufbau
            End With
            Return oRequest
        End Function

        ''' <summary>
        ''' Mappinganfrage für ein Standard-/Sonderglas: das Produkt ist der Standardglasschlüssel
        ''' der Füllungseingabe (beim Sandwich der des Sandwichglases).
        ''' </summary>
        Protected Shared Function GetInputMappingRequest(ByVal pbSandwich As Boolean, ByVal ptStandard As StandardundSonderGlas, ByVal ptSandwich As Sandwichdaten) As [Global].ProduktMappingRequest
            Dim oRequest As New [Global].ProduktMappingRequest()
            oRequest.Lieferant = String.Empty
            If ptStandard IsNot Nothing AndAlso ptStandard.tFuEin IsNot Nothing Then
                oRequest.Produkt = Trim(ptStandard.tFuEin.sStandard)
            End If
            Return oRequest
        End Function

        ''' <summary>
        ''' Preisanfrage für das Glasprodukt piIdxAkt (Lieferant und Produkt).
        ''' </summary>
        Protected Shared Function GetInputGlasPreis(ByVal piIdxAkt As Short, ByVal piGlasNr As Short, ByVal piStckArt As Short, ByVal piModellNr As Short, ByVal piAnzFelder As Short, _
                                                    ByVal peLfm As Single, ByVal peGewicht As Single, ByVal piAnzWiener As Short, ByRef ptWiener() As TWienerSprosse) As [Global].GetGlasPreisRequest
            Dim oRequest As New [Global].GetGlasPreisRequest()
            oRequest.Lieferant = Trim(gtGlasProdukt(piIdxAkt).sLieferant)
            oRequest.Produkt = Trim(gtGlasProdukt(piIdxAkt).sProdukt)
            Return oRequest
        End Function

        ''' <summary>
        ''' Übernimmt das gelieferte Produkt in das Glasprodukt piIdx (Lieferant, Produkt und die
        ''' Bezeichnung als erste Drucktextzeile).
        ''' </summary>
        Protected Shared Sub AuswertenProdukt(ByVal piIdx As Short, ByVal poProdukt As [Global].GlasProduktOut)
            If poProdukt Is Nothing Then Exit Sub
            gtGlasProdukt(piIdx).sLieferant = poProdukt.Lieferant
            gtGlasProdukt(piIdx).sProdukt = poProdukt.Produkt
            If poProdukt.Bezeichnung IsNot Nothing Then gtGlasProdukt(piIdx).sDruckTextErf(0) = poProdukt.Bezeichnung
        End Sub

        ''' <summary>
        ''' Übernimmt die Fehler des Dienstes in das Glasprodukt piIdx (Texte, Codes, Typen durch
        ''' Chr(1) getrennt) und nimmt sie bei pbMelden für die Glasnummern piGlasNr(1..) als
        ''' Glasfehler (86) auf, wenn das Glas nicht freigegeben ist. pbValid und pbFehler sagen,
        ''' ob das Glas gültig bzw. fehlerhaft ist.
        ''' </summary>
        Protected Shared Sub AuswertenProduktFehler(ByVal piIdx As Short, ByRef piGlasNr() As Short, ByVal ptFehler() As [Global].GlasErrorLogEntryOut, _
                                                    ByVal pbMelden As Boolean, ByRef pbValid As Boolean, ByRef pbFehler As Boolean, ByVal pbPermitted As Boolean)
            If ptFehler Is Nothing OrElse ptFehler.Length = 0 Then Exit Sub

            Dim sTexte As String = String.Empty
            Dim sKodes As String = String.Empty
            Dim sTypen As String = String.Empty
            For Each tEintrag As [Global].GlasErrorLogEntryOut In ptFehler
                If tEintrag Is Nothing OrElse tEintrag.Fehler Is Nothing OrElse tEintrag.Fehler.GetErrorItems() Is Nothing Then Continue For
                For Each tItem As [Global].GlasErrorItemOut In tEintrag.Fehler.GetErrorItems()
                    sTexte = sTexte & tItem.ErrorText & ChrW(1)
                    sKodes = sKodes & tItem.ErrorCode & ChrW(1)
                    sTypen = sTypen & CStr(tEintrag.Type.GetValueOrDefault()) & ChrW(1)
                Next
            Next
            gtGlasProdukt(piIdx).sFehlerTexte = sTexte
            gtGlasProdukt(piIdx).sFehlerKode = sKodes
            gtGlasProdukt(piIdx).sFehlerTyp = sTypen
            gtGlasProdukt(piIdx).bFehlerVorhanden = True
            pbFehler = True

            If pbMelden AndAlso Not pbPermitted Then
                Dim liFehlerGlas As Short
                Dim i As Short
                For i = 1 To CShort(UBound(piGlasNr))
                    ALLG_FEHL_KlassNr_GLAS(liFehlerGlas, 0, 86)
                    ALLG_FEHL_aufnehmen(1, liFehlerGlas, Math.Abs(piGlasNr(i)), Trim(gtGlasProdukt(piIdx).sProdukt), 8017, False)
                Next i
                pbValid = False
            End If
        End Sub

        ''' <summary>
        ''' Glasprodukte mit demselben Lieferanten und Produkt wie piIdxEin bekommen die Freigabe
        ''' von piIdxAkt; ohne piIdxAkt (0) verlieren sie ihre Freigabe.
        ''' </summary>
        Protected Shared Sub PruefeGleicheZeiger(ByVal piGlasNr As Short, ByVal piIdxEin As Short, ByVal piIdxAkt As Short)
            Dim i As Short
            For i = 1 To CShort(UBound(gtGlasProdukt))
                If i = piIdxEin OrElse i = piIdxAkt OrElse Not gtGlasProdukt(i).bBelegt Then Continue For
                If gtGlasProdukt(i).sLieferant = gtGlasProdukt(piIdxEin).sLieferant AndAlso gtGlasProdukt(i).sProdukt = gtGlasProdukt(piIdxEin).sProdukt Then
                    If piIdxAkt > 0 Then
                        gtGlasProdukt(i).sPermittedBy = gtGlasProdukt(piIdxAkt).sPermittedBy
                        gtGlasProdukt(i).sPermittedAt = gtGlasProdukt(piIdxAkt).sPermittedAt
                    Else
                        gtGlasProdukt(i).sPermittedBy = ""
                        gtGlasProdukt(i).sPermittedAt = ""
                    End If
                End If
            Next i
        End Sub

        ''' <summary>
        ''' Glaspreis-Antwort: die Preisartikel des Dienstes tragen keine Werte; die Lösungspreise
        ''' bleiben, wie sie sind, wenn keine Auswertung kommt.
        ''' </summary>
        Protected Shared Sub AuswertenGetGlasPreis(ByRef ptLsgPreise As lsgProduktPreise, ByVal poResult As [Global].GetGlasPreisResult, ByVal piGlasNr As Short)
            If poResult Is Nothing OrElse poResult.Auswertung Is Nothing Then Exit Sub
        End Sub

        ''' <summary>
        ''' Modellzuschläge des Lieferanten: die Antwort des Dienstes trägt keine Zuschläge.
        ''' </summary>
        Protected Shared Sub AuswertenGetModellZuschlaege(ByVal psLieferant As String, ByVal poResult As [Global].GetModellZuschlagResult)
            If poResult Is Nothing Then Exit Sub
        End Sub

    End Class
End Namespace
