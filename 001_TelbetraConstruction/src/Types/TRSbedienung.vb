' Data holder of Short, Char, Single and String properties plus a two-element text array, with
' Clone copying every property. The three String properties throw on Nothing and start as
' String.Empty. The array property keeps one internal two-slot array and copies incoming values
' into it, so each instance keeps its own print-text array.
Namespace Types
    Public NotInheritable Class TRSbedienung
        Implements ISimpleCloneable(Of TRSbedienung)

        ''' <summary>
        ''' These auto-implemented properties have no checks; a Char starts as ChrW(0), and Short
        ''' and Single start at 0 until set.
        ''' </summary>
        Public Property iPtrSys() As Short
        Public Property sBermodus() As Char
        Public Property sArtikelDa() As Char

        Private m_sKbez As String = String.Empty
        Public Property sKbez() As String
            Get
                Return m_sKbez
            End Get
            Set(ByVal value As String)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sKbez = value
            End Set
        End Property

        Private m_sBez As String = String.Empty
        Public Property sBez() As String
            Get
                Return m_sBez
            End Get
            Set(ByVal value As String)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sBez = value
            End Set
        End Property

        ''' <summary>
        ''' Same Nothing check as sKbez and sBez, so this text is String.Empty rather than Nothing
        ''' until set.
        ''' </summary>
        Private m_sBearbeitungsvorgabe As String = String.Empty
        Public Property sBearbeitungsvorgabe() As String
            Get
                Return m_sBearbeitungsvorgabe
            End Get
            Set(ByVal value As String)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sBearbeitungsvorgabe = value
            End Set
        End Property

        Public Property sBedienKz() As Char
        Public Property eGewichtBis() As Single
        Public Property eBreiteBis() As Single
        Public Property eHoeheBis() As Single
        Public Property eFlaecheBis() As Single

        ''' <summary>
        ''' Two slots, indices 0 and 1, which New passes to Utility.Initialize with String.Empty.
        ''' </summary>
        Private m_sDruckText() As String = New String(1) {}
        Public Property sDruckText() As String()
            Get
                Return m_sDruckText
            End Get
            Set(ByVal value As String())
                ' Validation happens before Array.Copy, so a rejected value changes nothing; only
                ' an array of length two is accepted.
                If value Is Nothing Then Throw New ArgumentNullException("value")
                If m_sDruckText.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_sDruckText, value.Length)
            End Set
        End Property

        Public Property iAnzArt() As Short
        Public Property iPtrArt() As Short
        Public Property iPtrWelle() As Short
        Public Property eAbzugBedienSeite() As Single
        Public Property eAbzugEndSeite() As Single
        Public Property eAbzugMitte() As Single
        Public Property eDurchmesser() As Single

        Public Sub New()
            Utility.Initialize(Of String)(Me.sDruckText, String.Empty)
        End Sub

        ''' <summary>
        ''' The clone comes from New, so its print-text array already exists and Utility.Clone fills
        ''' it. All other fields are value types or immutable strings and are assigned directly.
        ''' </summary>
        Public Function Clone() As TRSbedienung Implements ISimpleCloneable(Of TRSbedienung).Clone
            Dim klon As New TRSbedienung
            klon.iPtrSys = Me.iPtrSys
            klon.sBermodus = Me.sBermodus
            klon.sArtikelDa = Me.sArtikelDa
            klon.sKbez = Me.sKbez
            klon.sBez = Me.sBez
            klon.sBearbeitungsvorgabe = Me.sBearbeitungsvorgabe
            klon.sBedienKz = Me.sBedienKz
            klon.eGewichtBis = Me.eGewichtBis
            klon.eBreiteBis = Me.eBreiteBis
            klon.eHoeheBis = Me.eHoeheBis
            klon.eFlaecheBis = Me.eFlaecheBis
            Utility.Clone(Me.sDruckText, klon.sDruckText)
            klon.iAnzArt = Me.iAnzArt
            klon.iPtrArt = Me.iPtrArt
            klon.iPtrWelle = Me.iPtrWelle
            klon.eAbzugBedienSeite = Me.eAbzugBedienSeite
            klon.eAbzugEndSeite = Me.eAbzugEndSeite
            klon.eAbzugMitte = Me.eAbzugMitte
            klon.eDurchmesser = Me.eDurchmesser
            Return klon
        End Function

    End Class
End Namespace
