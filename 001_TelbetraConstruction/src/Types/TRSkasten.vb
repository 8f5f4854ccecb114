' Holds one box record as plain settable fields: two single-character codes, three text labels,
' six Single measurements, three Short values and a two-slot print text array. The string fields
' start as String.Empty and their setters reject Nothing, so reading them never yields Nothing.
' The print text array is created once in its declaration and keeps its identity: the setter
' copies elements into it instead of replacing it. Clone builds a fresh instance through the
' public setters, so the copy gets its own print text array rather than sharing the original's.
Namespace Types
    Public NotInheritable Class TRSkasten
        Implements ISimpleCloneable(Of TRSkasten)
        '------------------------------------------------------------------------------------------------------------------------
        Private m_sBermodus As Char                     ' Bearbeitungs-Modus
        ''' <summary>
        ''' Like m_sBermodus above, this Char starts as ChrW(0) and its setter accepts any
        ''' character; nothing in this class gives particular characters a meaning.
        ''' </summary>
        Private m_sProfDa As Char                     ' Profil ohne/mit Datei <.PD2>
        ''' <summary>
        ''' The string fields start as String.Empty and only change through setters that refuse
        ''' Nothing. A new or cloned instance therefore never exposes Nothing here, and Clone can
        ''' feed them straight back through the setters without throwing.
        ''' </summary>
        Private m_sKbez As String = String.Empty        ' Kurzbezeichnung
        Private m_sBez As String = String.Empty        ' Bezeichnung
        Private m_sAussenProfil As String = String.Empty      ' Aussenprofilart
        ''' <summary>
        ''' The Single measurements default to 0 and are stored exactly as given: no unit, sign or
        ''' range is checked anywhere in this class.
        ''' </summary>
        Private m_eHoehe As Single                      ' Hoehe
        Private m_eTiefe As Single                      ' Tiefe
        Private m_ePanzerZugabe As Single                      ' Panzer-Zugabe
        Private m_eEinstandKasten As Single                      ' Kasten-Einstand
        Private m_eMaxKastenBreite As Single                      ' Max. Kastenbreite
        Private m_eMaxPanzerFlaeche As Single                      ' Max. Panzerfläche
        ''' <summary>
        ''' The three Short values default to 0 and are plain numbers here; this class neither
        ''' follows nor bounds them.
        ''' </summary>
        Private m_iStdPtr As Short                          ' Ptr. Standard-Grenzpanzer
        Private m_iAnzGrz As Short                          ' Anzahl Grenzpanzer
        Private m_iPtrGrz As Short                          ' Ptr. Grenzpanzer
        ''' <summary>
        ''' Declaring upper bound 1 creates exactly two elements, indices 0 and 1, each Nothing
        ''' until the constructor runs. The length stays at two because the setter accepts only
        ''' arrays of the same length.
        ''' </summary>
        Private m_sDruckText(1) As String                 ' Druck-Text
        '------------------------------------------------------------------------------------------------------------------------
        Public Sub New()
            ' The getter returns the field array itself, so Utility.Initialize receives the live
            ' two-element array together with String.Empty as the starting print text value.
            Utility.Initialize(Me.sDruckText, String.Empty)
        End Sub
        '------------------------------------------------------------------------------------------------------------------------
        Public Property sBermodus As Char
            Get
                Return Me.m_sBermodus
            End Get
            Set(value As Char)
                Me.m_sBermodus = value
            End Set
        End Property
        '------------------------------------------------------------------------------------------------------------------------
        Public Property sProfDa As Char
            Get
                Return Me.m_sProfDa
            End Get
            Set(value As Char)
                Me.m_sProfDa = value
            End Set
        End Property
        '------------------------------------------------------------------------------------------------------------------------
        Public Property sKbez As String
            Get
                Return Me.m_sKbez
            End Get
            Set(value As String)
                ' Nothing is rejected with ArgumentNullException before the field is touched, so
                ' the previous value survives a failed assignment. An empty string is accepted.
                If value Is Nothing Then Throw New ArgumentNullException("value")
                Me.m_sKbez = value
            End Set
        End Property
        '------------------------------------------------------------------------------------------------------------------------
        Public Property sBez As String
            Get
                Return Me.m_sBez
            End Get
            Set(value As String)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                Me.m_sBez = value
            End Set
        End Property
        '------------------------------------------------------------------------------------------------------------------------
        Public Property sAussenProfil As String
            Get
                Return Me.m_sAussenProfil
            End Get
            Set(value As String)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                Me.m_sAussenProfil = value
            End Set
        End Property
        '------------------------------------------------------------------------------------------------------------------------
        Public Property eHoehe As Single
            Get
                Return Me.m_eHoehe
            End Get
            Set(value As Single)
                Me.m_eHoehe = value
            End Set
        End Property
        '------------------------------------------------------------------------------------------------------------------------
        Public Property eTiefe As Single
            Get
                Return Me.m_eTiefe
            End Get
            Set(value As Single)
                Me.m_eTiefe = value
            End Set
        End Property
        '------------------------------------------------------------------------------------------------------------------------
        Public Property ePanzerZugabe As Single
            Get
                Return Me.m_ePanzerZugabe
            End Get
            Set(value As Single)
                Me.m_ePanzerZugabe = value
            End Set
        End Property
        '------------------------------------------------------------------------------------------------------------------------
        Public Property eEinstandKasten As Single
            Get
                Return Me.m_eEinstandKasten
            End Get
            Set(value As Single)
                Me.m_eEinstandKasten = value
            End Set
        End Property
        '------------------------------------------------------------------------------------------------------------------------
        Public Property eMaxKastenBreite As Single
            Get
                Return Me.m_eMaxKastenBreite
            End Get
            Set(value As Single)
                Me.m_eMaxKastenBreite = value
            End Set
        End Property
        '------------------------------------------------------------------------------------------------------------------------
        Public Property eMaxPanzerFlaeche As Single
            Get
                Return Me.m_eMaxPanzerFlaeche
            End Get
            Set(value As Single)
                Me.m_eMaxPanzerFlaeche = value
            End Set
        End Property
        '------------------------------------------------------------------------------------------------------------------------
        Public Property iStdPtr As Short
            Get
                Return Me.m_iStdPtr
            End Get
            Set(value As Short)
                Me.m_iStdPtr = value
            End Set
        End Property
        '------------------------------------------------------------------------------------------------------------------------
        Public Property iAnzGrz As Short
            Get
                Return Me.m_iAnzGrz
            End Get
            Set(value As Short)
                Me.m_iAnzGrz = value
            End Set
        End Property
        '------------------------------------------------------------------------------------------------------------------------
        Public Property iPtrGrz As Short
            Get
                Return Me.m_iPtrGrz
            End Get
            Set(value As Short)
                Me.m_iPtrGrz = value
            End Set
        End Property
        '------------------------------------------------------------------------------------------------------------------------
        Public Property sDruckText As String()
            Get
                ' Hands out the stored array itself, not a copy. Writing an element through the
                ' returned array changes this object directly, and such writes do not pass through
                ' the setter's checks.
                Return Me.m_sDruckText
            End Get
            Set(value As String())
                ' The null check comes first, then the length check. Only a two-element array is
                ' accepted: a three-element array, for example, throws ArgumentOutOfRangeException
                ' and leaves the stored texts unchanged.
                If value Is Nothing Then Throw New ArgumentNullException("value")
                If Me.m_sDruckText.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                ' Copies the elements into the existing array instead of storing value. The
                ' caller's array stays separate from this object, and references obtained earlier
                ' from the getter go on seeing the current texts.
                Array.Copy(value, Me.m_sDruckText, value.Length)
            End Set
        End Property
        '------------------------------------------------------------------------------------------------------------------------
        Public Function Clone() As TRSkasten Implements ISimpleCloneable(Of TRSkasten).Clone
            ' New runs the constructor, which gives Result its own two-element print text array
            ' before any values are copied in.
            Dim Result As New TRSkasten
            ' Values pass through the public setters. This object's strings cannot be Nothing, so
            ' the setters' null checks do not fire during cloning.
            Result.sBermodus = Me.sBermodus
            Result.sProfDa = Me.sProfDa
            Result.sKbez = Me.sKbez
            Result.sBez = Me.sBez
            Result.sAussenProfil = Me.sAussenProfil
            Result.eHoehe = Me.eHoehe
            Result.eTiefe = Me.eTiefe
            Result.ePanzerZugabe = Me.ePanzerZugabe
            Result.eEinstandKasten = Me.eEinstandKasten
            Result.eMaxKastenBreite = Me.eMaxKastenBreite
            Result.eMaxPanzerFlaeche = Me.eMaxPanzerFlaeche
            Result.iStdPtr = Me.iStdPtr
            Result.iAnzGrz = Me.iAnzGrz
            Result.iPtrGrz = Me.iPtrGrz
            ' The print texts go to Utility.Clone with this object's array as the source and
            ' Result's array as the target. The target is the array Result's constructor set up,
            ' so the copy and the original hold distinct array objects.
            Utility.Clone(Me.sDruckText, Result.sDruckText)
            Return Result
        End Function
    End Class
End Namespace
