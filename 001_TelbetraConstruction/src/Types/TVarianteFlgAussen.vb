' Holds one variant record with a Short length, two bytes (yLage and a profile type) and four
' strings, plus a Clone that copies them. Strings start as String.Empty and their setters reject
' Nothing, so the string getters never return Nothing.
Option Explicit On
Option Infer Off
Option Strict On

Namespace Types

    Public NotInheritable Class TVarianteFlgAussen
        Implements ISimpleCloneable(Of TVarianteFlgAussen)

        Private m_iQuerLg As Short
        Private m_yLage As Byte
        Private m_yProfilTyp As Byte
        ''' <summary>
        ''' Initialising every string to String.Empty, together with the setter checks, keeps these
        ''' fields non-null from construction onward.
        ''' </summary>
        Private m_sQuer As String = String.Empty
        Private m_sFlgA As String = String.Empty
        Private m_sBeschlag As String = String.Empty
        Private m_sFlgAVar As String = String.Empty

        ''' <summary>
        ''' Any Short is stored, zero and negative values included.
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
        ''' Byte holds 0 to 255, and the setter adds no further check.
        ''' </summary>
        Public Property yLage As Byte
            Get
                Return m_yLage
            End Get
            Set(value As Byte)
                m_yLage = value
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
                ' Nothing throws ArgumentNullException before assignment, so the field keeps its
                ' old value. The empty string is allowed. sFlgA, sBeschlag and sFlgAVar use the
                ' same check.
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                m_sQuer = value
            End Set
        End Property

        Public Property sFlgA As String
            Get
                Return m_sFlgA
            End Get
            Set(value As String)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                m_sFlgA = value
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

        Public Property sFlgAVar As String
            Get
                Return m_sFlgAVar
            End Get
            Set(value As String)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                m_sFlgAVar = value
            End Set
        End Property

        Public Function Clone() As TVarianteFlgAussen Implements ISimpleCloneable(Of TVarianteFlgAussen).Clone
            ' Copies all seven values through the new instance's setters. The strings are shared
            ' but immutable.
            Return New TVarianteFlgAussen() With {
                .iQuerLg = Me.iQuerLg,
                .yLage = Me.yLage,
                .yProfilTyp = Me.yProfilTyp,
                .sQuer = Me.sQuer,
                .sFlgA = Me.sFlgA,
                .sBeschlag = Me.sBeschlag,
                .sFlgAVar = Me.sFlgAVar
            }
        End Function

    End Class

End Namespace
