' Holds one flat record of a Boolean flag and eight Short values, converts it to and from a byte
' array through ArchiveStream and the Utility helpers, and copies it with Clone. Serialize sizes
' its stream with SizeOf and then writes the nine fields in declaration order. Deserialize, which
' the byte-array constructor also runs, reads them back in that same order. A field that is added,
' removed or moved must therefore change in Serialize, Deserialize, SizeOf and Clone together.
' Clone is a full copy because every field is a value type.
Option Strict On
Option Explicit On
Option Infer Off

Imports Telbetra.Framework.IO

Namespace Types
Public NotInheritable Class TJFallgemein
    Implements ISimpleCloneable(Of TJFallgemein)
    Implements ITransformable

#Region " Constructors "

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Fills the new instance from bytes laid out by Serialize; any exception thrown inside
    ''' Deserialize leaves this constructor.
    ''' </summary>
    Public Sub New(ByVal transformation As Byte())
        Me.Deserialize(transformation)
    End Sub

#End Region

#Region " Public Properties "

    Public Property bDefault As Boolean

    Public Property iBer As Short

    Public Property iEin As Short

    Public Property iSys As Short

    Public Property iSysAusf As Short

    Public Property iBedArt As Short

    Public Property iBedSeite As Short

    Public Property iAusfLamGew As Short

    Public Property iAusfSch As Short

#End Region

#Region " ITransformable "

    ''' <summary>
    ''' Version returns this constant 1; Deserialize as written never reads or compares it.
    ''' </summary>
    Private Const s_Version As Integer = 1
    Public ReadOnly Property Version As Integer Implements ITransformable.Version
        Get
            Return s_Version
        End Get
    End Property

    ''' <summary>
    ''' The stream carries no field names, so the read order must match Serialize exactly: reading
    ''' iEin before iBer would swap their values. Finally flushes and closes the stream even when a
    ''' read fails, and nothing restores fields already set before the failure.
    ''' </summary>
    Public Sub Deserialize(ByVal transformation As Byte()) Implements ITransformable.Deserialize
        Dim archiveStream As New ArchiveStream(transformation)
        Try
            Utility.Deserialize(archiveStream, Me.bDefault)
            Utility.Deserialize(archiveStream, Me.iBer)
            Utility.Deserialize(archiveStream, Me.iEin)
            Utility.Deserialize(archiveStream, Me.iSys)
            Utility.Deserialize(archiveStream, Me.iSysAusf)
            Utility.Deserialize(archiveStream, Me.iBedArt)
            Utility.Deserialize(archiveStream, Me.iBedSeite)
            Utility.Deserialize(archiveStream, Me.iAusfLamGew)
            Utility.Deserialize(archiveStream, Me.iAusfSch)
        Finally
            archiveStream.Flush()
            archiveStream.Close()
        End Try
    End Sub

#End Region

#Region " ISimpleCloneable "

    Public Function Clone() As TJFallgemein Implements ISimpleCloneable(Of TJFallgemein).Clone
        Return New TJFallgemein() With {
                .bDefault = Me.bDefault,
                .iBer = Me.iBer,
                .iEin = Me.iEin,
                .iSys = Me.iSys,
                .iSysAusf = Me.iSysAusf,
                .iBedArt = Me.iBedArt,
                .iBedSeite = Me.iBedSeite,
                .iAusfLamGew = Me.iAusfLamGew,
                .iAusfSch = Me.iAusfSch
                }
    End Function

    ''' <summary>
    ''' The leading 0 lets every field line share the same "+ Utility.SizeOf(...)" form. The total
    ''' is the capacity Serialize gives ArchiveStream, so each field written there needs a term
    ''' here.
    ''' </summary>
    Public Function SizeOf() As Integer Implements ITransformable.SizeOf
        Return 0 _
        + Utility.SizeOf(Me.bDefault) _
        + Utility.SizeOf(Me.iBer) _
        + Utility.SizeOf(Me.iEin) _
        + Utility.SizeOf(Me.iSys) _
        + Utility.SizeOf(Me.iSysAusf) _
        + Utility.SizeOf(Me.iBedArt) _
        + Utility.SizeOf(Me.iBedSeite) _
        + Utility.SizeOf(Me.iAusfLamGew) _
        + Utility.SizeOf(Me.iAusfSch)
    End Function

    Public Function Serialize() As Byte() Implements ITransformable.Serialize
        Dim archiveStream As New ArchiveStream(Me.SizeOf)
        ' Starts as Nothing only so it is assigned on every path. If a write throws, the exception
        ' leaves before Return, so a finished call hands back the ToArray result.
        Dim resultData As Byte() = Nothing
        Try
            archiveStream.WriteBytes(Utility.Serialize(Me.bDefault))
            archiveStream.WriteBytes(Utility.Serialize(Me.iBer))
            archiveStream.WriteBytes(Utility.Serialize(Me.iEin))
            archiveStream.WriteBytes(Utility.Serialize(Me.iSys))
            archiveStream.WriteBytes(Utility.Serialize(Me.iSysAusf))
            archiveStream.WriteBytes(Utility.Serialize(Me.iBedArt))
            archiveStream.WriteBytes(Utility.Serialize(Me.iBedSeite))
            archiveStream.WriteBytes(Utility.Serialize(Me.iAusfLamGew))
            archiveStream.WriteBytes(Utility.Serialize(Me.iAusfSch))
            ' Taken inside Try, while the stream is still open, because Finally closes the stream
            ' next.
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
