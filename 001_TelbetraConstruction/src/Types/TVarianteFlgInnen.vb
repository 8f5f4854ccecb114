' Holds one variant record with a Short length, a Single thickness, two bytes (a profile type and
' yOp) and three strings, plus a Clone that copies them. Strings start as String.Empty and their
' setters reject Nothing, so the string getters never return Nothing.
Option Explicit On
Option Infer Off
Option Strict On

Namespace Types

    Public NotInheritable Class TVarianteFlgInnen
        Implements ISimpleCloneable(Of TVarianteFlgInnen)

        Private m_iQuerLg As Short
        Private m_eDicke As Single
        Private m_yProfilTyp As Byte
        ' zum Bestehenden Profil zuzuschlagender Wert
        Private m_yOp As Byte
        ''' <summary>
        ''' Starting every string at String.Empty keeps the fields non-null before the first
        ''' assignment, matching the setters' rule.
        ''' </summary>
        Private m_sQuer As String = String.Empty
        Private m_sProfI As String = String.Empty
        Private m_sProfIVar As String = String.Empty

        ''' <summary>
        ''' Stored unchecked across the full Short range.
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
        ''' A Single with no validation, so negative values, zero and NaN are kept as given.
        ''' </summary>
        Public Property eDicke As Single
            Get
                Return m_eDicke
            End Get
            Set(value As Single)
                m_eDicke = value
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

        ' zum Bestehenden Profil zuzuschlagender Wert
        Public Property yOp As Byte
            Get
                Return m_yOp
            End Get
            Set(value As Byte)
                m_yOp = value
            End Set
        End Property

        Public Property sQuer As String
            Get
                Return m_sQuer
            End Get
            Set(value As String)
                ' Nothing throws ArgumentNullException and the old value is kept. Empty text is
                ' accepted. sProfI and sProfIVar behave the same.
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                m_sQuer = value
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

        Public Property sProfIVar As String
            Get
                Return m_sProfIVar
            End Get
            Set(value As String)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                m_sProfIVar = value
            End Set
        End Property

        Public Function Clone() As TVarianteFlgInnen Implements ISimpleCloneable(Of TVarianteFlgInnen).Clone
            ' Builds the copy through the new instance's setters. The numeric values are copied,
            ' and the immutable strings are shared, so the two objects stay independent.
            Return New TVarianteFlgInnen() With {
                .iQuerLg = Me.iQuerLg,
                .eDicke = Me.eDicke,
                .yProfilTyp = Me.yProfilTyp,
                .yOp = Me.yOp,
                .sQuer = Me.sQuer,
                .sProfI = Me.sProfI,
                .sProfIVar = Me.sProfIVar
            }
        End Function

    End Class

End Namespace
