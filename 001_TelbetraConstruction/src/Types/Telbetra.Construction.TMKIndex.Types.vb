Option Strict On
Option Explicit On
Option Infer Off
Imports System.Runtime.CompilerServices
Imports Telbetra.Construction.Text
Namespace Types

#Region "TMKINDEX"

    ''' <summary>
    ''' Profile record whose array fields have fixed lengths, set by their declared upper bounds.
    ''' The array setters copy into the existing arrays instead of replacing them, so an array
    ''' obtained from a getter stays the live storage and shows later sets.
    ''' </summary>
    Public NotInheritable Class TMKindex
        Implements ISimpleCloneable(Of TMKindex)

        ''' <summary>
        ''' These scalar fields are stored exactly as given, because their setters do no range or
        ''' value check. Any Short, Boolean, Char or Single, including zero and negatives, is kept
        ''' unchanged. The Char fields start as Chr(0), the .NET default, until a setter runs.
        ''' </summary>
        Private m_satzart As Short
        Private m_lgtype As Short
        Private m_auflage As Short
        Private m_bBgrpSchale As Boolean
        Private m_kz As Char
        Private m_gedreht As Char
        Private m_bogen As Char
        Private m_bNehmeRechBreiten As Boolean
        Private m_iTeilBogen As Short
        ''' <summary>
        ''' VB bounds are inclusive upper bounds, so (2, 2) gives 3 × 3 = 9 elements, (3) gives 4,
        ''' (1) gives 2 and (2, 3) gives 3 × 4 = 12.
        ''' </summary>
        Private m_origx(2, 2) As Single
        ''' <summary>
        ''' This field has the same 3 × 3 shape as m_origx, so valid indexes run from 0 to 2 in both
        ''' dimensions. The origy setter requires exactly 9 elements in total.
        ''' </summary>
        Private m_origy(2, 2) As Single
        ''' <summary>
        ''' The valid indexes are 0 to 3. The constructor, the x setter and Clone all rely on this
        ''' length of 4. TMKkorrektur declares its own m_x with the same bound but keeps it
        ''' separately.
        ''' </summary>
        Private m_x(3) As Single
        ''' <summary>
        ''' This array also has four elements, indexed 0 to 3. The vs setter rejects input of any
        ''' other length before copying.
        ''' </summary>
        Private m_vs(3) As Single
        Private m_eRadius As Single
        Private m_eDrehWinkel As Single
        Private m_breite As Single
        ''' <summary>
        ''' This array has two elements, indexed 0 and 1. Like every array field here it is created
        ''' once by its declaration and never replaced afterwards.
        ''' </summary>
        Private m_eRechBreiteRadius(1) As Single
        ''' <summary>
        ''' The value is stored as given. Nothing in this class uses it as an index or checks it
        ''' against any array bound.
        ''' </summary>
        Private m_ptr As Short
        Private m_typ As Char
        ''' <summary>
        ''' Unlike the array fields, this one is replaced by its setter rather than copied into.
        ''' </summary>
        Private m_vb As New FixedStringCollection(2, 1)
        ''' <summary>
        ''' This array has three Short elements, indexed 0 to 2. Most of the array fields that
        ''' follow share this upper bound of 2, so each holds three entries.
        ''' </summary>
        Private m_iAnzBefuellt(2) As Short
        ''' <summary>
        ''' The array has 3 rows by 4 columns. Because the zamz setter checks only the total count,
        ''' a 4 × 3 input also passes. In that input, element (1, 0) sits at flat position 3, so it
        ''' lands at (0, 3) here.
        ''' </summary>
        Private m_zamz(2, 3) As Single
        ''' <summary>
        ''' The shape matches m_zamz at 3 × 4, with 12 elements. The same total-count rule and the
        ''' same row-major placement apply in its setter.
        ''' </summary>
        Private m_zasm(2, 3) As Single
        ''' <summary>
        ''' This array has three Single elements, indexed 0 to 2.
        ''' </summary>
        Private m_hobel(2) As Single
        Private m_zuschnitt As Single
        ''' <summary>
        ''' This array has two Single elements, indexed 0 and 1. The setter rejects any other
        ''' length.
        ''' </summary>
        Private m_eZuschnittAE(1) As Single
        ''' <summary>
        ''' The array is 3 × 3, with 9 elements. Its setter and Clone follow the same rules as
        ''' origx.
        ''' </summary>
        Private m_falz(2, 2) As Single
        ''' <summary>
        ''' This array and the Boolean arrays below, down to m_bLaengsProfAussen, each hold three
        ''' flags indexed 0 to 2. They start False through the constructor.
        ''' </summary>
        Private m_bZapfenKorrigieren(2) As Boolean
        Private m_eKorrZapfen(2) As Single
        Private m_eUrRadius(1) As Single
        Private m_sUrGedreht As Char
        Private m_iUrPtr As Short
        Private m_bOfwGr180(2) As Boolean
        Private m_bLinksIstAussen(2) As Boolean
        Private m_bKorrFallBogen(2) As Boolean
        Private m_bKorrektur(2) As Boolean
        Private m_bKorrekturGehr(2) As Boolean
        Private m_bLaengsProfKorr(2) As Boolean
        Private m_bLaengsProfKorrPf(2) As Boolean
        ''' <summary>
        ''' This array holds three echtkoord elements. The constructor fills it through the
        ''' Initialize overload that takes no value, and Clone copies it through Utility.Clone
        ''' rather than Array.Copy.
        ''' </summary>
        Private m_tKorr(2) As echtkoord
        Private m_tKorrGehr(2) As echtkoord
        ''' <summary>
        ''' This array has three Short elements, indexed 0 to 2. Nothing in this class relates its
        ''' values to any other array's bounds.
        ''' </summary>
        Private m_iKorrPtr(2) As Short
        Private m_bSchnittAussen(2) As Boolean
        Private m_bSonderfallBogenGeradeUntenDurch(2) As Boolean
        Private m_bSonderfallBogenGeradeUntenZwischen(2) As Boolean
        Private m_bLaengsProfAussen(2) As Boolean
        Private m_tAnsAussen(2) As echtkoord
        ''' <summary>
        ''' This array has three Short elements, indexed 0 to 2.
        ''' </summary>
        Private m_iAnsPtr(2) As Short
        ''' <summary>
        ''' This array has three String elements. Without the constructor's fill, each element would
        ''' be Nothing, the .NET default for a String array element.
        ''' </summary>
        Private m_sLaengsProfKorr(2) As String
        Private m_sLaengsProfKorrPf(2) As String
        Private m_sLaengsProfAussen(2) As String

        ''' <summary>
        ''' Every array field is filled here so a new instance starts with zeros, False and empty
        ''' strings. The echtkoord arrays are filled by the overload without a value.
        ''' </summary>
        Public Sub New()
            ' Each call passes the array returned by a getter. Every getter returns the field
            ' itself, so the arrays handed to Initialize are this instance's own storage and not
            ' copies.
            Utility.Initialize(Me.origx, 0.0F)
            Utility.Initialize(Me.origy, 0.0F)
            Utility.Initialize(Me.x, 0.0F)
            Utility.Initialize(Me.vs, 0.0F)
            Utility.Initialize(Me.eRechBreiteRadius, 0.0F)
            Utility.Initialize(Me.iAnzBefuellt, 0S)
            Utility.Initialize(Me.zamz, 0.0F)
            Utility.Initialize(Me.zasm, 0.0F)
            Utility.Initialize(Me.hobel, 0.0F)
            Utility.Initialize(Me.eZuschnittAE, 0.0F)
            Utility.Initialize(Me.falz, 0.0F)
            Utility.Initialize(Me.bZapfenKorrigieren, False)
            Utility.Initialize(Me.eKorrZapfen, 0.0F)
            Utility.Initialize(Me.eUrRadius, 0.0F)
            Utility.Initialize(Me.bOfwGr180, False)
            Utility.Initialize(Me.bLinksIstAussen, False)
            Utility.Initialize(Me.bKorrFallBogen, False)
            Utility.Initialize(Me.bKorrektur, False)
            Utility.Initialize(Me.bKorrekturGehr, False)
            Utility.Initialize(Me.bLaengsProfKorr, False)
            Utility.Initialize(Me.bLaengsProfKorrPf, False)
            Utility.Initialize(Me.tKorr)
            Utility.Initialize(Me.tKorrGehr)
            Utility.Initialize(Me.iKorrPtr, 0S)
            Utility.Initialize(Me.bSchnittAussen, False)
            Utility.Initialize(Me.bLaengsProfAussen, False)
            Utility.Initialize(Me.bSonderfallBogenGeradeUntenDurch, False)
            Utility.Initialize(Me.bSonderfallBogenGeradeUntenZwischen, False)
            Utility.Initialize(Me.tAnsAussen)
            Utility.Initialize(Me.iAnsPtr, 0S)
            Utility.Initialize(Me.sLaengsProfKorr, String.Empty)
            Utility.Initialize(Me.sLaengsProfKorrPf, String.Empty)
            Utility.Initialize(Me.sLaengsProfAussen, String.Empty)
        End Sub

#Region "Eigenschaften"

        ''' <summary>
        ''' The property passes the value straight through. TMKkorrektur has a property with the
        ''' same name and type, but nothing in these classes links the two.
        ''' </summary>
        Public Property satzart() As Short
            Get
                Return m_satzart
            End Get
            Set(value As Short)
                m_satzart = value
            End Set
        End Property

        Public Property lgtype() As Short
            Get
                Return m_lgtype
            End Get
            Set(value As Short)
                m_lgtype = value
            End Set
        End Property

        Public Property auflage() As Short
            Get
                Return m_auflage
            End Get
            Set(value As Short)
                m_auflage = value
            End Set
        End Property

        Public Property bBgrpSchale() As Boolean
            Get
                Return m_bBgrpSchale
            End Get
            Set(value As Boolean)
                m_bBgrpSchale = value
            End Set
        End Property

        ''' <summary>
        ''' A Char holds one UTF-16 code unit. Under Option Strict a String cannot be assigned here
        ''' implicitly, so callers must supply a single character.
        ''' </summary>
        Public Property kz() As Char
            Get
                Return m_kz
            End Get
            Set(value As Char)
                m_kz = value
            End Set
        End Property

        ''' <summary>
        ''' This is a single Char with no check on which character is stored. Clone copies it as is.
        ''' </summary>
        Public Property gedreht() As Char
            Get
                Return m_gedreht
            End Get
            Set(value As Char)
                m_gedreht = value
            End Set
        End Property

        ''' <summary>
        ''' This is a single Char, stored as given with no validation.
        ''' </summary>
        Public Property bogen() As Char
            Get
                Return m_bogen
            End Get
            Set(value As Char)
                m_bogen = value
            End Set
        End Property

        ''' <summary>
        ''' The flag is stored as given. No method in this class reads it to choose between other
        ''' fields.
        ''' </summary>
        Public Property bNehmeRechBreiten() As Boolean
            Get
                Return m_bNehmeRechBreiten
            End Get
            Set(value As Boolean)
                m_bNehmeRechBreiten = value
            End Set
        End Property

        Public Property iTeilBogen() As Short
            Get
                Return m_iTeilBogen
            End Get
            Set(value As Short)
                m_iTeilBogen = value
            End Set
        End Property

        ''' <summary>
        ''' The check compares only the total Length, so any array of the same rank and element
        ''' count passes. Array.Copy then fills the 3 × 3 storage in row-major order. A different
        ''' rank makes Array.Copy throw.
        ''' </summary>
        Public Property origx() As Single(,)
            Get
                ' The getter returns the stored array itself. A caller writing origx(1, 2) = 5
                ' therefore changes this instance directly, bypassing the setter and its checks.
                Return m_origx
            End Get
            Set(value As Single(,))
                ' Null is rejected before the length test, which would otherwise fail on
                ' value.Length with a NullReferenceException instead of a named argument error.
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' The length test runs before any copying. A rejected value therefore leaves the
                ' stored array untouched, and no partial overwrite can happen.
                If m_origx.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                ' Copying value.Length elements fills every slot, because the lengths were just
                ' shown to be equal.
                Array.Copy(value, m_origx, value.Length)
            End Set
        End Property

        Public Property origy() As Single(,)
            Get
                Return m_origy
            End Get
            Set(value As Single(,))
                If value Is Nothing Then Throw New ArgumentNullException("value")
                If m_origy.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                ' The nine elements are copied in row-major order into the existing 3 × 3 storage.
                ' Any array previously obtained from the getter sees the new values.
                Array.Copy(value, m_origy, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Exactly four values are accepted, because m_x was declared with upper bound 3.
        ''' </summary>
        Public Property x() As Single()
            Get
                Return m_x
            End Get
            Set(value As Single())
                ' Passing the array just obtained from this getter is allowed. Source and target
                ' are then the same array of equal length, Array.Copy handles that overlap, and
                ' the contents stay as they were.
                If value Is Nothing Then Throw New ArgumentNullException("value")
                If m_x.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                ' Only the four element values are taken. The caller keeps its own array, and
                ' later changes to it do not reach this instance.
                Array.Copy(value, m_x, value.Length)
            End Set
        End Property

        Public Property vs() As Single()
            Get
                Return m_vs
            End Get
            Set(value As Single())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                If m_vs.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_vs, value.Length)
            End Set
        End Property

        Public Property eRadius() As Single
            Get
                Return m_eRadius
            End Get
            Set(value As Single)
                m_eRadius = value
            End Set
        End Property

        ''' <summary>
        ''' No unit conversion or range reduction is applied, so the angle value is stored exactly
        ''' as given.
        ''' </summary>
        Public Property eDrehWinkel() As Single
            Get
                Return m_eDrehWinkel
            End Get
            Set(value As Single)
                m_eDrehWinkel = value
            End Set
        End Property

        Public Property breite() As Single
            Get
                Return m_breite
            End Get
            Set(value As Single)
                m_breite = value
            End Set
        End Property

        ''' <summary>
        ''' Exactly two values are accepted, because the upper bound is 1.
        ''' </summary>
        Public Property eRechBreiteRadius() As Single()
            Get
                Return m_eRechBreiteRadius
            End Get
            Set(value As Single())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' Only a two-element array passes. A one-element or three-element input throws
                ' ArgumentOutOfRangeException and leaves both stored values as they were.
                If m_eRechBreiteRadius.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_eRechBreiteRadius, value.Length)
            End Set
        End Property

        Public Property ptr() As Short
            Get
                Return m_ptr
            End Get
            Set(value As Short)
                ' The value is stored with no bound check, so negative numbers are kept as well.
                m_ptr = value
            End Set
        End Property

        Public Property typ() As Char
            Get
                Return m_typ
            End Get
            Set(value As Char)
                m_typ = value
            End Set
        End Property

        ''' <summary>
        ''' The collection passed in is stored itself, so the caller and this instance share it from
        ''' then on.
        ''' </summary>
        Public Property vb() As FixedStringCollection
            Get
                ' After a vb setter call, this returns the same object the caller passed in.
                ' Changes the caller makes to that collection later show here too.
                Return m_vb
            End Get
            Set(value As FixedStringCollection)
                ' Refusing null keeps m_vb non-null from construction on. Clone depends on this
                ' when it calls Me.vb.Clone.
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' Unlike the array setters, this one checks no size. A collection built with
                ' dimensions other than (2, 1) is accepted.
                m_vb = value
            End Set
        End Property

        Public Property iAnzBefuellt() As Short()
            Get
                Return m_iAnzBefuellt
            End Get
            Set(value As Short())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                If m_iAnzBefuellt.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                ' Three Short values are copied into the existing storage, so the array reference
                ' seen by earlier callers stays valid.
                Array.Copy(value, m_iAnzBefuellt, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Needs 12 elements in total, from the 3 × 4 declaration. The same total-length rule as
        ''' origx applies.
        ''' </summary>
        Public Property zamz() As Single(,)
            Get
                Return m_zamz
            End Get
            Set(value As Single(,))
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' The count must be exactly 12. A 3 × 3 input with 9 elements or a 4 × 4 input
                ' with 16 elements is rejected before anything is copied.
                If m_zamz.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_zamz, value.Length)
            End Set
        End Property

        Public Property zasm() As Single(,)
            Get
                Return m_zasm
            End Get
            Set(value As Single(,))
                If value Is Nothing Then Throw New ArgumentNullException("value")
                If m_zasm.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                ' The copy is row-major: value(r, c) goes to flat position r × columns + c of the
                ' input and then to the same flat position in the 3 × 4 storage.
                Array.Copy(value, m_zasm, value.Length)
            End Set
        End Property

        Public Property hobel() As Single()
            Get
                Return m_hobel
            End Get
            Set(value As Single())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                If m_hobel.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                ' Exactly three values are required, and they replace the old ones in place.
                Array.Copy(value, m_hobel, value.Length)
            End Set
        End Property

        Public Property zuschnitt() As Single
            Get
                Return m_zuschnitt
            End Get
            Set(value As Single)
                m_zuschnitt = value
            End Set
        End Property

        Public Property eZuschnittAE() As Single()
            Get
                Return m_eZuschnittAE
            End Get
            Set(value As Single())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                If m_eZuschnittAE.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_eZuschnittAE, value.Length)
            End Set
        End Property

        Public Property falz() As Single(,)
            Get
                Return m_falz
            End Get
            Set(value As Single(,))
                If value Is Nothing Then Throw New ArgumentNullException("value")
                If m_falz.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                ' With a 3 × 3 input, each (i, j) keeps its position. Only a differently shaped
                ' input with nine elements would move values, because the copy is done by flat
                ' position.
                Array.Copy(value, m_falz, value.Length)
            End Set
        End Property

        Public Property bZapfenKorrigieren() As Boolean()
            Get
                Return m_bZapfenKorrigieren
            End Get
            Set(value As Boolean())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                If m_bZapfenKorrigieren.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                ' The Boolean flags are copied element by element. The constructor gave every slot
                ' False, so an instance never set here reports False for indexes 0 to 2.
                Array.Copy(value, m_bZapfenKorrigieren, value.Length)
            End Set
        End Property

        Public Property eKorrZapfen() As Single()
            Get
                Return m_eKorrZapfen
            End Get
            Set(value As Single())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                If m_eKorrZapfen.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_eKorrZapfen, value.Length)
            End Set
        End Property

        Public Property eUrRadius() As Single()
            Get
                Return m_eUrRadius
            End Get
            Set(value As Single())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                If m_eUrRadius.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_eUrRadius, value.Length)
            End Set
        End Property

        Public Property sUrGedreht() As Char
            Get
                Return m_sUrGedreht
            End Get
            Set(value As Char)
                m_sUrGedreht = value
            End Set
        End Property

        Public Property iUrPtr() As Short
            Get
                Return m_iUrPtr
            End Get
            Set(value As Short)
                m_iUrPtr = value
            End Set
        End Property

        Public Property bOfwGr180() As Boolean()
            Get
                Return m_bOfwGr180
            End Get
            Set(value As Boolean())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                If m_bOfwGr180.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                ' The same null, length and in-place copy rules apply as for every other array
                ' setter. A three-element input replaces all three flags.
                Array.Copy(value, m_bOfwGr180, value.Length)
            End Set
        End Property

        Public Property bLinksIstAussen() As Boolean()
            Get
                Return m_bLinksIstAussen
            End Get
            Set(value As Boolean())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                If m_bLinksIstAussen.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_bLinksIstAussen, value.Length)
            End Set
        End Property

        Public Property bKorrFallBogen() As Boolean()
            Get
                Return m_bKorrFallBogen
            End Get
            Set(value As Boolean())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                If m_bKorrFallBogen.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_bKorrFallBogen, value.Length)
            End Set
        End Property

        Public Property bKorrektur() As Boolean()
            Get
                Return m_bKorrektur
            End Get
            Set(value As Boolean())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                If m_bKorrektur.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_bKorrektur, value.Length)
            End Set
        End Property

        Public Property bKorrekturGehr() As Boolean()
            Get
                Return m_bKorrekturGehr
            End Get
            Set(value As Boolean())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                If m_bKorrekturGehr.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_bKorrekturGehr, value.Length)
            End Set
        End Property

        Public Property bLaengsProfKorr() As Boolean()
            Get
                Return m_bLaengsProfKorr
            End Get
            Set(value As Boolean())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                If m_bLaengsProfKorr.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_bLaengsProfKorr, value.Length)
            End Set
        End Property

        Public Property bLaengsProfKorrPf() As Boolean()
            Get
                Return m_bLaengsProfKorrPf
            End Get
            Set(value As Boolean())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                If m_bLaengsProfKorrPf.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_bLaengsProfKorrPf, value.Length)
            End Set
        End Property

        Public Property tKorr() As echtkoord()
            Get
                Return m_tKorr
            End Get
            Set(value As echtkoord())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                If m_tKorr.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                ' For echtkoord elements, Array.Copy copies values if echtkoord is a structure,
                ' but only references if it is a class. In the class case, caller and instance
                ' would then share the element objects.
                Array.Copy(value, m_tKorr, value.Length)
            End Set
        End Property

        Public Property tKorrGehr() As echtkoord()
            Get
                Return m_tKorrGehr
            End Get
            Set(value As echtkoord())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                If m_tKorrGehr.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_tKorrGehr, value.Length)
            End Set
        End Property

        Public Property iKorrPtr() As Short()
            Get
                Return m_iKorrPtr
            End Get
            Set(value As Short())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                If m_iKorrPtr.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                ' Three Short values are required. They are copied in place like the other Short
                ' arrays.
                Array.Copy(value, m_iKorrPtr, value.Length)
            End Set
        End Property

        Public Property bSchnittAussen() As Boolean()
            Get
                Return m_bSchnittAussen
            End Get
            Set(value As Boolean())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                If m_bSchnittAussen.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_bSchnittAussen, value.Length)
            End Set
        End Property

        Public Property bSonderfallBogenGeradeUntenDurch() As Boolean()
            Get
                Return m_bSonderfallBogenGeradeUntenDurch
            End Get
            Set(value As Boolean())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                If m_bSonderfallBogenGeradeUntenDurch.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_bSonderfallBogenGeradeUntenDurch, value.Length)
            End Set
        End Property

        Public Property bSonderfallBogenGeradeUntenZwischen() As Boolean()
            Get
                Return m_bSonderfallBogenGeradeUntenZwischen
            End Get
            Set(value As Boolean())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                If m_bSonderfallBogenGeradeUntenZwischen.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_bSonderfallBogenGeradeUntenZwischen, value.Length)
            End Set
        End Property

        Public Property bLaengsProfAussen() As Boolean()
            Get
                Return m_bLaengsProfAussen
            End Get
            Set(value As Boolean())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                If m_bLaengsProfAussen.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_bLaengsProfAussen, value.Length)
            End Set
        End Property

        Public Property tAnsAussen() As echtkoord()
            Get
                Return m_tAnsAussen
            End Get
            Set(value As echtkoord())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                If m_tAnsAussen.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                ' This setter uses Array.Copy, while Clone uses Utility.Clone for this field.
                ' Setting tAnsAussen is therefore not guaranteed to copy elements the way Clone
                ' does.
                Array.Copy(value, m_tAnsAussen, value.Length)
            End Set
        End Property

        Public Property iAnsPtr() As Short()
            Get
                Return m_iAnsPtr
            End Get
            Set(value As Short())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                If m_iAnsPtr.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_iAnsPtr, value.Length)
            End Set
        End Property

        Public Property sLaengsProfKorr() As String()
            Get
                Return m_sLaengsProfKorr
            End Get
            Set(value As String())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                If m_sLaengsProfKorr.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                ' Only the array reference is checked against null. Individual Nothing elements
                ' are accepted and replace the empty strings the constructor put there.
                Array.Copy(value, m_sLaengsProfKorr, value.Length)
            End Set
        End Property

        Public Property sLaengsProfKorrPf() As String()
            Get
                Return m_sLaengsProfKorrPf
            End Get
            Set(value As String())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                If m_sLaengsProfKorrPf.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_sLaengsProfKorrPf, value.Length)
            End Set
        End Property

        Public Property sLaengsProfAussen() As String()
            Get
                Return m_sLaengsProfAussen
            End Get
            Set(value As String())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                If m_sLaengsProfAussen.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                ' The three strings are copied into the existing array, so an array obtained
                ' earlier from the getter shows them.
                Array.Copy(value, m_sLaengsProfAussen, value.Length)
            End Set
        End Property

#End Region

        ''' <summary>
        ''' The new instance already owns its own arrays from its constructor. Copying into them
        ''' means the clone shares no array with this instance, and writes to one never reach the
        ''' other.
        ''' </summary>
        Public Function Clone() As TMKindex Implements ISimpleCloneable(Of TMKindex).Clone
            ' New runs the full constructor, so ie's arrays already exist with their declared
            ' lengths. Every Array.Copy below writes into arrays of matching size.
            Dim ie As New TMKindex
            ' The scalars go through the setters, which store them without checks, so each value
            ' arrives unchanged.
            ie.satzart = Me.satzart
            ie.lgtype = Me.lgtype
            ie.auflage = Me.auflage
            ie.bBgrpSchale = Me.bBgrpSchale
            ie.kz = Me.kz
            ie.gedreht = Me.gedreht
            ie.bogen = Me.bogen
            ie.bNehmeRechBreiten = Me.bNehmeRechBreiten
            ie.iTeilBogen = Me.iTeilBogen
            ' Both arrays are rank 2 and 3 × 3, so copying all 9 elements by flat position keeps
            ' each (i, j) in place.
            Array.Copy(origx, ie.origx, origx.Length)
            Array.Copy(origy, ie.origy, origy.Length)
            Array.Copy(x, ie.x, x.Length)
            Array.Copy(vs, ie.vs, vs.Length)
            ie.eRadius = Me.eRadius
            ie.eDrehWinkel = Me.eDrehWinkel
            ie.breite = Me.breite
            Array.Copy(eRechBreiteRadius, ie.eRechBreiteRadius, eRechBreiteRadius.Length)
            ie.ptr = Me.ptr
            ie.typ = Me.typ
            ' Assigning Me.vb directly would share the collection, because the vb setter keeps the
            ' reference it is given.
            ie.vb = Me.vb.Clone
            ' From here the same pattern repeats. Each source array's own Length is the count, and
            ' it equals the clone's because both come from the same field declaration.
            Array.Copy(iAnzBefuellt, ie.iAnzBefuellt, iAnzBefuellt.Length)
            ' The 3 × 4 shape is the same on both sides, so all 12 values keep their row and
            ' column.
            Array.Copy(zamz, ie.zamz, zamz.Length)
            Array.Copy(zasm, ie.zasm, zasm.Length)
            Array.Copy(hobel, ie.hobel, hobel.Length)
            ie.zuschnitt = Me.zuschnitt
            Array.Copy(eZuschnittAE, ie.eZuschnittAE, eZuschnittAE.Length)
            Array.Copy(falz, ie.falz, falz.Length)
            Array.Copy(bZapfenKorrigieren, ie.bZapfenKorrigieren, bZapfenKorrigieren.Length)
            Array.Copy(eKorrZapfen, ie.eKorrZapfen, eKorrZapfen.Length)
            Array.Copy(eUrRadius, ie.eUrRadius, eUrRadius.Length)
            ie.sUrGedreht = Me.sUrGedreht
            ie.iUrPtr = Me.iUrPtr
            Array.Copy(bOfwGr180, ie.bOfwGr180, bOfwGr180.Length)
            Array.Copy(bLinksIstAussen, ie.bLinksIstAussen, bLinksIstAussen.Length)
            Array.Copy(bKorrFallBogen, ie.bKorrFallBogen, bKorrFallBogen.Length)
            Array.Copy(bKorrektur, ie.bKorrektur, bKorrektur.Length)
            Array.Copy(bKorrekturGehr, ie.bKorrekturGehr, bKorrekturGehr.Length)
            Array.Copy(bLaengsProfKorr, ie.bLaengsProfKorr, bLaengsProfKorr.Length)
            Array.Copy(bLaengsProfKorrPf, ie.bLaengsProfKorrPf, bLaengsProfKorrPf.Length)
            ' The echtkoord and string arrays go through Utility.Clone rather than Array.Copy.
            Utility.Clone(tKorr, ie.tKorr)
            ' The echtkoord arrays are passed as a pair of source and target, the same way as
            ' tKorr.
            Utility.Clone(tKorrGehr, ie.tKorrGehr)
            Array.Copy(iKorrPtr, ie.iKorrPtr, iKorrPtr.Length)
            Array.Copy(bSchnittAussen, ie.bSchnittAussen, bSchnittAussen.Length)
            Array.Copy(bSonderfallBogenGeradeUntenDurch, ie.bSonderfallBogenGeradeUntenDurch, bSonderfallBogenGeradeUntenDurch.Length)
            Array.Copy(bSonderfallBogenGeradeUntenZwischen, ie.bSonderfallBogenGeradeUntenZwischen, bSonderfallBogenGeradeUntenZwischen.Length)
            Array.Copy(bLaengsProfAussen, ie.bLaengsProfAussen, bLaengsProfAussen.Length)
            Utility.Clone(tAnsAussen, ie.tAnsAussen)
            Array.Copy(iAnsPtr, ie.iAnsPtr, iAnsPtr.Length)
            ' The string arrays are paired in the same way. Each target already exists with three
            ' elements from the constructor.
            Utility.Clone(sLaengsProfKorr, ie.sLaengsProfKorr)
            Utility.Clone(sLaengsProfKorrPf, ie.sLaengsProfKorrPf)
            Utility.Clone(sLaengsProfAussen, ie.sLaengsProfAussen)
            ' Every field listed in the class has now been set on ie. The clone therefore differs
            ' from this instance only in identity and in owning separate arrays and a separate vb
            ' collection.
            Return ie
        End Function

    End Class

#End Region

#Region "TMKkorrektur"

    ''' <summary>
    ''' Correction entry that can be cloned and also turned into bytes and back through
    ''' ITransformable. The byte layout is the field order used in Serialize, Deserialize and
    ''' SizeOf.
    ''' </summary>
    Public NotInheritable Class TMKkorrektur
        Implements ISimpleCloneable(Of TMKkorrektur), ITransformable

        ''' <summary>
        ''' These fields reuse names and types from TMKindex: satzart, lgtype, x, vs, eRadius and
        ''' kz. Nothing here converts between the two classes.
        ''' </summary>
        Private m_satzart As Short
        Private m_lgtype As Short
        ''' <summary>
        ''' The array has four elements, indexed 0 to 3. Deserialize and Serialize handle it as one
        ''' unit between lgtype and vs.
        ''' </summary>
        Private m_x(3) As Single
        ''' <summary>
        ''' This array also has four elements. It sits between x and eRadius in the byte layout.
        ''' </summary>
        Private m_vs(3) As Single
        Private m_eRadius As Single
        Private m_kz As Char
        ''' <summary>
        ''' Reported through Version only. Serialize neither writes it into the bytes nor checks it
        ''' in Deserialize.
        ''' </summary>
        Private Const s_Version As Integer = 1

        ''' <summary>
        ''' Clone uses this constructor, so a new instance starts with x and vs filled before Clone
        ''' copies over them.
        ''' </summary>
        Public Sub New()
            Utility.Initialize(Me.x, 0.0F)
            Utility.Initialize(Me.vs, 0.0F)
        End Sub

        ''' <summary>
        ''' Skips the Utility.Initialize calls of the default constructor. x and vs already exist
        ''' with four elements each from their field declarations and are filled by Deserialize.
        ''' </summary>
        Public Sub New(ByVal transformation As Byte())
            ' If Deserialize throws, the exception leaves the constructor and the caller receives
            ' no instance.
            Me.Deserialize(transformation)
        End Sub

#Region "Eigenschaften"

        Public Property satzart() As Short
            Get
                Return m_satzart
            End Get
            Set(value As Short)
                m_satzart = value
            End Set
        End Property

        Public Property lgtype() As Short
            Get
                Return m_lgtype
            End Get
            Set(value As Short)
                m_lgtype = value
            End Set
        End Property

        ''' <summary>
        ''' The getter returns the live four-element array. The setter accepts only four values and
        ''' copies them in place.
        ''' </summary>
        Public Property x() As Single()
            Get
                Return m_x
            End Get
            Set(value As Single())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                If m_x.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_x, value.Length)
            End Set
        End Property

        Public Property vs() As Single()
            Get
                Return m_vs
            End Get
            Set(value As Single())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                If m_vs.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_vs, value.Length)
            End Set
        End Property

        Public Property eRadius() As Single
            Get
                Return m_eRadius
            End Get
            Set(value As Single)
                m_eRadius = value
            End Set
        End Property

        Public Property kz() As Char
            Get
                Return m_kz
            End Get
            Set(value As Char)
                m_kz = value
            End Set
        End Property

#End Region

#Region "ITransformable"

        ''' <summary>
        ''' The property always returns 1 and reads no instance state.
        ''' </summary>
        Public ReadOnly Property Version() As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        ''' <summary>
        ''' The read order must match the write order in Serialize exactly: satzart, lgtype, x, vs,
        ''' eRadius, kz. If a read fails, the fields read before it keep their new values, and the
        ''' exception passes to the caller.
        ''' </summary>
        Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
            ' The archive wraps the given bytes. Nothing here checks the input for null or length
            ' before the reads start.
            Dim lArchive As New Framework.IO.ArchiveStream(transformation)
            Try
                ' The two Shorts are read first, so their bytes must lead the array.
                Utility.Deserialize(lArchive, satzart)
                Utility.Deserialize(lArchive, lgtype)
                ' x and vs are read after the two Shorts, matching their position in Serialize.
                Utility.Deserialize(lArchive, x)
                Utility.Deserialize(lArchive, vs)
                Utility.Deserialize(lArchive, eRadius)
                ' kz is the last field read. Any bytes left after it are not checked, so a longer
                ' input is accepted as long as the six reads succeed.
                Utility.Deserialize(lArchive, kz)
            Finally
                ' Flush and Close run on success and failure alike, so the archive is closed even
                ' when a read throws.
                lArchive.Flush()
                lArchive.Close()
            End Try
        End Sub

#End Region

#Region "ICloneable"

        ''' <summary>
        ''' Array.Copy into the new instance's own x and vs keeps the copy independent of this
        ''' instance.
        ''' </summary>
        Public Overloads Function Clone() As TMKkorrektur Implements ISimpleCloneable(Of TMKkorrektur).Clone
            ' The default constructor gives ie its own x and vs arrays, so the copies below never
            ' alias this instance's arrays.
            Dim ie As New TMKkorrektur
            ie.satzart = Me.satzart
            ie.lgtype = Me.lgtype
            ' Four values are copied per array. Both sides have that length from the same field
            ' declaration.
            Array.Copy(x, ie.x, x.Length)
            Array.Copy(vs, ie.vs, vs.Length)
            ie.eRadius = Me.eRadius
            ie.kz = Me.kz
            Return ie
        End Function

#End Region

#Region "ISerializable"

        ''' <summary>
        ''' Must list the same fields as Serialize. Serialize uses this total to size the archive it
        ''' writes into.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            ' The total starts at 0 and adds one term per field, in the same order Serialize
            ' writes them. x and vs each contribute the size Utility.SizeOf reports for a
            ' four-element array.
            Dim s As Integer = 0
            s += Utility.SizeOf(satzart)
            s += Utility.SizeOf(lgtype)
            s += Utility.SizeOf(x)
            s += Utility.SizeOf(vs)
            s += Utility.SizeOf(eRadius)
            s += Utility.SizeOf(kz)
            Return s
        End Function

        ''' <summary>
        ''' The write order satzart, lgtype, x, vs, eRadius, kz is what Deserialize reads back.
        ''' Swapping two writes of equal size would load values into the wrong fields.
        ''' </summary>
        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            ' The capacity comes from SizeOf, so a field added here must also be added there.
            Dim lArchive As New Framework.IO.ArchiveStream(Me.SizeOf)
            ' ab stays Nothing until every write has succeeded.
            Dim ab() As Byte = Nothing
            Try
                ' Each field is first turned into bytes by Utility.Serialize, and those bytes are
                ' then appended to the archive in sequence.
                lArchive.WriteBytes(Utility.Serialize(satzart))
                lArchive.WriteBytes(Utility.Serialize(lgtype))
                lArchive.WriteBytes(Utility.Serialize(x))
                lArchive.WriteBytes(Utility.Serialize(vs))
                lArchive.WriteBytes(Utility.Serialize(eRadius))
                lArchive.WriteBytes(Utility.Serialize(kz))
                ' The bytes are taken before the Finally block closes the archive.
                ab = lArchive.ToArray
            Finally
                ' Flush and Close run whether the writes succeed or fail, so the archive opened
                ' above is always closed before the function exits.
                lArchive.Flush()
                lArchive.Close()
            End Try
            ' Reached only when every write succeeded. Otherwise the exception leaves the function
            ' after the archive is closed, and no partial array is returned.
            Return ab
        End Function

#End Region

    End Class

#End Region

End Namespace
