' Holds two Int16 values and a five-character fixed string, and converts them to and from a byte
' array through ArchiveStream. Serialize writes iBreite, iHoehe and sVtabNr in that order into a
' stream sized by SizeOf. Deserialize, also reached through the byte-array constructor, reads them
' back in the same order. Any field added to one must therefore be added at the same position in
' the other and in SizeOf. Clone gives a copy whose fixed string is a separate instance.
Imports Telbetra.Construction.Text
Imports Telbetra.Framework.IO

Namespace Types

  Public NotInheritable Class TKSverstBeschlagMass
    Implements ISimpleCloneable(Of TKSverstBeschlagMass)
    Implements ITransformable

#Region "Member"

    Private m_iBreite As Int16
    Private m_iHoehe As Int16
    ''' <summary>
    ''' Created with length 5; the setter below keeps that length for every later value.
    ''' </summary>
    Private m_sVtabNr As New FixedString(5)

    Private Const s_Version As Int32 = 1

#End Region

#Region "Constructors"

    Public Sub New()
      MyBase.New()
    End Sub

    ''' <summary>
    ''' Builds an instance directly from bytes produced by Serialize; the field initializers run
    ''' before Deserialize, so sVtabNr already has its length when it is read.
    ''' </summary>
    Public Sub New(transformation As Byte())
      MyBase.New()
      Deserialize(transformation)
    End Sub

#End Region

#Region "Properties"

    Property iBreite As Int16
      Get
        Return m_iBreite
      End Get
      Set(value As Int16)
        m_iBreite = value
      End Set
    End Property

    Property iHoehe As Int16
      Get
        Return m_iHoehe
      End Get
      Set(value As Int16)
        m_iHoehe = value
      End Set
    End Property

    Property sVtabNr As FixedString
      Get
        Return m_sVtabNr
      End Get
      Set(value As FixedString)
        If value Is Nothing Then Throw New ArgumentNullException("value")
        ' Wraps the argument in a new FixedString of the current field's length, so the stored
        ' length stays 5 whatever the caller passes, and the caller's object itself is not kept.
        m_sVtabNr = New FixedString(m_sVtabNr.Length, value)
      End Set
    End Property

#End Region

#Region "ITransformable"

    ReadOnly Property Version As Integer Implements ITransformable.Version
      Get
        Return 1
      End Get
    End Property

    Public Sub Deserialize(transformation As Byte()) Implements ITransformable.Deserialize
      Dim archive As New ArchiveStream(transformation)
      Try
        Utility.Deserialize(archive, iBreite)
        Utility.Deserialize(archive, iHoehe)
        Utility.Deserialize(archive, sVtabNr)
      Finally
        archive.Flush()
        archive.Close()
      End Try
    End Sub

    Public Function Clone() As TKSverstBeschlagMass _
      Implements ISimpleCloneable(Of TKSverstBeschlagMass).Clone
      Return New TKSverstBeschlagMass() With
      {
        .iBreite = iBreite,
        .iHoehe = iHoehe,
        .sVtabNr = sVtabNr.Clone()
      }
    End Function

    Public Function SizeOf() As Integer Implements ITransformable.SizeOf
      ' Starts from 0 and adds each field's size, giving the capacity that Serialize hands to
      ' ArchiveStream before writing the same three fields.
      Return 0 _
        + Utility.SizeOf(iBreite) _
        + Utility.SizeOf(iHoehe) _
        + Utility.SizeOf(sVtabNr)
    End Function

    Public Function Serialize() As Byte() Implements ITransformable.Serialize
      Dim archive As New ArchiveStream(SizeOf)
      Dim transform As Byte() = Nothing
      Try
        archive.WriteBytes(Utility.Serialize(iBreite))
        archive.WriteBytes(Utility.Serialize(iHoehe))
        archive.WriteBytes(Utility.Serialize(sVtabNr))
        transform = archive.ToArray()
      Finally
        archive.Flush()
        archive.Close()
      End Try
      Return transform
    End Function

#End Region

  End Class

End Namespace
