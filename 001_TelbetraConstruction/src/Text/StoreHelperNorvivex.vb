Imports System.IO
Imports System.Runtime.Serialization
Imports System.Text

Namespace Text
  ''' <summary>
  ''' Helper methods to serialize/deserialize text or objects to xml.
  ''' </summary>
  Public Class StoreHelperNorvivex

#Region "Shared Methods"

    ''' <summary>
    ''' Serializes the specified object.
    ''' </summary>
    ''' <typeparam name="T">Type of <paramref name="data"/>.</typeparam>
    ''' <param name="data">Object to serialize.</param>
    ''' <returns>Serialized object as string.</returns>
    Public Shared Function Serialize(Of T)(data As T) As String
      Dim xmlString As String
      Using stream As New MemoryStream()
        Dim dataContractSerializer As New DataContractSerializer(GetType(T))
        dataContractSerializer.WriteObject(stream, data)
        ' Rewinds the stream after writing; without this, ReadToEnd starts at the end and returns
        ' an empty string.
        stream.Seek(0L, SeekOrigin.Begin)
        xmlString = New StreamReader(stream).ReadToEnd
      End Using

      Return xmlString
    End Function
    ''' <summary>
    ''' Deserializes the specified xml back into an object.
    ''' </summary>
    ''' <typeparam name="T">Type of <paramref name="xml"/>.</typeparam>
    ''' <param name="xml">Object to deserialize.</param>
    ''' <returns>Deserialized object.</returns>
    Public Shared Function Deserialize(Of T)(xml As String) As T
      Dim data As T
      ' Encodes as UTF-8 to match the serializer's default output. A Nothing xml throws before
      ' anything is read.
      Using stream = New MemoryStream(Encoding.UTF8.GetBytes(xml))
        Dim dataContractSerializer As New DataContractSerializer(GetType(T))
        data = CType(dataContractSerializer.ReadObject(stream), T)
      End Using

      Return data
    End Function

#End Region

  End Class
End Namespace
