' Holds a Short and a formula string that is never Nothing; Clone copies both into a new instance.
Namespace Types
''' <summary>
''' Zusatz
''' </summary>
Public NotInheritable Class TRSzusatzZumProfil
    Implements ISimpleCloneable(Of TRSzusatzZumProfil)

    Private m_sFormel As String = String.Empty

    Public Property iStdPtr As Short

    Public Property sFormel As String
        Get
            Return m_sFormel
        End Get
        Set(value As String)
            ' Rejecting null keeps sFormel at String.Empty or a real string.
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            m_sFormel = value
        End Set
    End Property

    Public Function Clone() As TRSzusatzZumProfil Implements ISimpleCloneable(Of TRSzusatzZumProfil).Clone
        Return New TRSzusatzZumProfil() With {.iStdPtr = Me.iStdPtr, .sFormel = Me.sFormel}
    End Function

End Class
End Namespace
