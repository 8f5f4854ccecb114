' Holds a small record of Short, Boolean and Single settings and turns it into bytes and back.
' SizeOf sums the sizes of all six fields, and Serialize writes them into a stream of that size.
' Deserialize, also called by the byte-array constructor, reads them in the same sequence. Clone
' copies all six values, and since every one is a value type, the copy is fully independent.
Imports Telbetra.Framework.IO

Namespace Types

    Public NotInheritable Class KastenInfo
        Implements ISimpleCloneable(Of KastenInfo)
        Implements ITransformable

#Region "Varaiblen & Properties"

        Private m_iVglZwNr As Short
        Property iVglZwNr() As Short
            Get
                Return Me.m_iVglZwNr
            End Get
            Set(ByVal value As Short)
                Me.m_iVglZwNr = value
            End Set
        End Property

        Private m_bBermodusAktiv As Boolean
        Property bBermodusAktiv() As Boolean
            Get
                Return Me.m_bBermodusAktiv
            End Get
            Set(ByVal value As Boolean)
                Me.m_bBermodusAktiv = value
            End Set
        End Property

        Private m_bLaengeDurchgehendBestimmt As Boolean
        Property bLaengeDurchgehendBestimmt() As Boolean
            Get
                Return Me.m_bLaengeDurchgehendBestimmt
            End Get
            Set(ByVal value As Boolean)
                Me.m_bLaengeDurchgehendBestimmt = value
            End Set
        End Property

        Private m_eLaengeDurchgehend As Single
        Property eLaengeDurchgehend() As Single
            Get
                Return Me.m_eLaengeDurchgehend
            End Get
            Set(ByVal value As Single)
                Me.m_eLaengeDurchgehend = value
            End Set
        End Property

        Private m_iErsterBedienBereich As Short
        Property iErsterBedienBereich() As Short
            Get
                Return Me.m_iErsterBedienBereich
            End Get
            Set(ByVal value As Short)
                Me.m_iErsterBedienBereich = value
            End Set
        End Property

        Private m_iLetzterBedienBereich As Short
        Property iLetzterBedienBereich() As Short
            Get
                Return Me.m_iLetzterBedienBereich
            End Get
            Set(ByVal value As Short)
                Me.m_iLetzterBedienBereich = value
            End Set
        End Property

#End Region

#Region "Konstruktoren"

        ''' <summary>
        ''' All six fields are value types, so a new instance starts at 0, False and 0.0F without
        ''' further setup.
        ''' </summary>
        Public Sub New()
            ' Standardkonstruktor
        End Sub

        ''' <summary>
        ''' Field values come only from the given bytes, which must follow the field order that
        ''' Serialize writes.
        ''' </summary>
        Public Sub New(ByVal transformation As Byte())
            Deserialize(transformation)
        End Sub

#End Region

#Region "ITransformable"

        Const s_Version As Integer = 1

        Public ReadOnly Property Version() As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
            Dim archive As New ArchiveStream(transformation)
            Try
                ' Rückübersetzung in die Daten
                Utility.Deserialize(archive, iVglZwNr)
                ' The Boolean fields sit between the Short and Single fields in the stream, and
                ' the order here must stay identical to Serialize.
                Utility.Deserialize(archive, bBermodusAktiv)
                Utility.Deserialize(archive, bLaengeDurchgehendBestimmt)
                Utility.Deserialize(archive, eLaengeDurchgehend)
                Utility.Deserialize(archive, iErsterBedienBereich)
                Utility.Deserialize(archive, iLetzterBedienBereich)
            Finally
                archive.Flush()
                archive.Close()
            End Try
        End Sub

#End Region

#Region "ICloneable"

        Public Function Clone() As KastenInfo Implements ISimpleCloneable(Of KastenInfo).Clone
            ' Every field is listed here, so a new field must be added here as well as in SizeOf,
            ' Serialize and Deserialize, or the copy keeps its default.
            Return New KastenInfo With {.iVglZwNr = Me.iVglZwNr, .bBermodusAktiv = Me.bBermodusAktiv, .bLaengeDurchgehendBestimmt = Me.bLaengeDurchgehendBestimmt, .eLaengeDurchgehend = Me.eLaengeDurchgehend, .iErsterBedienBereich = Me.iErsterBedienBereich, .iLetzterBedienBereich = Me.iLetzterBedienBereich}
        End Function

#End Region

#Region "Transformation"

        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Dim size As Integer = 0

            ' The result sizes the ArchiveStream in Serialize, so it must list exactly the fields
            ' Serialize writes.
            size += Utility.SizeOf(Me.iVglZwNr)
            size += Utility.SizeOf(Me.bBermodusAktiv)
            size += Utility.SizeOf(Me.bLaengeDurchgehendBestimmt)
            size += Utility.SizeOf(Me.eLaengeDurchgehend)
            size += Utility.SizeOf(Me.iErsterBedienBereich)
            size += Utility.SizeOf(Me.iLetzterBedienBereich)

            Return size
        End Function

        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim archive As New ArchiveStream(Me.SizeOf())
            Dim array() As Byte = Nothing

            ' Datenübergabe in Archivstream
            Try
                archive.WriteBytes(Utility.Serialize(Me.iVglZwNr))
                archive.WriteBytes(Utility.Serialize(Me.bBermodusAktiv))
                archive.WriteBytes(Utility.Serialize(Me.bLaengeDurchgehendBestimmt))
                archive.WriteBytes(Utility.Serialize(Me.eLaengeDurchgehend))
                archive.WriteBytes(Utility.Serialize(Me.iErsterBedienBereich))
                archive.WriteBytes(Utility.Serialize(Me.iLetzterBedienBereich))

                ' Taken inside the Try, before Close. A failed write exits with its exception, so
                ' the initial Nothing is never returned.
                array = archive.ToArray
            Finally
                ' Flush and Close run on both success and failure.
                archive.Flush()
                archive.Close()
            End Try

            Return array
        End Function

#End Region

    End Class
End Namespace
