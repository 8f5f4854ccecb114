' Holds an article record of a twenty-character FixedString and a String that is never Nothing,
' with Clone producing an independent copy.
Imports Telbetra.Construction.Text

Namespace Types
''' <summary>
''' Zubehör-Datensatz in 
''' </summary>
Public NotInheritable Class TRSzubehoer
    Implements ISimpleCloneable(Of TRSzubehoer)

    Private m_sArtNr As New FixedString(20)
    Private m_sBez As String = String.Empty

    Public Property sArtNr As FixedString
        Get
            Return m_sArtNr
        End Get
        Set(value As FixedString)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            ' Rebuilds the value at the field's length of 20 rather than keeping the passed
            ' object.
            m_sArtNr = New FixedString(m_sArtNr.Length, value)
        End Set
    End Property

    Public Property sBez As String
        Get
            Return m_sBez
        End Get
        Set(value As String)
            ' Null is refused, so sBez is either its initial String.Empty or a real string.
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            m_sBez = value
        End Set
    End Property

    Public Function Clone() As TRSzubehoer Implements ISimpleCloneable(Of TRSzubehoer).Clone
        Return New TRSzubehoer() With {.sArtNr = Me.sArtNr.Clone, .sBez = Me.sBez}
    End Function

End Class
End Namespace
