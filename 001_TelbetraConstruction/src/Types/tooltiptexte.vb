' Pairs a fixed-length key with a fixed-size text collection, and serializes them to bytes through
' ArchiveStream as key first, then text. Deserialize reads in the same order. The byte-array
' constructor fills a new instance through Deserialize. SizeOf gives the buffer length that
' Serialize allocates. Clone clones each part before assigning it to the new instance.
Option Explicit On
Option Infer On
Option Strict On

Imports Telbetra.Construction.Text
Imports Telbetra.Framework.IO
Imports Telbetra.Framework.Util
Namespace Types

   Public NotInheritable Class tooltiptexte
      Implements ISimpleCloneable(Of tooltiptexte), ITransformable

      ''' <summary>
      ''' The key is created with the argument 14, and the schl setter builds every later value
      ''' using this instance's Length.
      ''' </summary>
      Private m_schl As New FixedString(14)
      ''' <summary>
      ''' The text collection is created with arguments 21 and 46. The text setter may replace this
      ''' instance with the caller's own.
      ''' </summary>
      Private m_text As New FixedStringCollection(21, 46)

      Private Const s_Version As Integer = 1

      Public Sub New()
         MyBase.New()
      End Sub

      Public Sub New(transformation As Byte())
         Deserialize(transformation)
      End Sub

      ''' <exception cref="System.ArgumentNullException">value</exception>
      Public Property schl As FixedString
         Get
            Return m_schl
         End Get
         Set(value As FixedString)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            ' The key is not stored as given. A new FixedString is built with the current field's
            ' length and the given value.
            m_schl = New FixedString(m_schl.Length, value)
         End Set
      End Property

      ''' <exception cref="System.ArgumentNullException">value</exception>
      Public Property text As FixedStringCollection
         Get
            Return m_text
         End Get
         Set(value As FixedStringCollection)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            ' Unlike schl, the given collection is stored as is, so the caller and this object
            ' hold the same FixedStringCollection instance.
            m_text = value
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
            ' The key is read before the text. This order must match Serialize, or the two parts
            ' would be read from the wrong bytes.
            Utility.Deserialize(stream, schl)
            Utility.Deserialize(stream, text)
         Finally
            stream.Flush()
            stream.Close()
         End Try
      End Sub

      Public Function Clone() As tooltiptexte Implements ISimpleCloneable(Of tooltiptexte).Clone
         ' Both parts are cloned first. The schl setter then wraps the key clone once more, while
         ' text keeps the collection clone it is given.
         Return New tooltiptexte() With {
            .schl = schl.Clone(),
            .text = text.Clone()
         }
      End Function

      Public Function SizeOf() As Integer Implements ITransformable.SizeOf
         Return 0 + Utility.SizeOf(schl) + Utility.SizeOf(text)
      End Function

      Public Function Serialize() As Byte() Implements ITransformable.Serialize
         ' The stream is sized from SizeOf, and its bytes are taken with ToArray before Finally
         ' closes it.
         With New ArchiveStream(SizeOf())
            Dim ret As Byte() = Nothing
            Try
               .WriteBytes(Utility.Serialize(schl))
               .WriteBytes(Utility.Serialize(text))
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
