Option Explicit On
Option Infer Off
Option Strict On

Namespace Types

    ''' <summary>
    ''' Same fields as TVarianteBldEinleger, without bNurBeiFalzwechsel and with sBldIFw added.
    ''' String fields start as String.Empty and every string setter rejects Nothing, so no string
    ''' property returns Nothing.
    ''' </summary>
    Public NotInheritable Class TVarianteBldEinlegerFw
        Implements ISimpleCloneable(Of TVarianteBldEinlegerFw)

        ''' <summary>
        ''' A Short, so -32768 to 32767. No range is checked.
        ''' </summary>
        Private m_iQuerLg As Short
        ''' <summary>
        ''' yProfilTyp is a Byte, so 0 to 255, kept as given with no check; with Option Strict On a
        ''' caller must convert wider integers explicitly, and CByte of a value such as 300 throws
        ''' OverflowException before the setter runs.
        ''' </summary>
        Private m_yProfilTyp As Byte
        ''' <summary>
        ''' Field initializers run before the constructor body, so a new instance already holds
        ''' String.Empty in every string field and its getters never return Nothing, even if no
        ''' setter is ever called.
        ''' </summary>
        Private m_sQuer As String = String.Empty
        Private m_sEinlA As String = String.Empty
        Private m_sBldI As String = String.Empty
        Private m_sBldIFw As String = String.Empty
        Private m_sBeschlag As String = String.Empty
        Private m_sEinlAVar As String = String.Empty
        Private m_sBldIVar As String = String.Empty

        ''' <summary>
        ''' Any Short goes through unchanged, including zero and negative values; the setter adds no
        ''' rule beyond the field's type.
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
                ' The check runs before the assignment, so a Nothing value throws and leaves the
                ' old string in place, while an empty string is accepted and stored. For example,
                ' after sQuer = "A", setting sQuer = Nothing throws and sQuer still returns "A".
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

        Public Property sBldIFw As String
            Get
                Return m_sBldIFw
            End Get
            Set(value As String)
                ' sBldIFw keeps the same rule as the other strings, so code that reads it needs no
                ' Nothing check.
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                m_sBldIFw = value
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
                ' This is the last of the seven string setters with the same guard; the class-wide
                ' rule that no string property returns Nothing holds only while every string
                ' setter keeps this check.
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                m_sBldIVar = value
            End Set
        End Property

        ''' <summary>
        ''' Each call returns a new instance, never Me, so the caller can change the copy's
        ''' properties while the source keeps its values.
        ''' </summary>
        Public Function Clone() As TVarianteBldEinlegerFw Implements ISimpleCloneable(Of TVarianteBldEinlegerFw).Clone
            ' The initializer goes through every setter again, and the source strings are never
            ' Nothing, so nothing throws. Strings are immutable, so sharing them is enough for a
            ' full copy. Any new field must be added here.
            Return New TVarianteBldEinlegerFw() With {
                .iQuerLg = Me.iQuerLg,
                .yProfilTyp = Me.yProfilTyp,
                .sQuer = Me.sQuer,
                .sEinlA = Me.sEinlA,
                .sBldI = Me.sBldI,
                .sBldIFw = Me.sBldIFw,
                .sBeschlag = Me.sBeschlag,
                .sEinlAVar = Me.sEinlAVar,
                .sBldIVar = Me.sBldIVar
            }
        End Function

    End Class

End Namespace
