' Describes one defect identity by a Char code and two Short numbers, and turns it into bytes and
' back through ArchiveStream. Serialize sizes the stream from SizeOf, then writes sKz, iGrpNr and
' iStufe in that order. Deserialize reads them in the same order, and SizeOf sums the same three
' fields, so all three lists must change together. The byte constructor fills a fresh instance
' straight from such an array.
Imports Telbetra.Framework.IO


Namespace Types
    ''' <summary>
    ''' Provides a single defect identity depending on unique sets of key index values and its storage hierarchies.
    ''' </summary>
    Public NotInheritable Class FehlerIdentifizierung
        Implements ITransformable, ISimpleCloneable(Of FehlerIdentifizierung)


#Region "Private Fields"
        Private m_sKz As Char
        Private m_iGrpNr As Short
        Private m_iStufe As Short
        ''' <summary>
        ''' Reported through Version only; Serialize does not write it into the bytes.
        ''' </summary>
        Private Const s_Version As Integer = 1
#End Region


#Region "Public Properties"
        Public Property sKz() As Char
            Get
                Return m_sKz
            End Get

            Set(ByVal value As Char)
                m_sKz = value
            End Set
        End Property


        Public Property iGrpNr() As Short
            Get
                Return m_iGrpNr
            End Get

            Set(ByVal value As Short)
                m_iGrpNr = value
            End Set
        End Property


        Public Property iStufe() As Short
            Get
                Return m_iStufe
            End Get

            Set(ByVal value As Short)
                m_iStufe = value
            End Set
        End Property
#End Region


#Region "Public Constructors"
        Public Sub New()
        End Sub


        ''' <summary>
        ''' Delegates to Deserialize, so whatever that throws for a short or malformed array
        ''' surfaces from this constructor.
        ''' </summary>
        Public Sub New(ByVal transformation() As Byte)
            Me.Deserialize(transformation)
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

            ' Read order must match the write order in Serialize; swapping the two Short lines
            ' would load iGrpNr into iStufe and the reverse without any error.
            Try
                Utility.Deserialize(archive, sKz)
                Utility.Deserialize(archive, iGrpNr)
                Utility.Deserialize(archive, iStufe)
            Finally
                ' Finally releases the stream even when a read throws; the exception still reaches
                ' the caller.
                archive.Flush()
                archive.Close()
            End Try
        End Sub

#End Region


#Region "Public Methods"
        Public Function Clone() As FehlerIdentifizierung Implements ISimpleCloneable(Of FehlerIdentifizierung).Clone
            Dim result As New FehlerIdentifizierung

            result.sKz = sKz
            result.iGrpNr = iGrpNr
            result.iStufe = iStufe

            Return result
        End Function


        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Dim result As Integer = 0

            result += Utility.SizeOf(sKz)
            result += Utility.SizeOf(iGrpNr)
            result += Utility.SizeOf(iStufe)

            Return result
        End Function


        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            ' SizeOf gives the capacity up front, so it must count every field written below.
            Dim archive As New ArchiveStream(SizeOf())
            Dim result As Byte() = Nothing

            Try
                archive.WriteBytes(Utility.Serialize(sKz))
                archive.WriteBytes(Utility.Serialize(iGrpNr))
                archive.WriteBytes(Utility.Serialize(iStufe))
                ' result is set only after all writes succeed; on an exception the Finally block
                ' runs and nothing is returned.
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
