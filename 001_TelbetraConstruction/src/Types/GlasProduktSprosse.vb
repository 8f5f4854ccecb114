' Holds two flags, two string keys and a TsprosseWienerSave object, with a Clone that builds a new
' instance through the setters. The constructor puts String.Empty into both keys and creates a new
' TsprosseWienerSave. The setters refuse Nothing for all three reference members. As a result,
' those properties never return Nothing, and Clone can read tSave without a null check.
Namespace Types

    Public NotInheritable Class GlasProduktSprosse
        Implements ISimpleCloneable(Of GlasProduktSprosse)


        ''' <summary>
        ''' tSave gets its own object here, so a new instance never starts with tSave set to
        ''' Nothing.
        ''' </summary>
        Public Sub New()
            Me.m_sSystemFarbeAussenKey = String.Empty
            Me.m_sSystemFarbeInnenKey = String.Empty
            Me.m_tSave = New TsprosseWienerSave()
        End Sub


        Private m_bNehmeProfil As Boolean
        Public Property bNehmeProfil() As Boolean
            Get
                Return Me.m_bNehmeProfil
            End Get
            Set(ByVal value As Boolean)
                Me.m_bNehmeProfil = value
            End Set
        End Property

        Private m_bNehmeAbsthalterFarbe As Boolean
        Public Property bNehmeAbsthalterFarbe() As Boolean
            Get
                Return Me.m_bNehmeAbsthalterFarbe
            End Get
            Set(ByVal value As Boolean)
                Me.m_bNehmeAbsthalterFarbe = value
            End Set
        End Property

        Private m_sSystemFarbeAussenKey As String
        Public Property sSystemFarbeAussenKey() As String
            Get
                Return Me.m_sSystemFarbeAussenKey
            End Get
            Set(ByVal value As String)
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_sSystemFarbeAussenKey = value
            End Set
        End Property

        Private m_sSystemFarbeInnenKey As String
        Public Property sSystemFarbeInnenKey() As String
            Get
                Return Me.m_sSystemFarbeInnenKey
            End Get
            Set(ByVal value As String)
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_sSystemFarbeInnenKey = value
            End Set
        End Property

        Private m_tSave As TsprosseWienerSave
        Public Property tSave() As TsprosseWienerSave
            Get
                Return Me.m_tSave
            End Get
            Set(ByVal value As TsprosseWienerSave)
                ' The setter stores the given object itself, not a copy. A caller that keeps a
                ' reference to it and changes it later changes this instance too.
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_tSave = value
            End Set
        End Property


        Public Overloads Function Clone() As GlasProduktSprosse Implements ISimpleCloneable(Of GlasProduktSprosse).Clone
            ' New first creates a TsprosseWienerSave, and the initializer then replaces it with
            ' the result of Me.tSave.Clone(). The copy therefore holds its own object instead of
            ' sharing this instance's tSave, and the setter's null check applies to that result.
            Return New GlasProduktSprosse With {.bNehmeProfil = Me.bNehmeProfil,
                                                .bNehmeAbsthalterFarbe = Me.bNehmeAbsthalterFarbe,
                                                .sSystemFarbeAussenKey = Me.sSystemFarbeAussenKey,
                                                .sSystemFarbeInnenKey = Me.sSystemFarbeInnenKey,
                                                .tSave = Me.tSave.Clone()}
        End Function
    End Class

End Namespace
