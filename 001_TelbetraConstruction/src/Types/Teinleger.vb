' Holds one record of flags, Char codes, Single measures, Short indices, a coordinate, two
' three-element Short arrays and a fixed-string collection, and makes deep copies through Clone.
' Many members share names with TEinzelSprosse, but eGlasDicke, iPtrEA, iPtrDV, the EABG and DVBG
' pairs, iPtrZP and ySperreLose are single values here rather than arrays. The two arrays keep
' their declared size because their setters only copy elements in, while tNorm and eck store
' whatever instance they are given. Clone copies value fields directly, clones tNorm and eck, and
' fills the new instance's arrays.
Option Strict On
Option Explicit On
Option Infer Off

Namespace Types
Public NotInheritable Class Teinleger
    Implements ISimpleCloneable(Of Teinleger)
    ' Fields

    Private m_bGeteilt As Boolean
    Private m_bAusgabeITF As Boolean
    Private m_kz As Char
    Private m_ebene As Char
    Private m_rang As Char
    Private m_sEbeneBis As Char
    Private m_sRangBis As Char
    Private m_iChange As Short
    Private m_zwnr As Short
    Private m_anfecke As Char
    Private m_endecke As Char
    Private m_breite As Single
    Private m_eDicke As Single
    Private m_eSoAlu As Single
    Private m_eGlasDicke As Single
    ''' <summary>
    ''' Starts as its own echtkoord. The tNorm setter may replace it with a caller's instance, which
    ''' is then shared until Clone gives a copy its own.
    ''' </summary>
    Private m_tNorm As echtkoord = New echtkoord
    Private m_iSprNr As Short
    Private m_iUrIdx As Short
    Private m_iTeilNr As Short
    Private m_iVstWas As Short
    Private m_iVstIdx As Short
    Private m_iNrER As Short
    Private m_stdptr As Short
    Private m_iStdA As Short
    Private m_iStdI As Short
    Private m_iStdB As Short
    Private m_iSchicht As Short
    ''' <summary>
    ''' Upper bound 2, so three elements. vbptr and iEckNr both have this fixed size, and their
    ''' setters enforce it.
    ''' </summary>
    Private m_vbptr As Short() = New Short(3 - 1) {}
    Private m_iEckNr As Short() = New Short(3 - 1) {}
    ''' <summary>
    ''' Because the field starts as an instance and the eck setter rejects Nothing, eck is never
    ''' Nothing when Clone calls eck.Clone.
    ''' </summary>
    Private m_eck As Text.FixedStringCollection = New Text.FixedStringCollection(2, 1)
    Private m_tptr As Short
    Private m_iPtrEA As Short
    Private m_iPtrDV As Short
    Private m_iAnzEABG As Short
    Private m_iPtrEABG As Short
    Private m_iAnzDVBG As Short
    Private m_iPtrDVBG As Short
    Private m_iPtrZP As Short
    Private m_ySperreLose As Byte

    ''' <summary>
    ''' Only m_vbptr is passed to Initialize. m_iEckNr is not; as a new Short array, its three
    ''' elements start at 0.
    ''' </summary>
    Sub New()
        Initialize(m_vbptr, CShort(0))
    End Sub

    ' Properties
    Public Property bGeteilt() As Boolean
        Get
            Return Me.m_bGeteilt
        End Get
        Set(value As Boolean)
            Me.m_bGeteilt = Value
        End Set
    End Property

    Public Property bAusgabeITF() As Boolean
        Get
            Return Me.m_bAusgabeITF
        End Get
        Set(value As Boolean)
            Me.m_bAusgabeITF = Value
        End Set
    End Property

    Public Property kz() As Char
        Get
            Return Me.m_kz
        End Get
        Set(value As Char)
            Me.m_kz = Value
        End Set
    End Property

    Public Property ebene() As Char
        Get
            Return Me.m_ebene
        End Get
        Set(value As Char)
            ' Each Char setter stores its value as given; no relation between ebene or rang and
            ' sEbeneBis or sRangBis is checked.
            Me.m_ebene = Value
        End Set
    End Property

    Public Property rang() As Char
        Get
            Return Me.m_rang
        End Get
        Set(value As Char)
            Me.m_rang = Value
        End Set
    End Property

    Public Property sEbeneBis() As Char
        Get
            Return Me.m_sEbeneBis
        End Get
        Set(value As Char)
            Me.m_sEbeneBis = Value
        End Set
    End Property

    Public Property sRangBis() As Char
        Get
            Return Me.m_sRangBis
        End Get
        Set(value As Char)
            Me.m_sRangBis = Value
        End Set
    End Property

    Public Property iChange() As Short
        Get
            Return Me.m_iChange
        End Get
        Set(value As Short)
            Me.m_iChange = Value
        End Set
    End Property

    Public Property zwnr() As Short
        Get
            Return Me.m_zwnr
        End Get
        Set(value As Short)
            Me.m_zwnr = Value
        End Set
    End Property

    Public Property anfecke() As Char
        Get
            Return Me.m_anfecke
        End Get
        Set(value As Char)
            Me.m_anfecke = Value
        End Set
    End Property

    Public Property endecke() As Char
        Get
            Return Me.m_endecke
        End Get
        Set(value As Char)
            Me.m_endecke = Value
        End Set
    End Property

    Public Property breite() As Single
        Get
            Return Me.m_breite
        End Get
        Set(value As Single)
            Me.m_breite = Value
        End Set
    End Property

    Public Property eDicke() As Single
        Get
            Return Me.m_eDicke
        End Get
        Set(value As Single)
            Me.m_eDicke = Value
        End Set
    End Property

    Public Property eSoAlu() As Single
        Get
            Return Me.m_eSoAlu
        End Get
        Set(value As Single)
            Me.m_eSoAlu = Value
        End Set
    End Property

    Public Property eGlasDicke() As Single
        Get
            Return Me.m_eGlasDicke
        End Get
        Set(value As Single)
            ' A single Single here, not a two-element array as in TEinzelSprosse, so Clone copies
            ' it by plain assignment.
            Me.m_eGlasDicke = Value
        End Set
    End Property

    Public Property tNorm() As echtkoord
        Get
            Return Me.m_tNorm
        End Get
        Set(value As echtkoord)
            If (value Is Nothing) Then
                Throw New ArgumentNullException("value")
            End If
            ' Keeps the caller's reference rather than a copy; edits through either side affect
            ' both.
            Me.m_tNorm = value
        End Set
    End Property

    Public Property iSprNr() As Short
        Get
            Return Me.m_iSprNr
        End Get
        Set(value As Short)
            Me.m_iSprNr = Value
        End Set
    End Property

    Public Property iUrIdx() As Short
        Get
            Return Me.m_iUrIdx
        End Get
        Set(value As Short)
            Me.m_iUrIdx = Value
        End Set
    End Property

    Public Property iTeilNr() As Short
        Get
            Return Me.m_iTeilNr
        End Get
        Set(value As Short)
            Me.m_iTeilNr = Value
        End Set
    End Property

    Public Property iVstWas() As Short
        Get
            Return Me.m_iVstWas
        End Get
        Set(value As Short)
            Me.m_iVstWas = Value
        End Set
    End Property

    Public Property iVstIdx() As Short
        Get
            Return Me.m_iVstIdx
        End Get
        Set(value As Short)
            Me.m_iVstIdx = Value
        End Set
    End Property

    Public Property iNrER() As Short
        Get
            Return Me.m_iNrER
        End Get
        Set(value As Short)
            Me.m_iNrER = Value
        End Set
    End Property

    Public Property stdptr() As Short
        Get
            Return Me.m_stdptr
        End Get
        Set(value As Short)
            Me.m_stdptr = Value
        End Set
    End Property

    Public Property iStdA() As Short
        Get
            Return Me.m_iStdA
        End Get
        Set(value As Short)
            Me.m_iStdA = Value
        End Set
    End Property

    Public Property iStdI() As Short
        Get
            Return Me.m_iStdI
        End Get
        Set(value As Short)
            Me.m_iStdI = Value
        End Set
    End Property

    Public Property iStdB() As Short
        Get
            Return Me.m_iStdB
        End Get
        Set(value As Short)
            Me.m_iStdB = Value
        End Set
    End Property

    Public Property iSchicht() As Short
        Get
            Return Me.m_iSchicht
        End Get
        Set(value As Short)
            Me.m_iSchicht = Value
        End Set
    End Property

    Public Property vbptr() As Short()
        Get
            ' Returns the internal array, so a caller writing vbptr(0) = 5 changes this record
            ' without going through the setter.
            Return Me.m_vbptr
        End Get
        Set(value As Short())
            If (value Is Nothing) Then
                Throw New ArgumentNullException("value")
            End If

            ' Tested after the null check, so value.Length is never read on Nothing. A
            ' four-element array, for example, throws ArgumentOutOfRangeException before anything
            ' is copied.
            If (Me.m_vbptr.Length <> value.Length) Then
                Throw New ArgumentOutOfRangeException("value")
            End If
            ' Copies the values into the existing array, so arrays obtained earlier from the
            ' getter stay valid and the caller's array is not kept.
            Array.Copy(value, Me.m_vbptr, value.Length)
        End Set
    End Property

    Public Property iEckNr() As Short()
        Get
            Return Me.m_iEckNr
        End Get
        Set(value As Short())
            If (value Is Nothing) Then
                Throw New ArgumentNullException("value")
            End If

            If (Me.m_iEckNr.Length <> value.Length) Then
                Throw New ArgumentOutOfRangeException("value")
            End If
            Array.Copy(value, Me.m_iEckNr, value.Length)
        End Set
    End Property

    Public Property eck() As Text.FixedStringCollection
        Get
            ' Returns the live collection; changes through it change this record.
            Return Me.m_eck
        End Get
        Set(value As Text.FixedStringCollection)
            If (value Is Nothing) Then
                Throw New ArgumentNullException("value")
            End If
            ' Replaces the whole collection with the caller's instance, which is then shared with
            ' the caller.
            Me.m_eck = value
        End Set
    End Property

    Public Property tptr() As Short
        Get
            Return Me.m_tptr
        End Get
        Set(value As Short)
            Me.m_tptr = Value
        End Set
    End Property

    Public Property iPtrEA() As Short
        Get
            Return Me.m_iPtrEA
        End Get
        Set(value As Short)
            Me.m_iPtrEA = Value
        End Set
    End Property

    Public Property iPtrDV() As Short
        Get
            Return Me.m_iPtrDV
        End Get
        Set(value As Short)
            Me.m_iPtrDV = Value
        End Set
    End Property

    Public Property iAnzEABG() As Short
        Get
            Return Me.m_iAnzEABG
        End Get
        Set(value As Short)
            Me.m_iAnzEABG = Value
        End Set
    End Property

    Public Property iPtrEABG() As Short
        Get
            Return Me.m_iPtrEABG
        End Get
        Set(value As Short)
            Me.m_iPtrEABG = Value
        End Set
    End Property

    Public Property iAnzDVBG() As Short
        Get
            Return Me.m_iAnzDVBG
        End Get
        Set(value As Short)
            Me.m_iAnzDVBG = Value
        End Set
    End Property

    Public Property iPtrDVBG() As Short
        Get
            Return Me.m_iPtrDVBG
        End Get
        Set(value As Short)
            Me.m_iPtrDVBG = Value
        End Set
    End Property

    Public Property iPtrZP() As Short
        Get
            Return Me.m_iPtrZP
        End Get
        Set(value As Short)
            Me.m_iPtrZP = Value
        End Set
    End Property

    Public Property ySperreLose() As Byte
        Get
            ' A single Byte here, unlike the three-element ySperreLose array in TEinzelSprosse.
            Return m_ySperreLose
        End Get
        Set(value As Byte)
            m_ySperreLose = Value
        End Set
    End Property

    ' Methods
    Public Function Clone() As Teinleger Implements ISimpleCloneable(Of Teinleger).Clone
        ' Creating the copy through New gives it three-element vbptr and iEckNr arrays for
        ' Array.Copy to fill. Every assignment goes through a setter, so the tNorm and eck null
        ' checks apply to the cloned values.
        Dim copy As Teinleger = New Teinleger
        copy.bGeteilt = Me.bGeteilt
        copy.bAusgabeITF = Me.bAusgabeITF
        copy.kz = Me.kz
        copy.ebene = Me.ebene
        copy.rang = Me.rang
        copy.sEbeneBis = Me.sEbeneBis
        copy.sRangBis = Me.sRangBis
        copy.iChange = Me.iChange
        copy.zwnr = Me.zwnr
        copy.anfecke = Me.anfecke
        copy.endecke = Me.endecke
        copy.breite = Me.breite
        copy.eDicke = Me.eDicke
        copy.eSoAlu = Me.eSoAlu
        copy.eGlasDicke = Me.eGlasDicke
        ' Cloning tNorm keeps the copy from sharing this record's echtkoord; assigning Me.tNorm
        ' directly would share it.
        copy.tNorm = Me.tNorm.Clone
        copy.iSprNr = Me.iSprNr
        copy.iUrIdx = Me.iUrIdx
        copy.iTeilNr = Me.iTeilNr
        copy.iVstWas = Me.iVstWas
        copy.iVstIdx = Me.iVstIdx
        copy.iNrER = Me.iNrER
        copy.stdptr = Me.stdptr
        copy.iStdA = Me.iStdA
        copy.iStdI = Me.iStdI
        copy.iStdB = Me.iStdB
        copy.iSchicht = Me.iSchicht
        ' Both arrays hold Short values, so Array.Copy gives the copy fully separate values of all
        ' three elements.
        Array.Copy(Me.vbptr, copy.vbptr, Me.vbptr.Length)
        Array.Copy(Me.iEckNr, copy.iEckNr, Me.iEckNr.Length)
        ' eck is cloned so that changes to the copy's collection do not reach this record.
        copy.eck = Me.eck.Clone
        copy.tptr = Me.tptr
        copy.iPtrEA = Me.iPtrEA
        copy.iPtrDV = Me.iPtrDV
        copy.iAnzEABG = Me.iAnzEABG
        copy.iPtrEABG = Me.iPtrEABG
        copy.iAnzDVBG = Me.iAnzDVBG
        copy.iPtrDVBG = Me.iPtrDVBG
        copy.iPtrZP = Me.iPtrZP
        copy.ySperreLose = Me.ySperreLose
        Return copy
    End Function

End Class
End Namespace
