' Stores a two-character code, a coordinate object, a centre point and a radius, and converts them
' to and from a byte array through ArchiveStream and the Utility helpers. Serialize sizes its
' stream from SizeOf and writes the five fields in a fixed order. Deserialize reads them back in
' that same order, so the three methods must list the fields identically. Clone gives a copy that
' shares neither the code nor the coordinate object with the original.
Imports Telbetra.Construction.Text
Imports Telbetra.Construction.Types
Imports Telbetra.Framework.IO

Namespace Types
Public NotInheritable Class mausrechteck
    Implements ISimpleCloneable(Of mausrechteck)
    Implements ITransformable

    'Grundwerte
    '----------
    Private Const s_Version As Integer = 1
    ''' <summary>
    ''' Field initializers run before either constructor body, so Deserialize always finds existing
    ''' ken and koord objects to read into.
    ''' </summary>
    Private m_ken As New FixedString(2)
    Private m_koord As New echtkoord
    Private m_mpx As Single
    Private m_mpy As Single
    Private m_radius As Single

#Region " Public Properties "

    Public Property ken() As FixedString
        Get
            Return m_ken
        End Get
        Set(ByVal value As FixedString)
            If value Is Nothing Then Throw New ArgumentNullException("value")

            ' The length is taken from the current field, which starts at 2, so every assigned
            ' code keeps that width.
            m_ken = New FixedString(m_ken.Length, value) ' Stellt den Fixed length sicher
        End Set
    End Property

    Public Property koord() As echtkoord
        Get
            Return m_koord
        End Get
        Set(ByVal value As echtkoord)
            If value Is Nothing Then Throw New ArgumentNullException("value")

            ' The coordinate is stored by reference, so a caller that keeps the passed object can
            ' still change this record's coordinate.
            m_koord = value
        End Set
    End Property

    Public Property mpx() As Single
        Get
            Return m_mpx
        End Get
        Set(ByVal value As Single)
            m_mpx = value
        End Set
    End Property

    Public Property mpy() As Single
        Get
            Return m_mpy
        End Get
        Set(ByVal value As Single)
            m_mpy = value
        End Set
    End Property

    Public Property radius() As Single
        Get
            Return m_radius
        End Get
        Set(ByVal value As Single)
            m_radius = value
        End Set
    End Property

#End Region

#Region " Constructors "

    Public Sub New()

    End Sub

    Public Sub New(ByVal transformation As Byte())
        Deserialize(transformation)
    End Sub

#End Region

#Region " ITransformable Interface "

    Public ReadOnly Property Version() As Integer Implements ITransformable.Version
        Get
            Return s_Version
        End Get
    End Property

    ''' <summary>
    ''' Reads ken, koord, mpx, mpy and radius in exactly the order Serialize writes them. Reordering
    ''' either method makes existing byte arrays read into the wrong fields.
    ''' </summary>
    Public Sub Deserialize(ByVal transformation As Byte()) Implements ITransformable.Deserialize
        Dim reader As New ArchiveStream(transformation)
        Try

            Utility.Deserialize(reader, ken)
            Utility.Deserialize(reader, koord)
            Utility.Deserialize(Of Single)(reader, mpx)
            Utility.Deserialize(Of Single)(reader, mpy)
            Utility.Deserialize(Of Single)(reader, radius)

        Finally
            ' This runs even when a read fails, so the stream is closed before the exception
            ' leaves the method.
            reader.Flush()
            reader.Close()
        End Try
    End Sub

#End Region

#Region " ISimpleCloneable Interface "

    Public Function Clone() As mausrechteck Implements ISimpleCloneable(Of mausrechteck).Clone
        Dim result As New mausrechteck

        ' Both reference-type fields are cloned, so the copy can be edited without touching this
        ' instance.
        result.ken = ken.Clone()
        result.koord = koord.Clone()
        result.mpx = mpx
        result.mpy = mpy
        result.radius = radius

        Return result
    End Function

#End Region

#Region " Other Public Methods "

    Public Function SizeOf() As Integer Implements ITransformable.SizeOf
        Dim size As Integer = 0

        size += Utility.SizeOf(ken)
        size += Utility.SizeOf(koord)
        size += Utility.SizeOf(Of Single)(mpx)
        size += Utility.SizeOf(Of Single)(mpy)
        size += Utility.SizeOf(Of Single)(radius)

        Return size
    End Function

    Public Function Serialize() As Byte() Implements ITransformable.Serialize
        ' Version is not written into the stream; the byte layout holds only the five field
        ' values.
        Dim writer As New ArchiveStream(SizeOf())
        Dim result As Byte() = Nothing

        Try
            writer.WriteBytes(Utility.Serialize(ken))
            writer.WriteBytes(Utility.Serialize(koord))
            writer.WriteBytes(Utility.Serialize(Of Single)(mpx))
            writer.WriteBytes(Utility.Serialize(Of Single)(mpy))
            writer.WriteBytes(Utility.Serialize(Of Single)(radius))
            result = writer.ToArray()

        Finally
            writer.Flush()
            writer.Close()
        End Try

        Return result
    End Function

#End Region

End Class
End Namespace
