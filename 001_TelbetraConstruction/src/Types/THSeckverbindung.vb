' Holds one record of two fixed-width texts and two single characters, and converts it to and from
' a byte array through ITransformable. Serialize sizes an ArchiveStream by SizeOf and writes kbez,
' sLangbez, typ and kz in that order. Deserialize, called from the byte-array constructor, reads
' them back in the same order, so Serialize, Deserialize and SizeOf have to list the fields
' identically. Clone copies the record into a new instance and gives it its own FixedString
' objects.
Option Strict On

Imports System.Runtime.Serialization
Imports Telbetra.Framework.IO

Namespace Types
<DataContract()> _
Public NotInheritable Class THSeckverbindung
    Implements ISimpleCloneable(Of THSeckverbindung)
    Implements ITransformable

#Region " Konstruktoren "

    Public Sub New()
        MyBase.New()
        m_kbez = New Text.FixedString(11)
        m_sLangbez = New Text.FixedString(30)
    End Sub

    ''' <summary>
    ''' Chains to the parameterless constructor first, so both FixedString fields exist at widths 11
    ''' and 30 before Deserialize fills them.
    ''' </summary>
    Public Sub New(ByVal transformation As Byte())
        Me.New()
        Deserialize(transformation)
    End Sub

#End Region ' Konstruktoren

#Region " Satz-Felder "

    Public Property kbez() As Text.FixedString
        Get
            Return m_kbez
        End Get
        Set(ByVal Value As Text.FixedString)
            If Value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            m_kbez = New Text.FixedString(m_kbez.Length, Value)
        End Set
    End Property

    Public Property sLangbez() As Text.FixedString
        Get
            Return m_sLangbez
        End Get
        Set(ByVal Value As Text.FixedString)
            If Value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            m_sLangbez = New Text.FixedString(m_sLangbez.Length, Value)
        End Set
    End Property

    Public Property typ() As Char
        Get
            Return m_typ
        End Get
        Set(ByVal Value As Char)
            m_typ = Value
        End Set
    End Property

    Public Property kz() As Char
        Get
            Return m_kz
        End Get
        Set(ByVal Value As Char)
            m_kz = Value
        End Set
    End Property
#End Region ' Satz-Felder

#Region " ITransformable "

    ''' <summary>
    ''' Fixed at 1 and reported unchanged by every instance through ITransformable.Version.
    ''' </summary>
    Private Const s_Version As Int32 = 1
    Public ReadOnly Property Version() As Int32 Implements ITransformable.Version
        Get
            Return s_Version
        End Get
    End Property

    ''' <summary>
    ''' Reads in the same order Serialize writes. The Finally block flushes and closes the archive
    ''' even when a read throws, and the exception still reaches the caller.
    ''' </summary>
    Public Overloads Sub Deserialize(ByVal transformation As Byte()) Implements ITransformable.Deserialize
        Dim archive As New ArchiveStream(transformation)
        Try
            archive.Deserialize(kbez)
            archive.Deserialize(sLangbez)
            archive.Deserialize(typ)
            archive.Deserialize(kz)
        Finally
            archive.Flush()
            archive.Close()
        End Try
    End Sub

#End Region ' ITransformable

#Region " ISimpleCloneable "

    Public Function Clone() As THSeckverbindung Implements ISimpleCloneable(Of THSeckverbindung).Clone
        ' The object initializer runs after the parameterless constructor, so the kbez and
        ' sLangbez setters rebuild the cloned texts at the new instance's field lengths.
        Return New THSeckverbindung() With _
        { _
            .kbez = Me.kbez.Clone, _
            .sLangbez = Me.sLangbez.Clone, _
            .typ = Me.typ, _
            .kz = Me.kz _
        }
    End Function

#End Region ' ISimpleCloneable

#Region " private Daten "

    Private m_kbez As Text.FixedString
    Private m_sLangbez As Text.FixedString
    Private m_typ As Char
    Private m_kz As Char

#End Region ' private Daten

    ''' <summary>
    ''' Sum of the sizes Utility.SizeOf reports for the four fields. Serialize passes this total to
    ''' its ArchiveStream, so keep it listing the same fields Serialize writes.
    ''' </summary>
    Public Function SizeOf() As Int32 Implements ITransformable.SizeOf
        Return 0 + Utility.SizeOf(kbez) + Utility.SizeOf(sLangbez) + Utility.SizeOf(Of Char)(typ) + Utility.SizeOf(Of Char)(kz)
    End Function

    ''' <summary>
    ''' The bytes are taken with ToArray inside Try, before Finally closes the stream. If any write
    ''' throws, the exception propagates after cleanup and no buffer is returned.
    ''' </summary>
    Public Function Serialize() As Byte() Implements ITransformable.Serialize
        Dim stream As New ArchiveStream(SizeOf)
        Dim buffer As Byte() = Nothing
        Try
            stream.WriteBytes(Utility.Serialize(kbez))
            stream.WriteBytes(Utility.Serialize(sLangbez))
            stream.WriteBytes(Utility.Serialize(Of Char)(typ))
            stream.WriteBytes(Utility.Serialize(Of Char)(kz))
            buffer = stream.ToArray
        Finally
            stream.Flush()
            stream.Close()
        End Try
        Return buffer
    End Function

End Class ' THSeckverbindung

End Namespace
