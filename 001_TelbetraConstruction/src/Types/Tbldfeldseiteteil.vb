' Holds three Short index values, with Clone and byte serialization. Serialize sizes an
' ArchiveStream with SizeOf and writes iIdxBldSeite, iIdxUrfelds and iFeldNr in that order.
' Deserialize and the byte-array constructor read them back in the same order. None of the setters
' checks its range.
Namespace Types
    Public NotInheritable Class Tbldfeldseiteteil : Implements ISimpleCloneable(Of Tbldfeldseiteteil)
        Implements ITransformable

        Private m_iIdxBldSeite As Short '2 bei RTE wird 2. gelegt
        '          auf Vorschieber=2 undZelle=1 und Feldnr=2 sonst 0

        '  Pointer auf die entsprechenden Bildschirm-Klicks
        '          ( gleicher Wert Gleiche Gruppenelemente)
        Private m_iIdxUrfelds As Short '2 enthaelt Index auf den Feldanfang
        '          um zu den Feldern zu springen

        '           temporaerer Index. Bei Ist-Folge aber nur die Nummer
        '            von IGES-Flaechen
        Private m_iFeldNr As Short '2 tFeldnr
        '          Adresse zum Direktgriff auf die ersten(unter ggf. zweiten)
        '            Feld  im Dia-Array
        Private Const s_Version As Integer = 1
        ''' <summary>
        ''' All three fields start at zero.
        ''' </summary>
        Public Sub New()
        End Sub
        ''' <summary>
        ''' Rebuilds an instance from bytes produced by Serialize, which must hold the three values
        ''' in serialization order.
        ''' </summary>
        Public Sub New(ByVal transformation() As Byte)
            Deserialize(transformation)
        End Sub

        Public Property iIdxBldSeite As Short
            Get
                Return m_iIdxBldSeite
            End Get
            Set(ByVal value As Short)
                m_iIdxBldSeite = value
            End Set
        End Property
        Public Property iIdxUrfelds As Short
            Get
                Return m_iIdxUrfelds
            End Get
            Set(ByVal value As Short)
                m_iIdxUrfelds = value
            End Set
        End Property
        Public Property iFeldNr As Short
            Get
                Return m_iFeldNr
            End Get
            Set(ByVal value As Short)
                m_iFeldNr = value
            End Set
        End Property
        Public ReadOnly Property Version As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
            Dim stream As New Telbetra.Framework.IO.ArchiveStream(transformation)
            ' Reads in the same order Serialize writes. Because all three fields share a type,
            ' swapping two lines would not fail but would silently exchange their values.
            Try
                Utility.Deserialize(stream, iIdxBldSeite)
                Utility.Deserialize(stream, iIdxUrfelds)
                Utility.Deserialize(stream, iFeldNr)
            Finally
                ' Runs even when a read fails, so the stream is flushed and closed before the
                ' exception reaches the caller.
                stream.Flush()
                stream.Close()
            End Try
        End Sub
        Public Function Clone() As Tbldfeldseiteteil Implements ISimpleCloneable(Of Tbldfeldseiteteil).Clone
            Dim other As New Tbldfeldseiteteil
            other.iIdxBldSeite = iIdxBldSeite
            other.iIdxUrfelds = iIdxUrfelds
            other.iFeldNr = iFeldNr
            Return other
        End Function
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Dim size As Integer = 0
            ' Adds the size of each field as reported by Utility.SizeOf, which gives the buffer
            ' length Serialize allocates.
            size += Utility.SizeOf(iIdxBldSeite)
            size += Utility.SizeOf(iIdxUrfelds)
            size += Utility.SizeOf(iFeldNr)
            Return size
        End Function

        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim stream As New Telbetra.Framework.IO.ArchiveStream(SizeOf)
            Dim result() As Byte = Nothing
            Try
                stream.WriteBytes(Utility.Serialize(iIdxBldSeite))
                stream.WriteBytes(Utility.Serialize(iIdxUrfelds))
                stream.WriteBytes(Utility.Serialize(iFeldNr))
                ' Taken inside Try, so the bytes are read before Finally closes the stream.
                result = stream.ToArray
            Finally
                stream.Flush()
                stream.Close()
            End Try
            Return result
        End Function
    End Class
End Namespace
