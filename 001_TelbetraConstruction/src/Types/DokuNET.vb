' Defines small record types holding integer, character, floating-point and string values, each
' with a copy method. The first five classes can also turn themselves into bytes and back.
' Serialize creates an ArchiveStream sized by SizeOf, appends each field through Utility.Serialize
' in a fixed order and returns the bytes. Deserialize and the byte-array constructor read the same
' fields back in that same order, so SizeOf, Serialize and Deserialize must always list the fields
' identically. The other classes offer only Clone, and one of them also parses a byte blob of
' conditions into a query item list and its variables.
Imports Telbetra.Framework.IO

Namespace Types

    ''' <summary>
    ''' Holds two Int16 values and a Byte4 and turns them into bytes and back in the order index,
    ''' merkmass, masslinie.
    ''' </summary>
    Public NotInheritable Class steuerhierarchie : Implements ISimpleCloneable(Of steuerhierarchie), ITransformable
        Private m_index As Int16
        ''' <summary>
        ''' Created here so merkmass is never Nothing. The field initializer runs in both
        ''' constructors before their bodies, and the setter refuses Nothing, so Clone, SizeOf and
        ''' Serialize can use merkmass without a check.
        ''' </summary>
        Private m_merkmass As New Byte4
        Private m_masslinie As Int16

        ''' <summary>
        ''' Leaves index and masslinie at zero and merkmass as the instance created by its field
        ''' initializer.
        ''' </summary>
        Public Sub New()
        End Sub

        ''' <summary>
        ''' Rebuilds an instance from bytes made by Serialize. The field initializers have already
        ''' run at this point, so Deserialize fills an object that is already constructed, and the
        ''' bytes must follow the layout index, merkmass, masslinie.
        ''' </summary>
        Public Sub New(transformation As Byte())
            Me.Deserialize(transformation)
        End Sub

        Public Property index As Int16
            Get
                Return m_index
            End Get
            Set(value As Int16)
                m_index = value
            End Set
        End Property

        Public Property merkmass As Byte4
            Get
                Return m_merkmass
            End Get
            Set(value As Byte4)
                ' This check also protects SizeOf, Serialize and Clone, since all three call into
                ' merkmass directly.
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_merkmass = value
            End Set
        End Property

        Public Property masslinie As Int16
            Get
                Return m_masslinie
            End Get
            Set(value As Int16)
                m_masslinie = value
            End Set
        End Property

        ''' <summary>
        ''' Only reported through Version. Serialize does not write this number into the bytes, so
        ''' the stored layout carries no version marker.
        ''' </summary>
        Private Const s_Version As Integer = 1
        ''' <summary>
        ''' Ruft die Versionsnummer des ITransformable-Typs ab.
        ''' </summary>
        ''' <returns>Die aktuelle Versionsnummer.</returns>
        Public ReadOnly Property Version As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        ''' <summary>
        ''' Transformiert eine Byte-Folge zurück in das Objekt.
        ''' </summary>
        ''' <param name="transformation">Byte-Folge des Objekt wie sie von der Serialize-Methode erzeugt wurde.</param>
        Public Sub Deserialize(transformation As Byte()) Implements ITransformable.Deserialize
            ' The reads below must follow the write order in Serialize. Swapping two of them would
            ' assign bytes meant for one field to another.
            Dim archive As New ArchiveStream(transformation)
            Try
                Utility.Deserialize(archive, index)
                Utility.Deserialize(archive, merkmass)
                Utility.Deserialize(archive, masslinie)
            Finally
                ' Flush and Close run whether or not a read throws, so the archive is released and
                ' any exception still reaches the caller.
                archive.Flush()
                archive.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Erzeugt eine neue Instanz des Objekts mit gleichen Werten.
        ''' </summary>
        ''' <returns>Eine Kopie des Objekts.</returns>
        Public Function Clone() As steuerhierarchie Implements ISimpleCloneable(Of steuerhierarchie).Clone
            ' The copy receives the result of merkmass.Clone() instead of the same Byte4
            ' reference, while the two Int16 values are copied by value.
            Return New steuerhierarchie With {.index = Me.index,
                                                        .merkmass = Me.merkmass.Clone(),
                                                        .masslinie = Me.masslinie
                                                        }
        End Function

        ''' <summary>
        ''' Ruft die benötigte Groesse zum Speichern des Objekts ab.
        ''' </summary>
        ''' <returns>Die Groesse in Bytes.</returns>
        Public Function SizeOf() As Int32 Implements ITransformable.SizeOf
            ' Adds the size that Utility.SizeOf reports for each field, starting from zero.
            ' Serialize passes this total to the ArchiveStream constructor, so it has to cover
            ' exactly the fields written there.
            Return 0 _
                        + Utility.SizeOf(index) _
                        + Utility.SizeOf(merkmass) _
                        + Utility.SizeOf(masslinie)
        End Function

        ''' <summary>
        ''' Serialisiert das Objekt in eine Byte-Folge.
        ''' </summary>
        ''' <returns>Die Byte-Folge.</returns>
        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            ' The archive is created with the total from SizeOf, which matches the three fields
            ' written below.
            Dim archive As New ArchiveStream(SizeOf())
            Dim result As Byte() = Nothing
            Try
                ' Each field is converted by Utility.Serialize and appended. This sequence is the
                ' layout that Deserialize and the byte-array constructor expect.
                archive.WriteBytes(Utility.Serialize(index))
                archive.WriteBytes(Utility.Serialize(merkmass))
                archive.WriteBytes(Utility.Serialize(masslinie))

                ' The bytes are taken while the archive is still open, and the Finally block
                ' closes it afterwards.
                result = archive.ToArray()
            Finally
                archive.Flush()
                archive.Close()
            End Try
            ' If a write throws, Finally still closes the archive and the exception leaves before
            ' this point. Callers therefore never receive the Nothing that result starts with.
            Return result
        End Function

    End Class

    ''' <summary>
    ''' Pair of Int16 values, iAnfang then iEnde, using the same byte round trip as the other
    ''' transformable types here. Nothing ties the two values to each other.
    ''' </summary>
    Public NotInheritable Class Stulpbereich : Implements ISimpleCloneable(Of Stulpbereich), ITransformable
        Private m_iAnfang As Int16
        Private m_iEnde As Int16
        ''' <summary>
        ''' Both values start at zero.
        ''' </summary>
        Public Sub New()
        End Sub
        ''' <summary>
        ''' Fills both values from bytes in the order iAnfang, iEnde.
        ''' </summary>
        Public Sub New(transformation As Byte())
            Me.Deserialize(transformation)
        End Sub
        Public Property iAnfang As Int16
            Get
                Return m_iAnfang
            End Get
            Set(value As Int16)
                m_iAnfang = value
            End Set
        End Property

        Public Property iEnde As Int16
            Get
                Return m_iEnde
            End Get
            Set(value As Int16)
                m_iEnde = value
            End Set
        End Property

        ''' <summary>
        ''' Returned by Version but not written into the serialized bytes.
        ''' </summary>
        Private Const s_Version As Integer = 1
        ''' <summary>
        ''' Ruft die Versionsnummer des ITransformable-Typs ab.
        ''' </summary>
        ''' <returns>Die aktuelle Versionsnummer.</returns>
        Public ReadOnly Property Version As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        ''' <summary>
        ''' Transformiert eine Byte-Folge zurück in das Objekt.
        ''' </summary>
        ''' <param name="transformation">Byte-Folge des Objekt wie sie von der Serialize-Methode erzeugt wurde.</param>
        Public Sub Deserialize(transformation As Byte()) Implements ITransformable.Deserialize
            ' Reads iAnfang first and iEnde second, the order Serialize writes them. Finally
            ' closes the archive even when a read fails.
            Dim archive As New ArchiveStream(transformation)
            Try
                Utility.Deserialize(archive, iAnfang)
                Utility.Deserialize(archive, iEnde)
            Finally
                archive.Flush()
                archive.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Erzeugt eine neue Instanz des Objekts mit gleichen Werten.
        ''' </summary>
        ''' <returns>Eine Kopie des Objekts.</returns>
        Public Function Clone() As Stulpbereich Implements ISimpleCloneable(Of Stulpbereich).Clone
            ' Both members are value types, so the object initializer gives a fully independent
            ' copy.
            Return New Stulpbereich With {.iAnfang = Me.iAnfang,
                                                        .iEnde = Me.iEnde
                                                        }
        End Function

        ''' <summary>
        ''' Ruft die benötigte Groesse zum Speichern des Objekts ab.
        ''' </summary>
        ''' <returns>Die Groesse in Bytes.</returns>
        Public Function SizeOf() As Int32 Implements ITransformable.SizeOf
            ' The sum of two Int16 sizes. A new field has to be added here, in Serialize and in
            ' Deserialize together, or the archive size and the layout would disagree.
            Return 0 _
                        + Utility.SizeOf(iAnfang) _
                        + Utility.SizeOf(iEnde)
        End Function

        ''' <summary>
        ''' Serialisiert das Objekt in eine Byte-Folge.
        ''' </summary>
        ''' <returns>Die Byte-Folge.</returns>
        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            ' Sized by SizeOf so it matches the two values written next.
            Dim archive As New ArchiveStream(SizeOf())
            Dim result As Byte() = Nothing
            Try
                ' iAnfang is written before iEnde, matching the read order in Deserialize.
                archive.WriteBytes(Utility.Serialize(iAnfang))
                archive.WriteBytes(Utility.Serialize(iEnde))

                ' The bytes are read out before Finally closes the archive.
                result = archive.ToArray()
            Finally
                archive.Flush()
                archive.Close()
            End Try
            ' Only reached when every write succeeded. Otherwise the exception propagates after
            ' the archive is closed.
            Return result
        End Function
    End Class

    ''' <summary>
    ''' Holds three Int16 values and one Single, stored as bytes in the order ax, ay, wink, snr.
    ''' </summary>
    Public NotInheritable Class sucheseite : Implements ISimpleCloneable(Of sucheseite), ITransformable
        Private m_ax As Int16
        Private m_ay As Int16
        ''' <summary>
        ''' The only floating-point member, and the third value in the byte layout.
        ''' </summary>
        Private m_wink As Single
        Private m_snr As Int16
        ''' <summary>
        ''' All four values start at zero.
        ''' </summary>
        Public Sub New()
        End Sub
        ''' <summary>
        ''' Restores ax, ay, wink and snr from bytes written by Serialize, in that order.
        ''' </summary>
        Public Sub New(transformation As Byte())
            Me.Deserialize(transformation)
        End Sub
        Public Property ax As Int16
            Get
                Return m_ax
            End Get
            Set(value As Int16)
                m_ax = value
            End Set
        End Property

        Public Property ay As Int16
            Get
                Return m_ay
            End Get
            Set(value As Int16)
                m_ay = value
            End Set
        End Property

        Public Property wink As Single
            Get
                Return m_wink
            End Get
            Set(value As Single)
                m_wink = value
            End Set
        End Property

        Public Property snr As Int16
            Get
                Return m_snr
            End Get
            Set(value As Int16)
                m_snr = value
            End Set
        End Property

        ''' <summary>
        ''' Returned by Version and not stored with the bytes.
        ''' </summary>
        Private Const s_Version As Integer = 1
        ''' <summary>
        ''' Ruft die Versionsnummer des ITransformable-Typs ab.
        ''' </summary>
        ''' <returns>Die aktuelle Versionsnummer.</returns>
        Public ReadOnly Property Version As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        ''' <summary>
        ''' Transformiert eine Byte-Folge zurück in das Objekt.
        ''' </summary>
        ''' <param name="transformation">Byte-Folge des Objekt wie sie von der Serialize-Methode erzeugt wurde.</param>
        Public Sub Deserialize(transformation As Byte()) Implements ITransformable.Deserialize
            ' The reads follow the Serialize order, so the Single wink is taken third, between ay
            ' and snr.
            Dim archive As New ArchiveStream(transformation)
            Try
                Utility.Deserialize(archive, ax)
                Utility.Deserialize(archive, ay)
                Utility.Deserialize(archive, wink)
                Utility.Deserialize(archive, snr)
            Finally
                ' Runs on success and on failure, so the archive is always closed before control
                ' leaves.
                archive.Flush()
                archive.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Erzeugt eine neue Instanz des Objekts mit gleichen Werten.
        ''' </summary>
        ''' <returns>Eine Kopie des Objekts.</returns>
        Public Function Clone() As sucheseite Implements ISimpleCloneable(Of sucheseite).Clone
            ' All four members are value types, so the copy shares nothing with the original.
            Return New sucheseite With {.ax = Me.ax,
                                        .ay = Me.ay,
                                        .wink = Me.wink,
                                        .snr = Me.snr
                                        }
        End Function

        ''' <summary>
        ''' Ruft die benötigte Groesse zum Speichern des Objekts ab.
        ''' </summary>
        ''' <returns>Die Groesse in Bytes.</returns>
        Public Function SizeOf() As Int32 Implements ITransformable.SizeOf
            ' Adds the size reported for the Single to the three Int16 sizes. The total is
            ' whatever Utility.SizeOf reports for each type.
            Return 0 _
                        + Utility.SizeOf(ax) _
                        + Utility.SizeOf(ay) _
                        + Utility.SizeOf(wink) _
                        + Utility.SizeOf(snr)
        End Function

        ''' <summary>
        ''' Serialisiert das Objekt in eine Byte-Folge.
        ''' </summary>
        ''' <returns>Die Byte-Folge.</returns>
        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            ' The ArchiveStream is created with the total from SizeOf.
            Dim archive As New ArchiveStream(SizeOf())
            Dim result As Byte() = Nothing
            Try
                ' The write order ax, ay, wink, snr is the contract with Deserialize.
                archive.WriteBytes(Utility.Serialize(ax))
                archive.WriteBytes(Utility.Serialize(ay))
                archive.WriteBytes(Utility.Serialize(wink))
                archive.WriteBytes(Utility.Serialize(snr))

                ' Taken before Finally closes the archive.
                result = archive.ToArray()
            Finally
                archive.Flush()
                archive.Close()
            End Try
            ' Only reached after all four writes succeeded.
            Return result
        End Function

    End Class

    ''' <summary>
    ''' Combines an Int16 code, a bildkoord, three Char values and two Int16 numbers. In the byte
    ''' layout the pairs ken1/nr1 and ken2/nr2 follow the bildkoord and vs.
    ''' </summary>
    Public NotInheritable Class Taktuell : Implements ISimpleCloneable(Of Taktuell), ITransformable
        Private m_kode As Int16
        ''' <summary>
        ''' Created here so a is never Nothing. The setter's check keeps it that way, which Clone,
        ''' SizeOf and Serialize rely on.
        ''' </summary>
        Private m_a As New bildkoord
        Private m_vs As Char
        Private m_ken1 As Char
        Private m_nr1 As Int16
        Private m_ken2 As Char
        Private m_nr2 As Int16

        ''' <summary>
        ''' Leaves the scalar members at their defaults and a as the instance from its field
        ''' initializer.
        ''' </summary>
        Public Sub New()
        End Sub

        ''' <summary>
        ''' The field initializer has already created a, then Deserialize fills every member from
        ''' the bytes.
        ''' </summary>
        Public Sub New(transformation As Byte())
            Me.Deserialize(transformation)
        End Sub

        Public Property kode As Int16
            Get
                Return m_kode
            End Get
            Set(value As Int16)
                m_kode = value
            End Set
        End Property

        Public Property a As bildkoord
            Get
                Return m_a
            End Get
            Set(value As bildkoord)
                ' Refusing Nothing keeps a.Clone() and the size and serialize calls from meeting a
                ' null reference.
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_a = value
            End Set
        End Property

        Public Property vs As Char
            Get
                Return m_vs
            End Get
            Set(value As Char)
                m_vs = value
            End Set
        End Property

        Public Property ken1 As Char
            Get
                Return m_ken1
            End Get
            Set(value As Char)
                m_ken1 = value
            End Set
        End Property

        Public Property nr1 As Int16
            Get
                Return m_nr1
            End Get
            Set(value As Int16)
                m_nr1 = value
            End Set
        End Property

        Public Property ken2 As Char
            Get
                Return m_ken2
            End Get
            Set(value As Char)
                m_ken2 = value
            End Set
        End Property

        Public Property nr2 As Int16
            Get
                Return m_nr2
            End Get
            Set(value As Int16)
                m_nr2 = value
            End Set
        End Property

        ''' <summary>
        ''' Returned by Version only, since the serialized bytes carry no version.
        ''' </summary>
        Private Const s_Version As Integer = 1
        ''' <summary>
        ''' Ruft die Versionsnummer des ITransformable-Typs ab.
        ''' </summary>
        ''' <returns>Die aktuelle Versionsnummer.</returns>
        Public ReadOnly Property Version As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        ''' <summary>
        ''' Transformiert eine Byte-Folge zurück in das Objekt.
        ''' </summary>
        ''' <param name="transformation">Byte-Folge des Objekt wie sie von der Serialize-Methode erzeugt wurde.</param>
        Public Sub Deserialize(transformation As Byte()) Implements ITransformable.Deserialize
            ' The reads must stay in the order kode, a, vs, ken1, nr1, ken2, nr2. The bildkoord
            ' comes second, so moving it would shift every following value.
            Dim archive As New ArchiveStream(transformation)
            Try
                Utility.Deserialize(archive, kode)
                Utility.Deserialize(archive, a)
                Utility.Deserialize(archive, vs)
                Utility.Deserialize(archive, ken1)
                Utility.Deserialize(archive, nr1)
                Utility.Deserialize(archive, ken2)
                Utility.Deserialize(archive, nr2)
            Finally
                ' Closes the archive whether or not one of the seven reads throws.
                archive.Flush()
                archive.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Erzeugt eine neue Instanz des Objekts mit gleichen Werten.
        ''' </summary>
        ''' <returns>Eine Kopie des Objekts.</returns>
        Public Function Clone() As Taktuell Implements ISimpleCloneable(Of Taktuell).Clone
            ' a is copied through its own Clone, so the new instance gets a separate bildkoord.
            ' The Char and Int16 members are copied by value.
            Return New Taktuell With {.kode = Me.kode,
                                        .a = Me.a.Clone(),
                                        .vs = Me.vs,
                                        .ken1 = Me.ken1,
                                        .nr1 = Me.nr1,
                                        .ken2 = Me.ken2,
                                        .nr2 = Me.nr2
                                        }
        End Function

        ''' <summary>
        ''' Ruft die benötigte Groesse zum Speichern des Objekts ab.
        ''' </summary>
        ''' <returns>Die Groesse in Bytes.</returns>
        Public Function SizeOf() As Int32 Implements ITransformable.SizeOf
            ' Includes the size reported for the bildkoord alongside the six scalar sizes. It must
            ' list the same seven fields that Serialize writes.
            Return 0 _
                        + Utility.SizeOf(kode) _
                        + Utility.SizeOf(a) _
                        + Utility.SizeOf(vs) _
                        + Utility.SizeOf(ken1) _
                        + Utility.SizeOf(nr1) _
                        + Utility.SizeOf(ken2) _
                        + Utility.SizeOf(nr2)
        End Function

        ''' <summary>
        ''' Serialisiert das Objekt in eine Byte-Folge.
        ''' </summary>
        ''' <returns>Die Byte-Folge.</returns>
        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            ' Created with the size from SizeOf, which covers all seven fields written below.
            Dim archive As New ArchiveStream(SizeOf())
            Dim result As Byte() = Nothing
            Try
                ' The write sequence here is the layout Deserialize reads back, one field after
                ' another.
                archive.WriteBytes(Utility.Serialize(kode))
                archive.WriteBytes(Utility.Serialize(a))
                archive.WriteBytes(Utility.Serialize(vs))
                archive.WriteBytes(Utility.Serialize(ken1))
                archive.WriteBytes(Utility.Serialize(nr1))
                archive.WriteBytes(Utility.Serialize(ken2))
                archive.WriteBytes(Utility.Serialize(nr2))

                ' The result is taken while the archive is still open.
                result = archive.ToArray()
            Finally
                archive.Flush()
                archive.Close()
            End Try
            ' Only reached when all seven writes succeeded.
            Return result
        End Function

    End Class

    ''' <summary>
    ''' Holds two Char values, three Int16 values and two fixed-length Single arrays x and y. They
    ''' are stored as bytes in the order fz, kz, ptr, x, y, knr, erlaubt.
    ''' </summary>
    Public NotInheritable Class Takverbindung : Implements ISimpleCloneable(Of Takverbindung), ITransformable
        Private m_fz As Char
        Private m_kz As Char
        Private m_ptr As Int16
        ''' <summary>
        ''' Upper bound 6 gives seven elements, indices 0 through 6. The length stays fixed because
        ''' the setter copies into this array instead of replacing it.
        ''' </summary>
        Private m_x(6) As Single
        ''' <summary>
        ''' Seven elements, indices 0 through 6, kept at that length by the y setter in the same way
        ''' as x.
        ''' </summary>
        Private m_y(6) As Single
        Private m_knr As Int16
        Private m_erlaubt As Int16

        ''' <summary>
        ''' Fills every element of x and y with 0 through Utility.Initialize. The byte-array
        ''' constructor skips this step because Deserialize supplies the values.
        ''' </summary>
        Public Sub New()
            Utility.Initialize(Me.x, 0)
            Utility.Initialize(Me.y, 0)
        End Sub

        ''' <summary>
        ''' Only the arrays from the field initializers exist before Deserialize fills every member.
        ''' </summary>
        Public Sub New(transformation As Byte())
            Me.Deserialize(transformation)
        End Sub

        Public Property fz As Char
            Get
                Return m_fz
            End Get
            Set(value As Char)
                m_fz = value
            End Set
        End Property

        Public Property kz As Char
            Get
                Return m_kz
            End Get
            Set(value As Char)
                m_kz = value
            End Set
        End Property

        Public Property ptr As Int16
            Get
                Return m_ptr
            End Get
            Set(value As Int16)
                m_ptr = value
            End Set
        End Property

        ''' <summary>
        ''' The getter returns the internal array itself, so a caller writing x(i) changes this
        ''' instance directly.
        ''' </summary>
        Public Property x As Single()
            Get
                Return m_x
            End Get
            Set(value As Single())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' Only an array with the same seven elements is accepted. For example, New
                ' Single(6) {} passes, while New Single(5) {}, which has six elements, throws
                ' ArgumentOutOfRangeException.
                If (Me.m_x.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
                ' Copies the values into the existing array, so arrays obtained earlier from the
                ' getter keep reflecting this object, and the caller's array is not kept.
                Array.Copy(value, Me.m_x, value.Length)
            End Set
        End Property

        Public Property y As Single()
            Get
                ' Returns the internal array, so element writes by the caller change this
                ' instance.
                Return m_y
            End Get
            Set(value As Single())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' Same rule as x: the length must be seven, or ArgumentOutOfRangeException is
                ' thrown before anything is copied.
                If (m_y.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
                ' The values are copied in, so the array instance held by this object never
                ' changes.
                Array.Copy(value, m_y, value.Length)
            End Set
        End Property

        Public Property knr As Int16
            Get
                Return m_knr
            End Get
            Set(value As Int16)
                m_knr = value
            End Set
        End Property

        Public Property erlaubt As Int16
            Get
                Return m_erlaubt
            End Get
            Set(value As Int16)
                m_erlaubt = value
            End Set
        End Property

        ''' <summary>
        ''' Exposed through Version but not written into the bytes.
        ''' </summary>
        Private Const s_Version As Integer = 1
        ''' <summary>
        ''' Ruft die Versionsnummer des ITransformable-Typs ab.
        ''' </summary>
        ''' <returns>Die aktuelle Versionsnummer.</returns>
        Public ReadOnly Property Version As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        ''' <summary>
        ''' Transformiert eine Byte-Folge zurück in das Objekt.
        ''' </summary>
        ''' <param name="transformation">Byte-Folge des Objekt wie sie von der Serialize-Methode erzeugt wurde.</param>
        Public Sub Deserialize(transformation As Byte()) Implements ITransformable.Deserialize
            ' The arrays x and y are read whole, between ptr and knr. The sequence must mirror
            ' Serialize exactly.
            Dim archive As New ArchiveStream(transformation)
            Try
                Utility.Deserialize(archive, fz)
                Utility.Deserialize(archive, kz)
                Utility.Deserialize(archive, ptr)
                Utility.Deserialize(archive, x)
                Utility.Deserialize(archive, y)
                Utility.Deserialize(archive, knr)
                Utility.Deserialize(archive, erlaubt)
            Finally
                ' Closes the archive even if reading one of the arrays fails.
                archive.Flush()
                archive.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Erzeugt eine neue Instanz des Objekts mit gleichen Werten.
        ''' </summary>
        ''' <returns>Eine Kopie des Objekts.</returns>
        Public Function Clone() As Takverbindung Implements ISimpleCloneable(Of Takverbindung).Clone
            ' Starts from a default instance, whose constructor has already zeroed x and y, and
            ' then overwrites every member.
            Dim result As New Takverbindung

            result.fz = Me.fz
            result.kz = Me.kz
            result.ptr = Me.ptr
            ' Copies the seven values into the arrays owned by result, so the original and the
            ' copy never share an x or y array.
            Array.Copy(Me.x, result.x, Me.x.Length)
            Array.Copy(Me.y, result.y, Me.y.Length)
            result.knr = Me.knr
            result.erlaubt = Me.erlaubt

            Return result
        End Function

        ''' <summary>
        ''' Ruft die benötigte Groesse zum Speichern des Objekts ab.
        ''' </summary>
        ''' <returns>Die Groesse in Bytes.</returns>
        Public Function SizeOf() As Int32 Implements ITransformable.SizeOf
            ' Includes the sizes Utility.SizeOf reports for both arrays. Their length is seven
            ' because the setters refuse any other length.
            Return 0 _
                        + Utility.SizeOf(fz) _
                        + Utility.SizeOf(kz) _
                        + Utility.SizeOf(ptr) _
                        + Utility.SizeOf(x) _
                        + Utility.SizeOf(y) _
                        + Utility.SizeOf(knr) _
                        + Utility.SizeOf(erlaubt)
        End Function

        ''' <summary>
        ''' Serialisiert das Objekt in eine Byte-Folge.
        ''' </summary>
        ''' <returns>Die Byte-Folge.</returns>
        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            ' Sized from SizeOf, which covers the scalars and both arrays.
            Dim archive As New ArchiveStream(SizeOf())
            Dim result As Byte() = Nothing
            Try
                archive.WriteBytes(Utility.Serialize(fz))
                archive.WriteBytes(Utility.Serialize(kz))
                archive.WriteBytes(Utility.Serialize(ptr))
                ' x and y are written whole, after ptr and before knr, matching the read order.
                archive.WriteBytes(Utility.Serialize(x))
                archive.WriteBytes(Utility.Serialize(y))
                archive.WriteBytes(Utility.Serialize(knr))
                archive.WriteBytes(Utility.Serialize(erlaubt))

                ' Taken before the archive is closed in Finally.
                result = archive.ToArray()
            Finally
                archive.Flush()
                archive.Close()
            End Try
            ' Only reached after all seven writes succeeded.
            Return result
        End Function

    End Class

    ''' <summary>
    ''' Five auto-implemented Int16 values with a copy method. This class has no byte serialization.
    ''' </summary>
    Public NotInheritable Class TanlgebogeneGll : Implements ISimpleCloneable(Of TanlgebogeneGll)


        ''' <summary>
        ''' All five values start at zero.
        ''' </summary>
        Public Sub New()

        End Sub

        Public Property iIdx As Int16
        Public Property iIdxLage As Int16
        Public Property iWo As Int16
        Public Property iIdxWo As Int16
        Public Property iLageWo As Int16

        ''' <summary>
        ''' Erzeugt eine neue Instanz des Objekts mit gleichen Werten.
        ''' </summary>
        ''' <returns>Eine Kopie des Objekts.</returns>
        Public Function Clone() As TanlgebogeneGll Implements ISimpleCloneable(Of TanlgebogeneGll).Clone
            ' All members are value types, so the object initializer yields an independent copy.
            Return New TanlgebogeneGll With {.iIdx = Me.iIdx,
                                                           .iIdxLage = Me.iIdxLage,
                                                           .iWo = Me.iWo,
                                                           .iIdxWo = Me.iIdxWo,
                                                           .iLageWo = Me.iLageWo
                                                           }
        End Function
    End Class

    ''' <summary>
    ''' Holds two Int16 values and three two-element string arrays, with a copy method that gives
    ''' the copy its own arrays.
    ''' </summary>
    Public NotInheritable Class TASausfuehrung : Implements ISimpleCloneable(Of TASausfuehrung)


        ''' <summary>
        ''' The array field initializers run before this body even though they are declared further
        ''' down, so Initialize receives allocated arrays, with String.Empty as the fill value.
        ''' </summary>
        Public Sub New()
            Utility.Initialize(Me.sBeschichter, String.Empty)
            Utility.Initialize(Me.sAusfPalette, String.Empty)
            Utility.Initialize(Me.sAusfVariante, String.Empty)
        End Sub

        Public Property iLage As Int16
        Public Property iBeschichtArt As Int16
        ''' <summary>
        ''' Upper bound 1 gives two elements, indices 0 and 1, and the setter insists on that
        ''' length.
        ''' </summary>
        Private m_sBeschichter(1) As String

        ''' <summary>
        ''' The getter returns the internal array, so element writes by callers change this
        ''' instance.
        ''' </summary>
        Public Property sBeschichter As String()
            Get
                Return m_sBeschichter
            End Get
            Set(value As String())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' For example, New String(1) {} has two elements and passes, while New String(2)
                ' {} has three and throws ArgumentOutOfRangeException.
                If (m_sBeschichter.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
                ' Copies the string references into the existing array, so the array instance
                ' owned by this object never changes.
                Array.Copy(value, m_sBeschichter, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Two elements, indices 0 and 1, guarded by the same length check in its setter.
        ''' </summary>
        Private m_sAusfPalette(1) As String

        Public Property sAusfPalette As String()
            Get
                Return m_sAusfPalette
            End Get
            Set(value As String())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' Any length other than two is refused before anything is copied.
                If (m_sAusfPalette.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_sAusfPalette, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Two elements, indices 0 and 1, like the other two arrays.
        ''' </summary>
        Private m_sAusfVariante(1) As String

        Public Property sAusfVariante As String()
            Get
                Return m_sAusfVariante
            End Get
            Set(value As String())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' The same two-element length rule as the other array setters applies here.
                If (m_sAusfVariante.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_sAusfVariante, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Erzeugt eine neue Instanz des Objekts mit gleichen Werten.
        ''' </summary>
        ''' <returns>Eine Kopie des Objekts.</returns>
        Public Function Clone() As TASausfuehrung Implements ISimpleCloneable(Of TASausfuehrung).Clone
            ' The constructor of the new instance allocates and initializes its own three arrays
            ' before the values are copied across.
            Dim result As New TASausfuehrung

            result.iLage = Me.iLage
            result.iBeschichtArt = Me.iBeschichtArt
            ' Utility.Clone is given this instance's array first and the copy's own array second,
            ' so the copy keeps separate array instances.
            Utility.Clone(Me.sBeschichter, result.sBeschichter)
            Utility.Clone(Me.sAusfPalette, result.sAusfPalette)
            Utility.Clone(Me.sAusfVariante, result.sAusfVariante)

            Return result
        End Function
    End Class

    ''' <summary>
    ''' Three strings and two Int16 values with a copy method. The strings start as String.Empty,
    ''' and their setters refuse Nothing, so they are never null.
    ''' </summary>
    Public NotInheritable Class TASausfvariante : Implements ISimpleCloneable(Of TASausfvariante)


        Public Sub New()

        End Sub
        ''' <summary>
        ''' Starts as String.Empty, so the getter returns a non-null value even before anything is
        ''' assigned.
        ''' </summary>
        Private m_sBeschichter As String = String.Empty

        Public Property sBeschichter As String
            Get
                Return m_sBeschichter
            End Get
            Set(value As String)
                ' Rejecting Nothing keeps the non-null rule that Clone depends on.
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sBeschichter = value
            End Set
        End Property
        Private m_sPalette As String = String.Empty

        Public Property sPalette As String
            Get
                Return m_sPalette
            End Get
            Set(value As String)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sPalette = value
            End Set
        End Property
        Private m_sVariante As String = String.Empty

        Public Property sVariante As String
            Get
                Return m_sVariante
            End Get
            Set(value As String)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sVariante = value
            End Set
        End Property

        Public Property iAnzPrg As Int16
        Public Property iPtrPrg As Int16

        ''' <summary>
        ''' Erzeugt eine neue Instanz des Objekts mit gleichen Werten.
        ''' </summary>
        ''' <returns>Eine Kopie des Objekts.</returns>
        Public Function Clone() As TASausfvariante Implements ISimpleCloneable(Of TASausfvariante).Clone
            ' Strings in .NET are immutable, so sharing the references through the object
            ' initializer is enough for an independent copy. The setters' null checks cannot fail
            ' here because the source values are never Nothing.
            Return New TASausfvariante With {.sBeschichter = Me.sBeschichter,
                                                           .sPalette = Me.sPalette,
                                                           .sVariante = Me.sVariante,
                                                           .iAnzPrg = Me.iAnzPrg,
                                                           .iPtrPrg = Me.iPtrPrg
                                                           }
        End Function
    End Class

    ''' <summary>
    ''' Holds two Int16 values, a description and a blob of conditions. SetBedingungen parses the
    ''' blob into a K2DQueryItemListe and the variables that list reports.
    ''' </summary>
    Public NotInheritable Class TASbearbeitungsFilter : Implements ISimpleCloneable(Of TASbearbeitungsFilter)

        Public Sub New()

        End Sub

        Public Property iPtr As Int16
        Public Property iAktion As Int16
        ''' <summary>
        ''' Starts as String.Empty, and the setter keeps it non-null.
        ''' </summary>
        Private m_sBez As String = String.Empty

        Public Property sBez As String
            Get
                Return m_sBez
            End Get
            Set(value As String)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sBez = value
            End Set
        End Property

        ''' <summary>
        ''' Stays Nothing until SetBedingungen runs. There is no setter, so that method is the only
        ''' way to fill it.
        ''' </summary>
        Private m_tBedingungen As K2DQueryItemListe

        Public ReadOnly Property tBedingungen As K2DQueryItemListe
            Get
                Return m_tBedingungen
            End Get
        End Property

        ''' <summary>
        ''' Filled only by SetBedingungen, from the loaded list, and Nothing before that.
        ''' </summary>
        Private m_tVariables As QueryFilterVariables

        Public ReadOnly Property tVariablen As QueryFilterVariables
            Get
                Return m_tVariables
            End Get
        End Property

        ''' <summary>
        ''' Keeps the blob last passed to SetBedingungen so Clone can parse it again for the copy.
        ''' </summary>
        Private m_BedingungenBlob As Byte()

        ''' <summary>
        ''' Stores the blob before parsing, so it is kept even when parsing fails. ByRef has no
        ''' effect here because blob is never reassigned.
        ''' </summary>
        Public Sub SetBedingungen(ByRef blob As Byte())
            Try
                m_BedingungenBlob = blob
                Dim archive As ArchiveStream

                ' The archive reads from the blob that was just stored.
                archive = New ArchiveStream(blob)
                Try
                    ' A new list replaces any previous one before loading, so a second call does
                    ' not keep the earlier conditions.
                    m_tBedingungen = New K2DQueryItemListe
                    m_tBedingungen.LoadFromArchiveStream(archive)
                Finally
                    ' Closes the archive whether or not loading throws.
                    archive.Flush()
                    archive.Close()
                End Try

                ' Only reached after a successful load, once the archive is closed, so the
                ' variables always come from the list just loaded.
                m_tVariables = m_tBedingungen.GetVariables
            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' Erzeugt eine neue Instanz des Objekts mit gleichen Werten.
        ''' </summary>
        ''' <returns>Eine Kopie des Objekts.</returns>
        Public Function Clone() As TASbearbeitungsFilter Implements ISimpleCloneable(Of TASbearbeitungsFilter).Clone
            ' A fresh instance starts with Nothing for the blob, the list and the variables.
            Dim Result As New TASbearbeitungsFilter

            Result.iPtr = Me.iPtr
            Result.iAktion = Me.iAktion
            Result.sBez = Me.sBez

            ' Without a stored blob, the copy keeps Nothing for tBedingungen and tVariablen. With
            ' one, the copy parses the same byte array into its own list and variables instead of
            ' sharing this instance's objects.
            If (Me.m_BedingungenBlob IsNot Nothing) Then
                Result.SetBedingungen(Me.m_BedingungenBlob)
            End If

            Return Result
        End Function
    End Class

    ''' <summary>
    ''' Two strings, sKbez and sBez, which start as String.Empty and never become Nothing, with a
    ''' copy method.
    ''' </summary>
    Public NotInheritable Class TASbearbeitungsKennung : Implements ISimpleCloneable(Of TASbearbeitungsKennung)


        Public Sub New()

        End Sub
        Private m_sKbez As String = String.Empty

        Public Property sKbez As String
            Get
                Return m_sKbez
            End Get
            Set(value As String)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sKbez = value
            End Set
        End Property
        Private m_sBez As String = String.Empty

        Public Property sBez As String
            Get
                Return m_sBez
            End Get
            Set(value As String)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sBez = value
            End Set
        End Property

        ''' <summary>
        ''' Erzeugt eine neue Instanz des Objekts mit gleichen Werten.
        ''' </summary>
        ''' <returns>Eine Kopie des Objekts.</returns>
        Public Function Clone() As TASbearbeitungsKennung Implements ISimpleCloneable(Of TASbearbeitungsKennung).Clone
            ' Both strings are immutable and non-null, so the copy can share the references.
            Return New TASbearbeitungsKennung With {.sKbez = Me.sKbez,
                                                           .sBez = Me.sBez
                                                           }
        End Function
    End Class

    ''' <summary>
    ''' An Int16 iPtr plus two non-null strings, with a copy method.
    ''' </summary>
    Public NotInheritable Class TASbearbeitungsMakro : Implements ISimpleCloneable(Of TASbearbeitungsMakro)


        Public Sub New()

        End Sub

        Public Property iPtr As Int16
        Private m_sKbez As String = String.Empty

        Public Property sKbez As String
            Get
                Return m_sKbez
            End Get
            Set(value As String)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sKbez = value
            End Set
        End Property
        Private m_sBez As String = String.Empty

        Public Property sBez As String
            Get
                Return m_sBez
            End Get
            Set(value As String)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sBez = value
            End Set
        End Property

        ''' <summary>
        ''' Erzeugt eine neue Instanz des Objekts mit gleichen Werten.
        ''' </summary>
        ''' <returns>Eine Kopie des Objekts.</returns>
        Public Function Clone() As TASbearbeitungsMakro Implements ISimpleCloneable(Of TASbearbeitungsMakro).Clone
            ' iPtr is copied by value and the two strings by reference, which is enough because
            ' strings are immutable.
            Return New TASbearbeitungsMakro With {.iPtr = Me.iPtr,
                                                           .sKbez = Me.sKbez,
                                                           .sBez = Me.sBez
                                                           }
        End Function
    End Class

    ''' <summary>
    ''' Four Int16 values and three strings that start as String.Empty and refuse Nothing, with a
    ''' copy method.
    ''' </summary>
    Public NotInheritable Class TASbearbeitungsSystem : Implements ISimpleCloneable(Of TASbearbeitungsSystem)


        Public Sub New()

        End Sub

        Public Property iAktion As Int16
        Public Property iPtr As Int16
        Public Property iAnzF As Int16
        Public Property iPtrF As Int16
        Private m_sKbez As String = String.Empty

        Public Property sKbez As String
            Get
                Return m_sKbez
            End Get
            Set(value As String)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sKbez = value
            End Set
        End Property
        Private m_sBez As String = String.Empty

        Public Property sBez As String
            Get
                Return m_sBez
            End Get
            Set(value As String)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sBez = value
            End Set
        End Property
        Private m_sProfilTypen As String = String.Empty

        Public Property sProfilTypen As String
            Get
                Return m_sProfilTypen
            End Get
            Set(value As String)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sProfilTypen = value
            End Set
        End Property

        ''' <summary>
        ''' Erzeugt eine neue Instanz des Objekts mit gleichen Werten.
        ''' </summary>
        ''' <returns>Eine Kopie des Objekts.</returns>
        Public Function Clone() As TASbearbeitungsSystem Implements ISimpleCloneable(Of TASbearbeitungsSystem).Clone
            ' All seven members are copied. The string setters accept the source values because
            ' those are never Nothing.
            Return New TASbearbeitungsSystem With {.iAktion = Me.iAktion,
                                                           .iPtr = Me.iPtr,
                                                           .iAnzF = Me.iAnzF,
                                                           .iPtrF = Me.iPtrF,
                                                           .sKbez = Me.sKbez,
                                                           .sBez = Me.sBez,
                                                           .sProfilTypen = Me.sProfilTypen
                                                           }
        End Function
    End Class

    ''' <summary>
    ''' Three Int16 values and a non-null string sHersteller, with a copy method.
    ''' </summary>
    Public NotInheritable Class TASbestellnrtab : Implements ISimpleCloneable(Of TASbestellnrtab)


        Public Sub New()

        End Sub

        Public Property iTabNr As Int16
        Public Property iAnzV As Int16
        Public Property iPtrV As Int16
        Private m_sHersteller As String = String.Empty

        Public Property sHersteller As String
            Get
                Return m_sHersteller
            End Get
            Set(value As String)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sHersteller = value
            End Set
        End Property

        ''' <summary>
        ''' Erzeugt eine neue Instanz des Objekts mit gleichen Werten.
        ''' </summary>
        ''' <returns>Eine Kopie des Objekts.</returns>
        Public Function Clone() As TASbestellnrtab Implements ISimpleCloneable(Of TASbestellnrtab).Clone
            ' Value-type members are copied by value and sHersteller by reference, which gives an
            ' independent copy.
            Return New TASbestellnrtab With {.iTabNr = Me.iTabNr,
                                                           .iAnzV = Me.iAnzV,
                                                           .iPtrV = Me.iPtrV,
                                                           .sHersteller = Me.sHersteller
                                                           }
        End Function
    End Class

    ''' <summary>
    ''' Five Int16 values and a non-null background text, with a copy method. Nothing here relates
    ''' iVon to iBis or limits iSegmentLg.
    ''' </summary>
    Public NotInheritable Class TASbestellnrvorschrift : Implements ISimpleCloneable(Of TASbestellnrvorschrift)


        Public Sub New()

        End Sub

        Public Property iSegmentLg As Int16
        Public Property iMarke As Int16
        Public Property iAusrichtung As Int16
        Public Property iVon As Int16
        Public Property iBis As Int16
        Private m_sHintergrundText As String = String.Empty

        Public Property sHintergrundText As String
            Get
                Return m_sHintergrundText
            End Get
            Set(value As String)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sHintergrundText = value
            End Set
        End Property

        ''' <summary>
        ''' Erzeugt eine neue Instanz des Objekts mit gleichen Werten.
        ''' </summary>
        ''' <returns>Eine Kopie des Objekts.</returns>
        Public Function Clone() As TASbestellnrvorschrift Implements ISimpleCloneable(Of TASbestellnrvorschrift).Clone
            ' All six members are copied. The string is shared by reference, which is enough
            ' because strings are immutable.
            Return New TASbestellnrvorschrift With {.iSegmentLg = Me.iSegmentLg,
                                                           .iMarke = Me.iMarke,
                                                           .iAusrichtung = Me.iAusrichtung,
                                                           .iVon = Me.iVon,
                                                           .iBis = Me.iBis,
                                                           .sHintergrundText = Me.sHintergrundText
                                                           }
        End Function
    End Class

    ''' <summary>
    ''' Two strings that start as String.Empty and refuse Nothing, with a copy method.
    ''' </summary>
    Public NotInheritable Class TASdaemmzone : Implements ISimpleCloneable(Of TASdaemmzone)


        Public Sub New()

        End Sub
        Private m_sKbez As String = String.Empty

        Public Property sKbez As String
            Get
                Return m_sKbez
            End Get
            Set(value As String)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sKbez = value
            End Set
        End Property
        Private m_sBez As String = String.Empty

        Public Property sBez As String
            Get
                Return m_sBez
            End Get
            Set(value As String)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sBez = value
            End Set
        End Property

        ''' <summary>
        ''' Erzeugt eine neue Instanz des Objekts mit gleichen Werten.
        ''' </summary>
        ''' <returns>Eine Kopie des Objekts.</returns>
        Public Function Clone() As TASdaemmzone Implements ISimpleCloneable(Of TASdaemmzone).Clone
            ' Both strings are non-null, so the setters' checks pass while the copy is built.
            Return New TASdaemmzone With {.sKbez = Me.sKbez,
                                                           .sBez = Me.sBez
                                                           }
        End Function
    End Class

    ''' <summary>
    ''' A key string and a description string, both non-null from construction on, with a copy
    ''' method.
    ''' </summary>
    Public NotInheritable Class TASeigenschaft : Implements ISimpleCloneable(Of TASeigenschaft)


        Public Sub New()

        End Sub
        Private m_sKey As String = String.Empty

        Public Property sKey As String
            Get
                Return m_sKey
            End Get
            Set(value As String)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sKey = value
            End Set
        End Property
        Private m_sBez As String = String.Empty

        Public Property sBez As String
            Get
                Return m_sBez
            End Get
            Set(value As String)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sBez = value
            End Set
        End Property

        ''' <summary>
        ''' Erzeugt eine neue Instanz des Objekts mit gleichen Werten.
        ''' </summary>
        ''' <returns>Eine Kopie des Objekts.</returns>
        Public Function Clone() As TASeigenschaft Implements ISimpleCloneable(Of TASeigenschaft).Clone
            ' Copies both strings by reference, which gives an independent copy since strings
            ' cannot be changed in place.
            Return New TASeigenschaft With {.sKey = Me.sKey,
                                                           .sBez = Me.sBez
                                                           }
        End Function
    End Class

End Namespace
