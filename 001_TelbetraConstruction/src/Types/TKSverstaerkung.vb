' Holds a wide record of nine Single values, seven Int16 values and one Int32, three bytes, a
' three-character fixed string and six strings, each behind a read/write property, plus a
' memberwise Clone. Numeric setters store any value of their type without checks. The string and
' fixed-string setters throw ArgumentNullException on Nothing, and every string field starts
' initialized, so no property ever returns Nothing. Nothing here depends on the order in which
' properties are set.
Imports Telbetra.Construction.Text

Namespace Types

  Public NotInheritable Class TKSverstaerkung
    Implements ISimpleCloneable(Of TKSverstaerkung)

#Region "Member"

    ''' <summary>
    ''' Single fields keep about seven significant decimal digits and start at 0; values coming from
    ''' wider numeric types may be rounded when stored.
    ''' </summary>
    Private m_eBreite As Single
    Private m_eBrI As Single
    Private m_eDicke As Single
    Private m_eTechAbw As Single
    Private m_eMechAbw As Single
    Private m_eKgLfm As Single
    Private m_eAbrundWert As Single
    Private m_eIx As Single
    Private m_eIy As Single
    ''' <summary>
    ''' Int16 fields take -32768 to 32767 and start at 0.
    ''' </summary>
    Private m_iOptiKalk As Int16
    ''' <summary>
    ''' The only Int32 among the integer fields, so unlike its Int16 neighbours it can hold values
    ''' above 32767.
    ''' </summary>
    Private m_lRptr As Int32
    Private m_iRanz As Int16
    Private m_iPtrFormel As Int16
    Private m_iPtrAusf As Int16
    Private m_iTptr As Int16
    Private m_iTanz As Int16
    Private m_iTypNr As Int16
    ''' <summary>
    ''' Byte fields are unsigned, 0 to 255.
    ''' </summary>
    Private m_yZugriff As Byte
    Private m_yFarbKz As Byte
    Private m_yVerw As Byte
    ''' <summary>
    ''' Created with length 3; the sKennung setter carries this length to every new value.
    ''' </summary>
    Private m_sKennung As New FixedString(3)
    ''' <summary>
    ''' String.Empty initializers make the string getters non-null from construction onward, and the
    ''' setters keep it that way.
    ''' </summary>
    Private m_sKbez As String = String.Empty
    Private m_sBez As String = String.Empty
    Private m_sOnline As String = String.Empty
    Private m_sSkizze As String = String.Empty
    Private m_sBestellkode As String = String.Empty
    Private m_sEankode As String = String.Empty

#End Region

#Region "Properties"

    Property eBreite As Single
      Get
        Return m_eBreite
      End Get
      Set(value As Single)
        m_eBreite = value
      End Set
    End Property

    Property eBrI As Single
      Get
        Return m_eBrI
      End Get
      Set(value As Single)
        m_eBrI = value
      End Set
    End Property

    Property eDicke As Single
      Get
        Return m_eDicke
      End Get
      Set(value As Single)
        m_eDicke = value
      End Set
    End Property

    Property eTechAbw As Single
      Get
        Return m_eTechAbw
      End Get
      Set(value As Single)
        m_eTechAbw = value
      End Set
    End Property

    Property eMechAbw As Single
      Get
        Return m_eMechAbw
      End Get
      Set(value As Single)
        m_eMechAbw = value
      End Set
    End Property

    Property eKgLfm As Single
      Get
        Return m_eKgLfm
      End Get
      Set(value As Single)
        m_eKgLfm = value
      End Set
    End Property

    Property eAbrundWert As Single
      Get
        Return m_eAbrundWert
      End Get
      Set(value As Single)
        m_eAbrundWert = value
      End Set
    End Property

    Property eIx As Single
      Get
        Return m_eIx
      End Get
      Set(value As Single)
        m_eIx = value
      End Set
    End Property

    Property eIy As Single
      Get
        Return m_eIy
      End Get
      Set(value As Single)
        m_eIy = value
      End Set
    End Property

    Property iOptiKalk As Int16
      Get
        Return m_iOptiKalk
      End Get
      Set(value As Int16)
        m_iOptiKalk = value
      End Set
    End Property

    Property lRptr As Int32
      Get
        Return m_lRptr
      End Get
      Set(value As Int32)
        m_lRptr = value
      End Set
    End Property

    Property iRanz As Int16
      Get
        Return m_iRanz
      End Get
      Set(value As Int16)
        m_iRanz = value
      End Set
    End Property

    Property iPtrFormel As Int16
      Get
        Return m_iPtrFormel
      End Get
      Set(value As Int16)
        m_iPtrFormel = value
      End Set
    End Property

    Property iPtrAusf As Int16
      Get
        Return m_iPtrAusf
      End Get
      Set(value As Int16)
        m_iPtrAusf = value
      End Set
    End Property

    Property iTptr As Int16
      Get
        Return m_iTptr
      End Get
      Set(value As Int16)
        m_iTptr = value
      End Set
    End Property

    Property iTanz As Int16
      Get
        Return m_iTanz
      End Get
      Set(value As Int16)
        m_iTanz = value
      End Set
    End Property

    Property iTypNr As Int16
      Get
        Return m_iTypNr
      End Get
      Set(value As Int16)
        m_iTypNr = value
      End Set
    End Property

    Property yZugriff As Byte
      Get
        Return m_yZugriff
      End Get
      Set(value As Byte)
        m_yZugriff = value
      End Set
    End Property

    Property yFarbKz As Byte
      Get
        Return m_yFarbKz
      End Get
      Set(value As Byte)
        m_yFarbKz = value
      End Set
    End Property

    Property yVerw As Byte
      Get
        Return m_yVerw
      End Get
      Set(value As Byte)
        m_yVerw = value
      End Set
    End Property

    Property sKennung As FixedString
      Get
        Return m_sKennung
      End Get
      Set(value As FixedString)
        If value Is Nothing Then Throw New ArgumentNullException("value")
        ' Builds a new FixedString of the existing length 3 from the argument, so the field never
        ' refers to the caller's instance and its length never changes.
        m_sKennung = New FixedString(m_sKennung.Length, value)
      End Set
    End Property

    Property sKbez As String
      Get
        Return m_sKbez
      End Get
      Set(value As String)
        ' Same null guard as on every string setter in this class; an empty string is allowed.
        If value Is Nothing Then Throw New ArgumentNullException("value")
        m_sKbez = value
      End Set
    End Property

    Property sBez As String
      Get
        Return m_sBez
      End Get
      Set(value As String)
        If value Is Nothing Then Throw New ArgumentNullException("value")
        m_sBez = value
      End Set
    End Property

    Property sOnline As String
      Get
        Return m_sOnline
      End Get
      Set(value As String)
        If value Is Nothing Then Throw New ArgumentNullException("value")
        m_sOnline = value
      End Set
    End Property

    Property sSkizze As String
      Get
        Return m_sSkizze
      End Get
      Set(value As String)
        If value Is Nothing Then Throw New ArgumentNullException("value")
        m_sSkizze = value
      End Set
    End Property

    Property sBestellkode As String
      Get
        Return m_sBestellkode
      End Get
      Set(value As String)
        If value Is Nothing Then Throw New ArgumentNullException("value")
        m_sBestellkode = value
      End Set
    End Property

    Property sEankode As String
      Get
        Return m_sEankode
      End Get
      Set(value As String)
        If value Is Nothing Then Throw New ArgumentNullException("value")
        m_sEankode = value
      End Set
    End Property

#End Region

#Region "ISimpleCloneable"

    ''' <summary>
    ''' Assigns through the setters in listed order on a new instance. Value-type fields are copied
    ''' by value, and strings are shared, which leaves each instance's text unaffected by the other
    ''' because .NET strings are immutable. sKennung is cloned and then rewrapped by its setter at
    ''' length 3, so the copy owns its own FixedString.
    ''' </summary>
    Public Function Clone() As TKSverstaerkung Implements ISimpleCloneable(Of TKSverstaerkung).Clone
      Return New TKSverstaerkung With
      {
        .eBreite = eBreite,
        .eBrI = eBrI,
        .eDicke = eDicke,
        .eTechAbw = eTechAbw,
        .eMechAbw = eMechAbw,
        .eKgLfm = eKgLfm,
        .eAbrundWert = eAbrundWert,
        .eIx = eIx,
        .eIy = eIy,
        .iOptiKalk = iOptiKalk,
        .lRptr = lRptr,
        .iRanz = iRanz,
        .iPtrFormel = iPtrFormel,
        .iPtrAusf = iPtrAusf,
        .iTptr = iTptr,
        .iTanz = iTanz,
        .iTypNr = iTypNr,
        .yZugriff = yZugriff,
        .yFarbKz = yFarbKz,
        .yVerw = yVerw,
        .sKennung = sKennung.Clone,
        .sKbez = sKbez,
        .sBez = sBez,
        .sOnline = sOnline,
        .sSkizze = sSkizze,
        .sBestellkode = sBestellkode,
        .sEankode = sEankode
      }
    End Function

#End Region

  End Class

End Namespace
