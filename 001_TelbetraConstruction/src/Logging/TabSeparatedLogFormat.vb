' Renders a LogEntry as one tab-separated line for import into spreadsheets or other tools. Each
' time value is written as two fields, a number and its unit, and the working set as a number and
' "KiB". A row therefore has nine fields: Id, timestamp, duration, duration unit, working set,
' KiB, user time, user unit and message. The number fields are right-aligned with spaces and use
' the invariant culture, so the decimal point is always a dot.
Imports System.Globalization
Imports System.Text

Namespace Logging
    ''' <summary>
    ''' Provides a tab-separated format for (text) log entries.
    ''' </summary>
    Public Class TabSeparatedLogFormat
        Inherits LogFormat

        Sub New()
            MyBase.New()
        End Sub

        Sub New(switchTimeUnits As Boolean)
            MyBase.New(switchTimeUnits)
        End Sub

        ''' <summary>
        ''' Converts a time span into its string representation with respect to
        ''' the <see cref="SwitchTimeUnits"/> property.
        ''' </summary>
        ''' <param name="timeSpan">The time span to be formatted.</param>
        ''' <returns>The time span string.</returns>
        Private Function GetTimeQuantity(timeSpan As TimeSpan) As String
            Dim result As String = String.Empty

            If SwitchTimeUnits Then
                ' Each test uses a strict greater-than, so a boundary value stays in the smaller
                ' unit: exactly 1000 ms prints as "1000" with "ms", while 1500 ms becomes " 1.500"
                ' with "s". Likewise, 90 minutes exceeds 60 and prints as " 1.500" with "h".
                If timeSpan.TotalMilliseconds > 1000 Then
                    If timeSpan.TotalSeconds > 60 Then
                        If timeSpan.TotalMinutes > 60 Then
                            If timeSpan.TotalHours > 24 Then
                                result = String.Format(CultureInfo.InvariantCulture, "{0,7:##0.000}{1}d", timeSpan.TotalDays, vbTab)
                            Else
                                result = String.Format(CultureInfo.InvariantCulture, "{0,6:#0.000}{1}h", timeSpan.TotalHours, vbTab)
                            End If
                        Else
                            result = String.Format(CultureInfo.InvariantCulture, "{0,6:#0.000}{1}m", timeSpan.TotalMinutes, vbTab)
                        End If
                    Else
                        result = String.Format(CultureInfo.InvariantCulture, "{0,6:#0.000}{1}s", timeSpan.TotalSeconds, vbTab)
                    End If
                Else
                    ' ###0 rounds the double to whole milliseconds, and the width of 4 fits any
                    ' value up to 1000.
                    result = String.Format(CultureInfo.InvariantCulture, "{0,4:###0}{1}ms", timeSpan.TotalMilliseconds, vbTab)
                End If
            Else
                ' Without unit switching, every value stays in whole milliseconds, padded to 15
                ' characters.
                result = String.Format(CultureInfo.InvariantCulture, "{0,15:#0}{1}ms", timeSpan.TotalMilliseconds, vbTab)
            End If

            Return result
        End Function

        ''' <summary>
        ''' Converts a log entry to a formatted string.
        ''' </summary>
        ''' <param name="entry">The log entry to convert.</param>
        ''' <returns>A formatted string.</returns>
        Public Overrides Function FormatEntry(entry As LogEntry) As String
            Dim stringBuilder As New StringBuilder

            ' The Id is not padded, so the width of the first field grows with the count.
            stringBuilder.Append(entry.Id)
            stringBuilder.Append(vbTab)
            stringBuilder.Append(entry.TimeStamp.ToString("yyyy-MM-dd HH:mm:ss:fff"))

            stringBuilder.Append(vbTab)
            stringBuilder.Append(GetTimeQuantity(entry.Duration))

            stringBuilder.Append(vbTab)
            ' VB's / yields a Double, and #0 rounds it: 5,000,000 bytes / 1024 = 4882.8125, which
            ' prints as 4883.
            stringBuilder.Append(String.Format(CultureInfo.InvariantCulture, "{0,12:#0}{1}KiB", entry.WorkingSet / 1024, vbTab))

            stringBuilder.Append(vbTab)
            stringBuilder.Append(GetTimeQuantity(entry.UserProcessorTime))

            stringBuilder.Append(vbTab)
            stringBuilder.Append(entry.Message)

            Return stringBuilder.ToString()
        End Function

    End Class

End Namespace
