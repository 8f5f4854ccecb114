' Holds one fixed-layout record and converts it to and from a byte array through ITransformable.
' The record has four fixed-width text fields, of widths 60, 5, 5 and 8, and two single
' characters. Serialize asks SizeOf for the total length to size an ArchiveStream, then appends
' each field's Utility.Serialize bytes. Deserialize reads the fields back from an ArchiveStream in
' the same sequence. The byte layout is set by the order of statements in those two methods, which
' must stay in step with each other and with SizeOf.
Imports Telbetra.Framework.IO
Imports Telbetra.Construction.Text

Namespace Types
Public NotInheritable Class BESOartdatei
    Implements ISimpleCloneable(Of BESOartdatei), ITransformable

#Region " private fields "
    ''' <summary>
    ''' The setters below carry each field's current length over to every assigned value, so the
    ''' width given in these initializers governs the field for the life of the instance.
    ''' </summary>
    Private m_sText As New FixedString(60)
    Private m_sBildKbez As New FixedString(5)
    Private m_sBildStil As Char
    Private m_sBildKbezG As New FixedString(5)
    Private m_sBildStilG As Char
    Private m_sRest As New FixedString(8)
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

    Public Property sText As FixedString
        Get
            Return m_sText
        End Get
        Set(value As FixedString)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            ' The value is rebuilt at the existing field's length instead of storing the caller's
            ' object, so the field is always constructed with length 60 even when a FixedString of
            ' another length is assigned.
            m_sText = New FixedString(Me.m_sText.Length, value)
        End Set
    End Property

    Public Property sBildKbez As FixedString
        Get
            Return m_sBildKbez
        End Get
        Set(value As FixedString)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            ' This is the same rebuild as sText, keeping the constructed length at 5.
            m_sBildKbez = New FixedString(Me.m_sBildKbez.Length, value)
        End Set
    End Property

    Public Property sBildStil As Char
        Get
            Return m_sBildStil
        End Get
        Set(value As Char)
            m_sBildStil = value
        End Set
    End Property

    Public Property sBildKbezG As FixedString
        Get
            Return m_sBildKbezG
        End Get
        Set(value As FixedString)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sBildKbezG = New FixedString(Me.m_sBildKbezG.Length, value)
        End Set
    End Property

    Public Property sBildStilG As Char
        Get
            Return m_sBildStilG
        End Get
        Set(value As Char)
            m_sBildStilG = value
        End Set
    End Property

    Public Property sRest As FixedString
        Get
            Return m_sRest
        End Get
        Set(value As FixedString)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sRest = New FixedString(Me.m_sRest.Length, value)
        End Set
    End Property

#Region " ITransformable "
    ''' <summary>
    ''' Serialize and Deserialize neither write nor read this number; it is only exposed through the
    ''' Version property.
    ''' </summary>
    Private Const s_Version As Integer = 1

    Public ReadOnly Property Version As Integer Implements ITransformable.Version
        Get
            Return s_Version
        End Get
    End Property

    ''' <summary>
    ''' The byte-array constructor calls this after the field initializers have run, so the
    ''' FixedString fields already exist with their widths before any value is read.
    ''' </summary>
    Public Sub Deserialize(transformation As Byte()) Implements ITransformable.Deserialize
        Dim oStream As New Telbetra.Framework.IO.ArchiveStream(transformation)

        Try
            ' Fields are read in exactly the order Serialize writes them; swapping a line here or
            ' there alone misaligns every field that follows it.
            Utility.Deserialize(oStream, Me.sText)
            Utility.Deserialize(oStream, Me.sBildKbez)
            Utility.Deserialize(oStream, Me.sBildStil)
            Utility.Deserialize(oStream, Me.sBildKbezG)
            Utility.Deserialize(oStream, Me.sBildStilG)
            Utility.Deserialize(oStream, Me.sRest)
        Finally
            ' Flush and Close run even when a read throws, and the exception still reaches the
            ' caller.
            oStream.Flush() : oStream.Close()
        End Try
    End Sub
#End Region

#Region " Clone "
    Public Function Clone() As BESOartdatei Implements ISimpleCloneable(Of BESOartdatei).Clone
        ' Each FixedString is cloned and then passed through its setter, which rebuilds it once
        ' more at the field's width; the two Char fields are plain value copies.
        Return New BESOartdatei With {.sText = Me.sText.Clone,
                                      .sBildKbez = Me.sBildKbez.Clone,
                                      .sBildStil = Me.sBildStil,
                                      .sBildKbezG = Me.sBildKbezG.Clone,
                                      .sBildStilG = Me.sBildStilG,
                                      .sRest = Me.sRest.Clone}
    End Function
#End Region

#Region " SizeOf "
    ''' <summary>
    ''' The sum of the six fields' serialized sizes. Serialize uses it as the initial ArchiveStream
    ''' size, so any field added to Serialize needs a matching term here.
    ''' </summary>
    Public Function SizeOf() As Integer Implements ITransformable.SizeOf
        '--- determine size of serialized stream
        Return 0 + Utility.SizeOf(Me.sText) _
                 + Utility.SizeOf(Me.sBildKbez) _
                 + Utility.SizeOf(Me.sBildStil) _
                 + Utility.SizeOf(Me.sBildKbezG) _
                 + Utility.SizeOf(Me.sBildStilG) _
                 + Utility.SizeOf(Me.sRest)
    End Function

    Public Function Serialize() As Byte() Implements ITransformable.Serialize
        Dim oStream As New Telbetra.Framework.IO.ArchiveStream(Me.SizeOf) : Dim aRetVal As Byte() = Nothing

        Try
            oStream.WriteBytes(Utility.Serialize(Me.sText))
            oStream.WriteBytes(Utility.Serialize(Me.sBildKbez))
            oStream.WriteBytes(Utility.Serialize(Me.sBildStil))
            oStream.WriteBytes(Utility.Serialize(Me.sBildKbezG))
            oStream.WriteBytes(Utility.Serialize(Me.sBildStilG))
            oStream.WriteBytes(Utility.Serialize(Me.sRest))

            ' ToArray is taken inside the Try, before the Finally closes the stream. If a write
            ' throws, Return is never reached, so the initial Nothing is not handed back on that
            ' path.
            aRetVal = oStream.ToArray
        Finally
            oStream.Flush() : oStream.Close()
        End Try

        Return aRetVal
    End Function
#End Region
End Class
End Namespace
