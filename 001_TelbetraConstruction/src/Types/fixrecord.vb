' Holds a count, a table of fifty Single lengths and a collection of order codes, and converts
' them to and from bytes. Serialize sizes an ArchiveStream from SizeOf and writes iAnzLg, the
' length array and sBestellkode in that order, which Deserialize reads back in the same order. The
' length setter copies into the instance's fixed fifty-element array, while sBestellkode is stored
' by reference.
Imports Telbetra.Framework.IO
Imports Telbetra.Construction.Text


Namespace Types
    ''' <summary>
    ''' Provides stock length values of a consumer within a Stangenliste, coming from FIX directory.
    ''' </summary>
    Public NotInheritable Class fixrecord
        Implements ITransformable, ISimpleCloneable(Of fixrecord)

#Region "Private Fields"
        ''' <summary>
        ''' Nothing in this type ties iAnzLg to how many of the fifty lengths are in use.
        ''' </summary>
        Private m_iAnzLg As Short
        ''' <summary>
        ''' Upper bound 49 gives fifty elements; the setter accepts only arrays of exactly fifty.
        ''' </summary>
        Private m_eStangenLg(49) As Single
        Private m_sBestellkode As New FixedStringCollection(49, 50)
        Private Const s_Version As Integer = 1
#End Region


#Region "Public Properties"
        Public Property iAnzLg() As Short
            Get
                Return m_iAnzLg
            End Get

            Set(ByVal value As Short)
                m_iAnzLg = value
            End Set
        End Property


        Public Property eStangenLg() As Single()
            Get
                Return m_eStangenLg
            End Get

            Set(ByVal value As Single())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                If m_eStangenLg.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                Array.Copy(value, m_eStangenLg, value.Length)
            End Set
        End Property


        Public Property sBestellkode() As FixedStringCollection
            Get
                Return m_sBestellkode
            End Get

            Set(ByVal value As FixedStringCollection)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                ' Stores the caller's collection itself, unlike the length setter, so later
                ' changes made through the caller's reference show up here.
                m_sBestellkode = value
            End Set
        End Property
#End Region


#Region "Public Constructors"
        Public Sub New()
            ' Passes the backing array through the getter with 0.0F; the byte constructor skips
            ' this and relies on Deserialize instead.
            Utility.Initialize(Of Single)(eStangenLg, 0.0F)
        End Sub


        Public Sub New(ByVal transformation() As Byte)
            Deserialize(transformation)
        End Sub
#End Region


#Region "Implemented Interfaces"

        Public ReadOnly Property Version() As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property


        Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
            Dim archive As New ArchiveStream(transformation)

            Try
                Utility.Deserialize(archive, iAnzLg)
                ' Reads straight into the backing field rather than through the property.
                Utility.Deserialize(archive, m_eStangenLg)
                Utility.Deserialize(archive, sBestellkode)
            Finally
                archive.Flush()
                archive.Close()
            End Try
        End Sub

#End Region


#Region "Public Methods"
        Public Function Clone() As fixrecord Implements ISimpleCloneable(Of fixrecord).Clone
            Dim result As New fixrecord

            result.iAnzLg = iAnzLg
            ' Lengths are copied element-wise into the clone's own array, while the order codes go
            ' through the collection's Clone.
            Array.Copy(eStangenLg, result.eStangenLg, eStangenLg.Length)
            result.sBestellkode = sBestellkode.Clone()

            Return result
        End Function


        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Dim result As Integer = 0

            result += Utility.SizeOf(iAnzLg)
            ' iAnzLg is not passed here, so the size covers the whole array regardless of how many
            ' lengths are counted.
            result += Utility.SizeOf(eStangenLg)
            result += Utility.SizeOf(sBestellkode)

            Return result
        End Function


        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim archive As New ArchiveStream(SizeOf())
            Dim result As Byte() = Nothing

            Try
                archive.WriteBytes(Utility.Serialize(iAnzLg))
                archive.WriteBytes(Utility.Serialize(eStangenLg))
                archive.WriteBytes(Utility.Serialize(sBestellkode))
                result = archive.ToArray()
            Finally
                archive.Flush()
                archive.Close()
            End Try

            Return result
        End Function
#End Region

    End Class
End Namespace
