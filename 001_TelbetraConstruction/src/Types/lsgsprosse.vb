' Holds the Short wiener, the Singles breite and lfm, and four fixed-length text fields, and
' converts them to and from a byte array. Serialize writes the seven fields through
' Utility.Serialize into an ArchiveStream sized by SizeOf. Deserialize reads them back in the same
' interleaved order of text and numbers. The byte-array constructor runs Deserialize on a fresh
' instance whose FixedString fields already exist. Text setters replace the field with a new
' FixedString of the field's current Length, and Clone builds an independent copy through those
' setters.
Imports Telbetra.Construction.Text
Imports Telbetra.Framework.Interop

Namespace Types
Public NotInheritable Class lsgsprosse
    Implements ISimpleCloneable(Of lsgsprosse), ITransformable
    ''' <summary>
    ''' This value is returned by Version but does not appear in the serialized bytes.
    ''' </summary>
    Private Const s_Version As Integer = 1

    Public Sub New()
    End Sub
    ''' <summary>
    ''' Field initializers have created the four FixedString fields before Deserialize runs here.
    ''' </summary>
    Public Sub New(ByVal transformation() As Byte)
        Deserialize(transformation)
    End Sub

    Private m_wiener As Short
    Public Property wiener() As Short
        Get
            Return m_wiener
        End Get
        Set(value As Short)
            m_wiener = value
        End Set
    End Property
    ''' <summary>
    ''' Starting sizes are 20 for bez and sKey, 100 for sBez and 110 for sText. The setters keep
    ''' each field at its current Length rather than the argument's.
    ''' </summary>
    Private m_bez As FixedString = New FixedString(20)
    Public Property bez() As FixedString
        Get
            Return m_bez
        End Get
        Set(value As FixedString)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            ' The caller's instance is not retained; a new FixedString replaces the field on every
            ' assignment.
            m_bez = New FixedString(m_bez.Length, value)
        End Set
    End Property
    Private m_breite As Single
    Public Property breite() As Single
        Get
            Return m_breite
        End Get
        Set(value As Single)
            m_breite = value
        End Set
    End Property
    Private m_lfm As Single
    Public Property lfm() As Single
        Get
            Return m_lfm
        End Get
        Set(value As Single)
            m_lfm = value
        End Set
    End Property
    Private m_sKey As FixedString = New FixedString(20)
    Public Property sKey() As FixedString
        Get
            Return m_sKey
        End Get
        Set(value As FixedString)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sKey = New FixedString(m_sKey.Length, value)
        End Set
    End Property
    Private m_sBez As FixedString = New FixedString(100)
    Public Property sBez() As FixedString
        Get
            Return m_sBez
        End Get
        Set(value As FixedString)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sBez = New FixedString(m_sBez.Length, value)
        End Set
    End Property
    Private m_sText As FixedString = New FixedString(110)
    Public Property sText() As FixedString
        Get
            Return m_sText
        End Get
        Set(value As FixedString)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sText = New FixedString(m_sText.Length, value)
        End Set
    End Property

#Region "ITransformable"
    Public ReadOnly Property Version() As Integer Implements ITransformable.Version
        Get
            Return s_Version
        End Get
    End Property
    ''' <summary>
    ''' The order here must match Serialize and SizeOf field for field, since wiener, bez, breite
    ''' and lfm sit between the text fields. Swapping any two would misread the rest. The archive is
    ''' flushed and closed in Finally whether or not a read throws.
    ''' </summary>
    Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
        Dim archive As Framework.IO.ArchiveStream = New Framework.IO.ArchiveStream(transformation)
        Try
            Utility.Deserialize(archive, wiener)
            Utility.Deserialize(archive, bez)
            Utility.Deserialize(archive, breite)
            Utility.Deserialize(archive, lfm)
            Utility.Deserialize(archive, sKey)
            Utility.Deserialize(archive, sBez)
            Utility.Deserialize(archive, sText)
        Finally
            archive.Flush()
            archive.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Value fields are assigned directly. Text fields pass a Clone through the setter, which wraps
    ''' it again, so the copy holds none of this object's FixedString instances.
    ''' </summary>
    Public Function Clone() As lsgsprosse Implements ISimpleCloneable(Of lsgsprosse).Clone
        Dim result As New lsgsprosse
        result.wiener = wiener
        result.bez = bez.Clone()
        result.breite = breite
        result.lfm = lfm
        result.sKey = sKey.Clone()
        result.sBez = sBez.Clone()
        result.sText = sText.Clone()
        Return result
    End Function
    ''' <summary>
    ''' Sums the per-field sizes from Utility.SizeOf. Serialize uses this as the archive's starting
    ''' size, so it must list the same seven fields.
    ''' </summary>
    Public Function SizeOf() As Integer Implements ITransformable.SizeOf
        Dim result As Integer = 0
        result += Utility.SizeOf(wiener)
        result += Utility.SizeOf(bez)
        result += Utility.SizeOf(breite)
        result += Utility.SizeOf(lfm)
        result += Utility.SizeOf(sKey)
        result += Utility.SizeOf(sBez)
        result += Utility.SizeOf(sText)
        Return result
    End Function
    ''' <summary>
    ''' Writes the fields in the fixed order and captures ToArray before the Finally closes the
    ''' archive. On a failed write, the exception propagates and no array is returned.
    ''' </summary>
    Public Function Serialize() As Byte() Implements ITransformable.Serialize
        Dim archive As Framework.IO.ArchiveStream = New Framework.IO.ArchiveStream(SizeOf)
        Dim result As Byte() = Nothing
        Try
            archive.WriteBytes(Utility.Serialize(wiener))
            archive.WriteBytes(Utility.Serialize(bez))
            archive.WriteBytes(Utility.Serialize(breite))
            archive.WriteBytes(Utility.Serialize(lfm))
            archive.WriteBytes(Utility.Serialize(sKey))
            archive.WriteBytes(Utility.Serialize(sBez))
            archive.WriteBytes(Utility.Serialize(sText))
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
