' Holds one variant record: a Short length, a profile type byte and five strings, one of them
' sBldIFw, plus a Clone that copies them. There is no Boolean switch here. Strings start as
' String.Empty and their setters reject Nothing, so the string getters never return Nothing.
Option Explicit On
Option Infer Off
Option Strict On

Namespace Types

    Public NotInheritable Class TVarianteBldInnenFw
        Implements ISimpleCloneable(Of TVarianteBldInnenFw)

        Private m_iQuerLg As Short
        Private m_yProfilTyp As Byte
        ''' <summary>
        ''' Every string field starts at String.Empty. Since the setters refuse Nothing, a string
        ''' read from this type never needs a null check.
        ''' </summary>
        Private m_sQuer As String = String.Empty
        Private m_sBldI As String = String.Empty
        Private m_sBldIFw As String = String.Empty
        Private m_sBeschlag As String = String.Empty
        Private m_sBldIVar As String = String.Empty

        ''' <summary>
        ''' Any Short value is stored as given, with no range or sign check.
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
                ' Nothing throws ArgumentNullException before the field is touched, so a failed
                ' assignment leaves the old text in place. The other four string setters behave
                ' the same way.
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

        Public Property sBldIFw As String
            Get
                Return m_sBldIFw
            End Get
            Set(value As String)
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

        Public Property sBldIVar As String
            Get
                Return m_sBldIVar
            End Get
            Set(value As String)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                m_sBldIVar = value
            End Set
        End Property

        Public Function Clone() As TVarianteBldInnenFw Implements ISimpleCloneable(Of TVarianteBldInnenFw).Clone
            ' The copy is built through the setters. Value fields are copied, and the immutable
            ' strings are shared, which is as good as copying them.
            Return New TVarianteBldInnenFw() With {
                .iQuerLg = Me.iQuerLg,
                .yProfilTyp = Me.yProfilTyp,
                .sQuer = Me.sQuer,
                .sBldI = Me.sBldI,
                .sBldIFw = Me.sBldIFw,
                .sBeschlag = Me.sBeschlag,
                .sBldIVar = Me.sBldIVar
            }
        End Function

    End Class

End Namespace
