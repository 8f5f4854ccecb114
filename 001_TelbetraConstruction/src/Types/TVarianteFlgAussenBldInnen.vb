' Holds one variant record: a Boolean switch, a Short length, two bytes (yLage and a profile type)
' and six strings, plus a Clone that copies them. It combines the fields of TVarianteFlgAussen
' with sBldI and sBldIVar. Strings start as String.Empty and their setters reject Nothing, so the
' string getters never return Nothing.
Option Explicit On
Option Infer Off
Option Strict On

Namespace Types

    Public NotInheritable Class TVarianteFlgAussenBldInnen
        Implements ISimpleCloneable(Of TVarianteFlgAussenBldInnen)

        Private m_bNurBeiFalzwechsel As Boolean
        Private m_iQuerLg As Short
        Private m_yLage As Byte
        Private m_yProfilTyp As Byte
        ''' <summary>
        ''' Each string field starts at String.Empty. Because every setter refuses Nothing, reads
        ''' from this type never yield Nothing.
        ''' </summary>
        Private m_sQuer As String = String.Empty
        Private m_sFlgA As String = String.Empty
        Private m_sBldI As String = String.Empty
        Private m_sBeschlag As String = String.Empty
        Private m_sFlgAVar As String = String.Empty
        Private m_sBldIVar As String = String.Empty

        ''' <summary>
        ''' A plain switch with no dependency on the other fields, stored as given.
        ''' </summary>
        Public Property bNurBeiFalzwechsel As Boolean
            Get
                Return m_bNurBeiFalzwechsel
            End Get
            Set(value As Boolean)
                m_bNurBeiFalzwechsel = value
            End Set
        End Property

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
        ''' Byte range 0 to 255, with no further check in the setter.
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
                ' Nothing throws ArgumentNullException and the old value stays. Empty text is
                ' accepted. The same guard protects sFlgA, sBldI, sBeschlag, sFlgAVar and
                ' sBldIVar.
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

        Public Property sFlgAVar As String
            Get
                Return m_sFlgAVar
            End Get
            Set(value As String)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                m_sFlgAVar = value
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

        Public Function Clone() As TVarianteFlgAussenBldInnen Implements ISimpleCloneable(Of TVarianteFlgAussenBldInnen).Clone
            ' All ten values pass through the new instance's setters, so the null checks run again
            ' and always succeed. Sharing the immutable strings gives the copy independent values.
            Return New TVarianteFlgAussenBldInnen() With {
                .bNurBeiFalzwechsel = Me.bNurBeiFalzwechsel,
                .iQuerLg = Me.iQuerLg,
                .yLage = Me.yLage,
                .yProfilTyp = Me.yProfilTyp,
                .sQuer = Me.sQuer,
                .sFlgA = Me.sFlgA,
                .sBldI = Me.sBldI,
                .sBeschlag = Me.sBeschlag,
                .sFlgAVar = Me.sFlgAVar,
                .sBldIVar = Me.sBldIVar
            }
        End Function

    End Class

End Namespace
