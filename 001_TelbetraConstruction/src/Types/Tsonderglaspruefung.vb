' Pairs a six-character FixedString with a nested Tsonderkriterien record and moves both to and
' from bytes through ArchiveStream and the Utility helpers. SizeOf, Serialize and Deserialize
' handle sKbez first and tPruefKrit second, and that shared order defines the byte layout. Clone
' builds a new instance from clones of both members, so edits to the copy leave the original
' alone.
Imports System
Imports System.IO
Imports System.Linq

Imports Telbetra.Construction.Text
Imports Telbetra.Framework.IO

Namespace Types
''' <summary>
''' Sonderfall Glaspruefung
''' </summary>
Public NotInheritable Class Tsonderglaspruefung
    Implements ISimpleCloneable(Of Tsonderglaspruefung), ITransformable

    Private m_sKbez As New FixedString(6)
    Private m_tPruefKrit As New Tsonderkriterien()

    Public Property sKbez As FixedString
        Get
            Return m_sKbez
        End Get
        Set(value As FixedString)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            ' Builds a new FixedString with this field's own length of 6 from the value, so the
            ' caller's instance is never the one stored.
            m_sKbez = New FixedString(m_sKbez.Length, value)
        End Set
    End Property

    Public Property tPruefKrit As Tsonderkriterien
        Get
            Return m_tPruefKrit
        End Get
        Set(value As Tsonderkriterien)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            ' The criteria record is stored by reference; only Clone gives a copy its own
            ' instance.
            m_tPruefKrit = value
        End Set
    End Property

    Public Sub Deserialize(transformation() As Byte) Implements ITransformable.Deserialize
        Dim archive As New ArchiveStream(transformation)
        Try
            ' sKbez
            Utility.Deserialize(archive, sKbez)
            ' tPruefKrit
            Utility.Deserialize(archive, tPruefKrit)
        Finally
            archive.Flush()
            archive.Close()
        End Try
    End Sub


    Public Function Clone() As Tsonderglaspruefung Implements ISimpleCloneable(Of Tsonderglaspruefung).Clone
        ' Tsonderkriterien.Clone copies all eight of its members, including a separate iSverh
        ' array, so the nested record is not shared.
        Return New Tsonderglaspruefung() With {.sKbez = Me.sKbez.Clone, .tPruefKrit = Me.tPruefKrit.Clone}
    End Function

#Region "Serialisieren/Deserialisieren"

    Public Function SizeOf() As Integer Implements ITransformable.SizeOf
        Dim iBytes As Integer = 0
        iBytes += Utility.SizeOf(Me.sKbez)
        iBytes += Utility.SizeOf(Me.tPruefKrit)
        Return iBytes
    End Function

    Public Function Serialize() As Byte() Implements ITransformable.Serialize
        Dim archive As New ArchiveStream(SizeOf())
        Dim bytes() As Byte = Nothing
        Try
            ' sKbez
            archive.WriteBytes(Utility.Serialize(Me.sKbez))
            ' tPruefKrit
            archive.WriteBytes(Utility.Serialize(Me.tPruefKrit))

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

    ''' <summary>
    ''' Field initializers already supply a blank six-character sKbez and a fresh Tsonderkriterien,
    ''' so nothing more is set here.
    ''' </summary>
    Public Sub New()

    End Sub

    Public Sub New(transformation() As Byte)
        Deserialize(transformation)
    End Sub

#End Region

End Class
End Namespace
