' Holds one record of six members (two Char codes, two Short numbers and two Single values) that
' can be cloned and turned into bytes and back. Serialize builds an ArchiveStream with the total
' from SizeOf and writes the members in declaration order. Deserialize and the byte-array
' constructor read them back in that same order. The three member lists must change together.
Option Compare Binary
Option Explicit On
Option Infer On
Option Strict On

Imports Telbetra.Framework
Imports Telbetra.Framework.IO

Namespace Types

    Public NotInheritable Class TROLLansunten
        Implements ISimpleCloneable(Of TROLLansunten), ITransformable

        Public Sub New()

        End Sub

        ''' <summary>
        ''' Builds an instance from bytes written by Serialize.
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

        Public Property sKz() As Char
        Public Property iZwNr() As Short
        Public Property iPtrAnsUnten() As Short
        Public Property sFormel() As Char
        Public Property eKorrektur() As Single
        Public Property eSchnittwink() As Single

#Region " ISimpleCloneable - Methoden "

        ''' <summary>
        ''' All six members are value types, so this initializer produces a clone that shares
        ''' nothing with the original.
        ''' </summary>
        Public Function Clone() As TROLLansunten Implements ISimpleCloneable(Of TROLLansunten).Clone
            Return New TROLLansunten _
            With {
                .sKz = Me.sKz,
                .iZwNr = Me.iZwNr,
                .iPtrAnsUnten = Me.iPtrAnsUnten,
                .sFormel = Me.sFormel,
                .eKorrektur = Me.eKorrektur,
                .eSchnittwink = Me.eSchnittwink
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
        ''' Reads the members in Serialize's order. If a read throws, the Finally block still
        ''' flushes and closes the stream before the exception propagates.
        ''' </summary>
        Public Sub Deserialize(ByVal transformation As Byte()) _
        Implements ITransformable.Deserialize
            Dim archive As New ArchiveStream(transformation)
            Try
                Utility.Deserialize(archive, Me.sKz)
                Utility.Deserialize(archive, Me.iZwNr)
                Utility.Deserialize(archive, Me.iPtrAnsUnten)
                Utility.Deserialize(archive, Me.sFormel)
                Utility.Deserialize(archive, Me.eKorrektur)
                Utility.Deserialize(archive, Me.eSchnittwink)
            Finally
                archive.Flush()
                archive.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Sums the per-member sizes of exactly the six members Serialize writes; the total is
        ''' passed to the ArchiveStream constructor in Serialize.
        ''' </summary>
        Public Function SizeOf() As Integer _
        Implements ITransformable.SizeOf
            Return _
                0 _
                + Utility.SizeOf(Me.sKz) _
                + Utility.SizeOf(Me.iZwNr) _
                + Utility.SizeOf(Me.iPtrAnsUnten) _
                + Utility.SizeOf(Me.sFormel) _
                + Utility.SizeOf(Me.eKorrektur) _
                + Utility.SizeOf(Me.eSchnittwink)
        End Function

        ''' <summary>
        ''' Writes the six members back to back and captures the bytes with ToArray before the
        ''' Finally block closes the stream.
        ''' </summary>
        Public Function Serialize() As Byte() _
        Implements ITransformable.Serialize
            Dim archive As New ArchiveStream(Me.SizeOf())
            Try
                archive.WriteBytes(Utility.Serialize(Me.sKz))
                archive.WriteBytes(Utility.Serialize(Me.iZwNr))
                archive.WriteBytes(Utility.Serialize(Me.iPtrAnsUnten))
                archive.WriteBytes(Utility.Serialize(Me.sFormel))
                archive.WriteBytes(Utility.Serialize(Me.eKorrektur))
                archive.WriteBytes(Utility.Serialize(Me.eSchnittwink))

                Serialize = archive.ToArray()
            Finally
                archive.Flush()
                archive.Close()
            End Try
        End Function

#End Region ' #Region " ITransformable - Methoden "

    End Class

End Namespace
