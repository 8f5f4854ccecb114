' Pairs a Short index with a non-null string and lets callers copy the pair.
Namespace Types
    ''' <summary>
    ''' Provides tables LSPNUM, AUSTAUSCH for Felder-Angleichen
    ''' </summary>
    Public NotInheritable Class FelderAngleichen
        Implements ISimpleCloneable(Of FelderAngleichen)


        Private m_iIdx As Short
        ''' <summary>
        ''' Empty by default; together with the null check in the setter, this keeps sKurs non-null
        ''' for Clone.
        ''' </summary>
        Private m_sKurs As String = String.Empty


        Public Property iIdx() As Short
            Get
                Return m_iIdx
            End Get

            Set(ByVal value As Short)
                m_iIdx = value
            End Set
        End Property


        Public Property sKurs() As String
            Get
                Return m_sKurs
            End Get

            Set(ByVal value As String)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_sKurs = value
            End Set
        End Property


        ''' <summary>
        ''' Both fields are copied through the setters; the string reference can be shared because
        ''' .NET strings are immutable.
        ''' </summary>
        Public Function Clone() As FelderAngleichen Implements ISimpleCloneable(Of FelderAngleichen).Clone
            Dim result As New FelderAngleichen

            result.iIdx = iIdx
            result.sKurs = sKurs

            Return result
        End Function
    End Class
End Namespace
