' Holds three Short values, copies them through Clone, and turns them into a byte array and back
' through the ITransformable members. Serialize writes them in one fixed order into an
' ArchiveStream created with SizeOf. Deserialize, which the byte-array constructor calls, reads
' them in that same order, so these three methods must change together.
Imports System.IO
Imports Telbetra.Framework
Imports Telbetra.Framework.IO

Namespace Types
  Public NotInheritable Class TzaehlerSprStegAusw
    Implements ISimpleCloneable(Of TzaehlerSprStegAusw),
               ITransformable

#Region "Constants"

    ''' <summary>
    ''' Reported by Version, but the bytes that Serialize produces do not contain it.
    ''' </summary>
    Private Const s_Version As Integer = 1

#End Region

#Region "Member Variables"

    Private m_iAluSteg As Short
    Private m_iSprHalter As Short
    Private m_iKreuzVerb As Short

#End Region

#Region "Constructor"

    Public Sub New()
      ' nothing to do
    End Sub

    Public Sub New(ByVal transformation As Byte())
      Deserialize(transformation)
    End Sub

#End Region

#Region "Properties"

    ' <summary>
    ' Profilschlüssel für Tabelle
    ' </summary>
    Public Property iAluSteg() As Short
      Get
        Return m_iAluSteg
      End Get
      Set(ByVal value As Short)
        m_iAluSteg = value
      End Set
    End Property

    ' <summary>
    ' Profilschlüssel für Tabelle
    ' </summary>
    Public Property iSprHalter() As Short
      Get
        Return m_iSprHalter
      End Get
      Set(ByVal value As Short)
        m_iSprHalter = value
      End Set
    End Property

    ' <summary>
    ' Profilschlüssel für Tabelle
    ' </summary>
    Public Property iKreuzVerb() As Short
      Get
        Return m_iKreuzVerb
      End Get
      Set(ByVal value As Short)
        m_iKreuzVerb = value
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
    ''' Reads iAluSteg, iSprHalter and iKreuzVerb in the order Serialize writes them. Swapping two
    ''' reads would silently put each value into the other field, because all three have the same
    ''' Short size.
    ''' </summary>
    Public Sub Deserialize(ByVal transformation As Byte()) Implements ITransformable.Deserialize
      Dim file As New ArchiveStream(transformation)
      Try
        Utility.Deserialize(file, iAluSteg)
        Utility.Deserialize(file, iSprHalter)
        Utility.Deserialize(file, iKreuzVerb)
      Finally
        file.Flush()
        file.Close()
      End Try
    End Sub

#End Region

#Region "Public Methods - ISimpleCloneable"

    Public Function Clone() As TzaehlerSprStegAusw Implements ISimpleCloneable(Of TzaehlerSprStegAusw).Clone
      Return New TzaehlerSprStegAusw() With {.iAluSteg = iAluSteg, _
                                             .iSprHalter = iSprHalter, _
                                             .iKreuzVerb = iKreuzVerb}
    End Function

#End Region

#Region "Public Methods - ITransformable"

    ''' <summary>
    ''' Counts exactly the three fields that Serialize writes, and the result is passed to the
    ''' ArchiveStream constructor there.
    ''' </summary>
    Public Function SizeOf() As Integer Implements ITransformable.SizeOf
      Return 0 _
           + Utility.SizeOf(iAluSteg) _
           + Utility.SizeOf(iSprHalter) _
           + Utility.SizeOf(iKreuzVerb)
    End Function

    Public Function Serialize() As Byte() Implements ITransformable.Serialize
      Dim file As New ArchiveStream(SizeOf)
      Dim transformation As Byte() = Nothing
      Try
        file.WriteBytes(Utility.Serialize(iAluSteg))
        file.WriteBytes(Utility.Serialize(iSprHalter))
        file.WriteBytes(Utility.Serialize(iKreuzVerb))
        ' Copied out before the Finally block closes the stream. If a write throws, the method
        ' ends with the exception and returns nothing.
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
