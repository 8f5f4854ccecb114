' Holds one record of two fixed-width texts, two small Single arrays, a Boolean, a Single and
' three Int16 values; it offers only ISimpleCloneable, with no byte-array conversion. The arrays
' are declared without a size and only get storage from ReDim in the constructor, which also
' creates the texts at widths 11 and 30. Every other member relies on that having happened. The
' array setters copy into the existing storage, so the arrays keep two and four elements, and
' Clone copies each field into a freshly constructed instance.
Option Strict On
Option Explicit On 

Namespace Types
Public NotInheritable Class THSevquer
    Implements ISimpleCloneable(Of THSevquer)

#Region " private Daten "

    Private m_bDickeBearbeitbar As Boolean
    Private m_profnr As Text.FixedString        'fix  (TYP=C)
    Private m_sBez As Text.FixedString  'fix  (TYP=C)
    Private m_iBrCheck As Int16         'int  (TYP=I)
    ''' <summary>
    ''' Declared without bounds, so this field is Nothing until the constructor's ReDim gives it two
    ''' elements, indices 0 and 1. The eDicke field likewise gets four elements, indices 0 to 3.
    ''' </summary>
    <VBFixedArray(1)> Private m_eBrMinMax() As Single    'fix Arr [0..1]
    Private m_eZuBrZus As Single        'rea  (TYP=F)
    <VBFixedArray(3)> Private m_eDicke() As Single      'fix Arr [0..3]
    Private m_iZptr As Int16            'int  (TYP=I)
    Private m_iZanz As Int16            'int  (TYP=I)

#End Region ' private Daten

#Region " Satz-Felder "

    Public Property bDickeBearbeitbar() As Boolean
        Get
            Return m_bDickeBearbeitbar
        End Get
        Set(ByVal Value As Boolean)
            m_bDickeBearbeitbar = Value
        End Set
    End Property

    Public Property profnr() As Text.FixedString
        Get
            Return m_profnr
        End Get
        Set(ByVal Value As Text.FixedString)
            If Value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            m_profnr = New Text.FixedString(m_profnr.Length, Value)
        End Set
    End Property

    Public Property sBez() As Text.FixedString
        Get
            Return m_sBez
        End Get
        Set(ByVal Value As Text.FixedString)
            If Value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            m_sBez = New Text.FixedString(m_sBez.Length, Value)
        End Set
    End Property

    Public Property iBrCheck() As Int16
        Get
            Return m_iBrCheck
        End Get
        Set(ByVal Value As Int16)
            m_iBrCheck = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns the internal array, so element changes made by a caller go straight into this
    ''' record.
    ''' </summary>
    Public Property eBrMinMax() As Single()
        Get
            Return m_eBrMinMax
        End Get
        Set(ByVal Value As Single())
            ' The length check compares against the array ReDim created. Only two-element arrays
            ' are accepted here, and only four-element ones for eDicke.
            If Value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            If m_eBrMinMax.Length <> Value.Length Then
                Throw New ArgumentOutOfRangeException("value")
            End If
            Array.Copy(Value, m_eBrMinMax, Value.Length)
        End Set
    End Property

    Public Property eZuBrZus() As Single
        Get
            Return m_eZuBrZus
        End Get
        Set(ByVal Value As Single)
            m_eZuBrZus = Value
        End Set
    End Property

    Public Property eDicke() As Single()
        Get
            Return m_eDicke
        End Get
        Set(ByVal Value As Single())
            If Value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            If m_eDicke.Length <> Value.Length Then
                Throw New ArgumentOutOfRangeException("value")
            End If
            Array.Copy(Value, m_eDicke, Value.Length)
        End Set
    End Property

    Public Property iZptr() As Int16
        Get
            Return m_iZptr
        End Get
        Set(ByVal Value As Int16)
            m_iZptr = Value
        End Set
    End Property

    Public Property iZanz() As Int16
        Get
            Return m_iZanz
        End Get
        Set(ByVal Value As Int16)
            m_iZanz = Value
        End Set
    End Property

#End Region ' Satz-Felder

#Region " Overrides "

#Region " ISimpleCloneable(Of THSevquer) "

    Public Function Clone() As THSevquer Implements ISimpleCloneable(Of THSevquer).Clone
        ' The new instance's constructor has already allocated its own arrays, so the Array.Copy
        ' calls fill those and the clone shares no array with this record.
        Dim target As New THSevquer
        target.bDickeBearbeitbar = bDickeBearbeitbar
        target.profnr = profnr.Clone
        target.sBez = sBez.Clone
        target.iBrCheck = iBrCheck
        Array.Copy(eBrMinMax, target.eBrMinMax, eBrMinMax.Length)
        target.eZuBrZus = eZuBrZus
        Array.Copy(eDicke, target.eDicke, eDicke.Length)
        target.iZptr = iZptr
        target.iZanz = iZanz
        Return target
    End Function

#End Region ' ISimpleCloneable(Of THSevquer)

#End Region ' Overrides

#Region " Konstruktor "

    Public Sub New()
        MyBase.New()
        m_profnr = New Text.FixedString(11)
        m_sBez = New Text.FixedString(30)
        ' ReDim has to come before Utility.Initialize below; the properties return these fields
        ' and would otherwise hand Nothing to Initialize.
        ReDim m_eBrMinMax(1)
        ReDim m_eDicke(3)
        Utility.Initialize(eBrMinMax, 0.0F)
        Utility.Initialize(eDicke, 0.0F)
    End Sub

#End Region ' Konstruktor

End Class ' THSevquer
End Namespace
