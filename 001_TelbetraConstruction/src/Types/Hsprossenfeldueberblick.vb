' Holds a single record of a character, a short and a five-character FixedString, and converts it
' to and from a byte array. Serialize sizes an ArchiveStream with SizeOf, writes kz, fptr and uf
' in that order, and returns the bytes. Deserialize, also run by the byte-array constructor, reads
' them back in the same order, so all three methods must stay in step when a field is added or
' reordered. Version exposes a fixed format number of 1, and Clone copies the record.
Imports Telbetra.Construction.Text

Namespace Types
   ''' <summary>
   ''' Basic Object Hsprossenfeldueberblick ( 127 )
   ''' </summary>
   Public NotInheritable Class Hsprossenfeldueberblick
      Implements ISimpleCloneable(Of Hsprossenfeldueberblick), ITransformable

      Private m_kz As Char
      Private m_fptr As Short
      ''' <summary>
      ''' Created with length 5. The uf setter keeps this length, because it builds a new
      ''' FixedString of m_uf.Length from the assigned value.
      ''' </summary>
      Private m_uf As New FixedString(5)

      ''' <summary>
      ''' Returned by Version. It belongs with the byte layout written by Serialize, so a change to
      ''' that layout would go together with a change here.
      ''' </summary>
      Private Const s_Version As Integer = 1

      Public Sub New()
         MyBase.New()
      End Sub

      ''' <summary>
      ''' Builds a record straight from serialized bytes. The bytes must have been written in the
      ''' kz, fptr, uf order that Deserialize expects.
      ''' </summary>
      Public Sub New(ByVal transformation As Byte())
         MyBase.New()

         Deserialize(transformation)
      End Sub

      Public Property kz() As Char
         Get
            Return m_kz
         End Get
         Set(ByVal value As Char)
            m_kz = value
         End Set
      End Property

      Public Property fptr() As Short
         Get
            Return m_fptr
         End Get
         Set(ByVal value As Short)
            m_fptr = value
         End Set
      End Property

      Public Property uf() As FixedString
         Get
            Return m_uf
         End Get
         Set(ByVal value As FixedString)
            If value Is Nothing Then
               Throw New ArgumentNullException("value")
            End If

            ' The caller's FixedString is not stored; a new one of the existing length is built
            ' from it. This keeps the field's length fixed at 5 whatever length the caller passes.
            m_uf = New FixedString(m_uf.Length, value)
         End Set
      End Property

      Public ReadOnly Property Version() As Integer Implements ITransformable.Version
         Get
            Return s_Version
         End Get
      End Property

      ''' <summary>
      ''' Reads in the same order that Serialize writes and SizeOf counts. Reordering any one of the
      ''' three methods alone would misread the stream.
      ''' </summary>
      Public Sub Deserialize(ByVal transformation As Byte()) Implements ITransformable.Deserialize
         Dim archive As New Framework.IO.ArchiveStream(transformation)

         Try
            Utility.Deserialize(archive, kz)
            Utility.Deserialize(archive, fptr)
            Utility.Deserialize(archive, uf)
         Finally
            ' Sits in Finally, so the archive is flushed and closed even when a read throws.
            archive.Flush()
            archive.Close()
         End Try
      End Sub

      Public Function Clone() As Hsprossenfeldueberblick Implements ISimpleCloneable(Of Hsprossenfeldueberblick).Clone
         Dim _Hsprossenfeldueberblick As New Hsprossenfeldueberblick

         _Hsprossenfeldueberblick.kz = kz
         _Hsprossenfeldueberblick.fptr = fptr
         _Hsprossenfeldueberblick.uf = uf.Clone()

         Return _Hsprossenfeldueberblick
      End Function

      ''' <summary>
      ''' The total is the sum of the three members' sizes as reported by Utility.SizeOf. Serialize
      ''' uses it to size its stream, so it must list the same members Serialize writes.
      ''' </summary>
      Public Function SizeOf() As Integer Implements ITransformable.SizeOf
         Dim nSize As Integer = 0

         nSize += Utility.SizeOf(kz)
         nSize += Utility.SizeOf(fptr)
         nSize += Utility.SizeOf(uf)

         Return nSize
      End Function

      Public Function Serialize() As Byte() Implements ITransformable.Serialize
         ' The stream is created with the capacity from SizeOf. The bytes are taken with ToArray
         ' before the Finally block closes the stream.
         Dim archive As New Framework.IO.ArchiveStream(SizeOf)
         Dim data As Byte() = Nothing

         Try
            archive.WriteBytes(Utility.Serialize(kz))
            archive.WriteBytes(Utility.Serialize(fptr))
            archive.WriteBytes(Utility.Serialize(uf))

            data = archive.ToArray
         Finally
            archive.Flush()
            archive.Close()
         End Try

         Return data
      End Function

   End Class
End Namespace
