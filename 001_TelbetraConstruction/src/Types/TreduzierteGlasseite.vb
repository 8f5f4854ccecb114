' Holds a Short number paired with a Boolean flag, and can be cloned and turned into bytes and
' back. Serialize builds an ArchiveStream with the total from SizeOf and writes iNr then
' bReduziert. Deserialize and the byte-array constructor read them in that same order.
Option Compare Binary
Option Explicit On
Option Infer On
Option Strict On

Imports Telbetra.Framework
Imports Telbetra.Framework.IO

Namespace Types

    Public NotInheritable Class TreduzierteGlasseite
        Implements ISimpleCloneable(Of TreduzierteGlasseite), ITransformable

        Public Sub New()

        End Sub

        ''' <summary>
        ''' Builds an instance from bytes produced by Serialize.
        ''' </summary>
        Public Sub New(ByVal transformation As Byte())
            Deserialize(transformation)
        End Sub

#Region " ITransformable - Eigenschaften "

        ''' <summary>
        ''' A constant, so Version reports 1 for every instance.
        ''' </summary>
        Private Const s_Version As Integer = 1

#End Region ' ITransformable - Eigenschaften

        Public Property iNr() As Short
        Public Property bReduziert() As Boolean

#Region " ISimpleCloneable - Methoden "

        ''' <summary>
        ''' Both members are value types, so the clone is independent.
        ''' </summary>
        Public Function Clone() As TreduzierteGlasseite Implements ISimpleCloneable(Of TreduzierteGlasseite).Clone
            Return New TreduzierteGlasseite _
            With {
                .iNr = Me.iNr,
                .bReduziert = Me.bReduziert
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
        ''' Reads iNr then bReduziert, the same order Serialize writes them. Finally flushes and
        ''' closes the stream even if a read fails.
        ''' </summary>
        Public Sub Deserialize(ByVal transformation As Byte()) _
        Implements ITransformable.Deserialize
            Dim archive As New ArchiveStream(transformation)
            Try
                Utility.Deserialize(archive, Me.iNr)
                Utility.Deserialize(archive, Me.bReduziert)
            Finally
                archive.Flush()
                archive.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Sum of the two member sizes; Serialize passes it to the ArchiveStream constructor.
        ''' </summary>
        Public Function SizeOf() As Integer _
        Implements ITransformable.SizeOf
            Return _
                0 _
                + Utility.SizeOf(Me.iNr) _
                + Utility.SizeOf(Me.bReduziert)
        End Function

        ''' <summary>
        ''' Writes both members and takes the bytes with ToArray before the stream is closed in
        ''' Finally.
        ''' </summary>
        Public Function Serialize() As Byte() _
        Implements ITransformable.Serialize
            Dim archive As New ArchiveStream(Me.SizeOf())
            Try
                archive.WriteBytes(Utility.Serialize(Me.iNr))
                archive.WriteBytes(Utility.Serialize(Me.bReduziert))

                Serialize = archive.ToArray()
            Finally
                archive.Flush()
                archive.Close()
            End Try
        End Function

#End Region ' #Region " ITransformable - Methoden "
    End Class

End Namespace
