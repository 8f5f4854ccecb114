' Holds a record of a three-element Short array, a FixedStringCollection, a Char and a Short, and
' converts it to and from bytes through ArchiveStream and the Utility helpers. SizeOf, Serialize
' and Deserialize visit pnr, lage, roderl and vbptr in the same order, and that shared order
' defines the byte layout, so all three must change together. Clone gives a copy whose pnr array
' is separate from the original's.
Imports System
Imports System.IO
Imports System.Linq

Imports Telbetra.Construction.Text

Namespace Types
''' <summary>
''' Sonderfall Preisdatei
''' </summary>
Public NotInheritable Class Tsonderfallprs
    Implements ISimpleCloneable(Of Tsonderfallprs), ITransformable

    ''' <summary>
    ''' Upper bound 2 gives three elements, and the pnr setter keeps that count fixed.
    ''' </summary>
    Private m_pnr(2) As Short
    Private m_lage As New FixedStringCollection(2, 1)

    Public Property pnr As Short()
        Get
            Return m_pnr
        End Get
        Set(value As Short())
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            ' A two- or four-element array throws here; a matching one is copied into the existing
            ' array, so the getter returns the same array instance for the object's whole life.
            If m_pnr.Length <> value.Length Then
                Throw New ArgumentOutOfRangeException("value")
            End If
            Array.Copy(value, m_pnr, value.Length)
        End Set
    End Property

    Public Property lage As FixedStringCollection
        Get
            Return m_lage
        End Get
        Set(value As FixedStringCollection)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            ' Unlike pnr, the caller's collection object is stored itself rather than copied
            ' element by element.
            m_lage = value
        End Set
    End Property

    Public Property roderl As Char
    Public Property vbptr As Short

    Public Sub Deserialize(transformation() As Byte) Implements ITransformable.Deserialize
        Dim archive As New Telbetra.Framework.IO.ArchiveStream(transformation)

        ' Members are read in exactly the order Serialize writes them; any other order would put
        ' bytes into the wrong members.
        Try
            ' pnr
            Utility.Deserialize(archive, pnr)
            ' lage
            Utility.Deserialize(archive, lage)
            ' roderl
            Utility.Deserialize(archive, roderl)
            ' vbptr
            Utility.Deserialize(archive, vbptr)
        Finally
            archive.Flush()
            archive.Close()
        End Try
    End Sub


    Public Function Clone() As Tsonderfallprs Implements ISimpleCloneable(Of Tsonderfallprs).Clone
        Dim tClone As New Tsonderfallprs()
        ' Copies the element values into the clone's own three-element array, so the two objects
        ' never share pnr.
        Array.Copy(Me.pnr, tClone.pnr, Me.pnr.Length)
        tClone.lage = Me.lage.Clone
        tClone.roderl = Me.roderl
        tClone.vbptr = Me.vbptr
        Return tClone
    End Function

#Region "Serialisieren/Deserialisieren"

    Public Function SizeOf() As Integer Implements ITransformable.SizeOf
        Dim iBytes As Integer = 0
        iBytes += Utility.SizeOf(Me.pnr)
        iBytes += Utility.SizeOf(Me.lage)
        iBytes += Utility.SizeOf(Me.roderl)
        iBytes += Utility.SizeOf(Me.vbptr)
        Return iBytes
    End Function

    Public Function Serialize() As Byte() Implements ITransformable.Serialize
        Dim archive As New Telbetra.Framework.IO.ArchiveStream(SizeOf())
        Dim bytes() As Byte = Nothing
        Try
            ' pnr
            archive.WriteBytes(Utility.Serialize(Me.pnr))
            ' lage
            archive.WriteBytes(Utility.Serialize(Me.lage))
            ' roderl
            archive.WriteBytes(Utility.Serialize(Me.roderl))
            ' vbptr
            archive.WriteBytes(Utility.Serialize(Me.vbptr))

            ' The bytes are taken before the Finally block closes the archive.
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
        Utility.Initialize(Me.pnr, 0S)
    End Sub

    ''' <summary>
    ''' Field initializers run before this call, so pnr and lage already exist when Deserialize
    ''' fills them.
    ''' </summary>
    Public Sub New(transformation() As Byte)
        Deserialize(transformation)
    End Sub

#End Region

End Class
End Namespace
