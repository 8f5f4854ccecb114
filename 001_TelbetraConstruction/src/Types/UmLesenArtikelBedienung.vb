' Holds one fixed-layout record of byte fields, including a block of 30 UmLesenArtikel entries,
' and converts it to and from a flat byte array. Both constructors allocate every field first, and
' the byte-array constructor then overwrites those defaults through Deserialize. SizeOf, Serialize
' and Deserialize all walk the same seven fields in the same order: sSchluessel, the four Welle
' fields, the article block, then sFrei. Clone builds a fresh instance and fills it with clones of
' each field, so the copy gets its own field objects.
Imports System.Linq
Imports System.Runtime.InteropServices
Imports Telbetra.Framework.Interop
Imports Telbetra.Framework.IO

Namespace Types
    Public NotInheritable Class UmLesenArtikelBedienung
        Implements ISimpleCloneable(Of UmLesenArtikelBedienung)

        Implements ITransformable

        #Region " Definitionen "

        ''' <summary> Suchschlüssel (Validieruing9 </summary>
        Private m_sSchluessel As Byte24

        ''' <summary> Welle </summary>
        Private m_sWelle As Byte11

        ''' <summary> Welle Abzug Bediennung </summary>
        Private m_sWelleAbzugBedienSeite As Byte5

        ''' <summary> Welle Abzug Mitte </summary>
        Private m_sWelleAbzugMitte As Byte5

        ''' <summary> Welle Abzug End </summary>
        Private m_sWelleAbzugEndSeite As Byte5

        ''' <summary> Artikel </summary>
        Private m_tArtikel() As UmLesenArtikel

        ''' <summary> Frei </summary>
        Private m_sFrei As Byte11

        ''' <summary> Version der Serialisierungs-Routinen. </summary>
        Private Const s_Version As Integer = 1

        #End Region

        #Region " Konstrukteure "

        Public Sub New()
            ' ReDim with upper bound 29 gives 30 entries, indices 0 to 29. The tArtikel setter and
            ' Clone both depend on this fixed length.
            ReDim m_tArtikel(29)
            m_sSchluessel = New Byte24
            m_sWelle = New Byte11
            m_sWelleAbzugBedienSeite = New Byte5
            m_sWelleAbzugMitte = New Byte5
            m_sWelleAbzugEndSeite = New Byte5
            ' Initialize receives the array through the tArtikel getter, so it works on the
            ' 30-entry array allocated just above.
            Utility.Initialize(tArtikel)
            m_sFrei = New Byte11
        End Sub

        ''' <summary>
        ''' Allocates the same fields as the parameterless constructor before reading, so each read
        ''' in Deserialize starts from an allocated field rather than Nothing.
        ''' </summary>
        Public Sub New(ByVal transformation As Byte())
            ReDim m_tArtikel(29)
            m_sSchluessel = New Byte24
            m_sWelle = New Byte11
            m_sWelleAbzugBedienSeite = New Byte5
            m_sWelleAbzugMitte = New Byte5
            m_sWelleAbzugEndSeite = New Byte5
            Utility.Initialize(tArtikel)
            m_sFrei = New Byte11
            ' Runs last, so the values read from the byte array replace the freshly allocated
            ' defaults.
            Deserialize(transformation)
        End Sub

        #End Region

        #Region " Eigenschaften "

        ''' <summary> Suchschlüssel (Validieruing9 </summary>
        Public Property sSchluessel() As Byte24
            Get
                Return m_sSchluessel
            End Get
            Set(value As Byte24)
                ' Rejecting Nothing keeps SizeOf, Serialize and Clone from reaching a missing
                ' field. The other setters below make the same check.
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sSchluessel = value
            End Set
        End Property

        ''' <summary> Welle </summary>
        Public Property sWelle() As Byte11
            Get
                Return m_sWelle
            End Get
            Set(value As Byte11)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sWelle = value
            End Set
        End Property

        ''' <summary> Welle Abzug Bediennung </summary>
        Public Property sWelleAbzugBedienSeite() As Byte5
            Get
                Return m_sWelleAbzugBedienSeite
            End Get
            Set(value As Byte5)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sWelleAbzugBedienSeite = value
            End Set
        End Property

        ''' <summary> Welle Abzug Mitte </summary>
        Public Property sWelleAbzugMitte() As Byte5
            Get
                Return m_sWelleAbzugMitte
            End Get
            Set(value As Byte5)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sWelleAbzugMitte = value
            End Set
        End Property

        ''' <summary> Welle Abzug End </summary>
        Public Property sWelleAbzugEndSeite() As Byte5
            Get
                Return m_sWelleAbzugEndSeite
            End Get
            Set(value As Byte5)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sWelleAbzugEndSeite = value
            End Set
        End Property

        ''' <summary> Artikel </summary>
        Public Property tArtikel() As UmLesenArtikel()
            Get
                Return m_tArtikel
            End Get
            Set(value() As UmLesenArtikel)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' The article block keeps its length of 30. A replacement with 29 or 31 entries
                ' throws. A replacement with 30 entries is copied element by element into the
                ' existing array, so an array obtained earlier from the getter stays current.
                If m_tArtikel.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_tArtikel, value.Length)
            End Set
        End Property

        ''' <summary> Frei </summary>
        Public Property sFrei() As Byte11
            Get
                Return m_sFrei
            End Get
            Set(value As Byte11)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sFrei = value
            End Set
        End Property

        ''' <summary>
        ''' Returns the constant 1. Serialize does not write this number into the byte array, so it
        ''' is only reported to ITransformable callers.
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
            ' Reads the fields in exactly the order Serialize writes them. This class adds no
            ' markers between fields, so reordering either method breaks the round trip.
            Dim ar As New ArchiveStream(transformation)
            Try
                Utility.Deserialize(ar, sSchluessel)
                Utility.Deserialize(ar, sWelle)
                Utility.Deserialize(ar, sWelleAbzugBedienSeite)
                Utility.Deserialize(ar, sWelleAbzugMitte)
                Utility.Deserialize(ar, sWelleAbzugEndSeite)
                Utility.Deserialize(ar, tArtikel)
                Utility.Deserialize(ar, sFrei)
            Finally
                ' Runs even when a read throws, so the stream is closed before the exception
                ' reaches the caller.
                ar.Flush()
                ar.Close()
            End Try
        End Sub

        Public Function Clone() As UmLesenArtikelBedienung Implements ISimpleCloneable(Of UmLesenArtikelBedienung).Clone
            ' The new instance already owns its own 30-entry article array, which Utility.Clone
            ' fills below.
            Dim tNew As New UmLesenArtikelBedienung()
            tNew.sSchluessel = sSchluessel.Clone()
            tNew.sWelle = sWelle.Clone()
            tNew.sWelleAbzugBedienSeite = sWelleAbzugBedienSeite.Clone()
            tNew.sWelleAbzugMitte = sWelleAbzugMitte.Clone()
            tNew.sWelleAbzugEndSeite = sWelleAbzugEndSeite.Clone()
            ' Passes the new instance's own array as the target, so the article block is filled in
            ' place and keeps its 30 entries.
            Utility.Clone(tArtikel, tNew.tArtikel)
            tNew.sFrei = sFrei.Clone()
            Return tNew
        End Function

        ''' <summary> Größe ITransformable </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            ' Sums the field sizes in the same order that Serialize writes them. The article term
            ' covers the whole 30-entry array.
            SizeOf = 0 _
                   + Utility.SizeOf(sSchluessel) _
                   + Utility.SizeOf(sWelle) _
                   + Utility.SizeOf(sWelleAbzugBedienSeite) _
                   + Utility.SizeOf(sWelleAbzugMitte) _
                   + Utility.SizeOf(sWelleAbzugEndSeite) _
                   + Utility.SizeOf(tArtikel) _
                   + Utility.SizeOf(sFrei)
        End Function

        ''' <summary> Speichern ITransformable </summary>
        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            ' The stream is built from the SizeOf total, so a field added here must also be added
            ' to SizeOf and Deserialize.
            Dim ar As New ArchiveStream(SizeOf())
            ' The result is assigned only after every write succeeds. If a write throws, the
            ' Finally block still closes the stream and the exception propagates.
            Serialize = Nothing
            Try

                ar.WriteBytes(Utility.Serialize(sSchluessel))
                ar.WriteBytes(Utility.Serialize(sWelle))
                ar.WriteBytes(Utility.Serialize(sWelleAbzugBedienSeite))
                ar.WriteBytes(Utility.Serialize(sWelleAbzugMitte))
                ar.WriteBytes(Utility.Serialize(sWelleAbzugEndSeite))
                ar.WriteBytes(Utility.Serialize(tArtikel))
                ar.WriteBytes(Utility.Serialize(sFrei))

                Serialize = ar.ToArray()
            Finally
                ar.Flush()
                ar.Close()
            End Try
        End Function

        #End Region

    End Class
End Namespace
