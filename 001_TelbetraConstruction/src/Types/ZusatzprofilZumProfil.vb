' Carries two Int16 values, iEinheit and iStdPtr, and two strings, sProfNr and sFormel, and Clone
' makes a separate copy of them. No serialization is defined, and equality stays the default
' reference comparison.
Namespace Types
    Public NotInheritable Class ZusatzprofilZumProfil
        Implements ISimpleCloneable(Of ZusatzprofilZumProfil)

#Region "Public-Interface"
        Public Sub New()
        End Sub

        Public Property iEinheit() As Int16
            Get
                Return m_iEinheit
            End Get
            Set(ByVal value As Int16)
                m_iEinheit = value
            End Set
        End Property

        Public Property iStdPtr() As Int16
            Get
                Return m_iStdPtr
            End Get
            Set(ByVal value As Int16)
                m_iStdPtr = value
            End Set
        End Property

        Public Property sProfNr() As String
            Get
                Return m_sProfNr
            End Get
            Set(ByVal value As String)
                ' Nothing is refused here and in sFormel. Both fields start as String.Empty, so
                ' neither string property ever returns Nothing.
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sProfNr = value
            End Set
        End Property

        Public Property sFormel() As String
            Get
                Return m_sFormel
            End Get
            Set(ByVal value As String)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sFormel = value
            End Set
        End Property

        Public Function Clone() As ZusatzprofilZumProfil Implements ISimpleCloneable(Of ZusatzprofilZumProfil).Clone
            ' Clone assigns through the setters, whose Nothing check cannot fail here because the
            ' source strings are never Nothing. String instances are shared, which is harmless
            ' because strings are immutable.
            Return New ZusatzprofilZumProfil With {
                .iEinheit = Me.iEinheit, .iStdPtr = Me.iStdPtr,
                .sProfNr = Me.sProfNr, .sFormel = Me.sFormel}
        End Function
#End Region

#Region "Non-Public Interface"
        Private m_iEinheit As Int16
        Private m_iStdPtr As Int16
        ''' <summary>
        ''' The empty-string default keeps the getter from returning Nothing on a freshly
        ''' constructed object.
        ''' </summary>
        Private m_sProfNr As String = String.Empty
        Private m_sFormel As String = String.Empty
#End Region
    End Class

End Namespace
