' Carries ten wrapped values and converts them to a byte array and back through ITransformable.
' Deserialize reads the fields from an ArchiveStream in a fixed order, from sAusfTabNr through
' dSonderpreis. Serialize writes them in that same order into a stream created with the total from
' SizeOf, and SizeOf adds up the same fields. The layout is defined only by this order, so adding,
' removing or moving a field means changing Deserialize, Serialize, SizeOf and Clone together.
' Every setter rejects Nothing, so all ten fields stay non-null for these methods.
Namespace Types
Public NotInheritable Class UMGrdAluPlusFarbe
    Implements ISimpleCloneable(Of UMGrdAluPlusFarbe)
    Implements ITransformable

    Public Sub New()
    End Sub

    ''' VORSICHT: es gibt keine Validierungen der Eingabedaten!
    Public Sub New(ByVal transformation As Byte())
        ' VB runs the field initializers before this body, so each of the ten fields holds a fresh
        ' object before Deserialize fills it from the bytes. Nothing else is checked here, and an
        ' exception from Deserialize ends construction.
        Me.Deserialize(transformation)
    End Sub

    ''' <summary>
    ''' Each field in this class starts with a new object, and its setter throws
    ''' ArgumentNullException on Nothing, so no field can become Nothing. The methods further down
    ''' call Clone, SizeOf and Serialize on them without null checks.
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

    Private m_iBeschichtungsArt As New Byte2
    Public Property iBeschichtungsArt() As Byte2
        Get
            Return Me.m_iBeschichtungsArt
        End Get
        Set(ByVal value As Byte2)
            If (value Is Nothing) Then
                Throw New ArgumentNullException("value")
            End If
            Me.m_iBeschichtungsArt = value
        End Set
    End Property

    Private m_sBeschichter As New Byte20
    Public Property sBeschichter() As Byte20
        Get
            Return Me.m_sBeschichter
        End Get
        Set(ByVal value As Byte20)
            If (value Is Nothing) Then
                Throw New ArgumentNullException("value")
            End If
            Me.m_sBeschichter = value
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

    Private m_sAusfVariante As New Byte20
    Public Property sAusfVariante() As Byte20
        Get
            Return Me.m_sAusfVariante
        End Get
        Set(ByVal value As Byte20)
            If (value Is Nothing) Then
                Throw New ArgumentNullException("value")
            End If
            Me.m_sAusfVariante = value
        End Set
    End Property

    Private m_sFarbKode As New Byte20
    Public Property sFarbKode() As Byte20
        Get
            Return Me.m_sFarbKode
        End Get
        Set(ByVal value As Byte20)
            If (value Is Nothing) Then
                Throw New ArgumentNullException("value")
            End If
            Me.m_sFarbKode = value
        End Set
    End Property

    Private m_sAusfText As New Byte100
    Public Property sAusfText() As Byte100
        Get
            Return Me.m_sAusfText
        End Get
        Set(ByVal value As Byte100)
            If (value Is Nothing) Then
                Throw New ArgumentNullException("value")
            End If
            Me.m_sAusfText = value
        End Set
    End Property

    Private m_sTrennKz As New Byte15
    Public Property sTrennKz() As Byte15
        Get
            Return Me.m_sTrennKz
        End Get
        Set(ByVal value As Byte15)
            If (value Is Nothing) Then
                Throw New ArgumentNullException("value")
            End If
            Me.m_sTrennKz = value
        End Set
    End Property

    Private m_iIstSonderpreis As New Byte2
    Public Property iIstSonderpreis() As Byte2
        Get
            Return Me.m_iIstSonderpreis
        End Get
        Set(ByVal value As Byte2)
            If (value Is Nothing) Then
                Throw New ArgumentNullException("value")
            End If
            Me.m_iIstSonderpreis = value
        End Set
    End Property

    Private m_dSonderpreis As New Byte8
    Public Property dSonderpreis() As Byte8
        Get
            Return Me.m_dSonderpreis
        End Get
        Set(ByVal value As Byte8)
            If (value Is Nothing) Then
                Throw New ArgumentNullException("value")
            End If
            Me.m_dSonderpreis = value
        End Set
    End Property

    ''' <summary>
    ''' Serialize does not put this number into the byte array and Deserialize does not compare it,
    ''' so it only reaches callers through the Version property.
    ''' </summary>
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
            ' Fields are read one after another with nothing between them to mark where one ends.
            ' This sequence has to match the writes in Serialize exactly; otherwise a round trip
            ' does not bring each value back to its own field.
            Utility.Deserialize(stream, Me.sAusfTabNr)
            Utility.Deserialize(stream, Me.iBeschichtungsArt)
            Utility.Deserialize(stream, Me.sBeschichter)
            Utility.Deserialize(stream, Me.sAusfPalette)
            Utility.Deserialize(stream, Me.sAusfVariante)
            Utility.Deserialize(stream, Me.sFarbKode)
            Utility.Deserialize(stream, Me.sAusfText)
            Utility.Deserialize(stream, Me.sTrennKz)
            Utility.Deserialize(stream, Me.iIstSonderpreis)
            Utility.Deserialize(stream, Me.dSonderpreis)
        Finally
            ' The Finally closes the stream both on success and when a read throws.
            stream.Flush()
            stream.Close()
        End Try
    End Sub

    '''<summary>
    '''Kopiert Instanz
    '''</summary>
    Function Clone() As UMGrdAluPlusFarbe Implements ISimpleCloneable(Of UMGrdAluPlusFarbe).Clone
        ' The new instance receives each field's own Clone result through the property setters,
        ' not the original field objects. If any Clone returned Nothing, the matching setter would
        ' throw.
        Return New UMGrdAluPlusFarbe() With {
             .sAusfTabNr = Me.sAusfTabNr.Clone(),
             .iBeschichtungsArt = Me.iBeschichtungsArt.Clone(),
             .sBeschichter = Me.sBeschichter.Clone(),
             .sAusfPalette = Me.sAusfPalette.Clone(),
             .sAusfVariante = Me.sAusfVariante.Clone(),
             .sFarbKode = Me.sFarbKode.Clone(),
             .sAusfText = Me.sAusfText.Clone(),
             .sTrennKz = Me.sTrennKz.Clone(),
             .iIstSonderpreis = Me.iIstSonderpreis.Clone(),
             .dSonderpreis = Me.dSonderpreis.Clone()}
    End Function

    '''<summary>
    '''Groesse der serialisierten Daten
    '''</summary>
    Public Function SizeOf() As Integer Implements ITransformable.SizeOf
        ' The result is the sum of Utility.SizeOf over the same ten fields that Serialize writes,
        ' and Serialize uses it as the stream's starting size.
        Dim ret As Integer = 0
        ret += Utility.SizeOf(Me.sAusfTabNr)
        ret += Utility.SizeOf(Me.iBeschichtungsArt)
        ret += Utility.SizeOf(Me.sBeschichter)
        ret += Utility.SizeOf(Me.sAusfPalette)
        ret += Utility.SizeOf(Me.sAusfVariante)
        ret += Utility.SizeOf(Me.sFarbKode)
        ret += Utility.SizeOf(Me.sAusfText)
        ret += Utility.SizeOf(Me.sTrennKz)
        ret += Utility.SizeOf(Me.iIstSonderpreis)
        ret += Utility.SizeOf(Me.dSonderpreis)

        Return ret
    End Function

    '''<summary>
    '''Serialisieren der Daten
    '''</summary>
    Public Function Serialize() As Byte() Implements ITransformable.Serialize
        ' Creating the stream with SizeOf sizes it for all ten writes at once. If a write throws,
        ' the Finally still closes the stream and the exception leaves the method, so Return is
        ' never reached with a partial array.
        Dim stream As New Telbetra.Framework.IO.ArchiveStream(Me.SizeOf())
        Dim ret As Byte() = Nothing
        Try
            stream.WriteBytes(Utility.Serialize(Me.sAusfTabNr))
            stream.WriteBytes(Utility.Serialize(Me.iBeschichtungsArt))
            stream.WriteBytes(Utility.Serialize(Me.sBeschichter))
            stream.WriteBytes(Utility.Serialize(Me.sAusfPalette))
            stream.WriteBytes(Utility.Serialize(Me.sAusfVariante))
            stream.WriteBytes(Utility.Serialize(Me.sFarbKode))
            stream.WriteBytes(Utility.Serialize(Me.sAusfText))
            stream.WriteBytes(Utility.Serialize(Me.sTrennKz))
            stream.WriteBytes(Utility.Serialize(Me.iIstSonderpreis))
            stream.WriteBytes(Utility.Serialize(Me.dSonderpreis))

            ' The array is taken inside the Try, while the stream is still open, before the
            ' Finally closes it.
            ret = stream.ToArray()
        Finally
            stream.Flush()
            stream.Close()
        End Try
        Return ret
    End Function
End Class
End Namespace
