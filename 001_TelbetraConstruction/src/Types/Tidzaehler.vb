' Holds four Short values, converts them to and from a byte array through ArchiveStream and the
' Utility helpers, and copies them with Clone. Serialize sizes its stream with SizeOf and then
' writes idbp, idpp, idps and idpe in that order. Deserialize, which the byte-array constructor
' also runs, reads them in the same order. All four members must stay in step whenever a field
' changes.
Option Strict On
Option Explicit On
Option Infer Off

Imports Telbetra.Framework.IO

Namespace Types
Public NotInheritable Class Tidzaehler
    Implements ISimpleCloneable(Of Tidzaehler)
    Implements ITransformable

#Region " Constructors "

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Fills the instance from bytes laid out by Serialize; any exception from Deserialize leaves
    ''' the constructor.
    ''' </summary>
    Public Sub New(ByVal transformation As Byte())
        Me.Deserialize(transformation)
    End Sub

#End Region

#Region " Public Properties "

    Public Property idbp As Short

    Public Property idpp As Short

    Public Property idps As Short

    Public Property idpe As Short

#End Region

#Region " ITransformable "

    ''' <summary>
    ''' Version returns this constant 1; Deserialize never checks it.
    ''' </summary>
    Private Const s_Version As Integer = 1
    Public ReadOnly Property Version As Integer Implements ITransformable.Version
        Get
            Return s_Version
        End Get
    End Property

    ''' <summary>
    ''' Values are read by position alone, so swapping two lines here swaps the values of those two
    ''' fields. Finally closes the stream even when a read fails, without restoring fields already
    ''' set.
    ''' </summary>
    Public Sub Deserialize(ByVal transformation As Byte()) Implements ITransformable.Deserialize
        Dim archiveStream As New ArchiveStream(transformation)
        Try
            Utility.Deserialize(archiveStream, Me.idbp)
            Utility.Deserialize(archiveStream, Me.idpp)
            Utility.Deserialize(archiveStream, Me.idps)
            Utility.Deserialize(archiveStream, Me.idpe)
        Finally
            archiveStream.Flush()
            archiveStream.Close()
        End Try
    End Sub

#End Region

#Region " ISimpleCloneable "

    Public Function Clone() As Tidzaehler Implements ISimpleCloneable(Of Tidzaehler).Clone
        Return New Tidzaehler With {
                .idbp = Me.idbp,
                .idpp = Me.idpp,
                .idps = Me.idps,
                .idpe = Me.idpe
                }
    End Function

    ''' <summary>
    ''' Sum of the four field sizes, used as the stream capacity in Serialize; a field written there
    ''' without a term here would go beyond that capacity.
    ''' </summary>
    Public Function SizeOf() As Integer Implements ITransformable.SizeOf
        Return 0 _
        + Utility.SizeOf(Me.idbp) _
        + Utility.SizeOf(Me.idpp) _
        + Utility.SizeOf(Me.idps) _
        + Utility.SizeOf(Me.idpe)
    End Function

    Public Function Serialize() As Byte() Implements ITransformable.Serialize
        Dim archiveStream As New ArchiveStream(Me.SizeOf)
        Dim resultData As Byte() = Nothing
        Try
            archiveStream.WriteBytes(Utility.Serialize(Me.idbp))
            archiveStream.WriteBytes(Utility.Serialize(Me.idpp))
            archiveStream.WriteBytes(Utility.Serialize(Me.idps))
            archiveStream.WriteBytes(Utility.Serialize(Me.idpe))
            ' Taken inside Try before Finally closes the stream. If a write throws, the exception
            ' leaves before Return.
            resultData = archiveStream.ToArray
        Finally
            archiveStream.Flush()
            archiveStream.Close()
        End Try
        Return resultData
    End Function

#End Region

End Class
End Namespace
