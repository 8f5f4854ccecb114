' Holds two plain Byte values, sEbene and sRang, and six wrapped values, from bVerbund through
' iEckVb, and converts them to a byte array and back through ITransformable. Serialize writes all
' eight fields in a fixed order into an ArchiveStream created with the total from SizeOf, and
' Deserialize reads them back from such an array in the same order. Clone copies the Byte values
' directly and the wrapped ones through their own Clone. Because the layout rests only on field
' order, any change to the field list has to reach all four methods.
Namespace Types
'''<summary>
'''Transportklasse für einheitliche Übergabe von Daten auf Randleiste
'''</summary>
Public NotInheritable Class UMgllseiteupd
    Implements ISimpleCloneable(Of UMgllseiteupd)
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
        ' The field initializers have run before this body, so the six wrapped fields already hold
        ' new objects and the two Byte fields are 0 when Deserialize fills them. An exception from
        ' Deserialize aborts construction.
        Me.Deserialize(transformation)
    End Sub

    ''' <summary>
    ''' sEbene and sRang are of the value type Byte, so they cannot be Nothing and need no check in
    ''' their setters. Without Deserialize or an assignment, they stay 0.
    ''' </summary>
    Private m_sEbene As Byte
    Public Property sEbene() As Byte
        Get
            Return Me.m_sEbene
        End Get
        Set(ByVal value As Byte)
            Me.m_sEbene = value
        End Set
    End Property

    Private m_sRang As Byte
    Public Property sRang() As Byte
        Get
            Return Me.m_sRang
        End Get
        Set(ByVal value As Byte)
            Me.m_sRang = value
        End Set
    End Property

    ''' <summary>
    ''' Each of the six wrapped fields starts with a new object, and its setter throws on Nothing.
    ''' Since the fields are private, none of them can become Nothing, which Clone, SizeOf and
    ''' Serialize rely on.
    ''' </summary>
    Private m_bVerbund As New Byte2
    Public Property bVerbund() As Byte2
        Get
            Return Me.m_bVerbund
        End Get
        Set(ByVal value As Byte2)
            If (value Is Nothing) Then
                Throw New ArgumentNullException("value")
            End If
            Me.m_bVerbund = value
        End Set
    End Property

    Private m_iLfdGlasNr As New Byte2
    Public Property iLfdGlasNr() As Byte2
        Get
            Return Me.m_iLfdGlasNr
        End Get
        Set(ByVal value As Byte2)
            If (value Is Nothing) Then
                Throw New ArgumentNullException("value")
            End If
            Me.m_iLfdGlasNr = value
        End Set
    End Property


    Private m_iIdxGll As New Byte2
    Public Property iIdxGll() As Byte2
        Get
            Return Me.m_iIdxGll
        End Get
        Set(ByVal value As Byte2)
            If (value Is Nothing) Then
                Throw New ArgumentNullException("value")
            End If
            Me.m_iIdxGll = value
        End Set
    End Property


    Private m_iKurs As New Byte2
    Public Property iKurs() As Byte2
        Get
            Return Me.m_iKurs
        End Get
        Set(ByVal value As Byte2)
            If (value Is Nothing) Then
                Throw New ArgumentNullException("value")
            End If
            Me.m_iKurs = value
        End Set
    End Property


    Private m_iLage As New Byte2
    Public Property iLage() As Byte2
        Get
            Return Me.m_iLage
        End Get
        Set(ByVal value As Byte2)
            If (value Is Nothing) Then
                Throw New ArgumentNullException("value")
            End If
            Me.m_iLage = value
        End Set
    End Property


    Private m_iEckVb As New Byte2
    Public Property iEckVb() As Byte2
        Get
            Return Me.m_iEckVb
        End Get
        Set(ByVal value As Byte2)
            If (value Is Nothing) Then
                Throw New ArgumentNullException("value")
            End If
            Me.m_iEckVb = value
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
            ' The two Byte fields are read first, then the six wrapped fields, exactly in the
            ' order Serialize writes them; a mismatch would bring values back into the wrong
            ' fields on a round trip.
            Utility.Deserialize(stream, Me.sEbene)
            Utility.Deserialize(stream, Me.sRang)
            Utility.Deserialize(stream, Me.bVerbund)
            Utility.Deserialize(stream, Me.iLfdGlasNr)
            Utility.Deserialize(stream, Me.iIdxGll)
            Utility.Deserialize(stream, Me.iKurs)
            Utility.Deserialize(stream, Me.iLage)
            Utility.Deserialize(stream, Me.iEckVb)
        Finally
            stream.Flush()
            stream.Close()
        End Try
    End Sub

    '''<summary>
    '''Kopiert Instanz
    '''</summary>
    Function Clone() As UMgllseiteupd Implements ISimpleCloneable(Of UMgllseiteupd).Clone
        ' sEbene and sRang are copied by assignment because they are values, while the other six
        ' take their own Clone results through setters that would throw on Nothing.
        Return New UMgllseiteupd() With {
             .sEbene = Me.sEbene,
             .sRang = Me.sRang,
             .bVerbund = Me.bVerbund.Clone(),
             .iLfdGlasNr = Me.iLfdGlasNr.Clone(),
             .iIdxGll = Me.iIdxGll.Clone(),
             .iKurs = Me.iKurs.Clone(),
             .iLage = Me.iLage.Clone(),
             .iEckVb = Me.iEckVb.Clone()}
    End Function

    '''<summary>
    '''Groesse der serialisierten Daten
    '''</summary>
    Public Function SizeOf() As Integer Implements ITransformable.SizeOf
        ' Sums Utility.SizeOf over the same eight fields that Serialize writes, giving the size
        ' the stream there starts with.
        Dim ret As Integer = 0
        ret += Utility.SizeOf(Me.sEbene)
        ret += Utility.SizeOf(Me.sRang)
        ret += Utility.SizeOf(Me.bVerbund)
        ret += Utility.SizeOf(Me.iLfdGlasNr)
        ret += Utility.SizeOf(Me.iIdxGll)
        ret += Utility.SizeOf(Me.iKurs)
        ret += Utility.SizeOf(Me.iLage)
        ret += Utility.SizeOf(Me.iEckVb)

        Return ret
    End Function

    '''<summary>
    '''Serialisieren der Daten
    '''</summary>
    Public Function Serialize() As Byte() Implements ITransformable.Serialize
        ' The stream starts at the size from SizeOf. If a write throws, the Finally still closes
        ' the stream and the exception propagates, so no partial array is returned.
        Dim stream As New Telbetra.Framework.IO.ArchiveStream(Me.SizeOf())
        Dim ret As Byte() = Nothing
        Try
            stream.WriteBytes(Utility.Serialize(Me.sEbene))
            stream.WriteBytes(Utility.Serialize(Me.sRang))
            stream.WriteBytes(Utility.Serialize(Me.bVerbund))
            stream.WriteBytes(Utility.Serialize(Me.iLfdGlasNr))
            stream.WriteBytes(Utility.Serialize(Me.iIdxGll))
            stream.WriteBytes(Utility.Serialize(Me.iKurs))
            stream.WriteBytes(Utility.Serialize(Me.iLage))
            stream.WriteBytes(Utility.Serialize(Me.iEckVb))
            ret = stream.ToArray()
        Finally
            stream.Flush()
            stream.Close()
        End Try
        Return ret
    End Function

End Class
End Namespace
