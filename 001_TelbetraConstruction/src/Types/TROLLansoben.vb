' Holds one record of nine members (Char codes, Short indices and Single corrections) that can be
' copied with Clone and converted to and from bytes. Serialize builds an ArchiveStream with the
' total from SizeOf and writes the members in declaration order. Deserialize, also reached through
' the byte-array constructor, reads them back in that same order. The member lists in SizeOf,
' Serialize and Deserialize must stay in step, since the values follow one another in the bytes.
Option Compare Binary
Option Explicit On
Option Infer On
Option Strict On

Imports Telbetra.Framework
Imports Telbetra.Framework.IO

Namespace Types

    Public NotInheritable Class TROLLansoben
        Implements ISimpleCloneable(Of TROLLansoben), ITransformable

        ''' <summary>
        ''' Leaves every member at its default: a zero Char, 0 or 0.0F.
        ''' </summary>
        Public Sub New()

        End Sub

        ''' <summary>
        ''' Fills the new instance from bytes written by Serialize, read in member order.
        ''' </summary>
        Public Sub New(ByVal transformation As Byte())
            Deserialize(transformation)
        End Sub

#Region " ITransformable - Eigenschaften "

        ''' <summary>
        ''' A constant, so Version reports 1 for every instance regardless of its data.
        ''' </summary>
        Private Const s_Version As Integer = 1

#End Region ' ITransformable - Eigenschaften

        Public Property sKz() As Char
        Public Property iZwNr() As Short
        Public Property iPtrAnsOben() As Short
        Public Property sFormel() As Char
        Public Property eKorrektur() As Single
        Public Property sFormelFl() As Char
        Public Property eKorrFl() As Single
        Public Property sFormelAb() As Char
        Public Property eKorrAb() As Single

#Region " ISimpleCloneable - Methoden "

        ''' <summary>
        ''' Every member is a value type, so the object initializer yields a fully independent copy.
        ''' The initializer assignments run after the empty constructor.
        ''' </summary>
        Public Function Clone() As TROLLansoben Implements ISimpleCloneable(Of TROLLansoben).Clone
            Return New TROLLansoben _
            With {
                .sKz = Me.sKz,
                .iZwNr = Me.iZwNr,
                .iPtrAnsOben = Me.iPtrAnsOben,
                .sFormel = Me.sFormel,
                .eKorrektur = Me.eKorrektur,
                .sFormelFl = Me.sFormelFl,
                .eKorrFl = Me.eKorrFl,
                .sFormelAb = Me.sFormelAb,
                .eKorrAb = Me.eKorrAb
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
        ''' Reads the nine members in the order Serialize writes them. Flush and Close in Finally
        ''' run even if a read fails, and the exception still reaches the caller.
        ''' </summary>
        Public Sub Deserialize(ByVal transformation As Byte()) _
        Implements ITransformable.Deserialize
            Dim archive As New ArchiveStream(transformation)
            Try
                Utility.Deserialize(archive, Me.sKz)
                Utility.Deserialize(archive, Me.iZwNr)
                Utility.Deserialize(archive, Me.iPtrAnsOben)
                Utility.Deserialize(archive, Me.sFormel)
                Utility.Deserialize(archive, Me.eKorrektur)
                Utility.Deserialize(archive, Me.sFormelFl)
                Utility.Deserialize(archive, Me.eKorrFl)
                Utility.Deserialize(archive, Me.sFormelAb)
                Utility.Deserialize(archive, Me.eKorrAb)
            Finally
                archive.Flush()
                archive.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Sum of Utility.SizeOf over the same nine members Serialize writes; Serialize passes this
        ''' total to the ArchiveStream constructor.
        ''' </summary>
        Public Function SizeOf() As Integer _
        Implements ITransformable.SizeOf
            Return _
                0 _
                + Utility.SizeOf(Me.sKz) _
                + Utility.SizeOf(Me.iZwNr) _
                + Utility.SizeOf(Me.iPtrAnsOben) _
                + Utility.SizeOf(Me.sFormel) _
                + Utility.SizeOf(Me.eKorrektur) _
                + Utility.SizeOf(Me.sFormelFl) _
                + Utility.SizeOf(Me.eKorrFl) _
                + Utility.SizeOf(Me.sFormelAb) _
                + Utility.SizeOf(Me.eKorrAb)
        End Function

        ''' <summary>
        ''' Writes the members back to back. The bytes are captured with ToArray before the stream
        ''' is flushed and closed in Finally.
        ''' </summary>
        Public Function Serialize() As Byte() _
        Implements ITransformable.Serialize
            Dim archive As New ArchiveStream(Me.SizeOf())
            Try
                archive.WriteBytes(Utility.Serialize(Me.sKz))
                archive.WriteBytes(Utility.Serialize(Me.iZwNr))
                archive.WriteBytes(Utility.Serialize(Me.iPtrAnsOben))
                archive.WriteBytes(Utility.Serialize(Me.sFormel))
                archive.WriteBytes(Utility.Serialize(Me.eKorrektur))
                archive.WriteBytes(Utility.Serialize(Me.sFormelFl))
                archive.WriteBytes(Utility.Serialize(Me.eKorrFl))
                archive.WriteBytes(Utility.Serialize(Me.sFormelAb))
                archive.WriteBytes(Utility.Serialize(Me.eKorrAb))

                Serialize = archive.ToArray()
            Finally
                archive.Flush()
                archive.Close()
            End Try
        End Function

#End Region ' #Region " ITransformable - Methoden "

    End Class

End Namespace
