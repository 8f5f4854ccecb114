' Holds a remark as a Char code and a text, and Clone copies both into a new instance. The text
' starts as String.Empty and its setter rejects Nothing, so text is never Nothing and Clone cannot
' fail on it.
Namespace Types
    Public NotInheritable Class Tbemerkung : Implements ISimpleCloneable(Of Tbemerkung)
        Private m_kz As Char
        Private m_text As String = String.Empty

        Public Property kz As Char
            Get
                Return m_kz
            End Get
            Set(ByVal value As Char)
                m_kz =value
            End Set
        End Property
        Public Property text As String
            Get
                Return m_text
            End Get
            Set(ByVal value As String)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_text = value
            End Set
        End Property

        Public Function Clone() As Tbemerkung Implements ISimpleCloneable(Of Tbemerkung).Clone
            Dim other As New Tbemerkung
            other.kz = kz
            other.text = text
            Return other
        End Function
    End Class
End Namespace
