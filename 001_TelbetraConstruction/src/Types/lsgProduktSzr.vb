' Holds a record of four fixed-length text fields (lengths 20, 100, 150 and 20), two Single values
' and a Short change marker, and converts it to a byte array and back. Serialize writes the seven
' members in declaration order into an ArchiveStream sized by SizeOf, and Deserialize reads them
' back in the same order. Clone copies the members one by one. SizeOf, Serialize, Deserialize and
' Clone must always be changed together.
Namespace Types
Public NotInheritable Class lsgProduktSzr
    Implements ISimpleCloneable(Of lsgProduktSzr), ITransformable

    Private m_sKey As Text.FixedString = New Text.FixedString(20)
    Private m_sBez As Text.FixedString = New Text.FixedString(100)
    Private m_sText As Text.FixedString = New Text.FixedString(150)
    Private m_sPreisGruppe As Text.FixedString = New Text.FixedString(20)
    Private m_eDicke As Single 'Dicke
    Private m_eCbm As Single
    Private m_iChanged As Int16 'Wurde das Produkt in seinen Grunddaten verändert? (Texte, Preis, etc.)
    ''' <summary>
    ''' Only Version reports this value; Serialize does not write it into the bytes.
    ''' </summary>
    Private Const s_Version As Integer = 1

    ''' <summary>
    ''' Needs no setup, because the text fields have field initializers and the numeric fields
    ''' default to zero.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Fills the record from bytes laid out the way Serialize writes them.
    ''' </summary>
    Public Sub New(ByVal transformation() As Byte)
        Deserialize(transformation)
    End Sub

    Public Property sKey() As Text.FixedString
        Get
            Return m_sKey
        End Get
        Set(ByVal value As Text.FixedString)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            ' The field keeps its length of 20 whatever the length of value; the other text
            ' setters follow the same pattern with their own lengths.
            m_sKey = New Text.FixedString(m_sKey.Length, value)
        End Set
    End Property

    Public Property sBez() As Text.FixedString
        Get
            Return m_sBez
        End Get
        Set(ByVal value As Text.FixedString)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sBez = New Text.FixedString(m_sBez.Length, value)
        End Set
    End Property

    Public Property sText() As Text.FixedString
        Get
            Return m_sText
        End Get
        Set(ByVal value As Text.FixedString)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sText = New Text.FixedString(m_sText.Length, value)
        End Set
    End Property

    Public Property sPreisGruppe() As Text.FixedString
        Get
            Return m_sPreisGruppe
        End Get
        Set(ByVal value As Text.FixedString)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sPreisGruppe = New Text.FixedString(m_sPreisGruppe.Length, value)
        End Set
    End Property

    Public Property eDicke() As Single
        Get
            Return m_eDicke
        End Get
        Set(ByVal value As Single)
            m_eDicke = value
        End Set
    End Property

    Public Property eCbm() As Single
        Get
            Return m_eCbm
        End Get
        Set(ByVal value As Single)
            m_eCbm = value
        End Set
    End Property

    Public Property iChanged() As Short
        Get
            Return m_iChanged
        End Get
        Set(ByVal value As Short)
            m_iChanged = value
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
            ' The read order must match the write order in Serialize. eCbm follows eDicke, and
            ' both are Singles of the same size, so swapping the two lines would silently exchange
            ' their values without any error.
            Utility.Deserialize(stream, sKey)
            Utility.Deserialize(stream, sBez)
            Utility.Deserialize(stream, sText)
            Utility.Deserialize(stream, sPreisGruppe)
            Utility.Deserialize(stream, eDicke)
            Utility.Deserialize(stream, eCbm)
            Utility.Deserialize(stream, iChanged)
        Finally
            stream.Flush()
            stream.Close()
        End Try
    End Sub

    Public Function Clone() As lsgProduktSzr Implements ISimpleCloneable(Of lsgProduktSzr).Clone
        ' The text fields receive cloned FixedStrings wrapped again by the setters, while the
        ' Single and Short values are copied by value.
        Dim result As lsgProduktSzr = New lsgProduktSzr()
        result.sKey = sKey.Clone
        result.sBez = sBez.Clone
        result.sText = sText.Clone
        result.sPreisGruppe = sPreisGruppe.Clone
        result.eDicke = eDicke
        result.eCbm = eCbm
        result.iChanged = iChanged
        Return result
    End Function

    Public Function SizeOf() As Integer Implements ITransformable.SizeOf
        ' Must cover the same seven members as Serialize, because Serialize uses this sum when it
        ' creates its stream.
        Return 0 + Utility.SizeOf(sKey) + Utility.SizeOf(sBez) + Utility.SizeOf(sText) + Utility.SizeOf(sPreisGruppe) +
        Utility.SizeOf(eDicke) + Utility.SizeOf(eCbm) + Utility.SizeOf(iChanged)
    End Function

    Public Function Serialize() As Byte() Implements ITransformable.Serialize
        Dim stream As Framework.IO.ArchiveStream = New Framework.IO.ArchiveStream(SizeOf)
        Dim result() As Byte = Nothing
        Try
            stream.WriteBytes(Utility.Serialize(sKey))
            stream.WriteBytes(Utility.Serialize(sBez))
            stream.WriteBytes(Utility.Serialize(sText))
            stream.WriteBytes(Utility.Serialize(sPreisGruppe))
            stream.WriteBytes(Utility.Serialize(eDicke))
            stream.WriteBytes(Utility.Serialize(eCbm))
            stream.WriteBytes(Utility.Serialize(iChanged))
            ' Reached only when all seven writes succeed; the Finally block closes the stream in
            ' either case.
            result = stream.ToArray
        Finally
            stream.Flush()
            stream.Close()
        End Try
        Return result
    End Function
End Class
End Namespace
