' Holds a pair of Byte4 values, eQm and ePreis, and converts them to and from bytes with
' ArchiveStream and Utility. Serialize writes eQm and then ePreis into a stream sized by SizeOf,
' and Deserialize reads them back in that same order. UMStaffelpreis keeps fifteen of these
' records in its tWert array.
Imports Telbetra.Construction.Gateways
Imports Telbetra.Framework
Imports Telbetra.Framework.IO

Namespace Types
<Serializable()>
Public NotInheritable Class UMStaffeltabelle
    Implements ISimpleCloneable(Of UMStaffeltabelle)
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
    ''' <summary>
    ''' Both fields are created by their own declarations, so the empty constructor has nothing left
    ''' to set up.
    ''' </summary>
    Public Sub New()
    End Sub
    ''' <summary>
    ''' Field declarations run before this body, so the two Byte4 instances already exist when
    ''' Deserialize reads into them.
    ''' </summary>
    Public Sub New(transformation() As Byte)
        Deserialize(transformation)
    End Sub
#End Region

#Region "Properties"
    Private m_eQm As New Byte4
    Public Property eQm As Byte4
        Get
            Return m_eQm
        End Get
        Set(ByVal value As Byte4)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_eQm = value
        End Set
    End Property

    Private m_ePreis As New Byte4
    Public Property ePreis As Byte4
        Get
            Return m_ePreis
        End Get
        Set(ByVal value As Byte4)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_ePreis = value
        End Set
    End Property
#End Region

#Region "IDeserializable"
    Public Sub Deserialize(transformation() As Byte) Implements ITransformable.Deserialize
        ' Reading must follow the write order in Serialize; swapping the two lines would load each
        ' stored value into the other field.
        Dim output As New ArchiveStream(transformation)
        Try
            Utility.Deserialize (output, eQm)
            Utility.Deserialize (output, ePreis)
        Finally
            output.Flush()
            output.Close()
        End Try
    End Sub
#End Region

#Region "ISimpleCloneable(Of UMStaffeltabelle)"
    Public Function Clone() As UMStaffeltabelle Implements ISimpleCloneable(Of UMStaffeltabelle).Clone
        ' Each Byte4 is cloned before it is assigned, because the setters store the instance they
        ' receive and a shared instance would let edits on the copy change this record.
        Return New UMStaffeltabelle With
        {.eQm = eQm.Clone(),
         .ePreis = ePreis.Clone()
        }
    End Function
#End Region

#Region "ISizeable"
    Public Function SizeOf() As Integer Implements ITransformable.SizeOf
        Dim output As Integer = 0

        output += Utility.SizeOf (eQm)
        output += Utility.SizeOf (ePreis)
        Return output
    End Function
#End Region

#Region "ISerializable"
    Public Function Serialize() As Byte() Implements ITransformable.Serialize
        Dim output As New ArchiveStream(SizeOf())
        Dim result() As Byte = Nothing

        Try
            output.WriteBytes (Utility.Serialize (eQm))
            output.WriteBytes (Utility.Serialize (ePreis))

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
