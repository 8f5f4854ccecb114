' Small data holder of a Char, two Shorts and a string that refuses Nothing, copied property by
' property by Clone.
Namespace Types
    Public NotInheritable Class TRSausfnrzusatz
        Implements ISimpleCloneable(Of TRSausfnrzusatz)
        Public Property sProfArt() As Char

        Public Property iAusfNr() As Short

        Public Property iAusfNrZusatz() As Short

        Private m_sAusfGrp As String = String.Empty
        Public Property sAusfGrp() As String
            Get
                Return m_sAusfGrp
            End Get
            Set(ByVal value As String)
                ' Rejecting Nothing keeps the String.Empty default from ever turning into Nothing.
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sAusfGrp = value
            End Set
        End Property

        ''' <summary>
        ''' All fields are value types or immutable strings, so assigning them gives a copy that
        ''' shares nothing mutable with Me.
        ''' </summary>
        Public Function Clone() As TRSausfnrzusatz Implements ISimpleCloneable(Of TRSausfnrzusatz).Clone
            Dim klon As New TRSausfnrzusatz
            klon.sProfArt = Me.sProfArt
            klon.iAusfNr = Me.iAusfNr
            klon.iAusfNrZusatz = Me.iAusfNrZusatz
            klon.sAusfGrp = Me.sAusfGrp
            Return klon
        End Function
    End Class
End Namespace
