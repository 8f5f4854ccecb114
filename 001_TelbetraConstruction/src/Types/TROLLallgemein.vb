' Holds one flat record of settings: six Short codes and indices, single-precision heights and
' offsets, two Char members, more Short members, and a fixed three-element Single array. Serialize
' first asks SizeOf for the summed size of every member and passes that total to a new
' ArchiveStream. It then appends each member's Utility.Serialize bytes in declaration order.
' Deserialize, also reached through the byte-array constructor, reads the members back in that
' same order. Clone builds a fresh instance and copies every member, copying the array element by
' element so the copy shares no storage with the original.
Option Compare Binary
Option Explicit On
Option Infer On
Option Strict On

Imports Telbetra.Framework
Imports Telbetra.Framework.IO

Namespace Types

    Public NotInheritable Class TROLLallgemein
        Implements ISimpleCloneable(Of TROLLallgemein), ITransformable

        ''' <summary>
        ''' Default construction passes the three-slot correction array and 0.0F to
        ''' Utility.Initialize. The byte-array constructor below skips this call and leaves the
        ''' array's contents to Deserialize.
        ''' </summary>
        Public Sub New()
            Utility.Initialize(Me.eKastenKorr, 0.0F)
        End Sub

        ''' <summary>
        ''' Builds an instance straight from bytes produced by Serialize. Deserialize reads them one
        ''' member after another, so they must have been written in this class's member order.
        ''' </summary>
        Public Sub New(ByVal transformation As Byte())
            Deserialize(transformation)
        End Sub

#Region " ITransformable - Eigenschaften "

        ''' <summary>
        ''' A constant, so every instance reports 1 through Version, whatever bytes it was read
        ''' from.
        ''' </summary>
        Private Const s_Version As Integer = 1

#End Region ' ITransformable - Eigenschaften

        Public Property iRolladenKz() As Short
        Public Property iPtrKastenSystem() As Short
        Public Property iPtrKasten() As Short
        Public Property iPtrPanzerSystem() As Short
        Public Property iPtrBedienSystem() As Short
        Public Property iBedienSeite() As Short
        Public Property eGurthoehe() As Single
        ''' <summary>
        ''' Backing store with a fixed length of 3 (indices 0 to 2). It is allocated once per
        ''' instance and never replaced, because the setter copies values into it rather than
        ''' swapping the reference.
        ''' </summary>
        Private m_eKastenKorr(0 To (3 - 1)) As Single
        ''' <summary>
        ''' The getter hands out the live array, so writing eKastenKorr(1) = 2.5F changes this
        ''' object directly. The setter rejects Nothing with ArgumentNullException and any length
        ''' other than 3 with ArgumentOutOfRangeException. For example, a 4-element array throws,
        ''' while a 3-element array has its values copied in and the caller keeps its own array.
        ''' </summary>
        Public Property eKastenKorr() As Single()
            Get
                Return m_eKastenKorr
            End Get
            Set
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If

                If (Me.m_eKastenKorr.Length <> value.Length) Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                Array.Copy(value, Me.m_eKastenKorr, value.Length)
            End Set
        End Property
        Public Property sKastenBezug() As Char
        Public Property sKastenBezug253() As Char
        Public Property eKastenhoehe253() As Single
        Public Property eEinstandKasten253() As Single
        Public Property ePanzerZugabe253() As Single
        Public Property eDiffKastenHoehe() As Single
        Public Property eDiffPanzerHoehe() As Single
        Public Property eEinstandKasten() As Single
        Public Property iEinstPtrKasten() As Short
        Public Property iLieferArtKasten() As Short

#Region " ISimpleCloneable - Methoden "

        ''' <summary>
        ''' All scalar members are value types, so plain assignment gives independent copies.
        ''' eKastenKorr is copied with Array.Copy into the three-slot array the new instance already
        ''' owns, so later edits to either object's array do not reach the other.
        ''' </summary>
        Public Function Clone() As TROLLallgemein Implements ISimpleCloneable(Of TROLLallgemein).Clone
            ' #Inv: Definitions-Hilfselement
            Dim result As TROLLallgemein = New TROLLallgemein()

            ' iRolladenKz
            result.iRolladenKz = Me.iRolladenKz
            ' iPtrKastenSystem
            result.iPtrKastenSystem = Me.iPtrKastenSystem
            ' iPtrKasten
            result.iPtrKasten = Me.iPtrKasten
            ' iPtrPanzerSystem
            result.iPtrPanzerSystem = Me.iPtrPanzerSystem
            ' iPtrBedienSystem
            result.iPtrBedienSystem = Me.iPtrBedienSystem
            ' iBedienSeite
            result.iBedienSeite = Me.iBedienSeite
            ' eGurthoehe
            result.eGurthoehe = Me.eGurthoehe
            ' eKastenKorr
            Array.Copy(Me.eKastenKorr, result.eKastenKorr, Me.eKastenKorr.Length)
            ' sKastenBezug
            result.sKastenBezug = Me.sKastenBezug
            ' sKastenBezug253
            result.sKastenBezug253 = Me.sKastenBezug253
            ' eKastenhoehe253
            result.eKastenhoehe253 = Me.eKastenhoehe253
            ' eEinstandKasten253
            result.eEinstandKasten253 = Me.eEinstandKasten253
            ' ePanzerZugabe253
            result.ePanzerZugabe253 = Me.ePanzerZugabe253
            ' eDiffKastenHoehe
            result.eDiffKastenHoehe = Me.eDiffKastenHoehe
            ' eDiffPanzerHoehe
            result.eDiffPanzerHoehe = Me.eDiffPanzerHoehe
            ' eEinstandKasten
            result.eEinstandKasten = Me.eEinstandKasten
            ' iEinstPtrKasten
            result.iEinstPtrKasten = Me.iEinstPtrKasten
            ' iLieferArtKasten
            result.iLieferArtKasten = Me.iLieferArtKasten

            ' #Inv: Rückgabe als Clone...
            Clone = result
        End Function

#End Region ' #Region " ISimpleCloneable - Methoden "

#Region " ITransformable - Methoden "

        ''' <summary>
        ''' Returns the class constant, not a value read from serialized data.
        ''' </summary>
        Public ReadOnly Property Version As Integer _
        Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        ''' <summary>
        ''' Opens an ArchiveStream over the given bytes and reads the members in exactly the order
        ''' Serialize writes them. Moving, adding or removing a line here without the matching
        ''' change in Serialize and SizeOf makes every later value land in the wrong member.
        ''' </summary>
        Public Sub Deserialize(ByVal transformation As Byte()) _
        Implements ITransformable.Deserialize
            Dim archive As New ArchiveStream(transformation)
            Try
                Utility.Deserialize(archive, Me.iRolladenKz)
                Utility.Deserialize(archive, Me.iPtrKastenSystem)
                Utility.Deserialize(archive, Me.iPtrKasten)
                Utility.Deserialize(archive, Me.iPtrPanzerSystem)
                Utility.Deserialize(archive, Me.iPtrBedienSystem)
                Utility.Deserialize(archive, Me.iBedienSeite)
                Utility.Deserialize(archive, Me.eGurthoehe)
                ' The correction array is read as one unit directly after eGurthoehe, matching its
                ' position in Serialize and SizeOf.
                Utility.Deserialize(archive, Me.eKastenKorr)
                Utility.Deserialize(archive, Me.sKastenBezug)
                Utility.Deserialize(archive, Me.sKastenBezug253)
                Utility.Deserialize(archive, Me.eKastenhoehe253)
                Utility.Deserialize(archive, Me.eEinstandKasten253)
                Utility.Deserialize(archive, Me.ePanzerZugabe253)
                Utility.Deserialize(archive, Me.eDiffKastenHoehe)
                Utility.Deserialize(archive, Me.eDiffPanzerHoehe)
                Utility.Deserialize(archive, Me.eEinstandKasten)
                Utility.Deserialize(archive, Me.iEinstPtrKasten)
                Utility.Deserialize(archive, Me.iLieferArtKasten)
            Finally
                ' Flush and Close run even when a read throws, so the stream is released on
                ' truncated or malformed input. The exception itself still propagates to the
                ' caller.
                archive.Flush()
                archive.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Adds up Utility.SizeOf for the same eighteen members, in the same order, that Serialize
        ''' writes. Serialize passes this total to the ArchiveStream constructor, so a member added
        ''' to Serialize but not here leaves the size short.
        ''' </summary>
        Public Function SizeOf() As Integer _
        Implements ITransformable.SizeOf
            Return _
                0 _
                + Utility.SizeOf(Me.iRolladenKz) _
                + Utility.SizeOf(Me.iPtrKastenSystem) _
                + Utility.SizeOf(Me.iPtrKasten) _
                + Utility.SizeOf(Me.iPtrPanzerSystem) _
                + Utility.SizeOf(Me.iPtrBedienSystem) _
                + Utility.SizeOf(Me.iBedienSeite) _
                + Utility.SizeOf(Me.eGurthoehe) _
                + Utility.SizeOf(Me.eKastenKorr) _
                + Utility.SizeOf(Me.sKastenBezug) _
                + Utility.SizeOf(Me.sKastenBezug253) _
                + Utility.SizeOf(Me.eKastenhoehe253) _
                + Utility.SizeOf(Me.eEinstandKasten253) _
                + Utility.SizeOf(Me.ePanzerZugabe253) _
                + Utility.SizeOf(Me.eDiffKastenHoehe) _
                + Utility.SizeOf(Me.eDiffPanzerHoehe) _
                + Utility.SizeOf(Me.eEinstandKasten) _
                + Utility.SizeOf(Me.iEinstPtrKasten) _
                + Utility.SizeOf(Me.iLieferArtKasten)
        End Function

        ''' <summary>
        ''' Writes each member's Utility.Serialize bytes back to back into an ArchiveStream built
        ''' with SizeOf. The byte sequence produced here is the layout Deserialize reads against.
        ''' </summary>
        Public Function Serialize() As Byte() _
        Implements ITransformable.Serialize
            Dim archive As New ArchiveStream(Me.SizeOf())
            Try
                archive.WriteBytes(Utility.Serialize(Me.iRolladenKz))
                archive.WriteBytes(Utility.Serialize(Me.iPtrKastenSystem))
                archive.WriteBytes(Utility.Serialize(Me.iPtrKasten))
                archive.WriteBytes(Utility.Serialize(Me.iPtrPanzerSystem))
                archive.WriteBytes(Utility.Serialize(Me.iPtrBedienSystem))
                archive.WriteBytes(Utility.Serialize(Me.iBedienSeite))
                archive.WriteBytes(Utility.Serialize(Me.eGurthoehe))
                archive.WriteBytes(Utility.Serialize(Me.eKastenKorr))
                archive.WriteBytes(Utility.Serialize(Me.sKastenBezug))
                archive.WriteBytes(Utility.Serialize(Me.sKastenBezug253))
                archive.WriteBytes(Utility.Serialize(Me.eKastenhoehe253))
                archive.WriteBytes(Utility.Serialize(Me.eEinstandKasten253))
                archive.WriteBytes(Utility.Serialize(Me.ePanzerZugabe253))
                archive.WriteBytes(Utility.Serialize(Me.eDiffKastenHoehe))
                archive.WriteBytes(Utility.Serialize(Me.eDiffPanzerHoehe))
                archive.WriteBytes(Utility.Serialize(Me.eEinstandKasten))
                archive.WriteBytes(Utility.Serialize(Me.iEinstPtrKasten))
                archive.WriteBytes(Utility.Serialize(Me.iLieferArtKasten))

                ' The array is captured with ToArray while the stream is still open, before the
                ' Finally block flushes and closes it.
                Serialize = archive.ToArray()
            Finally
                archive.Flush()
                archive.Close()
            End Try
        End Function

#End Region ' #Region " ITransformable - Methoden "

    End Class

End Namespace
