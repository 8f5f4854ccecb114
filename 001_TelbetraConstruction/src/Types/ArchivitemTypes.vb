' Defines eight sealed record classes whose contents move between parts of the program either as
' byte arrays or as in-memory copies. Six of them implement ITransformable. In those six,
' Serialize asks SizeOf for a byte count to size an ArchiveStream, appends each field's
' Utility.Serialize bytes in a fixed order, and returns the stream's array. Deserialize, also
' reached through the byte-array constructor, reads the same fields back in that same order
' through Utility.Deserialize. The shown code writes no field tag or version number, so the field
' sequence in SizeOf, Serialize and Deserialize must stay identical within each class. Array
' fields keep their size for the object's lifetime because setters copy into them, while object
' members such as echtkoord are replaced by reference.
Imports System.Runtime.InteropServices
Imports Telbetra.Framework.Helper.VBInterop

Namespace Types

    ''' <summary>
    ''' Holds a schl/text pair as Byte14 and Byte70 objects, and the byte form of an instance is
    ''' exactly those two members, schl first.
    ''' </summary>
    Public NotInheritable Class hinweis
        Implements ISimpleCloneable(Of hinweis), ITransformable

        ''' <summary>
        ''' Only reported through Version; Serialize never puts it into the byte array, so bytes
        ''' written under one field layout carry nothing a reader could compare against this number.
        ''' </summary>
        Private Const s_Version As Integer = 1

        ''' <summary>
        ''' Created by the initializer so that schl is non-null from construction on; the setter
        ''' keeps that rule, which SizeOf, Serialize and Clone rely on when they use the member
        ''' without checking it.
        ''' </summary>
        Private _Schl As Byte14 = New Byte14
        Public Property schl() As Byte14
            Get
                Return _Schl
            End Get
            Set(ByVal value As Byte14)
                ' The value is stored as the caller's reference, not copied, so the caller and
                ' this object share one Byte14 until Clone is used to separate them.
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                _Schl = value
            End Set
        End Property

        Private _Text As Byte70 = New Byte70
        Public Property text() As Byte70
            Get
                Return _Text
            End Get
            Set(ByVal value As Byte70)
                ' Same rule as schl: Nothing is refused and any other instance is kept by
                ' reference.
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                _Text = value
            End Set
        End Property

#Region "Constructor/Destructor"

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' The field initializers run before this body, so _Schl and _Text already exist when
        ''' Deserialize reads into them; a too-short or malformed array makes construction fail with
        ''' whatever exception the reads raise.
        ''' </summary>
        Public Sub New(ByVal transformation() As Byte)
            MyBase.New()

            Deserialize(transformation)
        End Sub

#End Region

#Region "Public methods"

        ''' <summary>
        ''' Reads schl and then text, the order Serialize writes them, so the array is expected to
        ''' come from Serialize of this class. A failing read propagates its exception after the
        ''' Finally has flushed and closed the reader.
        ''' </summary>
        Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
            ' 1. Schritt: Array in eigene MemoryStream-Instanz übernehmen
            Dim reader As New Framework.IO.ArchiveStream(transformation)
            Try
                ' 2. Schritt: Bytestream in Member konvertieren
                Utility.Deserialize(reader, _Schl)
                Utility.Deserialize(reader, _Text)
            Finally
                reader.Flush()
                reader.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Each member is copied through its own Clone and then assigned through the setters, so
        ''' the copy receives what the Clone calls return rather than the original references held
        ''' by this instance.
        ''' </summary>
        Public Function Clone() As hinweis Implements ISimpleCloneable(Of hinweis).Clone
            Dim newObject As hinweis = New hinweis
            newObject.schl = schl.Clone
            newObject.text = text.Clone
            Return newObject
        End Function

#End Region

#Region "Transformation"

        ''' <summary>
        ''' Returns the class constant; Serialize does not consult it, and Deserialize does not
        ''' check it against the incoming bytes.
        ''' </summary>
        Public ReadOnly Property Version() As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        ''' <summary>
        ''' Adds the per-member counts for the same two members that Serialize writes. Serialize
        ''' passes this total to the ArchiveStream constructor, so both methods have to cover the
        ''' same fields.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Dim num_bytes As Integer = 0
            num_bytes += Utility.SizeOf(schl)
            num_bytes += Utility.SizeOf(text)
            Return num_bytes
        End Function

        ''' <summary>
        ''' The stream is sized from SizeOf, filled schl first, and converted to an array inside the
        ''' Try. If any write throws, the Finally still flushes and closes the writer, and the
        ''' exception leaves the method without a return value.
        ''' </summary>
        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            ' 1. Schritt: bereitstellung des MemoryStreams-Objekts
            Dim writer As New Framework.IO.ArchiveStream(Me.SizeOf)
            Dim result() As Byte = Nothing
            Try
                ' 2. Schritt: Conversion des Bytestring
                writer.WriteBytes(Utility.Serialize(_Schl))
                writer.WriteBytes(Utility.Serialize(_Text))
                ' 3. Schritt: Byte-Array aus Datenstrom erzeugen
                result = writer.ToArray()
            Finally
                writer.Flush()
                writer.Close()
            End Try
            Return result
        End Function

#End Region

    End Class

    ''' <summary>
    ''' A record of one Char and six Int16 values. Every member is a value type, so Clone is a plain
    ''' field-by-field copy with nothing shared, and the setters accept any value without checks.
    ''' </summary>
    Public NotInheritable Class hilfsebene
        Implements ISimpleCloneable(Of hilfsebene), ITransformable

        Private Const s_Version As Integer = 1

        Private m_teilung As Char
        Public Property teilung() As Char
            Get
                Return m_teilung
            End Get
            Set(ByVal value As Char)
                m_teilung = value
            End Set
        End Property

        Private m_tgrlu As Int16
        Public Property tgrlu() As Int16
            Get
                Return m_tgrlu
            End Get
            Set(ByVal value As Int16)
                m_tgrlu = value
            End Set
        End Property

        Private m_tgrro As Int16
        Public Property tgrro() As Int16
            Get
                Return m_tgrro
            End Get
            Set(ByVal value As Int16)
                m_tgrro = value
            End Set
        End Property

        Private m_mgrlu As Int16
        Public Property mgrlu() As Int16
            Get
                Return m_mgrlu
            End Get
            Set(ByVal value As Int16)
                m_mgrlu = value
            End Set
        End Property

        Private m_mgrro As Int16
        Public Property mgrro() As Int16
            Get
                Return m_mgrro
            End Get
            Set(ByVal value As Int16)
                m_mgrro = value
            End Set
        End Property

        Private m_agrlu As Int16
        Public Property agrlu() As Int16
            Get
                Return m_agrlu
            End Get
            Set(ByVal value As Int16)
                m_agrlu = value
            End Set
        End Property

        Private m_agrro As Int16
        Public Property agrro() As Int16
            Get
                Return m_agrro
            End Get
            Set(ByVal value As Int16)
                m_agrro = value
            End Set
        End Property

#Region "Constructor/Destructor"

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal transformation() As Byte)
            MyBase.New()

            Deserialize(transformation)
        End Sub

#End Region

#Region "Public methods"

        ''' <summary>
        ''' Reads teilung and then the three lu/ro pairs, the order used by Serialize and SizeOf.
        ''' The six Int16 reads all go through the same overload, so swapping two of them raises no
        ''' error; it only exchanges their values silently.
        ''' </summary>
        Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
            ' 1. Schritt: Array in eigene MemoryStream-Instanz übernehmen
            Dim reader As New Framework.IO.ArchiveStream(transformation)
            Try
                ' 2. Schritt: Bytestream in Member konvertieren
                Utility.Deserialize(reader, m_teilung)
                Utility.Deserialize(reader, m_tgrlu)
                Utility.Deserialize(reader, m_tgrro)
                Utility.Deserialize(reader, m_mgrlu)
                Utility.Deserialize(reader, m_mgrro)
                Utility.Deserialize(reader, m_agrlu)
                Utility.Deserialize(reader, m_agrro)
            Finally
                reader.Flush()
                reader.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Because all members are value types, assigning through the properties is enough for a
        ''' fully independent copy.
        ''' </summary>
        Public Function Clone() As hilfsebene Implements ISimpleCloneable(Of hilfsebene).Clone
            Dim newObject As hilfsebene = New hilfsebene
            newObject.teilung = teilung
            newObject.tgrlu = tgrlu
            newObject.tgrro = tgrro
            newObject.mgrlu = mgrlu
            newObject.mgrro = mgrro
            newObject.agrlu = agrlu
            newObject.agrro = agrro
            Return newObject
        End Function

#End Region

#Region "Transformation"

        ''' <summary>
        ''' Returns the constant; the byte form does not carry it.
        ''' </summary>
        Public ReadOnly Property Version() As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        ''' <summary>
        ''' Totals one Char count plus six Int16 counts. Adding a member means adding it here, in
        ''' Serialize and in Deserialize at the same position.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Dim num_bytes As Integer = 0
            num_bytes += Utility.SizeOf(teilung)
            num_bytes += Utility.SizeOf(tgrlu)
            num_bytes += Utility.SizeOf(tgrro)
            num_bytes += Utility.SizeOf(mgrlu)
            num_bytes += Utility.SizeOf(mgrro)
            num_bytes += Utility.SizeOf(agrlu)
            num_bytes += Utility.SizeOf(agrro)
            Return num_bytes
        End Function

        ''' <summary>
        ''' Writes the fields directly, not through the properties, in the same order as SizeOf and
        ''' Deserialize; the writer is closed in the Finally whether or not a write fails.
        ''' </summary>
        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            ' 1. Schritt: bereitstellung des MemoryStreams-Objekts
            Dim writer As New Framework.IO.ArchiveStream(Me.SizeOf)
            Dim result() As Byte = Nothing
            Try
                ' 2. Schritt: Conversion des Bytestring
                writer.WriteBytes(Utility.Serialize(m_teilung))
                writer.WriteBytes(Utility.Serialize(m_tgrlu))
                writer.WriteBytes(Utility.Serialize(m_tgrro))
                writer.WriteBytes(Utility.Serialize(m_mgrlu))
                writer.WriteBytes(Utility.Serialize(m_mgrro))
                writer.WriteBytes(Utility.Serialize(m_agrlu))
                writer.WriteBytes(Utility.Serialize(m_agrro))

                ' 3. Schritt: Byte-Array aus Datenstrom erzeugen
                result = writer.ToArray()
            Finally
                writer.Flush()
                writer.Close()
            End Try
            Return result
        End Function

#End Region

    End Class

    ''' <summary>
    ''' Mixes scalar values with a nested echtkoord and a 3 by 3 Single matrix. The matrix array is
    ''' created once per instance and then only written into, never replaced.
    ''' </summary>
    Public NotInheritable Class hilftab
        Implements ISimpleCloneable(Of hilftab), ITransformable

        Private Const s_Version As Integer = 1

        Private m_index As Int16
        Public Property index() As Int16
            Get
                Return m_index
            End Get
            Set(ByVal value As Int16)
                m_index = value
            End Set
        End Property

        Private m_typ As Char
        Public Property typ() As Char
            Get
                Return m_typ
            End Get
            Set(ByVal value As Char)
                m_typ = value
            End Set
        End Property


        ''' <summary>
        ''' Created by the initializer so that koord is never Nothing. The setter refuses Nothing
        ''' but stores other instances by reference, while Clone hands the copy the result of
        ''' echtkoord.Clone instead.
        ''' </summary>
        Private _Koord As New echtkoord()
        Public Property koord() As echtkoord
            Get
                Return _Koord
            End Get
            Set(ByVal value As echtkoord)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                _Koord = value
            End Set
        End Property

        Private m_mpx As Single
        Public Property mpx() As Single
            Get
                Return m_mpx
            End Get
            Set(ByVal value As Single)
                m_mpx = value
            End Set
        End Property

        Private m_mpy As Single
        Public Property mpy() As Single
            Get
                Return m_mpy
            End Get
            Set(ByVal value As Single)
                m_mpy = value
            End Set
        End Property

        Private m_radius As Single
        Public Property radius() As Single
            Get
                Return m_radius
            End Get
            Set(ByVal value As Single)
                m_radius = value
            End Set
        End Property

        ''' <summary>
        ''' New Single(2, 2) allocates indices 0 to 2 in both dimensions, so 9 elements. The getter
        ''' returns this very array, so callers can change single cells in place and those changes
        ''' are serialized and cloned.
        ''' </summary>
        Private _Berech As Single(,) = New Single(2, 2) {}
        Public Property berech() As Single(,)
            Get
                Return _Berech
            End Get
            Set(ByVal value As Single(,))
                ' The array is never replaced, so a reference obtained earlier from the getter
                ' keeps seeing the current values after a set.
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                ' Only the total element count is compared: another Single(2, 2) passes because 9
                ' = 9, and a Single(3, 3) with 16 elements throws ArgumentOutOfRangeException.
                If _Berech.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                ' Array.Copy treats both rank-2 arrays as one row-major run. A Single(0, 8) also
                ' has 9 elements and is accepted, so its value(0, 4) is element 4 and lands in
                ' _Berech(1, 1).
                System.Array.Copy(value, _Berech, value.Length)
            End Set
        End Property

        Private m_schlitz As Single
        Public Property schlitz() As Single
            Get
                Return m_schlitz
            End Get
            Set(ByVal value As Single)
                m_schlitz = value
            End Set
        End Property

        Private m_zapfen As Single
        Public Property zapfen() As Single
            Get
                Return m_zapfen
            End Get
            Set(ByVal value As Single)
                m_zapfen = value
            End Set
        End Property


        Private m_zakurz As Single
        Public Property zakurz() As Single
            Get
                Return m_zakurz
            End Get
            Set(ByVal value As Single)
                m_zakurz = value
            End Set
        End Property

#Region "Constructor/Destructor"

        ''' <summary>
        ''' Only this constructor passes the matrix to Utility.Initialize with 0.0!; the byte-array
        ''' constructor leaves the matrix to Deserialize instead.
        ''' </summary>
        Public Sub New()
            MyBase.New()

            Utility.Initialize(_Berech, 0.0!)
        End Sub

        ''' <summary>
        ''' Fills the instance entirely from bytes, so nothing is set up here beyond what the field
        ''' initializers already created.
        ''' </summary>
        Public Sub New(ByVal transformation() As Byte)
            MyBase.New()

            Deserialize(transformation)
        End Sub

#End Region

#Region "Public methods"

        ''' <summary>
        ''' Ten reads in the order index, typ, koord, the three circle values, the matrix and the
        ''' last three Single values, matching Serialize and SizeOf. Six of the members are Single,
        ''' so reordering among them would not fail; it would only shift values between members.
        ''' </summary>
        Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
            ' 1. Schritt: Array in eigene MemoryStream-Instanz übernehmen
            Dim reader As New Framework.IO.ArchiveStream(transformation)
            Try
                ' 2. Schritt: Bytestream in Member konvertieren
                Utility.Deserialize(reader, m_index)
                Utility.Deserialize(reader, typ)
                Utility.Deserialize(reader, _Koord)
                Utility.Deserialize(reader, m_mpx)
                Utility.Deserialize(reader, m_mpy)
                Utility.Deserialize(reader, m_radius)
                Utility.Deserialize(reader, _Berech)
                Utility.Deserialize(reader, m_schlitz)
                Utility.Deserialize(reader, m_zapfen)
                Utility.Deserialize(reader, m_zakurz)
            Finally
                reader.Flush()
                reader.Close()
            End Try
        End Sub

        ''' <summary>
        ''' The matrix is copied straight into the new instance's private _Berech, which its
        ''' constructor already created with the same 3 by 3 shape. Access to that private field
        ''' works because both objects are hilftab, and it gives the copy its own array instead of
        ''' sharing this one.
        ''' </summary>
        Public Function Clone() As hilftab Implements ISimpleCloneable(Of hilftab).Clone
            Dim newObject As hilftab = New hilftab
            newObject.index = index
            newObject.typ = typ
            newObject.koord = koord.Clone
            newObject.mpx = mpx
            newObject.mpy = mpy
            newObject.radius = radius
            System.Array.Copy(_Berech, newObject._Berech, _Berech.Length)
            newObject.schlitz = schlitz
            newObject.zapfen = zapfen
            newObject.zakurz = zakurz
            Return newObject
        End Function

#End Region

#Region "Transformation"

        Public ReadOnly Property Version() As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        ''' <summary>
        ''' Reads _Koord and _Berech as fields and the rest through properties. The getters return
        ''' the fields unchanged, so the total is the same either way, and the sequence matches
        ''' Serialize.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Dim num_bytes As Integer = 0
            num_bytes += Utility.SizeOf(index)
            num_bytes += Utility.SizeOf(typ)
            num_bytes += Utility.SizeOf(_Koord)
            num_bytes += Utility.SizeOf(mpx)
            num_bytes += Utility.SizeOf(mpy)
            num_bytes += Utility.SizeOf(radius)
            num_bytes += Utility.SizeOf(_Berech)
            num_bytes += Utility.SizeOf(schlitz)
            num_bytes += Utility.SizeOf(zapfen)
            num_bytes += Utility.SizeOf(zakurz)
            Return num_bytes
        End Function

        ''' <summary>
        ''' Writes the ten members in the Deserialize order; index and typ come first, so any new
        ''' leading member would shift every later field for readers of existing byte arrays.
        ''' </summary>
        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            ' 1. Schritt: bereitstellung des MemoryStreams-Objekts
            Dim writer As New Framework.IO.ArchiveStream(Me.SizeOf)
            Dim result() As Byte = Nothing
            Try
                ' 2. Schritt: Conversion des Bytestring
                writer.WriteBytes(Utility.Serialize(m_index))
                writer.WriteBytes(Utility.Serialize(typ))
                writer.WriteBytes(Utility.Serialize(_Koord))
                writer.WriteBytes(Utility.Serialize(m_mpx))
                writer.WriteBytes(Utility.Serialize(m_mpy))
                writer.WriteBytes(Utility.Serialize(m_radius))
                writer.WriteBytes(Utility.Serialize(_Berech))
                writer.WriteBytes(Utility.Serialize(m_schlitz))
                writer.WriteBytes(Utility.Serialize(m_zapfen))
                writer.WriteBytes(Utility.Serialize(m_zakurz))

                ' 3. Schritt: Byte-Array aus Datenstrom erzeugen
                result = writer.ToArray()
            Finally
                writer.Flush()
                writer.Close()
            End Try
            Return result
        End Function

#End Region

    End Class

    ''' <summary>
    ''' A record of kz, snr and an x/y pair, written to bytes in that order. Its layout equals
    ''' hilfteil with an extra leading Char.
    ''' </summary>
    Public NotInheritable Class HilfstabellePfnr
        Implements ISimpleCloneable(Of HilfstabellePfnr), ITransformable

        Private Const s_Version As Integer = 1

        ''' <summary>
        ''' kz is the first member serialized, so its byte count decides where snr, x and y start in
        ''' the array.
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

        Private m_snr As Int16
        Public Property snr() As Int16
            Get
                Return m_snr
            End Get
            Set(ByVal value As Int16)
                m_snr = value
            End Set
        End Property

        Private m_x As Single
        Public Property x() As Single
            Get
                Return m_x
            End Get
            Set(ByVal value As Single)
                m_x = value
            End Set
        End Property

        Private m_y As Single
        Public Property y() As Single
            Get
                Return m_y
            End Get
            Set(ByVal value As Single)
                m_y = value
            End Set
        End Property

#Region "Constructor/Destructor"

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal transformation() As Byte)
            MyBase.New()

            Deserialize(transformation)
        End Sub

#End Region

#Region "Public methods"

        ''' <summary>
        ''' Reads kz, snr, x and y in Serialize order. Bytes from hilfteil.Serialize would be read
        ''' with their leading bytes taken as kz, and every later member would be shifted, because
        ''' neither class writes a type marker of its own.
        ''' </summary>
        Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
            ' 1. Schritt: Array in eigene MemoryStream-Instanz übernehmen
            Dim reader As New Framework.IO.ArchiveStream(transformation)
            Try
                ' 2. Schritt: Bytestream in Member konvertieren
                Utility.Deserialize(reader, m_kz)
                Utility.Deserialize(reader, m_snr)
                Utility.Deserialize(reader, m_x)
                Utility.Deserialize(reader, m_y)
            Finally
                reader.Flush()
                reader.Close()
            End Try
        End Sub

        ''' <summary>
        ''' All four members are value types, so the property assignments give a fully independent
        ''' copy.
        ''' </summary>
        Public Function Clone() As HilfstabellePfnr Implements ISimpleCloneable(Of HilfstabellePfnr).Clone
            Dim newObject As HilfstabellePfnr = New HilfstabellePfnr
            newObject.kz = kz
            newObject.snr = snr
            newObject.x = x
            newObject.y = y
            Return newObject
        End Function

#End Region

#Region "Transformation"

        Public ReadOnly Property Version() As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        ''' <summary>
        ''' Totals one Char, one Int16 and two Single counts, the same members and order that
        ''' Serialize writes.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Dim num_bytes As Integer = 0
            num_bytes += Utility.SizeOf(kz)
            num_bytes += Utility.SizeOf(snr)
            num_bytes += Utility.SizeOf(x)
            num_bytes += Utility.SizeOf(y)
            Return num_bytes
        End Function

        ''' <summary>
        ''' Sized by SizeOf, filled kz first, and closed in the Finally; an exception from any write
        ''' leaves without a result.
        ''' </summary>
        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            ' 1. Schritt: bereitstellung des MemoryStreams-Objekts
            Dim writer As New Framework.IO.ArchiveStream(Me.SizeOf)
            Dim result() As Byte = Nothing
            Try
                ' 2. Schritt: Conversion des Bytestring
                writer.WriteBytes(Utility.Serialize(m_kz))
                writer.WriteBytes(Utility.Serialize(m_snr))
                writer.WriteBytes(Utility.Serialize(m_x))
                writer.WriteBytes(Utility.Serialize(m_y))

                ' 3. Schritt: Byte-Array aus Datenstrom erzeugen
                result = writer.ToArray()
            Finally
                writer.Flush()
                writer.Close()
            End Try
            Return result
        End Function

#End Region

    End Class

    ''' <summary>
    ''' Holds snr and an x/y pair with no leading Char, so its byte form is shorter than
    ''' HilfstabellePfnr by the size of kz.
    ''' </summary>
    Public NotInheritable Class hilfteil
        Implements ISimpleCloneable(Of hilfteil), ITransformable

        Private Const s_Version As Integer = 1

        Private m_snr As Int16
        Public Property snr() As Int16
            Get
                Return m_snr
            End Get
            Set(ByVal value As Int16)
                m_snr = value
            End Set
        End Property

        Private m_x As Single
        Public Property x() As Single
            Get
                Return m_x
            End Get
            Set(ByVal value As Single)
                m_x = value
            End Set
        End Property

        Private m_y As Single
        Public Property y() As Single
            Get
                Return m_y
            End Get
            Set(ByVal value As Single)
                m_y = value
            End Set
        End Property

#Region "Constructor/Destructor"

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal transformation() As Byte)
            MyBase.New()

            Deserialize(transformation)
        End Sub

#End Region

#Region "Public methods"

        ''' <summary>
        ''' Reads snr, x and y in the order Serialize writes them; a shorter array makes one of the
        ''' reads fail, and the exception leaves after the reader is closed.
        ''' </summary>
        Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
            ' 1. Schritt: Array in eigene MemoryStream-Instanz übernehmen
            Dim reader As New Framework.IO.ArchiveStream(transformation)
            Try
                ' 2. Schritt: Bytestream in Member konvertieren
                Utility.Deserialize(reader, m_snr)
                Utility.Deserialize(reader, m_x)
                Utility.Deserialize(reader, m_y)
            Finally
                reader.Flush()
                reader.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Value-only members, so copying through the properties duplicates the record completely.
        ''' </summary>
        Public Function Clone() As hilfteil Implements ISimpleCloneable(Of hilfteil).Clone
            Dim newObject As hilfteil = New hilfteil
            newObject.snr = snr
            newObject.x = x
            newObject.y = y
            Return newObject
        End Function

#End Region

#Region "Transformation"

        Public ReadOnly Property Version() As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        ''' <summary>
        ''' Sums one Int16 and two Single counts for the writer's initial size.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Dim num_bytes As Integer = 0
            num_bytes += Utility.SizeOf(snr)
            num_bytes += Utility.SizeOf(x)
            num_bytes += Utility.SizeOf(y)
            Return num_bytes
        End Function

        ''' <summary>
        ''' Same three-step pattern as the other transformable classes, writing snr, x and y.
        ''' </summary>
        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            ' 1. Schritt: bereitstellung des MemoryStreams-Objekts
            Dim writer As New Framework.IO.ArchiveStream(Me.SizeOf)
            Dim result() As Byte = Nothing
            Try
                ' 2. Schritt: Conversion des Bytestring
                writer.WriteBytes(Utility.Serialize(m_snr))
                writer.WriteBytes(Utility.Serialize(m_x))
                writer.WriteBytes(Utility.Serialize(m_y))

                ' 3. Schritt: Byte-Array aus Datenstrom erzeugen
                result = writer.ToArray()
            Finally
                writer.Flush()
                writer.Close()
            End Try
            Return result
        End Function

#End Region

    End Class

    ''' <summary>
    ''' Here koord is a Short, not an echtkoord as in hilftab, and bldrnr is a fixed six-slot Short
    ''' array that travels whole through the byte form.
    ''' </summary>
    Public NotInheritable Class hilfsunterteilung
        Implements ISimpleCloneable(Of hilfsunterteilung), ITransformable

        Private Const s_Version As Integer = 1

        Private m_koord As Short
        Public Property koord() As Short
            Get
                Return m_koord
            End Get
            Set(ByVal value As Short)
                m_koord = value
            End Set
        End Property

        Private m_anz As Short
        Public Property anz() As Short
            Get
                Return m_anz
            End Get
            Set(ByVal value As Short)
                m_anz = value
            End Set
        End Property

        ''' <summary>
        ''' Declared with upper bound 5, so it holds 6 elements. That count stays fixed because the
        ''' setter copies into this array instead of replacing it.
        ''' </summary>
        Private m_bldrnr(5) As Short
        Public Property bldrnr() As Short()
            Get
                Return m_bldrnr
            End Get
            Set(ByVal value() As Short)
                ' Example: a 4-element array throws ArgumentOutOfRangeException because 4 <> 6,
                ' while a 6-element array has its values copied in. The caller's array is not
                ' kept, so later changes to it do not reach this object.
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If m_bldrnr.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                System.Array.Copy(value, m_bldrnr, value.Length)
            End Set
        End Property

#Region "Constructor/Destructor"

        Public Sub New()
            MyBase.New()

            ' Passes all six slots to Utility.Initialize with zero; the byte-array constructor
            ' skips this and relies on Deserialize for bldrnr.
            Utility.Initialize(m_bldrnr, CShort(0))
        End Sub

        Public Sub New(ByVal transformation() As Byte)
            MyBase.New()

            Deserialize(transformation)
        End Sub

#End Region

#Region "Public methods"

        ''' <summary>
        ''' Reads koord, anz and then bldrnr, the order Serialize uses. anz is not passed to the
        ''' array read or write, so all six bldrnr entries go through every time, whatever anz
        ''' holds.
        ''' </summary>
        Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
            Dim reader As New Framework.IO.ArchiveStream(transformation)
            Try
                Utility.Deserialize(reader, m_koord)
                Utility.Deserialize(reader, m_anz)
                Utility.Deserialize(reader, m_bldrnr)
            Finally
                reader.Flush()
                reader.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Copies all six entries into the array the new instance's constructor already created, so
        ''' the two objects never share m_bldrnr.
        ''' </summary>
        Public Function Clone() As hilfsunterteilung Implements ISimpleCloneable(Of hilfsunterteilung).Clone
            Dim newObject As hilfsunterteilung = New hilfsunterteilung
            newObject.koord = koord
            newObject.anz = anz
            System.Array.Copy(m_bldrnr, newObject.m_bldrnr, m_bldrnr.Length)
            Return newObject
        End Function

#End Region

#Region "Transformation"

        Public ReadOnly Property Version() As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        ''' <summary>
        ''' Reaches the array through the bldrnr getter, which returns m_bldrnr itself, so the count
        ''' matches what Serialize writes.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Dim num_bytes As Integer = 0
            num_bytes += Utility.SizeOf(koord)
            num_bytes += Utility.SizeOf(anz)
            num_bytes += Utility.SizeOf(bldrnr)
            Return num_bytes
        End Function

        ''' <summary>
        ''' Writes koord, anz and the whole array into a stream sized by SizeOf, then takes the
        ''' array before the Finally closes the writer.
        ''' </summary>
        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim writer As New Framework.IO.ArchiveStream(Me.SizeOf)
            Dim result() As Byte = Nothing
            Try
                writer.WriteBytes(Utility.Serialize(m_koord))
                writer.WriteBytes(Utility.Serialize(m_anz))
                writer.WriteBytes(Utility.Serialize(m_bldrnr))
                result = writer.ToArray()
            Finally
                writer.Flush()
                writer.Close()
            End Try
            Return result
        End Function

#End Region

    End Class

    ''' <summary>
    ''' Only ISimpleCloneable, so this code gives no byte form for it and it can only be duplicated
    ''' via Clone. Most members are two-element arrays (upper bound 1) whose identity never changes:
    ''' setters require length 2 and copy the values in.
    ''' </summary>
    Public NotInheritable Class Hilfspfosten
        Implements ISimpleCloneable(Of Hilfspfosten)

        ''' <summary>
        ''' Kept non-null by its initializer and setter; the setter stores the caller's instance,
        ''' and Clone assigns the result of echtkoord.Clone.
        ''' </summary>
        Private _tKoord As New echtkoord()
        Public Property tKoord() As echtkoord
            Get
                Return _tKoord
            End Get
            Set(ByVal value As echtkoord)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                _tKoord = value
            End Set
        End Property

        ''' <summary>
        ''' New Single(1) {} allocates indices 0 and 1, so two elements, the same count as every
        ''' other array member here.
        ''' </summary>
        Private _eVerh As Single() = New Single(1) {}
        Public Property eVerh() As Single()
            Get
                Return _eVerh
            End Get
            Set(ByVal value As Single())
                ' Example: New Single() {1.5!, 2.5!} is copied in slot by slot, and a
                ' three-element array throws ArgumentOutOfRangeException because 3 <> 2.
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If _eVerh.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                System.Array.Copy(value, _eVerh, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Same fixed two-slot rule as eVerh; the getter hands out the live array, so writing
        ''' iVerb(0) through it changes this instance directly.
        ''' </summary>
        Private _iVerb(1) As Short
        Public Property iVerb() As Short()
            Get
                Return _iVerb
            End Get
            Set(ByVal value() As Short)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If _iVerb.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                System.Array.Copy(value, _iVerb, value.Length)
            End Set
        End Property

        Private _iMit(1) As Short
        Public Property iMit() As Short()
            Get
                Return _iMit
            End Get
            Set(ByVal value() As Short)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If _iMit.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                System.Array.Copy(value, _iMit, value.Length)
            End Set
        End Property

        Private _iInfo(1) As Short
        Public Property iInfo() As Short()
            Get
                Return _iInfo
            End Get
            Set(ByVal value() As Short)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If _iInfo.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                System.Array.Copy(value, _iInfo, value.Length)
            End Set
        End Property

        Private _iLageQ(1) As Short
        Public Property iLageQ() As Short()
            Get
                Return _iLageQ
            End Get
            Set(ByVal value() As Short)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If _iLageQ.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                System.Array.Copy(value, _iLageQ, value.Length)
            End Set
        End Property

        Private _iIdent(1) As Short
        Public Property iIdent() As Short()
            Get
                Return _iIdent
            End Get
            Set(ByVal value() As Short)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If _iIdent.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                System.Array.Copy(value, _iIdent, value.Length)
            End Set
        End Property

        Private _iNr(1) As Short
        Public Property iNr() As Short()
            Get
                Return _iNr
            End Get
            Set(ByVal value() As Short)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If _iNr.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                System.Array.Copy(value, _iNr, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' The only scalar member of the class, copied by value in Clone.
        ''' </summary>
        Private m_iWas As Short
        Public Property iWas() As Short
            Get
                Return m_iWas
            End Get
            Set(ByVal value As Short)
                m_iWas = value
            End Set
        End Property

        ''' <summary>
        ''' Two flags that share the length rule of the other arrays; the setter copies both values
        ''' in.
        ''' </summary>
        Private _bGekoppelt(1) As Boolean
        Public Property bGekoppelt() As Boolean()
            Get
                Return _bGekoppelt
            End Get
            Set(ByVal value() As Boolean)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If _bGekoppelt.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                System.Array.Copy(value, _bGekoppelt, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Array.Copy in the setter copies the string references into this object's two slots. .NET
        ''' strings are immutable, so later reassignment of the caller's slots does not reach these.
        ''' </summary>
        Private _sEvSys(1) As String
        Public Property sEvSys() As String()
            Get
                Return _sEvSys
            End Get
            Set(ByVal value() As String)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If _sEvSys.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                System.Array.Copy(value, _sEvSys, value.Length)
            End Set
        End Property

#Region "Constructor/Destructor"

        ''' <summary>
        ''' Each array is passed to Utility.Initialize with its type's empty value: 0.0!, CShort(0),
        ''' False or String.Empty. tKoord needs no call because its initializer already created it.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            Utility.Initialize(_eVerh, 0.0!)
            Utility.Initialize(_iVerb, CShort(0))
            Utility.Initialize(_iMit, CShort(0))
            Utility.Initialize(_iInfo, CShort(0))
            Utility.Initialize(_iLageQ, CShort(0))
            Utility.Initialize(_iIdent, CShort(0))
            Utility.Initialize(_iNr, CShort(0))
            Utility.Initialize(_bGekoppelt, False)
            Utility.Initialize(_sEvSys, String.Empty)
        End Sub

#End Region

#Region "Public methods"

        ''' <summary>
        ''' Value arrays are copied with Array.Copy into the arrays the new instance's constructor
        ''' made, the string array goes through Utility.Clone, and tKoord goes through
        ''' echtkoord.Clone. That way the copy holds none of this instance's array objects.
        ''' </summary>
        Public Function Clone() As Hilfspfosten Implements ISimpleCloneable(Of Hilfspfosten).Clone
            Dim newObject As Hilfspfosten = New Hilfspfosten
            newObject.tKoord = tKoord.Clone
            System.Array.Copy(_eVerh, newObject._eVerh, _eVerh.Length)
            System.Array.Copy(_iVerb, newObject._iVerb, _iVerb.Length)
            System.Array.Copy(_iMit, newObject._iMit, _iMit.Length)
            System.Array.Copy(_iInfo, newObject._iInfo, _iInfo.Length)
            System.Array.Copy(_iLageQ, newObject._iLageQ, _iLageQ.Length)
            System.Array.Copy(_iIdent, newObject._iIdent, _iIdent.Length)
            System.Array.Copy(_iNr, newObject._iNr, _iNr.Length)
            newObject.iWas = iWas
            System.Array.Copy(_bGekoppelt, newObject._bGekoppelt, _bGekoppelt.Length)
            Utility.Clone(_sEvSys, newObject._sEvSys)
            Return newObject
        End Function

#End Region

    End Class

    ''' <summary>
    ''' A clone-only record like Hilfspfosten, with scalar flags and measures, one echtkoord and two
    ''' FixedString profile members created with 11 as their size argument.
    ''' </summary>
    Public NotInheritable Class HilfStirnseite
        Implements ISimpleCloneable(Of HilfStirnseite)

        Private m_iUrSeite As Short
        Public Property iUrSeite() As Short
            Get
                Return m_iUrSeite
            End Get
            Set(ByVal value As Short)
                m_iUrSeite = value
            End Set
        End Property

        Private m_iIdxGll As Short
        Public Property iIdxGll() As Short
            Get
                Return m_iIdxGll
            End Get
            Set(ByVal value As Short)
                m_iIdxGll = value
            End Set
        End Property

        Private m_iBogenPtr As Short
        Public Property iBogenPtr() As Short
            Get
                Return m_iBogenPtr
            End Get
            Set(ByVal value As Short)
                m_iBogenPtr = value
            End Set
        End Property

        Private m_bKlinkschnitt As Boolean
        Public Property bKlinkschnitt() As Boolean
            Get
                Return m_bKlinkschnitt
            End Get
            Set(ByVal value As Boolean)
                m_bKlinkschnitt = value
            End Set
        End Property

        Private m_bAnsYspr As Boolean
        Public Property bAnsYspr() As Boolean
            Get
                Return m_bAnsYspr
            End Get
            Set(ByVal value As Boolean)
                m_bAnsYspr = value
            End Set
        End Property

        Private m_bAnkerpunkt As Boolean
        Public Property bAnkerpunkt() As Boolean
            Get
                Return m_bAnkerpunkt
            End Get
            Set(ByVal value As Boolean)
                m_bAnkerpunkt = value
            End Set
        End Property

        Private m_eBreite As Single
        Public Property eBreite() As Single
            Get
                Return m_eBreite
            End Get
            Set(ByVal value As Single)
                m_eBreite = value
            End Set
        End Property

        Private m_eFalz As Single
        Public Property eFalz() As Single
            Get
                Return m_eFalz
            End Get
            Set(ByVal value As Single)
                m_eFalz = value
            End Set
        End Property

        Private m_eFalzFormel As Single
        Public Property eFalzFormel() As Single
            Get
                Return m_eFalzFormel
            End Get
            Set(ByVal value As Single)
                m_eFalzFormel = value
            End Set
        End Property

        Private m_eAbzugGll As Single
        Public Property eAbzugGll() As Single
            Get
                Return m_eAbzugGll
            End Get
            Set(ByVal value As Single)
                m_eAbzugGll = value
            End Set
        End Property

        Private m_eZE As Single
        Public Property eZE() As Single
            Get
                Return m_eZE
            End Get
            Set(ByVal value As Single)
                m_eZE = value
            End Set
        End Property

        ''' <summary>
        ''' Created by the initializer and never allowed to become Nothing; other instances are
        ''' stored by reference.
        ''' </summary>
        Private _tKoord As New echtkoord()
        Public Property tKoord() As echtkoord
            Get
                Return _tKoord
            End Get
            Set(ByVal value As echtkoord)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                _tKoord = value
            End Set
        End Property

        Private m_sTyp As Char
        Public Property sTyp() As Char
            Get
                Return m_sTyp
            End Get
            Set(ByVal value As Char)
                m_sTyp = value
            End Set
        End Property

        Private m_sKenn As Char
        Public Property sKenn() As Char
            Get
                Return m_sKenn
            End Get
            Set(ByVal value As Char)
                m_sKenn = value
            End Set
        End Property

        ''' <summary>
        ''' Constructed with 11; the setter builds replacements with this instance's Length, so the
        ''' size argument comes from the existing field and not from the value passed in.
        ''' </summary>
        Private _sQuerProf As New Construction.Text.FixedString(11)
        Public Property sQuerProf() As Construction.Text.FixedString
            Get
                Return _sQuerProf
            End Get
            Set(ByVal value As Construction.Text.FixedString)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                ' A value of another width is accepted rather than refused; it is passed into a
                ' new FixedString built with the current Length, and the caller's instance itself
                ' is not stored.
                _sQuerProf = New Construction.Text.FixedString(_sQuerProf.Length, value)
            End Set
        End Property

        Private _sLaengsProf As New Construction.Text.FixedString(11)
        Public Property sLaengsProf() As Construction.Text.FixedString
            Get
                Return _sLaengsProf
            End Get
            Set(ByVal value As Construction.Text.FixedString)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                _sLaengsProf = New Construction.Text.FixedString(_sLaengsProf.Length, value)
            End Set
        End Property

#Region "Constructor/Destructor"

        ''' <summary>
        ''' Nothing to set up: scalars start at their type defaults, and the reference members come
        ''' from their field initializers.
        ''' </summary>
        Public Sub New()
            MyBase.New()

        End Sub

#End Region

#Region "Public methods"

        ''' <summary>
        ''' tKoord and both profile strings go through their own Clone and then the setters. For
        ''' sQuerProf and sLaengsProf the setter wraps the clone in a further FixedString of the
        ''' current Length, so the copy's width follows the new instance's field.
        ''' </summary>
        Public Function Clone() As HilfStirnseite Implements ISimpleCloneable(Of HilfStirnseite).Clone
            Dim newObject As HilfStirnseite = New HilfStirnseite
            newObject.iUrSeite = iUrSeite
            newObject.iIdxGll = iIdxGll
            newObject.iBogenPtr = iBogenPtr
            newObject.bKlinkschnitt = bKlinkschnitt
            newObject.bAnsYspr = bAnsYspr
            newObject.bAnkerpunkt = bAnkerpunkt
            newObject.eBreite = eBreite
            newObject.eFalz = eFalz
            newObject.eFalzFormel = eFalzFormel
            newObject.eAbzugGll = eAbzugGll
            newObject.eZE = eZE
            newObject.tKoord = tKoord.Clone
            newObject.sTyp = sTyp
            newObject.sKenn = sKenn
            newObject.sQuerProf = sQuerProf.Clone
            newObject.sLaengsProf = sLaengsProf.Clone
            Return newObject
        End Function

#End Region

    End Class

End Namespace
