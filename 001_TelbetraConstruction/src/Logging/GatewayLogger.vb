' Implements IGatewayLogger over existing calls: IsLoggingEnabled reads gtSchalter.bLoggen, and
' the overridable Log forwards each message unchanged to erfz25.Loggen.
Imports Telbetra.Construction.Gateways

Namespace Logging
    Public Class GatewayLogger
        Implements IGatewayLogger

        Public ReadOnly Property IsLoggingEnabled As Boolean Implements IGatewayLogger.IsLoggingEnabled
            Get
                Return gtSchalter.bLoggen
            End Get
        End Property

        Public Overridable Sub Log(message As String) Implements IGatewayLogger.Log
            erfz25.Loggen(message)
        End Sub
    End Class
End Namespace
