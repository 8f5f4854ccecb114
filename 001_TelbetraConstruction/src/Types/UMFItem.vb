' Holds three fields, a Byte2 value, a six-element Byte2 array and a second Byte2 value, and
' converts them to and from a byte array through ArchiveStream and the Utility helpers. SizeOf,
' Serialize and Deserialize all handle the fields in the same order: iWas, then iId, then iLage.
' That order is the byte layout, so a change must be made in all three together. Clone builds a
' fresh instance through the parameterless constructor and copies each field into it.
Imports System.IO
Imports Telbetra.Framework.IO

Namespace Types
#Region " UMFItem "
  Public NotInheritable Class UMFItem : Implements ISimpleCloneable(Of UMFItem), ITransformable
#Region " Constants "
    Private Const s_Version As Integer = 1
#End Region

#Region " Attributes "
    Private m_iWas As New Byte2
    ''' <summary>
    ''' Upper bound 5 gives six elements. The iId setter only copies into this array and never
    ''' replaces it, so the length stays six.
    ''' </summary>
    Private m_iId(5) As Byte2
    Private m_iLage As New Byte2
#End Region

#Region " Constructors "
    ''' <summary>
    ''' Initialisiert ein neues Objekt vom Typ <see cref="UMFItem"/>.
    ''' </summary>
    Public Sub New()
      ' Prepares the array slots. Clone depends on this step, because it copies into the array of
      ' the object it has just created.
      Utility.Initialize(iId)
    End Sub
    ''' <summary>
    ''' Initialisiert ein neues Objekt vom Typ <see cref="UMFItem"/>.
    ''' </summary>
    ''' <param name="transformation"></param>
    Public Sub New(ByVal transformation() As Byte)
      Deserialize(transformation)
    End Sub
#End Region


#Region "Eigenschaft: iWas"
    Public Property iWas() As Byte2
      Get
        Return m_iWas
      End Get
      Set(ByVal value As Byte2)
        If (value Is Nothing) Then Throw New ArgumentNullException("value")
        m_iWas = value
      End Set
    End Property
#End Region
#Region "Eigenschaft: iId"
    Public Property iId() As Byte2()
      Get
        Return m_iId
      End Get
      Set(ByVal value() As Byte2)
        If (value Is Nothing) Then Throw New ArgumentNullException("value")
        ' A value of any other length is rejected. A matching array is copied element by element,
        ' so the caller keeps a separate array, although the Byte2 elements are copied as
        ' references.
        If (m_iId.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
        System.Array.Copy(value, m_iId, value.Length)
      End Set
    End Property
#End Region
#Region "Eigenschaft: iLage"
    Public Property iLage() As Byte2
      Get
        Return m_iLage
      End Get
      Set(ByVal value As Byte2)
        If (value Is Nothing) Then Throw New ArgumentNullException("value")
        m_iLage = value
      End Set
    End Property
#End Region


#Region " Implementation of ITransformable "
    ''' <summary>
    ''' Returns the constant 1. Neither Serialize nor Deserialize writes or checks this value.
    ''' </summary>
    Public ReadOnly Property Version() As Integer Implements ITransformable.Version
      Get
        Return s_Version
      End Get
    End Property

    Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize

      Dim stream As New ArchiveStream(transformation)
      Try
        ' Reads the fields in layout order without a length or version check, so any buffer is
        ' taken field by field as if it matched.
        Utility.Deserialize(stream, iWas)
        Utility.Deserialize(stream, iId)
        Utility.Deserialize(stream, iLage)
      Finally
        ' Runs even when a read throws, so the stream is closed before the exception propagates.
        stream.Flush()
        stream.Close()
      End Try

    End Sub
#End Region

#Region " Implementation of ISimpleCloneable "
    Public Function Clone() As UMFItem Implements ISimpleCloneable(Of UMFItem).Clone
      Clone = New UMFItem
      Clone.iWas = iWas.Clone()
      Utility.Clone(iId, Clone.iId)
      Clone.iLage = iLage.Clone()
    End Function
#End Region

#Region " Implementation of ITransformable "
    Public Function SizeOf() As Integer Implements ITransformable.SizeOf
      ' The 0 at each end adds nothing. It only lets every field line keep the same form.
      SizeOf = 0 _
             + Utility.SizeOf(iWas) _
             + Utility.SizeOf(iId) _
             + Utility.SizeOf(iLage) _
             + 0
    End Function
#End Region
#Region " Implementation of ITransformable "
    Public Function Serialize() As Byte() Implements ITransformable.Serialize
      ' The stream is sized from SizeOf, so a field written here but missing from SizeOf would no
      ' longer fit the buffer.
      Dim stream As New ArchiveStream(SizeOf())
      Try
        stream.WriteBytes(Utility.Serialize(iWas))
        stream.WriteBytes(Utility.Serialize(iId))
        stream.WriteBytes(Utility.Serialize(iLage))
        Serialize = stream.ToArray
      Finally
        stream.Flush()
        stream.Close()
      End Try
    End Function
#End Region
  End Class
#End Region
End Namespace
