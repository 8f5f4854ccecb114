' Holds two Shorts, iPfNr and iBerNr, and converts them to and from a byte array with
' ArchiveStream. Serialize writes iPfNr then iBerNr, and Deserialize reads them back in that same
' order. The byte-array constructor fills a new instance through Deserialize. SizeOf sums the
' serialized sizes of both fields and gives the stream capacity that Serialize allocates. Clone
' copies both values into a fresh instance.
Option Explicit On
Option Infer On
Option Strict On

Imports Telbetra.Framework.IO
Imports Telbetra.Framework.Util

Namespace Types

   Public NotInheritable Class TnurKastenteilbar
      Implements ISimpleCloneable(Of TnurKastenteilbar), ITransformable

      Private m_iPfNr As Short
      Private m_iBerNr As Short

      Private Const s_Version As Integer = 1

      Public Sub New()
         MyBase.New()
      End Sub

      Public Sub New(transformation As Byte())
         ' Both fields start at zero, then take the values read from the byte array.
         Deserialize(transformation)
      End Sub

      Public Property iPfNr As Short
         Get
            Return m_iPfNr
         End Get

         Set(value As Short)
            m_iPfNr = value
         End Set
      End Property

      Public Property iBerNr As Short
         Get
            Return m_iBerNr
         End Get

         Set(value As Short)
            m_iBerNr = value
         End Set
      End Property

      Public ReadOnly Property Version As Integer Implements ITransformable.Version
         Get
            Return s_Version
         End Get
      End Property

      Public Sub Deserialize(transformation As Byte()) Implements ITransformable.Deserialize
         Dim stream As New ArchiveStream(transformation)
         Try
            ' The read order must mirror Serialize. Reversing it would swap iPfNr and iBerNr on
            ' every load.
            Utility.Deserialize(stream, iPfNr)
            Utility.Deserialize(stream, iBerNr)
         Finally
            ' The stream is flushed and closed in Finally, so it is released even when a read
            ' throws.
            stream.Flush()
            stream.Close()
         End Try
      End Sub

      Public Function Clone() As TnurKastenteilbar Implements ISimpleCloneable(Of TnurKastenteilbar).Clone
         Return New TnurKastenteilbar() With {
            .iPfNr = iPfNr,
            .iBerNr = iBerNr
         }
      End Function

      Public Function SizeOf() As Integer Implements ITransformable.SizeOf
         ' This is the sum of the two Shorts' serialized sizes, and it sizes the stream in
         ' Serialize.
         Return 0 + Utility.SizeOf(iPfNr) + Utility.SizeOf(iBerNr)
      End Function

      Public Function Serialize() As Byte() Implements ITransformable.Serialize
         With New ArchiveStream(SizeOf())
            Dim ret As Byte() = Nothing
            Try
               .WriteBytes(Utility.Serialize(iPfNr))
               .WriteBytes(Utility.Serialize(iBerNr))
               ' The bytes are taken before Finally closes the stream, and ret is returned only
               ' after the Try block completes normally.
               ret = .ToArray()
            Finally
               .Flush()
               .Close()
            End Try
            Return ret
         End With
      End Function
   End Class
End Namespace
