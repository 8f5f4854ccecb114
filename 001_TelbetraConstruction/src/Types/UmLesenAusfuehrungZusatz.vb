' Holds a fixed-layout record of nine byte fields, from sSchluessel through sBestellNr, including
' sAusfGrp in second place, and converts it to and from a flat byte array. Both constructors
' allocate every field, and the byte-array constructor then overwrites them through Deserialize.
' SizeOf, Serialize and Deserialize must visit the fields in one shared order, because the class
' writes them back to back with nothing of its own between them. Clone assigns cloned fields
' through the property setters, so their null checks apply while building the copy.
Imports System.Linq
Imports System.Runtime.InteropServices
Imports Telbetra.Framework.Interop
Imports Telbetra.Framework.IO

Namespace Types
    Public NotInheritable Class UmLesenAusfuehrungZusatz
        Implements ISimpleCloneable(Of UmLesenAusfuehrungZusatz)

        Implements ITransformable

        #Region " Definitionen "

        ''' <summary> Suchschlüssel </summary>
        Private m_sSchluessel As Byte24

        ''' <summary> Ausf.-Grp. </summary>
        Private m_sAusfGrp As Byte3

        ''' <summary> Nr. Erweiterung </summary>
        Private m_sNrErweiterung As Byte10

        ''' <summary> Preis </summary>
        Private m_sPreis As Byte12

        ''' <summary> __STRUKTUR__ </summary>
        Private m_sRabattstufe As Byte2S

        ''' <summary> Stange </summary>
        Private m_sStange As Byte5

        ''' <summary> Verschnitt </summary>
        Private m_sVerschnitt As Byte5

        ''' <summary> Doppelschnitt </summary>
        Private m_sDoppelschnitt As Byte2S

        ''' <summary> Bestell-Nr. </summary>
        Private m_sBestellNr As Byte100

        ''' <summary> Version der Serialisierungs-Routinen. </summary>
        Private Const s_Version As Integer = 1

        #End Region

        #Region " Konstrukteure "

        ''' <summary>
        ''' Allocates every field, so none of the getters returns Nothing on a new instance.
        ''' </summary>
        Public Sub New()
            m_sSchluessel = New Byte24
            m_sAusfGrp = New Byte3
            m_sNrErweiterung = New Byte10
            m_sPreis = New Byte12
            m_sRabattstufe = New Byte2S
            m_sStange = New Byte5
            m_sVerschnitt = New Byte5
            m_sDoppelschnitt = New Byte2S
            m_sBestellNr = New Byte100
        End Sub

        ''' <summary>
        ''' Fields are allocated before Deserialize runs, so each read below starts from an
        ''' allocated field rather than Nothing.
        ''' </summary>
        Public Sub New(ByVal transformation As Byte())
            m_sSchluessel = New Byte24
            m_sAusfGrp = New Byte3
            m_sNrErweiterung = New Byte10
            m_sPreis = New Byte12
            m_sRabattstufe = New Byte2S
            m_sStange = New Byte5
            m_sVerschnitt = New Byte5
            m_sDoppelschnitt = New Byte2S
            m_sBestellNr = New Byte100
            ' Runs after the allocations, so the bytes read replace every default set above.
            Me.Deserialize(transformation)
        End Sub

        #End Region

        #Region " Eigenschaften "

        ''' <summary> Suchschlüssel </summary>
        Public Property sSchluessel() As Byte24
            Get
                Return m_sSchluessel
            End Get
            Set(value As Byte24)
                ' Setting Nothing throws, so SizeOf and Serialize do not reach a missing key. The
                ' setters that follow repeat this check, except the one for sBestellNr.
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sSchluessel = value
            End Set
        End Property

        ''' <summary> Ausf.-Grp. </summary>
        Public Property sAusfGrp() As Byte3
            Get
                Return m_sAusfGrp
            End Get
            Set(value As Byte3)
                ' sAusfGrp sits second in the layout, between the key and sNrErweiterung, in all
                ' three serialization methods.
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sAusfGrp = value
            End Set
        End Property

        ''' <summary> Nr. Erweiterung </summary>
        Public Property sNrErweiterung() As Byte10
            Get
                Return m_sNrErweiterung
            End Get
            Set(value As Byte10)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sNrErweiterung = value
            End Set
        End Property

        ''' <summary> Preis </summary>
        Public Property sPreis() As Byte12
            Get
                Return m_sPreis
            End Get
            Set(value As Byte12)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sPreis = value
            End Set
        End Property

        ''' <summary> __STRUKTUR__ </summary>
        Public Property sRabattstufe() As Byte2S
            Get
                Return m_sRabattstufe
            End Get
            Set(value As Byte2S)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sRabattstufe = value
            End Set
        End Property

        ''' <summary> Stange </summary>
        Public Property sStange() As Byte5
            Get
                Return m_sStange
            End Get
            Set(value As Byte5)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sStange = value
            End Set
        End Property

        ''' <summary> Verschnitt </summary>
        Public Property sVerschnitt() As Byte5
            Get
                Return m_sVerschnitt
            End Get
            Set(value As Byte5)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sVerschnitt = value
            End Set
        End Property

        ''' <summary> Doppelschnitt </summary>
        Public Property sDoppelschnitt() As Byte2S
            Get
                Return m_sDoppelschnitt
            End Get
            Set(value As Byte2S)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sDoppelschnitt = value
            End Set
        End Property

        ''' <summary> Bestell-Nr. </summary>
        Public Property sBestellNr() As Byte100
            Get
                Return m_sBestellNr
            End Get
            Set(value As Byte100)
                ' Stores the value as given, with no null check, unlike the setters above.
                m_sBestellNr = value
            End Set
        End Property

        ''' <summary>
        ''' Returns the constant 1, which is never written into the serialized bytes.
        ''' </summary>
        Public ReadOnly Property Version() As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        #End Region

        #Region " Methoden "

        ''' <summary> Laden ITransformable </summary>
        Public Sub Deserialize(transformation() As Byte) Implements ITransformable.Deserialize
            ' Field order here must mirror Serialize exactly. A field read out of place would
            ' shift every later field by the width of the misplaced one.
            Dim ar As New ArchiveStream(transformation)
            Try
                ' Starts with the key, then sAusfGrp. Moving sAusfGrp in only one of the methods
                ' would misalign the remaining seven fields.
                Utility.Deserialize(ar, sSchluessel)
                Utility.Deserialize(ar, sAusfGrp)
                Utility.Deserialize(ar, sNrErweiterung)
                Utility.Deserialize(ar, sPreis)
                Utility.Deserialize(ar, sRabattstufe)
                Utility.Deserialize(ar, sStange)
                Utility.Deserialize(ar, sVerschnitt)
                Utility.Deserialize(ar, sDoppelschnitt)
                Utility.Deserialize(ar, sBestellNr)
            Finally
                ' Runs even if a read fails partway, so the stream is always flushed and closed
                ' before the exception leaves the method.
                ar.Flush()
                ar.Close()
            End Try
        End Sub

        Public Function Clone() As UmLesenAusfuehrungZusatz Implements ISimpleCloneable(Of UmLesenAusfuehrungZusatz).Clone
            ' The object initializer first runs the parameterless constructor, then assigns each
            ' cloned field through its setter, replacing the defaults allocated there.
            Return New UmLesenAusfuehrungZusatz() With {
                .sSchluessel = sSchluessel.Clone(),
                .sAusfGrp = sAusfGrp.Clone(),
                .sNrErweiterung = sNrErweiterung.Clone(),
                .sPreis = sPreis.Clone(),
                .sRabattstufe = sRabattstufe.Clone(),
                .sStange = sStange.Clone(),
                .sVerschnitt = sVerschnitt.Clone(),
                .sDoppelschnitt = sDoppelschnitt.Clone(),
                .sBestellNr = sBestellNr.Clone()
            }
        End Function

        ''' <summary> Größe ITransformable </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            ' Adds up the sizes of the nine fields in Serialize order. Serialize builds its stream
            ' from this total, so a field missing here but written there leaves the two out of
            ' step.
            SizeOf = 0 _
                   + Utility.SizeOf(sSchluessel) _
                   + Utility.SizeOf(sAusfGrp) _
                   + Utility.SizeOf(sNrErweiterung) _
                   + Utility.SizeOf(sPreis) _
                   + Utility.SizeOf(sRabattstufe) _
                   + Utility.SizeOf(sStange) _
                   + Utility.SizeOf(sVerschnitt) _
                   + Utility.SizeOf(sDoppelschnitt) _
                   + Utility.SizeOf(sBestellNr)
        End Function

        ''' <summary> Speichern ITransformable </summary>
        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            ' Built from SizeOf, so SizeOf, Serialize and Deserialize must list the same nine
            ' fields.
            Dim ar As New ArchiveStream(SizeOf())
            ' Keeps the result at Nothing until every field has been written, so a failed write
            ' does not hand back a partial array.
            Serialize = Nothing
            Try

                ar.WriteBytes(Utility.Serialize(sSchluessel))
                ar.WriteBytes(Utility.Serialize(sAusfGrp))
                ar.WriteBytes(Utility.Serialize(sNrErweiterung))
                ar.WriteBytes(Utility.Serialize(sPreis))
                ar.WriteBytes(Utility.Serialize(sRabattstufe))
                ar.WriteBytes(Utility.Serialize(sStange))
                ar.WriteBytes(Utility.Serialize(sVerschnitt))
                ar.WriteBytes(Utility.Serialize(sDoppelschnitt))
                ar.WriteBytes(Utility.Serialize(sBestellNr))

                ' ToArray runs before the Finally block closes the stream, so the bytes are
                ' captured while it is still open.
                Serialize = ar.ToArray()
            Finally
                ' Flushes and closes the stream whether or not a write threw.
                ar.Flush()
                ar.Close()
            End Try
        End Function

        #End Region

    End Class
End Namespace
