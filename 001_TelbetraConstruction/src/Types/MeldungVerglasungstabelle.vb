' Holds a thickness value paired with a text value and can duplicate itself. Unlike the
' neighbouring types it has no byte serialization, so copies are made only through Clone.
Namespace Types
Public NotInheritable Class MeldungVerglasungstabelle
    Implements ISimpleCloneable(Of MeldungVerglasungstabelle)

    Private m_eDicke As Single
    Private m_sVgTab As String = String.Empty

#Region " Public Properties "

    Public Property eDicke() As Single
        Get
            Return m_eDicke
        End Get
        Set(ByVal value As Single)
            m_eDicke = value
        End Set
    End Property

    Public Property sVgTab() As String
        Get
            Return m_sVgTab
        End Get
        Set(ByVal value As String)
            ' Together with the String.Empty initializer, this check keeps sVgTab from ever
            ' returning Nothing.
            If value Is Nothing Then Throw New ArgumentNullException("value")

            m_sVgTab = value
        End Set
    End Property

#End Region

#Region " ISimpleCloneable Interface "

    ''' <summary>
    ''' Strings are immutable, so copying the reference through the setter is enough for an
    ''' independent copy.
    ''' </summary>
    Public Function Clone() As MeldungVerglasungstabelle Implements ISimpleCloneable(Of MeldungVerglasungstabelle).Clone
        Dim result As New MeldungVerglasungstabelle

        result.eDicke = eDicke
        result.sVgTab = sVgTab

        Return result
    End Function

#End Region

End Class
End Namespace
