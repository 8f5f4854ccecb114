' Carries a Short number, a Boolean flag and a profile number string as one record that can be
' copied field by field.
Namespace Types
    ''' <summary>
    ''' Provides all the attributes necessary for validating lost stulp profile records
    ''' </summary>
    Public NotInheritable Class FehlendesStulpprofil
        Implements ISimpleCloneable(Of FehlendesStulpprofil)

#Region "Private Fields"
        Private m_iPnr As Short
        Private m_bKommtVor As Boolean
        ''' <summary>
        ''' Starts as String.Empty and the setter refuses Nothing, so sProfNr is never null.
        ''' </summary>
        Private m_sProfNr As String = String.Empty
#End Region


#Region "Public Properties"
        Public Property iPnr() As Short
            Get
                Return m_iPnr
            End Get

            Set(ByVal value As Short)
                m_iPnr = value
            End Set
        End Property


        Public Property bKommtVor() As Boolean
            Get
                Return m_bKommtVor
            End Get

            Set(ByVal value As Boolean)
                m_bKommtVor = value
            End Set
        End Property


        Public Property sProfNr() As String
            Get
                Return m_sProfNr
            End Get

            Set(ByVal value As String)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                m_sProfNr = value
            End Set
        End Property
#End Region


#Region "Public Methods"
        ''' <summary>
        ''' Every field but sProfNr is a value type, and sharing sProfNr's reference between
        ''' original and copy is harmless because .NET strings are immutable.
        ''' </summary>
        Public Function Clone() As FehlendesStulpprofil Implements ISimpleCloneable(Of FehlendesStulpprofil).Clone
            Dim result As New FehlendesStulpprofil

            result.iPnr = iPnr
            result.bKommtVor = bKommtVor
            result.sProfNr = sProfNr

            Return result
        End Function
#End Region

    End Class
End Namespace
