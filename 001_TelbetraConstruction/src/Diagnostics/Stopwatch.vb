' Extends the framework stopwatch with Print, which writes the elapsed time followed by a caller's
' message to debug output.
Imports System
Imports System.Text
Imports System.Diagnostics
Imports Telbetra.Construction.Text
Imports System.Windows.Forms

Namespace Diagnostics
    ''' <summary>
    ''' Erweitert die System.Diagnostics.Stopwatch-Klasse.
    ''' </summary>
    Public Class Stopwatch
        Inherits System.Diagnostics.Stopwatch

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Schreibt den aktuellen Messstand in den Debug-Output mit der gegebenen Mitteilung.
        ''' </summary>
        Public Sub Print(ByVal message As String)
            ' Pausing while the message is built keeps the formatting cost out of the measurement.
            ' The earlier running state is restored at the end, so a stopped watch stays stopped.
            Dim lIsRunning As Boolean = Me.IsRunning
            If lIsRunning Then Me.Stop()

            Dim lMessage As New StringBuilder
            lMessage.Append("Elapsed: ")
            lMessage.Append(Me.Elapsed.ToString())
            lMessage.Append(" ")
            lMessage.Append(message)
            ' Debug.WriteLine produces output only in builds that define DEBUG.
            System.Diagnostics.Debug.WriteLine(lMessage.ToString())

            If lIsRunning Then Me.Start()
        End Sub
    End Class
End Namespace
