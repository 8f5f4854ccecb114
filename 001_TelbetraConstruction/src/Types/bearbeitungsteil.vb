' Holds one record and converts it to and from a byte array for ITransformable. The record has a
' number (snr), two characters (lage, kz), Short positions x and y, Single values origx and origy,
' a six-element Short array daten, and Integer breite and hoehe. Serialize sizes its ArchiveStream
' with SizeOf and writes the ten properties in order. Deserialize, also called by the byte-array
' constructor, reads them back in that same order. Clone builds a new record, copies each value
' and copies daten element by element into the clone's own array.
Imports Telbetra.Framework.IO

Namespace Types

    <Serializable()>
    Public NotInheritable Class bearbeitungsteil : Implements ISimpleCloneable(Of bearbeitungsteil), ITransformable
        ''' <summary>
        ''' version number
        ''' </summary>
        ''' <remarks>
        ''' <list type="bullet">
        '''   <item>Version 1: initial implementation</item>
        ''' </list>
        ''' </remarks>
        Private Const s_Version As Integer = 1

        ''' <summary>
        ''' Sets the daten elements to 0 through the Utility helper. The array already exists at
        ''' this point, because the field declaration runs before this constructor body.
        ''' </summary>
        Public Sub New()
            Utility.Initialize(daten, CShort(0))
        End Sub

        ''' <summary>
        ''' The daten array already exists from its declaration when Deserialize reads into it.
        ''' </summary>
        Public Sub New(ByVal transformation As Byte())

            ' Call Deserialize.
            Me.Deserialize(transformation)

        End Sub

        Private m_snr As Short
        Private m_lage As Char
        Private m_x As Short
        Private m_y As Short
        Private m_origx As Single
        Private m_origy As Single
        ''' <summary>
        ''' m_daten(5) declares indices 0 to 5, so daten always has exactly six elements. The setter
        ''' below copies into this array and never replaces it.
        ''' </summary>
        Private m_daten(5) As Short
        Private m_kz As Char
        Private m_breite As Integer
        Private m_hoehe As Integer

        Public Property snr As Short
            Get
                Return Me.m_snr
            End Get
            Set(value As Short)
                Me.m_snr = value
            End Set
        End Property

        Public Property lage As Char
            Get
                Return Me.m_lage
            End Get
            Set(value As Char)
                Me.m_lage = value
            End Set
        End Property

        Public Property x As Short
            Get
                Return Me.m_x
            End Get
            Set(value As Short)
                Me.m_x = value
            End Set
        End Property

        Public Property y As Short
            Get
                Return Me.m_y
            End Get
            Set(value As Short)
                Me.m_y = value
            End Set
        End Property

        Public Property origx As Single
            Get
                Return Me.m_origx
            End Get
            Set(value As Single)
                Me.m_origx = value
            End Set
        End Property

        Public Property origy As Single
            Get
                Return Me.m_origy
            End Get
            Set(value As Single)
                Me.m_origy = value
            End Set
        End Property

        ''' <summary>
        ''' The getter returns the record's own array, so a caller that changes an element changes
        ''' this record. The setter refuses Nothing and, with ArgumentOutOfRangeException, any array
        ''' whose length is not six, then copies the elements in. For example, a five-element array
        ''' throws, while a six-element one is copied, so the caller's array stays separate from
        ''' this record.
        ''' </summary>
        Public Property daten As Short()
            Get
                Return Me.m_daten
            End Get
            Set(value As Short())
                If value Is Nothing Then
                    Throw New System.ArgumentNullException("value")
                End If
                If Me.m_daten.Length <> value.Length Then
                    Throw New System.ArgumentOutOfRangeException("value")
                End If
                System.Array.Copy(value, Me.m_daten, value.Length)
            End Set
        End Property

        Public Property kz As Char
            Get
                Return Me.m_kz
            End Get
            Set(value As Char)
                Me.m_kz = value
            End Set
        End Property

        Public Property breite As Integer
            Get
                Return Me.m_breite
            End Get
            Set(value As Integer)
                Me.m_breite = value
            End Set
        End Property

        Public Property hoehe As Integer
            Get
                Return Me.m_hoehe
            End Get
            Set(value As Integer)
                Me.m_hoehe = value
            End Set
        End Property

        ''' <summary>
        ''' Returns the version number of this type.
        ''' </summary>
        ''' <returns>Version number</returns>
        ''' <remarks>Not to be confused with <see cref="s_Version"/></remarks>
        Public ReadOnly Property Version As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        ''' <summary>
        ''' Reads the ten properties in the same order Serialize writes them, with daten after origy
        ''' and before kz. Finally flushes and closes the reader even when a read fails.
        ''' </summary>
        Public Sub Deserialize(ByVal transformation As Byte()) Implements ITransformable.Deserialize

            Dim reader As New ArchiveStream(transformation)
            Try

                Utility.Deserialize(reader, Me.snr)
                Utility.Deserialize(reader, Me.lage)
                Utility.Deserialize(reader, Me.x)
                Utility.Deserialize(reader, Me.y)
                Utility.Deserialize(reader, Me.origx)
                Utility.Deserialize(reader, Me.origy)
                Utility.Deserialize(reader, Me.daten)
                Utility.Deserialize(reader, Me.kz)
                Utility.Deserialize(reader, Me.breite)
                Utility.Deserialize(reader, Me.hoehe)

            Finally
                reader.Flush()
                reader.Close()
            End Try

        End Sub

        ''' <summary>
        ''' New gives the clone its own six-element daten array, and Array.Copy fills that array
        ''' from this one instead of sharing it. All other fields are value types and copy directly.
        ''' </summary>
        Public Shadows Function Clone() As bearbeitungsteil Implements ISimpleCloneable(Of bearbeitungsteil).Clone

            Dim clonedObj As New bearbeitungsteil

            clonedObj.snr = Me.snr
            clonedObj.lage = Me.lage
            clonedObj.x = Me.x
            clonedObj.y = Me.y
            clonedObj.origx = Me.origx
            clonedObj.origy = Me.origy

            Array.Copy(Me.daten, clonedObj.daten, Me.daten.Length)

            clonedObj.kz = Me.kz
            clonedObj.breite = Me.breite
            clonedObj.hoehe = Me.hoehe

            Return clonedObj

        End Function

        ''' <summary>
        ''' Sums Utility.SizeOf over the ten properties in Serialize's order, counting the whole
        ''' daten array. Serialize hands this total to ArchiveStream.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf

            Return 0 _
                 + Utility.SizeOf(Me.snr) _
                 + Utility.SizeOf(Me.lage) _
                 + Utility.SizeOf(Me.x) _
                 + Utility.SizeOf(Me.y) _
                 + Utility.SizeOf(Me.origx) _
                 + Utility.SizeOf(Me.origy) _
                 + Utility.SizeOf(Me.daten) _
                 + Utility.SizeOf(Me.kz) _
                 + Utility.SizeOf(Me.breite) _
                 + Utility.SizeOf(Me.hoehe)

        End Function

        Public Function Serialize() As Byte() Implements ITransformable.Serialize

            Dim writer As New ArchiveStream(SizeOf)
            Try

                writer.WriteBytes(Utility.Serialize(Me.snr))
                writer.WriteBytes(Utility.Serialize(Me.lage))
                writer.WriteBytes(Utility.Serialize(Me.x))
                writer.WriteBytes(Utility.Serialize(Me.y))
                writer.WriteBytes(Utility.Serialize(Me.origx))
                writer.WriteBytes(Utility.Serialize(Me.origy))
                writer.WriteBytes(Utility.Serialize(Me.daten))
                writer.WriteBytes(Utility.Serialize(Me.kz))
                writer.WriteBytes(Utility.Serialize(Me.breite))
                writer.WriteBytes(Utility.Serialize(Me.hoehe))

                ' The array is taken before Finally flushes and closes the writer.
                Return writer.ToArray

            Finally
                writer.Flush()
                writer.Close()
            End Try

        End Function

    End Class

End Namespace
