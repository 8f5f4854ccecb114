' A small record holds an Integer lLsmNr, an echtkoord tMinmax and a Short iStckart, and moves
' them between object and byte form. Serialize sizes an ArchiveStream from SizeOf and writes the
' three members in order; Deserialize, which the byte-array constructor also runs, reads them back
' in the same order. Clone copies the two numbers as values and calls Clone on tMinmax. The
' DataContract attributes let a data contract serializer carry the same private fields.
Imports System.Runtime.Serialization
Imports Telbetra.Framework.IO

Namespace Types

   ''' <summary>
   ''' 
   ''' </summary>
   <DataContract(Name:="UNelementverbunddaten", [Namespace]:=GatewayServices.Namespace)> _
   Public NotInheritable Class UNelementverbunddaten
      Implements ISimpleCloneable(Of UNelementverbunddaten)
      Implements ITransformable

#Region "Members"

      ''' <summary>
      ''' <para>Config, LSMNr</para>
      ''' </summary>
      <DataMember()> _
      Private m_lLsmNr As Integer
      ''' <summary>
      ''' <para>Koordinaten MinX, MinY, MaxX, MaxY</para>
      ''' </summary>
      <DataMember()> _
      Private m_tMinmax As New echtkoord
      ''' <summary>
      ''' <para>Config, Objektart</para>
      ''' </summary>
      <DataMember()> _
      Private m_iStckart As Short

#End Region

#Region "Construction"

      Public Sub New()

      End Sub

      Public Sub New(transformation As Byte())

         ' tMinmax already exists from its field initializer when Deserialize runs.
         Deserialize(transformation)
      End Sub

#End Region

#Region "Properties"

      ''' <summary>
      ''' <para>Config, LSMNr</para>
      ''' </summary>
      Public Property lLsmNr() As Integer
         Get
            Return Me.m_lLsmNr
         End Get
         Set(value As Integer)
            Me.m_lLsmNr = value
         End Set
      End Property
      ''' <summary>
      ''' <para>Koordinaten MinX, MinY, MaxX, MaxY</para>
      ''' </summary>
      Public Property tMinmax() As echtkoord
         Get
            Return Me.m_tMinmax
         End Get
         Set(value As echtkoord)
            ' Null is refused because Clone and the byte methods use tMinmax without a null check.
            If (value Is Nothing) Then
               Throw (New ArgumentNullException("value"))
            End If
            ' The echtkoord is stored by reference, so the caller and this record share it.
            Me.m_tMinmax = value
         End Set
      End Property
      ''' <summary>
      ''' <para>Config, Objektart</para>
      ''' </summary>
      Public Property iStckart() As Short
         Get
            Return Me.m_iStckart
         End Get
         Set(value As Short)
            Me.m_iStckart = value
         End Set
      End Property

#End Region

#Region "Version info"

      ''' <summary>
      ''' Current version of this type
      ''' </summary>
      Private Const s_Version As Integer = 1

      Public ReadOnly Property Version() As Integer Implements ITransformable.Version
         Get
            Return s_Version
         End Get
      End Property

#End Region

#Region "Serialization / Deserialization"

      ''' <summary>
      ''' Order lLsmNr, tMinmax, iStckart must match Serialize.
      ''' </summary>
      Public Sub Deserialize(transformation() As Byte) Implements ITransformable.Deserialize
         Dim archiveStream As New ArchiveStream(transformation)
         Try
            Utility.Deserialize(archiveStream, Me.lLsmNr)
            Utility.Deserialize(archiveStream, Me.tMinmax)
            Utility.Deserialize(archiveStream, Me.iStckart)
         Finally
            archiveStream.Flush()
            archiveStream.Close()
         End Try
      End Sub

      Public Function Clone() As UNelementverbunddaten Implements ISimpleCloneable(Of UNelementverbunddaten).Clone
         ' tMinmax goes through its own Clone and the setter's null check.
         Return New UNelementverbunddaten With {
            .lLsmNr = Me.lLsmNr,
            .tMinmax = Me.tMinmax.Clone,
            .iStckart = Me.iStckart
         }
      End Function

      Public Function SizeOf() As Integer Implements ITransformable.SizeOf
         ' Same three members as Serialize; the total sizes its stream.
         Return 0 + Utility.SizeOf(Me.lLsmNr) + Utility.SizeOf(Me.tMinmax) + Utility.SizeOf(Me.iStckart)
      End Function

      Public Function Serialize() As Byte() Implements ITransformable.Serialize
         Dim archiveStream As New ArchiveStream(Me.SizeOf())
         Dim transformation() As Byte = Nothing
         Try
            archiveStream.WriteBytes(Utility.Serialize(Me.lLsmNr))
            archiveStream.WriteBytes(Utility.Serialize(Me.tMinmax))
            archiveStream.WriteBytes(Utility.Serialize(Me.iStckart))

            ' Taken before Finally closes the stream.
            transformation = archiveStream.ToArray()
         Finally
            archiveStream.Flush()
            archiveStream.Close()
         End Try

         Return transformation
      End Function

#End Region

   End Class

End Namespace
