' Holds a record made of a Byte10 key, a fixed table of 15 UMStaffeltabelle entries and 41 Byte1
' slots, and turns it into a byte array and back through ArchiveStream and the shared Utility
' helpers. Serialize sizes its buffer from SizeOf and writes the fields in the order sKey, tWert,
' sFrei. Deserialize reads them back in that same order, so all three methods must keep one field
' order. Clone builds a fresh instance and copies each field into it.
Imports Telbetra.Construction.Gateways
Imports Telbetra.Framework
Imports Telbetra.Framework.IO

Namespace Types
<Serializable()>
Public NotInheritable Class UMStaffelpreis
    Implements ISimpleCloneable(Of UMStaffelpreis)
    Implements ITransformable

#Region "Version"
    Private Const s_Version As Integer = 1
    Public ReadOnly Property Version As Integer Implements ITransformable.Version
        Get
            Return s_Version
        End Get
    End Property
#End Region

#Region "Construktors"
    Public Sub New()
        ' UMStaffeltabelle is a class, so the slots of m_tWert start as Nothing when the array is
        ' declared. Both array fields are handed to Utility.Initialize here, before the instance
        ' is used.
        Utility.Initialize(tWert)
        Utility.Initialize(sFrei)
    End Sub
    Public Sub New(transformation() As Byte)
        Deserialize(transformation)
    End Sub
#End Region

#Region "Properties"
    Private m_sKey As New Byte10
    Public Property sKey As Byte10
        Get
            Return m_sKey
        End Get
        Set(ByVal value As Byte10)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sKey = value
        End Set
    End Property

    ''' <summary>
    ''' Upper bound 14, so the table has 15 entries, and the setter below keeps that count fixed.
    ''' </summary>
    Private m_tWert(14) As UMStaffeltabelle
    Public Property tWert As UMStaffeltabelle()
        Get
            Return m_tWert
        End Get
        Set(ByVal value As UMStaffeltabelle())
            If value Is Nothing Then Throw New ArgumentNullException("value")
            ' The setter accepts only an array of exactly the current length. Its elements are
            ' copied into the existing array, so a reference obtained earlier from the getter
            ' still points at the live table.
            If Not (m_tWert.Length = value.Length) Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(value, m_tWert, value.Length)
        End Set
    End Property

    ''' <summary>
    ''' Upper bound 40 gives 41 entries.
    ''' </summary>
    Private m_sFrei(40) As Byte1
    Public Property sFrei As Byte1()
        Get
            Return m_sFrei
        End Get
        Set(ByVal value As Byte1())
            If value Is Nothing Then Throw New ArgumentNullException("value")
            If Not (m_sFrei.Length = value.Length) Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(value, m_sFrei, value.Length)
        End Set
    End Property
#End Region

#Region "IDeserializable"
    Public Sub Deserialize(transformation() As Byte) Implements ITransformable.Deserialize
        Dim output As New ArchiveStream(transformation)
        Try
            Utility.Deserialize (output, sKey)
            Utility.Deserialize (output, tWert)
            Utility.Deserialize (output, sFrei)
        Finally
            output.Flush()
            output.Close()
        End Try
    End Sub
#End Region

#Region "ISimpleCloneable(Of UMStaffelpreis)"
    Public Function Clone() As UMStaffelpreis Implements ISimpleCloneable(Of UMStaffelpreis).Clone
        Dim output As New UMStaffelpreis
        output.sKey = sKey.Clone()
        Utility.Clone (tWert, output.tWert)
        System.Array.Copy (sFrei, output.sFrei, sFrei.Length)
        Return output
    End Function
#End Region

#Region "ISizeable"
    Public Function SizeOf() As Integer Implements ITransformable.SizeOf
        Dim output As Integer = 0

        output += Utility.SizeOf (sKey)
        output += Utility.SizeOf (tWert)
        output += Utility.SizeOf (sFrei)
        Return output
    End Function
#End Region

#Region "ISerializable"
    Public Function Serialize() As Byte() Implements ITransformable.Serialize
        ' The stream is created with SizeOf() as its capacity, so SizeOf must count every field
        ' written below.
        Dim output As New ArchiveStream(SizeOf())
        Dim result() As Byte = Nothing

        Try
            output.WriteBytes (Utility.Serialize (sKey))
            output.WriteBytes (Utility.Serialize (tWert))
            output.WriteBytes (Utility.Serialize (sFrei))

            result = output.ToArray()
        Finally
            output.Flush()
            output.Close()
        End Try
        Return result
    End Function
#End Region

End Class
End Namespace
