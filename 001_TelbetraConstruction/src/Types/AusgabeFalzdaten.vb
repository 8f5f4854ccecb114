' Holds three Single values and converts them to and from a byte array through ArchiveStream and
' the Utility helpers. Serialize writes eAnfKoord, eEndKoord and eFalz in that fixed order, and
' Deserialize reads them back in the same order. SizeOf sums the sizes of the same three values so
' Serialize can create its stream at the needed size. Any change to the field list must therefore
' be made in all three methods. The byte-array constructor builds an instance by calling
' Deserialize.
Imports Telbetra.Framework.IO

Namespace Types
Public NotInheritable Class AusgabeFalzdaten
   Implements ISimpleCloneable(Of AusgabeFalzdaten), ITransformable

   Public Sub New()
   End Sub

   Public Sub New(ByVal transformation() As Byte)
      Me.Deserialize(transformation)
   End Sub


   Private m_eAnfKoord As Single
   Public Property eAnfKoord() As Single
      Get
         Return Me.m_eAnfKoord
      End Get
      Set(ByVal value As Single)
         Me.m_eAnfKoord = value
      End Set
   End Property

   Private m_eEndKoord As Single
   Public Property eEndKoord() As Single
      Get
         Return Me.m_eEndKoord
      End Get
      Set(ByVal value As Single)
         Me.m_eEndKoord = value
      End Set
   End Property

   Private m_eFalz As Single
   Public Property eFalz() As Single
      Get
         Return Me.m_eFalz
      End Get
      Set(ByVal value As Single)
         Me.m_eFalz = value
      End Set
   End Property


   Public Function Clone() As AusgabeFalzdaten Implements ISimpleCloneable(Of AusgabeFalzdaten).Clone
      Dim tResult As New AusgabeFalzdaten

      tResult.eAnfKoord = eAnfKoord
      tResult.eEndKoord = eEndKoord
      tResult.eFalz = eFalz

      Return tResult
   End Function ' Clone()


#Region "ITransformable"

   ''' <summary>
   ''' Reported only through the Version property; neither Serialize nor Deserialize writes or reads
   ''' it.
   ''' </summary>
   Private Const s_Version As Integer = 1

   Public ReadOnly Property Version As Integer Implements ITransformable.Version
      Get
         Return s_Version
      End Get
   End Property

   Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize

      Dim pStream As New ArchiveStream(transformation)

      Try
         ' Read order must match the write order in Serialize, or the values land in the wrong
         ' properties.
         Utility.Deserialize(pStream, Me.eAnfKoord)
         Utility.Deserialize(pStream, Me.eEndKoord)
         Utility.Deserialize(pStream, Me.eFalz)
      Finally
         ' In Finally so the stream is closed even when a read throws.
         pStream.Flush()
         pStream.Close()
      End Try
   End Sub


   Public Function SizeOf() As Integer Implements ITransformable.SizeOf
      Dim tResult As Integer = 0

      tResult += Utility.SizeOf(Me.eAnfKoord)
      tResult += Utility.SizeOf(Me.eEndKoord)
      tResult += Utility.SizeOf(Me.eFalz)

      Return tResult
   End Function


   Public Function Serialize() As Byte() Implements ITransformable.Serialize
      ' Capacity comes from SizeOf, which covers exactly the three values written below.
      Dim pStream As New ArchiveStream(Me.SizeOf)

      Dim tResult() As Byte = Nothing

      Try
         pStream.WriteBytes(Utility.Serialize(Me.eAnfKoord))
         pStream.WriteBytes(Utility.Serialize(Me.eEndKoord))
         pStream.WriteBytes(Utility.Serialize(Me.eFalz))

         ' Taken inside Try, before the Finally block closes the stream.
         tResult = pStream.ToArray()
      Finally
         pStream.Flush()
         pStream.Close()
      End Try

      Return tResult
   End Function

#End Region  ' ITransformable

End Class ' AusgabeFalzdaten
End Namespace
