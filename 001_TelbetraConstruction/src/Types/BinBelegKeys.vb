' Record of an Integer position, a Boolean, three Short values and a key string. Clone copies
' every value into a new instance. Unlike its neighbours, it has no byte serialization.
Option Explicit On
Option Strict On

Namespace Types

    Public NotInheritable Class BinBelegKeys
        Implements ISimpleCloneable(Of BinBelegKeys)

        Private m_lPos As Integer
        Private m_bPut As Boolean
        Private m_iAnzIdx As Short
        Private m_iPtr As Short
        Private m_iLgKey As Short
        ''' <summary>
        ''' Starts as String.Empty, and the setter throws on Nothing, so callers can use sKey
        ''' without a null check.
        ''' </summary>
        Private m_sKey As String = String.Empty

        Public Property lPos As Integer
            Get
                Return Me.m_lPos
            End Get
            Set(value As Integer)
                Me.m_lPos = value
            End Set
        End Property

        Public Property bPut As Boolean
            Get
                Return Me.m_bPut
            End Get
            Set(value As Boolean)
                Me.m_bPut = value
            End Set
        End Property

        Public Property iAnzIdx As Short
            Get
                Return Me.m_iAnzIdx
            End Get
            Set(value As Short)
                Me.m_iAnzIdx = value
            End Set
        End Property

        Public Property iPtr As Short
            Get
                Return Me.m_iPtr
            End Get
            Set(value As Short)
                Me.m_iPtr = value
            End Set
        End Property

        ''' <summary>
        ''' Stored on its own. Nothing in this class keeps iLgKey in step with the length of sKey.
        ''' </summary>
        Public Property iLgKey As Short
            Get
                Return Me.m_iLgKey
            End Get
            Set(value As Short)
                Me.m_iLgKey = value
            End Set
        End Property

        Public Property sKey As String
            Get
                Return Me.m_sKey
            End Get
            Set(value As String)
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                Me.m_sKey = value
            End Set
        End Property

        ''' <summary>
        ''' Value members are copied and the immutable key string is shared, which leaves the clone
        ''' fully independent.
        ''' </summary>
        Public Function Clone() As BinBelegKeys Implements ISimpleCloneable(Of BinBelegKeys).Clone
            Return New BinBelegKeys() With {
                .lPos = Me.lPos,
                .bPut = Me.bPut,
                .iAnzIdx = Me.iAnzIdx,
                .iPtr = Me.iPtr,
                .iLgKey = Me.iLgKey,
                .sKey = Me.sKey
            }
        End Function
    End Class

End Namespace
