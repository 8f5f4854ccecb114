' Holds one system record: a character code, an active flag, a group label, a Short control value,
' two labels, a fixed-width sketch field, two Single corrections, two Short reference values and
' two print texts. Strings start as String.Empty and reject Nothing. The sketch setter rebuilds
' its value using the field's existing Length, and the print text setter copies into a fixed
' two-element array. Clone builds a new instance, copies every value through the setters, clones
' the sketch value and passes the print texts to Utility.Clone.
Namespace Types
    Public NotInheritable Class TRSkastensystem
        Implements ISimpleCloneable(Of TRSkastensystem)
        '------------------------------------------------------------------------------------------------------------------------
        Private m_sKz As Char                         ' Kennzeichen
        ''' <summary>
        ''' A Boolean defaults to False, so a new record reads as inactive until bAktiv is set.
        ''' </summary>
        Private m_bAktiv As Boolean                      ' Aktiv/Inaktiv
        Private m_sProfGrp As String = String.Empty    ' Profilgruppe
        ''' <summary>
        ''' Stored as a bare Short defaulting to 0; nothing in this class interprets or limits it.
        ''' </summary>
        Private m_iMatArtProfil As Short                          ' SteuerParameter
        Private m_sKbez As String = String.Empty    ' Kurzbezeichnung
        Private m_sBez As String = String.Empty    ' Bezeichnung
        ''' <summary>
        ''' Created with size argument 8 and never Nothing: the setter only ever replaces it with a
        ''' newly built instance.
        ''' </summary>
        Private m_sSkizze As New Text.FixedString(8)  ' Bitmaps   (max. 4  )
        ''' <summary>
        ''' The two Single corrections default to 0 and take any value.
        ''' </summary>
        Private m_eKorrLaenge As Single                       ' Korrektur-Länge
        Private m_eAbzugVerst As Single                      ' Füllabzug Verstärkung
        Private m_iLaengebezug As Short                          ' Längenbezug
        Private m_iGrenzbezug As Short                          ' Grenzenbezug zu UKante
        ''' <summary>
        ''' Upper bound 1 means two elements, and the setter keeps that length fixed.
        ''' </summary>
        Private m_sDruckText(1) As String                 ' Druck-Text
        '------------------------------------------------------------------------------------------------------------------------
        Public Sub New()
            ' The getter returns the field array itself, so Utility.Initialize works on the live
            ' array with String.Empty as its value.
            Utility.Initialize(Me.sDruckText, String.Empty)
        End Sub
        '------------------------------------------------------------------------------------------------------------------------
        Public Property sKz As Char
            Get
                Return Me.m_sKz
            End Get
            Set(value As Char)
                Me.m_sKz = value
            End Set
        End Property
        '------------------------------------------------------------------------------------------------------------------------
        Public Property bAktiv As Boolean ' aktiv/inaktiv
            Get
                Return Me.m_bAktiv
            End Get
            Set(value As Boolean)
                Me.m_bAktiv = value
            End Set
        End Property
        '------------------------------------------------------------------------------------------------------------------------
        Public Property sProfGrp As String
            Get
                Return Me.m_sProfGrp
            End Get
            Set(value As String)
                ' Nothing raises ArgumentNullException and keeps the old group; an empty string is
                ' accepted.
                If value Is Nothing Then Throw New ArgumentNullException("value")
                Me.m_sProfGrp = value
            End Set
        End Property
        '------------------------------------------------------------------------------------------------------------------------
        Public Property iMatArtProfil As Short
            Get
                Return Me.m_iMatArtProfil
            End Get
            Set(value As Short)
                Me.m_iMatArtProfil = value
            End Set
        End Property
        '------------------------------------------------------------------------------------------------------------------------
        Public Property sKbez As String
            Get
                Return Me.m_sKbez
            End Get
            Set(value As String)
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
        Public Property sSkizze As Text.FixedString
            Get
                Return Me.m_sSkizze
            End Get
            Set(value As Text.FixedString)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' Builds the new instance from the current field's Length and value rather than
                ' keeping value, so the sketch field stays a separate object from whatever the
                ' caller passed in.
                Me.m_sSkizze = New Text.FixedString(Me.m_sSkizze.Length, value)
            End Set
        End Property
        '------------------------------------------------------------------------------------------------------------------------
        Public Property eKorrLaenge As Single
            Get
                Return Me.m_eKorrLaenge
            End Get
            Set(value As Single)
                Me.m_eKorrLaenge = value
            End Set
        End Property
        '------------------------------------------------------------------------------------------------------------------------
        Public Property eAbzugVerst As Single
            Get
                Return Me.m_eAbzugVerst
            End Get
            Set(value As Single)
                Me.m_eAbzugVerst = value
            End Set
        End Property
        '------------------------------------------------------------------------------------------------------------------------
        Public Property iLaengebezug As Short
            Get
                Return Me.m_iLaengebezug
            End Get
            Set(value As Short)
                Me.m_iLaengebezug = value
            End Set
        End Property
        '------------------------------------------------------------------------------------------------------------------------
        Public Property iGrenzbezug As Short
            Get
                Return Me.m_iGrenzbezug
            End Get
            Set(value As Short)
                Me.m_iGrenzbezug = value
            End Set
        End Property
        '------------------------------------------------------------------------------------------------------------------------
        ' Der eigentliche Druck-Text des Artikels
        Public Property sDruckText As String()
            Get
                Return Me.m_sDruckText
            End Get
            Set(value As String())
                ' Null first, then length: a one-element array, for example, throws
                ' ArgumentOutOfRangeException and nothing is copied.
                If value Is Nothing Then Throw New ArgumentNullException("value")
                If Me.m_sDruckText.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                ' Copies into the existing array, so references obtained earlier through the
                ' getter stay in step with this object.
                Array.Copy(value, Me.m_sDruckText, value.Length)
            End Set
        End Property
        '------------------------------------------------------------------------------------------------------------------------
        Public Function Clone() As TRSkastensystem Implements ISimpleCloneable(Of TRSkastensystem).Clone
            ' Result's constructor gives it its own two-element print text array and sketch field
            ' before the copy starts.
            Dim Result As New TRSkastensystem
            Result.sKz = Me.sKz
            Result.bAktiv = Me.bAktiv
            Result.sProfGrp = Me.sProfGrp
            Result.iMatArtProfil = Me.iMatArtProfil
            Result.sKbez = Me.sKbez
            Result.sBez = Me.sBez
            ' The sketch value is cloned, then rebuilt by Result's setter, so the two records do
            ' not share that object.
            Result.sSkizze = Me.sSkizze.Clone
            Result.eKorrLaenge = Me.eKorrLaenge
            Result.eAbzugVerst = Me.eAbzugVerst
            Result.iLaengebezug = Me.iLaengebezug
            Result.iGrenzbezug = Me.iGrenzbezug
            ' This object's print texts are the source and Result's own array is the target.
            Utility.Clone(Me.sDruckText, Result.sDruckText)
            Return Result
        End Function
    End Class
End Namespace
