Imports Telbetra.Construction.Gateways.Technic3D.Fitting

Namespace Services.Outgoing
    ''' <summary>
    ''' Gemeinsame Basis der Beschlagsdienste (AnalysisFittingService): die Anfrage an die
    ''' Beschlagsanalyse aus den Flügeldaten bauen.
    ''' </summary>
    Public MustInherit Class FittingServiceBase

        ''' <summary>
        ''' Anfrage für die Flügel indices(1..numberOfIndices): Sprache, Beschlaggruppe der Position
        ''' und je Flügel die Automatikparameter Elementbreite und -höhe sowie die Türbandparameter.
        ''' flag, omitHandleLocation, useLspNumber und lspNumbers wählen, was die Analyse liefert;
        ''' die Anfrage führt dafür keine Felder.
        ''' </summary>
        Protected Shared Function GetInput(ByVal flag As Short, ByVal numberOfIndices As Integer, ByVal indices As Short(), ByVal omitHandleLocation As Boolean, _
                                           ByVal useLspNumber As Boolean, ByVal lspNumbers As Integer()) As FittingRequest
            Dim oParameter As New List(Of FittingAutoParIn)
            Dim i As Integer
            For i = 1 To numberOfIndices
                If indices Is Nothing OrElse i > UBound(indices) Then Exit For
                Dim iFeldNr As Short = indices(i)
                If iFeldNr <= 0 OrElse iFeldNr > BSz.feldueb Then Continue For
                Dim iElement As Short = CShort(Asc_C(BSfeldueb(iFeldNr).bldueb(1)))
                If iElement > 0 AndAlso iElement <= BS1z.bldueb Then oParameter.AddRange(erf031.MBBS_KBI_Fluegel_ElementBrHoe(iElement))
                Dim iSnr As Short = BSfeldueb(iFeldNr).fptr(1)
                If iSnr > 0 Then oParameter.AddRange(erf031.MBBS_KBI_Fluegel_TuerbandParameter(iFeldNr, iSnr))
            Next i
            Return New FittingRequest(gtDaten67.sSprache2, Trim(CSaftmerk.beschlag.ToString), oParameter.ToArray())
        End Function

        ''' <summary>
        ''' Wertet das Ergebnis der Beschlagsanalyse in die Beschlagsexporttabellen (gtBesEx*) aus;
        ''' MBBS_ServiceBeschlag hat sie vorher geleert. Das Ergebnis des Dienstes führt keine
        ''' Einträge, die Tabellen bleiben leer.
        ''' </summary>
        Protected Shared Sub MBBS_KBE(ByVal poResult As FittingResult)
            If poResult Is Nothing Then Exit Sub
        End Sub

    End Class
End Namespace
