' Pairs a Char with an echtkoord coordinate, supports cloning, and converts to and from a byte
' array through ArchiveStream and the Utility helpers. The byte layout is the Char followed by the
' coordinate. Serialize writes them in that order, and Deserialize reads them back in the same
' order. SizeOf sums both sizes so the output stream is sized before writing.
Namespace Types
Public NotInheritable Class aussenmass
   Implements ISimpleCloneable(Of aussenmass), ITransformable


   Public Property kurs() As Char

   ''' <summary>
   ''' Never Nothing: it starts as a new instance and the setter rejects Nothing.
   ''' </summary>
   Private m_koord As New echtkoord
   Public Property koord() As echtkoord
      Get
         Return m_koord
      End Get
      Set(ByVal value As echtkoord)
         If value Is Nothing Then Throw New ArgumentNullException("value")
         m_koord = value
      End Set
   End Property


   Public Sub New()
   End Sub


   Public Sub New(ByVal transformation() As Byte)
      ' Fills the new instance from bytes laid out as Serialize writes them.
      Me.Deserialize(transformation)
   End Sub


   Public Function Clone() As aussenmass Implements ISimpleCloneable(Of aussenmass).Clone
      Dim tResult As New aussenmass

      tResult.kurs = kurs
      tResult.koord = koord.Clone()

      Return tResult
   End Function ' Clone()


#Region "ITransformable"

   Private Const s_Version As Integer = 1

   Public ReadOnly Property Version() As Integer Implements ITransformable.Version
      Get
         Return s_Version
      End Get
   End Property

   Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize

      Dim pStream As New Telbetra.Framework.IO.ArchiveStream(transformation)

      Try
         Utility.Deserialize(pStream, Me.kurs)

         Utility.Deserialize(pStream, Me.koord)
      Finally
         ' Runs even when a read fails, so the stream is always closed.
         pStream.Flush()
         pStream.Close()
      End Try
   End Sub


   Public Function SizeOf() As Integer Implements ITransformable.SizeOf
      Return Utility.SizeOf(Me.kurs) _
             + Utility.SizeOf(Me.koord)
   End Function


   Public Function Serialize() As Byte() Implements ITransformable.Serialize

      Dim pStream As New Telbetra.Framework.IO.ArchiveStream(Me.SizeOf)

      Dim tResult() As Byte = Nothing

      Try
         pStream.WriteBytes(Utility.Serialize(Me.kurs))

         pStream.WriteBytes(Utility.Serialize(Me.koord))

         tResult = pStream.ToArray()
      Finally
         pStream.Flush()
         pStream.Close()
      End Try

      Return tResult
   End Function

#End Region  ' ITransformable

End Class
End Namespace
