' Holds a descriptor of nine fields, plain bytes and nested objects, and turns it into a byte
' series and back. Serialize takes its starting stream size from SizeOf and writes profart,
' profnr, formel, sKz, iEinheitenNr, yWinkel, yLage, eBreite and sFormelErw in that order.
' Deserialize reads them back in the same order into the objects created by the field
' initializers, and the byte-array constructor runs that read straight after those initializers.
' Clone copies each plain byte and clones each nested object. The three serialization methods must
' keep one field order, since that order is the byte layout.
#Region "Imports"

Imports Telbetra
Imports Telbetra.Framework.IO
Imports Telbetra.Framework.Math
#End Region

Namespace Types
    ''' <summary>
    ''' Deskriptor für Profilzusatzangaben
    ''' </summary>
    Public NotInheritable Class UMbldzusatzprofilX
        Implements ISimpleCloneable(Of UMbldzusatzprofilX)
        Implements ITransformable

#Region "Fields"
        Private Const s_Version As Integer = 1
#End Region

#Region "Ctor & finalizer"

        ''' <summary>
        ''' Initializes a new instance of the <see cref="UMbldzusatzprofilX" /> class.
        ''' </summary>
        Public Sub New()
        End Sub

        ''' <summary>
        ''' Initializes a new instance of the <see cref="UMbldzusatzprofilX" /> class.
        ''' </summary>
        Public Sub New(transformation As Byte())
            ' The nested objects already exist from their initializers, so Deserialize fills them
            ' rather than creating them.
            Deserialize(transformation)
        End Sub
#End Region

#Region "Public Properties"

        ''' <summary>
        ''' A plain byte with no range check, read and written on its own through Utility.
        ''' </summary>
        Private m_profart As Byte
        Public Property profart As Byte
            Get
                Return m_profart
            End Get
            Set(value As Byte)
                m_profart = value
            End Set
        End Property

        ''' <summary>
        ''' Never Nothing: the initializer creates it and the setter rejects Nothing, the same as
        ''' every nested field in this class. The setter keeps the passed reference, so two
        ''' descriptors given one instance share it until one is cloned.
        ''' </summary>
        Private m_profnr As New Byte11X()
        Public Property profnr As Byte11X
            Get
                Return m_profnr
            End Get
            Set(value As Byte11X)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_profnr = value
            End Set
        End Property

        ''' <summary>
        ''' The getter returns the held instance, so changes made through it alter this descriptor
        ''' and its next Serialize output.
        ''' </summary>
        Private m_formel As New Byte30X()
        Public Property formel As Byte30X
            Get
                Return m_formel
            End Get
            Set(value As Byte30X)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_formel = value
            End Set
        End Property

        Private m_sKz As Byte
        Public Property sKz As Byte
            Get
                Return m_sKz
            End Get
            Set(value As Byte)
                m_sKz = value
            End Set
        End Property

        Private m_iEinheitenNr As New Byte2()
        Public Property iEinheitenNr As Byte2
            Get
                Return m_iEinheitenNr
            End Get
            Set(value As Byte2)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_iEinheitenNr = value
            End Set
        End Property

        Private m_yWinkel As Byte
        Public Property yWinkel As Byte
            Get
                Return m_yWinkel
            End Get
            Set(value As Byte)
                m_yWinkel = value
            End Set
        End Property

        Private m_yLage As Byte
        Public Property yLage As Byte
            Get
                Return m_yLage
            End Get
            Set(value As Byte)
                m_yLage = value
            End Set
        End Property

        Private m_eBreite As New Byte4()
        Public Property eBreite As Byte4
            Get
                Return m_eBreite
            End Get
            Set(value As Byte4)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_eBreite = value
            End Set
        End Property

        ''' <summary>
        ''' The last field in the layout; anything added after it needs matching steps in SizeOf,
        ''' Serialize, Deserialize and Clone.
        ''' </summary>
        Private m_sFormelErw As New Byte70X()
        Public Property sFormelErw As Byte70X
            Get
                Return m_sFormelErw
            End Get
            Set(value As Byte70X)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_sFormelErw = value
            End Set
        End Property
#End Region

#Region "ITransformable"

        Public ReadOnly Property Version As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        ''' <summary>
        ''' The stream is read sequentially, so each call here takes the bytes right after those of
        ''' the previous field.
        ''' </summary>
        Public Sub Deserialize(transformation() As Byte) Implements ITransformable.Deserialize
            Dim stream As New ArchiveStream(transformation)
            Try
                Utility.Deserialize(Of Byte)(stream, Me.profart)
                ' The cast result cannot be assigned, so the read has to update the existing
                ' profnr object in place.
                Utility.Deserialize(stream, DirectCast(Me.profnr, ITransformable))
                Utility.Deserialize(stream, DirectCast(Me.formel, ITransformable))
                Utility.Deserialize(Of Byte)(stream, Me.sKz)
                Utility.Deserialize(stream, DirectCast(Me.iEinheitenNr, ITransformable))
                Utility.Deserialize(Of Byte)(stream, Me.yWinkel)
                Utility.Deserialize(Of Byte)(stream, Me.yLage)
                Utility.Deserialize(stream, DirectCast(Me.eBreite, ITransformable))
                ' A failure in any read leaves the earlier fields already overwritten with the
                ' values read so far.
                Utility.Deserialize(stream, DirectCast(Me.sFormelErw, ITransformable))
            Finally
                ' Closes the stream whether the reads succeed or throw; an exception still reaches
                ' the caller.
                stream.Flush()
                stream.Close()
            End Try
        End Sub

#End Region

        Public Function Clone() As UMbldzusatzprofilX Implements ISimpleCloneable(Of UMbldzusatzprofilX).Clone
            ' Nested objects are cloned so that the new descriptor shares none of them with this
            ' one.
            Return New UMbldzusatzprofilX() With {
                    .profart = Me.profart,
                    .profnr = Me.profnr.Clone(),
                    .formel = Me.formel.Clone(),
                    .sKz = Me.sKz,
                    .iEinheitenNr = Me.iEinheitenNr.Clone(),
                    .yWinkel = Me.yWinkel,
                    .yLage = Me.yLage,
                    .eBreite = Me.eBreite.Clone(),
                    .sFormelErw = Me.sFormelErw.Clone()
                    }
        End Function

        ''' <summary>
        ''' Gibt die Anzahl von Bytes zurück, die für die Serialisierung benötigt werden.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            ' Its total sets the starting size of the stream in Serialize, so the two methods must
            ' list the same fields.
            Return 0 +
                Utility.SizeOf(Me.profart) +
                Utility.SizeOf(DirectCast(Me.profnr, ITransformable)) +
                Utility.SizeOf(DirectCast(Me.formel, ITransformable)) +
                Utility.SizeOf(Me.sKz) +
                Utility.SizeOf(DirectCast(Me.iEinheitenNr, ITransformable)) +
                Utility.SizeOf(Me.yWinkel) +
                Utility.SizeOf(Me.yLage) +
                Utility.SizeOf(DirectCast(Me.eBreite, ITransformable)) +
                Utility.SizeOf(DirectCast(Me.sFormelErw, ITransformable))
        End Function

        ''' <summary>
        ''' Erzeugt eine Byte-Serie, die den Inhalt dieser Klasse repräsentiert.
        ''' </summary>
        Public Function Serialize() As Byte() Implements ITransformable.Serialize

            ' Starts with the size SizeOf computes, before any field is written.
            Dim stream As New ArchiveStream(Me.SizeOf())
            Dim transformation As Byte() = Nothing

            Try

                stream.WriteBytes(Utility.Serialize(Me.profart))
                stream.WriteBytes(Utility.Serialize(DirectCast(Me.profnr, ITransformable)))
                stream.WriteBytes(Utility.Serialize(DirectCast(Me.formel, ITransformable)))
                stream.WriteBytes(Utility.Serialize(Me.sKz))
                stream.WriteBytes(Utility.Serialize(DirectCast(Me.iEinheitenNr, ITransformable)))
                stream.WriteBytes(Utility.Serialize(Me.yWinkel))
                stream.WriteBytes(Utility.Serialize(Me.yLage))
                stream.WriteBytes(Utility.Serialize(DirectCast(Me.eBreite, ITransformable)))
                ' Written last, matching its place in Deserialize.
                stream.WriteBytes(Utility.Serialize(DirectCast(Me.sFormelErw, ITransformable)))

                transformation = stream.ToArray()

            Finally
                stream.Flush()
                stream.Close()
            End Try

            ' Returned only after every write has succeeded; on an exception nothing is returned.
            Return transformation
        End Function
    End Class
End Namespace
