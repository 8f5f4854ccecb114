' Represents a field to be corrected as a flat record of two Chars, three Shorts, an echtkoord, a
' Single and a further Short, and converts it to and from bytes. Serialize allocates an
' ArchiveStream of SizeOf() bytes and writes the eight fields in declaration order. Deserialize
' reads them back in the same order, so the field order in Serialize, Deserialize and SizeOf must
' stay identical. Both constructors assign an echtkoord first, because the koord setter rejects
' Nothing. Clone takes koord.Clone() rather than the reference itself.
Imports Telbetra.Framework.IO


Namespace Types
    ''' <summary>
    ''' Provides a std field as a NRF1 element to be corrected immediately after finish processing.
    ''' </summary>
    Public NotInheritable Class feldkorrektur
        Implements ITransformable, ISimpleCloneable(Of feldkorrektur)


#Region "Private Fields"
        Private m_typ As Char
        Private m_kurs As Char
        Private m_snr1 As Short
        Private m_snr2 As Short
        Private m_snr As Short
        ''' <summary>
        ''' Set only through the property, which refuses Nothing; both constructors assign one, so
        ''' koord is not null after construction.
        ''' </summary>
        Private m_koord As echtkoord
        Private m_breite As Single
        Private m_ptr As Short
        Private Const s_Version As Integer = 1
#End Region


#Region "Public Properties"
        Public Property typ() As Char
            Get
                Return m_typ
            End Get

            Set(ByVal value As Char)
                m_typ = value
            End Set
        End Property


        Public Property kurs() As Char
            Get
                Return m_kurs
            End Get

            Set(ByVal value As Char)
                m_kurs = value
            End Set
        End Property


        Public Property snr1() As Short
            Get
                Return m_snr1
            End Get

            Set(ByVal value As Short)
                m_snr1 = value
            End Set
        End Property


        Public Property snr2() As Short
            Get
                Return m_snr2
            End Get

            Set(ByVal value As Short)
                m_snr2 = value
            End Set
        End Property


        Public Property snr() As Short
            Get
                Return m_snr
            End Get

            Set(ByVal value As Short)
                m_snr = value
            End Set
        End Property


        Public Property koord() As echtkoord
            Get
                Return m_koord
            End Get

            Set(ByVal value As echtkoord)
                ' Rejecting Nothing lets Clone, SizeOf and Serialize call into koord without a
                ' null check.
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                m_koord = value
            End Set
        End Property


        Public Property breite() As Single
            Get
                Return m_breite
            End Get

            Set(ByVal value As Single)
                m_breite = value
            End Set
        End Property


        Public Property ptr() As Short
            Get
                Return m_ptr
            End Get

            Set(ByVal value As Short)
                m_ptr = value
            End Set
        End Property
#End Region


#Region "Public Constructors"
        Public Sub New()
            koord = New echtkoord
        End Sub


        Public Sub New(ByVal transformation() As Byte)
            ' Assigned before Deserialize so that koord is already an object when it is passed to
            ' Utility.Deserialize.
            koord = New echtkoord
            Deserialize(transformation)
        End Sub
#End Region


#Region "Implemented Interfaces"

        Public ReadOnly Property Version() As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property


        Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
            Dim archive As New ArchiveStream(transformation)

            ' The order is typ, kurs, snr1, snr2, snr, koord, breite, ptr, the same as Serialize
            ' writes; the three Shorts would silently swap values if reordered here alone.
            Try
                Utility.Deserialize(archive, typ)
                Utility.Deserialize(archive, kurs)
                Utility.Deserialize(archive, snr1)
                Utility.Deserialize(archive, snr2)
                Utility.Deserialize(archive, snr)
                Utility.Deserialize(archive, koord)
                Utility.Deserialize(archive, breite)
                Utility.Deserialize(archive, ptr)
            Finally
                ' The stream is flushed and closed even if a read fails.
                archive.Flush()
                archive.Close()
            End Try
        End Sub

#End Region


#Region "Public Methods"
        Public Function Clone() As feldkorrektur Implements ISimpleCloneable(Of feldkorrektur).Clone
            Dim result As New feldkorrektur

            result.typ = typ
            result.kurs = kurs
            result.snr1 = snr1
            result.snr2 = snr2
            result.snr = snr
            ' Takes koord.Clone() rather than the reference held by this instance.
            result.koord = koord.Clone()
            result.breite = breite
            result.ptr = ptr

            Return result
        End Function


        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            ' Sums the fields in the same order Serialize writes them; the result is the capacity
            ' passed to ArchiveStream there.
            Dim result As Integer = 0

            result += Utility.SizeOf(typ)
            result += Utility.SizeOf(kurs)
            result += Utility.SizeOf(snr1)
            result += Utility.SizeOf(snr2)
            result += Utility.SizeOf(snr)
            result += Utility.SizeOf(koord)
            result += Utility.SizeOf(breite)
            result += Utility.SizeOf(ptr)

            Return result
        End Function


        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            ' Pre-sized from SizeOf, so a field added to Serialize but not to SizeOf would not be
            ' counted in that capacity.
            Dim archive As New ArchiveStream(SizeOf())
            Dim result As Byte() = Nothing

            Try
                archive.WriteBytes(Utility.Serialize(typ))
                archive.WriteBytes(Utility.Serialize(kurs))
                archive.WriteBytes(Utility.Serialize(snr1))
                archive.WriteBytes(Utility.Serialize(snr2))
                archive.WriteBytes(Utility.Serialize(snr))
                archive.WriteBytes(Utility.Serialize(koord))
                archive.WriteBytes(Utility.Serialize(breite))
                archive.WriteBytes(Utility.Serialize(ptr))
                ' Only reached after all eight writes succeed; otherwise the exception propagates
                ' after Finally.
                result = archive.ToArray()
            Finally
                archive.Flush()
                archive.Close()
            End Try

            Return result
        End Function
#End Region

    End Class
End Namespace
