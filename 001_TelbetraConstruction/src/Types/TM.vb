' Holds mutable record types whose main jobs are deep copying and, for some of them, conversion to
' and from byte arrays. Every class implements Clone by building a new instance, copying scalar
' values through its setters and copying array contents element by element, so a clone never
' shares an array with its source. TMKstirnfalz, TMKstirnfertig, TMKstirnkorrlicht and TMKstulp
' also implement ITransformable. In those four, Serialize, Deserialize and SizeOf must handle the
' same fields in the same order, because the byte layout comes only from that order. Array fields
' are allocated once at declaration and are never replaced, so their lengths are fixed.
Imports System.IO
Imports Telbetra.Framework.Extensions
Imports Telbetra.Framework.Interop.Btrieve
Imports Telbetra.Framework.IO

Namespace Types


#Region "TM - Toleranzmodul"

#Region "TMDefinitionen"


    ''' <summary>
    ''' Record with two fixed-length Short arrays and several scalar values; it can be cloned but
    ''' has no byte serialization, so it exists only in memory.
    ''' </summary>
    Public NotInheritable Class TMKlaengsGlasleiste
        Implements ISimpleCloneable(Of TMKlaengsGlasleiste)

#Region "Klaengsglasleiste"

        ''' <summary>
        ''' New Short(1) {} gives an upper bound of 1, so the array has two elements (indices 0 and
        ''' 1), and the iPtr setter accepts only two-element arrays.
        ''' </summary>
        Private m_iPtr() As Short = New Short(1) {}
        ''' <summary>
        ''' Upper bound 2 gives three elements (indices 0 to 2); the iIdxOU setter accepts only
        ''' arrays of exactly that length.
        ''' </summary>
        Private m_iIdxOU() As Short = New Short(2) {}

        ''' <summary>
        ''' Auto-properties without validation accept any value of their type, start at zero or
        ''' False, and are copied one to one by Clone.
        ''' </summary>
        Public Property iSatzart As Short
        Public Property iIdx As Short
        Public Property iAnz As Short
        ''' <summary>
        ''' Zeiger auf nächste GLLSatz bei gleichem Ikon
        ''' </summary>
        ''' <exception cref="ArgumentOutOfRangeException">
        ''' value.Length != Length
        ''' </exception>
        ''' <exception cref="ArgumentNullException">
        ''' in Set, value == null
        ''' </exception>
        Public Property iPtr As Short()
            Get
                ' The getter returns the backing array itself, so a caller writing iPtr(0) = 5
                ' changes this instance directly; only assigning a whole array goes through the
                ' checks in the setter.
                Return m_iPtr
            End Get
            Set(value As Short())
                ' Nothing is rejected first so that the length comparison on the next line never
                ' reads the Length of a null array.
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' The length must match exactly: assigning {1S, 2S} works, but {1S} or {1S, 2S,
                ' 3S} throws. Because m_iPtr is never replaced, it keeps two elements for the
                ' object's whole lifetime.
                If m_iPtr.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                ' Copying the elements instead of storing the reference means later changes to the
                ' caller's array do not reach this instance.
                Array.Copy(value, m_iPtr, value.Length)
            End Set
        End Property
        ''' <summary>
        ''' Länge der GLLSatz
        ''' </summary>
        Public Property iKorr As Short
        ''' <summary>
        ''' Zeiger auf weitere GlLsatz bei mehrteiligem Ikon
        ''' </summary>
        ''' <exception cref="ArgumentOutOfRangeException">
        ''' value.Length != Length
        ''' </exception>
        ''' <exception cref="ArgumentNullException">
        ''' in Set, value == null
        ''' </exception>
        Public Property iIdxOU As Short()
            Get
                ' Like iPtr, this returns the live three-element array, and element writes through
                ' it bypass the setter.
                Return m_iIdxOU
            End Get
            Set(value As Short())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' With a three-element backing array, {0S, 1S, 2S} is accepted and any other
                ' length raises ArgumentOutOfRangeException. The instance is not changed when that
                ' happens, because the copy on the next line never runs.
                If m_iIdxOU.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_iIdxOU, value.Length)
            End Set
        End Property
        Public Property eSortX As Single
        Public Property lLSPnr As Integer
        Public Property iMerk As Short
        Public Property bGeteilt As Boolean

#End Region

        ''' <summary>
        ''' Field initializers run after MyBase.New and before the rest of this body, so both arrays
        ''' already exist at their fixed lengths when they are passed to Utility.Initialize.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            Utility.Initialize(Of Short)(Me.iPtr, 0S)
            Utility.Initialize(Of Short)(Me.iIdxOU, 0S)
        End Sub

#Region "Module-Interface"

        ''' <summary>
        ''' Erstellt eine tiefe Kopie dieser Instanz
        ''' </summary>
        ''' <returns>Eine neue Instanz des Typs TMKlaengsGlasleiste.</returns>
        Public Function Clone() As TMKlaengsGlasleiste Implements ISimpleCloneable(Of TMKlaengsGlasleiste).Clone

            ' The object initializer first runs the default constructor, so the clone's arrays are
            ' allocated and initialized, and then assigns each scalar property through its setter.
            Dim clonedInstance As New TMKlaengsGlasleiste() With
            {
                .iSatzart = Me.iSatzart,
                .iIdx = Me.iIdx,
                .iAnz = Me.iAnz,
                .iKorr = Me.iKorr,
                .eSortX = Me.eSortX,
                .lLSPnr = Me.lLSPnr,
                .iMerk = Me.iMerk,
                .bGeteilt = Me.bGeteilt
            }

            ' Both instances get their arrays from the same field initializers, so Me.iPtr.Length
            ' always equals the clone's length and Array.Copy cannot overrun. After the copy,
            ' changing an element in one instance leaves the other unchanged.
            Array.Copy(Me.iPtr, clonedInstance.iPtr, Me.iPtr.Length)
            Array.Copy(Me.iIdxOU, clonedInstance.iIdxOU, Me.iIdxOU.Length)

            ' Every field of the class has been transferred at this point: eight scalars through
            ' the initializer and both arrays through Array.Copy.
            Return clonedInstance

        End Function

#End Region

    End Class

    ''' <summary>
    ''' Record with two four-element Single arrays, scalar geometry values and a string that is
    ''' never Nothing; it can be cloned but has no byte serialization.
    ''' </summary>
    Public NotInheritable Class TMKzusatzfertig
        Implements ISimpleCloneable(Of TMKzusatzfertig)

#Region "TMKzusatzfertig"

        ''' <summary>
        ''' Upper bound 3 gives four elements, so eX and eVs both need arrays of length 4 when
        ''' assigned whole.
        ''' </summary>
        Private m_eX() As Single = New Single(3) {}
        Private m_eVs() As Single = New Single(3) {}
        ''' <summary>
        ''' Starting at String.Empty, combined with the setter's null check, guarantees that
        ''' sEndprofil never returns Nothing, and that Clone's assignment of it cannot throw.
        ''' </summary>
        Private m_sEndProfil As String = String.Empty

        Public Property iSatzart As Short
        ''' <summary>
        ''' X-Position
        ''' </summary>
        Public Property eX As Single()
            Get
                ' Returns the live array; writing eX(3) changes this instance without any length
                ' or null check.
                Return m_eX
            End Get
            Set(value As Single())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' For example, assigning New Single(3) {} (four elements) succeeds, while New
                ' Single(2) {} (three elements) throws and leaves m_eX unchanged.
                If m_eX.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_eX, value.Length)
            End Set
        End Property
        ''' <summary>
        ''' Senkrechtversatz
        ''' </summary>
        Public Property eVs As Single()
            Get
                Return m_eVs
            End Get
            Set(value As Single())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' Same length rule as eX: exactly four elements, or ArgumentOutOfRangeException.
                If m_eVs.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_eVs, value.Length)
            End Set
        End Property
        ''' <summary>
        ''' Radius
        ''' </summary>
        Public Property eRadius As Single
        ''' <summary>
        ''' X-Position Bearbeitungsmitte
        ''' </summary>
        Public Property eMpx As Single
        ''' <summary>
        ''' Y-Position Bearbeitungsmitte
        ''' </summary>
        Public Property eMpy As Single
        ''' <summary>
        ''' Drehrichtung (1=gegenUhrzeiger,2=Uhrzeiger)
        ''' </summary>
        Public Property iDrehRichtung As Short
        ''' <summary>
        ''' Art der Seite (1=Uni,3=gleich,5=davor)
        ''' </summary>
        Public Property iArtSeite As Short
        ''' <summary>
        ''' Profil Endstreifen (bzw. Profil-Endabdeckung) im ERP-System Admin
        ''' </summary>
        ''' <exception cref="ArgumentNullException">
        ''' in Set, value == null
        ''' </exception>
        Public Property sEndprofil As String
            Get
                Return m_sEndProfil
            End Get
            Set(value As String)
                ' An empty string is accepted; only Nothing is refused, which keeps the field's
                ' non-null invariant.
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sEndProfil = value
            End Set
        End Property

#End Region

        Public Sub New()
            MyBase.New()
            ' The arrays come from the field initializers and exist before this call, so no
            ' Nothing array reaches Utility.Initialize.
            Utility.Initialize(Of Single)(Me.eX, 0.0F)
            Utility.Initialize(Of Single)(Me.eVs, 0.0F)
        End Sub

#Region "Module-Interface"

        ''' <summary>
        ''' Erstellt eine tiefe Kopie dieser Instanz
        ''' </summary>
        ''' <returns>Eine neue Instanz des Typs TMKzusatzfertig.</returns>
        Public Function Clone() As TMKzusatzfertig Implements ISimpleCloneable(Of TMKzusatzfertig).Clone

            ' sEndprofil is copied as a reference to the same string. Because .NET strings are
            ' immutable, neither instance can change the other through it.
            Dim clonedInstance As New TMKzusatzfertig() With
            {
                .iSatzart = Me.iSatzart,
                .eRadius = Me.eRadius,
                .eMpx = Me.eMpx,
                .eMpy = Me.eMpy,
                .iDrehRichtung = Me.iDrehRichtung,
                .iArtSeite = Me.iArtSeite,
                .sEndprofil = Me.sEndprofil
            }

            ' Element-wise copies into the clone's own four-element arrays, so later writes to
            ' Me.eX or Me.eVs do not show up in the clone.
            Array.Copy(Me.eX, clonedInstance.eX, Me.eX.Length)
            Array.Copy(Me.eVs, clonedInstance.eVs, Me.eVs.Length)

            Return clonedInstance

        End Function

#End Region

    End Class

    ''' <summary>
    ''' Stirnkopie Löschfalz (max. QS165,200,300, postformt verschieden)
    ''' </summary>
    Public NotInheritable Class TMKstirnfalz
        Implements ISimpleCloneable(Of TMKstirnfalz), ITransformable

#Region "TMKstirnfalz"

        ''' <summary>
        ''' Explicit backing fields. satzart and lgtype come first in the serialized layout, before
        ''' the two arrays.
        ''' </summary>
        Private m_satzart As Short
        Private m_lgtype As Short
        ''' <summary>
        ''' Upper bound 2 gives three elements for both x and vs. That length is part of the byte
        ''' layout, because both arrays are serialized in full.
        ''' </summary>
        Private m_x() As Single = New Single(2) {}
        Private m_vs() As Single = New Single(2) {}

#Region "Version"

        ''' <summary>
        ''' Version 1
        ''' </summary>
        Private Const s_Version As Integer = 1

#End Region

        ''' <summary>
        ''' Plain pass-through with no range check. Any Short value is stored, and Serialize writes
        ''' it unchanged.
        ''' </summary>
        Public Property satzart As Short
            Get
                Return m_satzart
            End Get
            Set(value As Short)
                m_satzart = value
            End Set
        End Property

        Public Property lgtype As Short
            Get
                Return m_lgtype
            End Get
            Set(value As Short)
                m_lgtype = value
            End Set
        End Property

        ''' <summary>
        ''' Erhält/setzt die X-Werte.
        ''' </summary>
        ''' <value>Ein Array mit X-Werten.</value>
        ''' <exception cref="ArgumentNullException">
        ''' in Set, value == null
        ''' </exception>
        ''' <exception cref="ArgumentOutOfRangeException">
        ''' value.Length != Length
        ''' </exception>
        Public Property x As Single()
            Get
                ' The getter exposes the backing array, so element writes by callers change both
                ' this instance and what the next Serialize call emits.
                Return m_x
            End Get
            Set(value As Single())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' A three-element array is required. For example, {1.0F, 2.0F, 3.0F} is copied in,
                ' while a two-element array throws before anything is changed.
                If m_x.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_x, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Erhält/setzt die Vs-Werte.
        ''' </summary>
        ''' <value>Ein Array mit Vs-Werten.</value>
        ''' <exception cref="ArgumentNullException">
        ''' in Set, value == null
        ''' </exception>
        ''' <exception cref="ArgumentOutOfRangeException">
        ''' value.Length != Length
        ''' </exception>
        Public Property vs As Single()
            Get
                Return m_vs
            End Get
            Set(value As Single())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                If m_vs.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_vs, value.Length)
            End Set
        End Property

#End Region

#Region "Module-Interface"

        ''' <summary>
        ''' Erstellt eine tiefe Kopie dieser Instanz
        ''' </summary>
        ''' <returns>Eine neue Instanz des Typs TMKstirnfalz.</returns>
        Public Function Clone() As TMKstirnfalz Implements ISimpleCloneable(Of TMKstirnfalz).Clone

            ' Only satzart and lgtype are scalars here. The arrays are filled afterwards into the
            ' arrays the new instance allocated for itself.
            Dim clonedInstance As New TMKstirnfalz() With
            {
                .satzart = Me.satzart,
                .lgtype = Me.lgtype
            }

            ' Array.Copy into the clone's own three-element arrays keeps the two instances
            ' independent.
            Array.Copy(Me.x, clonedInstance.x, Me.x.Length)
            Array.Copy(Me.vs, clonedInstance.vs, Me.vs.Length)

            Return clonedInstance

        End Function

#End Region

        ''' <summary>
        ''' The default constructor runs Utility.Initialize on both arrays; the byte-array
        ''' constructor below relies on Deserialize instead.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            Utility.Initialize(Of Single)(Me.x, 0.0F)
            Utility.Initialize(Of Single)(Me.vs, 0.0F)
        End Sub

        ''' <summary>
        ''' The arrays already exist from the field initializers when Deserialize runs, because
        ''' those initializers execute right after MyBase.New.
        ''' </summary>
        Public Sub New(ByVal transformation As Byte())
            MyBase.New()
            ' Any exception thrown while reading the bytes propagates out of the constructor, so
            ' the caller never receives a partly built object.
            Deserialize(transformation)
        End Sub

#Region "TMKstirnfalz"

#Region "ITransformable"

        ''' <summary>
        ''' Returns the constant 1. Serialize never writes this number into the bytes, so a byte
        ''' array carries no marker of the layout that produced it.
        ''' </summary>
        Public ReadOnly Property Version As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        ''' <summary>
        ''' Reads satzart, lgtype, x and vs in exactly the order Serialize writes them. Moving any
        ''' one of these lines without matching Serialize would shift every field after it.
        ''' </summary>
        Public Sub Deserialize(ByVal transformation As Byte()) Implements ITransformable.Deserialize

            ' The incoming bytes are wrapped in an ArchiveStream, and the Utility.Deserialize
            ' calls read from it in sequence.
            Dim stream As New ArchiveStream(transformation)

            Try
                Utility.Deserialize(Of Short)(stream, satzart)
                Utility.Deserialize(Of Short)(stream, lgtype)
                Utility.Deserialize(Of Single)(stream, x)
                Utility.Deserialize(Of Single)(stream, vs)
            Finally
                ' The Finally block flushes and closes the stream even when a read fails; the
                ' exception itself still reaches the caller.
                stream.Flush()
                stream.Close()
            End Try

        End Sub

        ''' <summary>
        ''' Adds up Utility.SizeOf for the same four fields that Serialize writes. If a field is
        ''' added or removed, this method, Serialize and Deserialize must all change together.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf

            Dim Size As Integer = 0
            Size += Utility.SizeOf(Of Short)(satzart)
            Size += Utility.SizeOf(Of Short)(lgtype)
            Size += Utility.SizeOf(Of Single)(x)
            Size += Utility.SizeOf(Of Single)(vs)
            Return Size

        End Function

        ''' <summary>
        ''' Builds the byte image by creating an ArchiveStream from the SizeOf total and then
        ''' appending each field's bytes in declaration order.
        ''' </summary>
        Public Function Serialize() As Byte() Implements ITransformable.Serialize

            Dim stream As New ArchiveStream(SizeOf)
            Dim buffer As Byte() = Nothing

            Try

                stream.WriteBytes(Utility.Serialize(Of Short)(satzart))
                stream.WriteBytes(Utility.Serialize(Of Short)(lgtype))
                stream.WriteBytes(Utility.Serialize(Of Single)(x))
                stream.WriteBytes(Utility.Serialize(Of Single)(vs))
                ' The bytes are captured with ToArray inside the Try block, before the Finally
                ' block closes the stream.
                buffer = stream.ToArray()

            Finally
                stream.Flush()
                stream.Close()
            End Try

            ' buffer can only still be Nothing if an exception occurred, and in that case this
            ' line is not reached, so callers always get an array.
            Return buffer

        End Function

#End Region

#End Region

    End Class

    ''' <summary>
    ''' Stirnfertig
    ''' </summary>
    Public NotInheritable Class TMKstirnfertig
        Implements ISimpleCloneable(Of TMKstirnfertig), ITransformable

#Region "TMKstirnfertig"

        ''' <summary>
        ''' Same leading layout as TMKstirnfalz (satzart, lgtype, x, vs), followed by three more
        ''' three-element Single arrays.
        ''' </summary>
        Private m_satzart As Short
        Private m_lgtype As Short
        Private m_x() As Single = New Single(2) {}
        Private m_vs() As Single = New Single(2) {}
        ''' <summary>
        ''' anlhom, anlfem and awinkel each hold three elements, because an upper bound of 2 means
        ''' indices 0 to 2.
        ''' </summary>
        Private m_anlhom() As Single = New Single(2) {}
        Private m_anlfem() As Single = New Single(2) {}
        Private m_awinkel() As Single = New Single(2) {}

#Region "Version"

        ''' <summary>
        ''' Version 1
        ''' </summary>
        Private Const s_Version As Integer = 1

#End Region

        Public Property satzart As Short
            Get
                Return m_satzart
            End Get
            Set(value As Short)
                m_satzart = value
            End Set
        End Property

        Public Property lgtype As Short
            Get
                Return m_lgtype
            End Get
            Set(value As Short)
                m_lgtype = value
            End Set
        End Property

        ''' <summary>
        ''' Erhält/setzt die X-Werte.
        ''' </summary>
        ''' <value>Ein Array mit X-Werten.</value>
        ''' <exception cref="ArgumentNullException">
        ''' in Set, value == null
        ''' </exception>
        ''' <exception cref="ArgumentOutOfRangeException">
        ''' value.Length != Length
        ''' </exception>
        Public Property x As Single()
            Get
                Return m_x
            End Get
            Set(value As Single())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                If m_x.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_x, value.Length)
            End Set
        End Property
        ''' <summary>
        ''' Erhält/setzt die Vs-Werte.
        ''' </summary>
        ''' <value>Ein Array mit Vs-Werten.</value>
        ''' <exception cref="ArgumentNullException">
        ''' in Set, value == null
        ''' </exception>
        ''' <exception cref="ArgumentOutOfRangeException">
        ''' value.Length != Length
        ''' </exception>
        Public Property vs As Single()
            Get
                Return m_vs
            End Get
            Set(value As Single())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                If m_vs.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_vs, value.Length)
            End Set
        End Property
        ''' <summary>
        ''' Erhält/setzt die Anlhom-Werte.
        ''' </summary>
        ''' <value>Ein Array mit Anlhom-Werten.</value>
        ''' <exception cref="ArgumentNullException">
        ''' in Set, value == null
        ''' </exception>
        ''' <exception cref="ArgumentOutOfRangeException">
        ''' value.Length != Length
        ''' </exception>
        Public Property anlhom As Single()
            Get
                ' Returns the live array; only whole-array assignment is length-checked.
                Return m_anlhom
            End Get
            Set(value As Single())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                If m_anlhom.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_anlhom, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Erhält/setzt die Anlfem-Werte.
        ''' </summary>
        ''' <value>Ein Array mit Anlfem-Werten.</value>
        ''' <exception cref="ArgumentNullException">
        ''' in Set, value == null
        ''' </exception>
        ''' <exception cref="ArgumentOutOfRangeException">
        ''' value.Length != Length
        ''' </exception>
        Public Property anlfem As Single()
            Get
                Return m_anlfem
            End Get
            Set(value As Single())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                If m_anlfem.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_anlfem, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Follows the same contract as the other arrays: Nothing is rejected, any length other
        ''' than three throws, and valid values are copied rather than referenced.
        ''' </summary>
        Public Property awinkel As Single()
            Get
                Return m_awinkel
            End Get
            Set(value As Single())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                If m_awinkel.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_awinkel, value.Length)
            End Set
        End Property

#End Region

#Region "Module-Interface"

        ''' <summary>
        ''' Erstellt eine tiefe Kopie dieser Instanz
        ''' </summary>
        ''' <returns>Eine neue Instanz des Typs TMKstirnfertig.</returns>
        Public Function Clone() As TMKstirnfertig Implements ISimpleCloneable(Of TMKstirnfertig).Clone
            ' The two scalars are set in the initializer, and the five arrays are then copied into
            ' the clone's own freshly allocated arrays.
            Dim clonedInstance As New TMKstirnfertig() With
            {
                .satzart = Me.satzart,
                .lgtype = Me.lgtype
            }

            ' All five arrays have three elements in both instances, so each Array.Copy transfers
            ' exactly three values.
            Array.Copy(Me.x, clonedInstance.x, Me.x.Length)
            Array.Copy(Me.vs, clonedInstance.vs, Me.vs.Length)
            Array.Copy(Me.anlhom, clonedInstance.anlhom, Me.anlhom.Length)
            Array.Copy(Me.anlfem, clonedInstance.anlfem, Me.anlfem.Length)
            Array.Copy(Me.awinkel, clonedInstance.awinkel, Me.awinkel.Length)

            Return clonedInstance

        End Function

#End Region

        ''' <summary>
        ''' Runs Utility.Initialize on each of the five arrays; all of them already exist from their
        ''' field initializers.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            Utility.Initialize(Of Single)(Me.x, 0.0F)
            Utility.Initialize(Of Single)(Me.vs, 0.0F)
            Utility.Initialize(Of Single)(Me.anlhom, 0.0F)
            Utility.Initialize(Of Single)(Me.anlfem, 0.0F)
            Utility.Initialize(Of Single)(Me.awinkel, 0.0F)
        End Sub

        ''' <summary>
        ''' Skips Utility.Initialize and fills every field from the given bytes through Deserialize.
        ''' </summary>
        Public Sub New(ByVal transformation As Byte())
            MyBase.New()
            Deserialize(transformation)
        End Sub

#Region "TMKstirnfertig"

#Region "ITransformable"

        Public ReadOnly Property Version As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        ''' <summary>
        ''' The read order is satzart, lgtype, x, vs, anlhom, anlfem, awinkel, and it must stay
        ''' identical to the write order in Serialize.
        ''' </summary>
        Public Sub Deserialize(ByVal transformation As Byte()) Implements ITransformable.Deserialize

            Dim stream As New ArchiveStream(transformation)

            Try
                Utility.Deserialize(Of Short)(stream, satzart)
                Utility.Deserialize(Of Short)(stream, lgtype)
                Utility.Deserialize(Of Single)(stream, x)
                Utility.Deserialize(Of Single)(stream, vs)
                Utility.Deserialize(Of Single)(stream, anlhom)
                Utility.Deserialize(Of Single)(stream, anlfem)
                Utility.Deserialize(Of Single)(stream, awinkel)
            Finally
                stream.Flush()
                stream.Close()
            End Try

        End Sub

        ''' <summary>
        ''' Sums the sizes of the seven fields in serialization order; the result is passed to
        ''' ArchiveStream in Serialize.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf

            Dim Size As Integer = 0
            Size += Utility.SizeOf(Of Short)(satzart)
            Size += Utility.SizeOf(Of Short)(lgtype)
            Size += Utility.SizeOf(Of Single)(x)
            Size += Utility.SizeOf(Of Single)(vs)
            Size += Utility.SizeOf(Of Single)(anlhom)
            Size += Utility.SizeOf(Of Single)(anlfem)
            Size += Utility.SizeOf(Of Single)(awinkel)
            Return Size

        End Function

        ''' <summary>
        ''' Writes the same seven fields in the same order that Deserialize reads, then captures the
        ''' bytes before closing the stream.
        ''' </summary>
        Public Function Serialize() As Byte() Implements ITransformable.Serialize

            Dim stream As New ArchiveStream(SizeOf)
            Dim buffer As Byte() = Nothing

            Try

                stream.WriteBytes(Utility.Serialize(Of Short)(satzart))
                stream.WriteBytes(Utility.Serialize(Of Short)(lgtype))
                stream.WriteBytes(Utility.Serialize(Of Single)(x))
                stream.WriteBytes(Utility.Serialize(Of Single)(vs))
                stream.WriteBytes(Utility.Serialize(Of Single)(anlhom))
                stream.WriteBytes(Utility.Serialize(Of Single)(anlfem))
                stream.WriteBytes(Utility.Serialize(Of Single)(awinkel))
                buffer = stream.ToArray()

            Finally
                stream.Flush()
                stream.Close()
            End Try

            Return buffer

        End Function

#End Region

#End Region

    End Class

    ''' <summary>
    ''' Stirnkorrektur für Zeichenmodul
    ''' </summary>
    Public NotInheritable Class TMKstirnkorrlicht
        Implements ISimpleCloneable(Of TMKstirnkorrlicht), ITransformable

#Region "TMKstirnkorrlicht"

        ''' <summary>
        ''' Layout: satzart, lgtype, the three-element x and vs arrays, then the three scalar
        ''' Singles schlitz, zapfen and zakurz.
        ''' </summary>
        Private m_satzart As Short
        Private m_lgtype As Short
        Private m_x() As Single = New Single(2) {}
        Private m_vs() As Single = New Single(2) {}
        Private m_schlitz As Single
        Private m_zapfen As Single
        Private m_zakurz As Single

#Region "Version"

        ''' <summary>
        ''' Version 1
        ''' </summary>
        Private Const s_Version As Integer = 1

#End Region

        Public Property satzart As Short
            Get
                Return m_satzart
            End Get
            Set(value As Short)
                m_satzart = value
            End Set
        End Property

        Public Property lgtype As Short
            Get
                Return m_lgtype
            End Get
            Set(value As Short)
                m_lgtype = value
            End Set
        End Property

        ''' <summary>
        ''' Erhält/setzt die X-Werte.
        ''' </summary>
        ''' <value>Ein Array mit X-Werten.</value>
        ''' <exception cref="ArgumentNullException">
        ''' in Set, value == null
        ''' </exception>
        ''' <exception cref="ArgumentOutOfRangeException">
        ''' value.Length != Length
        ''' </exception>
        Public Property x As Single()
            Get
                Return m_x
            End Get
            Set(value As Single())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                If m_x.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_x, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Erhält/setzt die Vs-Werte.
        ''' </summary>
        ''' <value>Ein Array mit Vs-Werten.</value>
        ''' <exception cref="ArgumentNullException">
        ''' in Set, value == null
        ''' </exception>
        ''' <exception cref="ArgumentOutOfRangeException">
        ''' value.Length != Length
        ''' </exception>
        Public Property vs As Single()
            Get
                Return m_vs
            End Get
            Set(value As Single())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                If m_vs.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_vs, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Schlitztiefe
        ''' </summary>
        Public Property schlitz As Single
            Get
                ' Plain pass-through of a Single; serialized after both arrays and before zapfen.
                Return m_schlitz
            End Get
            Set(value As Single)
                m_schlitz = value
            End Set
        End Property

        ''' <summary>
        ''' Zapfentiefe
        ''' </summary>
        Public Property zapfen As Single
            Get
                Return m_zapfen
            End Get
            Set(value As Single)
                m_zapfen = value
            End Set
        End Property

        ''' <summary>
        ''' Zakurztiefe
        ''' </summary>
        Public Property zakurz As Single
            Get
                Return m_zakurz
            End Get
            Set(value As Single)
                m_zakurz = value
            End Set
        End Property

#End Region

#Region "Module-Interface"

        ''' <summary>
        ''' Erstellt eine tiefe Kopie dieser Instanz
        ''' </summary>
        ''' <returns>Eine neue Instanz des Typs TMKstirnkorrlicht.</returns>
        Public Function Clone() As TMKstirnkorrlicht Implements ISimpleCloneable(Of TMKstirnkorrlicht).Clone

            ' All five scalars go through the initializer, so the clone's only array work is the
            ' two Array.Copy calls below.
            Dim clonedInstance As New TMKstirnkorrlicht() With
            {
                .satzart = Me.satzart,
                .lgtype = Me.lgtype,
                .schlitz = Me.schlitz,
                .zapfen = Me.zapfen,
                .zakurz = Me.zakurz
            }

            ' Both arrays have three elements on each side, so the copies are exact and leave the
            ' two instances independent.
            Array.Copy(Me.x, clonedInstance.x, Me.x.Length)
            Array.Copy(Me.vs, clonedInstance.vs, Me.vs.Length)

            Return clonedInstance

        End Function

#End Region

        ''' <summary>
        ''' Only the arrays need Utility.Initialize; the three Single backing fields start at 0.0 by
        ''' language default.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            Utility.Initialize(Of Single)(Me.x, 0.0F)
            Utility.Initialize(Of Single)(Me.vs, 0.0F)
        End Sub

        ''' <summary>
        ''' Creates the arrays through field initializers and then reads every field from the bytes.
        ''' </summary>
        Public Sub New(ByVal transformation As Byte())
            MyBase.New()
            Deserialize(transformation)
        End Sub

#Region "TMKstirnkorrlicht"

#Region "ITransformable"

        Public ReadOnly Property Version As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        ''' <summary>
        ''' The read order is satzart, lgtype, x, vs, schlitz, zapfen, zakurz, and it must match the
        ''' write order in Serialize.
        ''' </summary>
        Public Sub Deserialize(ByVal transformation As Byte()) Implements ITransformable.Deserialize
            Dim da As New ArchiveStream(transformation)
            Try

                Utility.Deserialize(Of Short)(da, satzart)
                Utility.Deserialize(Of Short)(da, lgtype)
                Utility.Deserialize(Of Single)(da, x)
                Utility.Deserialize(Of Single)(da, vs)
                ' The scalar Singles are read after both arrays, so their position in the bytes
                ' depends on the sizes Utility gives the two arrays.
                Utility.Deserialize(Of Single)(da, schlitz)
                Utility.Deserialize(Of Single)(da, zapfen)
                Utility.Deserialize(Of Single)(da, zakurz)

            Finally
                ' Flushing and closing happen in Finally, so the stream is closed whether or not
                ' the reads succeed.
                da.Flush()
                da.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Adds up the sizes of the seven fields in serialization order; the result is handed to
        ''' the ArchiveStream in Serialize.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Dim eSize As Integer = 0

            eSize += Utility.SizeOf(Of Short)(satzart)
            eSize += Utility.SizeOf(Of Short)(lgtype)
            eSize += Utility.SizeOf(Of Single)(x)
            eSize += Utility.SizeOf(Of Single)(vs)
            eSize += Utility.SizeOf(Of Single)(schlitz)
            eSize += Utility.SizeOf(Of Single)(zapfen)
            eSize += Utility.SizeOf(Of Single)(zakurz)
            Return eSize
        End Function

        ''' <summary>
        ''' Writes the seven fields in the order Deserialize expects, and captures the result with
        ''' ToArray before the Finally block closes the stream.
        ''' </summary>
        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim da As New ArchiveStream(SizeOf)
            Dim data As Byte() = Nothing
            Try
                da.WriteBytes(Utility.Serialize(Of Short)(satzart))
                da.WriteBytes(Utility.Serialize(Of Short)(lgtype))
                da.WriteBytes(Utility.Serialize(Of Single)(x))
                da.WriteBytes(Utility.Serialize(Of Single)(vs))
                da.WriteBytes(Utility.Serialize(Of Single)(schlitz))
                da.WriteBytes(Utility.Serialize(Of Single)(zapfen))
                da.WriteBytes(Utility.Serialize(Of Single)(zakurz))
                data = da.ToArray()
            Finally
                da.Flush()
                da.Close()
            End Try
            ' data is assigned on the success path; on failure the exception leaves the method
            ' before this line.
            Return data
        End Function

#End Region

#End Region

    End Class

    ''' <summary>
    ''' Stirnlschnittfertigung für Zeichnungsübertrag
    ''' </summary>
    Public NotInheritable Class TMKstirnlicht
        Implements ISimpleCloneable(Of TMKstirnlicht)

#Region "TMKstirnlicht"

        ''' <summary>
        ''' This class implements only ISimpleCloneable, so none of its fields, including the Char
        ''' and String fields, take part in any byte conversion.
        ''' </summary>
        Private m_satzart As Short
        Private m_lgtype As Short
        ''' <summary>
        ''' Char fields start as ChrW(0) until assigned, and Clone copies that value unchanged.
        ''' </summary>
        Private m_bogen As Char
        Private m_sBogenTyp As Char
        ''' <summary>
        ''' Upper bound 3 gives four elements for x and vs, unlike the three-element arrays of the
        ''' ITransformable stirn classes.
        ''' </summary>
        Private m_x() As Single = New Single(3) {}
        Private m_vs() As Single = New Single(3) {}
        Private m_eRadius As Single
        Private m_schlitz As Single
        Private m_zapfen As Single
        Private m_zakurz As Single

        Private m_eBL As Single
        Private m_iUrPtr As Short
        ''' <summary>
        ''' Set to String.Empty here and guarded against Nothing in the setter, so sEndprofil is
        ''' never Nothing.
        ''' </summary>
        Private m_sEndProfil As String = String.Empty

        Public Property satzart As Short
            Get
                Return m_satzart
            End Get
            Set(value As Short)
                m_satzart = value
            End Set
        End Property

        Public Property lgtype As Short
            Get
                Return m_lgtype
            End Get
            Set(value As Short)
                m_lgtype = value
            End Set
        End Property

        Public Property bogen As Char
            Get
                Return m_bogen
            End Get
            Set(value As Char)
                m_bogen = value
            End Set
        End Property

        Public Property sBogenTyp As Char
            Get
                Return m_sBogenTyp
            End Get
            Set(value As Char)
                m_sBogenTyp = value
            End Set
        End Property

        ''' <summary>
        ''' Erhält/setzt die X-Werte.
        ''' </summary>
        ''' <value>Ein Array mit X-Werten.</value>
        ''' <exception cref="ArgumentNullException">
        ''' in Set, value == null
        ''' </exception>
        ''' <exception cref="ArgumentOutOfRangeException">
        ''' value.Length != Length
        ''' </exception>
        Public Property x As Single()
            Get
                ' Returns the live four-element array; writes to elements are not checked.
                Return m_x
            End Get
            Set(value As Single())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' Exactly four elements are required; a three-element array such as one copied
                ' from TMKstirnfalz.x would throw here.
                If m_x.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_x, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Erhält/setzt die Vs-Werte.
        ''' </summary>
        ''' <value>Ein Array mit Vs-Werten.</value>
        ''' <exception cref="ArgumentNullException">
        ''' in Set, value == null
        ''' </exception>
        ''' <exception cref="ArgumentOutOfRangeException">
        ''' value.Length != Length
        ''' </exception>
        Public Property vs As Single()
            Get
                Return m_vs
            End Get
            Set(value As Single())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                If m_vs.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_vs, value.Length)
            End Set
        End Property

        Public Property eRadius As Single
            Get
                Return m_eRadius
            End Get
            Set(value As Single)
                m_eRadius = value
            End Set
        End Property

        Public Property schlitz As Single
            Get
                Return m_schlitz
            End Get
            Set(value As Single)
                m_schlitz = value
            End Set
        End Property

        Public Property zapfen As Single
            Get
                Return m_zapfen
            End Get
            Set(value As Single)
                m_zapfen = value
            End Set
        End Property

        Public Property zakurz As Single
            Get
                Return m_zakurz
            End Get
            Set(value As Single)
                m_zakurz = value
            End Set
        End Property

        Public Property eBL As Single
            Get
                Return m_eBL
            End Get
            Set(value As Single)
                m_eBL = value
            End Set
        End Property

        ''' <summary>
        ''' Zeiger auf Urprofil (in MDLink)
        ''' </summary>
        Public Property iUrPtr As Short
            Get
                Return m_iUrPtr
            End Get
            Set(value As Short)
                m_iUrPtr = value
            End Set
        End Property

        ''' <summary>
        ''' Profil Endstreifen (bzw. Profil-Endabdeckung) im ERP-System Admin
        ''' </summary>
        ''' <exception cref="ArgumentNullException">
        ''' in Set, value == null
        ''' </exception>
        Public Property sEndprofil As String
            Get
                Return m_sEndProfil
            End Get
            Set(value As String)
                ' Refuses Nothing and accepts an empty string, which keeps the non-null invariant
                ' that Clone relies on.
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sEndProfil = value
            End Set
        End Property

#End Region

#Region "Module-Interface"

        ''' <summary>
        ''' Erstellt eine tiefe Kopie dieser Instanz
        ''' </summary>
        ''' <returns>Eine neue Instanz des Typs TMKstirnlicht.</returns>
        Public Function Clone() As TMKstirnlicht Implements ISimpleCloneable(Of TMKstirnlicht).Clone

            ' Copies all eleven scalar and string properties through their setters; the string is
            ' shared by reference, which is harmless because .NET strings are immutable.
            Dim clonedInstance As New TMKstirnlicht() With
            {
                .satzart = Me.satzart,
                .lgtype = Me.lgtype,
                .bogen = Me.bogen,
                .sBogenTyp = Me.sBogenTyp,
                .eRadius = Me.eRadius,
                .schlitz = Me.schlitz,
                .zapfen = Me.zapfen,
                .zakurz = Me.zakurz,
                .eBL = Me.eBL,
                .iUrPtr = Me.iUrPtr,
                .sEndprofil = Me.sEndprofil
            }

            ' Each copy moves four elements into the clone's own arrays.
            Array.Copy(Me.x, clonedInstance.x, Me.x.Length)
            Array.Copy(Me.vs, clonedInstance.vs, Me.vs.Length)

            Return clonedInstance

        End Function

#End Region

        ''' <summary>
        ''' Only the two arrays are passed to Utility.Initialize; every other field keeps its
        ''' language default until it is set.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            Utility.Initialize(Of Single)(Me.x, 0.0F)
            Utility.Initialize(Of Single)(Me.vs, 0.0F)
        End Sub

    End Class

    ''' <summary>
    ''' Stulpfertigung
    ''' </summary>
    Public NotInheritable Class TMKstulp
        Implements ISimpleCloneable(Of TMKstulp), ITransformable

#Region "TMKstulp"

        ''' <summary>
        ''' Holds only scalars, so the setters need no null or length checks and Clone can copy
        ''' every value directly.
        ''' </summary>
        Private m_satzart As Short
        Private m_lgtype As Short
        ''' <summary>
        ''' Three Single fields declared in one statement; in the byte layout they come in the order
        ''' x, vs, winkel.
        ''' </summary>
        Private m_x, m_vs, m_winkel As Single
        Private m_iLfdNr As Short

#Region "Version"

        ''' <summary>
        ''' Version 1
        ''' </summary>
        Private Const s_Version As Integer = 1

#End Region

        Public Property satzart As Short
            Get
                Return m_satzart
            End Get
            Set(value As Short)
                m_satzart = value
            End Set
        End Property

        Public Property lgtype As Short
            Get
                Return m_lgtype
            End Get
            Set(value As Short)
                m_lgtype = value
            End Set
        End Property

        Public Property x As Single
            Get
                Return m_x
            End Get
            Set(value As Single)
                m_x = value
            End Set
        End Property

        Public Property vs As Single
            Get
                Return m_vs
            End Get
            Set(value As Single)
                m_vs = value
            End Set
        End Property

        Public Property winkel As Single
            Get
                Return m_winkel
            End Get
            Set(value As Single)
                m_winkel = value
            End Set
        End Property

        ''' <summary>
        ''' The last field in the byte layout, written and read as a Short after the three Singles.
        ''' </summary>
        Public Property iLfdNr As Short
            Get
                Return m_iLfdNr
            End Get
            Set(value As Short)
                m_iLfdNr = value
            End Set
        End Property

#End Region

#Region "Module-Interface"

        ''' <summary>
        ''' Erstellt eine tiefe Kopie dieser Instanz
        ''' </summary>
        ''' <returns>Eine neue Instanz des Typs TMKstulp.</returns>
        Public Function Clone() As TMKstulp Implements ISimpleCloneable(Of TMKstulp).Clone

            ' Because there are no arrays, assigning all six properties in the initializer
            ' produces a complete, independent copy.
            Dim clonedInstance As New TMKstulp() With
            {
                .satzart = Me.satzart,
                .lgtype = Me.lgtype,
                .x = Me.x,
                .vs = Me.vs,
                .winkel = Me.winkel,
                .iLfdNr = Me.iLfdNr
            }

            Return clonedInstance

        End Function

#End Region

        ''' <summary>
        ''' No array initialization is needed here; every field starts at zero by language default.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Fills all six fields from the bytes through Deserialize.
        ''' </summary>
        Public Sub New(ByVal transformation As Byte())
            MyBase.New()
            Deserialize(transformation)
        End Sub

#Region "TMKstulp"

#Region "ITransformable"

        Public ReadOnly Property Version As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        ''' <summary>
        ''' The read order is satzart, lgtype, x, vs, winkel, iLfdNr. It mixes Short and Single
        ''' reads, so the sequence of types must also match Serialize.
        ''' </summary>
        Public Sub Deserialize(ByVal transformation As Byte()) Implements ITransformable.Deserialize

            Dim reader As New ArchiveStream(transformation)

            Try

                Utility.Deserialize(Of Short)(reader, satzart)
                Utility.Deserialize(Of Short)(reader, lgtype)
                Utility.Deserialize(Of Single)(reader, x)
                Utility.Deserialize(Of Single)(reader, vs)
                Utility.Deserialize(Of Single)(reader, winkel)
                Utility.Deserialize(Of Short)(reader, iLfdNr)

            Finally
                reader.Flush()
                reader.Close()
            End Try

        End Sub

        ''' <summary>
        ''' Sums two Shorts, three Singles and one final Short in serialization order.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf

            Dim eSize As Integer = 0

            eSize += Utility.SizeOf(Of Short)(satzart)
            eSize += Utility.SizeOf(Of Short)(lgtype)
            eSize += Utility.SizeOf(Of Single)(x)
            eSize += Utility.SizeOf(Of Single)(vs)
            eSize += Utility.SizeOf(Of Single)(winkel)
            eSize += Utility.SizeOf(Of Short)(iLfdNr)

            Return eSize

        End Function

        ''' <summary>
        ''' Writes the same six values in the same order and types that Deserialize reads, then
        ''' captures the bytes before the Finally block closes the stream.
        ''' </summary>
        Public Function Serialize() As Byte() Implements ITransformable.Serialize

            Dim writer As New ArchiveStream(SizeOf)
            Dim data As Byte() = Nothing

            Try
                writer.WriteBytes(Utility.Serialize(Of Short)(satzart))
                writer.WriteBytes(Utility.Serialize(Of Short)(lgtype))
                writer.WriteBytes(Utility.Serialize(Of Single)(x))
                writer.WriteBytes(Utility.Serialize(Of Single)(vs))
                writer.WriteBytes(Utility.Serialize(Of Single)(winkel))
                writer.WriteBytes(Utility.Serialize(Of Short)(iLfdNr))
                data = writer.ToArray()
            Finally
                writer.Flush()
                writer.Close()
            End Try

            Return data

        End Function

#End Region

#End Region

    End Class

    ''' <summary>
    ''' Zaehlerstand nach Vorbearbeitung (Fuer MDvor)
    ''' </summary>
    Public NotInheritable Class TMKzaehler
        Implements ISimpleCloneable(Of TMKzaehler)

#Region "TMKzaehler"

        ''' <summary>
        ''' Every property is a Short auto-property starting at 0; the class has no arrays and no
        ''' serialization, only Clone.
        ''' </summary>
        Public Property hobel As Short
        Public Property falz As Short
        Public Property pkt2 As Short
        Public Property pkt3 As Short
        Public Property pkt4 As Short
        Public Property pkt5 As Short
        Public Property besch As Short
        Public Property stulp As Short
        Public Property flgbld As Short
        Public Property stirn As Short
        Public Property stirnlanf As Short
        Public Property stirnkl As Short
        Public Property stirnsanf As Short
        Public Property stirnfa As Short
        Public Property stirnfanf As Short
        Public Property stirnfm As Short
        Public Property korr As Short
        Public Property rundGehr As Short
        Public Property endb As Short
        Public Property endbanf As Short
        ''' <summary>
        ''' Abwicklungsmarkierung
        ''' </summary>
        Public Property iGll As Short

        ''' <summary>
        ''' Konturzähler
        ''' </summary>
        Public Property iGllKontur As Short

        ''' <summary>
        ''' Bogenkonturzähler
        ''' </summary>
        Public Property iBogKontur As Short

#End Region

#Region "Module-Interface"

        ''' <summary>
        ''' Erstellt eine tiefe Kopie dieser Instanz
        ''' </summary>
        ''' <returns>Eine neue Instanz des Typs TMKzaehler.</returns>
        Public Function Clone() As TMKzaehler Implements ISimpleCloneable(Of TMKzaehler).Clone

            ' Copies each counter one to one, so a new counter added to the class must also be
            ' added here or the clone will hold 0 for it.
            Dim clonedInstance As New TMKzaehler() With
            {
                .hobel = Me.hobel,
                .falz = Me.falz,
                .pkt2 = Me.pkt2,
                .pkt3 = Me.pkt3,
                .pkt4 = Me.pkt4,
                .pkt5 = Me.pkt5,
                .besch = Me.besch,
                .stulp = Me.stulp,
                .flgbld = Me.flgbld,
                .stirn = Me.stirn,
                .stirnlanf = Me.stirnlanf,
                .stirnkl = Me.stirnkl,
                .stirnsanf = Me.stirnsanf,
                .stirnfa = Me.stirnfa,
                .stirnfanf = Me.stirnfanf,
                .stirnfm = Me.stirnfm,
                .korr = Me.korr,
                .rundGehr = Me.rundGehr,
                .endb = Me.endb,
                .endbanf = Me.endbanf,
                .iGll = Me.iGll,
                .iGllKontur = Me.iGllKontur,
                .iBogKontur = Me.iBogKontur
            }

            Return clonedInstance

        End Function

#End Region

        ''' <summary>
        ''' Nothing to initialize, since all counters rely on the Short default of 0.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub

    End Class


#End Region '#Region "TMDefinitionen"

#End Region '#Region "TM - Toleranzmodul"

End Namespace
