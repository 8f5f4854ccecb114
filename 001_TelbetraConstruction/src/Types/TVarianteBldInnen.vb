' Holds one variant record: a Boolean switch, a Short length, a profile type byte and four
' strings, plus a Clone that copies them. Strings start as String.Empty and their setters reject
' Nothing, so the string getters never return Nothing.
Option Explicit On
Option Infer Off
Option Strict On

Namespace Types

    Public NotInheritable Class TVarianteBldInnen
        Implements ISimpleCloneable(Of TVarianteBldInnen)

        Private m_bNurBeiFalzwechsel As Boolean
        Private m_iQuerLg As Short
        Private m_yProfilTyp As Byte
        ''' <summary>
        ''' The String.Empty start value matters: without it a new instance would return Nothing
        ''' before the first assignment, even though the setters never allow Nothing.
        ''' </summary>
        Private m_sQuer As String = String.Empty
        Private m_sBldI As String = String.Empty
        Private m_sBeschlag As String = String.Empty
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
        ''' Stored unchecked across the full Short range, including zero and negative values.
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
                ' Nothing throws ArgumentNullException and keeps the old value. Empty strings are
                ' allowed. The same rule holds for sBldI, sBeschlag and sBldIVar.
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                m_sQuer = value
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

        Public Property sBldIVar As String
            Get
                Return m_sBldIVar
            End Get
            Set(value As String)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                m_sBldIVar = value
            End Set
        End Property

        Public Function Clone() As TVarianteBldInnen Implements ISimpleCloneable(Of TVarianteBldInnen).Clone
            ' Each value goes through the public setters of the new instance. Strings are shared
            ' but immutable, so later assignments on either object do not touch the other.
            Return New TVarianteBldInnen() With {
                .bNurBeiFalzwechsel = Me.bNurBeiFalzwechsel,
                .iQuerLg = Me.iQuerLg,
                .yProfilTyp = Me.yProfilTyp,
                .sQuer = Me.sQuer,
                .sBldI = Me.sBldI,
                .sBeschlag = Me.sBeschlag,
                .sBldIVar = Me.sBldIVar
            }
        End Function

    End Class

End Namespace
