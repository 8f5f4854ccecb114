' Holds a fixed-shape record and converts it to and from a byte array: three Shorts, four
' two-element Short arrays, three FixedStringCollection fields and a 2-by-3 Single grid. Serialize
' sizes an ArchiveStream from SizeOf and writes each field through Utility.Serialize. Deserialize
' reads the fields back through Utility.Deserialize in the same order, and the byte-array
' constructor simply runs Deserialize on the new instance. The array properties never replace
' their arrays, only copy into them, so the lengths fixed at declaration hold for the object's
' life. Clone copies array contents into fresh arrays and takes Clone of each collection.
Imports System.Diagnostics.CodeAnalysis
Imports Telbetra.Construction.Text
Imports Telbetra.Framework.Interop

Namespace Types
Public NotInheritable Class lsgSprossenbilder
    Implements ISimpleCloneable(Of lsgSprossenbilder), ITransformable
    ''' <summary>
    ''' This value is exposed only through Version. Serialize does not write it into the bytes, so
    ''' the data itself carries no version marker.
    ''' </summary>
    Private Const s_Version As Integer = 1

    ''' <summary>
    ''' Field initializers have already allocated the arrays before this body runs.
    ''' Utility.Initialize is handed each array with a zero of its element type. iAnzBild, iArt,
    ''' iDurch and the collections keep their default or declared initial values.
    ''' </summary>
    Public Sub New()
        Utility.Initialize(iAnz, CShort(0))
        Utility.Initialize(iVariante, CShort(0))
        Utility.Initialize(iWiener, CShort(0))
        Utility.Initialize(iFarbNr, CShort(0))
        Utility.Initialize(eDicke, 0.0F)
    End Sub
    ''' <summary>
    ''' Field initializers run before this body, so Deserialize reads into arrays and collections
    ''' that already exist. The Utility.Initialize calls of the parameterless constructor are not
    ''' made on this path.
    ''' </summary>
    Public Sub New(ByVal transformation() As Byte)
        Deserialize(transformation)
    End Sub

    Private m_iAnzBild As Short
    Public Property iAnzBild() As Short
        Get
            Return m_iAnzBild
        End Get
        Set(value As Short)
            m_iAnzBild = value
        End Set
    End Property
    Private m_iArt As Short
    Public Property iArt() As Short
        Get
            Return m_iArt
        End Get
        Set(value As Short)
            m_iArt = value
        End Set
    End Property
    Private m_iDurch As Short
    Public Property iDurch() As Short
        Get
            Return m_iDurch
        End Get
        Set(value As Short)
            m_iDurch = value
        End Set
    End Property
    <SuppressMessage("Microsoft.Performance", "CA1814")> _
    <SuppressMessage("Microsoft.Performance", "CA2214")> _
    Private m_iAnz(1) As Short
    ''' <summary>
    ''' The getter hands out the live array, so writing to its elements changes this object
    ''' directly.
    ''' </summary>
    Public Property iAnz() As Short()
        Get
            Return m_iAnz
        End Get
        Set(value As Short())
            If value Is Nothing Then Throw New ArgumentNullException("value")
            ' Only an array of exactly the current length is accepted; for example, a
            ' three-element array throws here. The contents are copied in rather than the
            ' reference kept, so the field's array never changes identity.
            If m_iAnz.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")

            Array.Copy(value, m_iAnz, value.Length)
        End Set
    End Property
    <SuppressMessage("Microsoft.Performance", "CA1814")> _
    <SuppressMessage("Microsoft.Performance", "CA2214")> _
    Private m_iVariante(1) As Short
    Public Property iVariante() As Short()
        Get
            Return m_iVariante
        End Get
        Set(value As Short())
            If value Is Nothing Then Throw New ArgumentNullException("value")
            If m_iVariante.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")

            Array.Copy(value, m_iVariante, value.Length)
        End Set
    End Property
    <SuppressMessage("Microsoft.Performance", "CA1814")> _
    <SuppressMessage("Microsoft.Performance", "CA2214")> _
    Private m_iWiener(1) As Short
    Public Property iWiener() As Short()
        Get
            Return m_iWiener
        End Get
        Set(value As Short())
            If value Is Nothing Then Throw New ArgumentNullException("value")
            If m_iWiener.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")

            Array.Copy(value, m_iWiener, value.Length)
        End Set
    End Property
    <SuppressMessage("Microsoft.Performance", "CA1814")> _
    <SuppressMessage("Microsoft.Performance", "CA2214")> _
    Private m_iFarbNr(1) As Short
    Public Property iFarbNr() As Short()
        Get
            Return m_iFarbNr
        End Get
        Set(value As Short())
            If value Is Nothing Then Throw New ArgumentNullException("value")
            If m_iFarbNr.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")

            Array.Copy(value, m_iFarbNr, value.Length)
        End Set
    End Property
    Private m_sKey As FixedStringCollection = New FixedStringCollection(1, 20)
    Public Property sKey() As FixedStringCollection
        Get
            Return m_sKey
        End Get
        Set(value As FixedStringCollection)
            If value Is Nothing Then Throw New ArgumentNullException("value")

            ' Unlike the array properties, this stores the caller's collection reference itself,
            ' so that instance becomes shared with this object. The same applies to sFarbKey and
            ' sFarbPrGrp.
            m_sKey = value
        End Set
    End Property
    Private m_sFarbKey As FixedStringCollection = New FixedStringCollection(1, 20)
    Public Property sFarbKey() As FixedStringCollection
        Get
            Return m_sFarbKey
        End Get
        Set(value As FixedStringCollection)
            If value Is Nothing Then Throw New ArgumentNullException("value")

            m_sFarbKey = value
        End Set
    End Property
    Private m_sFarbPrGrp As FixedStringCollection = New FixedStringCollection(1, 20)
    Public Property sFarbPrGrp() As FixedStringCollection
        Get
            Return m_sFarbPrGrp
        End Get
        Set(value As FixedStringCollection)
            If value Is Nothing Then Throw New ArgumentNullException("value")

            m_sFarbPrGrp = value
        End Set
    End Property
    <SuppressMessage("Microsoft.Performance", "CA1814")> _
    Private m_eDicke(1, 2) As Single
    Public Property eDicke() As Single(,)
        Get
            Return m_eDicke
        End Get
        Set(value As Single(,))
            If value Is Nothing Then Throw New ArgumentNullException("value")
            ' Only the total element count is compared, so any six-element two-dimensional array
            ' passes. Array.Copy then copies in row-major flat order. For example, element (1,0)
            ' of a 3-by-2 array is flat position 2 and lands at (0,2).
            If m_eDicke.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")

            Array.Copy(value, m_eDicke, value.Length)
        End Set
    End Property

#Region "ITransformable"
    Public ReadOnly Property Version() As Integer Implements ITransformable.Version
        Get
            Return s_Version
        End Get
    End Property
    ''' <summary>
    ''' Fields are read in exactly the order Serialize writes them. Adding or reordering a field
    ''' must be mirrored in Serialize, SizeOf and Clone, or the bytes fall out of step. The archive
    ''' is flushed and closed in Finally even when a read throws, and the exception still reaches
    ''' the caller.
    ''' </summary>
    Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
        Dim archive As Framework.IO.ArchiveStream = New Framework.IO.ArchiveStream(transformation)
        Try
            Utility.Deserialize(archive, iAnzBild)
            Utility.Deserialize(archive, iArt)
            Utility.Deserialize(archive, iDurch)
            Utility.Deserialize(archive, iAnz)
            Utility.Deserialize(archive, iVariante)
            Utility.Deserialize(archive, iWiener)
            Utility.Deserialize(archive, iFarbNr)
            Utility.Deserialize(archive, sKey)
            Utility.Deserialize(archive, sFarbKey)
            Utility.Deserialize(archive, sFarbPrGrp)
            Utility.Deserialize(archive, eDicke)
        Finally
            archive.Flush()
            archive.Close()
        End Try
    End Sub
    Public Function Clone() As lsgSprossenbilder Implements ISimpleCloneable(Of lsgSprossenbilder).Clone
        Dim result As New lsgSprossenbilder
        result.iAnzBild = iAnzBild
        result.iArt = iArt
        result.iDurch = iDurch
        ' The contents are copied into the clone's own arrays instead of assigning references, so
        ' original and clone never share array storage.
        Array.Copy(iAnz, result.iAnz, iAnz.Length)
        Array.Copy(iVariante, result.iVariante, iVariante.Length)
        Array.Copy(iWiener, result.iWiener, iWiener.Length)
        Array.Copy(iFarbNr, result.iFarbNr, iFarbNr.Length)
        ' The clone of each collection goes through the setter, which stores that reference as is.
        result.sKey = sKey.Clone()
        result.sFarbKey = sFarbKey.Clone()
        result.sFarbPrGrp = sFarbPrGrp.Clone()
        Array.Copy(eDicke, result.eDicke, eDicke.Length)
        Return result
    End Function
    ''' <summary>
    ''' Sums the per-field sizes reported by Utility.SizeOf. Serialize uses the total as the
    ''' archive's initial size, so it must cover the same fields as Serialize.
    ''' </summary>
    Public Function SizeOf() As Integer Implements ITransformable.SizeOf
        Dim result As Integer = 0
        result += Utility.SizeOf(iAnzBild)
        result += Utility.SizeOf(iArt)
        result += Utility.SizeOf(iDurch)
        result += Utility.SizeOf(iAnz)
        result += Utility.SizeOf(iVariante)
        result += Utility.SizeOf(iWiener)
        result += Utility.SizeOf(iFarbNr)
        result += Utility.SizeOf(sKey)
        result += Utility.SizeOf(sFarbKey)
        result += Utility.SizeOf(sFarbPrGrp)
        result += Utility.SizeOf(eDicke)
        Return result
    End Function
    ''' <summary>
    ''' Writes the fields in the fixed order and takes archive.ToArray before Finally closes the
    ''' stream. If a write throws, nothing is returned, and the exception propagates after the
    ''' archive is closed.
    ''' </summary>
    Public Function Serialize() As Byte() Implements ITransformable.Serialize
        Dim archive As Framework.IO.ArchiveStream = New Framework.IO.ArchiveStream(SizeOf)
        Dim result As Byte() = Nothing
        Try
            archive.WriteBytes(Utility.Serialize(iAnzBild))
            archive.WriteBytes(Utility.Serialize(iArt))
            archive.WriteBytes(Utility.Serialize(iDurch))
            archive.WriteBytes(Utility.Serialize(iAnz))
            archive.WriteBytes(Utility.Serialize(iVariante))
            archive.WriteBytes(Utility.Serialize(iWiener))
            archive.WriteBytes(Utility.Serialize(iFarbNr))
            archive.WriteBytes(Utility.Serialize(sKey))
            archive.WriteBytes(Utility.Serialize(sFarbKey))
            archive.WriteBytes(Utility.Serialize(sFarbPrGrp))
            archive.WriteBytes(Utility.Serialize(eDicke))
            result = archive.ToArray
        Finally
            archive.Flush()
            archive.Close()
        End Try
        Return result
    End Function
#End Region
End Class
End Namespace
