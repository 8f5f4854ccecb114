' Two cloneable record classes hold a sealing profile, following the KS_DICHTUNGSPROFIL layout
' listed in the comments, and its formula entry. Numeric fields sit behind unchecked properties,
' and string properties refuse Nothing. The fixed-size arrays keep their backing array, and their
' setters copy elements in after null and length checks. The fixed-length identifiers use
' FixedString and FixedStringCollection, and Clone copies every value into a new instance, taking
' those objects through their own Clone. TKSdichtungsprofil has no constructor of its own, so its
' two print-text slots start as Nothing, while the TKSdichtungsprofilFormel constructor hands its
' arrays to Utility.Initialize.
Imports Telbetra.Construction.Text

Namespace Types

    ''' <summary>
    ''' Merkliste Dichtungsprofil
    ''' </summary>
    Public NotInheritable Class TKSdichtungsprofil
        Implements ISimpleCloneable(Of TKSdichtungsprofil)

        '  **** KS_DICHTUNGSPROFIL ****
        '0   STRING   sKennung[3]
        '1   EQPNAEM   eBreite
        '2   EQPNAEM   eBrI
        '3   EQPNAEM   eDicke
        'KS_PROFIL_DRUCK         eDruck
        '4   EQPNAEM   eOffsetEinstDicht
        '5   EQPNAEM   eKorrGlas
        '6   EQPNAEM   eTechAbw
        '7   EQPNAEM   eMechAbw
        '8   EQPNAEM   eKgLfm

        Private m_sKennung As New FixedString(3)        'Verbinder
        Private m_eBreite As Single                     'Profilbreite
        Private m_eBrI As Single                        'Breite innen
        Private m_eDicke As Single                      'Raumtiefe
        Private m_eOffsetEinstDicht As Single           'Offset der ZeichenEbene zur Einstellung des Dichtungszuschnitts
        Private m_eKorrGlas As Single                   'Korrekturwerte fürs Glas
        Private m_eTechAbw As Single                    'Technische Abweichung am Laenmeter
        Private m_eMechAbw As Single                    'Mechanische Abweichung am Laenmeter
        Private m_eKgLfm As Single                      'Kilogramm je Laufender Meter

        ''' <summary>
        ''' The Short fields below start at 0 and their properties store any value unchecked, so
        ''' none of these pointers or counts is validated in this class.
        ''' </summary>
        Private m_iOptiKalk As Short                    'Optimale Verschnittlänge in der Kalkulation
        Private m_iPtrGewKl As Short                    'Klar-Verhalten
        Private m_iPtrAusf As Short                     'Ausforumls für
        ''' <summary>
        ''' Pointer into the formula entries; as with the other Short fields, no bound is checked
        ''' when it is set or cloned.
        ''' </summary>
        Private m_iPtrFormel As Short                   'Pointer auf KS_DICHTUNGSPROFIL_FORMEL
        Private m_iTptr As Short                        '16  SHORT    iTptr
        Private m_iTanz As Short                        'Textanzahl
        Private m_iTypNr As Short                       'Abweichender --> TechnischTyp

        ''' <summary>
        ''' Byte flags take any value from 0 to 255 without checks.
        ''' </summary>
        Private m_yFarbKz As Byte                       'Farbkennung
        Private m_yVerw As Byte                         'Verwendung

        ''' <summary>
        ''' Every plain string field starts as String.Empty and its setter refuses Nothing, so these
        ''' six fields never hold Nothing.
        ''' </summary>
        Private m_sKbez As String = String.Empty
        Private m_sBez As String = String.Empty
        Private m_sOnline As String = String.Empty
        Private m_sSkizze As String = String.Empty
        Private m_sBestellkode As String = String.Empty
        Private m_sEankode As String = String.Empty
        ''' <summary>
        ''' Two print-text slots, indices 0 and 1; this class has no constructor of its own, so both
        ''' start as Nothing, and the setter checks only the array, not its elements, so Nothing can
        ''' also be copied in.
        ''' </summary>
        Private m_sDruckText(1) As String

        ''' <summary>
        ''' Measurement and weight properties store the Single as given, with no range or sign
        ''' check.
        ''' </summary>
        Public Property eBreite As Single
            Get
                Return m_eBreite
            End Get
            Set(ByVal Value As Single)
                m_eBreite = Value
            End Set
        End Property

        Public Property eBrI As Single
            Get
                Return m_eBrI
            End Get
            Set(ByVal Value As Single)
                m_eBrI = Value
            End Set
        End Property

        Public Property eDicke As Single
            Get
                Return m_eDicke
            End Get
            Set(ByVal Value As Single)
                m_eDicke = Value
            End Set
        End Property

        Public Property eOffsetEinstDicht As Single
            Get
                Return m_eOffsetEinstDicht
            End Get
            Set(ByVal Value As Single)
                m_eOffsetEinstDicht = Value
            End Set
        End Property

        Public Property eKorrGlas As Single
            Get
                Return m_eKorrGlas
            End Get
            Set(ByVal Value As Single)
                m_eKorrGlas = Value
            End Set
        End Property

        Public Property eTechAbw As Single
            Get
                Return m_eTechAbw
            End Get
            Set(ByVal Value As Single)
                m_eTechAbw = Value
            End Set
        End Property

        Public Property eMechAbw As Single
            Get
                Return m_eMechAbw
            End Get
            Set(ByVal Value As Single)
                m_eMechAbw = Value
            End Set
        End Property

        Public Property eKgLfm As Single
            Get
                Return m_eKgLfm
            End Get
            Set(ByVal Value As Single)
                m_eKgLfm = Value
            End Set
        End Property

        Public Property iOptiKalk As Short
            Get
                Return m_iOptiKalk
            End Get
            Set(ByVal Value As Short)
                m_iOptiKalk = Value
            End Set
        End Property

        Public Property iPtrGewKl As Short
            Get
                Return m_iPtrGewKl
            End Get
            Set(ByVal Value As Short)
                m_iPtrGewKl = Value
            End Set
        End Property

        Public Property iPtrAusf As Short
            Get
                Return m_iPtrAusf
            End Get
            Set(ByVal Value As Short)
                m_iPtrAusf = Value
            End Set
        End Property

        Public Property iPtrFormel As Short
            Get
                Return m_iPtrFormel
            End Get
            Set(ByVal Value As Short)
                m_iPtrFormel = Value
            End Set
        End Property

        ''' <summary>
        ''' iTptr and iTanz are stored separately and never checked against each other here.
        ''' </summary>
        Public Property iTptr As Short
            Get
                Return m_iTptr
            End Get
            Set(ByVal Value As Short)
                m_iTptr = Value
            End Set
        End Property

        Public Property iTanz As Short
            Get
                Return m_iTanz
            End Get
            Set(ByVal Value As Short)
                m_iTanz = Value
            End Set
        End Property

        Public Property iTypNr As Short
            Get
                Return m_iTypNr
            End Get
            Set(ByVal Value As Short)
                m_iTypNr = Value
            End Set
        End Property

        Public Property yFarbKz As Byte
            Get
                Return m_yFarbKz
            End Get
            Set(ByVal Value As Byte)
                m_yFarbKz = Value
            End Set
        End Property

        Public Property yVerw As Byte
            Get
                Return m_yVerw
            End Get
            Set(ByVal Value As Byte)
                m_yVerw = Value
            End Set
        End Property

        ''' <summary>
        ''' Unlike the plain string fields, the identifier is a FixedString created with length 3 at
        ''' declaration.
        ''' </summary>
        Public Property sKennung As FixedString
            Get
                Return m_sKennung
            End Get
            Set(ByVal value As FixedString)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                ' Instead of storing the caller's object, a new FixedString is built from the
                ' current field's length (3 from the declaration) and the given value, so every
                ' assignment passes that same length on.
                m_sKennung = New FixedString(m_sKennung.Length, value)
            End Set
        End Property

        Public Property sKbez As String
            Get
                Return m_sKbez
            End Get
            Set(ByVal Value As String)
                If (Value Is Nothing) Then Throw New ArgumentNullException("value")
                m_sKbez = Value
            End Set
        End Property

        Public Property sBez As String
            Get
                Return m_sBez
            End Get
            Set(ByVal Value As String)
                If (Value Is Nothing) Then Throw New ArgumentNullException("value")
                m_sBez = Value
            End Set
        End Property

        Public Property sOnline As String
            Get
                Return m_sOnline
            End Get
            Set(ByVal Value As String)
                If (Value Is Nothing) Then Throw New ArgumentNullException("value")
                m_sOnline = Value
            End Set
        End Property

        Public Property sSkizze As String
            Get
                Return m_sSkizze
            End Get
            Set(ByVal Value As String)
                If (Value Is Nothing) Then Throw New ArgumentNullException("value")
                m_sSkizze = Value
            End Set
        End Property


        Public Property sBestellkode As String
            Get
                Return m_sBestellkode
            End Get
            Set(ByVal Value As String)
                If (Value Is Nothing) Then Throw New ArgumentNullException("value")
                m_sBestellkode = Value
            End Set
        End Property

        Public Property sEankode As String
            Get
                Return m_sEankode
            End Get
            Set(ByVal Value As String)
                If (Value Is Nothing) Then Throw New ArgumentNullException("value")
                m_sEankode = Value
            End Set
        End Property

        ''' <summary>
        ''' Getter returns the backing array itself; setter requires exactly two elements and copies
        ''' them in, e.g. New String() {"A", "B"} gives sDruckText(0) = "A" and sDruckText(1) = "B".
        ''' </summary>
        Public Property sDruckText As String()
            Get
                Return m_sDruckText
            End Get
            Set(ByVal Value As String())
                If (Value Is Nothing) Then Throw New ArgumentNullException("value")
                If (m_sDruckText.Length <> Value.Length) Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(Value, m_sDruckText, Value.Length)
            End Set
        End Property

        Public Function Clone() As TKSdichtungsprofil Implements ISimpleCloneable(Of TKSdichtungsprofil).Clone
            ' With no explicit constructor, the new instance starts with default values and its
            ' own two-element print-text array.
            Dim oClone As New TKSdichtungsprofil
            oClone.eBreite = Me.eBreite
            oClone.eBrI = Me.eBrI
            oClone.eDicke = Me.eDicke
            oClone.eOffsetEinstDicht = Me.eOffsetEinstDicht
            oClone.eKorrGlas = Me.eKorrGlas
            oClone.eTechAbw = Me.eTechAbw
            oClone.eMechAbw = Me.eMechAbw
            oClone.eKgLfm = Me.eKgLfm
            oClone.iOptiKalk = Me.iOptiKalk
            oClone.iPtrGewKl = Me.iPtrGewKl
            oClone.iPtrAusf = Me.iPtrAusf
            oClone.iPtrFormel = Me.iPtrFormel
            oClone.iTptr = Me.iTptr
            oClone.iTanz = Me.iTanz
            oClone.iTypNr = Me.iTypNr
            oClone.yFarbKz = Me.yFarbKz
            oClone.yVerw = Me.yVerw
            ' The identifier is cloned and then passed through the setter, which wraps it in
            ' another new FixedString of the clone's length.
            oClone.sKennung = Me.sKennung.Clone
            oClone.sKbez = Me.sKbez
            oClone.sBez = Me.sBez
            oClone.sOnline = Me.sOnline
            oClone.sSkizze = Me.sSkizze
            oClone.sBestellkode = Me.sBestellkode
            oClone.sEankode = Me.sEankode
            ' The print texts go through Utility.Clone into the clone's own array rather than
            ' through the sDruckText setter, so the clone keeps its own array and does not share
            ' this instance's.
            Utility.Clone(Me.sDruckText, oClone.sDruckText)
            Return oClone
        End Function

    End Class

    ''' <summary>
    ''' Formula entry of a sealing profile; the two arrays hold three elements each and are only
    ''' ever filled by copying, never replaced.
    ''' </summary>
    Public NotInheritable Class TKSdichtungsprofilFormel
        Implements ISimpleCloneable(Of TKSdichtungsprofilFormel)

        ''' <summary>
        ''' Three elements, indices 0 to 2, matched in length by bAktiv.
        ''' </summary>
        Private m_eDiff(2) As Single        'DimKorr + minWert (Nebenwert)
        Private m_iEckePtr As Short
        '   **** KS_DICHTUNGSPROFIL_FORMEL ****
        Private m_iPtrFormel As Short       'Pointer auf KS_PROFIL_FORMEL
        Private m_bAktiv(2) As Boolean
        Private m_bUmlaufend As Boolean

        ''' <summary>
        ''' yFormelNr and yFormelNrVgl are separate Bytes that Clone copies independently; nothing
        ''' here keeps them equal or different.
        ''' </summary>
        Private m_yFormelNr As Byte
        ''' <summary>
        ''' Created here with the arguments 2 and 4; unlike the arrays, this collection can be
        ''' replaced wholesale through the sVerb setter.
        ''' </summary>
        Private m_sVerb As New FixedStringCollection(2, 4)

        Private m_yFormelNrVgl As Byte      'Formel zum Vergleichen ( siehe auch Formel in Dichtungsprofil )

        ''' <summary>
        ''' Needs exactly three values; e.g. New Single() {0.5F, 1.0F, 2.0F} is copied so that
        ''' eDiff(2) = 2.0 while the field keeps its own array.
        ''' </summary>
        Public Property eDiff As Single()
            Get
                Return m_eDiff
            End Get
            Set(ByVal Value As Single())
                If (Value Is Nothing) Then Throw New ArgumentNullException("value")
                If (m_eDiff.Length <> Value.Length) Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(Value, m_eDiff, Value.Length)
            End Set
        End Property

        Public Property iEckePtr As Short
            Get
                Return m_iEckePtr
            End Get
            Set(ByVal Value As Short)
                m_iEckePtr = Value
            End Set
        End Property

        Public Property iPtrFormel As Short
            Get
                Return m_iPtrFormel
            End Get
            Set(ByVal Value As Short)
                m_iPtrFormel = Value
            End Set
        End Property

        ''' <summary>
        ''' Three flags under the same copy-in setter rules as eDiff: Nothing throws
        ''' ArgumentNullException, and any other length throws ArgumentOutOfRangeException.
        ''' </summary>
        Public Property bAktiv As Boolean()
            Get
                Return m_bAktiv
            End Get
            Set(ByVal Value As Boolean())
                If (Value Is Nothing) Then Throw New ArgumentNullException("value")
                If (m_bAktiv.Length <> Value.Length) Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(Value, m_bAktiv, Value.Length)
            End Set
        End Property

        Public Property bUmlaufend As Boolean
            Get
                Return m_bUmlaufend
            End Get
            Set(ByVal Value As Boolean)
                m_bUmlaufend = Value
            End Set
        End Property

        Public Property yFormelNr As Byte
            Get
                Return m_yFormelNr
            End Get
            Set(ByVal Value As Byte)
                m_yFormelNr = Value
            End Set
        End Property

        ''' <summary>
        ''' The setter stores the caller's collection object itself, so after assignment both the
        ''' caller and this record refer to the same collection; sKennung differs, because it wraps
        ''' its value in a new FixedString.
        ''' </summary>
        Public Property sVerb As FixedStringCollection
            Get
                Return m_sVerb
            End Get
            Set(ByVal Value As FixedStringCollection)
                If (Value Is Nothing) Then Throw New ArgumentNullException("value")
                m_sVerb = Value
            End Set
        End Property

        Public Property yFormelNrVgl As Byte
            Get
                Return m_yFormelNrVgl
            End Get
            Set(ByVal Value As Byte)
                m_yFormelNrVgl = Value
            End Set
        End Property

        Public Function Clone() As TKSdichtungsprofilFormel Implements ISimpleCloneable(Of TKSdichtungsprofilFormel).Clone
            Dim oClone As New TKSdichtungsprofilFormel()

            ' Fills the clone's own arrays; both are three elements long, so the lengths always
            ' match.
            Array.Copy(Me.eDiff, oClone.eDiff, Me.eDiff.Length)
            oClone.iEckePtr = Me.iEckePtr
            oClone.iPtrFormel = Me.iPtrFormel

            Array.Copy(Me.bAktiv, oClone.bAktiv, Me.bAktiv.Length)
            oClone.bUmlaufend = Me.bUmlaufend

            oClone.yFormelNr = Me.yFormelNr
            ' Takes the result of the collection's own Clone rather than the reference, because
            ' the setter would otherwise store this instance's collection in the copy.
            oClone.sVerb = Me.sVerb.Clone
            oClone.yFormelNrVgl = Me.yFormelNrVgl
            Return oClone
        End Function

        ''' <summary>
        ''' The field initializers have already allocated eDiff and bAktiv, so Utility.Initialize
        ''' receives the live arrays; m_sVerb is created by its own initializer and is not passed
        ''' here.
        ''' </summary>
        Public Sub New()
            Utility.Initialize(eDiff, 0)
            Utility.Initialize(bAktiv, False)
        End Sub
    End Class
End Namespace
