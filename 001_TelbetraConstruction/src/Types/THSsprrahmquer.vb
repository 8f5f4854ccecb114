Namespace Types

    ''' <summary>
    ''' Record without byte conversion; it only copies itself.
    ''' </summary>
    Public NotInheritable Class THSsprrahmquer
        Implements ISimpleCloneable(Of THSsprrahmquer)

        ''' <summary>
        ''' Each FixedString is created with its length here (11 for profnr, 30 for sBez), and the
        ''' setters read that length back from the current field, so these lengths stay the same for
        ''' the life of the record.
        ''' </summary>
        Private m_profnr As New Text.FixedString(11)
        Private m_sBez As New Text.FixedString(30)
        ''' <summary>
        ''' These five Short fields, like eZuBrZus, have setters with no checks, so any Short value
        ''' is stored as given and a new record holds 0 in each.
        ''' </summary>
        Private m_aptr As Short
        Private m_iPtr As Short
        Private m_iZptr As Short
        Private m_iZanz As Short
        Private m_iBrCheck As Short
        ''' <summary>
        ''' VB array bounds are upper indices, so eBrMinMax has 2 elements and eDicke has 4.
        ''' </summary>
        Private m_eBrMinMax(1) As Single
        Private m_eZuBrZus As Single
        Private m_eDicke(3) As Single

        Public Sub New()
            ' Passes the backing arrays through the getters, so Initialize acts on the fields
            ' themselves.
            Initialize(eBrMinMax, 0F)
            Initialize(eDicke, 0F)
        End Sub

        Public Property profnr As Text.FixedString
            Get
                Return m_profnr
            End Get
            Set(ByVal value As Text.FixedString)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                ' The assigned object is not kept: a new FixedString is built from it with the
                ' field's current length, so after any assignment the property still reports
                ' length 11.
                m_profnr = New Text.FixedString(m_profnr.Length, value)
            End Set
        End Property

        Public Property sBez As Text.FixedString
            Get
                Return m_sBez
            End Get
            Set(ByVal value As Text.FixedString)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                ' Same as profnr, with the length held at 30.
                m_sBez = New Text.FixedString(m_sBez.Length, value)
            End Set
        End Property

        Public Property aptr As Short
            Get
                Return m_aptr
            End Get
            Set(ByVal value As Short)
                m_aptr = value
            End Set
        End Property

        Public Property iPtr As Short
            Get
                Return m_iPtr
            End Get
            Set(ByVal value As Short)
                m_iPtr = value
            End Set
        End Property

        Public Property iZptr As Short
            Get
                Return m_iZptr
            End Get
            Set(ByVal value As Short)
                m_iZptr = value
            End Set
        End Property

        Public Property iZanz As Short
            Get
                Return m_iZanz
            End Get
            Set(ByVal value As Short)
                m_iZanz = value
            End Set
        End Property

        Public Property iBrCheck As Short
            Get
                Return m_iBrCheck
            End Get
            Set(ByVal value As Short)
                m_iBrCheck = value
            End Set
        End Property

        ''' <summary>
        ''' The getter returns the backing array, so element writes change the record directly. The
        ''' setter copies into it and throws ArgumentOutOfRangeException unless the length is
        ''' exactly 2.
        ''' </summary>
        Public Property eBrMinMax As Single()
            Get
                Return m_eBrMinMax
            End Get
            Set(ByVal value As Single())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                ' With eBrMinMax holding 2 elements, assigning a 3-element array throws here
                ' before Array.Copy runs, so a rejected assignment leaves both stored values
                ' unchanged.
                If m_eBrMinMax.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                ' Copying instead of storing value keeps the caller's array separate, so later
                ' writes to it do not reach this record.
                Array.Copy(value, m_eBrMinMax, value.Length)
            End Set
        End Property

        Public Property eZuBrZus As Single
            Get
                Return m_eZuBrZus
            End Get
            Set(ByVal value As Single)
                m_eZuBrZus = value
            End Set
        End Property

        ''' <summary>
        ''' Same rule as eBrMinMax, with a required length of 4.
        ''' </summary>
        Public Property eDicke As Single()
            Get
                Return m_eDicke
            End Get
            Set(ByVal value As Single())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                ' For eDicke only a 4-element array passes; any other length, including an empty
                ' array, throws.
                If m_eDicke.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_eDicke, value.Length)
            End Set
        End Property

        Public Function Clone() As THSsprrahmquer Implements ISimpleCloneable(Of THSsprrahmquer).Clone
            ' New runs the constructor, so the clone's two arrays already exist at lengths 2 and 4
            ' when Array.Copy writes into them below.
            Dim _returnValue As New THSsprrahmquer
            ' The profnr and sBez setters build one more FixedString from each cloned value, so
            ' the clone's fields keep lengths 11 and 30 whatever length the cloned value has.
            _returnValue.profnr = Me.profnr.Clone
            _returnValue.sBez = Me.sBez.Clone
            _returnValue.aptr = Me.aptr
            _returnValue.iPtr = Me.iPtr
            _returnValue.iZptr = Me.iZptr
            _returnValue.iZanz = Me.iZanz
            _returnValue.iBrCheck = Me.iBrCheck
            ' Copies into the new instance's own arrays, so the clone shares no array with this
            ' record.
            Array.Copy(Me.eBrMinMax, _returnValue.eBrMinMax, Me.eBrMinMax.Length)
            _returnValue.eZuBrZus = Me.eZuBrZus
            Array.Copy(Me.eDicke, _returnValue.eDicke, Me.eDicke.Length)
            Return _returnValue
        End Function
    End Class

End Namespace
