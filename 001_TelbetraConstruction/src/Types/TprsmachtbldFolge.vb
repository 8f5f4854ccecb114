' Holds a pair of a Short number and a Char that can be cloned and turned into bytes and back.
' Serialize builds an ArchiveStream with the total from SizeOf and writes iPnr then sLage.
' Deserialize and the byte-array constructor read them in that same order.
Option Compare Binary
Option Explicit On
Option Infer On
Option Strict On

Imports Telbetra.Framework
Imports Telbetra.Framework.IO

Namespace Types

    Public NotInheritable Class TprsmachtbldFolge
        Implements ISimpleCloneable(Of TprsmachtbldFolge), ITransformable

        Public Sub New()

        End Sub

        ''' <summary>
        ''' Fills the instance from bytes produced by Serialize.
        ''' </summary>
        Public Sub New(ByVal transformation As Byte())
            Deserialize(transformation)
        End Sub

#Region " ITransformable - Eigenschaften "

        Private Const s_Version As Integer = 1

#End Region ' ITransformable - Eigenschaften

        Public Property iPnr() As Short
        Public Property sLage() As Char

#Region " ISimpleCloneable - Methoden "

        ''' <summary>
        ''' Both members are value types, so the clone is fully independent.
        ''' </summary>
        Public Function Clone() As TprsmachtbldFolge Implements ISimpleCloneable(Of TprsmachtbldFolge).Clone
            Return New TprsmachtbldFolge _
            With {
                .iPnr = Me.iPnr,
                .sLage = Me.sLage
            }
        End Function

#End Region ' #Region " ISimpleCloneable - Methoden "

#Region " ITransformable - Methoden "

        Public ReadOnly Property Version As Integer _
        Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        ''' <summary>
        ''' Reads iPnr first and sLage second, mirroring Serialize. Finally flushes and closes the
        ''' stream even when a read fails.
        ''' </summary>
        Public Sub Deserialize(ByVal transformation As Byte()) _
        Implements ITransformable.Deserialize
            Dim archive As New ArchiveStream(transformation)
            Try
                Utility.Deserialize(archive, Me.iPnr)
                Utility.Deserialize(archive, Me.sLage)
            Finally
                archive.Flush()
                archive.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Total of the two member sizes, passed to the ArchiveStream constructor by Serialize.
        ''' </summary>
        Public Function SizeOf() As Integer _
        Implements ITransformable.SizeOf
            Return _
                0 _
                + Utility.SizeOf(Me.iPnr) _
                + Utility.SizeOf(Me.sLage)
        End Function

        ''' <summary>
        ''' The bytes are taken with ToArray before the stream is flushed and closed.
        ''' </summary>
        Public Function Serialize() As Byte() _
        Implements ITransformable.Serialize
            Dim archive As New ArchiveStream(Me.SizeOf())
            Try
                archive.WriteBytes(Utility.Serialize(Me.iPnr))
                archive.WriteBytes(Utility.Serialize(Me.sLage))

                Serialize = archive.ToArray()
            Finally
                archive.Flush()
                archive.Close()
            End Try
        End Function

#End Region ' #Region " ITransformable - Methoden "
    End Class

End Namespace
