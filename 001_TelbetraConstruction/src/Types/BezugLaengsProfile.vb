Namespace Types
''' <summary>
''' Record of eight whole numbers that only offers cloning; it has no byte-record form.
''' </summary>
Public NotInheritable Class BezugLaengsProfile
    Implements ISimpleCloneable(Of BezugLaengsProfile)

#Region " private fields "
    ''' <summary>
    ''' The six Short fields hold the full 16-bit range from -32768 to 32767, and every field starts
    ''' at zero on a new instance until a setter or Clone assigns it.
    ''' </summary>
    Private m_iWasWo As Short
    Private m_iIdxWo As Short
    ''' <summary>
    ''' The Int32 fields are exposed as Integer, which is the same type in VB, so no value is
    ''' narrowed.
    ''' </summary>
    Private m_lLspNrWo As Int32
    Private m_iSatzart As Short
    Private m_iWasWer As Short
    Private m_iIdxWer As Short
    Private m_iSchicht As Short
    Private m_lLspNrWer As Int32
#End Region

    ''' <summary>
    ''' Each property is a plain pass-through to its field with no checks, so a setter stores any
    ''' value, negatives and zero included, and the getter returns it unchanged.
    ''' </summary>
    Public Property iWasWo As Short
        Get
            Return m_iWasWo
        End Get
        Set(value As Short)
            m_iWasWo = value
        End Set
    End Property

    Public Property iIdxWo As Short
        Get
            Return m_iIdxWo
        End Get
        Set(value As Short)
            m_iIdxWo = value
        End Set
    End Property

    ''' <summary>
    ''' lLspNrWo and lLspNrWer are the only 32-bit members, so they alone can hold values beyond the
    ''' Short range, such as 70000.
    ''' </summary>
    Public Property lLspNrWo As Integer
        Get
            Return m_lLspNrWo
        End Get
        Set(value As Integer)
            m_lLspNrWo = value
        End Set
    End Property

    Public Property iSatzart As Short
        Get
            Return m_iSatzart
        End Get
        Set(value As Short)
            m_iSatzart = value
        End Set
    End Property

    Public Property iWasWer As Short
        Get
            Return m_iWasWer
        End Get
        Set(value As Short)
            m_iWasWer = value
        End Set
    End Property

    Public Property iIdxWer As Short
        Get
            Return m_iIdxWer
        End Get
        Set(value As Short)
            m_iIdxWer = value
        End Set
    End Property

    Public Property iSchicht As Short
        Get
            Return m_iSchicht
        End Get
        Set(value As Short)
            m_iSchicht = value
        End Set
    End Property

    Public Property lLspNrWer As Integer
        Get
            Return m_lLspNrWer
        End Get
        Set(value As Integer)
            m_lLspNrWer = value
        End Set
    End Property

#Region " Clone "
    ''' <summary>
    ''' Clone reads and writes through the properties rather than the fields, so any logic placed in
    ''' a getter or setter also runs while cloning. For example, a source holding iSchicht = 3 and
    ''' lLspNrWer = 70000 yields a new object with those same values, and changing either object
    ''' afterwards leaves the other as it was.
    ''' </summary>
    Public Function Clone() As BezugLaengsProfile Implements ISimpleCloneable(Of BezugLaengsProfile).Clone
        ' All eight fields are value types, so the clone shares no state with the original.
        Return New BezugLaengsProfile With {.iWasWo = Me.iWasWo,
                                            .iIdxWo = Me.iIdxWo,
                                            .lLspNrWo = Me.lLspNrWo,
                                            .iSatzart = Me.iSatzart,
                                            .iWasWer = Me.iWasWer,
                                            .iIdxWer = Me.iIdxWer,
                                            .iSchicht = Me.iSchicht,
                                            .lLspNrWer = Me.lLspNrWer}
    End Function
#End Region
End Class
End Namespace
