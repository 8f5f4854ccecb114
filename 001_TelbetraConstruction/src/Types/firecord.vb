' Carries three Single values and six Short values for one report entry, copies them, and converts
' them to and from bytes. SizeOf sums the nine fields, and Serialize allocates an ArchiveStream of
' that size. It writes eWert, eBreite and eHoehe, then the six Shorts from iWas to iGlasNr, and
' Deserialize reads them back in exactly that order. Because the Singles and the Shorts are each
' grouped together, moving a line within a group would not break reading but would swap values
' between properties, so the three member lists must change together.
Imports Telbetra.Framework.IO


Namespace Types
    ''' <summary>
    ''' Provides the required data for FIRE report generation.
    ''' </summary>
    Public NotInheritable Class firecord
        Implements ITransformable, ISimpleCloneable(Of firecord)


#Region "Private Fields"
        Private m_eWert As Single
        Private m_eBreite As Single
        Private m_eHoehe As Single
        Private m_iWas As Short
        Private m_iLage As Short
        Private m_iForm As Short
        Private m_iElemNr As Short
        Private m_iFeldNr As Short
        Private m_iGlasNr As Short
        ''' <summary>
        ''' Kept apart from the bytes; Serialize writes only the nine fields.
        ''' </summary>
        Private Const s_Version As Integer = 1
#End Region


#Region "Public Properties"
        Public Property eWert() As Single
            Get
                Return m_eWert
            End Get

            Set(ByVal value As Single)
                m_eWert = value
            End Set
        End Property


        Public Property eBreite() As Single
            Get
                Return m_eBreite
            End Get

            Set(ByVal value As Single)
                m_eBreite = value
            End Set
        End Property


        Public Property eHoehe() As Single
            Get
                Return m_eHoehe
            End Get

            Set(ByVal value As Single)
                m_eHoehe = value
            End Set
        End Property


        Public Property iWas() As Short
            Get
                Return m_iWas
            End Get

            Set(ByVal value As Short)
                m_iWas = value
            End Set
        End Property


        Public Property iLage() As Short
            Get
                Return m_iLage
            End Get

            Set(ByVal value As Short)
                m_iLage = value
            End Set
        End Property


        Public Property iForm() As Short
            Get
                Return m_iForm
            End Get

            Set(ByVal value As Short)
                m_iForm = value
            End Set
        End Property


        Public Property iElemNr() As Short
            Get
                Return m_iElemNr
            End Get

            Set(ByVal value As Short)
                m_iElemNr = value
            End Set
        End Property


        Public Property iFeldNr() As Short
            Get
                Return m_iFeldNr
            End Get

            Set(ByVal value As Short)
                m_iFeldNr = value
            End Set
        End Property


        Public Property iGlasNr() As Short
            Get
                Return m_iGlasNr
            End Get

            Set(ByVal value As Short)
                m_iGlasNr = value
            End Set
        End Property
#End Region


#Region "Public Constructors"
        ''' <summary>
        ''' Leaves every field at 0.
        ''' </summary>
        Public Sub New()
        End Sub


        Public Sub New(ByVal transformation() As Byte)
            ' Equivalent to New followed by Deserialize on the given bytes.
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

            ' Mirrors Serialize, reading the three Singles first and then the six Shorts in
            ' declaration order.
            Try
                Utility.Deserialize(archive, eWert)
                Utility.Deserialize(archive, eBreite)
                Utility.Deserialize(archive, eHoehe)
                Utility.Deserialize(archive, iWas)
                Utility.Deserialize(archive, iLage)
                Utility.Deserialize(archive, iForm)
                Utility.Deserialize(archive, iElemNr)
                Utility.Deserialize(archive, iFeldNr)
                Utility.Deserialize(archive, iGlasNr)
            Finally
                ' Flush and Close run whether or not a read throws.
                archive.Flush()
                archive.Close()
            End Try
        End Sub

#End Region


#Region "Public Methods"
        Public Function Clone() As firecord Implements ISimpleCloneable(Of firecord).Clone
            ' All nine fields are value types, so the copy shares nothing with this instance.
            Dim result As New firecord

            result.eWert = eWert
            result.eBreite = eBreite
            result.eHoehe = eHoehe
            result.iWas = iWas
            result.iLage = iLage
            result.iForm = iForm
            result.iElemNr = iElemNr
            result.iFeldNr = iFeldNr
            result.iGlasNr = iGlasNr

            Return result
        End Function


        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            ' Must list the same fields as Serialize; a field missing here would not be counted in
            ' the capacity given to ArchiveStream.
            Dim result As Integer = 0

            result += Utility.SizeOf(eWert)
            result += Utility.SizeOf(eBreite)
            result += Utility.SizeOf(eHoehe)
            result += Utility.SizeOf(iWas)
            result += Utility.SizeOf(iLage)
            result += Utility.SizeOf(iForm)
            result += Utility.SizeOf(iElemNr)
            result += Utility.SizeOf(iFeldNr)
            result += Utility.SizeOf(iGlasNr)

            Return result
        End Function


        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim archive As New ArchiveStream(SizeOf())
            Dim result As Byte() = Nothing

            Try
                archive.WriteBytes(Utility.Serialize(eWert))
                archive.WriteBytes(Utility.Serialize(eBreite))
                archive.WriteBytes(Utility.Serialize(eHoehe))
                archive.WriteBytes(Utility.Serialize(iWas))
                archive.WriteBytes(Utility.Serialize(iLage))
                archive.WriteBytes(Utility.Serialize(iForm))
                archive.WriteBytes(Utility.Serialize(iElemNr))
                archive.WriteBytes(Utility.Serialize(iFeldNr))
                archive.WriteBytes(Utility.Serialize(iGlasNr))
                ' Set only after all nine writes; on failure the Finally block runs and the
                ' exception propagates without a return value.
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
