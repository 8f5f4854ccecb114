' Writes formatted log lines to one text file through a process-wide instance built lazily by the
' Singleton base. The shared constructor registers a factory that takes the file name and,
' optionally, an ILogFormat; the instance then opens the file and hooks the base's Create and
' Destroy events. Create turns logging on, and Destroy turns it off and releases the writer. Each
' Log call snapshots time, working set and user processor time into a LogEntry, has LogFormat
' render it, and advances the running Id and previous timestamp that the next entry's duration is
' measured from.
Imports Telbetra.Construction.Gateways
Imports Telbetra.Framework

Namespace Logging
    Public Class FileLogger
        Inherits Singleton(Of FileLogger)

        Private m_FileName As String
        Private m_StreamWriter As System.IO.StreamWriter
        Private m_IsLogging As Boolean
        Private m_LastId As Integer = 1
        Private m_LastTimeStamp As DateTime?
        Private m_LogFormat As ILogFormat

        ''' <summary>
        ''' Registers [New] as the factory the singleton base calls to build its single instance, so
        ''' instances are made only through the private constructors.
        ''' </summary>
        Shared Sub New()
            SingletonBase(Of FileLogger, Lazy(Of FileLogger)).Factory = AddressOf [New]
        End Sub

        ''' <summary>
        ''' One argument gives a file name with DefaultLogFormat(True); two give a file name and an
        ''' ILogFormat, where DirectCast throws if the second is not one. Any other count returns
        ''' Nothing.
        ''' </summary>
        Private Shared Function [New](ParamArray args() As Object) As FileLogger
            Dim value As FileLogger = Nothing

            If args.Length = 1 Then
                value = New FileLogger(args(0).ToString)
            ElseIf args.Length = 2 Then
                value = New FileLogger(args(0).ToString, DirectCast(args(1), ILogFormat))
            End If

            Return value
        End Function

        Private Sub New(fileName As String)
            Me.New(fileName, New DefaultLogFormat(True))
        End Sub

        Private Sub New(fileName As String, logFormat As ILogFormat)

            MyBase.New()

            ' Create and Destroy come from the singleton base; the handlers tie logging on and off
            ' to the instance's lifetime.
            AddHandler Create, AddressOf OnCreate
            AddHandler Destroy, AddressOf OnDestroy

            ' The False argument overwrites rather than appends, so any earlier content of the
            ' file is lost when the instance is built.
            StreamWriter = New System.IO.StreamWriter(fileName, False)
            StreamWriter.AutoFlush = True
            FileName = fileName
            Me.LogFormat = logFormat
        End Sub

        Private Property FileName As String
            Get
                Return m_FileName
            End Get
            Set(value As String)
                m_FileName = value
            End Set
        End Property

        Private Property StreamWriter As System.IO.StreamWriter
            Get
                Return m_StreamWriter
            End Get
            Set(value As System.IO.StreamWriter)
                m_StreamWriter = value
            End Set
        End Property

        Public Property IsLogging As Boolean
            Get
                Return m_IsLogging
            End Get
            Private Set(value As Boolean)
                m_IsLogging = value
            End Set
        End Property

        Private Property LastId As Integer
            Get
                Return m_LastId
            End Get
            Set(value As Integer)
                m_LastId = value
            End Set
        End Property

        Public Property LastTimeStamp As DateTime?
            Get
                Return m_LastTimeStamp
            End Get
            Private Set(value As DateTime?)
                m_LastTimeStamp = value
            End Set
        End Property

        Public Property LogFormat As ILogFormat
            Get
                Return m_LogFormat
            End Get
            Private Set(value As ILogFormat)
                m_LogFormat = value
            End Set
        End Property

        Public Sub Start()
            IsLogging = True
        End Sub

        Public Sub [Stop]()
            IsLogging = False
        End Sub

        ''' <summary>
        ''' Does nothing unless Start or the Create handler has set IsLogging. Duration is the gap
        ''' since the previously written entry; e.g. entries at 10:00:00.000 and 10:00:01.500 give
        ''' the second one Id 2 and Duration 1.5 s.
        ''' </summary>
        Public Sub Log(message As String)
            If IsLogging Then
                Dim currentTime As Date = Date.Now
                ' Stays TimeSpan.Zero for the first entry, since no earlier timestamp exists yet.
                Dim duration As TimeSpan

                If LastTimeStamp.HasValue Then
                    duration = (currentTime - LastTimeStamp.Value)
                End If

                Dim workingSet As Long = System.Diagnostics.Process.GetCurrentProcess.WorkingSet64
                Dim userProcessorTime As TimeSpan = System.Diagnostics.Process.GetCurrentProcess.UserProcessorTime
                Dim logEntry As LogEntry = New LogEntry(LastId, currentTime, duration, userProcessorTime, workingSet, message)

                StreamWriter.WriteLine(LogFormat.FormatEntry(logEntry))
                StreamWriter.Flush()

                ' Advanced only after the line is written, so if formatting or writing throws, the
                ' entry's Id is reused and the next duration still counts from the last written
                ' entry.
                LastId += 1
                LastTimeStamp = currentTime
            End If
        End Sub

        Public Overrides Function ToString() As String
            Return FileName
        End Function

        Private Sub OnCreate(sender As Object, args As EventArgs)
            [Start]()
        End Sub

        ''' <summary>
        ''' Clears IsLogging before disposing, so later Log calls return early instead of touching
        ''' the released writer.
        ''' </summary>
        Private Sub OnDestroy(sender As Object, args As EventArgs)
            [Stop]()
            StreamWriter.Flush()
            StreamWriter.Dispose()
            StreamWriter = Nothing
        End Sub

    End Class
End Namespace
