' Pairs an Int16 iId with a string sMuster and copies them through Clone; it has no serialization.
Namespace Types
    Public NotInheritable Class ZulBesSpr
        Implements ISimpleCloneable(Of ZulBesSpr)

#Region "Public-Properties"
#End Region

#Region "Public-Interface"
        Public Sub New()
        End Sub

        Public Property iId() As Int16
            Get
                Return m_iId
            End Get
            Set(ByVal value As Int16)
                m_iId = value
            End Set
        End Property

        Public Property sMuster() As String
            Get
                Return m_sMuster
            End Get
            Set(ByVal value As String)
                ' Refusing Nothing here, together with the String.Empty start value, keeps sMuster
                ' from ever being Nothing.
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sMuster = value
            End Set
        End Property

        Public Function Clone() As ZulBesSpr Implements ISimpleCloneable(Of ZulBesSpr).Clone
            ' The clone shares the same string instance, which is harmless because .NET strings
            ' are immutable.
            Return New ZulBesSpr With {
                .iId = Me.iId, .sMuster = Me.sMuster}
        End Function
#End Region

#Region "Non-Public Interface"
        Private m_iId As Int16
        Private m_sMuster As String = String.Empty
#End Region
    End Class
End Namespace
