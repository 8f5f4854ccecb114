' Holds the fixed-width fields of two BS0.DAT header records and converts them to and from byte
' arrays: BS0datei covers the main header record, and BS0dateiSatz1 covers record number 1 with
' two text fields. Both classes follow one pattern. The byte constructor hands the array to
' Deserialize, which reads field after field from an ArchiveStream. Serialize creates a stream
' from the SizeOf total and writes the same fields in the same order. Deserialize, SizeOf and
' Serialize must list the fields in identical order, because that order is the record layout.
Option Explicit On
Option Infer Off
Option Strict On

Imports Telbetra.Construction.Text
Imports Telbetra.Framework
Imports Telbetra.Framework.IO
Imports System.IO

Namespace Types

''' <summary>Klasse für Datentyp für Kopfdateien BS0.DAT</summary>
Public NotInheritable Class BS0datei
    Implements ITransformable, ISimpleCloneable(Of BS0datei)

#Region "Members"
    ''' <summary>
    ''' Each text field starts at its declared width. These widths add up to 98 characters, and
    ''' together with the two Char fields they form the record that SizeOf measures.
    ''' </summary>
    Private m_sKurzBez As New FixedString(5)
    Private m_sLangbez As New FixedString(30)
    Private m_sDaten As New FixedString(16)
    Private m_sBesTyp As New FixedString(8)
    Private m_sIndex As New FixedString(2)
    Private m_sBildKbez As New FixedString(5)
    Private m_sBildStil As Char
    Private m_sBildKbezG As New FixedString(5)
    Private m_sBildStilG As Char
    Private m_sVerstTab As New FixedString(5)
    Private m_sRest As New FixedString(22)
#End Region ' Members

#Region "Construction/Destruction"
    ''' <summary>
    ''' Leaves every field as its declaration created it, ready to be filled through the properties.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Field initializers have already run when this body executes, so Deserialize reads into
    ''' fields that already have their widths.
    ''' </summary>
    Public Sub New(transformation() As Byte)
        Deserialize(transformation)
    End Sub
#End Region ' Construction/Destruction

#Region "Properties"
    Public Property sKurzBez() As FixedString
        Get
            Return m_sKurzBez
        End Get
        Set(value As FixedString)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            ' Builds a new FixedString with the field's current length instead of storing the
            ' caller's object, so the width of 5 set at declaration carries through every
            ' assignment. The same pattern applies to every FixedString setter in this file.
            m_sKurzBez = New FixedString(m_sKurzBez.Length, value)
        End Set
    End Property

    Public Property sLangbez() As FixedString
        Get
            Return m_sLangbez
        End Get
        Set(value As FixedString)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sLangbez = New FixedString(m_sLangbez.Length, value)
        End Set
    End Property

    Public Property sDaten() As FixedString
        Get
            Return m_sDaten
        End Get
        Set(value As FixedString)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sDaten = New FixedString(m_sDaten.Length, value)
        End Set
    End Property

    Public Property sBesTyp() As FixedString
        Get
            Return m_sBesTyp
        End Get
        Set(value As FixedString)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sBesTyp = New FixedString(m_sBesTyp.Length, value)
        End Set
    End Property

    Public Property sIndex() As FixedString
        Get
            Return m_sIndex
        End Get
        Set(value As FixedString)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sIndex = New FixedString(m_sIndex.Length, value)
        End Set
    End Property

    Public Property sBildKbez() As FixedString
        Get
            Return m_sBildKbez
        End Get
        Set(value As FixedString)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sBildKbez = New FixedString(m_sBildKbez.Length, value)
        End Set
    End Property

    ''' <summary>
    ''' There is no null check because Char is a value type.
    ''' </summary>
    Public Property sBildStil() As Char
        Get
            Return m_sBildStil
        End Get
        Set(value As Char)
            m_sBildStil = value
        End Set
    End Property

    Public Property sBildKbezG() As FixedString
        Get
            Return m_sBildKbezG
        End Get
        Set(value As FixedString)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sBildKbezG = New FixedString(m_sBildKbezG.Length, value)
        End Set
    End Property

    Public Property sBildStilG() As Char
        Get
            Return m_sBildStilG
        End Get
        Set(value As Char)
            m_sBildStilG = value
        End Set
    End Property

    Public Property sVerstTab() As FixedString
        Get
            Return m_sVerstTab
        End Get
        Set(value As FixedString)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sVerstTab = New FixedString(m_sVerstTab.Length, value)
        End Set
    End Property

    Public Property sRest() As FixedString
        Get
            Return m_sRest
        End Get
        Set(value As FixedString)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sRest = New FixedString(m_sRest.Length, value)
        End Set
    End Property

    ''' <summary>
    ''' Version reported through ITransformable. Deserialize does not read or check it, so a change
    ''' in the field layout is not detected through this value here.
    ''' </summary>
    Private Const s_Version As Integer = 1
    ''' <summary>
    ''' Gibt die Versionsnummer des Datentyps zurück.
    ''' </summary>
    Public ReadOnly Property Version() As Integer Implements ITransformable.Version
        Get
            Return s_Version
        End Get
    End Property
#End Region ' Properties

#Region "Methods"
    ''' <summary>
    ''' Reads fields in exactly the order Serialize writes them. Inserting, removing or reordering a
    ''' line here without the same change in SizeOf and Serialize shifts every later field to the
    ''' wrong bytes.
    ''' </summary>
    Public Sub Deserialize(transformation() As Byte) Implements ITransformable.Deserialize
        Dim ar As New ArchiveStream(transformation)
        Try
            Utility.Deserialize(ar, sKurzBez)
            Utility.Deserialize(ar, sLangbez)
            Utility.Deserialize(ar, sDaten)
            Utility.Deserialize(ar, sBesTyp)
            Utility.Deserialize(ar, sIndex)
            Utility.Deserialize(ar, sBildKbez)
            Utility.Deserialize(ar, sBildStil)
            Utility.Deserialize(ar, sBildKbezG)
            Utility.Deserialize(ar, sBildStilG)
            Utility.Deserialize(ar, sVerstTab)
            Utility.Deserialize(ar, sRest)

        Finally
            ' Runs whether or not a read throws, so the stream is closed even for a short or
            ' malformed array; the exception still reaches the caller.
            ar.Flush()
            ar.Close()
        End Try
    End Sub
#End Region ' Methods

#Region "ISimpleCloneable(Of BS0datei)"
    ''' <summary>
    ''' The copy is filled through the property setters, so each cloned FixedString is rebuilt once
    ''' more at the field's width, while the two Char fields are copied by value.
    ''' </summary>
    Public Function Clone() As BS0datei Implements ISimpleCloneable(Of BS0datei).Clone
        Return New BS0datei With {.sKurzBez = Me.sKurzBez.Clone(),
            .sLangbez = Me.sLangbez.Clone(),
            .sDaten = Me.sDaten.Clone(),
            .sBesTyp = Me.sBesTyp.Clone(),
            .sIndex = Me.sIndex.Clone(),
            .sBildKbez = Me.sBildKbez.Clone(),
            .sBildStil = Me.sBildStil,
            .sBildKbezG = Me.sBildKbezG.Clone(),
            .sBildStilG = Me.sBildStilG,
            .sVerstTab = Me.sVerstTab.Clone(),
            .sRest = Me.sRest.Clone()
        }
    End Function
#End Region ' ISimpleCloneable(Of BS0datei)

#Region "ITransformable Members"
    ''' <summary>
    ''' Adds the per-field sizes reported by Utility.SizeOf in layout order. Serialize passes this
    ''' total to the ArchiveStream it creates.
    ''' </summary>
    Public Function SizeOf() As Integer Implements ITransformable.SizeOf
        Dim iSizeof As Integer = 0

        iSizeof += Utility.SizeOf(sKurzBez)
        iSizeof += Utility.SizeOf(sLangbez)
        iSizeof += Utility.SizeOf(sDaten)
        iSizeof += Utility.SizeOf(sBesTyp)
        iSizeof += Utility.SizeOf(sIndex)
        iSizeof += Utility.SizeOf(sBildKbez)
        iSizeof += Utility.SizeOf(sBildStil)
        iSizeof += Utility.SizeOf(sBildKbezG)
        iSizeof += Utility.SizeOf(sBildStilG)
        iSizeof += Utility.SizeOf(sVerstTab)
        iSizeof += Utility.SizeOf(sRest)
        Return iSizeof
    End Function

    ''' <summary>
    ''' Writes the bytes that Utility.Serialize produces for each field, in layout order, into a
    ''' stream created from the SizeOf total, and returns the collected array.
    ''' </summary>
    Public Function Serialize() As Byte() Implements ITransformable.Serialize
        Dim ar As New ArchiveStream(SizeOf())
        Dim result As Byte() = Nothing

        Try
            ar.WriteBytes(Utility.Serialize(sKurzBez))
            ar.WriteBytes(Utility.Serialize(sLangbez))
            ar.WriteBytes(Utility.Serialize(sDaten))
            ar.WriteBytes(Utility.Serialize(sBesTyp))
            ar.WriteBytes(Utility.Serialize(sIndex))
            ar.WriteBytes(Utility.Serialize(sBildKbez))
            ar.WriteBytes(Utility.Serialize(sBildStil))
            ar.WriteBytes(Utility.Serialize(sBildKbezG))
            ar.WriteBytes(Utility.Serialize(sBildStilG))
            ar.WriteBytes(Utility.Serialize(sVerstTab))
            ar.WriteBytes(Utility.Serialize(sRest))

            ' The array is taken before the Finally block closes the stream. If any write throws,
            ' nothing is returned, and the exception propagates after the stream has been closed.
            result = ar.ToArray()
        Finally
            ar.Flush()
            ar.Close()
        End Try

        Return result
    End Function
#End Region ' ITransformable Members

End Class

''' <summary>Klasse für Datentyp für Kopfdateien BS0.DAT / Satz Nr. 1</summary>
''' <remarks>30 Zeichen / 70 Zeichen</remarks>
Public NotInheritable Class BS0dateiSatz1
    Implements ITransformable, ISimpleCloneable(Of BS0dateiSatz1)

#Region "Members"
    ''' <summary>
    ''' Record 1 consists of two text fields of 30 and 70 characters, 100 in total, read and written
    ''' in this order.
    ''' </summary>
    Private m_sLangbez As New FixedString(30)
    Private m_sInfo As New FixedString(70)
#End Region ' Members

#Region "Construction/Destruction"
    Public Sub New()
    End Sub

    ''' <summary>
    ''' As in BS0datei, the array is parsed straight into the fields the initializers have just
    ''' created.
    ''' </summary>
    Public Sub New(transformation() As Byte)
        Deserialize(transformation)
    End Sub
#End Region ' Construction/Destruction

#Region "Properties"
    Public Property sLangbez() As FixedString
        Get
            Return m_sLangbez
        End Get
        Set(value As FixedString)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sLangbez = New FixedString(m_sLangbez.Length, value)
        End Set
    End Property

    Public Property sInfo() As FixedString
        Get
            Return m_sInfo
        End Get
        Set(value As FixedString)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sInfo = New FixedString(m_sInfo.Length, value)
        End Set
    End Property

    Private Const s_Version As Integer = 1
    ''' <summary>
    ''' Gibt die Versionsnummer des Datentyps zurück.
    ''' </summary>
    Public ReadOnly Property Version() As Integer Implements ITransformable.Version
        Get
            Return s_Version
        End Get
    End Property
#End Region ' Properties

#Region "Methods"
    ''' <summary>
    ''' sLangbez comes first, then sInfo. This order must match Serialize and SizeOf.
    ''' </summary>
    Public Sub Deserialize(transformation() As Byte) Implements ITransformable.Deserialize
        Dim ar As New ArchiveStream(transformation)
        Try
            Utility.Deserialize(ar, sLangbez)
            Utility.Deserialize(ar, sInfo)

        Finally
            ar.Flush()
            ar.Close()
        End Try
    End Sub
#End Region ' Methods

#Region "ISimpleCloneable(Of BS0dateiSatz1)"
    ''' <summary>
    ''' Each field is cloned and then rebuilt at its width by the setter.
    ''' </summary>
    Public Function Clone() As BS0dateiSatz1 Implements ISimpleCloneable(Of BS0dateiSatz1).Clone
        Return New BS0dateiSatz1 With {.sLangbez = Me.sLangbez.Clone(),
            .sInfo = Me.sInfo.Clone()
        }
    End Function
#End Region ' ISimpleCloneable(Of BS0dateiSatz1)

#Region "ITransformable Members"
    ''' <summary>
    ''' Sums the two field sizes; Serialize passes this sum to the stream it writes into.
    ''' </summary>
    Public Function SizeOf() As Integer Implements ITransformable.SizeOf
        Dim iSizeof As Integer = 0

        iSizeof += Utility.SizeOf(sLangbez)
        iSizeof += Utility.SizeOf(sInfo)
        Return iSizeof
    End Function

    ''' <summary>
    ''' The array is captured before the Finally block closes the stream; a failed write propagates
    ''' after the close.
    ''' </summary>
    Public Function Serialize() As Byte() Implements ITransformable.Serialize
        Dim ar As New ArchiveStream(SizeOf())
        Dim result As Byte() = Nothing

        Try
            ar.WriteBytes(Utility.Serialize(sLangbez))
            ar.WriteBytes(Utility.Serialize(sInfo))

            result = ar.ToArray()
        Finally
            ar.Flush()
            ar.Close()
        End Try

        Return result
    End Function
#End Region ' ITransformable Members

End Class

End Namespace
