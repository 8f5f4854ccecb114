' Defines serializable record classes, each built on one pattern: private fields sit behind
' properties, and every setter of an object-typed member rejects Nothing. Each class implements
' ITransformable through SizeOf, Serialize and Deserialize, and ISimpleCloneable through Clone.
' All three serialization members visit the fields in one fixed order, so a record's bytes are the
' Utility encodings of its fields laid end to end. The classes add nothing between fields, and
' Serialize writes no version mark. The byte-array constructor runs Deserialize directly, so a
' record can be rebuilt with New X(original.Serialize()).
#Region "Imports"

Imports Telbetra.Framework
Imports Telbetra.Framework.IO

#End Region

Namespace Types

    ''' <summary>
    '''Struktur für ART Rollladen Einzelflächen Satz
    ''' </summary>
    Public NotInheritable Class UMrolladenbereichX : Implements ISimpleCloneable(Of UMrolladenbereichX), ITransformable

#Region "Constant Declarations"

        ''' <summary>
        ''' UMrolladenbereichX packs a plain Byte, three Byte2 values, a fixed ten-slot Byte4 array,
        ''' a Byte11X and two more Byte2 values into one record. The constant is only reported
        ''' through the Version property. Serialize below never writes it, so two layouts cannot be
        ''' told apart from their bytes.
        ''' </summary>
        Private Const s_Version As Integer = 1

#End Region

#Region "Constructor Declarations"

        ''' <summary>
        ''' Array slots of a class type start as Nothing, so the parameterless constructor hands the
        ''' array to Utility.Initialize. Clone depends on this constructor because it copies into
        ''' the new instance's existing array rather than assigning a new one.
        ''' </summary>
        Public Sub New()
            Utility.Initialize(eMasse)
        End Sub

        ''' <summary>
        ''' Builds the record straight from bytes made by Serialize. It skips Utility.Initialize and
        ''' leaves eMasse to be filled by Deserialize.
        ''' </summary>
        Public Sub New(ByVal transformation() As Byte)
            Deserialize(transformation)
        End Sub

#End Region

#Region "Variable Declarations"

        Private m_sKz As Byte
        ''' <summary>
        ''' Each object-typed field starts as a fresh instance, and the setters refuse Nothing.
        ''' Together these mean the getters never hand back Nothing, which SizeOf, Serialize and
        ''' Clone depend on because they call into every member unchecked.
        ''' </summary>
        Private m_iUrNr As New Byte2
        Private m_iIdL As New Byte2
        Private m_iIdR As New Byte2
        ''' <summary>
        ''' The upper bound of 9 gives 10 elements, indices 0 to 9. The eMasse setter keeps exactly
        ''' this length.
        ''' </summary>
        Private m_eMasse(9) As Byte4
        Private m_sPanzer As New Byte11X
        Private m_iBedienGruppe As New Byte2
        Private m_iBedienBereich As New Byte2

#End Region

#Region "Property Declarations"

        Public Property sKz() As Byte
            Get
                Return m_sKz
            End Get
            Set(ByVal value As Byte)
                m_sKz = value
            End Set
        End Property

        Public Property iUrNr() As Byte2
            Get
                ' Returns the stored instance itself, not a copy, so changes made through the
                ' returned object show up in this record and in its next Serialize.
                Return m_iUrNr
            End Get
            Set(ByVal value As Byte2)
                ' Refusing Nothing here protects Serialize, SizeOf and Clone, which call
                ' Utility.Serialize, Utility.SizeOf and Clone on this member without their own
                ' checks.
                If value Is Nothing Then Throw New System.ArgumentNullException("value")
                m_iUrNr = value
            End Set
        End Property

        Public Property iIdL() As Byte2
            Get
                Return m_iIdL
            End Get
            Set(ByVal value As Byte2)
                If value Is Nothing Then Throw New System.ArgumentNullException("value")
                m_iIdL = value
            End Set
        End Property

        Public Property iIdR() As Byte2
            Get
                Return m_iIdR
            End Get
            Set(ByVal value As Byte2)
                If value Is Nothing Then Throw New System.ArgumentNullException("value")
                m_iIdR = value
            End Set
        End Property

        Public Property eMasse() As Byte4()
            Get
                ' Returns the live array, so callers can replace single elements in place,
                ' bypassing the length and Nothing checks of the setter.
                Return m_eMasse
            End Get
            Set(ByVal value() As Byte4)
                If value Is Nothing Then Throw New System.ArgumentNullException("value")
                ' Only a 10-element array passes. For example, a 9- or 11-element array throws
                ' ArgumentOutOfRangeException before anything is copied.
                If m_eMasse.Length <> value.Length Then Throw New System.ArgumentOutOfRangeException("value")
                ' Copies element by element into the existing array, so the record keeps its own
                ' array object. Because Byte4 is a class type, the element references end up
                ' shared with the caller's array.
                Array.Copy(value, m_eMasse, value.Length)
            End Set
        End Property

        Public Property sPanzer() As Byte11X
            Get
                Return m_sPanzer
            End Get
            Set(ByVal value As Byte11X)
                If value Is Nothing Then Throw New System.ArgumentNullException("value")
                m_sPanzer = value
            End Set
        End Property

        Public Property iBedienGruppe() As Byte2
            Get
                Return m_iBedienGruppe
            End Get
            Set(ByVal value As Byte2)
                If value Is Nothing Then Throw New System.ArgumentNullException("value")
                m_iBedienGruppe = value
            End Set
        End Property

        Public Property iBedienBereich() As Byte2
            Get
                Return m_iBedienBereich
            End Get
            Set(ByVal value As Byte2)
                If value Is Nothing Then Throw New System.ArgumentNullException("value")
                m_iBedienBereich = value
            End Set
        End Property

#End Region

#Region "Function Declarations"

#Region "ITransformable Members"

        Public ReadOnly Property Version() As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        ''' <summary>
        ''' Reads the fields in exactly the order Serialize writes them and SizeOf counts them.
        ''' Inserting, removing or reordering a field here without the same change in those two
        ''' methods shifts every later field onto the wrong bytes.
        ''' </summary>
        Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
            Dim ms As New ArchiveStream(transformation)
            Try
                Utility.Deserialize(ms, sKz)
                Utility.Deserialize(ms, iUrNr)
                Utility.Deserialize(ms, iIdL)
                Utility.Deserialize(ms, iIdR)
                ' The whole ten-slot array goes through a single Utility.Deserialize call,
                ' matching the single Utility.Serialize call that writes it.
                Utility.Deserialize(ms, eMasse)
                Utility.Deserialize(ms, sPanzer)
                Utility.Deserialize(ms, iBedienGruppe)
                Utility.Deserialize(ms, iBedienBereich)
            Finally
                ' Flush and Close run whether or not a read throws. An exception from a short or
                ' malformed input still reaches the caller after the stream is closed.
                ms.Flush()
                ms.Close()
            End Try
        End Sub

#End Region

#Region "ISimpleCloneable(Of UMrolladenbereichX) Members"

        ''' <summary>
        ''' Copies the record member by member. The plain Byte is assigned, each object member is
        ''' replaced by its own Clone, and the array goes through Utility.Clone.
        ''' </summary>
        Public Function Clone() As UMrolladenbereichX Implements ISimpleCloneable(Of UMrolladenbereichX).Clone
            Dim result As New UMrolladenbereichX()
            result.sKz = sKz
            result.iUrNr = iUrNr.Clone
            result.iIdL = iIdL.Clone
            result.iIdR = iIdR.Clone
            ' Passes the target array instead of assigning one, so the new record keeps the
            ' 10-element array its constructor prepared and passed to Utility.Initialize.
            Utility.Clone(eMasse, result.eMasse)
            result.sPanzer = sPanzer.Clone
            result.iBedienGruppe = iBedienGruppe.Clone
            result.iBedienBereich = iBedienBereich.Clone

            Return result
        End Function

#End Region

#Region "ITransformable Members"

        ''' <summary>
        ''' Adds up Utility.SizeOf for every field in the serialization order. Serialize creates its
        ''' stream from this total, so a field written there but left out here makes the count too
        ''' small.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Dim size As Integer = 0

            size += Utility.SizeOf(sKz)
            size += Utility.SizeOf(iUrNr)
            size += Utility.SizeOf(iIdL)
            size += Utility.SizeOf(iIdR)
            size += Utility.SizeOf(eMasse)
            size += Utility.SizeOf(sPanzer)
            size += Utility.SizeOf(iBedienGruppe)
            size += Utility.SizeOf(iBedienBereich)

            Return size
        End Function

        ''' <summary>
        ''' Builds the byte image by writing each field's Utility.Serialize output into one
        ''' ArchiveStream, in the order Deserialize later reads them back.
        ''' </summary>
        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim ms As New ArchiveStream(SizeOf)
            Dim transformation() As Byte = Nothing
            Try
                ms.WriteBytes(Utility.Serialize(sKz))
                ms.WriteBytes(Utility.Serialize(iUrNr))
                ms.WriteBytes(Utility.Serialize(iIdL))
                ms.WriteBytes(Utility.Serialize(iIdR))
                ms.WriteBytes(Utility.Serialize(eMasse))
                ms.WriteBytes(Utility.Serialize(sPanzer))
                ms.WriteBytes(Utility.Serialize(iBedienGruppe))
                ms.WriteBytes(Utility.Serialize(iBedienBereich))
                ' ToArray is called inside Try, before Finally closes the stream. If a write
                ' throws, the exception propagates, so the initial Nothing is never returned to a
                ' caller.
                transformation = ms.ToArray()
            Finally
                ms.Flush()
                ms.Close()
            End Try
            Return transformation
        End Function

#End Region

#End Region

    End Class

    ''' <summary>
    ''' Holds a plain Byte, a Byte2, a Byte20 and a second Byte2. UMrolladensonstigesX below starts
    ''' with the same kinds of fields but uses Byte20X and has no last Byte2, so the two byte
    ''' layouts are not interchangeable.
    ''' </summary>
    Public NotInheritable Class UMrolladensonstiges : Implements ISimpleCloneable(Of UMrolladensonstiges), ITransformable

#Region "Constant Declarations"

        Private Const s_Version As Integer = 1

#End Region

#Region "Constructor Declarations"

        ''' <summary>
        ''' Has nothing to prepare, because this class has no arrays and every object field already
        ''' gets an instance from its initializer.
        ''' </summary>
        Public Sub New()
        End Sub

        Public Sub New(ByVal transformation() As Byte)
            ' Fills the fields from bytes written by this class's Serialize. Bytes from
            ' UMrolladensonstigesX use a different layout and would be misread here.
            Deserialize(transformation)
        End Sub

#End Region

#Region "Variable Declarations"

        ''' <summary>
        ''' A plain Byte, so it has no Nothing check, is copied by value in Clone and is written
        ''' first.
        ''' </summary>
        Private m_sKz As Byte
        Private m_iId As New Byte2
        Private m_sProfNr As New Byte20
        Private m_iLieferArt As New Byte2

#End Region

#Region "Property Declarations"

        Public Property sKz() As Byte
            Get
                Return m_sKz
            End Get
            Set(ByVal value As Byte)
                m_sKz = value
            End Set
        End Property

        Public Property iId() As Byte2
            Get
                ' The getter returns the stored Byte2 itself. Clone therefore calls Clone on it
                ' rather than reusing it, so the copy does not share this instance.
                Return m_iId
            End Get
            Set(ByVal value As Byte2)
                If value Is Nothing Then Throw New System.ArgumentNullException("value")
                m_iId = value
            End Set
        End Property

        Public Property sProfNr() As Byte20
            Get
                Return m_sProfNr
            End Get
            Set(ByVal value As Byte20)
                If value Is Nothing Then Throw New System.ArgumentNullException("value")
                m_sProfNr = value
            End Set
        End Property

        Public Property iLieferArt() As Byte2
            Get
                Return m_iLieferArt
            End Get
            Set(ByVal value As Byte2)
                If value Is Nothing Then Throw New System.ArgumentNullException("value")
                m_iLieferArt = value
            End Set
        End Property

#End Region

#Region "Function Declarations"

#Region "ITransformable Members"

        Public ReadOnly Property Version() As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        ''' <summary>
        ''' Consumes the four fields in write order: sKz, iId, sProfNr and then iLieferArt.
        ''' </summary>
        Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
            Dim ms As New ArchiveStream(transformation)
            Try
                Utility.Deserialize(ms, sKz)
                Utility.Deserialize(ms, iId)
                Utility.Deserialize(ms, sProfNr)
                Utility.Deserialize(ms, iLieferArt)
            Finally
                ms.Flush()
                ' Closing in Finally releases the stream even when the input runs out before
                ' iLieferArt is read.
                ms.Close()
            End Try
        End Sub

#End Region

#Region "ISimpleCloneable(Of UMrolladensonstiges) Members"

        Public Function Clone() As UMrolladensonstiges Implements ISimpleCloneable(Of UMrolladensonstiges).Clone
            ' The object initializer assigns through the property setters, so each cloned value
            ' still passes their Nothing checks. The Byte is copied and the three object members
            ' are cloned.
            Return New UMrolladensonstiges() With { _
                .sKz = sKz, _
                .iId = iId.Clone, _
                .sProfNr = sProfNr.Clone, _
                .iLieferArt = iLieferArt.Clone _
            }
        End Function

#End Region

#Region "ITransformable Members"

        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Dim size As Integer = 0

            size += Utility.SizeOf(sKz)
            size += Utility.SizeOf(iId)
            size += Utility.SizeOf(sProfNr)
            ' Reads the backing field directly instead of the property. Both refer to the same
            ' object, so the total matches what Serialize writes through iLieferArt.
            size += Utility.SizeOf(m_iLieferArt)

            Return size
        End Function

        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            ' The stream is created from SizeOf, which counts the same four fields written below.
            Dim ms As New ArchiveStream(SizeOf)
            Dim transformation() As Byte = Nothing
            Try
                ms.WriteBytes(Utility.Serialize(sKz))
                ms.WriteBytes(Utility.Serialize(iId))
                ms.WriteBytes(Utility.Serialize(sProfNr))
                ms.WriteBytes(Utility.Serialize(iLieferArt))
                transformation = ms.ToArray()
            Finally
                ms.Flush()
                ms.Close()
            End Try
            Return transformation
        End Function

#End Region

#End Region

    End Class

    ''' <summary>
    '''Struktur für ART Rollladen Sonstiges Satz
    ''' </summary>
    Public NotInheritable Class UMrolladensonstigesX : Implements ISimpleCloneable(Of UMrolladensonstigesX), ITransformable

#Region "Constant Declarations"

        ''' <summary>
        ''' UMrolladensonstigesX keeps only a plain Byte, a Byte2 and a Byte20X, three fields in
        ''' all, written and read in that order.
        ''' </summary>
        Private Const s_Version As Integer = 1

#End Region

#Region "Constructor Declarations"

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Expects bytes from this class's Serialize, not from UMrolladensonstiges, whose sProfNr
        ''' has a different type and which carries one more field.
        ''' </summary>
        Public Sub New(ByVal transformation() As Byte)
            Deserialize(transformation)
        End Sub

#End Region

#Region "Variable Declarations"

        Private m_sKz As Byte
        Private m_iId As New Byte2
        ''' <summary>
        ''' Byte20X is the type that sets this class apart from UMrolladensonstiges. Its encoding
        ''' and its Utility.SizeOf decide how many bytes follow iId.
        ''' </summary>
        Private m_sProfNr As New Byte20X

#End Region

#Region "Property Declarations"

        Public Property sKz() As Byte
            Get
                Return m_sKz
            End Get
            Set(ByVal value As Byte)
                m_sKz = value
            End Set
        End Property

        Public Property iId() As Byte2
            Get
                Return m_iId
            End Get
            Set(ByVal value As Byte2)
                If value Is Nothing Then Throw New System.ArgumentNullException("value")
                ' Nothing is refused so that Clone, SizeOf and Serialize can call this member
                ' without their own checks.
                m_iId = value
            End Set
        End Property

        Public Property sProfNr() As Byte20X
            Get
                Return m_sProfNr
            End Get
            Set(ByVal value As Byte20X)
                If value Is Nothing Then Throw New System.ArgumentNullException("value")
                m_sProfNr = value
            End Set
        End Property

#End Region

#Region "Function Declarations"

#Region "ITransformable Members"

        Public ReadOnly Property Version() As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        ''' <summary>
        ''' Reads sKz, iId and sProfNr back in the order Serialize writes them. A field added to the
        ''' class has to be added at the same position here, in Serialize and in SizeOf.
        ''' </summary>
        Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
            Dim ms As New ArchiveStream(transformation)
            Try
                Utility.Deserialize(ms, sKz)
                Utility.Deserialize(ms, iId)
                Utility.Deserialize(ms, sProfNr)
            Finally
                ms.Flush()
                ms.Close()
            End Try
        End Sub

#End Region

#Region "ISimpleCloneable(Of UMrolladensonstigesX) Members"

        Public Function Clone() As UMrolladensonstigesX Implements ISimpleCloneable(Of UMrolladensonstigesX).Clone
            ' Assigns through the setters via the object initializer. The Byte is copied, and iId
            ' and sProfNr are cloned so the copy holds its own instances.
            Return New UMrolladensonstigesX() With { _
                .sKz = sKz, _
                .iId = iId.Clone, _
                .sProfNr = sProfNr.Clone _
            }
        End Function

#End Region

#Region "ITransformable Members"

        ''' <summary>
        ''' The three terms must stay in step with the three writes in Serialize, because Serialize
        ''' creates its stream from this sum.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Dim size As Integer = 0

            size += Utility.SizeOf(sKz)
            size += Utility.SizeOf(iId)
            size += Utility.SizeOf(sProfNr)

            Return size
        End Function

        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            ' Each write appends one field's Utility encoding with nothing added in between, so
            ' the result is simply the three encodings laid end to end.
            Dim ms As New ArchiveStream(SizeOf)
            Dim transformation() As Byte = Nothing
            Try
                ms.WriteBytes(Utility.Serialize(sKz))
                ms.WriteBytes(Utility.Serialize(iId))
                ms.WriteBytes(Utility.Serialize(sProfNr))
                ' Taking the array before Finally closes the stream keeps the result available. A
                ' write failure propagates instead of returning Nothing.
                transformation = ms.ToArray()
            Finally
                ms.Flush()
                ms.Close()
            End Try
            Return transformation
        End Function

#End Region

#End Region

    End Class

    ''' <summary>
    ''' umrrecord holds seven Single values, three Short values and one Char. Every member is a
    ''' value type, so no property needs a Nothing check and reading a property always yields a
    ''' copy.
    ''' </summary>
    Public NotInheritable Class umrrecord : Implements ISimpleCloneable(Of umrrecord), ITransformable


#Region "Constant Declarations"

        ''' <summary>
        ''' Only exposed through Version and never written into the bytes that Serialize produces.
        ''' </summary>
        Private Const s_Version As Integer = 1

#End Region

#Region "Constructor Declarations"

        ''' <summary>
        ''' Leaves every field at its type's default, 0 for the numbers and Char 0 for sTyp, until
        ''' values are set or read.
        ''' </summary>
        Public Sub New()
        End Sub

        Public Sub New(ByVal transformation() As Byte)
            ' Fills all eleven fields from a byte array laid out by this class's Serialize.
            Deserialize(transformation)
        End Sub

#End Region

#Region "Variable Declarations"

        Private m_eAx As Single
        Private m_eAy As Single
        Private m_eEx As Single
        Private m_eEy As Single
        Private m_eMpx As Single
        Private m_eMpy As Single
        Private m_eRadius As Single
        Private m_iWas As Short
        Private m_iKurs As Short
        ''' <summary>
        ''' Typed Short despite its prefix, so it goes through the Short overloads of
        ''' Utility.SizeOf, Serialize and Deserialize and takes any Short value, not just two
        ''' states.
        ''' </summary>
        Private m_bLaengsseite As Short
        ''' <summary>
        ''' A single Char, read and written last. Its stored size is whatever Utility.SizeOf reports
        ''' for Char.
        ''' </summary>
        Private m_sTyp As Char

#End Region

#Region "Property Declarations"

        Public Property eAx() As Single
            Get
                Return m_eAx
            End Get
            Set(ByVal value As Single)
                m_eAx = value
            End Set
        End Property

        Public Property eAy() As Single
            Get
                Return m_eAy
            End Get
            Set(ByVal value As Single)
                m_eAy = value
            End Set
        End Property

        Public Property eEx() As Single
            Get
                Return m_eEx
            End Get
            Set(ByVal value As Single)
                m_eEx = value
            End Set
        End Property

        Public Property eEy() As Single
            Get
                Return m_eEy
            End Get
            Set(ByVal value As Single)
                m_eEy = value
            End Set
        End Property

        Public Property eMpx() As Single
            Get
                Return m_eMpx
            End Get
            Set(ByVal value As Single)
                m_eMpx = value
            End Set
        End Property

        Public Property eMpy() As Single
            Get
                Return m_eMpy
            End Get
            Set(ByVal value As Single)
                m_eMpy = value
            End Set
        End Property

        Public Property eRadius() As Single
            Get
                Return m_eRadius
            End Get
            Set(ByVal value As Single)
                m_eRadius = value
            End Set
        End Property

        Public Property iWas() As Short
            Get
                Return m_iWas
            End Get
            Set(ByVal value As Short)
                ' No range check here: any Short value is kept and later serialized as it is.
                m_iWas = value
            End Set
        End Property

        Public Property iKurs() As Short
            Get
                Return m_iKurs
            End Get
            Set(ByVal value As Short)
                m_iKurs = value
            End Set
        End Property

        Public Property bLaengsseite() As Short
            Get
                Return m_bLaengsseite
            End Get
            Set(ByVal value As Short)
                m_bLaengsseite = value
            End Set
        End Property

        Public Property sTyp() As Char
            Get
                Return m_sTyp
            End Get
            Set(ByVal value As Char)
                m_sTyp = value
            End Set
        End Property

#End Region

#Region "Function Declarations"

#Region "ITransformable Members"

        Public ReadOnly Property Version() As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        ''' <summary>
        ''' Reads the seven Single values first, then iWas, iKurs and bLaengsseite, and sTyp last.
        ''' This is the same order SizeOf sums them and Serialize writes them.
        ''' </summary>
        Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
            Dim ms As New ArchiveStream(transformation)
            Try
                Utility.Deserialize(ms, eAx)
                Utility.Deserialize(ms, eAy)
                Utility.Deserialize(ms, eEx)
                Utility.Deserialize(ms, eEy)
                Utility.Deserialize(ms, eMpx)
                Utility.Deserialize(ms, eMpy)
                Utility.Deserialize(ms, eRadius)
                Utility.Deserialize(ms, iWas)
                Utility.Deserialize(ms, iKurs)
                Utility.Deserialize(ms, bLaengsseite)
                Utility.Deserialize(ms, sTyp)
            Finally
                ms.Flush()
                ' Close in Finally runs even if the input ends early, and the read exception still
                ' reaches the caller.
                ms.Close()
            End Try
        End Sub

#End Region

#Region "ISimpleCloneable(Of umrrecord) Members"

        Public Function Clone() As umrrecord Implements ISimpleCloneable(Of umrrecord).Clone
            ' Because all members are value types, assigning each property gives a full copy that
            ' shares nothing with the original record.
            Return New umrrecord() With { _
                .eAx = eAx, _
                .eAy = eAy, _
                .eEx = eEx, _
                .eEy = eEy, _
                .eMpx = eMpx, _
                .eMpy = eMpy, _
                .eRadius = eRadius, _
                .iWas = iWas, _
                .iKurs = iKurs, _
                .bLaengsseite = bLaengsseite, _
                .sTyp = sTyp _
            }
        End Function

#End Region

#Region "ITransformable Members"

        ''' <summary>
        ''' Eleven terms, one per field. Changing a field's type changes its term here and its
        ''' encoding in Serialize and Deserialize together.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Dim size As Integer = 0

            size += Utility.SizeOf(eAx)
            size += Utility.SizeOf(eAy)
            size += Utility.SizeOf(eEx)
            size += Utility.SizeOf(eEy)
            size += Utility.SizeOf(eMpx)
            size += Utility.SizeOf(eMpy)
            size += Utility.SizeOf(eRadius)
            size += Utility.SizeOf(iWas)
            size += Utility.SizeOf(iKurs)
            size += Utility.SizeOf(bLaengsseite)
            size += Utility.SizeOf(sTyp)

            Return size
        End Function

        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            ' The stream is created from SizeOf, and the eleven writes below follow the same field
            ' order.
            Dim ms As New ArchiveStream(SizeOf)
            Dim transformation() As Byte = Nothing
            Try
                ms.WriteBytes(Utility.Serialize(eAx))
                ms.WriteBytes(Utility.Serialize(eAy))
                ms.WriteBytes(Utility.Serialize(eEx))
                ms.WriteBytes(Utility.Serialize(eEy))
                ms.WriteBytes(Utility.Serialize(eMpx))
                ms.WriteBytes(Utility.Serialize(eMpy))
                ms.WriteBytes(Utility.Serialize(eRadius))
                ms.WriteBytes(Utility.Serialize(iWas))
                ms.WriteBytes(Utility.Serialize(iKurs))
                ms.WriteBytes(Utility.Serialize(bLaengsseite))
                ms.WriteBytes(Utility.Serialize(sTyp))
                ' ToArray runs inside Try, before Finally closes the stream.
                transformation = ms.ToArray()
            Finally
                ms.Flush()
                ms.Close()
            End Try
            Return transformation
        End Function

#End Region

#End Region

    End Class

    ''' <summary>
    ''' Struktur für Sandwich
    ''' </summary>
    Public NotInheritable Class UmSandwich : Implements ISimpleCloneable(Of UmSandwich), ITransformable

#Region "Constant Declarations"

        ''' <summary>
        ''' UmSandwich combines a FuellungsEingabe, two Short values and a fixed Sandwichzeile table
        ''' into one record. Only the FuellungsEingabe and the table elements are object members.
        ''' </summary>
        Private Const s_Version As Integer = 1

#End Region

#Region "Constructor Declarations"

        Public Sub New()
            ' The table's slots start as Nothing, so they are handed to Utility.Initialize. Clone
            ' relies on this because it copies into the prepared table of the new instance.
            Utility.Initialize(tTabelle)
        End Sub

        Public Sub New(ByVal transformation() As Byte)
            ' Skips Utility.Initialize and lets Deserialize supply the FuellungsEingabe, both
            ' Short values and the table.
            Deserialize(transformation)
        End Sub

#End Region

#Region "Variable Declarations"

        Private m_tFuEin As New FuellungsEingabe
        Private m_iGesDicke As Short
        Private m_iAnzTab As Short
        ''' <summary>
        ''' The upper bound of 10 gives 11 elements, indices 0 to 10. iAnzTab is stored apart, and
        ''' this class never compares it with the table, so all 11 slots are counted, written, read
        ''' and cloned whatever iAnzTab holds.
        ''' </summary>
        Private m_tTabelle(10) As Sandwichzeile

#End Region

#Region "Property Declarations"

        Public Property tFuEin() As FuellungsEingabe
            Get
                Return m_tFuEin
            End Get
            Set(ByVal value As FuellungsEingabe)
                If value Is Nothing Then Throw New System.ArgumentNullException("value")
                m_tFuEin = value
            End Set
        End Property

        Public Property iGesDicke() As Short
            Get
                Return m_iGesDicke
            End Get
            Set(ByVal value As Short)
                ' Any Short is accepted. The class does not check it against iAnzTab or the table.
                m_iGesDicke = value
            End Set
        End Property

        Public Property iAnzTab() As Short
            Get
                Return m_iAnzTab
            End Get
            Set(ByVal value As Short)
                ' Stored as given, even a value above 11 or below 0, because no method here
                ' compares it with the table length.
                m_iAnzTab = value
            End Set
        End Property

        Public Property tTabelle() As Sandwichzeile()
            Get
                ' Returns the live table, so callers can replace single rows in place without the
                ' setter's length check.
                Return m_tTabelle
            End Get
            Set(ByVal value() As Sandwichzeile)
                If value Is Nothing Then Throw New System.ArgumentNullException("value")
                ' A replacement table must have exactly 11 elements. For example, passing 10 rows
                ' throws ArgumentOutOfRangeException, while 11 rows are copied into the existing
                ' table and share their element references with the caller.
                If m_tTabelle.Length <> value.Length Then Throw New System.ArgumentOutOfRangeException("value")
                Array.Copy(value, m_tTabelle, value.Length)
            End Set
        End Property

#End Region

#Region "Function Declarations"

#Region "ITransformable Members"

        Public ReadOnly Property Version() As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        ''' <summary>
        ''' Reads tFuEin, iGesDicke and iAnzTab, then the whole table, in the order Serialize writes
        ''' them.
        ''' </summary>
        Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
            Dim ms As New ArchiveStream(transformation)
            Try
                Utility.Deserialize(ms, tFuEin)
                Utility.Deserialize(ms, iGesDicke)
                Utility.Deserialize(ms, iAnzTab)
                ' The table is read in one call, matching the single Serialize and SizeOf terms
                ' for it.
                Utility.Deserialize(ms, tTabelle)
            Finally
                ms.Flush()
                ms.Close()
            End Try
        End Sub

#End Region

#Region "ISimpleCloneable(Of UmSandwich) Members"

        Public Function Clone() As UmSandwich Implements ISimpleCloneable(Of UmSandwich).Clone
            Dim result As New UmSandwich()
            ' Replaces tFuEin with its own Clone so the copy does not share it. The two Short
            ' values are plain copies.
            result.tFuEin = tFuEin.Clone
            result.iGesDicke = iGesDicke
            result.iAnzTab = iAnzTab
            ' Hands the source table and the new instance's prepared table to Utility.Clone
            ' instead of assigning, so the copy keeps its own 11-element array.
            Utility.Clone(tTabelle, result.tTabelle)

            Return result
        End Function

#End Region

#Region "ITransformable Members"

        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Dim size As Integer = 0

            ' Sums the four members in serialization order. The table term covers all 11 slots
            ' whatever iAnzTab says.
            size += Utility.SizeOf(tFuEin)
            size += Utility.SizeOf(iGesDicke)
            size += Utility.SizeOf(iAnzTab)
            size += Utility.SizeOf(tTabelle)

            Return size
        End Function

        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            ' The stream is created from SizeOf, which must cover the same four members written
            ' below.
            Dim ms As New ArchiveStream(SizeOf)
            Dim transformation() As Byte = Nothing
            Try
                ms.WriteBytes(Utility.Serialize(tFuEin))
                ms.WriteBytes(Utility.Serialize(iGesDicke))
                ms.WriteBytes(Utility.Serialize(iAnzTab))
                ms.WriteBytes(Utility.Serialize(tTabelle))
                ' ToArray runs inside Try, before Finally closes the stream. A failing write
                ' propagates rather than returning Nothing.
                transformation = ms.ToArray()
            Finally
                ms.Flush()
                ms.Close()
            End Try
            Return transformation
        End Function

#End Region

#End Region

    End Class

    ''' <summary>
    ''' General Sandwich Entry
    ''' </summary>
    Public NotInheritable Class UMsandwichzeile : Implements ISimpleCloneable(Of UMsandwichzeile), ITransformable

#Region "Constant Declarations"

        ''' <summary>
        ''' UMsandwichzeile holds a Byte20, three Byte2 values, three Byte4 values and one plain
        ''' Byte. UMsandwichzeileX below matches it field for field except that its sArtikelNr is
        ''' Byte20X.
        ''' </summary>
        Private Const s_Version As Integer = 1

#End Region

#Region "Constructor Declarations"

        ''' <summary>
        ''' Each object field already gets an instance from its initializer, so there is nothing
        ''' left to prepare.
        ''' </summary>
        Public Sub New()
        End Sub

        Public Sub New(ByVal transformation() As Byte)
            ' Expects bytes from this class's Serialize. Bytes from UMsandwichzeileX encode
            ' sArtikelNr as Byte20X and would be misread.
            Deserialize(transformation)
        End Sub

#End Region

#Region "Variable Declarations"

        Private m_sArtikelNr As New Byte20
        Private m_iStueck As New Byte2
        Private m_iDicke As New Byte2
        Private m_lHoehe As New Byte4
        Private m_lBreite As New Byte4
        Private m_iDeckBreite As New Byte2
        ''' <summary>
        ''' The only plain Byte in the record, so it has no Nothing check and Clone copies its
        ''' value.
        ''' </summary>
        Private m_sVerlauf As Byte
        Private m_ePreis As New Byte4

#End Region

#Region "Property Declarations"

        Public Property sArtikelNr() As Byte20
            Get
                Return m_sArtikelNr
            End Get
            Set(ByVal value As Byte20)
                ' Refusing Nothing keeps Clone, SizeOf and Serialize from meeting a missing
                ' member, since they call into it without checks.
                If value Is Nothing Then Throw New System.ArgumentNullException("value")
                m_sArtikelNr = value
            End Set
        End Property

        Public Property iStueck() As Byte2
            Get
                Return m_iStueck
            End Get
            Set(ByVal value As Byte2)
                If value Is Nothing Then Throw New System.ArgumentNullException("value")
                m_iStueck = value
            End Set
        End Property

        Public Property iDicke() As Byte2
            Get
                Return m_iDicke
            End Get
            Set(ByVal value As Byte2)
                If value Is Nothing Then Throw New System.ArgumentNullException("value")
                m_iDicke = value
            End Set
        End Property

        Public Property lHoehe() As Byte4
            Get
                Return m_lHoehe
            End Get
            Set(ByVal value As Byte4)
                If value Is Nothing Then Throw New System.ArgumentNullException("value")
                m_lHoehe = value
            End Set
        End Property

        Public Property lBreite() As Byte4
            Get
                Return m_lBreite
            End Get
            Set(ByVal value As Byte4)
                If value Is Nothing Then Throw New System.ArgumentNullException("value")
                m_lBreite = value
            End Set
        End Property

        Public Property iDeckBreite() As Byte2
            Get
                Return m_iDeckBreite
            End Get
            Set(ByVal value As Byte2)
                If value Is Nothing Then Throw New System.ArgumentNullException("value")
                m_iDeckBreite = value
            End Set
        End Property

        Public Property sVerlauf() As Byte
            Get
                Return m_sVerlauf
            End Get
            Set(ByVal value As Byte)
                m_sVerlauf = value
            End Set
        End Property

        Public Property ePreis() As Byte4
            Get
                Return m_ePreis
            End Get
            Set(ByVal value As Byte4)
                If value Is Nothing Then Throw New System.ArgumentNullException("value")
                m_ePreis = value
            End Set
        End Property

#End Region

#Region "Function Declarations"

#Region "ITransformable Members"

        Public ReadOnly Property Version() As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        ''' <summary>
        ''' Reads the eight fields in the order Serialize writes them, with sVerlauf seventh and
        ''' ePreis last.
        ''' </summary>
        Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
            Dim ms As New ArchiveStream(transformation)
            Try
                Utility.Deserialize(ms, sArtikelNr)
                Utility.Deserialize(ms, iStueck)
                Utility.Deserialize(ms, iDicke)
                Utility.Deserialize(ms, lHoehe)
                Utility.Deserialize(ms, lBreite)
                Utility.Deserialize(ms, iDeckBreite)
                Utility.Deserialize(ms, sVerlauf)
                Utility.Deserialize(ms, ePreis)
            Finally
                ms.Flush()
                ' Closing in Finally releases the stream even if a read fails partway through the
                ' record.
                ms.Close()
            End Try
        End Sub

#End Region

#Region "ISimpleCloneable(Of UMsandwichzeile) Members"

        Public Function Clone() As UMsandwichzeile Implements ISimpleCloneable(Of UMsandwichzeile).Clone
            ' Clones seven object members and copies sVerlauf by value, all through the setters,
            ' which also check each cloned value against Nothing.
            Return New UMsandwichzeile() With { _
                .sArtikelNr = sArtikelNr.Clone, _
                .iStueck = iStueck.Clone, _
                .iDicke = iDicke.Clone, _
                .lHoehe = lHoehe.Clone, _
                .lBreite = lBreite.Clone, _
                .iDeckBreite = iDeckBreite.Clone, _
                .sVerlauf = sVerlauf, _
                .ePreis = ePreis.Clone _
            }
        End Function

#End Region

#Region "ITransformable Members"

        ''' <summary>
        ''' The eight terms follow the serialization order, and Serialize creates its stream from
        ''' their sum.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Dim size As Integer = 0

            size += Utility.SizeOf(sArtikelNr)
            size += Utility.SizeOf(iStueck)
            size += Utility.SizeOf(iDicke)
            size += Utility.SizeOf(lHoehe)
            size += Utility.SizeOf(lBreite)
            size += Utility.SizeOf(iDeckBreite)
            size += Utility.SizeOf(sVerlauf)
            size += Utility.SizeOf(ePreis)

            Return size
        End Function

        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            ' Writes each field's encoding in turn, with nothing between them, so the result is
            ' their concatenation.
            Dim ms As New ArchiveStream(SizeOf)
            Dim transformation() As Byte = Nothing
            Try
                ms.WriteBytes(Utility.Serialize(sArtikelNr))
                ms.WriteBytes(Utility.Serialize(iStueck))
                ms.WriteBytes(Utility.Serialize(iDicke))
                ms.WriteBytes(Utility.Serialize(lHoehe))
                ms.WriteBytes(Utility.Serialize(lBreite))
                ms.WriteBytes(Utility.Serialize(iDeckBreite))
                ms.WriteBytes(Utility.Serialize(sVerlauf))
                ms.WriteBytes(Utility.Serialize(ePreis))
                ' ToArray is taken inside Try, before the stream is closed in Finally.
                transformation = ms.ToArray()
            Finally
                ms.Flush()
                ms.Close()
            End Try
            Return transformation
        End Function

#End Region

#End Region

    End Class

    ''' <summary>
    ''' Sandwich Entry
    ''' </summary>
    Public NotInheritable Class UMsandwichzeileX : Implements ISimpleCloneable(Of UMsandwichzeileX), ITransformable

#Region "Constant Declarations"

        ''' <summary>
        ''' UMsandwichzeileX repeats the UMsandwichzeile layout with sArtikelNr typed Byte20X. That
        ''' one member's encoding is the only difference in size and bytes.
        ''' </summary>
        Private Const s_Version As Integer = 1

#End Region

#Region "Constructor Declarations"

        Public Sub New()
        End Sub

        Public Sub New(ByVal transformation() As Byte)
            ' Fills all eight fields from bytes laid out by this class's Serialize.
            Deserialize(transformation)
        End Sub

#End Region

#Region "Variable Declarations"

        ''' <summary>
        ''' The one field whose type differs from UMsandwichzeile. Its Utility encoding decides
        ''' where iStueck begins in the byte image.
        ''' </summary>
        Private m_sArtikelNr As New Byte20X
        Private m_iStueck As New Byte2
        Private m_iDicke As New Byte2
        Private m_lHoehe As New Byte4
        Private m_lBreite As New Byte4
        Private m_iDeckBreite As New Byte2
        Private m_sVerlauf As Byte
        Private m_ePreis As New Byte4

#End Region

#Region "Property Declarations"

        Public Property sArtikelNr() As Byte20X
            Get
                Return m_sArtikelNr
            End Get
            Set(ByVal value As Byte20X)
                ' Rejecting Nothing keeps SizeOf, Serialize and Clone from calling into a missing
                ' member.
                If value Is Nothing Then Throw New System.ArgumentNullException("value")
                m_sArtikelNr = value
            End Set
        End Property

        Public Property iStueck() As Byte2
            Get
                Return m_iStueck
            End Get
            Set(ByVal value As Byte2)
                If value Is Nothing Then Throw New System.ArgumentNullException("value")
                m_iStueck = value
            End Set
        End Property

        Public Property iDicke() As Byte2
            Get
                Return m_iDicke
            End Get
            Set(ByVal value As Byte2)
                If value Is Nothing Then Throw New System.ArgumentNullException("value")
                m_iDicke = value
            End Set
        End Property

        Public Property lHoehe() As Byte4
            Get
                Return m_lHoehe
            End Get
            Set(ByVal value As Byte4)
                If value Is Nothing Then Throw New System.ArgumentNullException("value")
                m_lHoehe = value
            End Set
        End Property

        Public Property lBreite() As Byte4
            Get
                Return m_lBreite
            End Get
            Set(ByVal value As Byte4)
                If value Is Nothing Then Throw New System.ArgumentNullException("value")
                m_lBreite = value
            End Set
        End Property

        Public Property iDeckBreite() As Byte2
            Get
                Return m_iDeckBreite
            End Get
            Set(ByVal value As Byte2)
                If value Is Nothing Then Throw New System.ArgumentNullException("value")
                m_iDeckBreite = value
            End Set
        End Property

        Public Property sVerlauf() As Byte
            Get
                Return m_sVerlauf
            End Get
            Set(ByVal value As Byte)
                ' Any Byte value is accepted and later written as it is.
                m_sVerlauf = value
            End Set
        End Property

        Public Property ePreis() As Byte4
            Get
                Return m_ePreis
            End Get
            Set(ByVal value As Byte4)
                If value Is Nothing Then Throw New System.ArgumentNullException("value")
                m_ePreis = value
            End Set
        End Property

#End Region

#Region "Function Declarations"

#Region "ITransformable Members"

        Public ReadOnly Property Version() As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        ''' <summary>
        ''' Reads sArtikelNr as Byte20X first, then the remaining seven fields in the same order as
        ''' UMsandwichzeile.
        ''' </summary>
        Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
            Dim ms As New ArchiveStream(transformation)
            Try
                Utility.Deserialize(ms, sArtikelNr)
                Utility.Deserialize(ms, iStueck)
                Utility.Deserialize(ms, iDicke)
                Utility.Deserialize(ms, lHoehe)
                Utility.Deserialize(ms, lBreite)
                Utility.Deserialize(ms, iDeckBreite)
                Utility.Deserialize(ms, sVerlauf)
                Utility.Deserialize(ms, ePreis)
            Finally
                ms.Flush()
                ' Close runs in Finally, so the stream is released even when a read throws.
                ms.Close()
            End Try
        End Sub

#End Region

#Region "ISimpleCloneable(Of UMsandwichzeileX) Members"

        Public Function Clone() As UMsandwichzeileX Implements ISimpleCloneable(Of UMsandwichzeileX).Clone
            ' Builds the copy through the setters. Each object member is cloned and sVerlauf is
            ' copied by value.
            Return New UMsandwichzeileX() With { _
                .sArtikelNr = sArtikelNr.Clone, _
                .iStueck = iStueck.Clone, _
                .iDicke = iDicke.Clone, _
                .lHoehe = lHoehe.Clone, _
                .lBreite = lBreite.Clone, _
                .iDeckBreite = iDeckBreite.Clone, _
                .sVerlauf = sVerlauf, _
                .ePreis = ePreis.Clone _
            }
        End Function

#End Region

#Region "ITransformable Members"

        ''' <summary>
        ''' Adds the eight field sizes. The Byte20X term is where this total can differ from
        ''' UMsandwichzeile.SizeOf.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Dim size As Integer = 0

            size += Utility.SizeOf(sArtikelNr)
            size += Utility.SizeOf(iStueck)
            size += Utility.SizeOf(iDicke)
            size += Utility.SizeOf(lHoehe)
            size += Utility.SizeOf(lBreite)
            size += Utility.SizeOf(iDeckBreite)
            size += Utility.SizeOf(sVerlauf)
            size += Utility.SizeOf(ePreis)

            Return size
        End Function

        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            ' The stream is created from SizeOf, and the writes below follow the same eight-field
            ' order.
            Dim ms As New ArchiveStream(SizeOf)
            Dim transformation() As Byte = Nothing
            Try
                ms.WriteBytes(Utility.Serialize(sArtikelNr))
                ms.WriteBytes(Utility.Serialize(iStueck))
                ms.WriteBytes(Utility.Serialize(iDicke))
                ms.WriteBytes(Utility.Serialize(lHoehe))
                ms.WriteBytes(Utility.Serialize(lBreite))
                ms.WriteBytes(Utility.Serialize(iDeckBreite))
                ms.WriteBytes(Utility.Serialize(sVerlauf))
                ms.WriteBytes(Utility.Serialize(ePreis))
                ' ToArray is called before Finally closes the stream. A write failure propagates
                ' instead of returning Nothing.
                transformation = ms.ToArray()
            Finally
                ms.Flush()
                ms.Close()
            End Try
            Return transformation
        End Function

#End Region

#End Region

    End Class

End Namespace
