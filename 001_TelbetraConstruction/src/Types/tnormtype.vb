' Defines record types for element and profile data: sealed classes whose private backing fields
' sit behind public properties. Each array field gets a fixed length when the object is built. Its
' setter checks the incoming length and then copies the elements into the existing array, so the
' array keeps both its size and its identity for the object's lifetime. Every class has a Clone
' that builds a fresh instance and copies scalars, nested objects and array contents into it.
' Three classes also implement ITransformable: SizeOf adds up the size of each field, Serialize
' writes the fields in a fixed order into an ArchiveStream of that size, and Deserialize reads
' them back in the same order, either directly or through the byte-array constructor.
Option Strict On
Option Explicit On
Option Infer Off

Imports Telbetra.Construction.Types
Imports Telbetra.Framework.IO

Namespace Types

    ''' <summary>
    ''' Kopie von TPRS in ARCHIV
    ''' </summary>
    Public NotInheritable Class Tprs
        Implements ISimpleCloneable(Of Tprs)

        ''' <summary>
        ''' Char fields start as ChrW(0) until they are assigned. None of the setters in this class
        ''' checks values against the codes listed in the doc comments, so any character is stored
        ''' as given.
        ''' </summary>
        Private m_kz As Char
        ''' <summary>
        ''' K-Element:= '4'; M-Element := '1'
        ''' </summary>
        Public Property kz As Char
            Get
                Return m_kz
            End Get
            Set(value As Char)
                m_kz = value
            End Set
        End Property

        Private m_hz As Char
        ''' <summary>
        ''' Mit Hautpzeihen u. nach oben = 1; sonst 0
        ''' </summary>
        Public Property hz As Char
            Get
                Return m_hz
            End Get
            Set(value As Char)
                m_hz = value
            End Set
        End Property

        Private m_jz As Char
        ''' <summary>
        ''' Links: imWinkel = 1; imFluchtItem = 2; anderes = 3  rechts: (490)
        ''' </summary>
        Public Property jz As Char
            Get
                Return m_jz
            End Get
            Set(value As Char)
                m_jz = value
            End Set
        End Property

        Private m_iz As Char
        ''' <summary>
        ''' Randstueck= 1(siehe Maschinennull;Pos 252)
        ''' </summary>
        Public Property iz As Char
            Get
                Return m_iz
            End Get
            Set(value As Char)
                m_iz = value
            End Set
        End Property


        Private m_bldueb As Char
        Public Property bldueb As Char
            Get
                Return m_bldueb
            End Get
            Set(value As Char)
                m_bldueb = value
            End Set
        End Property

        Private m_ebene As Short
        Public Property ebene As Short
            Get
                Return m_ebene
            End Get
            Set(value As Short)
                m_ebene = value
            End Set
        End Property

        ''' <summary>
        ''' Never Nothing: the constructor creates this object and the setter rejects Nothing. Clone
        ''' depends on that when it calls tNorm.Clone() without a null check.
        ''' </summary>
        Private m_tNorm As echtkoord
        ''' <summary>
        ''' Relativ zur AKU
        ''' </summary>
        Public Property tNorm As echtkoord
            Get
                Return m_tNorm
            End Get
            Set(value As echtkoord)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                ' Keeps the caller's object itself, not a copy. Later changes the caller makes to
                ' that echtkoord therefore show up through this property.
                m_tNorm = value
            End Set
        End Property

        ''' <summary>
        ''' Same rule as m_tNorm: created in the constructor, never Nothing afterwards, and
        ''' assignment stores the given reference.
        ''' </summary>
        Private m_koord As echtkoord
        ''' <summary>
        ''' Tats. Lage in der Maschine bei 0-Ausrichtung. Ist die Differenz von X(neu)-X(alt) wenn die AKU um X verschoben wird.
        ''' </summary>
        Public Property koord As echtkoord
            Get
                Return m_koord
            End Get
            Set(value As echtkoord)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                ' Like tNorm, this setter shares the reference; only Clone replaces it with a
                ' separate object.
                m_koord = value
            End Set
        End Property

        Private m_aptr As Short
        Public Property aptr As Short
            Get
                Return m_aptr
            End Get
            Set(value As Short)
                m_aptr = value
            End Set
        End Property

        Private m_eptr As Short
        Public Property eptr As Short
            Get
                Return m_eptr
            End Get
            Set(value As Short)
                m_eptr = value
            End Set
        End Property

        Private m_breite As Single
        Public Property breite As Single
            Get
                Return m_breite
            End Get
            Set(value As Single)
                m_breite = value
            End Set
        End Property

        Private m_eDicke As Single
        Public Property eDicke As Single
            Get
                Return m_eDicke
            End Get
            Set(value As Single)
                m_eDicke = value
            End Set
        End Property

        Private m_eVschM As Single
        Public Property eVschM As Single
            Get
                Return m_eVschM
            End Get
            Set(value As Single)
                m_eVschM = value
            End Set
        End Property

        ''' <summary>
        ''' Has two elements, because ReDim m_eGlasDicke(1) creates indices 0 and 1. The length is
        ''' set only in the constructor and is never changed afterwards.
        ''' </summary>
        Private m_eGlasDicke() As Single
        Public Property eGlasDicke As Single()
            Get
                ' Returns the live internal array, so a caller that writes to an element, for
                ' example eGlasDicke(0) = 4.5F, changes this object directly without going through
                ' the setter.
                Return m_eGlasDicke
            End Get
            Set(value As Single())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                ' Accepts only an array of exactly the allocated length. For example, assigning a
                ' three-element array throws ArgumentOutOfRangeException here, because this field
                ' holds two elements.
                If m_eGlasDicke.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                ' Copies the elements into the array the object already owns instead of storing
                ' the caller's array. Later edits to the caller's array therefore do not reach
                ' this object, and the length stays fixed.
                Array.Copy(value, m_eGlasDicke, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Also has two elements (ReDim 1). Its setter follows the same rule: reject Nothing,
        ''' require the same length, then copy the elements.
        ''' </summary>
        Private m_eSoAlu() As Single
        Public Property eSoAlu As Single()
            Get
                Return m_eSoAlu
            End Get
            Set(value As Single())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If m_eSoAlu.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_eSoAlu, value.Length)
            End Set
        End Property

        Private m_stdptr As Short
        Public Property stdptr As Short
            Get
                Return m_stdptr
            End Get
            Set(value As Short)
                m_stdptr = value
            End Set
        End Property

        ''' <summary>
        ''' From here on, every array in this class has three elements (ReDim 2 gives indices 0 to
        ''' 2). Each setter rejects any other length before copying.
        ''' </summary>
        Private m_vbptr() As Short
        Public Property vbptr As Short()
            Get
                Return m_vbptr
            End Get
            Set(value As Short())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If m_vbptr.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_vbptr, value.Length)
            End Set
        End Property

        Private m_tptr As Short
        Public Property tptr As Short
            Get
                Return m_tptr
            End Get
            Set(value As Short)
                m_tptr = value
            End Set
        End Property

        Private m_iPtrEA() As Short
        Public Property iPtrEA As Short()
            Get
                Return m_iPtrEA
            End Get
            Set(value As Short())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If m_iPtrEA.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_iPtrEA, value.Length)
            End Set
        End Property

        Private m_iPtrDV() As Short
        Public Property iPtrDV As Short()
            Get
                Return m_iPtrDV
            End Get
            Set(value As Short())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If m_iPtrDV.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_iPtrDV, value.Length)
            End Set
        End Property

        Private m_iAnzEABG() As Short
        Public Property iAnzEABG As Short()
            Get
                Return m_iAnzEABG
            End Get
            Set(value As Short())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If m_iAnzEABG.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_iAnzEABG, value.Length)
            End Set
        End Property

        Private m_iPtrEABG() As Short
        Public Property iPtrEABG As Short()
            Get
                Return m_iPtrEABG
            End Get
            Set(value As Short())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If m_iPtrEABG.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_iPtrEABG, value.Length)
            End Set
        End Property

        Private m_iAnzDVBG() As Short
        Public Property iAnzDVBG As Short()
            Get
                Return m_iAnzDVBG
            End Get
            Set(value As Short())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If m_iAnzDVBG.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_iAnzDVBG, value.Length)
            End Set
        End Property

        Private m_iPtrDVBG() As Short
        Public Property iPtrDVBG As Short()
            Get
                Return m_iPtrDVBG
            End Get
            Set(value As Short())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If m_iPtrDVBG.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_iPtrDVBG, value.Length)
            End Set
        End Property

        Private m_iPtrZP As Short
        Public Property iPtrZP As Short
            Get
                Return m_iPtrZP
            End Get
            Set(value As Short)
                m_iPtrZP = value
            End Set
        End Property

        ''' <summary>
        ''' Boolean elements start as False. The setter only accepts a three-element array.
        ''' </summary>
        Private m_bAnlNurFib() As Boolean
        Public Property bAnlNurFib As Boolean()
            Get
                Return m_bAnlNurFib
            End Get
            Set(value As Boolean())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If m_bAnlNurFib.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_bAnlNurFib, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' This Byte array and ySperreLose below each hold three elements and follow the same
        ''' length-checked copy rule.
        ''' </summary>
        Private m_yIdxFaKz() As Byte
        Public Property yIdxFaKz As Byte()
            Get
                Return m_yIdxFaKz
            End Get
            Set(value As Byte())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If m_yIdxFaKz.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_yIdxFaKz, value.Length)
            End Set
        End Property

        Private m_ySperreLose() As Byte
        Public Property ySperreLose As Byte()
            Get
                Return m_ySperreLose
            End Get
            Set(value As Byte())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If m_ySperreLose.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_ySperreLose, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Order matters: the arrays must be allocated before Initialize runs. Initialize reaches
        ''' them through the property getters, which would return Nothing if the ReDim lines had not
        ''' run first.
        ''' </summary>
        Public Sub New()

            ' Creating both coordinate objects here is what lets the getters and Clone treat tNorm
            ' and koord as never Nothing.
            m_tNorm = New echtkoord()
            m_koord = New echtkoord()

            ' The upper bounds give fixed sizes: bound 1 gives two elements (eGlasDicke, eSoAlu),
            ' and bound 2 gives three elements for all the other arrays. Clone relies on these
            ' sizes, because it copies into a fresh instance built by this same constructor.
            ReDim m_eGlasDicke(1)
            ReDim m_eSoAlu(1)
            ReDim m_vbptr(2)
            ReDim m_iPtrEA(2)
            ReDim m_iPtrDV(2)
            ReDim m_iAnzEABG(2)
            ReDim m_iPtrEABG(2)
            ReDim m_iAnzDVBG(2)
            ReDim m_iPtrDVBG(2)
            ReDim m_bAnlNurFib(2)
            ReDim m_yIdxFaKz(2)
            ReDim m_ySperreLose(2)


            ' Sets each element to the given start value through the getters, which return the
            ' arrays allocated just above.
            Utility.Initialize(eGlasDicke, 0F)
            Utility.Initialize(eSoAlu, 0F)
            Utility.Initialize(vbptr, 0S)
            Utility.Initialize(iPtrEA, 0S)
            Utility.Initialize(iPtrDV, 0S)
            Utility.Initialize(iAnzEABG, 0S)
            Utility.Initialize(iPtrEABG, 0S)
            Utility.Initialize(iAnzDVBG, 0S)
            Utility.Initialize(iPtrDVBG, 0S)
            Utility.Initialize(bAnlNurFib, False)
            Utility.Initialize(yIdxFaKz, CByte(0))
            Utility.Initialize(ySperreLose, CByte(0))
        End Sub

        ''' <summary>
        ''' Builds a new Tprs first so the copy has its own arrays and coordinate objects. It then
        ''' copies every field: scalars by assignment, coordinates through their own Clone, and
        ''' arrays element by element into the new instance's arrays.
        ''' </summary>
        Public Function Clone() As Tprs Implements ISimpleCloneable(Of Tprs).Clone
            ' The new instance already has arrays of the same lengths from the constructor.
            ' Array.Copy needs that, because it throws if the target is shorter than the count
            ' being copied.
            Dim instance As New Tprs

            instance.kz = kz
            instance.hz = hz
            instance.jz = jz
            instance.iz = iz
            instance.bldueb = bldueb
            instance.ebene = ebene

            ' Uses echtkoord.Clone instead of passing the reference, so the copy does not share
            ' this coordinate object with the original. The setter then rejects the result if it
            ' is Nothing.
            instance.tNorm = tNorm.Clone()

            instance.koord = koord.Clone()

            instance.aptr = aptr
            instance.eptr = eptr
            instance.breite = breite
            instance.eDicke = eDicke
            instance.eVschM = eVschM
            ' Copies straight into the target's arrays instead of assigning through the setters.
            ' The lengths always match, because both arrays come from the same constructor and no
            ' member of this class changes an array's length.
            Array.Copy(eGlasDicke, instance.eGlasDicke, eGlasDicke.Length)
            Array.Copy(eSoAlu, instance.eSoAlu, eSoAlu.Length)
            instance.stdptr = stdptr
            Array.Copy(vbptr, instance.vbptr, vbptr.Length)
            instance.tptr = tptr
            Array.Copy(iPtrEA, instance.iPtrEA, iPtrEA.Length)
            Array.Copy(iPtrDV, instance.iPtrDV, iPtrDV.Length)
            Array.Copy(iAnzEABG, instance.iAnzEABG, iAnzEABG.Length)
            Array.Copy(iPtrEABG, instance.iPtrEABG, iPtrEABG.Length)
            Array.Copy(iAnzDVBG, instance.iAnzDVBG, iAnzDVBG.Length)
            Array.Copy(iPtrDVBG, instance.iPtrDVBG, iPtrDVBG.Length)
            instance.iPtrZP = iPtrZP
            Array.Copy(bAnlNurFib, instance.bAnlNurFib, bAnlNurFib.Length)
            Array.Copy(yIdxFaKz, instance.yIdxFaKz, yIdxFaKz.Length)
            Array.Copy(ySperreLose, instance.ySperreLose, ySperreLose.Length)

            ' The returned instance shares no arrays with this one. Changing an element in either
            ' object after cloning leaves the other unchanged.
            Return instance
        End Function


    End Class

    ''' <summary>
    ''' Four scalar fields that can be converted to and from a byte array. Serialize, Deserialize
    ''' and SizeOf all handle them in the same order (kz, pnr, lage, snr), and that order is the
    ''' byte layout.
    ''' </summary>
    Public NotInheritable Class Tprsloeschtbld
        Implements ISimpleCloneable(Of Tprsloeschtbld)
        Implements ITransformable

        ''' <summary>
        ''' Leaves all fields at their defaults: ChrW(0) for the Char fields and 0 for the Short
        ''' fields.
        ''' </summary>
        Public Sub New()

        End Sub

        ''' <summary>
        ''' Builds an instance straight from bytes written by Serialize. No setup is needed first,
        ''' because this class has no arrays whose lengths must be checked.
        ''' </summary>
        Public Sub New(transformation() As Byte)
            Me.Deserialize(transformation)
        End Sub


        Private m_kz As Char
        Public Property kz As Char
            Get
                Return m_kz
            End Get
            Set(value As Char)
                m_kz = value
            End Set
        End Property

        Private m_pnr As Short
        Public Property pnr As Short
            Get
                Return m_pnr
            End Get
            Set(value As Short)
                m_pnr = value
            End Set
        End Property

        Private m_lage As Char
        Public Property lage As Char
            Get
                Return m_lage
            End Get
            Set(value As Char)
                m_lage = value
            End Set
        End Property

        Private m_snr As Short
        Public Property snr As Short
            Get
                Return m_snr
            End Get
            Set(value As Short)
                m_snr = value
            End Set
        End Property

        ''' <summary>
        ''' Version 1 is reported through ITransformable.Version. The byte layout itself is defined
        ''' only by the read and write order in this class.
        ''' </summary>
        Private Const s_Version As Integer = 1
        Public ReadOnly Property Version As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        ''' <summary>
        ''' Reads the fields in the same order Serialize writes them. A buffer with a different
        ''' field order or different field types would assign the bytes to the wrong fields.
        ''' </summary>
        Public Sub Deserialize(transformation() As Byte) Implements ITransformable.Deserialize
            Dim instream As New ArchiveStream(transformation)
            Try
                ' Each property is passed to the helper, so any value it produces is stored
                ' through that property's setter.
                Utility.Deserialize(instream, kz)
                Utility.Deserialize(instream, pnr)
                Utility.Deserialize(instream, lage)
                Utility.Deserialize(instream, snr)


            Finally
                ' Runs even if a read throws, so the stream is flushed and closed on both the
                ' success path and the failure path.
                instream.Flush()
                instream.Close()
            End Try
        End Sub

        ''' <summary>
        ''' All four fields are value types, so copying them through the object initializer is
        ''' enough to make a fully independent copy.
        ''' </summary>
        Public Function Clone() As Tprsloeschtbld Implements ISimpleCloneable(Of Tprsloeschtbld).Clone
            Return New Tprsloeschtbld With {.kz = kz,
                .pnr = pnr,
                .lage = lage,
                .snr = snr}
        End Function

        ''' <summary>
        ''' Adds the per-field sizes in the same order that Serialize writes them. Serialize uses
        ''' this total as the starting size of its stream, so a field added to Serialize must also
        ''' be added here.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Return CInt(0 _
                + Utility.SizeOf(kz) _
                + Utility.SizeOf(pnr) _
                + Utility.SizeOf(lage) _
                + Utility.SizeOf(snr))
        End Function

        ''' <summary>
        ''' Writes the four fields in layout order, then takes the bytes out of the stream before
        ''' the Finally block closes it.
        ''' </summary>
        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            ' The stream is created with the exact number of bytes that SizeOf reports for these
            ' fields.
            Dim outstream As New ArchiveStream(SizeOf())
            Dim transformation() As Byte = Nothing
            Try
                outstream.WriteBytes(Utility.Serialize(kz))
                outstream.WriteBytes(Utility.Serialize(pnr))
                outstream.WriteBytes(Utility.Serialize(lage))
                outstream.WriteBytes(Utility.Serialize(snr))

                ' Must run inside the Try, before Close. If a write throws, the exception
                ' propagates after the Finally block and the Return below is never reached.
                transformation = outstream.ToArray()
            Finally
                outstream.Flush()
                outstream.Close()
            End Try
            Return transformation
        End Function


    End Class


    ''' <summary>
    ''' Like Tprsloeschtbld, but adds fall, two side numbers and three fixed-length arrays (x, y,
    ''' tnr) to the byte layout. Because the array setters check lengths, the arrays must exist
    ''' before any value is assigned to them, including during Deserialize.
    ''' </summary>
    Public NotInheritable Class Tprsmachtbld
        Implements ISimpleCloneable(Of Tprsmachtbld)
        Implements ITransformable

        Public Sub New()

            ' Three elements per array (indices 0 to 2). Initialize then sets the starting values
            ' through the getters.
            ReDim m_x(2)
            ReDim m_y(2)
            ReDim m_tnr(2)

            Utility.Initialize(x, 0F)
            Utility.Initialize(y, 0F)
            Utility.Initialize(tnr, 0S)

        End Sub

        ''' <summary>
        ''' The ReDim lines must come before Deserialize. The array setters compare against
        ''' m_x.Length and the other fields' lengths, which would fail on Nothing if the arrays had
        ''' not been allocated yet.
        ''' </summary>
        Public Sub New(transformation() As Byte)
            ReDim m_x(2)
            ReDim m_y(2)
            ReDim m_tnr(2)
            ' Initialize is not called on this path. The arrays keep the .NET default of zero
            ' until Deserialize fills them.
            Me.Deserialize(transformation)
        End Sub

        Private m_kz As Char
        Public Property kz As Char
            Get
                Return m_kz
            End Get
            Set(value As Char)
                m_kz = value
            End Set
        End Property

        Private m_pnr As Short
        Public Property pnr As Short
            Get
                Return m_pnr
            End Get
            Set(value As Short)
                m_pnr = value
            End Set
        End Property

        Private m_lage As Char
        Public Property lage As Char
            Get
                Return m_lage
            End Get
            Set(value As Char)
                m_lage = value
            End Set
        End Property

        Private m_fall As Char
        Public Property fall As Char
            Get
                Return m_fall
            End Get
            Set(value As Char)
                m_fall = value
            End Set
        End Property

        Private m_snrl As Short
        Public Property snrl As Short
            Get
                Return m_snrl
            End Get
            Set(value As Short)
                m_snrl = value
            End Set
        End Property

        Private m_snrr As Short
        Public Property snrr As Short
            Get
                Return m_snrr
            End Get
            Set(value As Short)
                m_snrr = value
            End Set
        End Property

        ''' <summary>
        ''' Three Single elements that are read and written in index order alongside y and tnr. The
        ''' setter accepts only a three-element array.
        ''' </summary>
        Private m_x() As Single
        Public Property x As Single()
            Get
                Return m_x
            End Get
            Set(value As Single())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If m_x.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_x, value.Length)
            End Set
        End Property

        Private m_y() As Single
        Public Property y As Single()
            Get
                Return m_y
            End Get
            Set(value As Single())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If m_y.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_y, value.Length)
            End Set
        End Property

        Private m_tnr() As Short
        Public Property tnr As Short()
            Get
                Return m_tnr
            End Get
            Set(value As Short())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If m_tnr.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_tnr, value.Length)
            End Set
        End Property

        Private Const s_Version As Integer = 1
        Public ReadOnly Property Version As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        ''' <summary>
        ''' Reads the six scalars first and then the three arrays, matching the write order in
        ''' Serialize.
        ''' </summary>
        Public Sub Deserialize(transformation() As Byte) Implements ITransformable.Deserialize
            Dim instream As New ArchiveStream(transformation)
            Try
                Utility.Deserialize(instream, kz)
                Utility.Deserialize(instream, pnr)
                Utility.Deserialize(instream, lage)
                Utility.Deserialize(instream, fall)
                Utility.Deserialize(instream, snrl)
                Utility.Deserialize(instream, snrr)
                ' The arrays are passed through their properties, so any array stored back goes
                ' through the setter. Data that produces an array of any length other than three
                ' makes the setter throw ArgumentOutOfRangeException.
                Utility.Deserialize(instream, x)
                Utility.Deserialize(instream, y)
                Utility.Deserialize(instream, tnr)


            Finally
                instream.Flush()
                instream.Close()
            End Try
        End Sub

        ''' <summary>
        ''' The new instance from the default constructor supplies three-element target arrays.
        ''' Array.Copy fills them, so the clone shares no arrays with this object.
        ''' </summary>
        Public Function Clone() As Tprsmachtbld Implements ISimpleCloneable(Of Tprsmachtbld).Clone
            Dim instance As New Tprsmachtbld

            instance.kz = kz
            instance.pnr = pnr
            instance.lage = lage
            instance.fall = fall
            instance.snrl = snrl
            instance.snrr = snrr
            Array.Copy(x, instance.x, x.Length)
            Array.Copy(y, instance.y, y.Length)
            Array.Copy(tnr, instance.tnr, tnr.Length)


            Return instance
        End Function

        ''' <summary>
        ''' The array sizes are included through Utility.SizeOf for each array, so the total depends
        ''' on how that helper measures arrays as well as on the fixed length of three.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Return CInt(0 _
                + Utility.SizeOf(kz) _
                + Utility.SizeOf(pnr) _
                + Utility.SizeOf(lage) _
                + Utility.SizeOf(fall) _
                + Utility.SizeOf(snrl) _
                + Utility.SizeOf(snrr) _
                + Utility.SizeOf(x) _
                + Utility.SizeOf(y) _
                + Utility.SizeOf(tnr))
        End Function

        ''' <summary>
        ''' Uses the same order as Deserialize and SizeOf: kz, pnr, lage, fall, snrl, snrr, then x,
        ''' y and tnr.
        ''' </summary>
        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim outstream As New ArchiveStream(SizeOf())
            Dim transformation() As Byte = Nothing
            Try
                outstream.WriteBytes(Utility.Serialize(kz))
                outstream.WriteBytes(Utility.Serialize(pnr))
                outstream.WriteBytes(Utility.Serialize(lage))
                outstream.WriteBytes(Utility.Serialize(fall))
                outstream.WriteBytes(Utility.Serialize(snrl))
                outstream.WriteBytes(Utility.Serialize(snrr))
                outstream.WriteBytes(Utility.Serialize(x))
                outstream.WriteBytes(Utility.Serialize(y))
                outstream.WriteBytes(Utility.Serialize(tnr))

                ' Taken before the Finally block closes the stream. If any write fails, the
                ' exception propagates and nothing is returned.
                transformation = outstream.ToArray()
            Finally
                outstream.Flush()
                outstream.Close()
            End Try
            Return transformation
        End Function


    End Class


    ''' <summary>
    ''' bautyp.h
    ''' </summary>
    Public NotInheritable Class Tprfchange
        Implements ISimpleCloneable(Of Tprfchange)

        ''' <summary>
        ''' Tprfchange has no serializer, only cloning. bFrei starts as False and the two Short
        ''' fields start as 0.
        ''' </summary>
        Private m_bFrei As Boolean
        Public Property bFrei As Boolean
            Get
                Return m_bFrei
            End Get
            Set(value As Boolean)
                m_bFrei = value
            End Set
        End Property

        Private m_iWas As Short
        Public Property iWas As Short
            Get
                Return m_iWas
            End Get
            Set(value As Short)
                m_iWas = value
            End Set
        End Property

        Private m_iChanged As Short
        Public Property iChanged As Short
            Get
                Return m_iChanged
            End Get
            Set(value As Short)
                m_iChanged = value
            End Set
        End Property

        ''' <summary>
        ''' Six elements, because ReDim m_iId(5) creates indices 0 to 5. The setter accepts only a
        ''' six-element array and copies its elements into the existing one.
        ''' </summary>
        Private m_iId() As Short
        Public Property iId As Short()
            Get
                Return m_iId
            End Get
            Set(value As Short())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If m_iId.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_iId, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Allocation must come before Initialize, which reaches the array through the iId getter.
        ''' </summary>
        Public Sub New()
            ReDim m_iId(5)
            Utility.Initialize(iId, 0S)
        End Sub

        ''' <summary>
        ''' Copies the three scalars and then copies iId into the six-element array that the new
        ''' instance's constructor created.
        ''' </summary>
        Public Function Clone() As Tprfchange Implements ISimpleCloneable(Of Tprfchange).Clone
            Dim instance As New Tprfchange

            instance.bFrei = bFrei
            instance.iWas = iWas
            instance.iChanged = iChanged
            Array.Copy(iId, instance.iId, iId.Length)
            Return instance
        End Function
    End Class

    ''' <summary>
    ''' bautyp.h
    ''' </summary>
    Public NotInheritable Class TProfilBldinnen
        Implements ISimpleCloneable(Of TProfilBldinnen)
        Implements ITransformable

        ''' <summary>
        ''' The field initializer runs before either constructor body, so the byte-array constructor
        ''' also starts with a FixedString of length 11 before Deserialize assigns a value.
        ''' </summary>
        Private m_sProfNr As New Construction.Text.FixedString(11)
        Public Property sProfNr As Construction.Text.FixedString
            Get
                Return m_sProfNr
            End Get
            Set(value As Construction.Text.FixedString)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                ' Wraps the assigned value in a new FixedString built with the current length, 11.
                ' The stored object is always one this class created, not the caller's instance.
                m_sProfNr = New Construction.Text.FixedString(m_sProfNr.Length, value)
            End Set
        End Property

        Private m_eEinstFuell As Single
        Public Property eEinstFuell As Single
            Get
                Return m_eEinstFuell
            End Get
            Set(value As Single)
                m_eEinstFuell = value
            End Set
        End Property

        Private m_iPtrFuell As Short
        Public Property iPtrFuell As Short
            Get
                Return m_iPtrFuell
            End Get
            Set(value As Short)
                m_iPtrFuell = value
            End Set
        End Property

        Private m_iPtrGlasHp As Short
        Public Property iPtrGlasHp As Short
            Get
                Return m_iPtrGlasHp
            End Get
            Set(value As Short)
                m_iPtrGlasHp = value
            End Set
        End Property

        ''' <summary>
        ''' Reported as the layout version through the Version property below.
        ''' </summary>
        Private Const s_Version As Integer = 1

        Public Sub New()
        End Sub
        ''' <summary>
        ''' Builds an instance from bytes written by Serialize. sProfNr already exists from the
        ''' field initializer when Deserialize runs.
        ''' </summary>
        Public Sub New(transformation() As Byte)
            Me.Deserialize(transformation)
        End Sub

        Public ReadOnly Property Version As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        ''' <summary>
        ''' Reads sProfNr, eEinstFuell, iPtrFuell and iPtrGlasHp in that order, which matches
        ''' Serialize and SizeOf.
        ''' </summary>
        Public Sub Deserialize(transformation() As Byte) Implements ITransformable.Deserialize
            Dim instream As New ArchiveStream(transformation)
            Try
                ' sProfNr is passed through its property, so any value stored back is rewrapped by
                ' the setter at the field's length of 11.
                Utility.Deserialize(instream, sProfNr)
                Utility.Deserialize(instream, eEinstFuell)
                Utility.Deserialize(instream, iPtrFuell)
                Utility.Deserialize(instream, iPtrGlasHp)
            Finally
                ' Runs whether or not a read fails, so the stream is always closed.
                instream.Flush()
                instream.Close()
            End Try
        End Sub

        ''' <summary>
        ''' sProfNr is cloned and then rewrapped again by the setter. The copy therefore never
        ''' shares a FixedString with the original.
        ''' </summary>
        Public Function Clone() As TProfilBldinnen Implements ISimpleCloneable(Of TProfilBldinnen).Clone
            Dim instance As New TProfilBldinnen

            instance.sProfNr = sProfNr.Clone()
            instance.eEinstFuell = eEinstFuell
            instance.iPtrFuell = iPtrFuell
            instance.iPtrGlasHp = iPtrGlasHp
            Return instance
        End Function

        ''' <summary>
        ''' The size of the fixed-length string is measured by Utility.SizeOf, so a change to the
        ''' length passed in the field initializer also changes this total and the serialized
        ''' layout.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Return CInt(0 _
                + Utility.SizeOf(sProfNr) _
                + Utility.SizeOf(eEinstFuell) _
                + Utility.SizeOf(iPtrFuell) _
                + Utility.SizeOf(iPtrGlasHp))
        End Function

        ''' <summary>
        ''' The write order must match Deserialize exactly, because the bytes carry no field names.
        ''' </summary>
        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim outstream As New ArchiveStream(SizeOf())
            Dim transformation() As Byte = Nothing
            Try
                outstream.WriteBytes(Utility.Serialize(sProfNr))
                outstream.WriteBytes(Utility.Serialize(eEinstFuell))
                outstream.WriteBytes(Utility.Serialize(iPtrFuell))
                outstream.WriteBytes(Utility.Serialize(iPtrGlasHp))
                ' Taken before the Finally block closes the stream. On any write failure, the
                ' exception propagates and nothing is returned.
                transformation = outstream.ToArray()
            Finally
                outstream.Flush()
                outstream.Close()
            End Try
            Return transformation
        End Function
    End Class

    ''' <summary>
    ''' bautyp.h
    ''' </summary>
    Public NotInheritable Class TProfilDichtung
        Implements ISimpleCloneable(Of TProfilDichtung)

        ''' <summary>
        ''' TProfilDichtung keeps three scalar indices plus six parallel arrays of eleven elements
        ''' each. It offers cloning but no byte serialization.
        ''' </summary>
        Private m_iIdxVw As Short
        Public Property iIdxVw As Short
            Get
                Return m_iIdxVw
            End Get
            Set(value As Short)
                m_iIdxVw = value
            End Set
        End Property

        Private m_iStdPtr As Short
        Public Property iStdPtr As Short
            Get
                Return m_iStdPtr
            End Get
            Set(value As Short)
                m_iStdPtr = value
            End Set
        End Property

        Private m_iIdxFalzKz As Short
        Public Property iIdxFalzKz As Short
            Get
                Return m_iIdxFalzKz
            End Get
            Set(value As Short)
                m_iIdxFalzKz = value
            End Set
        End Property

        ''' <summary>
        ''' Eleven elements, because ReDim m_eEinstand(10) creates indices 0 to 10. This applies to
        ''' all six arrays in this class. Each setter rejects any other length before copying.
        ''' </summary>
        Private m_eEinstand() As Single
        Public Property eEinstand As Single()
            Get
                Return m_eEinstand
            End Get
            Set(value As Single())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If m_eEinstand.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_eEinstand, value.Length)
            End Set
        End Property

        Private m_iPtrDicht() As Short
        Public Property iPtrDicht As Short()
            Get
                Return m_iPtrDicht
            End Get
            Set(value As Short())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If m_iPtrDicht.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_iPtrDicht, value.Length)
            End Set
        End Property

        Private m_iIdxf() As Short
        Public Property iIdxf As Short()
            Get
                Return m_iIdxf
            End Get
            Set(value As Short())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If m_iIdxf.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_iIdxf, value.Length)
            End Set
        End Property

        Private m_iLaufNr() As Short
        Public Property iLaufNr As Short()
            Get
                Return m_iLaufNr
            End Get
            Set(value As Short())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If m_iLaufNr.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_iLaufNr, value.Length)
            End Set
        End Property

        Private m_yLage() As Byte
        Public Property yLage As Byte()
            Get
                Return m_yLage
            End Get
            Set(value As Byte())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If m_yLage.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_yLage, value.Length)
            End Set
        End Property

        Private m_yFormelNr() As Byte
        Public Property yFormelNr As Byte()
            Get
                Return m_yFormelNr
            End Get
            Set(value As Byte())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If m_yFormelNr.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_yFormelNr, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Here ySperreLose is a single Short, unlike the three-element Byte array of the same name
        ''' in Tprs, so values cannot be copied directly between the two.
        ''' </summary>
        Private m_ySperreLose As Short
        Public Property ySperreLose As Short
            Get
                Return m_ySperreLose
            End Get
            Set(value As Short)
                m_ySperreLose = value
            End Set
        End Property

        Private Const s_Version As Integer = 1

        ''' <summary>
        ''' All six arrays are allocated before Initialize, because Initialize reaches them through
        ''' the getters.
        ''' </summary>
        Public Sub New()

            ReDim m_eEinstand(10)
            ReDim m_iPtrDicht(10)
            ReDim m_iIdxf(10)
            ReDim m_iLaufNr(10)
            ReDim m_yLage(10)
            ReDim m_yFormelNr(10)

            Utility.Initialize(eEinstand, 0.0F)
            Utility.Initialize(iPtrDicht, 0S)
            Utility.Initialize(iIdxf, 0S)
            Utility.Initialize(iLaufNr, 0S)
            Utility.Initialize(yLage, CByte(0))
            Utility.Initialize(yFormelNr, CByte(0))


        End Sub

        ''' <summary>
        ''' Copies the scalars and then copies each array into the eleven-element array already
        ''' created by the new instance's constructor.
        ''' </summary>
        Public Function Clone() As TProfilDichtung Implements ISimpleCloneable(Of TProfilDichtung).Clone
            Dim instance As New TProfilDichtung

            instance.iIdxVw = iIdxVw
            instance.iStdPtr = iStdPtr
            instance.iIdxFalzKz = iIdxFalzKz
            Array.Copy(eEinstand, instance.eEinstand, eEinstand.Length)
            Array.Copy(iPtrDicht, instance.iPtrDicht, iPtrDicht.Length)
            Array.Copy(iIdxf, instance.iIdxf, iIdxf.Length)
            Array.Copy(iLaufNr, instance.iLaufNr, iLaufNr.Length)
            Array.Copy(yLage, instance.yLage, yLage.Length)
            Array.Copy(yFormelNr, instance.yFormelNr, yFormelNr.Length)
            instance.ySperreLose = ySperreLose
            Return instance
        End Function
    End Class

    ''' <summary>
    ''' bautyp.h
    ''' </summary>
    Public NotInheritable Class TProfilProSeite
        Implements ISimpleCloneable(Of TProfilProSeite)

        ''' <summary>
        ''' TProfilProSeite holds only scalar fields and one fixed-length string. It offers cloning
        ''' but no serialization.
        ''' </summary>
        Private m_sKz As Char
        Public Property sKz As Char
            Get
                Return m_sKz
            End Get
            Set(value As Char)
                m_sKz = value
            End Set
        End Property

        Private m_sFib As Char
        Public Property sFib As Char
            Get
                Return m_sFib
            End Get
            Set(value As Char)
                m_sFib = value
            End Set
        End Property

        ''' <summary>
        ''' Starts as a FixedString of length 11. Like the same field in TProfilBldinnen, its setter
        ''' rewraps any assigned value at that length and rejects Nothing.
        ''' </summary>
        Private m_sProfNr As New Construction.Text.FixedString(11)
        Public Property sProfNr As Construction.Text.FixedString
            Get
                Return m_sProfNr
            End Get
            Set(value As Construction.Text.FixedString)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_sProfNr = New Construction.Text.FixedString(m_sProfNr.Length, value)
            End Set
        End Property

        Private m_eEinstGlas As Single
        Public Property eEinstGlas As Single
            Get
                Return m_eEinstGlas
            End Get
            Set(value As Single)
                m_eEinstGlas = value
            End Set
        End Property

        Private m_eEinstGlasleiste As Single
        Public Property eEinstGlasleiste As Single
            Get
                Return m_eEinstGlasleiste
            End Get
            Set(value As Single)
                m_eEinstGlasleiste = value
            End Set
        End Property

        Private m_eEinstGlasdichtung As Single
        Public Property eEinstGlasdichtung As Single
            Get
                Return m_eEinstGlasdichtung
            End Get
            Set(value As Single)
                m_eEinstGlasdichtung = value
            End Set
        End Property

        Private m_eKorrGlasDicke As Single
        Public Property eKorrGlasDicke As Single
            Get
                Return m_eKorrGlasDicke
            End Get
            Set(value As Single)
                m_eKorrGlasDicke = value
            End Set
        End Property

        Private m_iPtrVgltab As Short
        Public Property iPtrVgltab As Short
            Get
                Return m_iPtrVgltab
            End Get
            Set(value As Short)
                m_iPtrVgltab = value
            End Set
        End Property

        ''' <summary>
        ''' Leaves all numeric fields at 0 and the Char fields at ChrW(0). sProfNr already comes
        ''' from its field initializer.
        ''' </summary>
        Public Sub New()

        End Sub

        Public Function Clone() As TProfilProSeite Implements ISimpleCloneable(Of TProfilProSeite).Clone
            Dim instance As New TProfilProSeite

            instance.sKz = sKz
            instance.sFib = sFib
            ' The cloned string passes through the setter, which builds yet another FixedString,
            ' so the copy owns its own instance.
            instance.sProfNr = sProfNr.Clone()
            instance.eEinstGlas = eEinstGlas
            instance.eEinstGlasleiste = eEinstGlasleiste
            instance.eEinstGlasdichtung = eEinstGlasdichtung
            instance.eKorrGlasDicke = eKorrGlasDicke
            instance.iPtrVgltab = iPtrVgltab
            Return instance
        End Function
    End Class

End Namespace
