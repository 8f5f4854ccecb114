' Holds one immutable log record that FileLogger.Log fills and an ILogFormat renders into a line.
' Every value is set once in the constructor, and the private setters keep it fixed afterwards.
' The formats read each property to build the columns of the text line.
Namespace Logging
    Public Class LogEntry
        Private m_Id As Integer
        Private m_TimeStamp As DateTime
        ''' <summary>
        ''' As filled by FileLogger.Log, this is the time since the previous written entry, and zero
        ''' for the first.
        ''' </summary>
        Private m_Duration As TimeSpan
        Private m_UserProcessorTime As TimeSpan
        ''' <summary>
        ''' Raw bytes from WorkingSet64; the formats divide by 1024 to show KiB.
        ''' </summary>
        Private m_WorkingSet As Long
        ''' <summary>
        ''' The initializer is overwritten by the constructor, so a Nothing message stays Nothing.
        ''' </summary>
        Private m_Message As String = String.Empty

        Public Sub New(id As Integer,
                       timeStamp As DateTime,
                       duration As TimeSpan,
                       userProcessorTime As TimeSpan,
                       workingSet As Long,
                       message As String)
            Me.Id = id
            Me.TimeStamp = timeStamp
            Me.Duration = duration
            Me.UserProcessorTime = userProcessorTime
            Me.WorkingSet = workingSet
            Me.Message = message
        End Sub

        Public Property Id As Integer
            Get
                Return m_Id
            End Get
            Private Set(value As Integer)
                m_Id = value
            End Set
        End Property

        Public Property TimeStamp As DateTime
            Get
                Return m_TimeStamp
            End Get
            Private Set(value As DateTime)
                m_TimeStamp = value
            End Set
        End Property

        Public Property Duration As TimeSpan
            Get
                Return m_Duration
            End Get
            Private Set(value As TimeSpan)
                m_Duration = value
            End Set
        End Property

        Public Property UserProcessorTime As TimeSpan
            Get
                Return m_UserProcessorTime
            End Get
            Private Set(value As TimeSpan)
                m_UserProcessorTime = value
            End Set
        End Property

        Public Property WorkingSet As Long
            Get
                Return m_WorkingSet
            End Get
            Private Set(value As Long)
                m_WorkingSet = value
            End Set
        End Property

        Public Property Message As String
            Get
                Return m_Message
            End Get
            Private Set(value As String)
                m_Message = value
            End Set
        End Property
    End Class

End Namespace
