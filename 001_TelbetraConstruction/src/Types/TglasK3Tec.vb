Namespace Types
''' <summary>
''' Holds a flag and a byte buffer. Unlike the other records here it has no Clone, and the buffer is
''' stored and returned by reference, so every holder of it shares one array.
''' </summary>
Public NotInheritable Class TglasK3Tec
#Region "Members"
    ''' <summary>
    ''' Specifies if K3Tec change data have to be created.
    ''' </summary>
    ''' <remarks>
    ''' Default: False.
    ''' </remarks>
    Private m_bCreateK3TecChangeData As Boolean = False
    ''' <summary>
    ''' The glass change data.
    ''' </summary>
    Private m_K3TecChangeData As Byte() = Nothing
#End Region

#Region "Properties"
    ''' <summary>
    ''' Determines if K3Tec change data have to be created.
    ''' </summary>
    Public Property bCreateK3TecChangeData As Boolean
        Get
            Return m_bCreateK3TecChangeData
        End Get
        Set(value As Boolean)
            m_bCreateK3TecChangeData = value
        End Set
    End Property
    ''' <summary>
    ''' Gets or sets the K3Tec change data.
    ''' </summary>
    Public Property K3TecChangeData As Byte()
        Get
            Return m_K3TecChangeData
        End Get
        Set(value As Byte())
            ' Nothing is accepted, and it is also the starting value.
            m_K3TecChangeData = value
        End Set
    End Property
#End Region

End Class
End Namespace
