' Holds one record made of a Single value, nine Int16 values, a three-element Single array and
' three fixed-length text fields, and converts it to and from bytes through ITransformable.
' SizeOf, Serialize and Deserialize each walk these fourteen fields in one fixed order. Serialize
' allocates its ArchiveStream at the SizeOf total and writes the fields, and Deserialize reads
' them back in that order, so a field added or moved in one method must be added or moved in all
' three. Clone starts from a fresh parameterless instance and copies each field, so the copy gets
' its own array.
Imports Telbetra.Framework.IO
Imports Telbetra.Construction.Text

Namespace Types
Public NotInheritable Class lsgPrfWiener
  Implements ISimpleCloneable(Of lsgPrfWiener)
  Implements ITransformable

#Region "Member"

#Region "Properties"
  Private m_eLfm As Single

  Private m_iWiener As Int16

  Private m_iAnschlG As Int16

  Private m_iAnschlS As Int16

  Private m_iAnschlR As Int16

  Private m_iAnzK90 As Int16

  Private m_iAnzK As Int16

  Private m_iAnzT90 As Int16

  Private m_iAnzT As Int16

  Private m_iLageSZR As Int16

  ''' <summary>
  ''' New Single(2) gives indices 0 to 2, which is three elements; the eSzrDicke setter rejects any
  ''' other length.
  ''' </summary>
  Private m_eSzrDicke As Single() = New Single(2) {}

  ''' <summary>
  ''' Each setter below builds a new FixedString with this field's current Length, so the length set
  ''' here stays with the field after any assignment.
  ''' </summary>
  Private m_sKey As New FixedString(20)

  Private m_sFarbKey As New FixedString(20)

  Private m_sFarbPrGrp As New FixedString(20)
#End Region

  ''' <summary>
  ''' Returned by the Version property only; none of the byte arrays produced by Serialize contain
  ''' it.
  ''' </summary>
  Private Const s_Version As Integer = 1

#End Region

#Region "Methods"

#Region "Initialization"
  Public Sub New()
    InitializeArrays()
  End Sub

  ''' <summary>
  ''' InitializeArrays is not called here, but the field initializers have already created the array
  ''' and the FixedString fields that Deserialize hands to Utility.
  ''' </summary>
  Public Sub New(ByVal transformation As Byte())
    Me.Deserialize(transformation)
  End Sub

  Private Sub InitializeArrays()
    ' 0F is the Single literal for zero, matching the array's element type.
    Utility.Initialize(eSzrDicke, 0F)
  End Sub
#End Region

#Region "Properties"
  Public Property eLfm() As Single
    Get
      Return m_eLfm
    End Get
    Set(ByVal value As Single)
      m_eLfm = value
    End Set
  End Property

  Public Property iWiener() As Int16
    Get
      Return m_iWiener
    End Get
    Set(ByVal value As Int16)
      m_iWiener = value
    End Set
  End Property

  Public Property iAnschlG() As Int16
    Get
      Return m_iAnschlG
    End Get
    Set(ByVal value As Int16)
      m_iAnschlG = value
    End Set
  End Property

  Public Property iAnschlS() As Int16
    Get
      Return m_iAnschlS
    End Get
    Set(ByVal value As Int16)
      m_iAnschlS = value
    End Set
  End Property

  Public Property iAnschlR() As Int16
    Get
      Return m_iAnschlR
    End Get
    Set(ByVal value As Int16)
      m_iAnschlR = value
    End Set
  End Property

  Public Property iAnzK90() As Int16
    Get
      Return m_iAnzK90
    End Get
    Set(ByVal value As Int16)
      m_iAnzK90 = value
    End Set
  End Property

  Public Property iAnzK() As Int16
    Get
      Return m_iAnzK
    End Get
    Set(ByVal value As Int16)
      m_iAnzK = value
    End Set
  End Property

  Public Property iAnzT90() As Int16
    Get
      Return m_iAnzT90
    End Get
    Set(ByVal value As Int16)
      m_iAnzT90 = value
    End Set
  End Property

  Public Property iAnzT() As Int16
    Get
      Return m_iAnzT
    End Get
    Set(ByVal value As Int16)
      m_iAnzT = value
    End Set
  End Property

  Public Property iLageSZR() As Int16
    Get
      Return m_iLageSZR
    End Get
    Set(ByVal value As Int16)
      m_iLageSZR = value
    End Set
  End Property

  Public Property eSzrDicke() As Single()
    Get
      ' The getter returns the internal array, not a copy, so writing to its elements changes this
      ' record directly.
      Return m_eSzrDicke
    End Get
    Set(ByVal value As Single())
      If value Is Nothing Then
        Throw New ArgumentNullException("value")
      End If
      ' A Single array of any length other than three is refused; a two-element array, for
      ' example, throws ArgumentOutOfRangeException.
      If m_eSzrDicke.Length <> value.Length Then
        Throw New ArgumentOutOfRangeException("value")
      End If
      ' Elements are copied into the existing array instead of replacing it, so any reference
      ' taken earlier from the getter still points at the live values.
      Array.Copy(value, m_eSzrDicke, value.Length)
    End Set
  End Property

  Public Property sKey() As FixedString
    Get
      Return m_sKey
    End Get
    Set(ByVal value As FixedString)
      If value Is Nothing Then
        Throw New ArgumentNullException("value")
      End If
      ' The value passed in is not stored as the field; a new FixedString is built from it using
      ' this field's existing Length.
      m_sKey = New FixedString(m_sKey.Length, value)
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

  Public Property sFarbPrGrp() As FixedString
    Get
      Return m_sFarbPrGrp
    End Get
    Set(ByVal value As FixedString)
      If value Is Nothing Then
        Throw New ArgumentNullException("value")
      End If
      m_sFarbPrGrp = New FixedString(m_sFarbPrGrp.Length, value)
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
    ' Every read depends on the byte position left by the read before it, so this order must match
    ' Serialize exactly, starting with the Single and then the nine Int16 values.
    Dim stream As New ArchiveStream(transformation)
    Try
      Utility.Deserialize(stream, eLfm)
      Utility.Deserialize(stream, iWiener)
      Utility.Deserialize(stream, iAnschlG)
      Utility.Deserialize(stream, iAnschlS)
      Utility.Deserialize(stream, iAnschlR)
      Utility.Deserialize(stream, iAnzK90)
      Utility.Deserialize(stream, iAnzK)
      Utility.Deserialize(stream, iAnzT90)
      Utility.Deserialize(stream, iAnzT)
      Utility.Deserialize(stream, iLageSZR)
      ' Unlike the other reads, this one passes the backing field rather than the property.
      Utility.Deserialize(stream, m_eSzrDicke)
      Utility.Deserialize(stream, sKey)
      Utility.Deserialize(stream, sFarbKey)
      Utility.Deserialize(stream, sFarbPrGrp)
    Finally
      ' Runs whether or not a read throws, so the stream is closed before any exception
      ' propagates.
      stream.Flush()
      stream.Close()
    End Try
  End Sub

  Public Function Clone() As lsgPrfWiener Implements ISimpleCloneable(Of lsgPrfWiener).Clone
    ' The fresh instance already owns a three-element array, so the Array.Copy below fills that
    ' array rather than sharing this record's array.
    Dim LnewObj As New lsgPrfWiener()

    LnewObj.eLfm = eLfm
    LnewObj.iWiener = iWiener
    LnewObj.iAnschlG = iAnschlG
    LnewObj.iAnschlS = iAnschlS
    LnewObj.iAnschlR = iAnschlR
    LnewObj.iAnzK90 = iAnzK90
    LnewObj.iAnzK = iAnzK
    LnewObj.iAnzT90 = iAnzT90
    LnewObj.iAnzT = iAnzT
    LnewObj.iLageSZR = iLageSZR
    Array.Copy(eSzrDicke, LnewObj.eSzrDicke, eSzrDicke.Length)
    ' The clone returned here passes through the setter, which wraps it again using the target
    ' field's Length.
    LnewObj.sKey = sKey.Clone()
    LnewObj.sFarbKey = sFarbKey.Clone()
    LnewObj.sFarbPrGrp = sFarbPrGrp.Clone()

    Return LnewObj
  End Function

  ''' <summary>
  ''' Serialize sizes its stream from this total, so every field it writes must also be counted
  ''' here, in the same set of fourteen.
  ''' </summary>
  Public Function SizeOf() As Integer Implements ITransformable.SizeOf
    Dim liSize As Integer = 0
    liSize += Utility.SizeOf(eLfm)
    liSize += Utility.SizeOf(iWiener)
    liSize += Utility.SizeOf(iAnschlG)
    liSize += Utility.SizeOf(iAnschlS)
    liSize += Utility.SizeOf(iAnschlR)
    liSize += Utility.SizeOf(iAnzK90)
    liSize += Utility.SizeOf(iAnzK)
    liSize += Utility.SizeOf(iAnzT90)
    liSize += Utility.SizeOf(iAnzT)
    liSize += Utility.SizeOf(iLageSZR)
    liSize += Utility.SizeOf(eSzrDicke)
    liSize += Utility.SizeOf(sKey)
    liSize += Utility.SizeOf(sFarbKey)
    liSize += Utility.SizeOf(sFarbPrGrp)
    Return liSize
  End Function

  Public Function Serialize() As Byte() Implements ITransformable.Serialize
    Dim stream As New ArchiveStream(SizeOf())
    Dim result() As Byte = Nothing
    Try
      stream.WriteBytes(Utility.Serialize(eLfm))
      stream.WriteBytes(Utility.Serialize(iWiener))
      stream.WriteBytes(Utility.Serialize(iAnschlG))
      stream.WriteBytes(Utility.Serialize(iAnschlS))
      stream.WriteBytes(Utility.Serialize(iAnschlR))
      stream.WriteBytes(Utility.Serialize(iAnzK90))
      stream.WriteBytes(Utility.Serialize(iAnzK))
      stream.WriteBytes(Utility.Serialize(iAnzT90))
      stream.WriteBytes(Utility.Serialize(iAnzT))
      stream.WriteBytes(Utility.Serialize(iLageSZR))
      stream.WriteBytes(Utility.Serialize(eSzrDicke))
      stream.WriteBytes(Utility.Serialize(sKey))
      stream.WriteBytes(Utility.Serialize(sFarbKey))
      stream.WriteBytes(Utility.Serialize(sFarbPrGrp))
      ' Only reached after all fourteen writes succeed; if any write throws, Finally closes the
      ' stream and the exception leaves the method instead of a value being returned.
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
