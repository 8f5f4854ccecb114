' Carries five wrapped values, from sAusfTabNr through iMawiHand, and converts them to a byte
' array and back through ITransformable. Serialize writes the fields in a fixed order into an
' ArchiveStream created with the total from SizeOf, and Deserialize reads them back from such an
' array in that same order. SizeOf and Clone go over the same five fields, so any change to the
' field list has to reach all four methods. Setters reject Nothing, which keeps every field
' non-null for this code.
Namespace Types
Public NotInheritable Class UMGrdKunstFarbe
    Implements ISimpleCloneable(Of UMGrdKunstFarbe)
    Implements ITransformable

    Public Sub New()
    End Sub

    ''' VORSICHT: es gibt keine Validierungen der Eingabedaten!
    Public Sub New(ByVal transformation As Byte())
        ' Field initializers run before this body, so all five fields hold fresh objects when
        ' Deserialize fills them. If Deserialize throws, no instance is created.
        Me.Deserialize(transformation)
    End Sub

    ''' <summary>
    ''' Each of the five fields starts with a new object, and its setter throws on Nothing. Because
    ''' the fields are private, no field here can become Nothing, which Clone, SizeOf and Serialize
    ''' rely on.
    ''' </summary>
    Private m_sAusfTabNr As New Byte4S
    Public Property sAusfTabNr() As Byte4S
        Get
            Return Me.m_sAusfTabNr
        End Get
        Set(ByVal value As Byte4S)
            If (value Is Nothing) Then
                Throw New ArgumentNullException("value")
            End If
            Me.m_sAusfTabNr = value
        End Set
    End Property

    Private m_sAusfPalette As New Byte20
    Public Property sAusfPalette() As Byte20
        Get
            Return Me.m_sAusfPalette
        End Get
        Set(ByVal value As Byte20)
            If (value Is Nothing) Then
                Throw New ArgumentNullException("value")
            End If
            Me.m_sAusfPalette = value
        End Set
    End Property

    Private m_sAusfText As New Byte25
    Public Property sAusfText() As Byte25
        Get
            Return Me.m_sAusfText
        End Get
        Set(ByVal value As Byte25)
            If (value Is Nothing) Then
                Throw New ArgumentNullException("value")
            End If
            Me.m_sAusfText = value
        End Set
    End Property

    Private m_sRalTon As New Byte15
    Public Property sRalTon() As Byte15
        Get
            Return Me.m_sRalTon
        End Get
        Set(ByVal value As Byte15)
            If (value Is Nothing) Then
                Throw New ArgumentNullException("value")
            End If
            Me.m_sRalTon = value
        End Set
    End Property

    Private m_iMawiHand As New Byte2
    Public Property iMawiHand() As Byte2
        Get
            Return Me.m_iMawiHand
        End Get
        Set(ByVal value As Byte2)
            If (value Is Nothing) Then
                Throw New ArgumentNullException("value")
            End If
            Me.m_iMawiHand = value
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
            ' The fields are read in the same order Serialize writes them; changing one side
            ' without the other would give a round trip that does not restore each value to its
            ' own field.
            Utility.Deserialize(stream, Me.sAusfTabNr)
            Utility.Deserialize(stream, Me.sAusfPalette)
            Utility.Deserialize(stream, Me.sAusfText)
            Utility.Deserialize(stream, Me.sRalTon)
            Utility.Deserialize(stream, Me.iMawiHand)
        Finally
            stream.Flush()
            stream.Close()
        End Try
    End Sub

    '''<summary>
    '''Kopiert Instanz
    '''</summary>
    Function Clone() As UMGrdKunstFarbe Implements ISimpleCloneable(Of UMGrdKunstFarbe).Clone
        ' Each field of the copy is set from that field's own Clone result through the property
        ' setters, which would throw if a Clone returned Nothing.
        Return New UMGrdKunstFarbe() With {
             .sAusfTabNr = Me.sAusfTabNr.Clone(),
             .sAusfPalette = Me.sAusfPalette.Clone(),
             .sAusfText = Me.sAusfText.Clone(),
             .sRalTon = Me.sRalTon.Clone(),
             .iMawiHand = Me.iMawiHand.Clone()}
    End Function

    '''<summary>
    '''Groesse der serialisierten Daten
    '''</summary>
    Public Function SizeOf() As Integer Implements ITransformable.SizeOf
        ' Sums Utility.SizeOf over the same five fields that Serialize writes, giving the size the
        ' stream there starts with.
        Dim ret As Integer = 0
        ret += Utility.SizeOf(Me.sAusfTabNr)
        ret += Utility.SizeOf(Me.sAusfPalette)
        ret += Utility.SizeOf(Me.sAusfText)
        ret += Utility.SizeOf(Me.sRalTon)
        ret += Utility.SizeOf(Me.iMawiHand)

        Return ret
    End Function

    '''<summary>
    '''Serialisieren der Daten
    '''</summary>
    Public Function Serialize() As Byte() Implements ITransformable.Serialize
        ' The stream starts at the size from SizeOf. If a write throws, the Finally closes the
        ' stream and the exception propagates, so the method does not return a partial array.
        Dim stream As New Telbetra.Framework.IO.ArchiveStream(Me.SizeOf())
        Dim ret As Byte() = Nothing
        Try
            stream.WriteBytes(Utility.Serialize(Me.sAusfTabNr))
            stream.WriteBytes(Utility.Serialize(Me.sAusfPalette))
            stream.WriteBytes(Utility.Serialize(Me.sAusfText))
            stream.WriteBytes(Utility.Serialize(Me.sRalTon))
            stream.WriteBytes(Utility.Serialize(Me.iMawiHand))

            ret = stream.ToArray()
        Finally
            stream.Flush()
            stream.Close()
        End Try
        Return ret
    End Function
End Class
End Namespace
