' Holds one model record made of a model number, fixed-size arrays of heights, widths, radii and
' stitch values, and a rotation angle, and converts it to and from a byte array. Serialize
' allocates a stream of SizeOf bytes and writes the six members in declaration order. Deserialize
' reads them back in the same order, so the three methods must stay aligned whenever a member is
' added or moved. The array lengths are part of that layout: three heights, three widths, four
' radii and four stitch values.
Imports Telbetra.Framework.IO

Namespace Types

    ''' <summary>
    ''' Repräsentiert einen Modell-Onlinedatensatz.
    ''' </summary>
    Public NotInheritable Class ModellOnlinedaten
        Implements ISimpleCloneable(Of ModellOnlinedaten)
        Implements ITransformable

        'Grundwerte
        '----------
        Private Const s_Version As Integer = 1
        Private m_iModellNr As Short
        ''' <summary>
        ''' Bounds 0 To 2 give three elements, so eHoehe and eBreite are three long. eRadius and
        ''' eStich, declared 0 To 3, are four long.
        ''' </summary>
        Private m_eHoehe(0 To 2) As Single
        Private m_eBreite(0 To 2) As Single
        Private m_eRadius(0 To 3) As Single
        Private m_eStich(0 To 3) As Single
        Private m_eDrehwinkel As Single

#Region " Public Properties "

        Public Property iModellNr() As Short
            Get
                Return m_iModellNr
            End Get
            Set(ByVal value As Short)
                m_iModellNr = value
            End Set
        End Property

        ''' <summary>
        ''' The getter hands out the field array itself, so callers can change single heights in
        ''' place without going through the setter.
        ''' </summary>
        Public Property eHoehe() As Single()
            Get
                Return m_eHoehe
            End Get
            Set(ByVal value As Single())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' The setter keeps the array length fixed. A three-element array is copied element
                ' by element into the existing field, while a two- or four-element array throws
                ' ArgumentOutOfRangeException.
                If m_eHoehe.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")

                Array.Copy(value, m_eHoehe, value.Length)
            End Set
        End Property

        Public Property eBreite() As Single()
            Get
                Return m_eBreite
            End Get
            Set(ByVal value As Single())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                If m_eBreite.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")

                Array.Copy(value, m_eBreite, value.Length)
            End Set
        End Property

        Public Property eRadius() As Single()
            Get
                Return m_eRadius
            End Get
            Set(ByVal value As Single())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' The same rule applies with four elements: eRadius accepts only a four-element
                ' array and copies its values, so the array reference held by other callers stays
                ' valid.
                If m_eRadius.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")

                Array.Copy(value, m_eRadius, value.Length)
            End Set
        End Property

        Public Property eStich() As Single()
            Get
                Return m_eStich
            End Get
            Set(ByVal value As Single())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                If m_eStich.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")

                Array.Copy(value, m_eStich, value.Length)
            End Set
        End Property

        Public Property eDrehwinkel() As Single
            Get
                Return m_eDrehwinkel
            End Get
            Set(ByVal value As Single)
                m_eDrehwinkel = value
            End Set
        End Property

#End Region


#Region " Constructors "

        ''' <summary>
        ''' Standardkonstruktor. Initialisiert die Höhen etc.
        ''' </summary>
        Public Sub New()
            ' Each array is set to zero element by element, using the arrays created by the field
            ' initializers.
            Utility.Initialize(Of Single)(eHoehe, 0)
            Utility.Initialize(Of Single)(eBreite, 0)
            Utility.Initialize(Of Single)(eRadius, 0)
            Utility.Initialize(Of Single)(eStich, 0)
        End Sub


        ''' <summary>
        ''' Erzeugt einen Modell-Onlinedatensatz aus Rohdaten.
        ''' </summary>
        ''' <param name="transformation">Beinhaltet die Serialisierung eines <see cref="ModellOnlinedaten">Datensatzes</see>.</param>
        ''' <remarks>
        ''' Vorraussetzung für die Deserialisierung ist, daß zu diesem Zeitpunkt alle serialisierten Daten korrekt gelesen werden können.
        ''' </remarks>
        Public Sub New(ByVal transformation As Byte())
            ' The arrays already exist here because field initializers run before the constructor
            ' body, so Deserialize can read the values into them.
            Deserialize(transformation)
        End Sub

#End Region


#Region " ITransformable Interface "

        ''' <summary>
        ''' Ermittelt eine Versionierung. Folgeversionen müssen eine höhere Nummer besitzen.
        ''' </summary>
        Public ReadOnly Property Version() As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        ''' <summary>
        ''' Deserialisiert einen Datensatz und liest mögliche Versionen.
        ''' </summary>
        ''' <param name="transformation">Beinhaltet die serialisierten Daten.</param>
        Public Sub Deserialize(ByVal transformation As Byte()) Implements ITransformable.Deserialize
            ' The read order is iModellNr, eHoehe, eBreite, eRadius, eStich, eDrehwinkel. It must
            ' match Serialize and SizeOf, or stored records are read into the wrong members.
            Dim reader As New ArchiveStream(transformation)
            Try
                Utility.Deserialize(Of Short)(reader, iModellNr)
                Utility.Deserialize(Of Single)(reader, eHoehe)
                Utility.Deserialize(Of Single)(reader, eBreite)
                Utility.Deserialize(Of Single)(reader, eRadius)
                Utility.Deserialize(Of Single)(reader, eStich)
                Utility.Deserialize(Of Single)(reader, eDrehwinkel)
            Finally
                ' This also runs when a read throws, so the stream is closed before the exception
                ' propagates.
                reader.Flush()
                reader.Close()
            End Try
        End Sub

#End Region

#Region " ISimpleCloneable Interface "

        ''' <summary>
        ''' Erzeugt ein Duplikat des Objekts.
        ''' </summary>
        ''' <returns>Duplikat des Objekts.</returns>
        Public Function Clone() As ModellOnlinedaten Implements ISimpleCloneable(Of ModellOnlinedaten).Clone
            Dim result As New ModellOnlinedaten

            result.iModellNr = iModellNr
            ' The copy targets are the result's own arrays, created by its constructor with the
            ' same lengths. Array.Copy therefore cannot run past their ends, and no array is
            ' shared with the original.
            System.Array.Copy(eHoehe, result.eHoehe, eHoehe.Length)
            System.Array.Copy(eBreite, result.eBreite, eBreite.Length)
            System.Array.Copy(eRadius, result.eRadius, eRadius.Length)
            System.Array.Copy(eStich, result.eStich, eStich.Length)
            result.eDrehwinkel = eDrehwinkel

            Return result
        End Function

#End Region

#Region " Other Public Methods "

        ''' <summary>
        ''' Ermittelt die benötigte Größe zur Serialisierung des Objekts.
        ''' </summary>
        ''' <returns>Serialisierte Größe.</returns>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            ' The sum uses the same six members as Serialize, so the stream it sizes matches what
            ' gets written.
            Return 0 _
                + Utility.SizeOf(Of Short)(iModellNr) _
                + Utility.SizeOf(Of Single)(eHoehe) _
                + Utility.SizeOf(Of Single)(eBreite) _
                + Utility.SizeOf(Of Single)(eRadius) _
                + Utility.SizeOf(Of Single)(eStich) _
                + Utility.SizeOf(Of Single)(eDrehwinkel)
        End Function

        ''' <summary>
        ''' Serialisiert diesen Datensatz in einen Datenstrom von Bytes.
        ''' </summary>
        ''' <returns>Serialisierte Daten.</returns>
        ''' <exception cref="System.IO.IOException">Gibt es Probleme mit dem Datenstrom.</exception>
        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            ' The stream is created with SizeOf as its size; only the six member values are
            ' written, not the Version number.
            Dim writer As New ArchiveStream(SizeOf())
            Dim result As Byte() = Nothing
            Try
                writer.WriteBytes(Utility.Serialize(Of Short)(iModellNr))
                writer.WriteBytes(Utility.Serialize(Of Single)(eHoehe))
                writer.WriteBytes(Utility.Serialize(Of Single)(eBreite))
                writer.WriteBytes(Utility.Serialize(Of Single)(eRadius))
                writer.WriteBytes(Utility.Serialize(Of Single)(eStich))
                writer.WriteBytes(Utility.Serialize(Of Single)(eDrehwinkel))
                ' ToArray is taken inside the Try, before Flush and Close in the Finally. If a
                ' write throws, the exception propagates and no array is returned.
                result = writer.ToArray()
            Finally
                writer.Flush()
                writer.Close()
            End Try
            Return result
        End Function

#End Region

    End Class

End Namespace
