' Holds four Short values and offers Clone plus ITransformable conversion to and from bytes.
' Serialize writes the four values in declaration order into an ArchiveStream created with SizeOf.
' Deserialize, which the byte-array constructor calls, reads them back in the same order, so all
' three methods have to be kept in step.
Imports System.IO
Imports Telbetra.Framework
Imports Telbetra.Framework.IO

Namespace Types
  Public NotInheritable Class TzuordnungGehrung
    Implements ISimpleCloneable(Of TzuordnungGehrung),
               ITransformable

#Region "Constants"

    ''' <summary>
    ''' Reported through Version only, since Serialize does not write it into the bytes.
    ''' </summary>
    Private Const s_Version As Integer = 1

#End Region

#Region "Member Variables"

    Private m_iIdx1 As Short
    Private m_iLage1 As Short
    Private m_iIdx2 As Short
    Private m_iLage2 As Short

#End Region

#Region "Constructor"

    Public Sub New()
      ' nothing to do
    End Sub

    ''' <summary>
    ''' Expects bytes made by Serialize and takes the four values in the order they were written.
    ''' </summary>
    Public Sub New(ByVal transformation As Byte())
      Deserialize(transformation)
    End Sub

#End Region

#Region "Properties"

    ' <summary>
    ' Index wert im Standardprofil
    ' </summary>
    Public Property iIdx1() As Short
      Get
        Return m_iIdx1
      End Get
      Set(ByVal value As Short)
        m_iIdx1 = value
      End Set
    End Property

    ' <summary>
    ' Lage wert im Standardprofil
    ' </summary>
    Public Property iLage1() As Short
      Get
        Return m_iLage1
      End Get
      Set(ByVal value As Short)
        m_iLage1 = value
      End Set
    End Property

    ' <summary>
    ' Index wert im Standardprofil
    ' </summary>
    Public Property iIdx2() As Short
      Get
        Return m_iIdx2
      End Get
      Set(ByVal value As Short)
        m_iIdx2 = value
      End Set
    End Property

    ' <summary>
    ' Lage wert im Standardprofil
    ' </summary>
    Public Property iLage2() As Short
      Get
        Return m_iLage2
      End Get
      Set(ByVal value As Short)
        m_iLage2 = value
      End Set
    End Property

    Public ReadOnly Property Version As Integer Implements ITransformable.Version
      Get
        Return s_Version
      End Get
    End Property

#End Region

#Region "Public Methods - ITransformable"

    ''' <summary>
    ''' All four fields are Short, so a reordered read would not fail but would swap values, for
    ''' example putting iLage1's value into iIdx2. Keep this order identical to Serialize.
    ''' </summary>
    Public Sub Deserialize(ByVal transformation As Byte()) Implements ITransformable.Deserialize
      Dim file As New ArchiveStream(transformation)
      Try
        Utility.Deserialize(file, iIdx1)
        Utility.Deserialize(file, iLage1)
        Utility.Deserialize(file, iIdx2)
        Utility.Deserialize(file, iLage2)
      Finally
        ' Runs on success and on failure, so the stream is closed either way.
        file.Flush()
        file.Close()
      End Try
    End Sub

#End Region

#Region "Public Methods - ISimpleCloneable"

    Public Function Clone() As TzuordnungGehrung Implements ISimpleCloneable(Of TzuordnungGehrung).Clone
      Return New TzuordnungGehrung() With {.iIdx1 = iIdx1, _
                                           .iLage1 = iLage1, _
                                           .iIdx2 = iIdx2, _
                                           .iLage2 = iLage2}
    End Function

#End Region

#Region "Public Methods - ITransformable"

    ''' <summary>
    ''' Covers the same four fields as Serialize, whose ArchiveStream is created with this value.
    ''' </summary>
    Public Function SizeOf() As Integer Implements ITransformable.SizeOf
      Return 0 _
           + Utility.SizeOf(iIdx1) _
           + Utility.SizeOf(iLage1) _
           + Utility.SizeOf(iIdx2) _
           + Utility.SizeOf(iLage2)
    End Function

    Public Function Serialize() As Byte() Implements ITransformable.Serialize
      Dim file As New ArchiveStream(SizeOf)
      ' Assigned only after all four writes succeed. An exception skips the Return and leaves the
      ' method after Finally.
      Dim transformation As Byte() = Nothing
      Try
        file.WriteBytes(Utility.Serialize(iIdx1))
        file.WriteBytes(Utility.Serialize(iLage1))
        file.WriteBytes(Utility.Serialize(iIdx2))
        file.WriteBytes(Utility.Serialize(iLage2))
        ' Taken inside the Try, before Finally closes the stream.
        transformation = file.ToArray()
      Finally
        file.Flush()
        file.Close()
      End Try
      Return transformation
    End Function

#End Region

  End Class
End Namespace
