' Holds a criteria record of three Shorts, two Chars, a three-element Short array, a Single and a
' six-character FixedString, and serializes it through ArchiveStream and the Utility helpers.
' SizeOf, Serialize and Deserialize each handle the eight members in the same sequence, iZulBreite
' through sFolgeGlas, so adding or moving a member means changing all three in step.
' Tsonderglaspruefung embeds one instance, so this layout is also part of that record's bytes.
' Clone returns a copy with its own array and FixedString.
Imports System
Imports System.IO
Imports System.Linq

Imports Telbetra.Construction.Text
Imports Telbetra.Framework.IO

Namespace Types
''' <summary>
''' Sonderkriterien
''' </summary>
Public NotInheritable Class Tsonderkriterien
    Implements ISimpleCloneable(Of Tsonderkriterien), ITransformable

    ''' <summary>
    ''' Upper bound 2 gives three elements, and the iSverh setter keeps that count.
    ''' </summary>
    Private m_iSverh(2) As Short
    Private m_sFolgeGlas As New FixedString(6)

    Public Property iZulBreite As Short
    Public Property iZulHoehe As Short
    Public Property iMaxSzr As Short
    Public Property sStrukV As Char
    Public Property sStrukSch As Char

    Public Property iSverh As Short()
        Get
            Return m_iSverh
        End Get
        Set(value As Short())
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            ' A wrong-length array, for example two elements, throws here; a correct one is copied
            ' into the existing array, so the reference the getter returns never changes.
            If m_iSverh.Length <> value.Length Then
                Throw New ArgumentOutOfRangeException("value")
            End If
            Array.Copy(value, m_iSverh, value.Length)
        End Set
    End Property

    Public Property eOberfl As Single

    Public Property sFolgeGlas As FixedString
        Get
            Return m_sFolgeGlas
        End Get
        Set(value As FixedString)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            ' Recreates the FixedString at the field's length of 6 instead of keeping the caller's
            ' object.
            m_sFolgeGlas = New FixedString(m_sFolgeGlas.Length, value)
        End Set
    End Property

    Public Sub Deserialize(transformation() As Byte) Implements ITransformable.Deserialize
        Dim archive As New ArchiveStream(transformation)

        ' Members are read in the exact order Serialize writes them; reading in any other order
        ' would put bytes into the wrong members.
        Try
            ' iZulBreite
            Utility.Deserialize(archive, iZulBreite)
            ' iZulHoehe
            Utility.Deserialize(archive, iZulHoehe)
            ' iMaxSzr
            Utility.Deserialize(archive, iMaxSzr)
            ' sStrukV
            Utility.Deserialize(archive, sStrukV)
            ' sStrukSch
            Utility.Deserialize(archive, sStrukSch)
            ' iSverh
            Utility.Deserialize(archive, iSverh)
            ' eOberfl
            Utility.Deserialize(archive, eOberfl)
            ' sFolgeGlas
            Utility.Deserialize(archive, sFolgeGlas)
        Finally
            archive.Flush()
            archive.Close()
        End Try
    End Sub


    Public Function Clone() As Tsonderkriterien Implements ISimpleCloneable(Of Tsonderkriterien).Clone
        Dim tClone As New Tsonderkriterien()
        tClone.iZulBreite = Me.iZulBreite
        tClone.iZulHoehe = Me.iZulHoehe
        tClone.iMaxSzr = Me.iMaxSzr
        tClone.sStrukV = Me.sStrukV
        tClone.sStrukSch = Me.sStrukSch
        ' Copies the array contents, so the clone's iSverh is independent of this one.
        Array.Copy(Me.iSverh, tClone.iSverh, Me.iSverh.Length)
        tClone.eOberfl = Me.eOberfl
        tClone.sFolgeGlas = Me.sFolgeGlas.Clone
        Return tClone
    End Function

#Region "Serialisieren/Deserialisieren"

    Public Function SizeOf() As Integer Implements ITransformable.SizeOf
        Dim iBytes As Integer = 0
        iBytes += Utility.SizeOf(Me.iZulBreite)
        iBytes += Utility.SizeOf(Me.iZulHoehe)
        iBytes += Utility.SizeOf(Me.iMaxSzr)
        iBytes += Utility.SizeOf(Me.sStrukV)
        iBytes += Utility.SizeOf(Me.sStrukSch)
        iBytes += Utility.SizeOf(Me.iSverh)
        iBytes += Utility.SizeOf(Me.eOberfl)
        ' The total must cover every member Serialize writes, because the archive there is created
        ' with this count.
        iBytes += Utility.SizeOf(Me.sFolgeGlas)
        Return iBytes
    End Function

    Public Function Serialize() As Byte() Implements ITransformable.Serialize
        Dim archive As New ArchiveStream(SizeOf())
        Dim bytes() As Byte = Nothing
        Try
            ' iZulBreite
            archive.WriteBytes(Utility.Serialize(Me.iZulBreite))
            ' iZulHoehe
            archive.WriteBytes(Utility.Serialize(Me.iZulHoehe))
            ' iMaxSzr
            archive.WriteBytes(Utility.Serialize(Me.iMaxSzr))
            ' sStrukV
            archive.WriteBytes(Utility.Serialize(Me.sStrukV))
            ' sStrukSch
            archive.WriteBytes(Utility.Serialize(Me.sStrukSch))
            ' iSverh
            archive.WriteBytes(Utility.Serialize(Me.iSverh))
            ' eOberfl
            archive.WriteBytes(Utility.Serialize(Me.eOberfl))
            ' sFolgeGlas
            archive.WriteBytes(Utility.Serialize(Me.sFolgeGlas))

            bytes = archive.ToArray
        Finally
            archive.Flush()
            archive.Close()
        End Try
        Return bytes
    End Function

    Private Const s_Version As Integer = 1
    Public ReadOnly Property Version As Integer Implements ITransformable.Version
        Get
            Return s_Version
        End Get
    End Property

    Public Sub New()
        ' Only the parameterless constructor passes iSverh to Utility.Initialize; the byte-array
        ' constructor relies on Deserialize to fill it.
        Utility.Initialize(Me.iSverh, 0S)
    End Sub

    Public Sub New(transformation() As Byte)
        Deserialize(transformation)
    End Sub

#End Region

End Class
End Namespace
