' Holds two strings, sProf1 and sProf2, that start as String.Empty and can never be set to
' Nothing, and copies both into a new instance on Clone.
Option Strict On
Option Explicit On 

Namespace Types
Public NotInheritable Class THSfalzwechsel
    Implements ISimpleCloneable(Of THSfalzwechsel)

#Region " Satz-Felder "

    Public Property sProf1() As String
        Get
            Return m_sProf1
        End Get
        Set(ByVal Value As String)
            ' Rejecting Nothing here, together with the String.Empty initializers, means the
            ' getter never returns Nothing.
            If Value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            m_sProf1 = Value
        End Set
    End Property

    Public Property sProf2() As String
        Get
            Return m_sProf2
        End Get
        Set(ByVal Value As String)
            If Value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            m_sProf2 = Value
        End Set
    End Property

#End Region ' Satz-Felder

#Region " ISimpleCloneable(Of THSfalzwechsel) "

#Region " Clone "

    Public Function Clone() As THSfalzwechsel Implements ISimpleCloneable(Of THSfalzwechsel).Clone
        ' Strings are immutable in .NET, so sharing the same instances with the clone is enough.
        ' The setters run after construction and only see non-null values.
        Return New THSfalzwechsel With {.sProf1 = sProf1, .sProf2 = sProf2}
    End Function

#End Region ' Clone

#End Region ' ISimpleCloneable(Of THSfalzwechsel)

#Region " private Daten "

    Private m_sProf1 As String = String.Empty '  s1-40
    Private m_sProf2 As String = String.Empty '  s41-80

#End Region ' private Daten

End Class ' THSfalzwechsel
End Namespace
