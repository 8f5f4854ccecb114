' Holds four fixed-length text fields, the Short iArt and the Single eNettoPreis, and converts
' them to and from bytes. SizeOf sums the per-field sizes to size the ArchiveStream that Serialize
' fills. Deserialize reads the same six fields back in the same order, and the byte-array
' constructor runs it on a new instance. The text setters never keep the caller's object; each
' wraps the value in a new FixedString built with the field's current Length.
Imports Telbetra.Construction.Text
Imports Telbetra.Framework.Interop

Namespace Types
Public NotInheritable Class lsgTFG
    Implements ISimpleCloneable(Of lsgTFG), ITransformable
    ''' <summary>
    ''' This value is reported only by Version and is not written by Serialize.
    ''' </summary>
    Private Const s_Version As Integer = 1

    Public Sub New()
    End Sub
    ''' <summary>
    ''' Field initializers run before this body, so Deserialize works on FixedString fields that
    ''' already exist.
    ''' </summary>
    Public Sub New(ByVal transformation() As Byte)
        Deserialize(transformation)
    End Sub

    ''' <summary>
    ''' Each text field starts at its declared size (30, 30, 50 and 150). Each setter passes the
    ''' existing field's Length on, so an assignment does not take the argument's own length.
    ''' </summary>
    Private m_sProduzent As FixedString = New FixedString(30)
    Public Property sProduzent() As FixedString
        Get
            Return m_sProduzent
        End Get
        Set(value As FixedString)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            ' A new instance replaces the field on every assignment, and the caller's object is
            ' not stored.
            m_sProduzent = New FixedString(m_sProduzent.Length, value)
        End Set
    End Property
    Private m_sModell As FixedString = New FixedString(30)
    Public Property sModell() As FixedString
        Get
            Return m_sModell
        End Get
        Set(value As FixedString)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sModell = New FixedString(m_sModell.Length, value)
        End Set
    End Property
    Private m_sBestellGuid As FixedString = New FixedString(50)
    Public Property sBestellGuid() As FixedString
        Get
            Return m_sBestellGuid
        End Get
        Set(value As FixedString)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sBestellGuid = New FixedString(m_sBestellGuid.Length, value)
        End Set
    End Property
    Private m_sKurztext As FixedString = New FixedString(150)
    Public Property sKurztext() As FixedString
        Get
            Return m_sKurztext
        End Get
        Set(value As FixedString)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sKurztext = New FixedString(m_sKurztext.Length, value)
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
    Private m_eNettoPreis As Single
    Public Property eNettoPreis() As Single
        Get
            Return m_eNettoPreis
        End Get
        Set(value As Single)
            m_eNettoPreis = value
        End Set
    End Property

#Region "ITransformable"
    Public ReadOnly Property Version() As Integer Implements ITransformable.Version
        Get
            Return s_Version
        End Get
    End Property
    ''' <summary>
    ''' Reads in the same order Serialize writes and SizeOf counts, so a field added to one must be
    ''' added to all three. Finally flushes and closes the archive even if a read throws.
    ''' </summary>
    Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
        Dim archive As Framework.IO.ArchiveStream = New Framework.IO.ArchiveStream(transformation)
        Try
            Utility.Deserialize(archive, sProduzent)
            Utility.Deserialize(archive, sModell)
            Utility.Deserialize(archive, sBestellGuid)
            Utility.Deserialize(archive, sKurztext)
            Utility.Deserialize(archive, iArt)
            Utility.Deserialize(archive, eNettoPreis)
        Finally
            archive.Flush()
            archive.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Each FixedString is cloned, and the setter then wraps that clone in a further new instance.
    ''' The result therefore holds none of this object's FixedString instances.
    ''' </summary>
    Public Function Clone() As lsgTFG Implements ISimpleCloneable(Of lsgTFG).Clone
        Dim result As New lsgTFG
        result.sProduzent = sProduzent.Clone()
        result.sModell = sModell.Clone()
        result.sBestellGuid = sBestellGuid.Clone()
        result.sKurztext = sKurztext.Clone()
        result.iArt = iArt
        result.eNettoPreis = eNettoPreis
        Return result
    End Function
    ''' <summary>
    ''' The total serves as the initial size of the archive in Serialize, so it must cover exactly
    ''' the fields Serialize writes.
    ''' </summary>
    Public Function SizeOf() As Integer Implements ITransformable.SizeOf
        Dim result As Integer = 0
        result += Utility.SizeOf(sProduzent)
        result += Utility.SizeOf(sModell)
        result += Utility.SizeOf(sBestellGuid)
        result += Utility.SizeOf(sKurztext)
        result += Utility.SizeOf(iArt)
        result += Utility.SizeOf(eNettoPreis)
        Return result
    End Function
    ''' <summary>
    ''' The result is taken from archive.ToArray inside Try, before Finally closes the stream. If a
    ''' write throws, the exception propagates and no array is returned.
    ''' </summary>
    Public Function Serialize() As Byte() Implements ITransformable.Serialize
        Dim archive As Framework.IO.ArchiveStream = New Framework.IO.ArchiveStream(SizeOf)
        Dim result As Byte() = Nothing
        Try
            archive.WriteBytes(Utility.Serialize(sProduzent))
            archive.WriteBytes(Utility.Serialize(sModell))
            archive.WriteBytes(Utility.Serialize(sBestellGuid))
            archive.WriteBytes(Utility.Serialize(sKurztext))
            archive.WriteBytes(Utility.Serialize(iArt))
            archive.WriteBytes(Utility.Serialize(eNettoPreis))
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
