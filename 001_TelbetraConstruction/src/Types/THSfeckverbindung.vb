' Holds one record of a Single, an Int16, two fixed-width texts and a character; apart from its
' properties, Clone is its only behavior. Field initializers, not a constructor, create the texts
' at widths 11 and 30. That is why the class needs no explicit constructor before Clone assigns
' through the setters.
Option Strict On
Option Explicit On 

Namespace Types
Public NotInheritable Class THSfeckverbindung
    Implements ISimpleCloneable(Of THSfeckverbindung)

#Region " Satz-Felder "

    Public Property eHornLg() As Single
        Get
            Return m_eHornLg
        End Get
        Set(ByVal Value As Single)
            m_eHornLg = Value
        End Set
    End Property

    Public Property iHornSkizze() As Int16
        Get
            Return m_iHornSkizze
        End Get
        Set(ByVal Value As Int16)
            m_iHornSkizze = Value
        End Set
    End Property

    Public Property kbez() As Text.FixedString
        Get
            Return m_kbez
        End Get
        Set(ByVal Value As Text.FixedString)
            If Value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            ' Rebuilds at the field's current Length from Value. This relies on the initializer's
            ' FixedString already existing, which holds for every instance because the implicit
            ' constructor is the only one.
            m_kbez = New Text.FixedString(m_kbez.Length, Value)
        End Set
    End Property

    Public Property sLangbez() As Text.FixedString
        Get
            Return m_sLangbez
        End Get
        Set(ByVal Value As Text.FixedString)
            If Value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            m_sLangbez = New Text.FixedString(m_sLangbez.Length, Value)
        End Set
    End Property

    Public Property typ() As Char
        Get
            Return m_typ
        End Get
        Set(ByVal Value As Char)
            m_typ = Value
        End Set
    End Property

#End Region ' Satz-Felder

#Region " ISimpleCloneable(Of THSfeckverbindung) "

    Public Function Clone() As THSfeckverbindung Implements ISimpleCloneable(Of THSfeckverbindung).Clone
        ' The object initializer runs after the implicit constructor, so the kbez and sLangbez
        ' setters see fields already created at widths 11 and 30 and rebuild the cloned texts at
        ' those lengths.
        Return New THSfeckverbindung With { _
         .eHornLg = Me.eHornLg, .iHornSkizze = Me.iHornSkizze, _
         .kbez = Me.kbez.Clone, .sLangbez = Me.sLangbez.Clone, .typ = Me.typ}
    End Function

#End Region ' ISimpleCloneable(Of THSfeckverbindung)

#Region " private Daten "

    Private m_eHornLg As Single '                rea  (TYP=F)
    Private m_iHornSkizze As Int16 '            int  (TYP=I)
    Private m_kbez As New Text.FixedString(11)   '     fix  (TYP=C)
    Private m_sLangbez As New Text.FixedString(30)  '     fix  (TYP=C)
    Private m_typ As Char           '                     int  (TYP=D)

#End Region ' private Daten

End Class ' THSfeckverbindung
End Namespace
