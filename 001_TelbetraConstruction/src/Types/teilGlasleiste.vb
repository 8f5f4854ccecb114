Namespace Types
''' <summary>
''' Repräsentiert den Daten-Typ [tblTeilggl_Obj].
''' </summary>
Public NotInheritable Class Teilglasleiste
    Implements ISimpleCloneable(Of Teilglasleiste)

    ''' <summary>
    ''' Zeiger auf TblGlasL. 
    ''' </summary>
    Private m_iIdx As Int16

    ''' <summary>
    ''' Indizes auf ein Glasleisten-Stück je Teilbogen brauchen sie, wenn ein Glasleistenviereck in der Auswertung gedreht wird
    ''' </summary>
    Private m_iIdxGll As Int16

    ''' <summary>
    ''' Pointer zu TblLsp: enhält den Anfanspunkt des Teilbogens. Der Endpunkt ergibt sich aus dem Zeiger auf den nächsten Teilbogen 
    ''' </summary>
    Private m_lLSPnr As Int32

    ''' <summary>
    ''' Teilbogen - Anfangpunkt (tNorm(0)) und Endpunkt (tNorm(1).
    ''' </summary>
    Private m_tNorm As echtkoord() = New echtkoord(1) {}

    ''' <summary>
    ''' Bogenzeiger
    ''' </summary>
    Private m_iBogPtr As Int16

    ''' <summary>
    ''' Das aktuelle rechteck ist in der Auswertung gedreht worden. [S]
    ''' </summary>
    Private m_bGedrehtInAusw As Boolean

    ''' <summary>
    ''' Glasleistentyp [S]
    ''' </summary>
    Private m_sTyp As String = String.Empty

    ''' <summary>
    ''' Erzeugt eine neue Instanz der <see cref="Teilglasleiste" />-Klasse.
    ''' </summary>
    Public Sub New()
        ' The two slots, indices 0 and 1, start as Nothing until the constructor passes them to
        ' Utility.Initialize.
        Utility.Initialize(m_tNorm)
    End Sub

    ''' <summary>
    ''' Zeiger auf TblGlasL. 
    ''' </summary>
    Public Property iIdx As Short
        Get
            Return m_iIdx
        End Get
        Set(value As Short)
            m_iIdx = value
        End Set
    End Property

    ''' <summary>
    ''' Indizes auf ein Glasleisten-Stück je Teilbogen brauchen sie, wenn ein Glasleistenviereck in der Auswertung gedreht wird
    ''' </summary>
    Public Property iIdxGll As Short
        Get
            Return m_iIdxGll
        End Get
        Set(value As Short)
            m_iIdxGll = value
        End Set
    End Property

    ''' <summary>
    ''' Pointer zu TblLsp: enhält den Anfanspunkt des Teilbogens. Der Endpunkt ergibt sich aus dem Zeiger auf den nächsten Teilbogen 
    ''' </summary>
    Public Property lLSPnr As Integer
        Get
            Return m_lLSPnr
        End Get
        Set(value As Integer)
            ' lLSPnr is Int32, unlike the Int16 index fields, so it can hold values above 32767.
            m_lLSPnr = value
        End Set
    End Property

    ''' <summary>
    ''' Teilbogen - Anfangpunkt (tNorm(0)) und Endpunkt (tNorm(1).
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

            ' Only a two-element array is accepted. The references are copied, so this record then
            ' shares the echtkoord objects with the source array.
            Array.Copy(value, m_tNorm, value.Length)
        End Set
    End Property

    ''' <summary>
    ''' Bogenzeiger
    ''' </summary>
    Public Property iBogPtr As Short
        Get
            Return m_iBogPtr
        End Get
        Set(value As Short)
            m_iBogPtr = value
        End Set
    End Property

    ''' <summary>
    ''' Das aktuelle rechteck ist in der Auswertung gedreht worden. [S]
    ''' </summary>
    Public Property bGedrehtInAusw As Boolean
        Get
            Return m_bGedrehtInAusw
        End Get
        Set(value As Boolean)
            m_bGedrehtInAusw = value
        End Set
    End Property

    ''' <summary>
    ''' Glasleistentyp [S]
    ''' </summary>
    Public Property sTyp As String
        Get
            Return m_sTyp
        End Get
        Set(value As String)
            ' Null is refused, so sTyp is never Nothing. It starts as String.Empty.
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If

            m_sTyp = value
        End Set
    End Property

    ''' <summary>
    ''' Erzeugt eine neue Instanz dieses Objekts.
    ''' </summary>
    Public Function Clone() As Teilglasleiste Implements ISimpleCloneable(Of Teilglasleiste).Clone
        Dim clonedInstance As New Teilglasleiste
        clonedInstance.iIdx = Me.iIdx
        clonedInstance.iIdxGll = Me.iIdxGll
        clonedInstance.lLSPnr = Me.lLSPnr
        ' Clone fills the copy's own two-slot array through Utility.Clone. Every other field is a
        ' value type or an immutable string.
        Utility.Clone(tNorm, clonedInstance.tNorm)
        clonedInstance.iBogPtr = Me.iBogPtr
        clonedInstance.bGedrehtInAusw = Me.bGedrehtInAusw
        clonedInstance.sTyp = Me.sTyp

        Return clonedInstance
    End Function
End Class
End Namespace
