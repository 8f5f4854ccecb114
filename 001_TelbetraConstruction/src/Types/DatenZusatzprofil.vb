' Holds one record made of a width, a thickness, a status, a flag and four fixed-width text
' fields, and converts it to and from a byte array. Serialize sizes an ArchiveStream from SizeOf
' and writes the eight fields in a set order. Deserialize, also called by the byte-array
' constructor, reads them back in that same order, so the member lists in Deserialize, SizeOf and
' Serialize must stay in step. Clone builds a copy whose FixedString values are separate
' instances, because every setter wraps its value in a new FixedString.
Imports Telbetra.Construction.Text
Imports Telbetra.Framework.IO


Namespace Types

    ''' <summary>
    ''' Datenfeldeinheit für Infofeld Zusatzprofile
    ''' </summary>
    Public NotInheritable Class DatenZusatzprofil
        Implements ISimpleCloneable(Of DatenZusatzprofil)
        Implements ITransformable

        ''' <summary>
        ''' Reported only through Version. Serialize writes no version value into the bytes it
        ''' produces.
        ''' </summary>
        Private Const s_Version As Integer = 1

        Public Sub New()
        End Sub ' New

        ''' <summary>
        ''' Field initializers run before this body, so all four FixedString fields already exist
        ''' with their widths when Deserialize assigns through the setters.
        ''' </summary>
        Public Sub New(ByVal transformation As Byte())
            Deserialize(transformation)
        End Sub ' New

        Public Property eBreite As Single

        Public Property eDicke As Single

        Public Property iStatus As Short

        Public Property bFarbneutral As Boolean

        ''' <summary>
        ''' The width of 30 is kept for the object's lifetime. The setter never takes over the
        ''' caller's width; it builds a new FixedString of m_sBez.Length from the given value.
        ''' </summary>
        Private m_sBez As New FixedString(30)
        Public Property sBez As FixedString
            Get
                Return m_sBez
            End Get

            Set(ByVal value As FixedString)
                ' Nothing is refused rather than stored, and the field starts as a real
                ' FixedString, so the getter never returns Nothing to SizeOf, Serialize or Clone.
                If value Is Nothing Then
                    Throw New ArgumentNullException(NameOf(value))
                End If
                m_sBez = New FixedString(m_sBez.Length, value)
            End Set
        End Property

        Private m_sSkizze As New FixedString(8)
        Public Property sSkizze As FixedString
            Get
                Return m_sSkizze
            End Get

            Set(ByVal value As FixedString)
                If value Is Nothing Then
                    Throw New ArgumentNullException(NameOf(value))
                End If
                m_sSkizze = New FixedString(m_sSkizze.Length, value)
            End Set
        End Property

        Private m_sEinheit As New FixedString(20)
        Public Property sEinheit As FixedString
            Get
                Return m_sEinheit
            End Get

            Set(ByVal value As FixedString)
                If value Is Nothing Then
                    Throw New ArgumentNullException(NameOf(value))
                End If
                m_sEinheit = New FixedString(m_sEinheit.Length, value)
            End Set
        End Property

        ''' <summary>
        ''' Two characters wide. For example, assigning a FixedString of any other length still
        ''' yields a new value built with length 2.
        ''' </summary>
        Private m_sKzEinheit As New FixedString(2)
        Public Property sKzEinheit As FixedString
            Get
                Return m_sKzEinheit
            End Get

            Set(ByVal value As FixedString)
                If value Is Nothing Then
                    Throw New ArgumentNullException(NameOf(value))
                End If
                m_sKzEinheit = New FixedString(m_sKzEinheit.Length, value)
            End Set
        End Property

        Public ReadOnly Property Version As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        ''' <summary>
        ''' Reads the fields in exactly the order Serialize writes them; reordering either list puts
        ''' values into the wrong fields from the change onward. The stream is flushed and closed in
        ''' Finally even when a read throws, and the exception then propagates with the fields read
        ''' so far already set.
        ''' </summary>
        Public Sub Deserialize(ByVal transformation As Byte()) Implements ITransformable.Deserialize
            Dim strm As New ArchiveStream(transformation)
            Try
                Utility.Deserialize(strm, eBreite)
                Utility.Deserialize(strm, eDicke)
                Utility.Deserialize(strm, iStatus)
                Utility.Deserialize(strm, bFarbneutral)
                Utility.Deserialize(strm, sBez)
                Utility.Deserialize(strm, sSkizze)
                Utility.Deserialize(strm, sEinheit)
                Utility.Deserialize(strm, sKzEinheit)
            Finally
                strm.Flush()
                strm.Close()
            End Try
        End Sub ' Deserialize

        ''' <summary>
        ''' The FixedString clones pass through the setters, which wrap them again at the new
        ''' object's own widths. The Single, Short and Boolean fields are value types and copy
        ''' directly.
        ''' </summary>
        Public Function Clone() As DatenZusatzprofil Implements ISimpleCloneable(Of DatenZusatzprofil).Clone
            Return New DatenZusatzprofil() With {
                .eBreite = eBreite,
                .eDicke = eDicke,
                .iStatus = iStatus,
                .bFarbneutral = bFarbneutral,
                .sBez = sBez.Clone(),
                .sSkizze = sSkizze.Clone(),
                .sEinheit = sEinheit.Clone(),
                .sKzEinheit = sKzEinheit.Clone()
            }
        End Function ' Clone

        ''' <summary>
        ''' Sums the sizes of the same eight fields Serialize writes, in the same order. Serialize
        ''' uses this total to presize its stream, so a field added to one must be added to both.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Return 0 +
                   Utility.SizeOf(eBreite) +
                   Utility.SizeOf(eDicke) +
                   Utility.SizeOf(iStatus) +
                   Utility.SizeOf(bFarbneutral) +
                   Utility.SizeOf(sBez) +
                   Utility.SizeOf(sSkizze) +
                   Utility.SizeOf(sEinheit) +
                   Utility.SizeOf(sKzEinheit)
        End Function ' SizeOf

        ''' <summary>
        ''' If any write throws, Finally still flushes and closes the stream and the exception
        ''' propagates past Return.
        ''' </summary>
        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim strm As New ArchiveStream(SizeOf())
            Dim result As Byte() = Nothing
            Try
                strm.WriteBytes(Utility.Serialize(eBreite))
                strm.WriteBytes(Utility.Serialize(eDicke))
                strm.WriteBytes(Utility.Serialize(iStatus))
                strm.WriteBytes(Utility.Serialize(bFarbneutral))
                strm.WriteBytes(Utility.Serialize(sBez))
                strm.WriteBytes(Utility.Serialize(sSkizze))
                strm.WriteBytes(Utility.Serialize(sEinheit))
                strm.WriteBytes(Utility.Serialize(sKzEinheit))
                result = strm.ToArray()
            Finally
                strm.Flush()
                strm.Close()
            End Try
            Return result
        End Function ' Serialize

    End Class ' DatenZusatzprofil

End Namespace ' Telbetra.Construction.Types
