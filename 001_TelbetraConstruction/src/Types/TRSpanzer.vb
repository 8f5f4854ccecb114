' Holds one armour record: a fixed end-bar flag, two single-character codes, two labels, four
' Single values and two print texts. The flag defaults to False, the Char fields to ChrW(0) and
' the Singles to 0. The labels start as String.Empty and reject Nothing, while the print text
' array keeps its two-element identity because the setter copies into it. Clone builds a new
' instance through the setters and passes the print texts to Utility.Clone.
Namespace Types
    Public NotInheritable Class TRSpanzer
        Implements ISimpleCloneable(Of TRSpanzer)
        '------------------------------------------------------------------------------------------------------------------------
        Private m_bEndstab As Boolean                      ' fester Endstab
        ''' <summary>
        ''' The two Char fields start as ChrW(0) and take any character; this class gives no
        ''' character a meaning.
        ''' </summary>
        Private m_sBermodus As Char                     ' Bearbeitungs-Modus
        Private m_sProfDa As Char                     ' Profil ohne/mit Datei <.PD2>
        ''' <summary>
        ''' Starts as String.Empty and its setter refuses Nothing, so reading it never yields
        ''' Nothing.
        ''' </summary>
        Private m_sKbez As String = String.Empty    ' Kurzbezeichnung
        Private m_sBez As String = String.Empty    ' Bezeichnung
        ''' <summary>
        ''' The weight and the three limit values default to 0 and are stored without range checks.
        ''' This class never compares anything against the limits.
        ''' </summary>
        Private m_eGewicht As Single                       ' Gewicht
        Private m_eBreiteBis As Single                       ' Breite bis
        Private m_eHoeheBis As Single                       ' Höhe bis
        Private m_eFlaecheBis As Single                       ' Fläche bis
        ''' <summary>
        ''' Upper bound 1 gives two elements, indices 0 and 1.
        ''' </summary>
        Private m_sDruckText(1) As String                 ' Druck-Text
        '------------------------------------------------------------------------------------------------------------------------
        Public Sub New()
            ' The getter returns the live array, so Utility.Initialize receives the field's own
            ' two slots with String.Empty.
            Utility.Initialize(Me.sDruckText, String.Empty)
        End Sub
        '------------------------------------------------------------------------------------------------------------------------
        Public Property bEndstab As Boolean
            Get
                Return Me.m_bEndstab
            End Get
            Set(value As Boolean)
                Me.m_bEndstab = value
            End Set
        End Property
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
                ' Nothing throws ArgumentNullException and the old label stays; an empty string is
                ' accepted.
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
        Public Property eGewicht As Single
            Get
                Return Me.m_eGewicht
            End Get
            Set(value As Single)
                Me.m_eGewicht = value
            End Set
        End Property
        '------------------------------------------------------------------------------------------------------------------------
        Public Property eBreiteBis As Single
            Get
                Return Me.m_eBreiteBis
            End Get
            Set(value As Single)
                Me.m_eBreiteBis = value
            End Set
        End Property
        '------------------------------------------------------------------------------------------------------------------------
        Public Property eHoeheBis() As Single
            Get
                Return Me.m_eHoeheBis
            End Get
            Set(value As Single)
                Me.m_eHoeheBis = value
            End Set
        End Property
        '------------------------------------------------------------------------------------------------------------------------
        Public Property eFlaecheBis As Single
            Get
                Return Me.m_eFlaecheBis
            End Get
            Set(value As Single)
                Me.m_eFlaecheBis = value
            End Set
        End Property
        '------------------------------------------------------------------------------------------------------------------------
        Public Property sDruckText As String()
            Get
                ' Returns the stored array, not a copy, so element writes through it change this
                ' record directly.
                Return Me.m_sDruckText
            End Get
            Set(value As String())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' Only two-element arrays pass; a single-element array, for example, throws
                ' ArgumentOutOfRangeException before anything is copied.
                If Me.m_sDruckText.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                ' Copies into the existing array, keeping its identity for callers that hold a
                ' reference from the getter.
                Array.Copy(value, Me.m_sDruckText, value.Length)
            End Set
        End Property
        '------------------------------------------------------------------------------------------------------------------------
        Public Function Clone() As TRSpanzer Implements ISimpleCloneable(Of TRSpanzer).Clone
            ' The constructor gives Result its own print text array before the values are copied.
            Dim Result As New TRSpanzer
            Result.bEndstab = Me.bEndstab
            Result.sBermodus = Me.sBermodus
            Result.sProfDa = Me.sProfDa
            ' The source labels can never be Nothing, so these setter calls cannot throw during
            ' cloning.
            Result.sKbez = Me.sKbez
            Result.sBez = Me.sBez
            Result.eGewicht = Me.eGewicht
            Result.eBreiteBis = Me.eBreiteBis
            Result.eHoeheBis = Me.eHoeheBis
            Result.eFlaecheBis = Me.eFlaecheBis
            ' This object's texts are the source and Result's array is the target, so the clone
            ' holds a distinct array object.
            Utility.Clone(Me.sDruckText, Result.sDruckText)
            Return Result
        End Function
    End Class
End Namespace
