' Holds one variable Nutfalz entry for MULTIMAT machining: two single-byte codes, a fixed
' three-element eMass array and a text field, convertible to and from a byte array. Serialize
' sizes its stream with SizeOf and writes yLage, yArt, eMass and sText in that order. Deserialize
' reads them back in the same order. The eMass setter never replaces the array; it only copies new
' contents into it.
Namespace Types
''' <summary>
''' Variable Struktur für die Nutfalzbearbeitung von MULTIMAT-Anlagen.
''' </summary>
Public NotInheritable Class UMnutfalzX : Implements ISimpleCloneable(Of UMnutfalzX), ITransformable

    'Constructor
    Public Sub New()
        ' Arrays initialisieren
        Utility.Initialize(Of Byte4)(Me.eMass)
    End Sub
    ' Serialisierung
    Public Sub New(ByVal transformation() As Byte)
        Me.Deserialize(transformation)
    End Sub

    Private m_yLage As Byte
    Public Property yLage() As Byte
        Get
            Return Me.m_yLage
        End Get
        Set(ByVal value As Byte)
            Me.m_yLage = value
        End Set
    End Property

    Private m_yArt As Byte
    Public Property yArt() As Byte
        Get
            Return Me.m_yArt
        End Get
        Set(ByVal value As Byte)
            Me.m_yArt = value
        End Set
    End Property

    Private m_eMass(0 To 2) As Byte4
    Public Property eMass() As Telbetra.Construction.Types.Byte4()
        Get
            Return Me.m_eMass
        End Get
        Set(ByVal value As Telbetra.Construction.Types.Byte4())
            ' The incoming elements are copied into the existing three-slot array, so references
            ' already held to eMass stay valid. A two-element array, for example, throws
            ' ArgumentOutOfRangeException. Array.Copy is shallow, so the Byte4 objects are shared
            ' with the caller's array.
            If value Is Nothing Then
                Throw New System.ArgumentNullException("value")
            ElseIf Me.m_eMass.Length <> value.Length Then
                Throw New System.ArgumentOutOfRangeException("value")
            Else
                Array.Copy(value, Me.m_eMass, value.Length)
            End If
        End Set
    End Property

    Private m_sText As New Byte20X()
    Public Property sText() As Telbetra.Construction.Types.Byte20X
        Get
            Return Me.m_sText
        End Get
        Set(ByVal value As Telbetra.Construction.Types.Byte20X)
            If value Is Nothing Then
                Throw New System.ArgumentNullException("value")
            Else
                Me.m_sText = value
            End If
        End Set
    End Property

    Private Const s_Version As Integer = 1
    Public ReadOnly Property Version() As Integer Implements ITransformable.Version
        Get
            Return s_Version
        End Get
    End Property

    Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
        Dim aStream As New Telbetra.Framework.IO.ArchiveStream(transformation)

        Try
            ' The read order must match Serialize. yLage and yArt are plain Byte values with no
            ' validation.
            Utility.Deserialize(aStream, Me.yLage)
            Utility.Deserialize(aStream, Me.yArt)
            Utility.Deserialize(aStream, Me.eMass)
            Utility.Deserialize(aStream, Me.sText)
        Finally
            aStream.Flush()
            aStream.Close()
        End Try
    End Sub

    Public Function Clone() As UMnutfalzX Implements ISimpleCloneable(Of UMnutfalzX).Clone
        ' The default constructor prepares the target's eMass array, which Utility.Clone then
        ' fills from this instance's array. yLage and yArt are value types and copy directly.
        Dim target As New UMnutfalzX()
        target.yLage = Me.yLage
        target.yArt = Me.yArt
        Utility.Clone(Me.eMass, target.eMass)
        target.sText = Me.sText.Clone()

        Return target
    End Function

    Public Function SizeOf() As Integer Implements ITransformable.SizeOf
        Dim iSize As Integer = 0
        ' Totals the four parts in write order. Serialize allocates its stream with this size.
        iSize += Utility.SizeOf(Me.yLage)
        iSize += Utility.SizeOf(Me.yArt)
        iSize += Utility.SizeOf(Me.eMass)
        iSize += Utility.SizeOf(Me.sText)

        Return iSize
    End Function

    Public Function Serialize() As Byte() Implements ITransformable.Serialize
        Dim aStream As New Telbetra.Framework.IO.ArchiveStream(Me.SizeOf())
        Dim result() As Byte = Nothing

        Try
            ' The layout is yLage, yArt, the eMass array, then sText. Any reordering breaks byte
            ' arrays read by Deserialize.
            aStream.WriteBytes(Utility.Serialize(Me.yLage))
            aStream.WriteBytes(Utility.Serialize(Me.yArt))
            aStream.WriteBytes(Utility.Serialize(Me.eMass))
            aStream.WriteBytes(Utility.Serialize(Me.sText))
            result = aStream.ToArray()
        Finally
            ' Closes the stream whether or not a write failed. result stays Nothing until ToArray
            ' succeeds.
            aStream.Flush()
            aStream.Close()
        End Try

        Return result
    End Function
End Class
End Namespace
