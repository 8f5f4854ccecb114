' Holds the comparison values for a seal: an execution string of fixed width 4 and a profile
' number of any length. Both setters refuse Nothing. Clone builds the new instance through those
' same setters, so the copy passes the same checks.
Imports Telbetra.Construction.Text

Namespace Types

    ''' <summary>
    ''' Vergleichsstring speichern für Dichtung
    ''' </summary>
    Public NotInheritable Class VergleichDichtung
        Implements ISimpleCloneable(Of VergleichDichtung)

#Region "Variables"
        Private m_sAusf As New FixedString(4)
        Private m_sProfNr As String = String.Empty
#End Region


#Region "Properties"
        ''' <summary>
        ''' String mit Ausführung
        ''' </summary>
        Public Property sAusf As FixedString
            Get
                Return m_sAusf
            End Get
            Set(value As FixedString)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                ' Wraps the value in a new FixedString sized to the current length (4), so the
                ' width never changes. A reference taken earlier from the getter still points at
                ' the old object.
                m_sAusf = New FixedString(m_sAusf.Length, value)
            End Set
        End Property

        ''' <summary>
        ''' String mit Profilnummer
        ''' </summary>
        Public Property sProfNr As String
            Get
                Return m_sProfNr
            End Get
            Set(value As String)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_sProfNr = value
            End Set
        End Property
#End Region

#Region "Clone"
        Public Function Clone() As VergleichDichtung Implements ISimpleCloneable(Of VergleichDichtung).Clone
            Return New VergleichDichtung With {.sAusf = sAusf.Clone, .sProfNr = sProfNr}
        End Function
#End Region
    End Class

End Namespace
