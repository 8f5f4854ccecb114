' Holds sKey and dWert and converts the pair to a byte array and back through ITransformable.
' Serialize writes sKey and then dWert into an ArchiveStream sized by SizeOf, and Deserialize
' reads them from such an array in the same order. Clone copies through each field's own Clone.
' The setters refuse Nothing, so both fields stay non-null for these methods.
Namespace Types
Public NotInheritable Class UMGrdAluPlusGewicht
    Implements ISimpleCloneable(Of UMGrdAluPlusGewicht)
    Implements ITransformable

    Public Sub New()
    End Sub

    ''' VORSICHT: es gibt keine Validierungen der Eingabedaten!
    Public Sub New(ByVal transformation As Byte())
        ' The field initializers have already run when Deserialize is called, so both fields exist
        ' before the bytes are read into them. An exception from Deserialize aborts construction.
        Me.Deserialize(transformation)
    End Sub

    Private m_sKey As New Byte20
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

    ''' <summary>
    ''' Same rule as sKey: the field starts with a new object and the setter rejects Nothing, so
    ''' SizeOf, Serialize and Clone can rely on it.
    ''' </summary>
    Private m_dWert As New Byte8
    Public Property dWert() As Byte8
        Get
            Return Me.m_dWert
        End Get
        Set(ByVal value As Byte8)
            If (value Is Nothing) Then
                Throw New ArgumentNullException("value")
            End If
            Me.m_dWert = value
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
            ' The read order, sKey and then dWert, has to stay the same as the write order in
            ' Serialize.
            Utility.Deserialize(stream, Me.sKey)
            Utility.Deserialize(stream, Me.dWert)
        Finally
            stream.Flush()
            stream.Close()
        End Try
    End Sub

    '''<summary>
    '''Kopiert Instanz
    '''</summary>
    Function Clone() As UMGrdAluPlusGewicht Implements ISimpleCloneable(Of UMGrdAluPlusGewicht).Clone
        Return New UMGrdAluPlusGewicht() With {
             .sKey = Me.sKey.Clone(),
             .dWert = Me.dWert.Clone()}
    End Function

    '''<summary>
    '''Groesse der serialisierten Daten
    '''</summary>
    Public Function SizeOf() As Integer Implements ITransformable.SizeOf
        Dim ret As Integer = 0

        ret += Utility.SizeOf(Me.sKey)
        ret += Utility.SizeOf(Me.dWert)

        Return ret
    End Function

    '''<summary>
    '''Serialisieren der Daten
    '''</summary>
    Public Function Serialize() As Byte() Implements ITransformable.Serialize
        ' The stream starts at the size from SizeOf. A failing write leaves through the Finally,
        ' which closes the stream, so no partial array is returned.
        Dim stream As New Telbetra.Framework.IO.ArchiveStream(Me.SizeOf())
        Dim ret As Byte() = Nothing
        Try
            stream.WriteBytes(Utility.Serialize(Me.sKey))
            stream.WriteBytes(Utility.Serialize(Me.dWert))

            ret = stream.ToArray()
        Finally
            stream.Flush()
            stream.Close()
        End Try
        Return ret
    End Function
End Class
End Namespace
