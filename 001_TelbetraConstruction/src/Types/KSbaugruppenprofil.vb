' Two cloneable record classes hold an assembly profile and its formula entry, following the
' KS_BAUGRUPPENPROFIL and KS_BG_PROFIL_FORMEL layouts named in the comments. Scalar fields sit
' behind plain properties, and string properties refuse Nothing. The fixed-size arrays are
' allocated at field declaration and never replaced: their setters check for null and for total
' length, then copy the elements in, while their getters hand out the live array so callers can
' edit elements in place. Each constructor passes its arrays to Utility.Initialize with a start
' value. Clone builds a fresh instance through that constructor and copies every value, so a clone
' shares no array with its source.
Imports Telbetra.Construction.Text
Namespace Types

    ''' <summary>
    ''' Merkliste Baugruppenprofil
    ''' </summary>
    Public NotInheritable Class TKSbaugruppenprofil
        Implements ISimpleCloneable(Of TKSbaugruppenprofil)

        ''' <summary>
        ''' Plain flag with no side effects in this class; Clone carries it over together with the
        ''' profile data, so a copy reports the same state as its source.
        ''' </summary>
        Private m_bServiceAufgerufen As Boolean
        Public Property bServiceAufgerufen As Boolean
            Get
                Return m_bServiceAufgerufen
            End Get
            Set(ByVal Value As Boolean)
                m_bServiceAufgerufen = Value
            End Set
        End Property

        '--- E-Box Baugruppenprofil  ---
        '** KS_BAUGRUPPENPROFIL **
        Private m_eEinstand As Single     'Einstand
        ''' <summary>
        ''' Declared among the KS_BAUGRUPPENPROFIL fields; like every Int16 here it starts at 0, and
        ''' its property accepts any value, negatives included, with no range check.
        ''' </summary>
        Private m_iPtrHP As Int16
        Public Property eEinstand As Single
            Get
                Return m_eEinstand
            End Get
            Set(ByVal Value As Single)
                m_eEinstand = Value
            End Set
        End Property

        Public Property iPtrHP As Int16
            Get
                Return m_iPtrHP
            End Get
            Set(ByVal Value As Int16)
                m_iPtrHP = Value
            End Set
        End Property

        Private m_iPtrDG As Int16
        Public Property iPtrDG As Int16
            Get
                Return m_iPtrDG
            End Get
            Set(ByVal Value As Int16)
                m_iPtrDG = Value
            End Set
        End Property

        Private m_iFarbZuordnung As Int16
        Public Property iFarbZuordnung As Int16
            Get
                Return m_iFarbZuordnung
            End Get
            Set(ByVal Value As Int16)
                m_iFarbZuordnung = Value
            End Set
        End Property


        Private m_bGedreht As Boolean
        Public Property bGedreht As Boolean
            Get
                Return m_bGedreht
            End Get
            Set(ByVal Value As Boolean)
                m_bGedreht = Value
            End Set
        End Property

        Private m_bHatVerbinderKz As Boolean
        Public Property bHatVerbinderKz As Boolean
            Get
                Return m_bHatVerbinderKz
            End Get
            Set(ByVal Value As Boolean)
                m_bHatVerbinderKz = Value
            End Set
        End Property

        Private m_bVerbinderKzAuswerten As Boolean
        Public Property bVerbinderKzAuswerten As Boolean
            Get
                Return m_bVerbinderKzAuswerten
            End Get
            Set(ByVal Value As Boolean)
                m_bVerbinderKzAuswerten = Value
            End Set
        End Property

        Private m_bNehmeVglTab As Boolean
        Public Property bNehmeVglTab As Boolean
            Get
                Return m_bNehmeVglTab
            End Get
            Set(ByVal Value As Boolean)
                m_bNehmeVglTab = Value
            End Set
        End Property

        Private m_bDaemmzone As Boolean
        Public Property bDaemmzone As Boolean
            Get
                Return m_bDaemmzone
            End Get
            Set(ByVal Value As Boolean)
                m_bDaemmzone = Value
            End Set
        End Property

        Private m_iPtrDz As Int16
        Public Property iPtrDz As Int16
            Get
                Return m_iPtrDz
            End Get
            Set(ByVal Value As Int16)
                m_iPtrDz = Value
            End Set
        End Property

        '** KS_BG_PROFIL_FORMEL **
        'Formel
        '22   SHORT    iPtrFormel
        Private m_iPtrFormel As Int16
        ''' <summary>
        ''' Paired with iAnzFormel (layout slots 22 and 23); nothing in this class checks the two
        ''' against each other or against any table, so keeping them consistent is up to the caller.
        ''' </summary>
        Public Property iPtrFormel As Int16
            Get
                Return m_iPtrFormel
            End Get
            Set(ByVal Value As Int16)
                m_iPtrFormel = Value
            End Set
        End Property

        '23   SHORT    iAnzFormel
        Private m_iAnzFormel As Int16
        Public Property iAnzFormel As Int16
            Get
                Return m_iAnzFormel
            End Get
            Set(ByVal Value As Int16)
                m_iAnzFormel = Value
            End Set
        End Property

        Private m_iArtProfil As Int16
        Public Property iArtProfil As Int16
            Get
                Return m_iArtProfil
            End Get
            Set(ByVal Value As Int16)
                m_iArtProfil = Value
            End Set
        End Property

        ''' <summary>
        ''' Two elements, indices 0 and 1, allocated when the object is created; the field is never
        ''' reassigned afterwards because the setter copies into it, which is what lets Clone and
        ''' the constructor work on the live array.
        ''' </summary>
        Private m_iAnzVb(1) As Int16
        Public Property iAnzVb As Int16()
            Get
                ' Returns the backing array itself, not a copy, so a caller writing iAnzVb(1) = 3
                ' changes this instance directly.
                Return m_iAnzVb
            End Get
            Set(ByVal Value As Int16())
                If (Value Is Nothing) Then Throw New ArgumentNullException("value")
                ' Only the element count is compared, so an array of the wrong size throws instead
                ' of resizing the field; e.g. New Int16() {4, 7} passes and gives iAnzVb(0) = 4
                ' and iAnzVb(1) = 7, while a three-element array is rejected.
                If (m_iAnzVb.Length <> Value.Length) Then Throw New ArgumentOutOfRangeException("value")
                ' Copying into the existing array keeps the instance from sharing the caller's
                ' array, so later changes to Value do not affect this object.
                Array.Copy(Value, m_iAnzVb, Value.Length)
            End Set
        End Property

        Private m_iPtrVb(1) As Int16
        Public Property iPtrVb As Int16()
            Get
                Return m_iPtrVb
            End Get
            Set(ByVal Value As Int16())
                If (Value Is Nothing) Then Throw New ArgumentNullException("value")
                If (m_iPtrVb.Length <> Value.Length) Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(Value, m_iPtrVb, Value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Two flags under the same copy-in setter rules as iAnzVb.
        ''' </summary>
        Private m_bMasskette(1) As Boolean
        Public Property bMasskette As Boolean()
            Get
                Return m_bMasskette
            End Get
            Set(ByVal Value As Boolean())
                If (Value Is Nothing) Then Throw New ArgumentNullException("value")
                If (m_bMasskette.Length <> Value.Length) Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(Value, m_bMasskette, Value.Length)
            End Set
        End Property

        Private m_yMassBezug As Byte
        Public Property yMassBezug As Byte
            Get
                Return m_yMassBezug
            End Get
            Set(ByVal Value As Byte)
                m_yMassBezug = Value
            End Set
        End Property

        Private m_yLage As Byte
        Public Property yLage As Byte
            Get
                Return m_yLage
            End Get
            Set(ByVal Value As Byte)
                m_yLage = Value
            End Set
        End Property

        Private m_yLageBer As Byte
        Public Property yLageBer As Byte
            Get
                Return m_yLageBer
            End Get
            Set(ByVal Value As Byte)
                m_yLageBer = Value
            End Set
        End Property

        ''' <summary>
        ''' Starts as String.Empty and the setter refuses Nothing, so this field and the three
        ''' string fields after it never hold Nothing.
        ''' </summary>
        Private m_sKbez As String = String.Empty
        Public Property sKbez As String
            Get
                Return m_sKbez
            End Get
            Set(ByVal Value As String)
                If (Value Is Nothing) Then Throw New ArgumentNullException("value")
                m_sKbez = Value
            End Set
        End Property

        Private m_sProfvar As String = String.Empty
        Public Property sProfvar As String
            Get
                Return m_sProfvar
            End Get
            Set(ByVal Value As String)
                If (Value Is Nothing) Then Throw New ArgumentNullException("value")
                m_sProfvar = Value
            End Set
        End Property

        Private m_sProfArt As String = String.Empty
        Public Property sProfArt As String
            Get
                Return m_sProfArt
            End Get
            Set(ByVal Value As String)
                If (Value Is Nothing) Then Throw New ArgumentNullException("value")
                m_sProfArt = Value
            End Set
        End Property

        Private m_sDichtGll As String = String.Empty
        Public Property sDichtGll As String
            Get
                Return m_sDichtGll
            End Get
            Set(ByVal Value As String)
                If (Value Is Nothing) Then Throw New ArgumentNullException("value")
                m_sDichtGll = Value
            End Set
        End Property


        Public Function Clone() As TKSbaugruppenprofil Implements ISimpleCloneable(Of TKSbaugruppenprofil).Clone
            ' The new instance already owns its arrays from its field declarations, so the
            ' Array.Copy calls below fill them instead of sharing this object's arrays.
            Dim oClone As New TKSbaugruppenprofil()

            oClone.bServiceAufgerufen = Me.bServiceAufgerufen

            oClone.eEinstand = Me.eEinstand
            oClone.iPtrHP = Me.iPtrHP
            oClone.iPtrDG = Me.iPtrDG
            oClone.iFarbZuordnung = Me.iFarbZuordnung
            oClone.bGedreht = Me.bGedreht
            oClone.bHatVerbinderKz = Me.bHatVerbinderKz
            oClone.bVerbinderKzAuswerten = Me.bVerbinderKzAuswerten
            oClone.bNehmeVglTab = Me.bNehmeVglTab
            oClone.bDaemmzone = Me.bDaemmzone
            oClone.iPtrDz = Me.iPtrDz
            oClone.iPtrFormel = Me.iPtrFormel
            oClone.iAnzFormel = Me.iAnzFormel
            oClone.iArtProfil = Me.iArtProfil
            ' Copies element by element into the clone's arrays; both instances declare the same
            ' sizes, so the lengths always match.
            Array.Copy(Me.iAnzVb, oClone.iAnzVb, Me.iAnzVb.Length)
            Array.Copy(Me.iPtrVb, oClone.iPtrVb, Me.iPtrVb.Length)
            Array.Copy(Me.bMasskette, oClone.bMasskette, Me.bMasskette.Length)
            oClone.yMassBezug = Me.yMassBezug
            oClone.yLage = Me.yLage
            oClone.yLageBer = Me.yLageBer
            ' Strings are immutable, so sharing the reference is enough; the setter's null check
            ' passes because the source never holds Nothing.
            oClone.sKbez = Me.sKbez
            oClone.sProfvar = Me.sProfvar
            oClone.sProfArt = Me.sProfArt
            oClone.sDichtGll = Me.sDichtGll

            Return oClone

        End Function

        ''' <summary>
        ''' Field initializers run before this body, so the three arrays already exist and
        ''' Utility.Initialize receives the live backing arrays through the getters.
        ''' </summary>
        Public Sub New()
            Utility.Initialize(iAnzVb, 0)
            Utility.Initialize(iPtrVb, 0)
            Utility.Initialize(bMasskette, False)
        End Sub
    End Class


    ''' <summary>
    ''' Formula entry in the KS_BG_PROFIL_FORMEL layout: every array field is 3 by 2 (six elements),
    ''' and none of the array fields is ever reassigned after construction.
    ''' </summary>
    Public NotInheritable Class TKSbaugruppenprofilFormel
        Implements ISimpleCloneable(Of TKSbaugruppenprofilFormel)

        '1 EQPNAEM  eWert[3,2]               'Winkel[3,2]                (wird nicht verwendet!!)
        Private m_eWert(2, 1) As Single
        '2 BYTE     yFormel[3,2]             'Formel[3,2]                (wird nicht verwendet!!)
        Private m_yFormel(2, 1) As Byte
        '3 STRING   sVerbGP[17]
        Private m_sVerbGP As String = String.Empty
        '4 STRING   sVerbBP[3,2] (LEN 3)    'Verbinder Baugruppenprofil
        Private m_sVerbBP(2, 1) As String
        '5 STRING   sAnschnitt[3,2] (LEN 50)
        Private m_sAnschnitt(2, 1) As String
        '6 STRING   sAbschnitt[3,2] (LEN 50)
        Private m_sAbschnitt(2, 1) As String

        ''' <summary>
        ''' Array.Copy treats both 2-D arrays as flat, row-major sequences and only their total
        ''' Length is compared, so any six-element 2-D Single array is accepted; e.g. from a
        ''' Single(1, 2) the element (0, 2), flat index 2, lands in m_eWert(1, 0).
        ''' </summary>
        Public Property eWert As Single(,)
            Get
                Return m_eWert
            End Get
            Set(ByVal Value As Single(,))
                If (Value Is Nothing) Then Throw New ArgumentNullException("value")
                If (m_eWert.Length <> Value.Length) Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(Value, m_eWert, Value.Length)
            End Set
        End Property

        Public Property yFormel As Byte(,)
            Get
                Return m_yFormel
            End Get
            Set(ByVal Value As Byte(,))
                If (Value Is Nothing) Then Throw New ArgumentNullException("value")
                If (m_yFormel.Length <> Value.Length) Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(Value, m_yFormel, Value.Length)
            End Set
        End Property

        Public Property sVerbGP As String
            Get
                Return m_sVerbGP
            End Get
            Set(ByVal Value As String)
                If (Value Is Nothing) Then Throw New ArgumentNullException("value")
                m_sVerbGP = Value
            End Set
        End Property

        ''' <summary>
        ''' Getter returns the live 3 by 2 array; the setter accepts any six-element 2-D String
        ''' array and copies it in row-major order, including elements that are Nothing.
        ''' </summary>
        Public Property sVerbBp As String(,)
            Get
                Return m_sVerbBP
            End Get
            Set(ByVal Value As String(,))
                If (Value Is Nothing) Then Throw New ArgumentNullException("value")
                If (m_sVerbBP.Length <> Value.Length) Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(Value, m_sVerbBP, Value.Length)
            End Set
        End Property

        Public Property sAnschnitt As String(,)
            Get
                Return m_sAnschnitt
            End Get
            Set(ByVal Value As String(,))
                If (Value Is Nothing) Then Throw New ArgumentNullException("value")
                If (m_sAnschnitt.Length <> Value.Length) Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(Value, m_sAnschnitt, Value.Length)
            End Set
        End Property

        Public Property sAbschnitt As String(,)
            Get
                Return m_sAbschnitt
            End Get
            Set(ByVal Value As String(,))
                If (Value Is Nothing) Then Throw New ArgumentNullException("value")
                If (m_sAbschnitt.Length <> Value.Length) Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(Value, m_sAbschnitt, Value.Length)
            End Set
        End Property


        Public Function Clone() As TKSbaugruppenprofilFormel Implements ISimpleCloneable(Of TKSbaugruppenprofilFormel).Clone
            Dim oClone As New TKSbaugruppenprofilFormel()

            Array.Copy(Me.eWert, oClone.eWert, Me.eWert.Length)
            Array.Copy(Me.yFormel, oClone.yFormel, Me.yFormel.Length)
            ' The setter's null check is skipped here; the source field cannot hold Nothing
            ' because its String.Empty initializer and its setter keep it out.
            oClone.m_sVerbGP = Me.m_sVerbGP
            ' The string arrays go through Utility.Clone with the clone's own arrays as targets,
            ' while the numeric arrays above use Array.Copy.
            Utility.Clone(Me.sVerbBp, oClone.sVerbBp)
            Utility.Clone(Me.sAnschnitt, oClone.sAnschnitt)
            Utility.Clone(Me.sAbschnitt, oClone.sAbschnitt)


            Return oClone
        End Function


        ''' <summary>
        ''' Runs after the field initializers, so each of the five arrays exists when it is handed
        ''' to Utility.Initialize together with its start value.
        ''' </summary>
        Public Sub New()
            Utility.Initialize(eWert, 0)
            Utility.Initialize(yFormel, 0)
            ' A newly allocated String array holds Nothing in every element; the three string
            ' arrays are given String.Empty as their start value here.
            Utility.Initialize(sVerbBp, String.Empty)
            Utility.Initialize(sAnschnitt, String.Empty)
            Utility.Initialize(sAbschnitt, String.Empty)
        End Sub
    End Class
End Namespace
