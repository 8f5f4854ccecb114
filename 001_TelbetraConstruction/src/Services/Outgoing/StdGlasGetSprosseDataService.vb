' Gathers the keys and colours of one glazing bar, chosen by bar index and position, from the
' shared bar, system and glass product tables. It sends them as a bar data request to the glass
' gateway and returns the result unchanged. The system bar key, the bar kind and the outer and
' inner colour keys are chosen by fallbacks and by bits of iChanged. A special system colour
' marker may be cleared or turned into a changed flag. Explicit colours are sent only when the bar
' colour counts as changed, and piPtrGP selects the glass product that supplies the supplier, pane
' thicknesses and spacer data.
Imports Telbetra.Construction.Gateways
Imports Telbetra.Construction.Gateways.StdGlas
Imports Telbetra.Framework

Namespace Services.Outgoing
    ''' <summary>
    ''' Service zum Abholen der Sprossendaten:
    ''' S28004
    ''' </summary>
    Public NotInheritable Class StdGlasGetSprosseDataService

#Region "Properties"
#End Region

#Region "Constructors"
        Private Sub New()
        End Sub

#End Region

#Region "Methods"

        ''' <summary>
        ''' Abholen der Sprossendaten
        ''' </summary>
        ''' <param name="piIdx">Der Sprossenindex</param>
        ''' <param name="piLage">Die Lage der Sprosse</param>
        ''' <param name="piPtrGP">Zeiger auf Glasprodukte</param>
        ''' <returns>Das Ergebnis der Anfrage</returns>
        Public Shared Function Execute(piIdx As Short, piLage As Short, piPtrGP As Short) As [Global].GetSprosseDataResult
            ' This is 0 when the variant type is "5" and 1 otherwise; it selects the entry of
            ' CSaftmerk.tSpr that supplies the default colours.
            Dim liSprArt As Short
            Dim oGateway As IStdGlasGateway = SingletonBase(Of GatewayProvider, Lazy(Of GatewayProvider)).Instance.GetStdGlasGateway()

            Dim psSystemFarbeAussenKey As String = String.Empty
            Dim psSystemFarbeInnenKey As String = String.Empty

            Dim psSystemSprosseKey As String = String.Empty
            ' A key stored on the bar position takes priority; only an empty trimmed key falls
            ' back to the variant tables.
            psSystemSprosseKey = Trim(BSsprbenutzer(piIdx).tWiener(piLage).sSystemKey)
            ' The material decides which table is read: SSKsprvar directly, or otherwise SSHsprvar
            ' through SSHspr456.
            If CSaftmerk.material.IsAluminumOrPlasticsOrAluPlus Then 'KDNR 17389
                If psSystemSprosseKey = "" Then
                    psSystemSprosseKey = gtSysSpr(SSKsprvar(BSsprbenutzer(piIdx).daten.variante(piLage)).iWiener).sKey
                End If
                If SSKsprvar(BSsprbenutzer(piIdx).daten.variante(piLage)).sTyp = "5" Then
                    liSprArt = 0
                Else
                    liSprArt = 1
                End If
            Else
                If psSystemSprosseKey = "" Then
                    psSystemSprosseKey = gtSysSpr(SSHspr456(SSHsprvar(BSsprbenutzer(piIdx).daten.variante(piLage)).ptr).wiener).sKey
                End If
                If SSHsprvar(BSsprbenutzer(piIdx).daten.variante(piLage)).typ = "5" Then
                    liSprArt = 0
                Else
                    liSprArt = 1
                End If
            End If

            ' Bit 16 of iChanged selects the bar's own outer colour key and bit 32 its own inner
            ' key; otherwise the defaults of the bar kind are used. For example, iChanged = 48
            ' takes both keys from the bar, while 16 takes only the outer one.
            If ((BSsprbenutzer(piIdx).tWiener(piLage).iChanged And 16) > 0) Then
                psSystemFarbeAussenKey = BSsprbenutzer(piIdx).tWiener(piLage).sSystemFarbeAussenKey
            Else
                psSystemFarbeAussenKey = CSaftmerk.tSpr(liSprArt).sSystemFarbeAussenKey
            End If
            If ((BSsprbenutzer(piIdx).tWiener(piLage).iChanged And 32) > 0) Then
                psSystemFarbeInnenKey = BSsprbenutzer(piIdx).tWiener(piLage).sSystemFarbeInnenKey
            Else
                psSystemFarbeInnenKey = CSaftmerk.tSpr(liSprArt).sSystemFarbeInnenKey
            End If
            ' Bit 8 marks a changed system colour.
            Dim lbSystemFarbeChanged As Boolean = ((BSsprbenutzer(piIdx).tWiener(piLage).iChanged And 8) > 0) 'Systemfarbe_Changed
            ' If the marker "*****" appears without the changed flag, the flag is set when the bar
            ' kind takes the spacer colour. Otherwise the key is blanked in the shared table, and
            ' that blank key persists after the call.
            If BSsprbenutzer(piIdx).tWiener(piLage).sSystemFarbeKey = "*****" AndAlso Not lbSystemFarbeChanged Then 'Sonderalu 15800
                If CSaftmerk.tSpr(liSprArt).bNehmeAbsthalterFarbe Then
                    lbSystemFarbeChanged = True
                Else
                    BSsprbenutzer(piIdx).tWiener(piLage).sSystemFarbeKey = ""
                End If
            End If

            ' Bit 4 counts only when the system colour has not changed. For example, iChanged = 12
            ' gives a changed system colour and an unchanged bar colour.
            Dim lbSprosseFarbeChanged As Boolean
            If lbSystemFarbeChanged Then
                lbSprosseFarbeChanged = False
            Else
                lbSprosseFarbeChanged = ((BSsprbenutzer(piIdx).tWiener(piLage).iChanged And 4) > 0) 'SprosseFarbe_Changed
            End If

            Dim oGlasSprosseFarbe As [Global].GlasSprosseFarbeIn = Nothing
            Dim voGlasSprosseFarbe As New List(Of [Global].GlasSprosseFarbeIn)
            ' When the bar colour has changed, exactly two colour entries are sent, one from each
            ' of rows 0 and 1 of iRGB and sRal; otherwise the colour array is empty.
            If lbSprosseFarbeChanged Then
                Dim li As Short
                For li = 0 To 1
                    oGlasSprosseFarbe = New [Global].GlasSprosseFarbeIn(BSsprbenutzer(piIdx).tWiener(piLage).iRGB(li, 0),
                                                                    BSsprbenutzer(piIdx).tWiener(piLage).iRGB(li, 1),
                                                                    BSsprbenutzer(piIdx).tWiener(piLage).iRGB(li, 2),
                                                                    BSsprbenutzer(piIdx).tWiener(piLage).sRal(li))
                    voGlasSprosseFarbe.Add(oGlasSprosseFarbe)
                Next
            End If

            ' The colour key passed here may have been blanked above. The pane thicknesses of the
            ' first three tSZR entries and the spacer fields come from the glass product at
            ' piPtrGP.
            Dim oRequest As New [Global].GetSprosseDataRequest(gsLangKey, gtDaten67.sSprache2,
                                                             psSystemSprosseKey,
                                                             BSsprbenutzer(piIdx).tWiener(piLage).sSystemFarbeKey, psSystemFarbeAussenKey, psSystemFarbeInnenKey,
                                                             BSsprbenutzer(piIdx).tWiener(piLage).sSystemLageKey,
                                                             gtGlasProdukt(piPtrGP).sLieferant,
                                                             BSsprbenutzer(piIdx).tWiener(piLage).sBem,
                                                             gtGlasProdukt(piPtrGP).tSZR(0).eDicke, gtGlasProdukt(piPtrGP).tSZR(1).eDicke, gtGlasProdukt(piPtrGP).tSZR(2).eDicke,
                                                             lbSystemFarbeChanged, gtGlasProdukt(piPtrGP).tRV.sAbstHalter, gtGlasProdukt(piPtrGP).tRV.sAbstFarbe, gtGlasProdukt(piPtrGP).tRV.sAbstFarbeSystem,
                                                             lbSprosseFarbeChanged, BSsprbenutzer(piIdx).tWiener(piLage).sFarbeBez, voGlasSprosseFarbe.ToArray())

            oRequest.ParentWindowHandle = SingletonBase(Of SystemSettings, Lazy(Of SystemSettings)).Instance.ParentWindowHandle.Handle

            Dim oResult As [Global].GetSprosseDataResult = Nothing
            Using oCookieProxy = New ErrorHandlerCookieProxy(ErrorHandlerCookieProxy.Mode.Collect)
                oResult = oGateway.GetSprosseData(oRequest)
            End Using

            Return oResult
        End Function

#End Region
    End Class
End Namespace
