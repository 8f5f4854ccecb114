' Defines three sealed record classes, each a fixed set of fixed-width byte fields (Byte2, Byte4,
' Byte9, Byte11 or Byte11X objects plus plain Byte values) that round-trip through a flat byte
' array. In each class SizeOf, Serialize and Deserialize visit the same fields in the same order.
' SizeOf gives the capacity for the ArchiveStream that Serialize fills. Deserialize reads the
' array back in that sequence, so the three methods must be changed together or every later field
' shifts. Clone builds a fresh instance through the parameterless constructor and copies each
' field into it. UMrolladenallgemeinX repeats the first record up to sEinstKasten, using Byte11X
' for the text fields and dropping the trailing Byte9 fields.
Imports System.IO
Imports Telbetra.Framework.IO

Namespace Types
'======================================
'rolladenallgemein (UMrolladenallgemein)
'--------------------------------------

Public NotInheritable Class UMrolladenallgemein
    Implements ISimpleCloneable(Of UMrolladenallgemein)
    Implements ITransformable

    ''' <summary>
    ''' The eKastenKorr array is declared without New elements, so both of its slots start as
    ''' Nothing. Utility.Initialize is given that array here, before Clone, SizeOf or Serialize can
    ''' touch it.
    ''' </summary>
    Public Sub New()
        Utility.Initialize(eKastenKorr)
    End Sub

    ''' <summary>
    ''' Field initializers run before this body, so every New-initialized field already holds an
    ''' instance when Deserialize reads into it. Utility.Initialize is not called on this path, so
    ''' the eKastenKorr slots are left to Utility.Deserialize.
    ''' </summary>
    Public Sub New(ByVal transformation() As Byte)
        Deserialize(transformation)
    End Sub

    ''' <summary>
    ''' Exposed only through Version. Serialize does not write this value into the bytes it
    ''' produces.
    ''' </summary>
    Private Const s_Version As Integer = 1

    ''' <summary>
    ''' Each object field starts as a fresh instance from its initializer. The property setters
    ''' below never let one become Nothing, so SizeOf, Serialize and Clone can call into every field
    ''' without checks.
    ''' </summary>
    Private m_iRolladenKz As New Byte2
    Private m_sKastenSystem As New Byte11
    Private m_sKasten As New Byte11
    Private m_sPanzerSystem As New Byte11
    Private m_sBediensystem As New Byte11
    Private m_iBedienSeite As New Byte2
    Private m_eGurthoehe As New Byte4
    ''' <summary>
    ''' Bound 1 gives two slots, indices 0 and 1. The eKastenKorr setter copies into this array
    ''' instead of replacing it, so its length stays 2 for the life of the object.
    ''' </summary>
    Private m_eKastenKorr(1) As Byte4
    ''' <summary>
    ''' A plain value type, so its setter has no null check and Clone copies it by assignment.
    ''' </summary>
    Private m_sKastenBezug As Byte ' Kastenverkleidungsanschluss Format 5Z,2N
    Private m_eEinstandKasten As New Byte4 'Einstand des Kastens
    Private m_sEinstKasten As New Byte11 ' AZ- Einstand des Kastens
    Private m_iLieferArtKasten As New Byte2 ' Lieferart des Kastens GAT, BRD, ...
    ''' <summary>
    ''' The five Byte9 fields come after all other fields in the serialized layout, so they form the
    ''' tail of the byte array.
    ''' </summary>
    Private m_sKastenSystemErw As New Byte9
    Private m_sKastenErw As New Byte9
    Private m_sPanzerSystemErw As New Byte9
    Private m_sBediensystemErw As New Byte9
    Private m_sEinstKastenErw As New Byte9


    ''' <summary>
    ''' The getter returns the stored instance itself, not a copy, so changes a caller makes to it
    ''' change this record. The setter stores the caller's instance and throws ArgumentNullException
    ''' on Nothing.
    ''' </summary>
    Public Property iRolladenKz() As Byte2
        Get
            Return m_iRolladenKz
        End Get
        Set(ByVal Value As Byte2)
            If Value Is Nothing Then
                Throw New System.ArgumentNullException("value")
            End If
            m_iRolladenKz = Value
        End Set
    End Property
    Public Property sKastenSystem() As Byte11
        Get
            Return m_sKastenSystem
        End Get
        Set(ByVal Value As Byte11)
            If Value Is Nothing Then
                Throw New System.ArgumentNullException("value")
            End If
            m_sKastenSystem = Value
        End Set
    End Property
    Public Property sKasten() As Byte11
        Get
            Return m_sKasten
        End Get
        Set(ByVal Value As Byte11)
            If Value Is Nothing Then
                Throw New System.ArgumentNullException("value")
            End If
            m_sKasten = Value
        End Set
    End Property
    Public Property sPanzerSystem() As Byte11
        Get
            Return m_sPanzerSystem
        End Get
        Set(ByVal Value As Byte11)
            If Value Is Nothing Then
                Throw New System.ArgumentNullException("value")
            End If
            m_sPanzerSystem = Value
        End Set
    End Property
    Public Property sBediensystem() As Byte11
        Get
            Return m_sBediensystem
        End Get
        Set(ByVal Value As Byte11)
            If Value Is Nothing Then
                Throw New System.ArgumentNullException("value")
            End If
            m_sBediensystem = Value
        End Set
    End Property
    Public Property iBedienSeite() As Byte2
        Get
            Return m_iBedienSeite
        End Get
        Set(ByVal Value As Byte2)
            If Value Is Nothing Then
                Throw New System.ArgumentNullException("value")
            End If
            m_iBedienSeite = Value
        End Set
    End Property
    Public Property eGurthoehe() As Byte4
        Get
            Return m_eGurthoehe
        End Get
        Set(ByVal Value As Byte4)
            If Value Is Nothing Then
                Throw New System.ArgumentNullException("value")
            End If
            m_eGurthoehe = Value
        End Set
    End Property
    ''' <summary>
    ''' The getter returns the internal array, so writing to one of its elements alters this record
    ''' directly. The setter requires a matching length: a 2-element array passes, but a 3-element
    ''' or empty one throws ArgumentOutOfRangeException. Array.Copy then copies element references
    ''' into the existing array, so afterwards both arrays point at the same Byte4 objects.
    ''' </summary>
    Public Property eKastenKorr() As Byte4()
        Get
            Return m_eKastenKorr
        End Get
        Set(ByVal Value As Byte4())
            If Value Is Nothing Then
                Throw New System.ArgumentNullException("value")
            End If
            If m_eKastenKorr.Length <> Value.Length Then
                Throw New System.ArgumentOutOfRangeException("value")
            End If
            Array.Copy(Value, m_eKastenKorr, Value.Length)
        End Set
    End Property
    ''' <summary>
    ''' No Nothing check is needed here, because Byte cannot be Nothing.
    ''' </summary>
    Public Property sKastenBezug() As Byte
        Get
            Return m_sKastenBezug
        End Get
        Set(ByVal Value As Byte)
            m_sKastenBezug = Value
        End Set
    End Property
    Public Property eEinstandKasten() As Byte4
        Get
            Return m_eEinstandKasten
        End Get
        Set(ByVal Value As Byte4)
            If Value Is Nothing Then
                Throw New System.ArgumentNullException("value")
            End If
            m_eEinstandKasten = Value
        End Set
    End Property
    Public Property sEinstKasten() As Byte11
        Get
            Return m_sEinstKasten
        End Get
        Set(ByVal Value As Byte11)
            If Value Is Nothing Then
                Throw New System.ArgumentNullException("value")
            End If
            m_sEinstKasten = Value
        End Set
    End Property
    Public Property iLieferArtKasten() As Byte2
        Get
            Return m_iLieferArtKasten
        End Get
        Set(ByVal Value As Byte2)
            If Value Is Nothing Then
                Throw New System.ArgumentNullException("value")
            End If
            m_iLieferArtKasten = Value
        End Set
    End Property
    Public Property sKastenSystemErw() As Byte9
        Get
            Return m_sKastenSystemErw
        End Get
        Set(ByVal Value As Byte9)
            If Value Is Nothing Then
                Throw New System.ArgumentNullException("value")
            End If
            m_sKastenSystemErw = Value
        End Set
    End Property
    Public Property sKastenErw() As Byte9
        Get
            Return m_sKastenErw
        End Get
        Set(ByVal Value As Byte9)
            If Value Is Nothing Then
                Throw New System.ArgumentNullException("value")
            End If
            m_sKastenErw = Value
        End Set
    End Property
    Public Property sPanzerSystemErw() As Byte9
        Get
            Return m_sPanzerSystemErw
        End Get
        Set(ByVal Value As Byte9)
            If Value Is Nothing Then
                Throw New System.ArgumentNullException("value")
            End If
            m_sPanzerSystemErw = Value
        End Set
    End Property
    Public Property sBediensystemErw() As Byte9
        Get
            Return m_sBediensystemErw
        End Get
        Set(ByVal Value As Byte9)
            If Value Is Nothing Then
                Throw New System.ArgumentNullException("value")
            End If
            m_sBediensystemErw = Value
        End Set
    End Property
    Public Property sEinstKastenErw() As Byte9
        Get
            Return m_sEinstKastenErw
        End Get
        Set(ByVal Value As Byte9)
            If Value Is Nothing Then
                Throw New System.ArgumentNullException("value")
            End If
            m_sEinstKastenErw = Value
        End Set
    End Property
    ''' <summary>
    ''' Always returns 1, the constant s_Version.
    ''' </summary>
    Public ReadOnly Property Version() As Integer Implements ITransformable.Version
        Get
            Return s_Version
        End Get
    End Property
    ''' <summary>
    ''' Reads the fields in exactly the order Serialize writes them, each call taking that field's
    ''' bytes from the stream in turn. Moving one line here without the matching move in Serialize
    ''' and SizeOf shifts every field after it. The Finally flushes and closes the stream even when
    ''' a read throws, and the exception still reaches the caller.
    ''' </summary>
    Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
        Dim stream As New ArchiveStream(transformation)
        Try
            ' The property getters pass the current field instances, so the values read here land
            ' in the objects this record already holds.
            Utility.Deserialize(stream, iRolladenKz)
            Utility.Deserialize(stream, sKastenSystem)
            Utility.Deserialize(stream, sKasten)
            Utility.Deserialize(stream, sPanzerSystem)
            Utility.Deserialize(stream, sBediensystem)
            Utility.Deserialize(stream, iBedienSeite)
            Utility.Deserialize(stream, eGurthoehe)
            ' The whole two-slot array is handed over as one unit, the same way SizeOf and
            ' Serialize treat it.
            Utility.Deserialize(stream, eKastenKorr)
            Utility.Deserialize(stream, sKastenBezug)
            Utility.Deserialize(stream, eEinstandKasten)
            Utility.Deserialize(stream, sEinstKasten)
            Utility.Deserialize(stream, iLieferArtKasten)
            Utility.Deserialize(stream, sKastenSystemErw)
            Utility.Deserialize(stream, sKastenErw)
            Utility.Deserialize(stream, sPanzerSystemErw)
            Utility.Deserialize(stream, sBediensystemErw)
            Utility.Deserialize(stream, sEinstKastenErw)
        Finally
            stream.Flush()
            stream.Close()
        End Try
    End Sub
    ''' <summary>
    ''' The new instance comes from the parameterless constructor, so its eKastenKorr array is
    ''' already initialized. Each object field is then replaced with that field's own Clone result
    ''' through the setters, which discards the instances created by the field initializers.
    ''' </summary>
    Public Function Clone() As UMrolladenallgemein Implements ISimpleCloneable(Of UMrolladenallgemein).Clone
        Dim result As New UMrolladenallgemein
        result.iRolladenKz = Me.iRolladenKz.Clone
        result.sKastenSystem = Me.sKastenSystem.Clone
        result.sKasten = Me.sKasten.Clone
        result.sPanzerSystem = Me.sPanzerSystem.Clone
        result.sBediensystem = Me.sBediensystem.Clone
        result.iBedienSeite = Me.iBedienSeite.Clone
        result.eGurthoehe = Me.eGurthoehe.Clone
        ' Goes through Utility.Clone, not a setter. It gets the new record's own array from the
        ' getter, so the copy lands in that existing array.
        Utility.Clone(Me.eKastenKorr, result.eKastenKorr)
        ' Assigned directly, because a Byte value is copied by value.
        result.sKastenBezug = Me.sKastenBezug
        result.eEinstandKasten = Me.eEinstandKasten.Clone
        result.sEinstKasten = Me.sEinstKasten.Clone
        result.iLieferArtKasten = Me.iLieferArtKasten.Clone
        result.sKastenSystemErw = Me.sKastenSystemErw.Clone
        result.sKastenErw = Me.sKastenErw.Clone
        result.sPanzerSystemErw = Me.sPanzerSystemErw.Clone
        result.sBediensystemErw = Me.sBediensystemErw.Clone
        result.sEinstKastenErw = Me.sEinstKastenErw.Clone
        Return result
    End Function
    ''' <summary>
    ''' Adds one term per field, 17 in total, with the two-slot eKastenKorr array counted as a
    ''' single term. Serialize uses this total as the initial capacity of its stream, so a field
    ''' added to Serialize must also be added here.
    ''' </summary>
    Public Function SizeOf() As Integer Implements ITransformable.SizeOf
        Dim size As Integer = 0
        size += Utility.SizeOf(iRolladenKz)
        size += Utility.SizeOf(sKastenSystem)
        size += Utility.SizeOf(sKasten)
        size += Utility.SizeOf(sPanzerSystem)
        size += Utility.SizeOf(sBediensystem)
        size += Utility.SizeOf(iBedienSeite)
        size += Utility.SizeOf(eGurthoehe)
        size += Utility.SizeOf(eKastenKorr)
        size += Utility.SizeOf(sKastenBezug)
        size += Utility.SizeOf(eEinstandKasten)
        size += Utility.SizeOf(sEinstKasten)
        size += Utility.SizeOf(iLieferArtKasten)
        size += Utility.SizeOf(sKastenSystemErw)
        size += Utility.SizeOf(sKastenErw)
        size += Utility.SizeOf(sPanzerSystemErw)
        size += Utility.SizeOf(sBediensystemErw)
        size += Utility.SizeOf(sEinstKastenErw)

        Return size
    End Function
    ''' <summary>
    ''' Allocates an ArchiveStream sized by SizeOf and appends each field's serialized bytes in the
    ''' order Deserialize expects. If any write throws, the Finally still flushes and closes the
    ''' stream and the exception propagates, so Nothing is never returned.
    ''' </summary>
    Public Function Serialize() As Byte() Implements ITransformable.Serialize
        Dim stream As New ArchiveStream(Me.SizeOf)
        Dim result() As Byte = Nothing

        Try
            stream.WriteBytes(Utility.Serialize(Me.iRolladenKz))
            stream.WriteBytes(Utility.Serialize(Me.sKastenSystem))
            stream.WriteBytes(Utility.Serialize(Me.sKasten))
            stream.WriteBytes(Utility.Serialize(Me.sPanzerSystem))
            stream.WriteBytes(Utility.Serialize(Me.sBediensystem))
            stream.WriteBytes(Utility.Serialize(Me.iBedienSeite))
            stream.WriteBytes(Utility.Serialize(Me.eGurthoehe))
            stream.WriteBytes(Utility.Serialize(Me.eKastenKorr))
            stream.WriteBytes(Utility.Serialize(Me.sKastenBezug))
            stream.WriteBytes(Utility.Serialize(Me.eEinstandKasten))
            stream.WriteBytes(Utility.Serialize(Me.sEinstKasten))
            stream.WriteBytes(Utility.Serialize(Me.iLieferArtKasten))
            stream.WriteBytes(Utility.Serialize(Me.sKastenSystemErw))
            stream.WriteBytes(Utility.Serialize(Me.sKastenErw))
            stream.WriteBytes(Utility.Serialize(Me.sPanzerSystemErw))
            stream.WriteBytes(Utility.Serialize(Me.sBediensystemErw))
            stream.WriteBytes(Utility.Serialize(Me.sEinstKastenErw))

            ' The array is taken inside the Try, before the Finally closes the stream.
            result = stream.ToArray
        Finally
            stream.Flush()
            stream.Close()
        End Try

        Return result
    End Function
End Class
'======================================
'rolladenallgemein 'X' (UMrolladenallgemeinX)
'--------------------------------------

Public NotInheritable Class UMrolladenallgemeinX
    Implements ISimpleCloneable(Of UMrolladenallgemeinX)
    Implements ITransformable

    ''' <summary>
    ''' Same reason as in UMrolladenallgemein: the two eKastenKorr slots start as Nothing until
    ''' Utility.Initialize receives the array.
    ''' </summary>
    Public Sub New()
        Utility.Initialize(eKastenKorr)
    End Sub

    ''' <summary>
    ''' Field initializers have already created every object field, and Deserialize then overwrites
    ''' them from the given bytes. Utility.Initialize is not called on this path.
    ''' </summary>
    Public Sub New(ByVal transformation() As Byte)
        Deserialize(transformation)
    End Sub

    ''' <summary>
    ''' The value is 1 here as well, and it is not part of the serialized bytes.
    ''' </summary>
    Private Const s_Version As Integer = 1

    Private m_iRolladenKz As New Byte2
    ''' <summary>
    ''' The four text fields and sEinstKasten use Byte11X where UMrolladenallgemein uses Byte11. The
    ''' Byte2, Byte4 and Byte fields match that class in type and order.
    ''' </summary>
    Private m_sKastenSystem As New Byte11X
    Private m_sKasten As New Byte11X
    Private m_sPanzerSystem As New Byte11X
    Private m_sBediensystem As New Byte11X
    Private m_iBedienSeite As New Byte2
    Private m_eGurthoehe As New Byte4
    ''' <summary>
    ''' A two-slot array, indices 0 and 1, kept at that length by the eKastenKorr setter.
    ''' </summary>
    Private m_eKastenKorr(1) As Byte4
    Private m_sKastenBezug As Byte ' Kastenverkleidungsanschluss Format 5Z,2N
    Private m_eEinstandKasten As New Byte4 'Einstand des Kastens
    ''' <summary>
    ''' This is the last field, with no Byte9 extension fields after it, so the record ends at
    ''' sEinstKasten.
    ''' </summary>
    Private m_sEinstKasten As New Byte11X ' AZ- Einstand des Kastens

    ''' <summary>
    ''' The getter returns the held instance itself. The setter rejects Nothing, as every
    ''' object-typed setter in these classes does.
    ''' </summary>
    Public Property iRolladenKz() As Byte2
        Get
            Return m_iRolladenKz
        End Get
        Set(ByVal Value As Byte2)
            If Value Is Nothing Then
                Throw New System.ArgumentNullException("value")
            End If
            m_iRolladenKz = Value
        End Set
    End Property
    Public Property sKastenSystem() As Byte11X
        Get
            Return m_sKastenSystem
        End Get
        Set(ByVal Value As Byte11X)
            If Value Is Nothing Then
                Throw New System.ArgumentNullException("value")
            End If
            m_sKastenSystem = Value
        End Set
    End Property
    Public Property sKasten() As Byte11X
        Get
            Return m_sKasten
        End Get
        Set(ByVal Value As Byte11X)
            If Value Is Nothing Then
                Throw New System.ArgumentNullException("value")
            End If
            m_sKasten = Value
        End Set
    End Property
    Public Property sPanzerSystem() As Byte11X
        Get
            Return m_sPanzerSystem
        End Get
        Set(ByVal Value As Byte11X)
            If Value Is Nothing Then
                Throw New System.ArgumentNullException("value")
            End If
            m_sPanzerSystem = Value
        End Set
    End Property
    Public Property sBediensystem() As Byte11X
        Get
            Return m_sBediensystem
        End Get
        Set(ByVal Value As Byte11X)
            If Value Is Nothing Then
                Throw New System.ArgumentNullException("value")
            End If
            m_sBediensystem = Value
        End Set
    End Property
    Public Property iBedienSeite() As Byte2
        Get
            Return m_iBedienSeite
        End Get
        Set(ByVal Value As Byte2)
            If Value Is Nothing Then
                Throw New System.ArgumentNullException("value")
            End If
            m_iBedienSeite = Value
        End Set
    End Property
    Public Property eGurthoehe() As Byte4
        Get
            Return m_eGurthoehe
        End Get
        Set(ByVal Value As Byte4)
            If Value Is Nothing Then
                Throw New System.ArgumentNullException("value")
            End If
            m_eGurthoehe = Value
        End Set
    End Property
    ''' <summary>
    ''' The setter accepts only an array of the current length, 2. It copies references into the
    ''' existing array, so the caller's Byte4 objects become shared with this record.
    ''' </summary>
    Public Property eKastenKorr() As Byte4()
        Get
            Return m_eKastenKorr
        End Get
        Set(ByVal Value As Byte4())
            If Value Is Nothing Then
                Throw New System.ArgumentNullException("value")
            End If
            If m_eKastenKorr.Length <> Value.Length Then
                Throw New System.ArgumentOutOfRangeException("value")
            End If
            Array.Copy(Value, m_eKastenKorr, Value.Length)
        End Set
    End Property
    Public Property sKastenBezug() As Byte
        Get
            Return m_sKastenBezug
        End Get
        Set(ByVal Value As Byte)
            m_sKastenBezug = Value
        End Set
    End Property
    Public Property eEinstandKasten() As Byte4
        Get
            Return m_eEinstandKasten
        End Get
        Set(ByVal Value As Byte4)
            If Value Is Nothing Then
                Throw New System.ArgumentNullException("value")
            End If
            m_eEinstandKasten = Value
        End Set
    End Property
    Public Property sEinstKasten() As Byte11X
        Get
            Return m_sEinstKasten
        End Get
        Set(ByVal Value As Byte11X)
            If Value Is Nothing Then
                Throw New System.ArgumentNullException("value")
            End If
            m_sEinstKasten = Value
        End Set
    End Property
    Public ReadOnly Property Version() As Integer Implements ITransformable.Version
        Get
            Return s_Version
        End Get
    End Property
    ''' <summary>
    ''' Uses the same read sequence as UMrolladenallgemein.Deserialize but stops after sEinstKasten.
    ''' Bytes produced by that class are a different layout: they carry Byte11 where this reads
    ''' Byte11X, plus five Byte9 fields at the end.
    ''' </summary>
    Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
        Dim stream As New ArchiveStream(transformation)
        Try
            Utility.Deserialize(stream, iRolladenKz)
            Utility.Deserialize(stream, sKastenSystem)
            Utility.Deserialize(stream, sKasten)
            Utility.Deserialize(stream, sPanzerSystem)
            Utility.Deserialize(stream, sBediensystem)
            Utility.Deserialize(stream, iBedienSeite)
            Utility.Deserialize(stream, eGurthoehe)
            Utility.Deserialize(stream, eKastenKorr)
            Utility.Deserialize(stream, sKastenBezug)
            Utility.Deserialize(stream, eEinstandKasten)
            Utility.Deserialize(stream, sEinstKasten)
        Finally
            stream.Flush()
            stream.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Starts from a new instance, so eKastenKorr is already initialized. Every other object field
    ''' then gets its own Clone through the setters.
    ''' </summary>
    Public Function Clone() As UMrolladenallgemeinX Implements ISimpleCloneable(Of UMrolladenallgemeinX).Clone
        Dim result As New UMrolladenallgemeinX
        result.iRolladenKz = Me.iRolladenKz.Clone
        result.sKastenSystem = Me.sKastenSystem.Clone
        result.sKasten = Me.sKasten.Clone
        result.sPanzerSystem = Me.sPanzerSystem.Clone
        result.sBediensystem = Me.sBediensystem.Clone
        result.iBedienSeite = Me.iBedienSeite.Clone
        result.eGurthoehe = Me.eGurthoehe.Clone
        ' Copies into the result's existing two-slot array, which it receives from the getter.
        Utility.Clone(Me.eKastenKorr, result.eKastenKorr)
        result.sKastenBezug = Me.sKastenBezug
        result.eEinstandKasten = Me.eEinstandKasten.Clone
        result.sEinstKasten = Me.sEinstKasten.Clone
        Return result
    End Function
    ''' <summary>
    ''' Eleven terms that mirror Deserialize and Serialize one for one, and the total is the
    ''' capacity Serialize allocates.
    ''' </summary>
    Public Function SizeOf() As Integer Implements ITransformable.SizeOf
        Dim size As Integer = 0
        size += Utility.SizeOf(iRolladenKz)
        size += Utility.SizeOf(sKastenSystem)
        size += Utility.SizeOf(sKasten)
        size += Utility.SizeOf(sPanzerSystem)
        size += Utility.SizeOf(sBediensystem)
        size += Utility.SizeOf(iBedienSeite)
        size += Utility.SizeOf(eGurthoehe)
        size += Utility.SizeOf(eKastenKorr)
        size += Utility.SizeOf(sKastenBezug)
        size += Utility.SizeOf(eEinstandKasten)
        size += Utility.SizeOf(sEinstKasten)
        Return size
    End Function
    ''' <summary>
    ''' Writes the same eleven fields in the same order Deserialize reads them. The Finally closes
    ''' the stream even if a write fails, and the exception then propagates without a return value.
    ''' </summary>
    Public Function Serialize() As Byte() Implements ITransformable.Serialize
        Dim stream As New ArchiveStream(Me.SizeOf)
        Dim result() As Byte = Nothing

        Try
            stream.WriteBytes(Utility.Serialize(Me.iRolladenKz))
            stream.WriteBytes(Utility.Serialize(Me.sKastenSystem))
            stream.WriteBytes(Utility.Serialize(Me.sKasten))
            stream.WriteBytes(Utility.Serialize(Me.sPanzerSystem))
            stream.WriteBytes(Utility.Serialize(Me.sBediensystem))
            stream.WriteBytes(Utility.Serialize(Me.iBedienSeite))
            stream.WriteBytes(Utility.Serialize(Me.eGurthoehe))
            stream.WriteBytes(Utility.Serialize(Me.eKastenKorr))
            stream.WriteBytes(Utility.Serialize(Me.sKastenBezug))
            stream.WriteBytes(Utility.Serialize(Me.eEinstandKasten))
            stream.WriteBytes(Utility.Serialize(Me.sEinstKasten))

            ' The array is read out before the Finally closes the stream.
            result = stream.ToArray
        Finally
            stream.Flush()
            stream.Close()
        End Try

        Return result
    End Function
End Class
'======================================
'rolladenansoben (UMrolladenansoben)
'--------------------------------------

Public NotInheritable Class UMrolladenansoben
    Implements ISimpleCloneable(Of UMrolladenansoben)
    Implements ITransformable

    ''' <summary>
    ''' This class has no array field, so nothing needs Utility.Initialize. Every object field comes
    ''' from its initializer.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Field initializers supply the target objects, and Deserialize fills them from the given
    ''' bytes.
    ''' </summary>
    Public Sub New(ByVal transformation() As Byte)
        Deserialize(transformation)
    End Sub

    Private Const s_Version As Integer = 1

    Private m_iZwNr As New Byte2
    Private m_sAnsOben As New Byte11
    ''' <summary>
    ''' A plain Byte, like sFormel, sFormelFl and sFormelAb. These four are copied by value and have
    ''' no Nothing check.
    ''' </summary>
    Private m_sAnsObenNr As Byte
    ''' <summary>
    ''' In the layout each formula byte directly precedes a Byte4 correction field: sFormel before
    ''' eKorrektur, sFormelFl before eKorrFl, and sFormelAb before eKorrAb.
    ''' </summary>
    Private m_sFormel As Byte
    Private m_eKorrektur As New Byte4
    Private m_sFormelFl As Byte
    Private m_eKorrFl As New Byte4
    Private m_sFormelAb As Byte
    Private m_eKorrAb As New Byte4
    ''' <summary>
    ''' The single Byte9 field comes last in the layout.
    ''' </summary>
    Private m_sAnsObenErw As New Byte9

    ''' <summary>
    ''' The getter returns the stored Byte2 itself. The setter rejects Nothing, so later SizeOf and
    ''' Serialize calls always find an instance here.
    ''' </summary>
    Public Property iZwNr() As Byte2
        Get
            Return m_iZwNr
        End Get
        Set(ByVal Value As Byte2)
            If Value Is Nothing Then
                Throw New System.ArgumentNullException("value")
            End If
            m_iZwNr = Value
        End Set
    End Property
    Public Property sAnsOben() As Byte11
        Get
            Return m_sAnsOben
        End Get
        Set(ByVal Value As Byte11)
            If Value Is Nothing Then
                Throw New System.ArgumentNullException("value")
            End If
            m_sAnsOben = Value
        End Set
    End Property
    ''' <summary>
    ''' No Nothing check is needed for a value-type Byte.
    ''' </summary>
    Public Property sAnsObenNr() As Byte
        Get
            Return m_sAnsObenNr
        End Get
        Set(ByVal Value As Byte)
            m_sAnsObenNr = Value
        End Set
    End Property
    Public Property sFormel() As Byte
        Get
            Return m_sFormel
        End Get
        Set(ByVal Value As Byte)
            m_sFormel = Value
        End Set
    End Property
    Public Property eKorrektur() As Byte4
        Get
            Return m_eKorrektur
        End Get
        Set(ByVal Value As Byte4)
            If Value Is Nothing Then
                Throw New System.ArgumentNullException("value")
            End If
            m_eKorrektur = Value
        End Set
    End Property
    Public Property sFormelFl() As Byte
        Get
            Return m_sFormelFl
        End Get
        Set(ByVal Value As Byte)
            m_sFormelFl = Value
        End Set
    End Property
    Public Property eKorrFl() As Byte4
        Get
            Return m_eKorrFl
        End Get
        Set(ByVal Value As Byte4)
            If Value Is Nothing Then
                Throw New System.ArgumentNullException("value")
            End If
            m_eKorrFl = Value
        End Set
    End Property
    Public Property sFormelAb() As Byte
        Get
            Return m_sFormelAb
        End Get
        Set(ByVal Value As Byte)
            m_sFormelAb = Value
        End Set
    End Property
    Public Property eKorrAb() As Byte4
        Get
            Return m_eKorrAb
        End Get
        Set(ByVal Value As Byte4)
            If Value Is Nothing Then
                Throw New System.ArgumentNullException("value")
            End If
            m_eKorrAb = Value
        End Set
    End Property
    Public Property sAnsObenErw() As Byte9
        Get
            Return m_sAnsObenErw
        End Get
        Set(ByVal Value As Byte9)
            If Value Is Nothing Then
                Throw New System.ArgumentNullException("value")
            End If
            m_sAnsObenErw = Value
        End Set
    End Property
    ''' <summary>
    ''' Returns the constant 1. Serialize does not write it into the output.
    ''' </summary>
    Public ReadOnly Property Version() As Integer Implements ITransformable.Version
        Get
            Return s_Version
        End Get
    End Property
    ''' <summary>
    ''' Reads ten fields in the order Serialize writes them, with the single-byte fields placed
    ''' between the Byte4 fields. Reordering any line shifts every field after it. The Finally
    ''' flushes and closes the stream whether or not a read throws.
    ''' </summary>
    Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
        Dim stream As New ArchiveStream(transformation)
        Try
            Utility.Deserialize(stream, iZwNr)
            Utility.Deserialize(stream, sAnsOben)
            Utility.Deserialize(stream, sAnsObenNr)
            Utility.Deserialize(stream, sFormel)
            Utility.Deserialize(stream, eKorrektur)
            Utility.Deserialize(stream, sFormelFl)
            Utility.Deserialize(stream, eKorrFl)
            Utility.Deserialize(stream, sFormelAb)
            Utility.Deserialize(stream, eKorrAb)
            Utility.Deserialize(stream, sAnsObenErw)
        Finally
            stream.Flush()
            stream.Close()
        End Try
    End Sub
    ''' <summary>
    ''' The Byte fields are copied by assignment, and each object field is replaced with its own
    ''' Clone through the setter.
    ''' </summary>
    Public Function Clone() As UMrolladenansoben Implements ISimpleCloneable(Of UMrolladenansoben).Clone
        Dim result As New UMrolladenansoben
        result.iZwNr = Me.iZwNr.Clone
        result.sAnsOben = Me.sAnsOben.Clone
        result.sAnsObenNr = Me.sAnsObenNr
        result.sFormel = Me.sFormel
        result.eKorrektur = Me.eKorrektur.Clone
        result.sFormelFl = Me.sFormelFl
        result.eKorrFl = Me.eKorrFl.Clone
        result.sFormelAb = Me.sFormelAb
        result.eKorrAb = Me.eKorrAb.Clone
        result.sAnsObenErw = Me.sAnsObenErw.Clone
        Return result
    End Function
    ''' <summary>
    ''' Ten terms in the same order as Serialize, and the total becomes the initial capacity of
    ''' Serialize's stream.
    ''' </summary>
    Public Function SizeOf() As Integer Implements ITransformable.SizeOf
        Dim size As Integer = 0
        size += Utility.SizeOf(iZwNr)
        size += Utility.SizeOf(sAnsOben)
        size += Utility.SizeOf(sAnsObenNr)
        size += Utility.SizeOf(sFormel)
        size += Utility.SizeOf(eKorrektur)
        size += Utility.SizeOf(sFormelFl)
        size += Utility.SizeOf(eKorrFl)
        size += Utility.SizeOf(sFormelAb)
        size += Utility.SizeOf(eKorrAb)
        size += Utility.SizeOf(sAnsObenErw)
        Return size
    End Function
    ''' <summary>
    ''' Appends each field's bytes in the order Deserialize consumes them. If any write throws, the
    ''' Finally still flushes and closes the stream and the exception propagates.
    ''' </summary>
    Public Function Serialize() As Byte() Implements ITransformable.Serialize
        Dim stream As New ArchiveStream(Me.SizeOf)
        Dim result() As Byte = Nothing

        Try
            stream.WriteBytes(Utility.Serialize(Me.iZwNr))
            stream.WriteBytes(Utility.Serialize(Me.sAnsOben))
            stream.WriteBytes(Utility.Serialize(Me.sAnsObenNr))
            stream.WriteBytes(Utility.Serialize(Me.sFormel))
            stream.WriteBytes(Utility.Serialize(Me.eKorrektur))
            stream.WriteBytes(Utility.Serialize(Me.sFormelFl))
            stream.WriteBytes(Utility.Serialize(Me.eKorrFl))
            stream.WriteBytes(Utility.Serialize(Me.sFormelAb))
            stream.WriteBytes(Utility.Serialize(Me.eKorrAb))
            stream.WriteBytes(Utility.Serialize(Me.sAnsObenErw))
            ' The array is taken before the Finally closes the stream, so Return gives the
            ' completed bytes.
            result = stream.ToArray
        Finally
            stream.Flush()
            stream.Close()
        End Try

        Return result
    End Function
End Class
End Namespace
