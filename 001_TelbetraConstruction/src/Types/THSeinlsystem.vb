' Holds one record of a character, an Int16 and a Single, and converts it to and from a byte array
' through ITransformable. Serialize writes lage, qptr and breite in that order into an
' ArchiveStream sized by SizeOf. Deserialize, also used by the byte-array constructor, reads them
' back in the same order. Clone copies the three values into a new instance.
Option Strict On

Imports System.Runtime.Serialization
Imports Telbetra.Framework.IO

Namespace Types
<DataContract()> _
Public NotInheritable Class THSeinlsystem
    Implements ISimpleCloneable(Of THSeinlsystem)
    Implements ITransformable

#Region " Satz-Felder "

    Public Property lage() As Char
        Get
            Return m_lage
        End Get
        Set(ByVal Value As Char)
            m_lage = Value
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

#End Region ' Satz-Felder

#Region " Konstruktoren "

    Public Sub New()
    End Sub

    ''' <summary>
    ''' This constructor does not chain to New(), because all three fields are value types that need
    ''' no allocation before Deserialize reads into them.
    ''' </summary>
    Public Sub New(ByVal transformation As Byte())
        Deserialize(transformation)
    End Sub

#End Region ' Konstruktoren

#Region " ITransformable "

    Private Const s_Version As Int32 = 1
    Public ReadOnly Property Version() As Int32 Implements ITransformable.Version
        Get
            Return s_Version
        End Get
    End Property

    ''' <summary>
    ''' The field order here has to match Serialize: a Char, then an Int16, then a Single. Swapping
    ''' two reads would misalign every field that follows.
    ''' </summary>
    Public Overloads Sub Deserialize(ByVal transformation As Byte()) Implements ITransformable.Deserialize
        Dim archive As New ArchiveStream(transformation)
        Try
            archive.Deserialize(lage)
            archive.Deserialize(qptr)
            archive.Deserialize(breite)
        Finally
            archive.Flush()
            archive.Close()
        End Try
    End Sub

#End Region ' ITransformable

#Region " ISimpleCloneable "

    Public Function Clone() As THSeinlsystem Implements ISimpleCloneable(Of THSeinlsystem).Clone
        Return New THSeinlsystem() With _
        { _
            .lage = Me.lage, _
            .qptr = Me.qptr, _
            .breite = Me.breite _
        }
    End Function

#End Region ' ISimpleCloneable

#Region " private Daten "

    Private m_lage As Char
    Private m_qptr As Int16
    Private m_breite As Single

#End Region ' private Daten

    ''' <summary>
    ''' Adds up the sizes of the three fields as Utility.SizeOf reports them for their types.
    ''' </summary>
    Public Function SizeOf() As Int32 Implements ITransformable.SizeOf
        Return 0 + Utility.SizeOf(Of Char)(lage) + Utility.SizeOf(Of Int16)(qptr) + Utility.SizeOf(Of Single)(breite)
    End Function

    ''' <summary>
    ''' Finally flushes and closes the stream whether or not a write fails. The buffer is only
    ''' filled once all three writes have succeeded.
    ''' </summary>
    Public Function Serialize() As Byte() Implements ITransformable.Serialize
        Dim stream As New ArchiveStream(SizeOf)
        Dim buffer As Byte() = Nothing
        Try
            stream.WriteBytes(Utility.Serialize(Of Char)(lage))
            stream.WriteBytes(Utility.Serialize(Of Int16)(qptr))
            stream.WriteBytes(Utility.Serialize(Of Single)(breite))
            buffer = stream.ToArray
        Finally
            stream.Flush()
            stream.Close()
        End Try
        Return buffer
    End Function

End Class ' THSeinlsystem
End Namespace
