' Holds a fixed-layout record of a key, a text field, sPalNr and a block of 53 Byte1 entries named
' sFrei, and converts it to and from a flat byte array. Both constructors allocate and initialize
' every field, and the byte-array constructor then overwrites them through Deserialize. SizeOf,
' Serialize and Deserialize visit the four fields in one shared order. Clone copies the scalar
' fields through their setters and fills the new instance's own sFrei array in place.
Imports System.Linq
Imports System.Runtime.InteropServices
Imports Telbetra.Framework.Interop
Imports Telbetra.Framework.IO

Namespace Types
    Public NotInheritable Class UmLesenAusfuehrungFarbe
        Implements ISimpleCloneable(Of UmLesenAusfuehrungFarbe)

        Implements ITransformable

        #Region " Definitionen "

        ''' <summary> Suchschlüssel </summary>
        Private m_sSchluessel As Byte24

        ''' <summary> Text </summary>
        Private m_sText As Byte30

        ''' <summary> Pal-Nr. </summary>
        Private m_sPalNr As Byte3

        ''' <summary> Frei </summary>
        Private m_sFrei() As Byte1

        ''' <summary> Version der Serialisierungs-Routinen. </summary>
        Private Const s_Version As Integer = 1

        #End Region

        #Region " Konstrukteure "

        Public Sub New()
            ' Upper bound 52 gives 53 entries, indices 0 to 52. The sFrei setter and Clone depend
            ' on this length.
            ReDim m_sFrei(52)
            m_sSchluessel = New Byte24
            m_sText = New Byte30
            m_sPalNr = New Byte3
            ' Initialize receives the array through the sFrei getter, so it works on the 53-entry
            ' array allocated just above.
            Utility.Initialize(sFrei)
        End Sub

        ''' <summary>
        ''' Sets up the same fields as the parameterless constructor before Deserialize, so every
        ''' read has an allocated target.
        ''' </summary>
        Public Sub New(ByVal transformation As Byte())
            ReDim m_sFrei(52)
            m_sSchluessel = New Byte24
            m_sText = New Byte30
            m_sPalNr = New Byte3
            Utility.Initialize(sFrei)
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
                ' Rejecting Nothing keeps SizeOf, Serialize and Clone from reaching a missing
                ' field. The next two setters do the same.
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sSchluessel = value
            End Set
        End Property

        ''' <summary> Text </summary>
        Public Property sText() As Byte30
            Get
                Return m_sText
            End Get
            Set(value As Byte30)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sText = value
            End Set
        End Property

        ''' <summary> Pal-Nr. </summary>
        Public Property sPalNr() As Byte3
            Get
                Return m_sPalNr
            End Get
            Set(value As Byte3)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sPalNr = value
            End Set
        End Property

        ''' <summary> Frei </summary>
        Public Property sFrei() As Byte1()
            Get
                Return m_sFrei
            End Get
            Set(value() As Byte1)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' The block keeps its length of 53. A replacement of 52 entries throws. A
                ' replacement of 53 is copied into the existing array, so a reference taken
                ' earlier from the getter sees the new entries.
                If m_sFrei.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_sFrei, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Returns the constant 1, which Serialize does not write into the bytes.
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
            ' Reads in the same order Serialize writes: key, text, sPalNr, then all 53 sFrei
            ' entries. Changing one order without the other breaks the round trip.
            Dim ar As New ArchiveStream(transformation)
            Try
                Utility.Deserialize(ar, sSchluessel)
                Utility.Deserialize(ar, sText)
                Utility.Deserialize(ar, sPalNr)
                Utility.Deserialize(ar, sFrei)
            Finally
                ' Closes the stream even when a read throws, for example on an input shorter than
                ' the layout.
                ar.Flush()
                ar.Close()
            End Try
        End Sub

        Public Function Clone() As UmLesenAusfuehrungFarbe Implements ISimpleCloneable(Of UmLesenAusfuehrungFarbe).Clone
            Dim tNew As New UmLesenAusfuehrungFarbe()
            tNew.sSchluessel = sSchluessel.Clone()
            tNew.sText = sText.Clone()
            tNew.sPalNr = sPalNr.Clone()
            ' Clones into the array the new instance already allocated. Both arrays have 53
            ' entries, so the lengths match.
            Utility.Clone(sFrei, tNew.sFrei)
            Return tNew
        End Function

        ''' <summary> Größe ITransformable </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            ' The sFrei term covers all 53 entries. This total is what Serialize builds its stream
            ' from.
            SizeOf = 0 _
                   + Utility.SizeOf(sSchluessel) _
                   + Utility.SizeOf(sText) _
                   + Utility.SizeOf(sPalNr) _
                   + Utility.SizeOf(sFrei)
        End Function

        ''' <summary> Speichern ITransformable </summary>
        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            ' Built from SizeOf, so a field added here must also appear in SizeOf and Deserialize.
            Dim ar As New ArchiveStream(SizeOf())
            ' The result is assigned only after all four fields are written. If a write throws,
            ' the Finally block still closes the stream.
            Serialize = Nothing
            Try

                ar.WriteBytes(Utility.Serialize(sSchluessel))
                ar.WriteBytes(Utility.Serialize(sText))
                ar.WriteBytes(Utility.Serialize(sPalNr))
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
