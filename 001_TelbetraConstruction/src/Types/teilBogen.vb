Namespace Types
''' <summary>
''' Repräsentiert den Daten-Typ [TeilBogen_Obj].
''' </summary>
Public NotInheritable Class Teilbogen
    Implements ISimpleCloneable(Of Teilbogen)

    ''' <summary>
    ''' Zeiger auf die Linienschnittpunkte.
    ''' </summary>
    Private m_lLSPnr As Int32

    ''' <summary>
    ''' Anfangs- und Endpunkt als Zahl.
    ''' </summary>
    Private m_tNorm As echtkoord() = New echtkoord(1) {}

    ''' <summary>
    ''' Querschnittsbegrenzung .... hier liegt der Flügel (0) oder Rahmen (1) noch an.
    ''' </summary>
    Private m_bRahmenteil As Boolean

    ''' <summary>
    ''' Erzeugt eine neue Instanz der <see cref="Teilbogen" />-Klasse.
    ''' </summary>
    Public Sub New()
        ' New echtkoord(1) {} gives two slots, indices 0 and 1. Elements of a class-typed array
        ' start as Nothing, and the constructor passes them to Utility.Initialize before any other
        ' use.
        Utility.Initialize(m_tNorm)
    End Sub

    ''' <summary>
    ''' Zeiger auf die Linienschnittpunkte.
    ''' </summary>
    Public Property lLSPnr As Integer
        Get
            Return m_lLSPnr
        End Get
        Set(value As Integer)
            m_lLSPnr = value
        End Set
    End Property

    ''' <summary>
    ''' Anfangs- und Endpunkt als Zahl.
    ''' </summary>
    Public Property tNorm As echtkoord()
        Get
            Return m_tNorm
        End Get
        Set(value As echtkoord())
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If

            If m_tNorm.Length <> value.Length Then
                Throw New ArgumentOutOfRangeException("value")
            End If

            ' Only a two-element array is accepted. Array.Copy copies the references, so this
            ' record's array then points at the same echtkoord objects as the source array.
            Array.Copy(value, m_tNorm, value.Length)
        End Set
    End Property

    ''' <summary>
    ''' Querschnittsbegrenzung .... hier liegt der Flügel (0) oder Rahmen (1) noch an.
    ''' </summary>
    Public Property bRahmenteil As Boolean
        Get
            Return m_bRahmenteil
        End Get
        Set(value As Boolean)
            m_bRahmenteil = value
        End Set
    End Property

    ''' <summary>
    ''' Erzeugt eine neue Instanz dieses Objekts.
    ''' </summary>
    Public Function Clone() As Teilbogen Implements ISimpleCloneable(Of Teilbogen).Clone
        Dim clonedInstance As New Teilbogen
        clonedInstance.lLSPnr = Me.lLSPnr
        ' Clone fills the copy's own two-slot array through Utility.Clone instead of going through
        ' the tNorm setter.
        Utility.Clone(tNorm, clonedInstance.tNorm)
        clonedInstance.bRahmenteil = Me.bRahmenteil

        Return clonedInstance
    End Function
End Class
End Namespace
