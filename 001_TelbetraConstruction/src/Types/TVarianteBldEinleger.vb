' Holds one variant record: a Boolean switch, a Short length, a profile type byte and six strings,
' plus a Clone that copies them. Every string starts as String.Empty and every string setter
' rejects Nothing, so the string getters never return Nothing. Clone builds the copy through the
' same public setters.
Option Explicit On
Option Infer Off
Option Strict On

Namespace Types

    Public NotInheritable Class TVarianteBldEinleger
        Implements ISimpleCloneable(Of TVarianteBldEinleger)

        Private m_bNurBeiFalzwechsel As Boolean
        Private m_iQuerLg As Short
        Private m_yProfilTyp As Byte
        ''' <summary>
        ''' Starting every string at String.Empty instead of Nothing, together with the null check
        ''' in each setter, keeps these fields non-null for the whole life of the object.
        ''' </summary>
        Private m_sQuer As String = String.Empty
        Private m_sEinlA As String = String.Empty
        Private m_sBldI As String = String.Empty
        Private m_sBeschlag As String = String.Empty
        Private m_sEinlAVar As String = String.Empty
        Private m_sBldIVar As String = String.Empty

        Public Property bNurBeiFalzwechsel As Boolean
            Get
                Return m_bNurBeiFalzwechsel
            End Get
            Set(value As Boolean)
                m_bNurBeiFalzwechsel = value
            End Set
        End Property

        ''' <summary>
        ''' Short allows -32768 to 32767. The value is stored unchecked, including zero and negative
        ''' numbers.
        ''' </summary>
        Public Property iQuerLg As Short
            Get
                Return m_iQuerLg
            End Get
            Set(value As Short)
                m_iQuerLg = value
            End Set
        End Property

        Public Property yProfilTyp As Byte
            Get
                Return m_yProfilTyp
            End Get
            Set(value As Byte)
                m_yProfilTyp = value
            End Set
        End Property

        Public Property sQuer As String
            Get
                Return m_sQuer
            End Get
            Set(value As String)
                ' Nothing throws ArgumentNullException and leaves the previous value in place. An
                ' empty string is accepted. The other five string setters below follow the same
                ' rule.
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                m_sQuer = value
            End Set
        End Property

        Public Property sEinlA As String
            Get
                Return m_sEinlA
            End Get
            Set(value As String)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                m_sEinlA = value
            End Set
        End Property

        Public Property sBldI As String
            Get
                Return m_sBldI
            End Get
            Set(value As String)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                m_sBldI = value
            End Set
        End Property

        Public Property sBeschlag As String
            Get
                Return m_sBeschlag
            End Get
            Set(value As String)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                m_sBeschlag = value
            End Set
        End Property

        Public Property sEinlAVar As String
            Get
                Return m_sEinlAVar
            End Get
            Set(value As String)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                m_sEinlAVar = value
            End Set
        End Property

        Public Property sBldIVar As String
            Get
                Return m_sBldIVar
            End Get
            Set(value As String)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                m_sBldIVar = value
            End Set
        End Property

        Public Function Clone() As TVarianteBldEinleger Implements ISimpleCloneable(Of TVarianteBldEinleger).Clone
            ' The object initializer runs each property setter, so the string null checks run
            ' again. They always pass, because the source fields are never Nothing. Strings are
            ' immutable, so the original and the copy sharing the same string objects cannot
            ' affect each other.
            Return New TVarianteBldEinleger() With {
                .bNurBeiFalzwechsel = Me.bNurBeiFalzwechsel,
                .iQuerLg = Me.iQuerLg,
                .yProfilTyp = Me.yProfilTyp,
                .sQuer = Me.sQuer,
                .sEinlA = Me.sEinlA,
                .sBldI = Me.sBldI,
                .sBeschlag = Me.sBeschlag,
                .sEinlAVar = Me.sEinlAVar,
                .sBldIVar = Me.sBldIVar
            }
        End Function

    End Class

End Namespace
