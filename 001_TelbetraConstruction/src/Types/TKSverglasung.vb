Namespace Types
    ''' <summary>
    ''' Clone also carries over bFehlerVerglVar and bFehlerAusgegeben, so a copy starts with the
    ''' same flag values as its source. Both strings start as String.Empty and reject Nothing.
    ''' </summary>
    Public NotInheritable Class TKSverglasung
        Implements ISimpleCloneable(Of TKSverglasung)

        Public Property bFehlerVerglVar As Boolean
        Public Property bFehlerAusgegeben As Boolean
        Public Property iAnzDi As Short
        Public Property iPtrVg As Short
        Private m_sVgltab As String = String.Empty
        Public Property sVgltab As String
            Get
                Return m_sVgltab
            End Get
            Set(value As String)
                ' On Nothing the setter throws before the assignment, so m_sVgltab keeps its
                ' previous value.
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                m_sVgltab = value
            End Set
        End Property
        Private m_sOnline As String = String.Empty
        Public Property sOnline As String
            Get
                Return m_sOnline
            End Get
            Set(value As String)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                m_sOnline = value
            End Set
        End Property

        ''' <summary>
        ''' Builds a fresh instance and copies all six properties one by one; the copy is fully
        ''' independent afterwards, because Boolean and Short are value types and String is
        ''' immutable.
        ''' </summary>
        Public Function Clone() As TKSverglasung Implements ISimpleCloneable(Of TKSverglasung).Clone
            Dim rReturn As New TKSverglasung

            rReturn.bFehlerVerglVar = Me.bFehlerVerglVar
            rReturn.bFehlerAusgegeben = Me.bFehlerAusgegeben
            rReturn.iAnzDi = Me.iAnzDi
            rReturn.iPtrVg = Me.iPtrVg
            ' Assigning through the public setters reruns the Nothing check, but the source's
            ' backing fields can never hold Nothing, so these two lines do not throw.
            rReturn.sVgltab = Me.sVgltab
            rReturn.sOnline = Me.sOnline

            ' A new property added to the class must also be copied here, or the clone will keep
            ' that property's default.
            Return rReturn
        End Function

    End Class
End Namespace
