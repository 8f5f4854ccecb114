' Implementations turn one LogEntry into its output string and expose a SwitchTimeUnits flag.
Namespace Logging
    Public Interface ILogFormat
        Function FormatEntry(entry As LogEntry) As String
        ReadOnly Property SwitchTimeUnits As Boolean
    End Interface
End Namespace
