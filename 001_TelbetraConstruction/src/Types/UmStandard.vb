' Holds a record made of a FuellungsEingabe, three Short values, a FixedStringCollection, a
' FuellungsEingabeZusatz and three characters, and converts it to and from bytes through
' ArchiveStream and Utility. Serialize writes the five fields into a stream sized by SizeOf.
' Deserialize reads them back in the same order, tFuEin, iSzr, sSonder, tSprosse, sStrukSch, so
' the two methods must change together. Clone rebuilds the object with cloned sub-objects and
' copied value arrays.
Imports Telbetra.Construction.Gateways
Imports Telbetra.Construction.Text
Imports Telbetra.Framework
Imports Telbetra.Framework.IO

Namespace Types
<Serializable()>
Public NotInheritable Class UmStandard
    Implements ISimpleCloneable(Of UmStandard)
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
        ' Passes 0 as the default for the three Short entries and a space for the three
        ' characters.
        Utility.Initialize(iSzr, CShort (0))
        Utility.Initialize(sStrukSch, " "C)
    End Sub
    Public Sub New(transformation() As Byte)
        Deserialize(transformation)
    End Sub
#End Region

#Region "Properties"
    Private m_tFuEin As New FuellungsEingabe
    Public Property tFuEin As FuellungsEingabe
        Get
            Return m_tFuEin
        End Get
        Set(ByVal value As FuellungsEingabe)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_tFuEin = value
        End Set
    End Property

    ''' <summary>
    ''' Upper bound 2, so three Short values; the setter rejects an array of any other length with
    ''' ArgumentOutOfRangeException.
    ''' </summary>
    Private m_iSzr(2) As Short
    Public Property iSzr As Short()
        Get
            Return m_iSzr
        End Get
        Set(ByVal value As Short())
            If value Is Nothing Then Throw New ArgumentNullException("value")
            If Not (m_iSzr.Length = value.Length) Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(value, m_iSzr, value.Length)
        End Set
    End Property

    Private m_sSonder As New FixedStringCollection (2, 6)
    Public Property sSonder As FixedStringCollection
        Get
            Return m_sSonder
        End Get
        Set(ByVal value As FixedStringCollection)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sSonder = value
        End Set
    End Property

    Private m_tSprosse As New FuellungsEingabeZusatz
    Public Property tSprosse As FuellungsEingabeZusatz
        Get
            Return m_tSprosse
        End Get
        Set(ByVal value As FuellungsEingabeZusatz)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_tSprosse = value
        End Set
    End Property

    ''' <summary>
    ''' Upper bound 2 gives three characters.
    ''' </summary>
    Private m_sStrukSch(2) As Char
    Public Property sStrukSch As Char()
        Get
            Return m_sStrukSch
        End Get
        Set(ByVal value As Char ())
            ' Copies value.Length characters from the start of the array. A two-character value
            ' replaces entries 0 and 1 and leaves entry 2 as it was, while a value of more than
            ' three characters makes Array.Copy throw ArgumentException.
            Array.Copy (value, m_sStrukSch, value.Length)
        End Set
    End Property
#End Region

#Region "IDeserializable"
    Public Sub Deserialize(transformation() As Byte) Implements ITransformable.Deserialize
        Dim output As New ArchiveStream(transformation)
        Try
            ' The read order must match the write order in Serialize exactly; a swap would feed
            ' one field's bytes to another.
            Utility.Deserialize (output, tFuEin)
            Utility.Deserialize(output, iSzr)
            Utility.Deserialize (output, sSonder)
            Utility.Deserialize (output, tSprosse)
            Utility.Deserialize(output, sStrukSch)
        Finally
            output.Flush()
            output.Close()
        End Try
    End Sub
#End Region

#Region "ISimpleCloneable(Of UmStandard)"
    Public Function Clone() As UmStandard Implements ISimpleCloneable(Of UmStandard).Clone
        Dim output As New UmStandard
        output.tFuEin = tFuEin.Clone()
        ' Short and Char are value types, so Array.Copy gives fully independent copies here. The
        ' object fields need their own Clone calls, because their setters keep the instance passed
        ' in.
        Array.Copy (iSzr, output.iSzr, iSzr.Length)
        output.sSonder = sSonder.Clone()
        output.tSprosse = tSprosse.Clone()
        Array.Copy(sStrukSch, output.sStrukSch, sStrukSch.Length)
        Return output
    End Function
#End Region

#Region "ISizeable"
    Public Function SizeOf() As Integer Implements ITransformable.SizeOf
        Dim output As Integer = 0

        output += Utility.SizeOf (tFuEin)
        output += Utility.SizeOf (iSzr)
        output += Utility.SizeOf (sSonder)
        output += Utility.SizeOf (tSprosse)
        output += Utility.SizeOf (sStrukSch)
        Return output
    End Function
#End Region

#Region "ISerializable"
    Public Function Serialize() As Byte() Implements ITransformable.Serialize
        ' The capacity comes from SizeOf, which lists the same five fields, so a field added here
        ' must also be added there.
        Dim output As New ArchiveStream(SizeOf())
        Dim result() As Byte = Nothing

        Try
            output.WriteBytes (Utility.Serialize (tFuEin))
            output.WriteBytes (Utility.Serialize (iSzr))
            output.WriteBytes (Utility.Serialize (sSonder))
            output.WriteBytes (Utility.Serialize (tSprosse))
            output.WriteBytes (Utility.Serialize (sStrukSch))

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
