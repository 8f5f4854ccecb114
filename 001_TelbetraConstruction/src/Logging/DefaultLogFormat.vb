Imports System.Globalization
Imports System.Text

Namespace Logging
    ''' <summary>
    ''' Provides the default format for (text) log entries.
    ''' </summary>
    Public Class DefaultLogFormat
        Inherits LogFormat

        ''' <summary>
        ''' Creates a new default log format with no automatic time unit
        ''' switch.
        ''' </summary>
        Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Creates a new default log format advising if an automatic switch
        ''' between milliseconds and larger time units is to be used.
        ''' </summary>
        ''' <param name="switchTimeUnits">If set to
        ''' <c>True</c>, an automatic switch is used.</param>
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
            ' Each comparison is strict, so exactly 1000 ms stays in milliseconds and exactly 60 s
            ' prints as "60.000 s" rather than switching unit.
            Dim result As String = String.Empty

            ' With switching, 1500 ms gives "  1.500 s " and 90 s gives "  1.500 m ", using the
            ' largest unit whose threshold is exceeded.
            If SwitchTimeUnits Then
                If timeSpan.TotalMilliseconds > 1000 Then
                    If timeSpan.TotalSeconds > 60 Then
                        If timeSpan.TotalMinutes > 60 Then
                            If timeSpan.TotalHours > 24 Then
                                result = String.Format(CultureInfo.InvariantCulture, "{0,7:##0.000} d ", timeSpan.TotalDays)
                            Else
                                result = String.Format(CultureInfo.InvariantCulture, "{0,7:#0.000} h ", timeSpan.TotalHours)
                            End If
                        Else
                            result = String.Format(CultureInfo.InvariantCulture, "{0,7:#0.000} m ", timeSpan.TotalMinutes)
                        End If
                    Else
                        result = String.Format(CultureInfo.InvariantCulture, "{0,7:#0.000} s ", timeSpan.TotalSeconds)
                    End If
                Else
                    ' The space after d, h, m and s makes each unit three characters long, like "
                    ' ms", so the text after the span lines up in every case.
                    result = String.Format(CultureInfo.InvariantCulture, "{0,7:##0} ms", timeSpan.TotalMilliseconds)
                End If
            Else
                ' Without switching the span stays in milliseconds, padded to 15 characters; a 2 h
                ' span prints as "        7200000 ms".
                result = String.Format(CultureInfo.InvariantCulture, "{0,15:#0} ms", timeSpan.TotalMilliseconds)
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

            ' Width 10 fits the largest Integer, 2147483647, so the Id column stays aligned for
            ' every entry number.
            stringBuilder.Append(String.Format(CultureInfo.InvariantCulture, "{0,10:#########0} ", entry.Id))
            stringBuilder.Append(entry.TimeStamp.ToString("yyyy-MM-dd HH:mm:ss:fff"))

            stringBuilder.Append(" (Diff:")
            stringBuilder.Append(GetTimeQuantity(entry.Duration))

            stringBuilder.Append(", Work:")
            ' VB's / yields a Double, so the KiB value is rounded, not truncated; 10485760 bytes
            ' prints as 10240 KiB.
            stringBuilder.Append(String.Format(CultureInfo.InvariantCulture, "{0,12:#0} KiB", entry.WorkingSet / 1024))

            stringBuilder.Append(", User:")
            stringBuilder.Append(GetTimeQuantity(entry.UserProcessorTime))
            stringBuilder.Append("): ")
            stringBuilder.Append(entry.Message)
            Return stringBuilder.ToString()
        End Function

    End Class

End Namespace
