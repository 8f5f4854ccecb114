' Holds one record made of a number, two three-element Int16 arrays, seven fixed-length text
' fields and a text collection, and converts it to and from a byte array through the
' ITransformable members. SizeOf, Serialize and Deserialize all walk the same ten fields in the
' same order. Serialize sizes its ArchiveStream from the SizeOf total and then writes the fields,
' and Deserialize reads them back in that order, so the three methods must change together. Clone
' builds a fresh instance and copies every field into it, so the copy shares no arrays with the
' source.
Imports Telbetra.Framework.IO
Imports Telbetra.Construction.Text

Namespace Types
Public NotInheritable Class lsgFarbeSprosse
  Implements ISimpleCloneable(Of lsgFarbeSprosse)
  Implements ITransformable
#Region "Member"

#Region "Properties"
  Private m_iFarbNr As Int16

  ''' <summary>
  ''' New Int16(2) allocates indices 0 to 2, so each RGB array has exactly three elements, and the
  ''' setters below keep that length fixed.
  ''' </summary>
  Private m_iRGBinnen As Int16() = New Int16(2) {}

  Private m_iRGBaussen As Int16() = New Int16(2) {}

  ''' <summary>
  ''' Each FixedString setter below rebuilds its value with the current field's Length, so the
  ''' length this initializer gives the field carries into every later assignment.
  ''' </summary>
  Private m_sKbez As New FixedString(20)

  Private m_sLbez As New FixedString(35)

  Private m_sRAL As New FixedString(15)

  Private m_sFarbKey As New FixedString(20)

  Private m_sFarbBez As New FixedString(100)

  Private m_sFarbText As New FixedString(110)

  ''' <summary>
  ''' Unlike the FixedString fields, the setter stores the caller's collection by reference, so
  ''' later changes the caller makes to it show up in this record.
  ''' </summary>
  Private m_sRalTon As New FixedStringCollection(1, 20)
#End Region

  ''' <summary>
  ''' Exposed only through the Version property, because Serialize does not write it into the byte
  ''' array.
  ''' </summary>
  Private Const s_Version As Integer = 1

#End Region

#Region "Methods"

#Region "Initialization"
  Public Sub New()
    InitializeArrays()
  End Sub

  ''' <summary>
  ''' Skips InitializeArrays, but the field initializers have already allocated the three-element
  ''' arrays and the FixedString fields that Deserialize passes to Utility.
  ''' </summary>
  Public Sub New(ByVal transformation As Byte())
    Me.Deserialize(transformation)
  End Sub

  Private Sub InitializeArrays()
    ' Each array is passed with a zero of its element type, and 0S is the Int16 literal for that
    ' zero.
    Utility.Initialize(iRGBinnen, 0S)
    Utility.Initialize(iRGBaussen, 0S)
  End Sub
#End Region

#Region "Properties"
  Public Property iFarbNr() As Int16
    Get
      Return m_iFarbNr
    End Get
    Set(ByVal value As Int16)
      m_iFarbNr = value
    End Set
  End Property

  ''' <summary>
  ''' The getter returns the internal array itself, so a caller that changes its elements changes
  ''' this record.
  ''' </summary>
  Public Property iRGBinnen() As Int16()
    Get
      Return m_iRGBinnen
    End Get
    Set(ByVal value As Int16())
      If value Is Nothing Then
        Throw New ArgumentNullException("value")
      End If
      ' Only a three-element array is accepted; a four-element array, for example, throws
      ' ArgumentOutOfRangeException. Elements are copied into the existing array, so references
      ' taken earlier from the getter stay current.
      If m_iRGBinnen.Length <> value.Length Then
        Throw New ArgumentOutOfRangeException("value")
      End If
      Array.Copy(value, m_iRGBinnen, value.Length)
    End Set
  End Property

  Public Property iRGBaussen() As Int16()
    Get
      Return m_iRGBaussen
    End Get
    Set(ByVal value As Int16())
      If value Is Nothing Then
        Throw New ArgumentNullException("value")
      End If
      If m_iRGBaussen.Length <> value.Length Then
        Throw New ArgumentOutOfRangeException("value")
      End If
      Array.Copy(value, m_iRGBaussen, value.Length)
    End Set
  End Property

  Public Property sKbez() As FixedString
    Get
      Return m_sKbez
    End Get
    Set(ByVal value As FixedString)
      If value Is Nothing Then
        Throw New ArgumentNullException("value")
      End If
      ' The caller's instance is not kept as the field; a new FixedString is built with this
      ' field's existing Length instead.
      m_sKbez = New FixedString(m_sKbez.Length, value)
    End Set
  End Property

  Public Property sLbez() As FixedString
    Get
      Return m_sLbez
    End Get
    Set(ByVal value As FixedString)
      If value Is Nothing Then
        Throw New ArgumentNullException("value")
      End If
      m_sLbez = New FixedString(m_sLbez.Length, value)
    End Set
  End Property

  Public Property sRAL() As FixedString
    Get
      Return m_sRAL
    End Get
    Set(ByVal value As FixedString)
      If value Is Nothing Then
        Throw New ArgumentNullException("value")
      End If
      m_sRAL = New FixedString(m_sRAL.Length, value)
    End Set
  End Property

  Public Property sFarbKey() As FixedString
    Get
      Return m_sFarbKey
    End Get
    Set(ByVal value As FixedString)
      If value Is Nothing Then
        Throw New ArgumentNullException("value")
      End If
      m_sFarbKey = New FixedString(m_sFarbKey.Length, value)
    End Set
  End Property

  Public Property sFarbBez() As FixedString
    Get
      Return m_sFarbBez
    End Get
    Set(ByVal value As FixedString)
      If value Is Nothing Then
        Throw New ArgumentNullException("value")
      End If
      m_sFarbBez = New FixedString(m_sFarbBez.Length, value)
    End Set
  End Property

  Public Property sFarbText() As FixedString
    Get
      Return m_sFarbText
    End Get
    Set(ByVal value As FixedString)
      If value Is Nothing Then
        Throw New ArgumentNullException("value")
      End If
      m_sFarbText = New FixedString(m_sFarbText.Length, value)
    End Set
  End Property

  Public Property sRalTon() As FixedStringCollection
    Get
      Return m_sRalTon
    End Get
    Set(ByVal value As FixedStringCollection)
      If value Is Nothing Then
        Throw New ArgumentNullException("value")
      End If
      m_sRalTon = value
    End Set
  End Property
#End Region

#Region "ITransformable"
  Public ReadOnly Property Version() As Integer Implements ITransformable.Version
    Get
      Return s_Version
    End Get
  End Property

  Public Sub Deserialize(ByVal transformation As Byte()) Implements ITransformable.Deserialize
    ' A field inserted or moved here without the same change in Serialize and SizeOf shifts every
    ' later read.
    Dim stream As New ArchiveStream(transformation)
    Try
      Utility.Deserialize(stream, iFarbNr)
      Utility.Deserialize(stream, iRGBinnen)
      Utility.Deserialize(stream, iRGBaussen)
      Utility.Deserialize(stream, sKbez)
      Utility.Deserialize(stream, sLbez)
      Utility.Deserialize(stream, sRAL)
      Utility.Deserialize(stream, sFarbKey)
      Utility.Deserialize(stream, sFarbBez)
      Utility.Deserialize(stream, sFarbText)
      Utility.Deserialize(stream, sRalTon)
    Finally
      ' Runs even when a read throws, so the stream is closed before the exception propagates.
      stream.Flush()
      stream.Close()
    End Try
  End Sub

  Public Function Clone() As lsgFarbeSprosse Implements ISimpleCloneable(Of lsgFarbeSprosse).Clone
    ' The parameterless constructor gives the copy its own arrays, and Array.Copy then fills them
    ' element by element instead of sharing the source arrays.
    Dim LnewObj As New lsgFarbeSprosse()

    LnewObj.iFarbNr = iFarbNr
    Array.Copy(iRGBinnen, LnewObj.iRGBinnen, iRGBinnen.Length)
    Array.Copy(iRGBaussen, LnewObj.iRGBaussen, iRGBaussen.Length)
    ' The clone then passes through the setter, which wraps it again using the target field's
    ' Length.
    LnewObj.sKbez = sKbez.Clone()
    LnewObj.sLbez = sLbez.Clone()
    LnewObj.sRAL = sRAL.Clone()
    LnewObj.sFarbKey = sFarbKey.Clone()
    LnewObj.sFarbBez = sFarbBez.Clone()
    LnewObj.sFarbText = sFarbText.Clone()
    LnewObj.sRalTon = sRalTon.Clone()

    Return LnewObj
  End Function

  ''' <summary>
  ''' Serialize allocates its stream with this total, so this sum must cover the same fields as
  ''' Serialize.
  ''' </summary>
  Public Function SizeOf() As Integer Implements ITransformable.SizeOf
    Dim liSize As Integer = 0
    liSize += Utility.SizeOf(iFarbNr)
    liSize += Utility.SizeOf(iRGBinnen)
    liSize += Utility.SizeOf(iRGBaussen)
    liSize += Utility.SizeOf(sKbez)
    liSize += Utility.SizeOf(sLbez)
    liSize += Utility.SizeOf(sRAL)
    liSize += Utility.SizeOf(sFarbKey)
    liSize += Utility.SizeOf(sFarbBez)
    liSize += Utility.SizeOf(sFarbText)
    liSize += Utility.SizeOf(sRalTon)
    Return liSize
  End Function

  Public Function Serialize() As Byte() Implements ITransformable.Serialize
    Dim stream As New ArchiveStream(SizeOf())
    Dim result() As Byte = Nothing
    Try
      stream.WriteBytes(Utility.Serialize(iFarbNr))
      stream.WriteBytes(Utility.Serialize(iRGBinnen))
      stream.WriteBytes(Utility.Serialize(iRGBaussen))
      stream.WriteBytes(Utility.Serialize(sKbez))
      stream.WriteBytes(Utility.Serialize(sLbez))
      stream.WriteBytes(Utility.Serialize(sRAL))
      stream.WriteBytes(Utility.Serialize(sFarbKey))
      stream.WriteBytes(Utility.Serialize(sFarbBez))
      stream.WriteBytes(Utility.Serialize(sFarbText))
      stream.WriteBytes(Utility.Serialize(sRalTon))
      ' Reached only when every write succeeded; if one throws, Finally closes the stream and the
      ' exception leaves the method.
      result = stream.ToArray()
    Finally
      stream.Flush()
      stream.Close()
    End Try
    Return result
  End Function
#End Region

#End Region

End Class
End Namespace
