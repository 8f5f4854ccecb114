' Holds two plain Byte values, ebene and rang, and two wrapped values, gnr and fuptr, and converts
' all four to a byte array and back through ITransformable. Serialize writes them in the order
' ebene, rang, gnr, fuptr into an ArchiveStream sized by SizeOf, and Deserialize reads them back
' in the same order. Clone copies the Byte values directly and the wrapped ones through their own
' Clone. Only the wrapped fields' setters check for Nothing.
Namespace Types
'''<summary>
'''Transportklasse fuer einheitliche Uebergabe von Daten auf Glas-Ebene; 20071101
'''</summary>
Public NotInheritable Class UMglasupdateX
    Implements ISimpleCloneable(Of UMglasupdateX)
    Implements ITransformable

    '''<summary>
    '''Erzeugung ohne Daten
    '''</summary>
    Public Sub New()
    End Sub

    '''<summary>
    '''Erzeugung aus serialisierten Daten
    ''' VORSICHT: es gibt keine Validierungen der Eingabedaten!
    '''</summary>
    Public Sub New(ByVal transformation As Byte())
        ' The field initializers have run before this body, so gnr and fuptr already hold new
        ' objects and the Byte fields are 0 when Deserialize fills them.
        Me.Deserialize(transformation)
    End Sub

    ''' <summary>
    ''' ebene and rang are of the value type Byte, so they cannot be Nothing, need no null check,
    ''' and start at 0 in an instance built with the parameterless constructor.
    ''' </summary>
    Private m_ebene As Byte
    Public Property ebene() As Byte
        Get
            Return Me.m_ebene
        End Get
        Set(ByVal value As Byte)
            Me.m_ebene = value
        End Set
    End Property

    Private m_rang As Byte
    Public Property rang() As Byte
        Get
            Return Me.m_rang
        End Get
        Set(ByVal value As Byte)
            Me.m_rang = value
        End Set
    End Property

    ''' <summary>
    ''' gnr and fuptr are objects: each starts with a new instance, and its setter refuses Nothing,
    ''' so the methods below use them without null checks.
    ''' </summary>
    Private m_gnr As New Byte2
    Public Property gnr() As Byte2
        Get
            Return Me.m_gnr
        End Get
        Set(ByVal value As Byte2)
            If (value Is Nothing) Then
                Throw New ArgumentNullException("value")
            End If
            Me.m_gnr = value
        End Set
    End Property

    Private m_fuptr As New Byte2
    Public Property fuptr() As Byte2
        Get
            Return Me.m_fuptr
        End Get
        Set(ByVal value As Byte2)
            If (value Is Nothing) Then
                Throw New ArgumentNullException("value")
            End If
            Me.m_fuptr = value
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
            ' The two Byte fields come first, then gnr and fuptr; SizeOf and Serialize use the
            ' same sequence, which a round trip depends on.
            Utility.Deserialize(stream, Me.ebene)
            Utility.Deserialize(stream, Me.rang)
            Utility.Deserialize(stream, Me.gnr)
            Utility.Deserialize(stream, Me.fuptr)
        Finally
            stream.Flush()
            stream.Close()
        End Try
    End Sub

    '''<summary>
    '''Kopiert Instanz
    '''</summary>
    Function Clone() As UMglasupdateX Implements ISimpleCloneable(Of UMglasupdateX).Clone
        ' ebene and rang are copied by plain assignment because they are values, while gnr and
        ' fuptr take their own Clone results through the setters.
        Return New UMglasupdateX() With {
             .ebene = Me.ebene,
             .rang = Me.rang,
             .gnr = Me.gnr.Clone(),
             .fuptr = Me.fuptr.Clone()}
    End Function

    '''<summary>
    '''Groesse der serialisierten Daten
    '''</summary>
    Public Function SizeOf() As Integer Implements ITransformable.SizeOf
        Dim ret As Integer = 0
        ret += Utility.SizeOf(Me.ebene)
        ret += Utility.SizeOf(Me.rang)
        ret += Utility.SizeOf(Me.gnr)
        ret += Utility.SizeOf(Me.fuptr)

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
            stream.WriteBytes(Utility.Serialize(Me.ebene))
            stream.WriteBytes(Utility.Serialize(Me.rang))
            stream.WriteBytes(Utility.Serialize(Me.gnr))
            stream.WriteBytes(Utility.Serialize(Me.fuptr))
            ret = stream.ToArray()
        Finally
            stream.Flush()
            stream.Close()
        End Try
        Return ret
    End Function

End Class
End Namespace
