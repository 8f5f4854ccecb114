' Holds seven Short values, offers Clone, and converts the values to and from a byte array through
' the ITransformable members. Serialize writes the fields in a fixed order into an ArchiveStream
' created with SizeOf. Deserialize, which the byte-array constructor also uses, reads them back in
' that same order, so SizeOf, Serialize and Deserialize must stay aligned. Version reports a
' constant that Serialize does not put into the bytes.
Imports System.IO
Imports Telbetra.Framework
Imports Telbetra.Framework.IO

Namespace Types
  Public NotInheritable Class TzaehlerGlasAuswTab
    Implements ISimpleCloneable(Of TzaehlerGlasAuswTab),
               ITransformable

#Region "Constants"

    ''' <summary>
    ''' Returned through Version but never written by Serialize, so the byte arrays carry no marker
    ''' of the layout they were made with.
    ''' </summary>
    Private Const s_Version As Integer = 1

#End Region

#Region "Member Variables"

    Private m_iProfil As Short
    Private m_iVglTab As Short
    Private m_iVglDat As Short
    Private m_iGlasl As Short
    Private m_iVersieg As Short
    Private m_iVorlege As Short
    Private m_iDicht As Short

#End Region

#Region "Constructor"

    Public Sub New()
      ' nothing to do
    End Sub

    ''' <summary>
    ''' Fills the fields from bytes produced by Serialize. The result is only meaningful when the
    ''' bytes follow the same field order.
    ''' </summary>
    Public Sub New(ByVal transformation As Byte())
      Deserialize(transformation)
    End Sub

#End Region

#Region "Properties"

    ' <summary>
    ' Profilschlüssel für Tabelle
    ' </summary>
    Public Property iProfil() As Short
      Get
        Return m_iProfil
      End Get
      Set(ByVal value As Short)
        m_iProfil = value
      End Set
    End Property

    ' <summary>
    ' Profilschlüssel für Tabelle
    ' </summary>
    Public Property iVglTab() As Short
      Get
        Return m_iVglTab
      End Get
      Set(ByVal value As Short)
        m_iVglTab = value
      End Set
    End Property

    ' <summary>
    ' Profilschlüssel für Tabelle
    ' </summary>
    Public Property iVglDat() As Short
      Get
        Return m_iVglDat
      End Get
      Set(ByVal value As Short)
        m_iVglDat = value
      End Set
    End Property

    ' <summary>
    ' Profilschlüssel für Tabelle
    ' </summary>
    Public Property iGlasl() As Short
      Get
        Return m_iGlasl
      End Get
      Set(ByVal value As Short)
        m_iGlasl = value
      End Set
    End Property

    ' <summary>
    ' Profilschlüssel für Tabelle
    ' </summary>
    Public Property iVersieg() As Short
      Get
        Return m_iVersieg
      End Get
      Set(ByVal value As Short)
        m_iVersieg = value
      End Set
    End Property

    ' <summary>
    ' Profilschlüssel für Tabelle
    ' </summary>
    Public Property iVorlege() As Short
      Get
        Return m_iVorlege
      End Get
      Set(ByVal value As Short)
        m_iVorlege = value
      End Set
    End Property

    ' <summary>
    ' Profilschlüssel für Tabelle
    ' </summary>
    Public Property iDicht() As Short
      Get
        Return m_iDicht
      End Get
      Set(ByVal value As Short)
        m_iDicht = value
      End Set
    End Property

    Public ReadOnly Property Version As Integer Implements ITransformable.Version
      Get
        Return s_Version
      End Get
    End Property

#End Region

#Region "Public Methods - ITransformable"

    ''' <summary>
    ''' Reads the fields in exactly the order Serialize writes them. A field added or moved in one
    ''' method has to be added or moved at the same position here and in SizeOf. Because all seven
    ''' are Short, a misordered read raises no error and simply puts values into the wrong fields.
    ''' </summary>
    Public Sub Deserialize(ByVal transformation As Byte()) Implements ITransformable.Deserialize
      Dim file As New ArchiveStream(transformation)
      Try
        Utility.Deserialize(file, iProfil)
        Utility.Deserialize(file, iVglTab)
        Utility.Deserialize(file, iVglDat)
        Utility.Deserialize(file, iGlasl)
        Utility.Deserialize(file, iVersieg)
        Utility.Deserialize(file, iVorlege)
        Utility.Deserialize(file, iDicht)
      Finally
        file.Flush()
        file.Close()
      End Try
    End Sub

#End Region

#Region "Public Methods - ISimpleCloneable"

    Public Function Clone() As TzaehlerGlasAuswTab Implements ISimpleCloneable(Of TzaehlerGlasAuswTab).Clone
      Return New TzaehlerGlasAuswTab() With {.iProfil = iProfil, _
                                             .iVglTab = iVglTab, _
                                             .iVglDat = iVglDat, _
                                             .iGlasl = iGlasl, _
                                             .iVersieg = iVersieg, _
                                             .iVorlege = iVorlege, _
                                             .iDicht = iDicht}
    End Function

#End Region

#Region "Public Methods - ITransformable"

    ''' <summary>
    ''' Adds up the serialized size of each field, starting from 0. It covers the same seven fields
    ''' Serialize writes, and its result is what Serialize passes to the ArchiveStream constructor.
    ''' </summary>
    Public Function SizeOf() As Integer Implements ITransformable.SizeOf
      Return 0 _
           + Utility.SizeOf(iProfil) _
           + Utility.SizeOf(iVglTab) _
           + Utility.SizeOf(iVglDat) _
           + Utility.SizeOf(iGlasl) _
           + Utility.SizeOf(iVersieg) _
           + Utility.SizeOf(iVorlege) _
           + Utility.SizeOf(iDicht)
    End Function

    Public Function Serialize() As Byte() Implements ITransformable.Serialize
      Dim file As New ArchiveStream(SizeOf)
      ' Holds Nothing until the writes finish. If a write throws, the exception leaves the method
      ' after Finally and the Return is never reached.
      Dim transformation As Byte() = Nothing
      Try
        file.WriteBytes(Utility.Serialize(iProfil))
        file.WriteBytes(Utility.Serialize(iVglTab))
        file.WriteBytes(Utility.Serialize(iVglDat))
        file.WriteBytes(Utility.Serialize(iGlasl))
        file.WriteBytes(Utility.Serialize(iVersieg))
        file.WriteBytes(Utility.Serialize(iVorlege))
        file.WriteBytes(Utility.Serialize(iDicht))
        ' Taken inside the Try, before the Finally block closes the stream.
        transformation = file.ToArray()
      Finally
        file.Flush()
        file.Close()
      End Try
      Return transformation
    End Function

#End Region

  End Class
End Namespace
