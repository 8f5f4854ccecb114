' Holds one record of Char codes, Short indices and counts, Single measures, fixed-width strings
' and fixed-size arrays behind properties, and makes deep copies through Clone. The field
' initializers size each array once, and the array setters never replace an array. Instead they
' check that the incoming array has the same length and copy its elements in, so an array taken
' from a getter stays live and sees later writes. The object-valued typ and tNorm setters keep the
' caller's instance, while feldnr is rebuilt at its existing width.
Option Strict On
Option Explicit On
Option Infer Off

Imports Telbetra.Construction.Text

Namespace Types
Public NotInheritable Class TEinzelSprosse
    Implements ISimpleCloneable(Of TEinzelSprosse)
    ' Fields
    Private m_kz As Char
    Private m_kztyp As Char
    ''' <summary>
    ''' The typ setter replaces this whole collection with the caller's instance, so a reference to
    ''' the previous collection no longer affects this record.
    ''' </summary>
    Private m_typ As FixedStringCollection = New FixedStringCollection(2, 1)
    Private m_kurs As Char
    ''' <summary>
    ''' The feldnr setter builds its new FixedString with m_feldnr.Length as the first argument, so
    ''' the width chosen here carries over to every later assignment.
    ''' </summary>
    Private m_feldnr As FixedString = New FixedString(5)
    Private m_iLfdNrFS As Short
    Private m_ptrben As Short
    Private m_iPtrBenLz As Short
    Private m_iPtrBenAkt As Short
    Private m_iIdx5 As Short
    Private m_breite As Single
    Private m_eDicke As Single
    ''' <summary>
    ''' New Single((2) - 1) {} gives an upper bound of 1, so indices 0 and 1 make two elements. The
    ''' arrays below use the same pattern: (3) - 1 gives upper bound 2, three elements with indices
    ''' 0 to 2.
    ''' </summary>
    Private m_eGlasDicke() As Single = New Single((2) - 1) {}
    Private m_tKlinkPunkt() As punkt = New punkt((3) - 1) {}
    Private m_iKnotenNr() As Short = New Short((3) - 1) {}
    Private m_iAnkerNr() As Short = New Short((3) - 1) {}
    Private m_iTeilVerbinden() As Short = New Short((3) - 1) {}
    Private m_bAnkerPunkt() As Boolean = New Boolean((3) - 1) {}
    Private m_bKlinkschnitt() As Boolean = New Boolean((3) - 1) {}
    Private m_bSeite3InAnkerpunkt() As Boolean = New Boolean((3) - 1) {}
    Private m_bLzAktionWurdeGedreht As Boolean
    ''' <summary>
    ''' Starts as its own echtkoord. The tNorm setter may swap in a caller's instance, which is then
    ''' shared with the caller until Clone gives a copy its own.
    ''' </summary>
    Private m_tNorm As echtkoord = New echtkoord
    ''' <summary>
    ''' echtkoord is a reference type (its setters test Is Nothing), so this array holds three
    ''' references, not three embedded values.
    ''' </summary>
    Private m_seiteLiRe() As echtkoord = New echtkoord((3) - 1) {}
    ''' <summary>
    ''' Two upper bounds of 2 make a 3×3 grid of nine Short values. The verbindung setter compares
    ''' against this total of nine.
    ''' </summary>
    Private m_verbindung(,) As Short = New Short((3) - 1, (3) - 1) {}
    Private m_ptrbogen() As Short = New Short((3) - 1) {}
    Private m_gptr9 As Short
    Private m_iAnzA As Short
    Private m_iPtrA As Short
    Private m_iAnzI As Short
    Private m_iPtrI As Short
    Private m_iAnzV As Short
    Private m_iPtrV As Short
    Private m_iAnzAlu As Short
    Private m_iPtrAlu As Short
    Private m_iPtrEA() As Short = New Short((2) - 1) {}
    Private m_iPtrDV() As Short = New Short((2) - 1) {}
    Private m_iAnzEABG() As Short = New Short((2) - 1) {}
    Private m_iPtrEABG() As Short = New Short((2) - 1) {}
    Private m_iAnzDVBG() As Short = New Short((2) - 1) {}
    Private m_iPtrDVBG() As Short = New Short((2) - 1) {}
    Private m_iPtrZP() As Short = New Short((3) - 1) {}
    Private m_iPtrWiener As Short
    Private m_ySperreLose() As Byte = New Byte((3) - 1) {}

    ''' <summary>
    ''' Passes each of the array fields to Initialize: value-type arrays get 0 or False as the start
    ''' value, and the punkt and echtkoord arrays get none. Scalar fields keep their language
    ''' defaults (0, ChrW(0), False). Clone depends on this constructor, because it copies into the
    ''' arrays made here rather than assigning new ones.
    ''' </summary>
    Sub New()
        Initialize(Me.m_eGlasDicke, 0.0!)
        Initialize(Me.m_tKlinkPunkt)
        Initialize(Me.m_iKnotenNr, CShort(0))
        Initialize(Me.m_iAnkerNr, CShort(0))
        Initialize(Me.m_iTeilVerbinden, CShort(0))
        Initialize(Me.m_bAnkerPunkt, False)
        Initialize(Me.m_bKlinkschnitt, False)
        Initialize(Me.m_bSeite3InAnkerpunkt, False)
        Initialize(Me.m_seiteLiRe)
        Initialize(Me.m_verbindung, CShort(0))
        Initialize(Me.m_ptrbogen, CShort(0))
        Initialize(Me.m_iPtrEA, CShort(0))
        Initialize(Me.m_iPtrDV, CShort(0))
        Initialize(Me.m_iAnzEABG, CShort(0))
        Initialize(Me.m_iPtrEABG, CShort(0))
        Initialize(Me.m_iAnzDVBG, CShort(0))
        Initialize(Me.m_iPtrDVBG, CShort(0))
        Initialize(Me.m_iPtrZP, CShort(0))
        Initialize(Me.m_ySperreLose, CByte(0))
    End Sub

    ' Properties
    Public Property kz() As Char
        Get
            Return Me.m_kz
        End Get
        Set(value As Char)
            Me.m_kz = Value
        End Set
    End Property

    Public Property kztyp() As Char
        Get
            Return Me.m_kztyp
        End Get
        Set(value As Char)
            Me.m_kztyp = Value
        End Set
    End Property

    Public Property typ() As FixedStringCollection
        Get
            ' Returns the live collection, so changes made through it change this record directly.
            Return Me.m_typ
        End Get
        Set(value As FixedStringCollection)
            ' The field starts with an instance and Nothing is rejected here, so m_typ is never
            ' Nothing, which Clone needs when it calls Me.typ.Clone.
            If (value Is Nothing) Then
                Throw New ArgumentNullException("value")
            End If
            ' Keeps the caller's reference without copying; later edits through that reference
            ' show up in this record.
            Me.m_typ = value
        End Set
    End Property

    Public Property kurs() As Char
        Get
            Return Me.m_kurs
        End Get
        Set(value As Char)
            Me.m_kurs = Value
        End Set
    End Property

    Public Property feldnr() As FixedString
        Get
            Return Me.m_feldnr
        End Get
        Set(value As FixedString)
            If (value Is Nothing) Then
                Throw New ArgumentNullException("value")
            End If
            ' A new FixedString is built from value at the current width instead of storing value
            ' itself, so the caller's object is not kept.
            Me.m_feldnr = New FixedString(Me.m_feldnr.Length, value)
        End Set
    End Property

    Public Property iLfdNrFS() As Short
        Get
            ' Like every Short, Single and Char property in this class, the setter stores any
            ' value unchecked, including negative numbers; no index or range is validated.
            Return Me.m_iLfdNrFS
        End Get
        Set(value As Short)
            Me.m_iLfdNrFS = Value
        End Set
    End Property

    Public Property ptrben() As Short
        Get
            Return Me.m_ptrben
        End Get
        Set(value As Short)
            Me.m_ptrben = Value
        End Set
    End Property

    Public Property iPtrBenLz() As Short
        Get
            Return Me.m_iPtrBenLz
        End Get
        Set(value As Short)
            Me.m_iPtrBenLz = Value
        End Set
    End Property

    Public Property iPtrBenAkt() As Short
        Get
            Return Me.m_iPtrBenAkt
        End Get
        Set(value As Short)
            Me.m_iPtrBenAkt = Value
        End Set
    End Property

    Public Property iIdx5() As Short
        Get
            Return Me.m_iIdx5
        End Get
        Set(value As Short)
            Me.m_iIdx5 = Value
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

    Public Property eGlasDicke() As Single()
        Get
            ' Returns the internal array, not a copy: eGlasDicke(1) = 4.0! written by a caller
            ' changes this record.
            Return Me.m_eGlasDicke
        End Get
        Set(value As Single())
            If (value Is Nothing) Then
                Throw New ArgumentNullException("value")
            ElseIf (Me.m_eGlasDicke.Length <> value.Length) Then
                Throw New ArgumentOutOfRangeException("value")
            End If
            ' Copies into the existing array, so references obtained earlier from the getter
            ' remain valid and see the new values. The caller's array itself is not kept.
            Array.Copy(value, Me.m_eGlasDicke, value.Length)
        End Set
    End Property

    Public Property tKlinkpunkt() As punkt()
        Get
            Return Me.m_tKlinkPunkt
        End Get
        Set(value As punkt())
            If (value Is Nothing) Then
                Throw New ArgumentNullException("value")
            ElseIf (Me.m_tKlinkPunkt.Length <> value.Length) Then
                Throw New ArgumentOutOfRangeException("value")
            End If
            Array.Copy(value, Me.m_tKlinkPunkt, value.Length)
        End Set
    End Property

    Public Property iKnotenNr() As Short()
        Get
            Return Me.m_iKnotenNr
        End Get
        Set(value As Short())
            If (value Is Nothing) Then
                Throw New ArgumentNullException("value")
            ElseIf (Me.m_iKnotenNr.Length <> value.Length) Then
                Throw New ArgumentOutOfRangeException("value")
            End If
            Array.Copy(value, Me.m_iKnotenNr, value.Length)
        End Set
    End Property

    Public Property iAnkerNr() As Short()
        Get
            Return Me.m_iAnkerNr
        End Get
        Set(value As Short())
            If (value Is Nothing) Then
                Throw New ArgumentNullException("value")
            ElseIf (Me.m_iAnkerNr.Length <> value.Length) Then
                Throw New ArgumentOutOfRangeException("value")
            End If
            Array.Copy(value, Me.m_iAnkerNr, value.Length)
        End Set
    End Property

    Public Property iTeilVerbinden() As Short()
        Get
            Return Me.m_iTeilVerbinden
        End Get
        Set(value As Short())
            If (value Is Nothing) Then
                Throw New ArgumentNullException("value")
            ElseIf (Me.m_iTeilVerbinden.Length <> value.Length) Then
                Throw New ArgumentOutOfRangeException("value")
            End If
            Array.Copy(value, Me.m_iTeilVerbinden, value.Length)
        End Set
    End Property

    Public Property bAnkerPunkt() As Boolean()
        Get
            Return Me.m_bAnkerPunkt
        End Get
        Set(value As Boolean())
            If (value Is Nothing) Then
                Throw New ArgumentNullException("value")
            ElseIf (Me.m_bAnkerPunkt.Length <> value.Length) Then
                Throw New ArgumentOutOfRangeException("value")
            End If
            Array.Copy(value, Me.m_bAnkerPunkt, value.Length)
        End Set
    End Property

    Public Property bKlinkschnitt() As Boolean()
        Get
            Return Me.m_bKlinkschnitt
        End Get
        Set(value As Boolean())
            If (value Is Nothing) Then
                Throw New ArgumentNullException("value")
            ElseIf (Me.m_bKlinkschnitt.Length <> value.Length) Then
                Throw New ArgumentOutOfRangeException("value")
            End If
            Array.Copy(value, Me.m_bKlinkschnitt, value.Length)
        End Set
    End Property

    Public Property bSeite3InAnkerpunkt() As Boolean()
        Get
            Return Me.m_bSeite3InAnkerpunkt
        End Get
        Set(value As Boolean())
            If (value Is Nothing) Then
                Throw New ArgumentNullException("value")
            ElseIf (Me.m_bSeite3InAnkerpunkt.Length <> value.Length) Then
                Throw New ArgumentOutOfRangeException("value")
            End If
            Array.Copy(value, Me.m_bSeite3InAnkerpunkt, value.Length)
        End Set
    End Property

    Public Property bLzAktionWurdeGedreht As Boolean
        Get
            Return Me.m_bLzAktionWurdeGedreht
        End Get
        Set(value As Boolean)
            Me.m_bLzAktionWurdeGedreht = value
        End Set

    End Property

    Public Property tNorm() As echtkoord
        Get
            ' Returns the stored echtkoord itself, shared with whoever set it or read it.
            Return Me.m_tNorm
        End Get
        Set(value As echtkoord)
            If (value Is Nothing) Then
                Throw New ArgumentNullException("value")
            End If
            ' Stores the caller's instance, so both sides then refer to the same echtkoord.
            Me.m_tNorm = value
        End Set
    End Property

    Public Property seiteLiRe() As echtkoord()
        Get
            Return Me.m_seiteLiRe
        End Get
        Set(value As echtkoord())
            If (value Is Nothing) Then
                Throw New ArgumentNullException("value")
            ElseIf (Me.m_seiteLiRe.Length <> value.Length) Then
                Throw New ArgumentOutOfRangeException("value")
            End If
            ' Array.Copy copies the echtkoord references, so afterwards this record and the
            ' caller's array point to the same three echtkoord objects.
            Array.Copy(value, Me.m_seiteLiRe, value.Length)
        End Set
    End Property

    Public Property verbindung() As Short(,)
        Get
            Return Me.m_verbindung
        End Get
        Set(value As Short(,))
            If (value Is Nothing) Then
                Throw New ArgumentNullException("value")
            ElseIf (Me.m_verbindung.Length <> value.Length) Then
                Throw New ArgumentOutOfRangeException("value")
            End If
            ' Copies the nine values in row-major order: value(0,0) to value(0,2) first, then row
            ' 1, then row 2.
            Array.Copy(value, Me.m_verbindung, value.Length)
        End Set
    End Property

    Public Property ptrbogen() As Short()
        Get
            Return Me.m_ptrbogen
        End Get
        Set(value As Short())
            If (value Is Nothing) Then
                Throw New ArgumentNullException("value")
            ElseIf (Me.m_ptrbogen.Length <> value.Length) Then
                Throw New ArgumentOutOfRangeException("value")
            End If
            Array.Copy(value, Me.m_ptrbogen, value.Length)
        End Set
    End Property

    Public Property gptr9() As Short
        Get
            Return Me.m_gptr9
        End Get
        Set(value As Short)
            Me.m_gptr9 = Value
        End Set
    End Property

    Public Property iAnzA() As Short
        Get
            Return Me.m_iAnzA
        End Get
        Set(value As Short)
            Me.m_iAnzA = Value
        End Set
    End Property

    Public Property iPtrA() As Short
        Get
            Return Me.m_iPtrA
        End Get
        Set(value As Short)
            Me.m_iPtrA = Value
        End Set
    End Property

    Public Property iAnzI() As Short
        Get
            Return Me.m_iAnzI
        End Get
        Set(value As Short)
            Me.m_iAnzI = Value
        End Set
    End Property

    Public Property iPtrI() As Short
        Get
            Return Me.m_iPtrI
        End Get
        Set(value As Short)
            Me.m_iPtrI = Value
        End Set
    End Property

    Public Property iAnzV() As Short
        Get
            Return Me.m_iAnzV
        End Get
        Set(value As Short)
            Me.m_iAnzV = Value
        End Set
    End Property

    Public Property iPtrV() As Short
        Get
            Return Me.m_iPtrV
        End Get
        Set(value As Short)
            Me.m_iPtrV = Value
        End Set
    End Property

    Public Property iAnzAlu() As Short
        Get
            Return Me.m_iAnzAlu
        End Get
        Set(value As Short)
            Me.m_iAnzAlu = Value
        End Set
    End Property

    Public Property iPtrAlu() As Short
        Get
            Return Me.m_iPtrAlu
        End Get
        Set(value As Short)
            Me.m_iPtrAlu = Value
        End Set
    End Property

    Public Property iPtrEA() As Short()
        Get
            Return Me.m_iPtrEA
        End Get
        Set(value As Short())
            If (value Is Nothing) Then
                Throw New ArgumentNullException("value")
            ElseIf (Me.m_iPtrEA.Length <> value.Length) Then
                Throw New ArgumentOutOfRangeException("value")
            End If
            Array.Copy(value, Me.m_iPtrEA, value.Length)
        End Set
    End Property

    Public Property iPtrDV() As Short()
        Get
            Return Me.m_iPtrDV
        End Get
        Set(value As Short())
            If (value Is Nothing) Then
                Throw New ArgumentNullException("value")
            ElseIf (Me.m_iPtrDV.Length <> value.Length) Then
                Throw New ArgumentOutOfRangeException("value")
            End If
            Array.Copy(value, Me.m_iPtrDV, value.Length)
        End Set
    End Property

    Public Property iAnzEABG() As Short()
        Get
            Return Me.m_iAnzEABG
        End Get
        Set(value As Short())
            If (value Is Nothing) Then
                Throw New ArgumentNullException("value")
            ElseIf (Me.m_iAnzEABG.Length <> value.Length) Then
                Throw New ArgumentOutOfRangeException("value")
            End If
            Array.Copy(value, Me.m_iAnzEABG, value.Length)
        End Set
    End Property

    Public Property iPtrEABG() As Short()
        Get
            Return Me.m_iPtrEABG
        End Get
        Set(value As Short())
            If (value Is Nothing) Then
                Throw New ArgumentNullException("value")
            ElseIf (Me.m_iPtrEABG.Length <> value.Length) Then
                Throw New ArgumentOutOfRangeException("value")
            End If
            Array.Copy(value, Me.m_iPtrEABG, value.Length)
        End Set
    End Property

    Public Property iAnzDVBG() As Short()
        Get
            Return Me.m_iAnzDVBG
        End Get
        Set(value As Short())
            If (value Is Nothing) Then
                Throw New ArgumentNullException("value")
            ElseIf (Me.m_iAnzDVBG.Length <> value.Length) Then
                Throw New ArgumentOutOfRangeException("value")
            End If
            Array.Copy(value, Me.m_iAnzDVBG, value.Length)
        End Set
    End Property

    Public Property iPtrDVBG() As Short()
        Get
            Return Me.m_iPtrDVBG
        End Get
        Set(value As Short())
            If (value Is Nothing) Then
                Throw New ArgumentNullException("value")
            ElseIf (Me.m_iPtrDVBG.Length <> value.Length) Then
                Throw New ArgumentOutOfRangeException("value")
            End If
            Array.Copy(value, Me.m_iPtrDVBG, value.Length)
        End Set
    End Property

    Public Property iPtrZP() As Short()
        Get
            Return Me.m_iPtrZP
        End Get
        Set(value As Short())
            If (value Is Nothing) Then
                Throw New ArgumentNullException("value")
            ElseIf (Me.m_iPtrZP.Length <> value.Length) Then
                Throw New ArgumentOutOfRangeException("value")
            End If
            Array.Copy(value, Me.m_iPtrZP, value.Length)
        End Set
    End Property

    Public Property iPtrWiener() As Short
        Get
            Return Me.m_iPtrWiener
        End Get
        Set(value As Short)
            Me.m_iPtrWiener = Value
        End Set
    End Property

    Public Property ySperreLose() As Byte()
        Get
            Return m_ySperreLose
        End Get
        Set(value As Byte())
            If (value Is Nothing) Then
                Throw New ArgumentNullException("value")
            End If
            ' Tested only after the null check above, so value.Length is never read on Nothing.
            If (Me.m_ySperreLose.Length <> value.Length) Then
                Throw New ArgumentOutOfRangeException("value")
            End If
            Array.Copy(value, Me.m_ySperreLose, value.Length)
        End Set
    End Property

    ' Methods
    Public Function Clone() As TEinzelSprosse Implements ISimpleCloneable(Of TEinzelSprosse).Clone
        ' Creating the copy through New gives it arrays of the declared sizes to copy into. Every
        ' following assignment goes through a setter, so the typ, feldnr and tNorm setters run
        ' their null checks on the cloned values.
        Dim copy As TEinzelSprosse = New TEinzelSprosse
        copy.kz = Me.kz
        copy.kztyp = Me.kztyp
        ' typ, feldnr and tNorm are each cloned, so editing the copy's objects leaves this
        ' record's objects unchanged.
        copy.typ = Me.typ.Clone
        copy.kurs = Me.kurs
        ' The cloned FixedString passes through the feldnr setter, which builds one more
        ' FixedString at the copy's width.
        copy.feldnr = Me.feldnr.Clone
        copy.iLfdNrFS = Me.iLfdNrFS
        copy.ptrben = Me.ptrben
        copy.iPtrBenLz = Me.iPtrBenLz
        copy.iPtrBenAkt = Me.iPtrBenAkt
        copy.iIdx5 = Me.iIdx5
        copy.breite = Me.breite
        copy.eDicke = Me.eDicke
        ' Array.Copy writes into the array the copy's constructor made. Because this and the other
        ' Single, Short, Boolean and Byte arrays hold value types, the copy shares no element
        ' storage with this record.
        Array.Copy(Me.eGlasDicke, copy.eGlasDicke, Me.eGlasDicke.Length)
        ' The punkt and echtkoord arrays go through Utility.Clone. Plain Array.Copy on seiteLiRe
        ' would leave both records pointing at the same echtkoord objects.
        Utility.Clone(Me.tKlinkpunkt, copy.tKlinkpunkt)
        Array.Copy(Me.iKnotenNr, copy.iKnotenNr, Me.iKnotenNr.Length)
        Array.Copy(Me.iAnkerNr, copy.iAnkerNr, Me.iAnkerNr.Length)
        Array.Copy(Me.iTeilVerbinden, copy.iTeilVerbinden, Me.iTeilVerbinden.Length)
        Array.Copy(Me.bAnkerPunkt, copy.bAnkerPunkt, Me.bAnkerPunkt.Length)
        Array.Copy(Me.bKlinkschnitt, copy.bKlinkschnitt, Me.bKlinkschnitt.Length)
        Array.Copy(Me.bSeite3InAnkerpunkt, copy.bSeite3InAnkerpunkt, Me.bSeite3InAnkerpunkt.Length)
        copy.bLzAktionWurdeGedreht = Me.bLzAktionWurdeGedreht
        copy.tNorm = Me.tNorm.Clone
        Utility.Clone(Me.seiteLiRe, copy.seiteLiRe)
        ' Copies all nine cells at once; both 3×3 arrays are walked in the same row-major order,
        ' so each cell lands at the same position.
        Array.Copy(Me.verbindung, copy.verbindung, Me.verbindung.Length)
        Array.Copy(Me.ptrbogen, copy.ptrbogen, Me.ptrbogen.Length)
        copy.gptr9 = Me.gptr9
        copy.iAnzA = Me.iAnzA
        copy.iPtrA = Me.iPtrA
        copy.iAnzI = Me.iAnzI
        copy.iPtrI = Me.iPtrI
        copy.iAnzV = Me.iAnzV
        copy.iPtrV = Me.iPtrV
        copy.iAnzAlu = Me.iAnzAlu
        copy.iPtrAlu = Me.iPtrAlu
        Array.Copy(Me.iPtrEA, copy.iPtrEA, Me.iPtrEA.Length)
        Array.Copy(Me.iPtrDV, copy.iPtrDV, Me.iPtrDV.Length)
        Array.Copy(Me.iAnzEABG, copy.iAnzEABG, Me.iAnzEABG.Length)
        Array.Copy(Me.iPtrEABG, copy.iPtrEABG, Me.iPtrEABG.Length)
        Array.Copy(Me.iAnzDVBG, copy.iAnzDVBG, Me.iAnzDVBG.Length)
        Array.Copy(Me.iPtrDVBG, copy.iPtrDVBG, Me.iPtrDVBG.Length)
        Array.Copy(Me.iPtrZP, copy.iPtrZP, Me.iPtrZP.Length)
        copy.iPtrWiener = Me.iPtrWiener
        Array.Copy(Me.ySperreLose, copy.ySperreLose, Me.ySperreLose.Length)
        Return copy
    End Function

End Class
End Namespace
