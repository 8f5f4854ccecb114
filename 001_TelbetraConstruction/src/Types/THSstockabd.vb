Namespace Types

    ''' <summary>
    ''' Uses plain Strings instead of FixedString, so text length is not limited here. There is no
    ''' byte conversion.
    ''' </summary>
    Public NotInheritable Class THSstockabd
        Implements ISimpleCloneable(Of THSstockabd)

        ''' <summary>
        ''' The four Single fields start at 0, and their setters store any value without checks,
        ''' including negative numbers and NaN.
        ''' </summary>
        Private m_eBreite As Single
        Private m_eEinstLp As Single
        Private m_eArtPreis As Single
        Private m_eArtVerschn As Single
        ''' <summary>
        ''' Each field starts as String.Empty and every setter rejects Nothing, so these four fields
        ''' are never Nothing.
        ''' </summary>
        Private m_sFormel As String = String.Empty
        Private m_sKbez As String = String.Empty
        Private m_sBez As String = String.Empty
        Private m_sArtNr As String = String.Empty

        Public Property eBreite As Single
            Get
                Return m_eBreite
            End Get
            Set(ByVal value As Single)
                m_eBreite = value
            End Set
        End Property

        Public Property eEinstLp As Single
            Get
                Return m_eEinstLp
            End Get
            Set(ByVal value As Single)
                m_eEinstLp = value
            End Set
        End Property

        Public Property eArtPreis As Single
            Get
                Return m_eArtPreis
            End Get
            Set(ByVal value As Single)
                m_eArtPreis = value
            End Set
        End Property

        Public Property eArtVerschn As Single
            Get
                Return m_eArtVerschn
            End Get
            Set(ByVal value As Single)
                m_eArtVerschn = value
            End Set
        End Property

        ''' <summary>
        ''' Only Nothing is rejected; String.Empty or a string of any length is stored as given,
        ''' unlike the fixed-length text fields of THSsprrahmquer.
        ''' </summary>
        Public Property sFormel As String
            Get
                Return m_sFormel
            End Get
            Set(ByVal value As String)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                ' The reference is stored directly; since strings cannot be changed in place, the
                ' record's text can only change through this setter.
                m_sFormel = value
            End Set
        End Property

        Public Property sKbez As String
            Get
                Return m_sKbez
            End Get
            Set(ByVal value As String)
                ' Same Nothing check as sFormel, so a failed assignment throws before the field is
                ' touched and the old text stays.
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_sKbez = value
            End Set
        End Property

        Public Property sBez As String
            Get
                Return m_sBez
            End Get
            Set(ByVal value As String)
                ' An empty string is a valid value here, so code reading sBez must test for empty
                ' rather than for Nothing.
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_sBez = value
            End Set
        End Property

        Public Property sArtNr As String
            Get
                Return m_sArtNr
            End Get
            Set(ByVal value As String)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_sArtNr = value
            End Set
        End Property

        ''' <summary>
        ''' The object initializer runs after the constructor and passes every value through the
        ''' public setters, so the Nothing checks run again; they cannot fail here, because the
        ''' source fields are never Nothing.
        ''' </summary>
        Public Function Clone() As THSstockabd Implements ISimpleCloneable(Of THSstockabd).Clone
            ' Strings are immutable, so sharing them with the clone still gives an independent
            ' copy. Value fields are copied directly.
            Return New THSstockabd With {.eBreite = Me.eBreite, .eEinstLp = Me.eEinstLp, .eArtPreis = Me.eArtPreis, .eArtVerschn = Me.eArtVerschn, _
                                         .sFormel = Me.sFormel, .sKbez = Me.sKbez, .sBez = Me.sBez, .sArtNr = Me.sArtNr}
        End Function
    End Class

End Namespace
