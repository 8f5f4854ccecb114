' Data holder with many scalar fields, a set of strings, two three-element Short arrays and two
' two-element String arrays, all copied by Clone. Every String property throws
' ArgumentNullException on Nothing and starts as String.Empty. Every array property keeps its own
' fixed array and only copies incoming elements into it. The constructor hands each array to
' Utility.Initialize, and Clone relies on that constructor before overwriting every field from Me.
' The properties with and without the Um prefix come in parallel pairs (Ausftext, DruckText,
' Farbcode, NrErg, BestellNr, RGB) and are handled the same way.
Imports Telbetra.Construction.Text

Namespace Types
    Public NotInheritable Class TRSausfuehrung
        Implements ISimpleCloneable(Of TRSausfuehrung)
        Public Property sProfArt() As Char

        ''' <summary>
        ''' Like the other String properties, the setter rejects Nothing, so sProfNr is never
        ''' Nothing after construction.
        ''' </summary>
        Private m_sProfNr As String = String.Empty
        Public Property sProfNr() As String
            Get
                Return m_sProfNr
            End Get
            Set(ByVal value As String)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sProfNr = value
            End Set
        End Property

        Public Property iAusfNr() As Short

        Public Property iAusfNrZusatz() As Short

        Public Property ePreis() As Single

        Public Property eStange() As Single

        Public Property eVerschn() As Single

        Public Property eRabatt() As Single

        Public Property iStatus() As Short

        Public Property iVerstTab() As Short

        ''' <summary>
        ''' New Short(2) {} creates three elements, indices 0 to 2, and as a Short array it holds
        ''' zeros before the constructor runs.
        ''' </summary>
        Private m_iRGB() As Short = New Short(2) {}
        ''' <summary>
        ''' Returns the internal array, so element writes through the getter change this object
        ''' directly. The setter only accepts a three-element array and copies it: assigning {1, 2,
        ''' 3} keeps the reference and sets the elements to 1, 2, 3, while a two-element array
        ''' throws ArgumentOutOfRangeException.
        ''' </summary>
        Public Property iRGB() As Short()
            Get
                Return m_iRGB
            End Get
            Set(ByVal value As Short())
                ' Both checks run before Array.Copy, so a rejected value leaves the current
                ' elements untouched.
                If value Is Nothing Then Throw New ArgumentNullException("value")
                If m_iRGB.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_iRGB, value.Length)
            End Set
        End Property

        Public Property iDoppelteilNr() As Short

        Public Property bUmgeleitet() As Boolean

        Private m_sEinheit As String = String.Empty
        Public Property sEinheit() As String
            Get
                Return m_sEinheit
            End Get
            Set(ByVal value As String)
                ' Passing Nothing throws before the field changes, so a failed assignment leaves
                ' the previous text in place.
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sEinheit = value
            End Set
        End Property

        Public Property iEinheitenkode() As Short

        Private m_sAusftext As String = String.Empty
        Public Property sAusftext() As String
            Get
                Return m_sAusftext
            End Get
            Set(ByVal value As String)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sAusftext = value
            End Set
        End Property

        Private m_sAusfGrp As String = String.Empty
        Public Property sAusfGrp() As String
            Get
                Return m_sAusfGrp
            End Get
            Set(ByVal value As String)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sAusfGrp = value
            End Set
        End Property

        Private m_sFarbcode As String = String.Empty
        Public Property sFarbcode() As String
            Get
                Return m_sFarbcode
            End Get
            Set(ByVal value As String)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sFarbcode = value
            End Set
        End Property

        Private m_sRabattGrp As String = String.Empty
        Public Property sRabattGrp() As String
            Get
                Return m_sRabattGrp
            End Get
            Set(ByVal value As String)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sRabattGrp = value
            End Set
        End Property

        Private m_sNrErg As String = String.Empty
        Public Property sNrErg() As String
            Get
                Return m_sNrErg
            End Get
            Set(ByVal value As String)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sNrErg = value
            End Set
        End Property

        Private m_sBestellNr As String = String.Empty
        Public Property sBestellNr() As String
            Get
                Return m_sBestellNr
            End Get
            Set(ByVal value As String)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sBestellNr = value
            End Set
        End Property

        ''' <summary>
        ''' Two slots, indices 0 and 1, which the constructor passes to Utility.Initialize with
        ''' String.Empty.
        ''' </summary>
        Private m_sDruckText() As String = New String(1) {}
        Public Property sDruckText() As String()
            Get
                Return m_sDruckText
            End Get
            Set(ByVal value As String())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                If m_sDruckText.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_sDruckText, value.Length)
            End Set
        End Property

        Private m_sUmAusftext As String = String.Empty
        Public Property sUmAusftext() As String
            Get
                Return m_sUmAusftext
            End Get
            Set(ByVal value As String)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sUmAusftext = value
            End Set
        End Property

        ''' <summary>
        ''' Parallel to m_sDruckText, with the same two-element length check and copy-in setter.
        ''' </summary>
        Private m_sUmDruckText() As String = New String(1) {}
        Public Property sUmDruckText() As String()
            Get
                Return m_sUmDruckText
            End Get
            Set(ByVal value As String())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                If m_sUmDruckText.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_sUmDruckText, value.Length)
            End Set
        End Property

        Private m_sUmFarbcode As String = String.Empty
        Public Property sUmFarbcode() As String
            Get
                Return m_sUmFarbcode
            End Get
            Set(ByVal value As String)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sUmFarbcode = value
            End Set
        End Property

        Private m_sUmNrErg As String = String.Empty
        Public Property sUmNrErg() As String
            Get
                Return m_sUmNrErg
            End Get
            Set(ByVal value As String)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sUmNrErg = value
            End Set
        End Property

        Private m_sUmBestellNr As String = String.Empty
        Public Property sUmBestellNr() As String
            Get
                Return m_sUmBestellNr
            End Get
            Set(ByVal value As String)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sUmBestellNr = value
            End Set
        End Property

        ''' <summary>
        ''' Parallel to m_iRGB: three elements, and the setter rejects any other length.
        ''' </summary>
        Private m_iUmRGB() As Short = New Short(2) {}
        Public Property iUmRGB() As Short()
            Get
                Return m_iUmRGB
            End Get
            Set(ByVal value As Short())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                If m_iUmRGB.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_iUmRGB, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Field initializers have already created all four arrays, so Utility.Initialize works on
        ''' existing arrays; each type argument matches that array's element type.
        ''' </summary>
        Public Sub New()
            Utility.Initialize(Of Short)(Me.iRGB, 0S)
            Utility.Initialize(Of String)(Me.sDruckText, String.Empty)
            Utility.Initialize(Of String)(Me.sUmDruckText, String.Empty)
            Utility.Initialize(Of Short)(Me.iUmRGB, 0S)
        End Sub

        ''' <summary>
        ''' Builds a new instance through the constructor, then copies each field. The order of the
        ''' assignments does not matter, because no setter reads another field.
        ''' </summary>
        Public Function Clone() As TRSausfuehrung Implements ISimpleCloneable(Of TRSausfuehrung).Clone
            Dim klon As New TRSausfuehrung
            klon.sProfArt = Me.sProfArt
            klon.sProfNr = Me.sProfNr
            klon.iAusfNr = Me.iAusfNr
            klon.iAusfNrZusatz = Me.iAusfNrZusatz
            klon.ePreis = Me.ePreis
            klon.eStange = Me.eStange
            klon.eVerschn = Me.eVerschn
            klon.eRabatt = Me.eRabatt
            klon.iStatus = Me.iStatus
            klon.iVerstTab = Me.iVerstTab
            ' Short is a value type, so Array.Copy of three elements into the clone's own array
            ' gives an independent copy without going through the setter.
            Array.Copy(Me.iRGB, klon.iRGB, Me.iRGB.Length)
            klon.iDoppelteilNr = Me.iDoppelteilNr
            klon.bUmgeleitet = Me.bUmgeleitet
            klon.sEinheit = Me.sEinheit
            klon.iEinheitenkode = Me.iEinheitenkode
            klon.sAusftext = Me.sAusftext
            klon.sAusfGrp = Me.sAusfGrp
            klon.sFarbcode = Me.sFarbcode
            klon.sRabattGrp = Me.sRabattGrp
            klon.sNrErg = Me.sNrErg
            klon.sBestellNr = Me.sBestellNr
            ' String arrays go through Utility.Clone into the clone's existing arrays, so each
            ' instance keeps its own array.
            Utility.Clone(Me.sDruckText, klon.sDruckText)
            klon.sUmAusftext = Me.sUmAusftext
            Utility.Clone(Me.sUmDruckText, klon.sUmDruckText)
            klon.sUmFarbcode = Me.sUmFarbcode
            klon.sUmNrErg = Me.sUmNrErg
            klon.sUmBestellNr = Me.sUmBestellNr
            ' Same element-wise copy as for iRGB, applied to the second Short array.
            Array.Copy(Me.iUmRGB, klon.iUmRGB, Me.iUmRGB.Length)
            Return klon
        End Function

    End Class
End Namespace
