Namespace Logging
    ''' <summary>
    ''' Base for the entry formats; SwitchTimeUnits is fixed once at construction.
    ''' </summary>
    Public MustInherit Class LogFormat
        Implements ILogFormat

        Private m_SwitchTimeUnits As Boolean

        ''' <summary>
        ''' Leaves SwitchTimeUnits False, so time spans print in milliseconds.
        ''' </summary>
        Protected Sub New()
        End Sub

        Protected Sub New(switchTimeUnits As Boolean)
            m_SwitchTimeUnits = switchTimeUnits
        End Sub

        ''' <summary>
        ''' Gets a value indicating if an automatic switch between milliseconds
        ''' and larger time units is to be used.
        ''' </summary>
        ''' <value>
        ''' <c>True</c> if an automatic switch is used.
        ''' </value>
        Public ReadOnly Property SwitchTimeUnits As Boolean Implements ILogFormat.SwitchTimeUnits
            Get
                Return m_SwitchTimeUnits
            End Get
        End Property

        ''' <summary>
        ''' Converts a log entry to a formatted string.
        ''' </summary>
        ''' <param name="entry">The log entry to convert.</param>
        ''' <returns>A formatted string.</returns>
        Public Overridable Function FormatEntry(entry As LogEntry) As String Implements ILogFormat.FormatEntry
            ' A format that does not override this writes empty lines to the log file.
            Return String.Empty
        End Function
    End Class

End Namespace
