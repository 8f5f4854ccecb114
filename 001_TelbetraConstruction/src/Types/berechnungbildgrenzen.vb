' Holds one record and converts it to and from bytes through ITransformable. The record has two
' characters, an echtkoord, a short integer and four single-precision values. Serialize sizes an
' ArchiveStream from SizeOf and appends each field's Utility.Serialize output. Deserialize, also
' run by the byte-array constructor, reads them back in the same sequence. That sequence follows
' the field declaration order, with koord third. Clone copies the values and takes koord through
' echtkoord's own Clone.
Imports Telbetra.Framework.IO

Imports Telbetra.Construction.Types

Namespace Types
Public NotInheritable Class berechnungbildgrenzen
    Implements ISimpleCloneable(Of berechnungbildgrenzen), ITransformable

#Region " private fields "
    Private m_typ As Char
    Private m_kurs As Char
    ''' <summary>
    ''' This is created eagerly so a fresh instance has an echtkoord for Clone, SizeOf and Serialize
    ''' to use. The koord setter keeps it from becoming Nothing.
    ''' </summary>
    Private m_koord As New echtkoord
    Private m_ptr As Short
    Private m_abzug As Single
    Private m_mpx As Single
    Private m_mpy As Single
    Private m_radius As Single
#End Region

#Region " public constructor(s) "
    ''' <summary>
    ''' creates a new instance from the given transformation
    ''' </summary>
    ''' <param name="transformation">the data to build this instance from</param>
    ''' <remarks></remarks>
    Public Sub New(transformation As Byte())
        '--- build new instance
        Deserialize(transformation)
    End Sub

    ''' <summary>
    ''' creates a new empty instance
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        '--- just initialize
    End Sub
#End Region

    Public Property typ As Char
        Get
            Return m_typ
        End Get
        Set(value As Char)
            m_typ = value
        End Set
    End Property

    Public Property kurs As Char
        Get
            Return m_kurs
        End Get
        Set(value As Char)
            m_kurs = value
        End Set
    End Property

    Public Property koord As echtkoord
        Get
            Return m_koord
        End Get
        Set(value As echtkoord)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            ' The caller's object itself is kept, not a copy, so later changes made through that
            ' reference are visible in this record.
            m_koord = value
        End Set
    End Property

    Public Property ptr As Short
        Get
            Return m_ptr
        End Get
        Set(value As Short)
            m_ptr = value
        End Set
    End Property

    Public Property abzug As Single
        Get
            Return m_abzug
        End Get
        Set(value As Single)
            m_abzug = value
        End Set
    End Property

    Public Property mpx As Single
        Get
            Return m_mpx
        End Get
        Set(value As Single)
            m_mpx = value
        End Set
    End Property

    Public Property mpy As Single
        Get
            Return m_mpy
        End Get
        Set(value As Single)
            m_mpy = value
        End Set
    End Property

    Public Property radius As Single
        Get
            Return m_radius
        End Get
        Set(value As Single)
            m_radius = value
        End Set
    End Property

#Region " ITransformable "
    Private Const s_Version As Integer = 1

    Public ReadOnly Property Version As Integer Implements ITransformable.Version
        Get
            Return s_Version
        End Get
    End Property

    Public Sub Deserialize(transformation As Byte()) Implements ITransformable.Deserialize
        Dim oStream As New Telbetra.Framework.IO.ArchiveStream(transformation)

        Try
            ' The read order must match Serialize line for line. koord sits between kurs and ptr,
            ' so the bytes it takes up depend on echtkoord's own format. Any change there shifts
            ' where ptr and the four Single values are read from.
            Utility.Deserialize(oStream, Me.typ)
            Utility.Deserialize(oStream, Me.kurs)
            Utility.Deserialize(oStream, Me.koord)
            Utility.Deserialize(oStream, Me.ptr)
            Utility.Deserialize(oStream, Me.abzug)
            Utility.Deserialize(oStream, Me.mpx)
            Utility.Deserialize(oStream, Me.mpy)
            Utility.Deserialize(oStream, Me.radius)
        Finally
            ' The stream is flushed and closed whether the reads succeed or throw; an exception
            ' still reaches the caller.
            oStream.Flush() : oStream.Close()
        End Try
    End Sub
#End Region

#Region " Clone "
    Public Function Clone() As berechnungbildgrenzen Implements ISimpleCloneable(Of berechnungbildgrenzen).Clone
        ' koord goes through echtkoord's Clone rather than sharing this record's reference. The
        ' setter then stores that clone as it is.
        Return New berechnungbildgrenzen With {.typ = Me.typ,
                                               .kurs = Me.kurs,
                                               .koord = Me.koord.Clone,
                                               .ptr = Me.ptr,
                                               .abzug = Me.abzug,
                                               .mpx = Me.mpx,
                                               .mpy = Me.mpy,
                                               .radius = Me.radius}
    End Function
#End Region

#Region " SizeOf "
    ''' <summary>
    ''' This is passed to ArchiveStream as the initial size in Serialize. Each term must pair with
    ''' one write there, in the same order.
    ''' </summary>
    Public Function SizeOf() As Integer Implements ITransformable.SizeOf
        '--- determine size of serialized stream
        Return 0 + Utility.SizeOf(Me.typ) _
                 + Utility.SizeOf(Me.kurs) _
                 + Utility.SizeOf(Me.koord) _
                 + Utility.SizeOf(Me.ptr) _
                 + Utility.SizeOf(Me.abzug) _
                 + Utility.SizeOf(Me.mpx) _
                 + Utility.SizeOf(Me.mpy) _
                 + Utility.SizeOf(Me.radius)
    End Function

    Public Function Serialize() As Byte() Implements ITransformable.Serialize
        Dim oStream As New Telbetra.Framework.IO.ArchiveStream(Me.SizeOf) : Dim aRetVal As Byte() = Nothing

        Try
            oStream.WriteBytes(Utility.Serialize(Me.typ))
            oStream.WriteBytes(Utility.Serialize(Me.kurs))
            oStream.WriteBytes(Utility.Serialize(Me.koord))
            oStream.WriteBytes(Utility.Serialize(Me.ptr))
            oStream.WriteBytes(Utility.Serialize(Me.abzug))
            oStream.WriteBytes(Utility.Serialize(Me.mpx))
            oStream.WriteBytes(Utility.Serialize(Me.mpy))
            oStream.WriteBytes(Utility.Serialize(Me.radius))

            ' ToArray runs inside the Try, before Close in the Finally. If a write throws, Return
            ' is skipped and the exception propagates.
            aRetVal = oStream.ToArray
        Finally
            oStream.Flush() : oStream.Close()
        End Try

        Return aRetVal
    End Function
#End Region
End Class
End Namespace
