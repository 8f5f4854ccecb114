' Holds a record of Boolean flags, Int16 values, Chars, Single measures, small fixed-size arrays,
' two FixedStringCollection objects and two strings, and can copy itself through ISimpleCloneable.
' Each array is allocated once by its field declaration and never replaced. The array setters
' check for Nothing and a matching length and then copy the elements into the existing array,
' while the getters hand out that live array. The constructor passes every array through
' Utility.Initialize once the field initializers have created them. Clone builds a fresh instance
' and copies each property into it, writing into the new instance's own arrays, so it depends on
' the array lengths staying fixed.
Option Strict On
Imports System
Imports Telbetra.Framework
Imports Telbetra.Framework.IO
Imports Telbetra.Construction.Text

Namespace Types

    ''' <summary>
    ''' Typ für Feldbereich
    ''' </summary>
    Public NotInheritable Class Tfeldueberblick
        Implements ISimpleCloneable(Of Tfeldueberblick)


#Region "Construction"

        ''' <summary>
        ''' Konstruktor
        ''' </summary>
        Sub New()
            ' The field initializers have already allocated every array by this point, so the
            ' Initialize calls below act on the backing arrays returned by the getters rather than
            ' on copies.
            MyBase.New()

            ' Each of the ten array-valued properties is passed to Utility.Initialize, the numeric
            ' and Boolean ones with an explicit start value; the scalars, Chars, strings and
            ' FixedStringCollection fields keep their declared defaults.
            Utility.Initialize(Of Int16)(iFuellStaerke, 0)
            Utility.Initialize(Of Boolean)(bFehlerVstBesAusgegeben, False)
            Utility.Initialize(Of Int16)(fsys, 0)
            Utility.Initialize(Of Int16)(fptr, 0)
            Utility.Initialize(Of Int16)(gptr, 0)
            Utility.Initialize(Of echtkoord)(klick)
            Utility.Initialize(Of echtkoord)(tKlickBldEinl)
            Utility.Initialize(Of [Single])(eGlasdicke, 0.0!)
            Utility.Initialize(Of Byte)(sIdNr, 0)
            Utility.Initialize(Of Byte)(sIdWo, 0)

        End Sub

#End Region

#Region "standard properties"

        ''' <summary>
        ''' Scalar Boolean, Int16 and Single fields start at the .NET defaults False, 0 and 0.0, and
        ''' their setters accept any value.
        ''' </summary>
        Private m_bHatSprossen As Boolean
        Public Property bHatSprossen() As Boolean
            Get
                Return m_bHatSprossen
            End Get
            Set(ByVal value As Boolean)
                m_bHatSprossen = value
            End Set
        End Property

        Private m_bVstNachBeschlag As Boolean
        Public Property bVstNachBeschlag() As Boolean
            Get
                Return m_bVstNachBeschlag
            End Get
            Set(ByVal value As Boolean)
                m_bVstNachBeschlag = value
            End Set
        End Property

        Private m_bFlgOhneVst As Boolean
        Public Property bFlgOhneVst() As Boolean
            Get
                Return m_bFlgOhneVst
            End Get
            Set(ByVal value As Boolean)
                m_bFlgOhneVst = value
            End Set
        End Property

        Private m_bStulpOhneVst As Boolean
        Public Property bStulpOhneVst() As Boolean
            Get
                Return m_bStulpOhneVst
            End Get
            Set(ByVal value As Boolean)
                m_bStulpOhneVst = value
            End Set
        End Property

        Private m_iStulpfolge As Int16
        Public Property iStulpfolge() As Int16
            Get
                Return m_iStulpfolge
            End Get
            Set(ByVal value As Int16)
                m_iStulpfolge = value
            End Set
        End Property

        ''' <summary>
        ''' No range check is made: iStulpfolge and the iPtr values accept any Int16, negatives
        ''' included.
        ''' </summary>
        Private m_iPtrVgltab As Int16
        Public Property iPtrVgltab() As Int16
            Get
                Return m_iPtrVgltab
            End Get
            Set(ByVal value As Int16)
                m_iPtrVgltab = value
            End Set
        End Property

        Private m_iPtrVstBes As Int16
        Public Property iPtrVstBes() As Int16
            Get
                Return m_iPtrVstBes
            End Get
            Set(ByVal value As Int16)
                m_iPtrVstBes = value
            End Set
        End Property

        Private m_iPtrFlgDia As Int16
        Public Property iPtrFlgDia() As Int16
            Get
                Return m_iPtrFlgDia
            End Get
            Set(ByVal value As Int16)
                m_iPtrFlgDia = value
            End Set
        End Property

        Private m_iPtrLzOhneVst As Int16
        Public Property iPtrLzOhneVst() As Int16
            Get
                Return m_iPtrLzOhneVst
            End Get
            Set(ByVal value As Int16)
                m_iPtrLzOhneVst = value
            End Set
        End Property

        ''' <summary>
        ''' Declared with upper bound 1, so the array holds 2 elements, indexes 0 and 1, and the
        ''' setter accepts only a 2-element array.
        ''' </summary>
        Private m_iFuellStaerke(1) As Int16
        Public Property iFuellStaerke() As Int16()
            Get
                Return m_iFuellStaerke
            End Get
            Set(ByVal value() As Int16)
                ' The array cannot be replaced. Nothing raises ArgumentNullException and a
                ' different length raises ArgumentOutOfRangeException; otherwise the elements are
                ' copied into the existing array, so holders of the old reference see the new
                ' values and the passed array is not kept.
                If value Is Nothing Then Throw New ArgumentNullException("value")
                If m_iFuellStaerke.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_iFuellStaerke, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Upper bound 2 gives 3 elements, indexes 0 to 2; fsys, fptr, gptr, klick and
        ''' tKlickBldEinl have the same size.
        ''' </summary>
        Private m_bFehlerVstBesAusgegeben(2) As Boolean
        Public Property bFehlerVstBesAusgegeben() As Boolean()
            Get
                ' The getter returns the live array, so writing an element through it changes this
                ' object directly without passing through the setter.
                Return m_bFehlerVstBesAusgegeben
            End Get
            Set(ByVal value() As Boolean)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                If m_bFehlerVstBesAusgegeben.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_bFehlerVstBesAusgegeben, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' kz, hz, jz, ebene and rang are single Chars, and each holds ChrW(0) in a new instance
        ''' until it is set.
        ''' </summary>
        Private m_kz As Char
        Public Property kz() As Char
            Get
                Return m_kz
            End Get
            Set(ByVal value As Char)
                m_kz = value
            End Set
        End Property

        Private m_hz As Char
        Public Property hz() As Char
            Get
                Return m_hz
            End Get
            Set(ByVal value As Char)
                m_hz = value
            End Set
        End Property

        Private m_jz As Char
        Public Property jz() As Char
            Get
                Return m_jz
            End Get
            Set(ByVal value As Char)
                m_jz = value
            End Set
        End Property

        ''' <summary>
        ''' Unlike the array properties, the setter stores the caller's collection reference itself,
        ''' so the caller and this object share one instance afterwards; only Nothing is rejected.
        ''' </summary>
        Private m_fflg As New FixedStringCollection(2, 1)
        Public Property fflg() As FixedStringCollection
            Get
                Return m_fflg
            End Get
            Set(ByVal value As FixedStringCollection)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_fflg = value
            End Set
        End Property

        Private m_fsys(2) As Int16
        Public Property fsys() As Int16()
            Get
                Return m_fsys
            End Get
            Set(ByVal value() As Int16)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                If m_fsys.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_fsys, value.Length)
            End Set
        End Property

        Private m_anz As Int16
        Public Property anz() As Int16
            Get
                Return m_anz
            End Get
            Set(ByVal value As Int16)
                m_anz = value
            End Set
        End Property

        Private m_urptr As Int16
        Public Property urptr() As Int16
            Get
                Return m_urptr
            End Get
            Set(ByVal value As Int16)
                m_urptr = value
            End Set
        End Property

        Private m_fptr(2) As Int16
        Public Property fptr() As Int16()
            Get
                Return m_fptr
            End Get
            Set(ByVal value() As Int16)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                If m_fptr.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_fptr, value.Length)
            End Set
        End Property

        Private m_gptr(2) As Int16
        Public Property gptr() As Int16()
            Get
                Return m_gptr
            End Get
            Set(ByVal value() As Int16)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                If m_gptr.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_gptr, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Same rule as fflg: the given collection is kept by reference, not copied.
        ''' </summary>
        Private m_bldueb As New FixedStringCollection(2, 1)
        Public Property bldueb() As FixedStringCollection
            Get
                Return m_bldueb
            End Get
            Set(ByVal value As FixedStringCollection)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_bldueb = value
            End Set
        End Property

        Private m_ebene As Char
        Public Property ebene() As Char
            Get
                Return m_ebene
            End Get
            Set(ByVal value As Char)
                m_ebene = value
            End Set
        End Property

        Private m_rang As Char
        Public Property rang() As Char
            Get
                Return m_rang
            End Get
            Set(ByVal value As Char)
                m_rang = value
            End Set
        End Property

        ''' <summary>
        ''' The echtkoord arrays follow the array rule: 3 elements each, a fixed length, and
        ''' contents copied on set.
        ''' </summary>
        Private m_klick(2) As echtkoord
        Public Property klick() As echtkoord()
            Get
                Return m_klick
            End Get
            Set(ByVal value() As echtkoord)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                If m_klick.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_klick, value.Length)
            End Set
        End Property

        Private m_tKlickBldEinl(2) As echtkoord
        Public Property tKlickBldEinl() As echtkoord()
            Get
                Return m_tKlickBldEinl
            End Get
            Set(ByVal value() As echtkoord)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                If m_tKlickBldEinl.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_tKlickBldEinl, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Bounds (2, 2) give a 3 by 3 array of 9 Single elements.
        ''' </summary>
        Private m_eGlasdicke(2, 2) As [Single]
        ''' <summary>
        ''' Gesamt-Glasdicke
        ''' </summary>
        Public Property eGlasdicke() As Single(,)
            Get
                Return m_eGlasdicke
            End Get
            Set(ByVal value As [Single](,))
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' Length on a two-dimensional array is its total element count, so only the count
                ' of 9 is compared, not each dimension; Array.Copy then fills the target in
                ' row-major order: (0,0), (0,1), (0,2), (1,0) and so on.
                If m_eGlasdicke.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_eGlasdicke, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' This and the following Single measures have no range check, so negative or zero values
        ''' are stored as given.
        ''' </summary>
        Private m_eNurGlasDicke As [Single]
        ''' <summary>
        ''' Gesamt-Glasdicke
        ''' </summary>
        Public Property eNurGlasDicke() As [Single]
            Get
                Return m_eNurGlasDicke
            End Get
            Set(ByVal value As [Single])
                m_eNurGlasDicke = value
            End Set
        End Property


        Private m_eBeschlBr As [Single]
        ''' <summary>
        ''' Beschlagsbreite 
        ''' </summary>
        Public Property eBeschlBr() As [Single]
            Get
                Return m_eBeschlBr
            End Get
            Set(ByVal value As [Single])
                m_eBeschlBr = value
            End Set
        End Property

        Private m_eBeschlHoe As [Single]
        ''' <summary>
        ''' Beschlagshoehe 
        ''' </summary>
        Public Property eBeschlHoe() As [Single]
            Get
                Return m_eBeschlHoe
            End Get
            Set(ByVal value As [Single])
                m_eBeschlHoe = value
            End Set
        End Property

        Private m_eQmTyp As [Single]
        ''' <summary>
        ''' Typfaktor 
        ''' </summary>
        Public Property eQmTyp() As [Single]
            Get
                Return m_eQmTyp
            End Get
            Set(ByVal value As [Single])
                m_eQmTyp = value
            End Set
        End Property

        Private m_eQmGlasTyp As [Single]
        ''' <summary>
        ''' Typfaktor  Dicke
        ''' </summary>
        Public Property eQmGlasTyp() As [Single]
            Get
                Return m_eQmGlasTyp
            End Get
            Set(ByVal value As [Single])
                m_eQmGlasTyp = value
            End Set
        End Property

        ''' <summary>
        ''' Upper bound 4 gives 5 bytes; sIdWo has the same size, and both setters demand exactly 5
        ''' elements.
        ''' </summary>
        Private m_sIdNr(4) As Byte
        ''' <summary>
        ''' Identnumer der seite
        ''' </summary>
        Public Property sIdNr() As Byte()
            Get
                Return m_sIdNr
            End Get
            Set(ByVal value() As Byte)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                If m_sIdNr.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_sIdNr, value.Length)
            End Set
        End Property

        Private m_sIdWo(4) As Byte
        ''' <summary>
        ''' identwort
        ''' </summary>
        Public Property sIdWo() As Byte()
            Get
                Return m_sIdWo
            End Get
            Set(ByVal value() As Byte)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                If m_sIdWo.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_sIdWo, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Starts as String.Empty and the setter refuses Nothing, so the property never returns
        ''' Nothing; sBezBeschlag follows the same rule.
        ''' </summary>
        Private m_sFehlerBes As String = String.Empty
        Public Property sFehlerBes() As [String]
            Get
                Return m_sFehlerBes
            End Get
            Set(ByVal value As [String])
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sFehlerBes = value
            End Set
        End Property

        Private m_sBezBeschlag As String = String.Empty
        Public Property sBezBeschlag() As [String]
            Get
                Return m_sBezBeschlag
            End Get
            Set(ByVal value As [String])
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sBezBeschlag = value
            End Set
        End Property

#End Region

#Region "Methods"
        ''' <summary>
        ''' Erzeuge eine Kopie
        ''' </summary>
        ''' <returns>Kopie</returns>
        Public Function Clone() As Tfeldueberblick Implements ISimpleCloneable(Of Tfeldueberblick).Clone
            ' The new instance brings its own arrays and collections from the field initializers
            ' and the constructor; the copy steps below overwrite their contents.
            Dim t_Clone As New Tfeldueberblick()

            ' Booleans, Int16, Chars and Singles are value types, so plain assignment gives
            ' independent copies.
            t_Clone.bHatSprossen = bHatSprossen
            t_Clone.bVstNachBeschlag = bVstNachBeschlag
            t_Clone.bFlgOhneVst = bFlgOhneVst
            t_Clone.bStulpOhneVst = bStulpOhneVst
            t_Clone.iStulpfolge = iStulpfolge
            t_Clone.iPtrVgltab = iPtrVgltab
            t_Clone.iPtrVstBes = iPtrVstBes
            t_Clone.iPtrFlgDia = iPtrFlgDia
            t_Clone.iPtrLzOhneVst = iPtrLzOhneVst
            ' Array.Copy writes into the clone's already-allocated arrays, which works because
            ' both sides have the same fixed length; with Int16, Boolean, Single and Byte
            ' elements, the copied values do not depend on the source.
            Array.Copy(iFuellStaerke, t_Clone.iFuellStaerke, iFuellStaerke.Length)
            Array.Copy(bFehlerVstBesAusgegeben, t_Clone.bFehlerVstBesAusgegeben, bFehlerVstBesAusgegeben.Length)
            t_Clone.kz = kz
            t_Clone.hz = hz
            t_Clone.jz = jz
            ' The collections are cloned and the clones handed to the setters, which keep them by
            ' reference; assigning fflg itself would leave both objects sharing one collection.
            t_Clone.fflg = fflg.Clone()
            Array.Copy(fsys, t_Clone.fsys, fsys.Length)
            t_Clone.anz = anz
            t_Clone.urptr = urptr
            Array.Copy(fptr, t_Clone.fptr, fptr.Length)
            Array.Copy(gptr, t_Clone.gptr, gptr.Length)
            t_Clone.bldueb = bldueb.Clone()
            t_Clone.ebene = ebene
            t_Clone.rang = rang
            ' The echtkoord arrays go through Utility.Clone rather than Array.Copy, with the
            ' clone's preallocated arrays as targets.
            Utility.Clone(klick, t_Clone.klick)
            Utility.Clone(tKlickBldEinl, t_Clone.tKlickBldEinl)
            ' Copies all 9 elements of the 3 by 3 array, treating both source and target as one
            ' flat row-major sequence.
            Array.Copy(eGlasdicke, t_Clone.eGlasdicke, eGlasdicke.Length)
            t_Clone.eNurGlasDicke = eNurGlasDicke
            t_Clone.eBeschlBr = eBeschlBr
            t_Clone.eBeschlHoe = eBeschlHoe
            t_Clone.eQmTyp = eQmTyp
            t_Clone.eQmGlasTyp = eQmGlasTyp
            Array.Copy(sIdNr, t_Clone.sIdNr, sIdNr.Length)
            Array.Copy(sIdWo, t_Clone.sIdWo, sIdWo.Length)
            ' Strings are immutable, so sharing the reference here is enough.
            t_Clone.sFehlerBes = sFehlerBes
            t_Clone.sBezBeschlag = sBezBeschlag

            Return t_Clone
        End Function

#End Region

    End Class
End Namespace
