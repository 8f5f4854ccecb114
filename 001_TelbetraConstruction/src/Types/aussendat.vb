' Holds a Char kind, an Int16 pointer, a flag and an echtkoord coordinate, with cloning and
' conversion to and from a byte array through ArchiveStream. Serialize writes typ, ptr, bAeIr and
' koord in that order, and Deserialize reads them back in the same order. SizeOf adds up the sizes
' of the same four values so the write stream is created at the needed size. The byte-array
' constructor builds an instance by deserializing.
Imports Telbetra.Framework.IO

Namespace Types
Public NotInheritable Class aussendat
   Implements ISimpleCloneable(Of aussendat), ITransformable


   ''' <summary>
   '''    Auge oder Ecke
   ''' </summary>
   Public Property typ As Char

   ''' <summary>
   '''    Zeiger auf Auge oder Ecke
   ''' </summary>
   Public Property ptr As Int16

   ''' <summary>
   '''    True, falls Auge/Ecke achsenbezogene Seite
   ''' </summary>
   Public Property bAeIr As Boolean

   ''' <summary>
   ''' Starts as a new echtkoord, and the setter rejects Nothing, so Clone, SizeOf and Serialize can
   ''' dereference it without checks.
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
      Me.Deserialize(transformation)
   End Sub


   Public Function Clone() As aussendat Implements ISimpleCloneable(Of aussendat).Clone
      Dim tResult As New aussendat

      tResult.typ = typ
      tResult.ptr = ptr
      tResult.bAeIr = bAeIr
      ' Gives the copy its own coordinate object instead of sharing the original's.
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

      Dim pStream As New ArchiveStream(transformation)

      Try
         Utility.Deserialize(pStream, Me.typ)
         Utility.Deserialize(pStream, Me.ptr)
         Utility.Deserialize(pStream, Me.bAeIr)
         ' The coordinate comes last, after the three scalar fields, matching the order Serialize
         ' writes them.
         Utility.Deserialize(pStream, Me.koord)
      Finally
         pStream.Flush()
         pStream.Close()
      End Try
   End Sub


   Public Function SizeOf() As Integer Implements ITransformable.SizeOf
      ' Must cover the same four fields Serialize writes, since the result sizes the output
      ' stream.
      Return Utility.SizeOf(Me.typ) _
             + Utility.SizeOf(Me.ptr) _
             + Utility.SizeOf(Me.bAeIr) _
             + Utility.SizeOf(Me.koord)
   End Function


   Public Function Serialize() As Byte() Implements ITransformable.Serialize

      Dim pStream As New ArchiveStream(Me.SizeOf)

      Dim tResult() As Byte = Nothing

      Try
         pStream.WriteBytes(Utility.Serialize(Me.typ))
         pStream.WriteBytes(Utility.Serialize(Me.ptr))
         pStream.WriteBytes(Utility.Serialize(Me.bAeIr))
         pStream.WriteBytes(Utility.Serialize(Me.koord))

         ' Taken before the Finally block closes the stream.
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
