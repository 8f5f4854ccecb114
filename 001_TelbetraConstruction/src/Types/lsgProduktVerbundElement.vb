' Holds two groups of values, each made of a key of length 20, a text of length 100 and a Single,
' and converts the six values to a byte array and back. lsgProduktScheibe keeps nine of these in
' an array and passes that array to Utility for serializing, deserializing and cloning. This class
' writes its own members in declaration order into an ArchiveStream sized by SizeOf and reads them
' back in the same order.
Namespace Types
Public NotInheritable Class lsgProduktVerbundElement
    Implements ISimpleCloneable(Of lsgProduktVerbundElement), ITransformable

    Private m_sVbScheibeKey As Text.FixedString = New Text.FixedString(20)
    Private m_sVbScheibeBez As Text.FixedString = New Text.FixedString(100)
    ''' <summary>
    ''' Stored as a Single even though its neighbours are FixedStrings; it is the third value in the
    ''' byte layout.
    ''' </summary>
    Private m_sVbScheibeDicke As Single
    Private m_sVbStoffKey As Text.FixedString = New Text.FixedString(20)
    Private m_sVbStoffBez As Text.FixedString = New Text.FixedString(100)
    Private m_sVbStoffDicke As Single
    ''' <summary>
    ''' Only Version uses this value; the serialized bytes contain no version field.
    ''' </summary>
    Private Const s_Version As Integer = 1

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Expects bytes in the layout that Serialize writes.
    ''' </summary>
    Public Sub New(ByVal transformation() As Byte)
        Deserialize(transformation)
    End Sub

    Public Property sVbScheibeKey() As Text.FixedString
        Get
            Return m_sVbScheibeKey
        End Get
        Set(ByVal value As Text.FixedString)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            ' A new FixedString with the field's length of 20 is built from value, so the field
            ' keeps the length it was created with, whatever the length of the assigned
            ' FixedString.
            m_sVbScheibeKey = New Text.FixedString(m_sVbScheibeKey.Length, value)
        End Set
    End Property

    Public Property sVbScheibeBez() As Text.FixedString
        Get
            Return m_sVbScheibeBez
        End Get
        Set(ByVal value As Text.FixedString)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sVbScheibeBez = New Text.FixedString(m_sVbScheibeBez.Length, value)
        End Set
    End Property

    Public Property sVbScheibeDicke() As Single
        Get
            Return m_sVbScheibeDicke
        End Get
        Set(ByVal value As Single)
            m_sVbScheibeDicke = value
        End Set
    End Property

    Public Property sVbStoffKey() As Text.FixedString
        Get
            Return m_sVbStoffKey
        End Get
        Set(ByVal value As Text.FixedString)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sVbStoffKey = New Text.FixedString(m_sVbStoffKey.Length, value)
        End Set
    End Property

    Public Property sVbStoffBez() As Text.FixedString
        Get
            Return m_sVbStoffBez
        End Get
        Set(ByVal value As Text.FixedString)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sVbStoffBez = New Text.FixedString(m_sVbStoffBez.Length, value)
        End Set
    End Property

    Public Property sVbStoffDicke() As Single
        Get
            Return m_sVbStoffDicke
        End Get
        Set(ByVal value As Single)
            m_sVbStoffDicke = value
        End Set
    End Property

    Public ReadOnly Property Version() As Integer Implements ITransformable.Version
        Get
            Return s_Version
        End Get
    End Property

    Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
        Dim stream As Framework.IO.ArchiveStream = New Framework.IO.ArchiveStream(transformation)
        Try
            ' Reads the six values in the order Serialize writes them: key, text and Single, then
            ' the same three for the second group.
            Utility.Deserialize(stream, sVbScheibeKey)
            Utility.Deserialize(stream, sVbScheibeBez)
            Utility.Deserialize(stream, sVbScheibeDicke)
            Utility.Deserialize(stream, sVbStoffKey)
            Utility.Deserialize(stream, sVbStoffBez)
            Utility.Deserialize(stream, sVbStoffDicke)
        Finally
            stream.Flush()
            stream.Close()
        End Try
    End Sub

    Public Function Clone() As lsgProduktVerbundElement Implements ISimpleCloneable(Of lsgProduktVerbundElement).Clone
        ' Starts from a fresh instance and assigns through the setters, so the clone gets its own
        ' FixedString objects with the usual lengths.
        Dim result As lsgProduktVerbundElement = New lsgProduktVerbundElement()
        result.sVbScheibeKey = sVbScheibeKey.Clone
        result.sVbScheibeBez = sVbScheibeBez.Clone
        result.sVbScheibeDicke = sVbScheibeDicke
        result.sVbStoffKey = sVbStoffKey.Clone
        result.sVbStoffBez = sVbStoffBez.Clone
        result.sVbStoffDicke = sVbStoffDicke
        Return result
    End Function

    Public Function SizeOf() As Integer Implements ITransformable.SizeOf
        ' Sums the same six members that Serialize writes; Serialize uses this total to size its
        ' stream.
        Return 0 + Utility.SizeOf(sVbScheibeKey) + Utility.SizeOf(sVbScheibeBez) + Utility.SizeOf(sVbScheibeDicke) +
        Utility.SizeOf(sVbStoffKey) + Utility.SizeOf(sVbStoffBez) + Utility.SizeOf(sVbStoffDicke)
    End Function

    Public Function Serialize() As Byte() Implements ITransformable.Serialize
        Dim stream As Framework.IO.ArchiveStream = New Framework.IO.ArchiveStream(SizeOf)
        Dim result() As Byte = Nothing
        Try
            stream.WriteBytes(Utility.Serialize(sVbScheibeKey))
            stream.WriteBytes(Utility.Serialize(sVbScheibeBez))
            stream.WriteBytes(Utility.Serialize(sVbScheibeDicke))
            stream.WriteBytes(Utility.Serialize(sVbStoffKey))
            stream.WriteBytes(Utility.Serialize(sVbStoffBez))
            stream.WriteBytes(Utility.Serialize(sVbStoffDicke))
            ' Reached only after all six writes; the Finally block closes the stream on success
            ' and on error.
            result = stream.ToArray
        Finally
            stream.Flush()
            stream.Close()
        End Try
        Return result
    End Function
End Class
End Namespace
