' Keeps a key of type Byte14 and a fixed block of ten Byte60 text entries, and turns them into
' bytes and back with ArchiveStream and Utility. SizeOf, Serialize and Deserialize all handle schl
' first and then the whole text array. The written layout is therefore the key followed by the ten
' entries.
Imports Telbetra.Framework.IO

Namespace Types
Public NotInheritable Class meldungen
    Implements ISimpleCloneable(Of meldungen)
    Implements ITransformable

    'Grundwerte
    '----------
    Private Const s_Version As Integer = 1
    Private m_schl As New Byte14
    ''' <summary>
    ''' The upper bound of 9 gives ten elements (0 to 9), and the text setter relies on exactly this
    ''' length.
    ''' </summary>
    Private m_text(9) As Byte60

#Region " Public Properties "

    Public Property schl() As Byte14
        Get
            Return m_schl
        End Get
        Set(ByVal value As Byte14)
            If value Is Nothing Then Throw New ArgumentNullException("value")

            m_schl = value
        End Set
    End Property

    Public Property text() As Byte60()
        Get
            Return m_text
        End Get
        Set(ByVal value As Byte60())
            If value Is Nothing Then Throw New ArgumentNullException("value")
            ' Elements are copied into the existing array rather than replacing it. A nine- or
            ' eleven-element array is rejected here, so the field keeps exactly ten slots.
            If m_text.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")

            Array.Copy(value, m_text, value.Length)
        End Set
    End Property

#End Region

#Region " Constructors "

    Public Sub New()
        ' Runs on the ten-element array created by the field initializer, before any caller sees
        ' the object.
        Utility.Initialize(Of Byte60)(text)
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

    Public Sub Deserialize(ByVal transformation As Byte()) Implements ITransformable.Deserialize
        Dim reader As New ArchiveStream(transformation)
        Try

            Utility.Deserialize(reader, schl)
            Utility.Deserialize(reader, text)

        Finally
            reader.Flush()
            reader.Close()
        End Try
    End Sub

#End Region

#Region " ISimpleCloneable Interface "

    Public Function Clone() As meldungen Implements ISimpleCloneable(Of meldungen).Clone
        Dim result As New meldungen

        result.schl = schl.Clone()
        ' The result already owns its own ten-element array from its constructor, so entries are
        ' transferred into it instead of sharing this instance's array.
        Utility.Clone(Of Byte60)(text, result.text)

        Return result
    End Function

#End Region

#Region " Other Public Methods "

    Public Function SizeOf() As Integer Implements ITransformable.SizeOf
        Dim size As Integer = 0

        size += Utility.SizeOf(schl)
        size += Utility.SizeOf(text)

        Return size
    End Function

    Public Function Serialize() As Byte() Implements ITransformable.Serialize
        Dim writer As New ArchiveStream(SizeOf())
        Dim result As Byte() = Nothing

        Try
            writer.WriteBytes(Utility.Serialize(schl))
            writer.WriteBytes(Utility.Serialize(text))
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
