' Holds a record of Int16 codes, a Boolean, a Char, two five-element Single arrays and further
' Int16, Single and Int32 values, and can clone itself. Unlike TMK2punkte and TMK3punkte, it has
' no byte form, only Clone. The arrays are fixed at five entries. The setters copy into them after
' a length check, and Clone copies element by element into the new instance's own arrays, so
' original and copy never share an array.
Option Explicit On
Option Strict On


Namespace Types

    Public NotInheritable Class TMK4punkte
        Implements ISimpleCloneable(Of TMK4punkte)

        Private m_satzart As Int16
        Private m_lgtype As Int16
        Private m_bGPnullsetzen As Boolean
        Private m_kz As Char
        ''' <summary>
        ''' Upper bound 4 gives x and vs five Singles each.
        ''' </summary>
        Private m_x(4) As Single
        Private m_vs(4) As Single
        Private m_awinkel As Single
        Private m_iWas As Int16
        Private m_iLage As Int16
        Private m_lfdnr As Int16
        Private m_iLfdNrFalz As Int16
        Private m_eFalz As Single
        Private m_lspnr As Int32


        ''' <summary>
        ''' Both arrays come from the field initializers. This call sets every entry to 0.
        ''' </summary>
        Public Sub New()
            Initialize(Of Single)(x, 0.0F)
            Initialize(Of Single)(vs, 0.0F)
        End Sub


        Public Property satzart() As Int16
            Get
                Return m_satzart
            End Get
            Set(ByVal value As Int16)
                m_satzart = value
            End Set
        End Property

        Public Property lgtype() As Int16
            Get
                Return m_lgtype
            End Get
            Set(ByVal value As Int16)
                m_lgtype = value
            End Set
        End Property

        Public Property bGPnullsetzen() As Boolean
            Get
                Return m_bGPnullsetzen
            End Get
            Set(ByVal value As Boolean)
                m_bGPnullsetzen = value
            End Set
        End Property

        Public Property kz() As Char
            Get
                Return m_kz
            End Get
            Set(ByVal value As Char)
                m_kz = value
            End Set
        End Property

        Public Property x() As Single()
            Get
                ' Returns the stored array itself, so callers can change single entries in place.
                Return m_x
            End Get
            Set(ByVal value As Single())
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                ' Any length other than 5 throws ArgumentOutOfRangeException. A five-element array
                ' is copied in, so later changes to the caller's array do not reach this object.
                If (m_x.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
                ' Array kopieren
                Array.Copy(value, m_x, value.Length)
            End Set
        End Property

        Public Property vs() As Single()
            Get
                Return m_vs
            End Get
            Set(ByVal value As Single())
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                If (m_vs.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
                ' Array kopieren
                Array.Copy(value, m_vs, value.Length)
            End Set
        End Property

        Public Property awinkel() As Single
            Get
                Return m_awinkel
            End Get
            Set(ByVal value As Single)
                m_awinkel = value
            End Set
        End Property

        Public Property iWas() As Int16
            Get
                Return m_iWas
            End Get
            Set(ByVal value As Int16)
                m_iWas = value
            End Set
        End Property

        Public Property iLage() As Int16
            Get
                Return m_iLage
            End Get
            Set(ByVal value As Int16)
                m_iLage = value
            End Set
        End Property

        Public Property lfdnr() As Int16
            Get
                Return m_lfdnr
            End Get
            Set(ByVal value As Int16)
                m_lfdnr = value
            End Set
        End Property

        Public Property iLfdNrFalz() As Int16
            Get
                Return m_iLfdNrFalz
            End Get
            Set(ByVal value As Int16)
                m_iLfdNrFalz = value
            End Set
        End Property

        Public Property eFalz() As Single
            Get
                Return m_eFalz
            End Get
            Set(ByVal value As Single)
                m_eFalz = value
            End Set
        End Property

        Public Property lspnr() As Int32
            Get
                Return m_lspnr
            End Get
            Set(ByVal value As Int32)
                m_lspnr = value
            End Set
        End Property


        ''' <summary>
        ''' Every field is copied. A field added to the class but not listed here keeps its default
        ''' value in the copy.
        ''' </summary>
        Public Function Clone() As TMK4punkte Implements ISimpleCloneable(Of TMK4punkte).Clone
            Dim returnValue As New TMK4punkte

            With returnValue
                .satzart = satzart
                .lgtype = lgtype
                .bGPnullsetzen = bGPnullsetzen
                .kz = kz
                ' Copies all five entries into the arrays the new instance already owns.
                Array.Copy(Me.x, .x, Me.x.Length)
                Array.Copy(vs, .vs, vs.Length)
                .awinkel = awinkel
                .iWas = iWas
                .iLage = iLage
                .lfdnr = lfdnr
                .iLfdNrFalz = iLfdNrFalz
                .eFalz = eFalz
                .lspnr = lspnr
            End With 'returnValue

            Return (returnValue)
        End Function

    End Class

End Namespace
