Namespace Types

    ''' <summary>
    ''' Reduced counterpart of GlasProduktRandVerbund that keeps only bDruckAusgleich, iChanged and
    ''' four key strings. It has no descriptions, price groups or print texts. All four strings
    ''' start as String.Empty and their setters reject Nothing.
    ''' </summary>
    Public NotInheritable Class GlasProduktRandVerbundGRD
        Implements ISimpleCloneable(Of GlasProduktRandVerbundGRD)


        ''' <summary>
        ''' Writes the backing fields directly instead of going through the setters, so the null
        ''' checks are skipped; bDruckAusgleich stays False and iChanged stays 0 until set.
        ''' </summary>
        Public Sub New()
            Me.m_sAbstHalter = String.Empty
            Me.m_sAbstFarbe = String.Empty
            Me.m_sSekDicht = String.Empty
            Me.m_sDichtArt = String.Empty
        End Sub


        Private m_bDruckAusgleich As Boolean
        Public Property bDruckAusgleich() As Boolean
            Get
                Return Me.m_bDruckAusgleich
            End Get
            Set(ByVal value As Boolean)
                Me.m_bDruckAusgleich = value
            End Set
        End Property

        ''' <summary>
        ''' Stored as a 16-bit signed number, so it can hold values from -32768 to 32767, and the
        ''' setter accepts any of them without a range check.
        ''' </summary>
        Private m_iChanged As Int16
        Public Property iChanged() As Int16
            Get
                Return Me.m_iChanged
            End Get
            Set(ByVal value As Int16)
                Me.m_iChanged = value
            End Set
        End Property

        Private m_sAbstHalter As String
        Public Property sAbstHalter() As String
            Get
                Return Me.m_sAbstHalter
            End Get
            Set(ByVal value As String)
                ' The check runs before the assignment, so a rejected Nothing leaves the earlier
                ' value in place, for example the String.Empty set by the constructor.
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_sAbstHalter = value
            End Set
        End Property

        Private m_sAbstFarbe As String
        Public Property sAbstFarbe() As String
            Get
                Return Me.m_sAbstFarbe
            End Get
            Set(ByVal value As String)
                ' Same guard as sAbstHalter: an empty string is still accepted, and only Nothing
                ' is refused.
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_sAbstFarbe = value
            End Set
        End Property

        Private m_sSekDicht As String
        Public Property sSekDicht() As String
            Get
                Return Me.m_sSekDicht
            End Get
            Set(ByVal value As String)
                ' Nothing raises ArgumentNullException with the parameter name "value", so a
                ' caller that wants to clear this key must pass String.Empty instead.
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_sSekDicht = value
            End Set
        End Property

        Private m_sDichtArt As String
        Public Property sDichtArt() As String
            Get
                Return Me.m_sDichtArt
            End Get
            Set(ByVal value As String)
                ' As with the other three keys, after construction this field can only ever hold a
                ' string that is not Nothing.
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_sDichtArt = value
            End Set
        End Property


        ''' <summary>
        ''' Every member is a value type or an immutable string, so the object initializer yields a
        ''' fully independent object. The setters cannot throw here, since no source string is
        ''' Nothing.
        ''' </summary>
        Public Overloads Function Clone() As GlasProduktRandVerbundGRD Implements ISimpleCloneable(Of GlasProduktRandVerbundGRD).Clone
            ' The initializer first runs New, which sets the four strings to String.Empty. It then
            ' calls each property setter in the order listed, overwriting those defaults with this
            ' instance's values.
            Return New GlasProduktRandVerbundGRD With {.bDruckAusgleich = Me.bDruckAusgleich,
                                                       .iChanged = Me.iChanged,
                                                       .sAbstHalter = Me.sAbstHalter,
                                                       .sAbstFarbe = Me.sAbstFarbe,
                                                       .sSekDicht = Me.sSekDicht,
                                                       .sDichtArt = Me.sDichtArt}
        End Function
    End Class
End Namespace
