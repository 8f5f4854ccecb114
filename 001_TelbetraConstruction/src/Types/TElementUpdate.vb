' Holds a small record of two Short values and four Char values and copies it member by member
' through Clone.
Option Strict On
Option Explicit On
Option Infer Off

Namespace Types
Public NotInheritable Class TElementUpdate
    Implements ISimpleCloneable(Of TElementUpdate)
    ' Fields
    Private m_iChByte As Short
    Private m_iPtrSys As Short
    Private m_sWebVon As Char
    Private m_sWebBis As Char
    Private m_sSebVon As Char
    Private m_sSebBis As Char

    ' Properties
    Public Property iChByte() As Short
        Get
            ' This and every other setter here stores any value unchecked; no relation between the
            ' Von and Bis pairs is enforced.
            Return Me.m_iChByte
        End Get
        Set(value As Short)
            Me.m_iChByte = Value
        End Set
    End Property

    Public Property iPtrSys() As Short
        Get
            Return Me.m_iPtrSys
        End Get
        Set(value As Short)
            Me.m_iPtrSys = Value
        End Set
    End Property

    Public Property sWebVon() As Char
        Get
            Return Me.m_sWebVon
        End Get
        Set(value As Char)
            Me.m_sWebVon = Value
        End Set
    End Property

    Public Property sWebBis() As Char
        Get
            Return Me.m_sWebBis
        End Get
        Set(value As Char)
            Me.m_sWebBis = Value
        End Set
    End Property

    Public Property sSebVon() As Char
        Get
            Return Me.m_sSebVon
        End Get
        Set(value As Char)
            Me.m_sSebVon = Value
        End Set
    End Property

    Public Property sSebBis() As Char
        Get
            Return Me.m_sSebBis
        End Get
        Set(value As Char)
            Me.m_sSebBis = Value
        End Set
    End Property

    ' Methods
    Public Function Clone() As TElementUpdate Implements ISimpleCloneable(Of TElementUpdate).Clone
        ' The object initializer assigns all six properties through their setters. Since every
        ' field is a value type, the new instance shares nothing with this one.
        Return New TElementUpdate With {
            .iChByte = Me.iChByte,
            .iPtrSys = Me.iPtrSys,
            .sWebVon = Me.sWebVon,
            .sWebBis = Me.sWebBis,
            .sSebVon = Me.sSebVon,
            .sSebBis = Me.sSebBis
        }
    End Function

End Class
End Namespace
