' Holds a two-Short reference, a block number and an index, and converts it to and from a byte
' array through ArchiveStream. Deserialize reads iBlockNr and then iIdxVtab, and Serialize writes
' them in the same order, so that order is the record's byte layout. SizeOf gives the buffer
' length that Serialize allocates. The byte-array constructor fills a new instance directly
' through Deserialize.
Option Explicit On
Option Infer On
Option Strict On

Imports Telbetra.Framework.Util
Imports Telbetra.Framework.IO

Namespace Types

   ''' <summary>
   ''' PR4 Passive Preisreferenz
   ''' </summary>
   Public NotInheritable Class TPassivePR
      Implements ISimpleCloneable(Of TPassivePR), ITransformable

      Private m_iBlockNr As Short
      Private m_iIdxVtab As Short

      ''' <summary>
      ''' The version is reported by the Version property only. Serialize does not write it into the
      ''' byte array.
      ''' </summary>
      Private Const s_Version As Integer = 1

      Public Sub New()
         MyBase.New()
      End Sub

      Public Sub New(transformation As Byte())
         ' The fields start at zero and are then overwritten in the order Deserialize reads them.
         Deserialize(transformation)
      End Sub

      Public Property iBlockNr As Short
         Get
            Return m_iBlockNr
         End Get
         Set(value As Short)
            m_iBlockNr = value
         End Set
      End Property

      Public Property iIdxVtab As Short
         Get
            Return m_iIdxVtab
         End Get
         Set(value As Short)
            m_iIdxVtab = value
         End Set
      End Property

      Public ReadOnly Property Version As Integer Implements ITransformable.Version
         Get
            Return s_Version
         End Get
      End Property

      Public Sub Deserialize(transformation As Byte()) Implements ITransformable.Deserialize
         Dim stream As New ArchiveStream(transformation)
         ' Reading order must match the write order in Serialize. Swapping these two calls would
         ' exchange iBlockNr and iIdxVtab on every round trip.
         Try
            Utility.Deserialize(stream, iBlockNr)
            Utility.Deserialize(stream, iIdxVtab)
         Finally
            stream.Flush()
            stream.Close()
         End Try
      End Sub

      Public Function Clone() As TPassivePR Implements ISimpleCloneable(Of TPassivePR).Clone
         Return New TPassivePR() With {
            .iBlockNr = iBlockNr, .iIdxVtab = iIdxVtab
         }
      End Function

      Public Function SizeOf() As Integer Implements ITransformable.SizeOf
         ' The total is the sum of the two Shorts' serialized sizes, and it sizes the
         ' ArchiveStream in Serialize.
         Return 0 + Utility.SizeOf(iBlockNr) + Utility.SizeOf(iIdxVtab)
      End Function

      Public Function Serialize() As Byte() Implements ITransformable.Serialize
         ' The stream is created with the exact size from SizeOf, and the With block is the only
         ' reference to it.
         With New ArchiveStream(SizeOf())
            Dim ret As Byte() = Nothing
            Try
               .WriteBytes(Utility.Serialize(iBlockNr))
               .WriteBytes(Utility.Serialize(iIdxVtab))
               ' ToArray runs inside Try, before Finally closes the stream. If a write throws, the
               ' exception propagates and Return is never reached.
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
