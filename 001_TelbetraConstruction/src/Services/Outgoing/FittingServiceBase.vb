Namespace Services.Outgoing
    ''' <summary>
    ''' Gemeinsame Basis der Beschlagsdienste (AnalysisFittingService).
    ''' </summary>
    Public MustInherit Class FittingServiceBase
    End Class
End Namespace
