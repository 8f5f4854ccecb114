' Holds one record of a character, a Single and three Int16 values, and converts it to and from a
' byte array through ITransformable. Serialize writes sKz, qptr, breite, lptr and rptr in that
' order into an ArchiveStream sized by SizeOf. Deserialize, also run by the byte-array
' constructor, reads them back in the same order. THSevsystem keeps nine of these records in its
' stk array.
Option Strict On

Imports System.Runtime.Serialization
Imports Telbetra.Framework.IO

Namespace Types
<DataContract()> _
Public NotInheritable Class THSevsysteil
    Implements ISimpleCloneable(Of THSevsysteil)
    Implements ITransformable

#Region " Konstruktoren "

    Public Sub New()
    End Sub

    ''' <summary>
    ''' No chaining to New() is needed, because every field is a value type and already holds its
    ''' default when Deserialize runs.
    ''' </summary>
    Public Sub New(ByVal transformation As Byte())
        Deserialize(transformation)
    End Sub

#End Region ' Konstruktoren

#Region " Satz-Felder "

    Public Property sKz() As Char
        Get
            Return m_sKz
        End Get
        Set(ByVal Value As Char)
            m_sKz = Value
        End Set
    End Property

    Public Property qptr() As Int16
        Get
            Return m_qptr
        End Get
        Set(ByVal Value As Int16)
            m_qptr = Value
        End Set
    End Property

    Public Property breite() As Single
        Get
            Return m_breite
        End Get
        Set(ByVal Value As Single)
            m_breite = Value
        End Set
    End Property

    Public Property lptr() As Int16
        Get
            Return m_lptr
        End Get
        Set(ByVal Value As Int16)
            m_lptr = Value
        End Set
    End Property

    Public Property rptr() As Int16
        Get
            Return m_rptr
        End Get
        Set(ByVal Value As Int16)
            m_rptr = Value
        End Set
    End Property

#End Region ' Satz-Felder

#Region " ITransformable "

    Private Const s_Version As Int32 = 1
    Public ReadOnly Property Version() As Int32 Implements ITransformable.Version
        Get
            Return s_Version
        End Get
    End Property

    ''' <summary>
    ''' The read order has to stay identical to Serialize, including the two Int16 fields after
    ''' breite. Finally closes the archive even if a read throws.
    ''' </summary>
    Public Overloads Sub Deserialize(ByVal transformation As Byte()) Implements ITransformable.Deserialize
        Dim archive As New ArchiveStream(transformation)
        Try
            archive.Deserialize(sKz)
            archive.Deserialize(qptr)
            archive.Deserialize(breite)
            archive.Deserialize(lptr)
            archive.Deserialize(rptr)
        Finally
            archive.Flush()
            archive.Close()
        End Try
    End Sub

#End Region ' ITransformable

#Region " ISimpleCloneable "

    ''' <summary>
    ''' Every field is a value type, so the object initializer copies all five values and the clone
    ''' shares nothing with this record.
    ''' </summary>
    Public Function Clone() As THSevsysteil Implements ISimpleCloneable(Of THSevsysteil).Clone
        Return New THSevsysteil() With _
        { _
            .sKz = Me.sKz, _
            .qptr = Me.qptr, _
            .breite = Me.breite, _
            .lptr = Me.lptr, _
            .rptr = Me.rptr _
        }
    End Function

#End Region ' ISimpleCloneable

#Region " private Daten "

    Private m_sKz As Char
    Private m_qptr As Int16
    Private m_breite As Single
    Private m_lptr As Int16
    Private m_rptr As Int16

#End Region ' private Daten

    ''' <summary>
    ''' Total of the five field sizes as Utility.SizeOf reports them; keep it in step with the
    ''' writes in Serialize.
    ''' </summary>
    Public Function SizeOf() As Int32 Implements ITransformable.SizeOf
        Return 0 + Utility.SizeOf(Of Char)(sKz) + Utility.SizeOf(Of Int16)(qptr) + Utility.SizeOf(Of Single)(breite) + Utility.SizeOf(Of Int16)(lptr) + Utility.SizeOf(Of Int16)(rptr)
    End Function

    ''' <summary>
    ''' The buffer is captured with ToArray before Finally flushes and closes the stream. If a write
    ''' throws, the exception passes to the caller after cleanup.
    ''' </summary>
    Public Function Serialize() As Byte() Implements ITransformable.Serialize
        Dim stream As New ArchiveStream(SizeOf)
        Dim buffer As Byte() = Nothing
        Try
            stream.WriteBytes(Utility.Serialize(Of Char)(sKz))
            stream.WriteBytes(Utility.Serialize(Of Int16)(qptr))
            stream.WriteBytes(Utility.Serialize(Of Single)(breite))
            stream.WriteBytes(Utility.Serialize(Of Int16)(lptr))
            stream.WriteBytes(Utility.Serialize(Of Int16)(rptr))
            buffer = stream.ToArray
        Finally
            stream.Flush()
            stream.Close()
        End Try
        Return buffer
    End Function

End Class ' THSevsysteil
End Namespace
