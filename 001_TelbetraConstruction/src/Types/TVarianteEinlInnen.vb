' Holds one variant record with a Short length, a Single thickness, two bytes (yOp and a profile
' type) and five strings, plus a Clone that copies them. Strings start as String.Empty and their
' setters reject Nothing, so the string getters never return Nothing. The numeric properties store
' whatever they are given.
Option Explicit On
Option Infer Off
Option Strict On

Namespace Types

    Public NotInheritable Class TVarianteEinlInnen
        Implements ISimpleCloneable(Of TVarianteEinlInnen)

        Private m_iQuerLg As Short
        Private m_eDicke As Single
        Private m_yOp As Byte
        Private m_yProfilTyp As Byte
        ''' <summary>
        ''' Starting at String.Empty means a fresh instance already satisfies the non-null rule that
        ''' the setters enforce afterwards.
        ''' </summary>
        Private m_sQuer As String = String.Empty
        Private m_sEinlA As String = String.Empty
        Private m_sProfI As String = String.Empty
        Private m_sEinlAVar As String = String.Empty
        Private m_sProfIVar As String = String.Empty

        ''' <summary>
        ''' Stored unchecked across the full Short range, including negative values.
        ''' </summary>
        Public Property iQuerLg As Short
            Get
                Return m_iQuerLg
            End Get
            Set(value As Short)
                m_iQuerLg = value
            End Set
        End Property

        ''' <summary>
        ''' A Single stored without a check, so zero, negative values and NaN are all accepted.
        ''' Clone copies the value bit for bit.
        ''' </summary>
        Public Property eDicke As Single
            Get
                Return m_eDicke
            End Get
            Set(value As Single)
                m_eDicke = value
            End Set
        End Property

        ''' <summary>
        ''' Byte restricts the value to 0 to 255. Under Option Strict a caller holding a wider
        ''' integer must convert explicitly, and CByte throws OverflowException outside that range.
        ''' </summary>
        Public Property yOp As Byte
            Get
                Return m_yOp
            End Get
            Set(value As Byte)
                m_yOp = value
            End Set
        End Property

        ' Profiltyp, Festverglasung oder Einlegerahmen
        ' Bus.cls_gl.VB   Byte1 : 0= ohne Festverglasung, 1 = mit Festverglasung, 2 = mit Einlegerahmen, 3 = mit Glashalterahmen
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
                ' Nothing throws ArgumentNullException and keeps the previous value. An empty
                ' string is accepted. sEinlA, sProfI, sEinlAVar and sProfIVar follow the same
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

        Public Property sProfI As String
            Get
                Return m_sProfI
            End Get
            Set(value As String)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                m_sProfI = value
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

        Public Property sProfIVar As String
            Get
                Return m_sProfIVar
            End Get
            Set(value As String)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                m_sProfIVar = value
            End Set
        End Property

        Public Function Clone() As TVarianteEinlInnen Implements ISimpleCloneable(Of TVarianteEinlInnen).Clone
            ' The new instance is filled through its setters, so all nine values are carried over.
            ' Sharing the immutable strings is harmless.
            Return New TVarianteEinlInnen() With {
                .iQuerLg = Me.iQuerLg,
                .eDicke = Me.eDicke,
                .yOp = Me.yOp,
                .yProfilTyp = Me.yProfilTyp,
                .sQuer = Me.sQuer,
                .sEinlA = Me.sEinlA,
                .sProfI = Me.sProfI,
                .sEinlAVar = Me.sEinlAVar,
                .sProfIVar = Me.sProfIVar
            }
        End Function

    End Class

End Namespace
