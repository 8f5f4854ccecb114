' Holds one execution record as Int16 values, strings and fixed-size arrays, with a setter check
' on every property that has a backing field and a field-by-field Clone. The scalar string fields
' start as String.Empty and their setters reject Nothing, so those properties never return
' Nothing. Each array is allocated once at its declared size. Array setters copy the incoming
' elements into that existing array instead of replacing it, and array getters return that same
' array, so a caller who writes into a returned array changes the object itself. Clone builds a
' fresh instance through the constructor and then copies every value across.
Imports Telbetra.Framework.Interop
Imports Telbetra.Framework.Helpers


Namespace Types
''' <summary>
''' Sealed, and implements ISimpleCloneable of its own type, so Clone returns a TKSausfuehrungGrd
''' rather than a general object that callers would have to cast.
''' </summary>
Public NotInheritable Class TKSausfuehrungGrd
    Implements ISimpleCloneable(Of TKSausfuehrungGrd)


#Region "Declarations"

#Region "GrdA"

#Region "Mutiple-Fields"

#Region "Farben"

#Region "RGB"
    ''' <summary>
    ''' Upper bounds (2, 3) allocate a 3 by 4 array of 12 Int16 elements, and 12 is the total length
    ''' that the iRGB setter checks against.
    ''' </summary>
    Private m_iRGB(2, 3) As Int16
    ''' <summary>
    ''' Upper bound 2 allocates three flags, so the bRGBda setter accepts only arrays of exactly
    ''' three Booleans.
    ''' </summary>
    Private m_bRGBda(2) As Boolean
#End Region

#End Region

#Region "Profilgruppe"
    ''' <summary>
    ''' A VB upper bound of 1 allocates two elements, and every one-dimensional String array in this
    ''' class has that size, so their setters accept only two-element arrays.
    ''' </summary>
    Private m_sPrGrpPrfAusfvar(1) As String
#End Region

#Region "DruckText"
    ''' <summary>
    ''' In this combined declaration each name gets its own two-element String array, and the
    ''' elements are Nothing when allocated; the constructor passes each array to Utility.Initialize
    ''' with String.Empty.
    ''' </summary>
    Private m_sDruckTextAussen(1), m_sDruckTextVarAussen(1), m_sDruckTextInnen(1), m_sDruckTextVarInnen(1) As String
#End Region

#Region "Sonstiges"
    Private m_sBeschichter(1), m_sAusfVar(1), m_sAusfPal(1) As String
#End Region

#End Region

#Region "Ausfuehrung"
    ''' <summary>
    ''' Starting each scalar string at String.Empty rather than Nothing, together with the
    ''' null-rejecting setters, keeps these fields non-Nothing for the whole life of the object.
    ''' </summary>
    Private m_sAusfGrp As String = String.Empty
    Private m_sAusfGrpBez As String = String.Empty
    Private m_sTrennKz As String = String.Empty
#End Region

#Region "Profilgruppe"
    Private m_sPrGrp As String = String.Empty
    Private m_sPrGrpBez As String = String.Empty
    Private m_sPrGrpPrf As String = String.Empty
    Private m_sPrGrpPrfBez As String = String.Empty
    Private m_sPrGrpPrfOberfl As String = String.Empty

#End Region

#Region "Farbe"

#Region "Aussen"
    Private m_sAusfAussen As String = String.Empty
    Private m_sAusfAussenAttr As String = String.Empty

#End Region

#Region "Innen"
    Private m_sAusfInnen As String = String.Empty
    Private m_sAusfInnenAttr As String = String.Empty

#End Region

#Region "GrdKoerper"
    Private m_sGrdKoerper As String = String.Empty
    Private m_sGrdKoerperAttr As String = String.Empty
    Private m_sGrdKoerperRalton As String = String.Empty

#End Region

#End Region

#End Region

#End Region

#Region "Properties"

#Region "GrdA"

#Region "Single-Fields"

#Region "Ausfuehrung"
    ''' <summary>
    ''' Auto-implemented Int16 properties have no validation and start at 0, so any Int16 value,
    ''' including negatives, is accepted.
    ''' </summary>
    Public Property iAusfNr As Int16

    ''' <summary>
    ''' Gruppen-Ausf.-Nr
    ''' </summary>
    Public Property iAusfNrG As Int16


    Public Property iBeschichtArt As Int16

    Public Property sAusfGrp() As String
        Get
            Return m_sAusfGrp
        End Get
        Set(ByVal Value As String)
            ' Only Nothing is rejected here and an empty string is accepted; because the field can
            ' never become Nothing, Clone can copy it back through this setter without the setter
            ' throwing.
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            m_sAusfGrp = Value
        End Set
    End Property

    Public Property sAusfGrpBez() As String
        Get
            Return m_sAusfGrpBez
        End Get
        Set(ByVal Value As String)
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            m_sAusfGrpBez = Value
        End Set
    End Property

    Public Property sTrennKz() As String
        Get
            Return m_sTrennKz
        End Get
        Set(ByVal Value As String)
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            m_sTrennKz = Value
        End Set
    End Property
#End Region

#Region "Farben"

    Public Property iTechKenn As Int16

#Region "RGB"
    Public Property iRGB() As Int16(,)
        Get
            ' Returns the live backing array and not a copy, so a caller writing iRGB(0, 1) = 5
            ' changes this object directly.
            Return m_iRGB
        End Get
        Set(ByVal Value As Int16(,))
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            ' Only the total element count is compared, not each dimension: any two-dimensional
            ' Int16 array with 12 elements passes, and Array.Copy then copies it element by
            ' element in row-major order, while a 3 by 3 array (9 elements) throws
            ' ArgumentOutOfRangeException.
            If m_iRGB.Length <> Value.Length Then Throw New ArgumentOutOfRangeException("value")
            ' Copying into the existing array, rather than storing Value itself, means the
            ' caller's array and this object stay independent after the assignment.
            Array.Copy(Value, m_iRGB, Value.Length)
        End Set
    End Property

    Public Property bRGBda() As Boolean()
        Get
            Return m_bRGBda
        End Get
        Set(ByVal Value() As Boolean)
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            ' A Boolean array must have exactly three elements; for example, passing {True, False}
            ' throws before anything is copied, so the stored flags stay unchanged.
            If m_bRGBda.Length <> Value.Length Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(Value, m_bRGBda, Value.Length)
        End Set
    End Property
#End Region

#End Region

#Region "Profilgruppe"
    Public Property sPrGrp() As String
        Get
            Return m_sPrGrp
        End Get
        Set(ByVal Value As String)
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            m_sPrGrp = Value
        End Set
    End Property

    Public Property sPrGrpBez() As String
        Get
            Return m_sPrGrpBez
        End Get
        Set(ByVal Value As String)
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            m_sPrGrpBez = Value
        End Set
    End Property

    Public Property sPrGrpPrf() As String
        Get
            Return m_sPrGrpPrf
        End Get
        Set(ByVal Value As String)
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            m_sPrGrpPrf = Value
        End Set
    End Property

    Public Property sPrGrpPrfBez() As String
        Get
            Return m_sPrGrpPrfBez
        End Get
        Set(ByVal Value As String)
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            m_sPrGrpPrfBez = Value
        End Set
    End Property

    Public Property sPrGrpPrfOberfl As String
        Get
            Return m_sPrGrpPrfOberfl
        End Get
        Set(ByVal Value As String)
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            m_sPrGrpPrfOberfl = Value
        End Set
    End Property

    Public Property sPrGrpPrfAusfvar() As String()
        Get
            Return m_sPrGrpPrfAusfvar
        End Get
        Set(ByVal Value() As String)
            ' Only the array reference is checked for Nothing, not its elements, so a two-element
            ' array that contains Nothing is copied in as it is.
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            If m_sPrGrpPrfAusfvar.Length <> Value.Length Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(Value, m_sPrGrpPrfAusfvar, Value.Length)
        End Set
    End Property

#End Region

#Region "Farbe"

#Region "Aussen"
    Public Property sAusfAussen() As String
        Get
            Return m_sAusfAussen
        End Get
        Set(ByVal Value As String)
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            m_sAusfAussen = Value
        End Set
    End Property

    ''' <summary>
    ''' The print-text arrays for the outside and the inside follow the same copy-in rule: two
    ''' elements are required, and the backing array instance never changes.
    ''' </summary>
    Public Property sDruckTextAussen() As String()
        Get
            Return m_sDruckTextAussen
        End Get
        Set(ByVal Value() As String)
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            If m_sDruckTextAussen.Length <> Value.Length Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(Value, m_sDruckTextAussen, Value.Length)
        End Set
    End Property

    Public Property sDruckTextVarAussen() As String()
        Get
            Return m_sDruckTextVarAussen
        End Get
        Set(ByVal Value() As String)
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            If m_sDruckTextVarAussen.Length <> Value.Length Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(Value, m_sDruckTextVarAussen, Value.Length)
        End Set
    End Property

    Public Property sAusfAussenAttr() As String
        Get
            Return m_sAusfAussenAttr
        End Get
        Set(ByVal Value As String)
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            m_sAusfAussenAttr = Value
        End Set
    End Property

#End Region

#Region "Innen"
    Public Property sAusfInnen() As String
        Get
            Return m_sAusfInnen
        End Get
        Set(ByVal Value As String)
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            m_sAusfInnen = Value
        End Set
    End Property

    Public Property sDruckTextInnen() As String()
        Get
            Return m_sDruckTextInnen
        End Get
        Set(ByVal Value() As String)
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            If m_sDruckTextInnen.Length <> Value.Length Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(Value, m_sDruckTextInnen, Value.Length)
        End Set
    End Property

    Public Property sDruckTextVarInnen() As String()
        Get
            Return m_sDruckTextVarInnen
        End Get
        Set(ByVal Value() As String)
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            If m_sDruckTextVarInnen.Length <> Value.Length Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(Value, m_sDruckTextVarInnen, Value.Length)
        End Set
    End Property

    Public Property sAusfInnenAttr() As String
        Get
            Return m_sAusfInnenAttr
        End Get
        Set(ByVal Value As String)
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            m_sAusfInnenAttr = Value
        End Set
    End Property

#End Region

#Region "GrdKoerper"
    Public Property sGrdKoerper() As String
        Get
            Return m_sGrdKoerper
        End Get
        Set(ByVal Value As String)
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            m_sGrdKoerper = Value
        End Set
    End Property

    Public Property sGrdKoerperAttr() As String
        Get
            Return m_sGrdKoerperAttr
        End Get
        Set(ByVal Value As String)
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            m_sGrdKoerperAttr = Value
        End Set
    End Property

    Public Property sGrdKoerperRalton() As String
        Get
            Return m_sGrdKoerperRalton
        End Get
        Set(ByVal Value As String)
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            m_sGrdKoerperRalton = Value
        End Set
    End Property

#End Region

#End Region

#End Region

#Region "Mutiple-Fields"

    ''' <summary>
    ''' The three arrays in this group (sBeschichter, sAusfVar, sAusfPal) also take exactly two
    ''' elements each and copy them into the arrays allocated at declaration.
    ''' </summary>
    Public Property sBeschichter() As String()
        Get
            Return m_sBeschichter
        End Get
        Set(ByVal Value() As String)
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            If m_sBeschichter.Length <> Value.Length Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(Value, m_sBeschichter, Value.Length)
        End Set
    End Property

    Public Property sAusfVar() As String()
        Get
            Return m_sAusfVar
        End Get
        Set(ByVal Value() As String)
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            If m_sAusfVar.Length <> Value.Length Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(Value, m_sAusfVar, Value.Length)
        End Set
    End Property

    Public Property sAusfPal() As String()
        Get
            Return m_sAusfPal
        End Get
        Set(ByVal Value() As String)
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            If m_sAusfPal.Length <> Value.Length Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(Value, m_sAusfPal, Value.Length)
        End Set
    End Property

#End Region

#End Region

#End Region

#Region "Constructor"

    ''' <summary>
    ''' Passes every array to Utility.Initialize with a fill value of the matching element type.
    ''' Some calls go through a property getter and some through the field directly, but both reach
    ''' the same array because each getter returns its backing field.
    ''' </summary>
    Public Sub New()
        Utility.Initialize(Of Int16)(iRGB, 0)
        Utility.Initialize(Of Boolean)(bRGBda, False)
        Utility.Initialize(Of String)(sPrGrpPrfAusfvar, String.Empty)
        Utility.Initialize(Of String)(sDruckTextAussen, String.Empty)
        Utility.Initialize(Of String)(sDruckTextVarAussen, String.Empty)
        Utility.Initialize(Of String)(sDruckTextInnen, String.Empty)
        Utility.Initialize(Of String)(sDruckTextVarInnen, String.Empty)
        Utility.Initialize(Of String)(sBeschichter, String.Empty)
        Utility.Initialize(Of String)(m_sAusfVar, String.Empty)
        Utility.Initialize(Of String)(m_sAusfPal, String.Empty)
    End Sub
#End Region

#Region "Methods"

    Public Function Clone() As TKSausfuehrungGrd Implements ISimpleCloneable(Of TKSausfuehrungGrd).Clone
        ' Creating the copy with New runs the constructor, so the clone already owns its own
        ' arrays at the right sizes before any value is copied into them.
        Dim clonedInstance = New TKSausfuehrungGrd

#Region "GrdA"
#Region "Single-Properties"
#Region "Ausfuehrung"
        ' Int16 values are copied by value; the strings further down are assigned by reference,
        ' which is enough because .NET strings are immutable.
        clonedInstance.iAusfNr = iAusfNr
        clonedInstance.iAusfNrG = iAusfNrG
        clonedInstance.iBeschichtArt = iBeschichtArt
#End Region
#Region "Farben"
        clonedInstance.iTechKenn = iTechKenn
#Region "RGB"
        ' Array.Copy writes into the clone's own arrays, so later changes to RGB data on either
        ' object do not reach the other; the lengths always match because both objects allocate
        ' from the same declarations.
        Array.Copy(iRGB, clonedInstance.iRGB, iRGB.Length)
        Array.Copy(bRGBda, clonedInstance.bRGBda, bRGBda.Length)
#End Region
#End Region
#Region "Ausfuehrung"
        ' These assignments go through the clone's setters, which cannot throw here because the
        ' source fields are never Nothing.
        clonedInstance.sAusfGrp = sAusfGrp
        clonedInstance.sAusfGrpBez = sAusfGrpBez
        clonedInstance.sTrennKz = sTrennKz
#End Region
#Region "Profilgruppe"
        clonedInstance.sPrGrp = sPrGrp
        clonedInstance.sPrGrpBez = sPrGrpBez
        clonedInstance.sPrGrpPrf = sPrGrpPrf
        clonedInstance.sPrGrpPrfBez = sPrGrpPrfBez
        clonedInstance.sPrGrpPrfOberfl = sPrGrpPrfOberfl
        ' Utility.Clone takes the source array first and the clone's target array second; the
        ' field is passed here instead of the property, which returns that same array.
        Utility.Clone(m_sPrGrpPrfAusfvar, clonedInstance.sPrGrpPrfAusfvar)
#End Region
#Region "Farbe"
#Region "Aussen"
        clonedInstance.sAusfAussen = sAusfAussen
        ' The outside and inside print-text arrays use the same source-then-target Utility.Clone
        ' call as the profile-group array above.
        Utility.Clone(sDruckTextAussen, clonedInstance.sDruckTextAussen)
        Utility.Clone(sDruckTextVarAussen, clonedInstance.sDruckTextVarAussen)
        clonedInstance.sAusfAussenAttr = sAusfAussenAttr
#End Region
#Region "Innen"
        clonedInstance.sAusfInnen = sAusfInnen
        Utility.Clone(sDruckTextInnen, clonedInstance.sDruckTextInnen)
        Utility.Clone(sDruckTextVarInnen, clonedInstance.sDruckTextVarInnen)
        clonedInstance.sAusfInnenAttr = sAusfInnenAttr
#End Region
#Region "GrdKoerper"
        clonedInstance.sGrdKoerper = sGrdKoerper
        clonedInstance.sGrdKoerperAttr = sGrdKoerperAttr
        clonedInstance.sGrdKoerperRalton = sGrdKoerperRalton
#End Region
#End Region
#End Region
#Region "Mutiple-Properties"
        ' The three multi-field arrays are copied last, in the same way, which completes every
        ' field declared in the class.
        Utility.Clone(sBeschichter, clonedInstance.sBeschichter)
        Utility.Clone(sAusfVar, clonedInstance.sAusfVar)
        Utility.Clone(sAusfPal, clonedInstance.sAusfPal)
#End Region
#End Region

        ' The returned object holds the same scalar and string values as this one, and its RGB
        ' value and flag arrays are separate instances.
        Return clonedInstance
    End Function

#End Region

End Class
End Namespace
