' Holds sKey and sWert and converts the pair to a byte array and back through ITransformable.
' Serialize writes both fields, one after the other, into an ArchiveStream sized by SizeOf.
' Deserialize reads them back from such an array in the same order, so these methods must keep the
' same field order. Clone builds a new instance from each field's own Clone result. The setters
' refuse Nothing, which keeps both fields non-null for all of these methods.
Namespace Types
Public NotInheritable Class UMGrdAluPlusEigenschaft
    Implements ISimpleCloneable(Of UMGrdAluPlusEigenschaft)
    Implements ITransformable

    Public Sub New()
    End Sub

    ''' VORSICHT: es gibt keine Validierungen der Eingabedaten!
    Public Sub New(ByVal transformation As Byte())
        ' VB runs the field initializers before this body, so both fields already hold new objects
        ' when Deserialize fills them. If Deserialize throws, construction fails.
        Me.Deserialize(transformation)
    End Sub

    Private m_sKey As New Byte20
    ''' <summary>
    ''' The field starts with a new object and the setter throws on Nothing, so sKey cannot become
    ''' Nothing; Clone, SizeOf and Serialize call into it without a null check.
    ''' </summary>
    Public Property sKey() As Byte20
        Get
            Return Me.m_sKey
        End Get
        Set(ByVal value As Byte20)
            If (value Is Nothing) Then
                Throw New ArgumentNullException("value")
            End If
            Me.m_sKey = value
        End Set
    End Property

    Private m_sWert As New Byte20
    Public Property sWert() As Byte20
        Get
            Return Me.m_sWert
        End Get
        Set(ByVal value As Byte20)
            If (value Is Nothing) Then
                Throw New ArgumentNullException("value")
            End If
            Me.m_sWert = value
        End Set
    End Property

    Private Const s_Version As Integer = 1
    Public ReadOnly Property Version() As Integer Implements ITransformable.Version
        Get
            Return s_Version
        End Get
    End Property

    '''<summary>
    '''Daten aus serialisierten Daten wiederherstellen
    ''' VORSICHT: es gibt keine Validierungen der Eingabedaten!
    '''</summary>
    Public Sub Deserialize(ByVal transformation As Byte()) Implements ITransformable.Deserialize
        Dim stream As New Telbetra.Framework.IO.ArchiveStream(transformation)
        Try
            ' sKey is read first and sWert second, matching the write order in Serialize and the
            ' sum in SizeOf.
            Utility.Deserialize(stream, Me.sKey)
            Utility.Deserialize(stream, Me.sWert)
        Finally
            stream.Flush()
            stream.Close()
        End Try
    End Sub

    '''<summary>
    '''Kopiert Instanz
    '''</summary>
    Function Clone() As UMGrdAluPlusEigenschaft Implements ISimpleCloneable(Of UMGrdAluPlusEigenschaft).Clone
        Return New UMGrdAluPlusEigenschaft() With {
             .sKey = Me.sKey.Clone(),
             .sWert = Me.sWert.Clone()}
    End Function

    '''<summary>
    '''Groesse der serialisierten Daten
    '''</summary>
    Public Function SizeOf() As Integer Implements ITransformable.SizeOf
        Dim ret As Integer = 0

        ret += Utility.SizeOf(Me.sKey)
        ret += Utility.SizeOf(Me.sWert)

        Return ret
    End Function

    '''<summary>
    '''Serialisieren der Daten
    '''</summary>
    Public Function Serialize() As Byte() Implements ITransformable.Serialize
        ' The stream is created with the precomputed total size. If a write throws, the Finally
        ' still closes the stream and the exception propagates, so no partial array is returned.
        Dim stream As New Telbetra.Framework.IO.ArchiveStream(Me.SizeOf())
        Dim ret As Byte() = Nothing
        Try
            stream.WriteBytes(Utility.Serialize(Me.sKey))
            stream.WriteBytes(Utility.Serialize(Me.sWert))

            ret = stream.ToArray()
        Finally
            stream.Flush()
            stream.Close()
        End Try
        Return ret
    End Function
End Class
End Namespace
