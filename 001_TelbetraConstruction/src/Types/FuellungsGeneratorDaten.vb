' Holds two Short numbers and a String that can never be Nothing, and copies them into a new
' instance on request.
Namespace Types

    Public NotInheritable Class FuellungsGeneratorDaten
        Implements ISimpleCloneable(Of FuellungsGeneratorDaten)

        Private m_iId As Short
        Private m_iLfdNr As Short
        ''' <summary>
        ''' Starts empty, and the sItem setter refuses Nothing, so Clone can pass it straight
        ''' through without a null check.
        ''' </summary>
        Private m_sItem As String = String.Empty

        Public Property iId As Short
            Get
                Return m_iId
            End Get
            Set(value As Short)
                m_iId = value
            End Set
        End Property

        Public Property iLfdNr As Short
            Get
                Return m_iLfdNr
            End Get
            Set(value As Short)
                m_iLfdNr = value
            End Set
        End Property

        Public Property sItem As String
            Get
                Return m_sItem
            End Get
            Set(value As String)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_sItem = value
            End Set
        End Property

#Region "Implementation of ISimpleCloneable(Of FuellungsGeneratorDaten)"

        Public Function Clone() As FuellungsGeneratorDaten Implements ISimpleCloneable(Of FuellungsGeneratorDaten).Clone
            ' All three members are value types or an immutable String, so the object initializer
            ' alone yields a fully independent copy.
            Return New FuellungsGeneratorDaten With {.iId = iId, .iLfdNr = iLfdNr, .sItem = sItem}
        End Function

#End Region

    End Class

End Namespace
