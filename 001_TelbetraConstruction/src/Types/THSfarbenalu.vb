' Pairs an Int16 with a text that starts as String.Empty and rejects Nothing, and copies both into
' a new instance on Clone.
Option Strict On
Option Explicit On 

Namespace Types
Public NotInheritable Class THSfarbenalu
    Implements ISimpleCloneable(Of THSfarbenalu)

#Region " Satz-Felder "

    Public Property iAusfNr() As Int16
        Get
            Return m_iAusfNr
        End Get
        Set(ByVal Value As Int16)
            m_iAusfNr = Value
        End Set
    End Property

    Public Property sFarbText() As String
        Get
            Return m_sFarbText
        End Get
        Set(ByVal Value As String)
            ' Throwing on Nothing, together with the String.Empty initializer, means sFarbText
            ' never becomes Nothing.
            If Value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            m_sFarbText = Value
        End Set
    End Property

#End Region ' Satz-Felder

#Region " ISimpleCloneable(Of THSfarbenalu) "

#Region " Clone "

    Public Function Clone() As THSfarbenalu Implements ISimpleCloneable(Of THSfarbenalu).Clone
        ' The Int16 is copied by value and the immutable string is shared, so a later change to
        ' either object does not affect the other.
        Return New THSfarbenalu With {.iAusfNr = iAusfNr, .sFarbText = sFarbText}
    End Function

#End Region ' Clone

#End Region ' ISimpleCloneable(Of THSfarbenalu)

#Region " private Daten "

    Private m_iAusfNr As Int16
    Private m_sFarbText As String = String.Empty

#End Region ' private Daten

End Class ' THSfarbenalu
End Namespace
