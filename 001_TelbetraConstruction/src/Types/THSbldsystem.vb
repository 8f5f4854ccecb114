' Holds one record of fixed-size fields: three scalars, four numeric arrays, two FixedString texts
' and a two-slot string array, and can copy itself through ISimpleCloneable. The field
' declarations allocate each array at its final size, and no array field is ever replaced
' afterwards. The constructor passes each array to Utility.Initialize. The array setters copy
' element by element into the existing storage. Clone builds a fresh instance and copies into that
' instance's own arrays, so the length of every array field stays fixed for the life of the
' object.
Option Strict On
Option Explicit On 

Namespace Types
Public NotInheritable Class THSbldsystem
    Implements ISimpleCloneable(Of THSbldsystem)

#Region " private Daten "

    Private m_eUfWert As Single         'rea  (TYP=F)
    Private m_bSystemGedreht As Boolean 'boo  (TYP=L)
    Private m_bZusatzProfJeElement As Boolean   'boo  (TYP=L)
    ''' <summary>
    ''' VB sizes arrays by upper bound, so (6) gives seven elements, indices 0 to 6. The
    ''' VBFixedArray attribute states the same bound for Visual Basic fixed-length record I/O.
    ''' </summary>
    <VBFixedArray(6)> Private m_qptr(6) As Int16     'fix Arr [0..6]
    <VBFixedArray(6)> Private m_breite(6) As Single  'fix Arr [0..6]
    ''' <summary>
    ''' Upper bound 4 gives five elements, indices 0 to 4. The eckptr array on the next line, with
    ''' bound 10, gives eleven.
    ''' </summary>
    <VBFixedArray(4)> Private m_aptr(4) As Int16     'fix Arr [0..4]
    <VBFixedArray(10)> Private m_eckptr(10) As Int16  'fix Arr [0..10]
    ''' <summary>
    ''' Created with widths 11 and 30. The setters pass the current field's Length back into the
    ''' FixedString constructor, so each replacement is built with whatever width the field already
    ''' reports.
    ''' </summary>
    Private m_sKbez As New Text.FixedString(11)        'fix  (TYP=C)
    Private m_sLangbez As New Text.FixedString(30)     'fix  (TYP=C)
    ''' <summary>
    ''' Two string slots, indices 0 and 1, which hold Nothing right after allocation. The
    ''' constructor then passes them to Utility.Initialize with String.Empty.
    ''' </summary>
    <VBFixedArray(1)> Private m_sDruckText(1) As String  'fix Arr [0..1]

#End Region ' private Daten

#Region " Satz-Felder "

    Public Property eUfWert() As Single
        Get
            Return m_eUfWert
        End Get
        Set(ByVal Value As Single)
            m_eUfWert = Value
        End Set
    End Property

    Public Property bSystemGedreht() As Boolean
        Get
            Return m_bSystemGedreht
        End Get
        Set(ByVal Value As Boolean)
            m_bSystemGedreht = Value
        End Set
    End Property

    Public Property bZusatzProfJeElement() As Boolean
        Get
            Return m_bZusatzProfJeElement
        End Get
        Set(ByVal Value As Boolean)
            m_bZusatzProfJeElement = Value
        End Set
    End Property

    ''' <summary>
    ''' The getter hands out the internal array itself, so a caller can change elements in place
    ''' without going through the setter.
    ''' </summary>
    Public Property qptr() As Int16()
        Get
            Return m_qptr
        End Get
        Set(ByVal Value As Int16())
            ' A null array is rejected, and so is any array whose length differs from the
            ' seven-element field. For example, a six-element array throws
            ' ArgumentOutOfRangeException before anything is copied.
            If Value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            If m_qptr.Length <> Value.Length Then
                Throw New ArgumentOutOfRangeException("value")
            End If
            ' Copies values into the existing array rather than storing Value, so later changes to
            ' the caller's array do not reach this object.
            Array.Copy(Value, m_qptr, Value.Length)
        End Set
    End Property

    Public Property breite() As Single()
        Get
            Return m_breite
        End Get
        Set(ByVal Value As Single())
            If Value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            If m_breite.Length <> Value.Length Then
                Throw New ArgumentOutOfRangeException("value")
            End If
            Array.Copy(Value, m_breite, Value.Length)
        End Set
    End Property

    Public Property aptr() As Int16()
        Get
            Return m_aptr
        End Get
        Set(ByVal Value As Int16())
            If Value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            If m_aptr.Length <> Value.Length Then
                Throw New ArgumentOutOfRangeException("value")
            End If
            Array.Copy(Value, m_aptr, Value.Length)
        End Set
    End Property

    Public Property eckptr() As Int16()
        Get
            Return m_eckptr
        End Get
        Set(ByVal Value As Int16())
            If Value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            If m_eckptr.Length <> Value.Length Then
                Throw New ArgumentOutOfRangeException("value")
            End If
            Array.Copy(Value, m_eckptr, Value.Length)
        End Set
    End Property

    Public Property sKbez() As Text.FixedString
        Get
            Return m_sKbez
        End Get
        Set(ByVal Value As Text.FixedString)
            If Value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            ' Wraps the value in a new FixedString of the field's current Length, so this object
            ' never holds the instance the caller passed in.
            m_sKbez = New Text.FixedString(m_sKbez.Length, Value)
        End Set
    End Property

    Public Property sLangbez() As Text.FixedString
        Get
            Return m_sLangbez
        End Get
        Set(ByVal Value As Text.FixedString)
            If Value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            m_sLangbez = New Text.FixedString(m_sLangbez.Length, Value)
        End Set
    End Property

    Public Property sDruckText() As String()
        Get
            Return m_sDruckText
        End Get
        Set(ByVal Value As String())
            If Value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            If m_sDruckText.Length <> Value.Length Then
                Throw New ArgumentOutOfRangeException("value")
            End If
            Array.Copy(Value, m_sDruckText, Value.Length)
        End Set
    End Property

#End Region ' Satz-Felder

#Region " Konstruktor "

    ''' <summary>
    ''' In VB, field initializers run right after MyBase.New. The arrays passed to
    ''' Utility.Initialize below are therefore already allocated at their declared sizes.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Utility.Initialize(qptr, 0S)
        Utility.Initialize(breite, 0.0F)
        Utility.Initialize(aptr, 0S)
        Utility.Initialize(eckptr, 0S)
        Utility.Initialize(sDruckText, String.Empty)
    End Sub

#End Region ' Konstruktor

#Region " ISimpleCloneable(Of THSbldsystem) "

#Region " Clone "

    Public Function Clone() As THSbldsystem Implements ISimpleCloneable(Of THSbldsystem).Clone
        ' The new instance's constructor has already allocated its own arrays, so the Array.Copy
        ' calls below fill those rather than sharing the source arrays.
        Dim target As New THSbldsystem
        target.eUfWert = eUfWert
        target.bSystemGedreht = bSystemGedreht
        target.bZusatzProfJeElement = bZusatzProfJeElement
        Array.Copy(qptr, target.qptr, qptr.Length)
        Array.Copy(breite, target.breite, breite.Length)
        Array.Copy(aptr, target.aptr, aptr.Length)
        Array.Copy(eckptr, target.eckptr, eckptr.Length)
        ' Clone yields a separate FixedString, and the sKbez setter then wraps it once more at the
        ' target field's Length.
        target.sKbez = sKbez.Clone
        target.sLangbez = sLangbez.Clone
        ' The string array goes through Utility.Clone instead of Array.Copy; both arrays have two
        ' slots.
        Utility.Clone(sDruckText, target.sDruckText)
        Return target
    End Function

#End Region ' Clone

#End Region ' ISimpleCloneable(Of THSbldsystem)

End Class 'THSbldsystem
End Namespace
