' Holds a single point as two Single coordinates and converts it to and from a byte array. SizeOf
' adds the sizes of both values, and Serialize writes ePx and then ePy into a stream of that size.
' Deserialize, also used by the byte-array constructor, reads them back in the same order.
Imports Telbetra.Framework.IO

Namespace Types

    Public NotInheritable Class Koordinatenpunkt
        Implements ISimpleCloneable(Of Koordinatenpunkt)
        Implements ITransformable

#Region "Variablen & Properties"

        Private m_ePx As Single
        Property ePx() As Single
            Get
                Return Me.m_ePx
            End Get
            Set(ByVal value As Single)
                Me.m_ePx = value
            End Set
        End Property

        Private m_ePy As Single
        Property ePy() As Single
            Get
                Return Me.m_ePy
            End Get
            Set(ByVal value As Single)
                Me.m_ePy = value
            End Set
        End Property

#End Region

#Region "Konstruktoren"

        Public Sub New()
            ' Standard Konstruktor
        End Sub

        Public Sub New(ByVal transformation() As Byte)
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
                Utility.Deserialize(archive, ePx)
                ' ePy follows ePx here. Swapping this order, or the order in Serialize, would
                ' exchange the two coordinates on a round trip.
                Utility.Deserialize(archive, ePy)
            Finally
                archive.Flush()
                archive.Close()
            End Try
        End Sub

#End Region

#Region "ICloneable"

        Public Function Clone() As Koordinatenpunkt Implements ISimpleCloneable(Of Koordinatenpunkt).Clone
            ' Both members are value types, so the copy shares nothing with the original.
            Return New Koordinatenpunkt With {.ePx = Me.ePx, .ePy = Me.ePy}
        End Function

#End Region

#Region "Transformation"

        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Dim size As Integer = 0

            size += Utility.SizeOf(Me.ePx)
            size += Utility.SizeOf(Me.ePy)

            Return size
        End Function

        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            ' Sized from SizeOf, so the buffer matches the two values written below.
            Dim archive As New ArchiveStream(Me.SizeOf())
            Dim array() As Byte = Nothing

            ' Datenübergabe in Archivstream
            Try
                archive.WriteBytes(Utility.Serialize(Me.ePx))
                archive.WriteBytes(Utility.Serialize(Me.ePy))
                ' Taken before the Finally closes the stream; if a write fails, the method exits
                ' by exception instead.
                array = archive.ToArray
            Finally
                archive.Flush()
                archive.Close()
            End Try

            Return array
        End Function

#End Region

    End Class
End Namespace
