Option Explicit On
Option Infer Off
Option Strict On

Imports System.IO
Imports Telbetra.Construction.Text
Imports Telbetra.Framework.IO

Namespace Types

''' <summary>
''' Definiert den Block für das Setzen der Rahmen.rpl File.
''' </summary>
''' <remarks>
''' Rahmen.rpl besteht aus mehreren Blöcken und ist wie folgt aufgebaut:
''' <list type="number">
''' <item><see cref="BlockClass">BlockClass</item>
''' <item><see cref="BlockDaten">BlockDaten</item>
''' <item><see cref="BlockEnde">BlockEnde</item>
''' <item><see cref="BlockSequence">BlockSequence</item>
''' </list>
''' Je nach Datenaufbau können Elemente der Blöcke auch variieren!</remarks>
Public NotInheritable Class BlockClass
    Implements ITransformable, ISimpleCloneable(Of BlockClass)

#Region "Members"
    ''' <summary>
    ''' Record layout is three Short fields in this order: iIdNr, iCount, iLfdNr. Deserialize,
    ''' SizeOf and Serialize must keep the same order, because the bytes carry no field names.
    ''' </summary>
    Private m_iIdNr As Short
    Private m_iCount As Short
    Private m_iLfdNr As Short
#End Region ' Members

#Region "Construction/Destruction"
    Public Sub New()
    End Sub

    Public Sub New(transformation() As Byte)
        ' The bytes are read in field order with no type or version check. An image of another
        ' block type is accepted and fills these fields with unrelated values.
        Deserialize(transformation)
    End Sub
#End Region ' Construction/Destruction

#Region "Properties"
    ''' <summary>
    ''' Die Identifikation des Blocks.
    ''' </summary>
    Public Property iIdNr() As Short
        Get
            Return m_iIdNr
        End Get
        Set(value As Short)
            m_iIdNr = value
        End Set
    End Property

    ''' <summary>
    ''' Anzahl der Blöcke.
    ''' </summary>
    Public Property iCount() As Short
        Get
            Return m_iCount
        End Get
        Set(value As Short)
            m_iCount = value
        End Set
    End Property

    ''' <summary>
    ''' Lfd. Nr. des Blocks.
    ''' </summary>
    Public Property iLfdNr() As Short
        Get
            Return m_iLfdNr
        End Get
        Set(value As Short)
            m_iLfdNr = value
        End Set
    End Property

    ''' <summary>
    ''' Version is only reported through ITransformable. Deserialize never reads or compares it, so
    ''' changing it does not change the byte layout.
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
    Public Sub Deserialize(transformation() As Byte) Implements ITransformable.Deserialize
        Dim ar As New ArchiveStream(transformation)
        Try
            ' Each call reads into the property, so the read sequence here is the file layout.
            ' Keep it in step with Serialize and SizeOf.
            Utility.Deserialize(ar, iIdNr)
            Utility.Deserialize(ar, iCount)
            Utility.Deserialize(ar, iLfdNr)

        Finally
            ' Flush and Close run even when a read fails. The exception still reaches the caller,
            ' and fields read before the failure keep their new values.
            ar.Flush()
            ar.Close()
        End Try
    End Sub
#End Region ' Methods

#Region "ISimpleCloneable(Of BlockClass)"
    Public Function Clone() As BlockClass Implements ISimpleCloneable(Of BlockClass).Clone
        ' All fields are Short values, so copying them leaves no state shared with the original.
        Return New BlockClass With {.iIdNr = Me.iIdNr,
            .iCount = Me.iCount,
            .iLfdNr = Me.iLfdNr
        }
    End Function
#End Region ' ISimpleCloneable(Of BlockClass)

#Region "ITransformable Members"
    Public Function SizeOf() As Integer Implements ITransformable.SizeOf
        Dim iSizeof As Integer = 0

        ' The record size is the sum of the field sizes. With two bytes per Short that is 3 × 2 =
        ' 6.
        iSizeof += Utility.SizeOf(iIdNr)
        iSizeof += Utility.SizeOf(iCount)
        iSizeof += Utility.SizeOf(iLfdNr)
        Return iSizeof
    End Function

    Public Function Serialize() As Byte() Implements ITransformable.Serialize
        ' The stream is created with SizeOf as its size, so the buffer matches exactly this
        ' record.
        Dim ar As New ArchiveStream(SizeOf())
        Dim result As Byte() = Nothing

        Try
            ar.WriteBytes(Utility.Serialize(iIdNr))
            ar.WriteBytes(Utility.Serialize(iCount))
            ar.WriteBytes(Utility.Serialize(iLfdNr))

            ' The array is taken before Close. If a write throws, the exception propagates past
            ' the Return, so Nothing is never handed back.
            result = ar.ToArray()
        Finally
            ar.Flush()
            ar.Close()
        End Try

        Return result
    End Function
#End Region ' ITransformable Members

End Class

''' <summary>
''' Definiert den Block für das Setzen der Rahmen.rpl File.
''' </summary>
''' <remarks>
''' Rahmen.rpl besteht aus mehreren Blöcken und ist wie folgt aufgebaut:
''' <list type="number">
''' <item><see cref="BlockClass">BlockClass</item>
''' <item><see cref="BlockDaten">BlockDaten</item>
''' <item><see cref="BlockEnde">BlockEnde</item>
''' <item><see cref="BlockSequence">BlockSequence</item>
''' </list>
''' Je nach Datenaufbau können Elemente der Blöcke auch variieren!</remarks>
Public NotInheritable Class BlockDaten
    Implements ITransformable, ISimpleCloneable(Of BlockDaten)

#Region "Members"
    ''' <summary>
    ''' Record layout is iIdNr, iBytes, iTyp, all Short. With two bytes per Short the record is 6
    ''' bytes.
    ''' </summary>
    Private m_iIdNr As Short
    Private m_iBytes As Short
    Private m_iTyp As Short
#End Region ' Members

#Region "Construction/Destruction"
    Public Sub New()
    End Sub

    Public Sub New(transformation() As Byte)
        Deserialize(transformation)
    End Sub
#End Region ' Construction/Destruction

#Region "Properties"
    ''' <summary>
    ''' Die Identifikation des Blocks.
    ''' </summary>
    Public Property iIdNr() As Short
        Get
            Return m_iIdNr
        End Get
        Set(value As Short)
            m_iIdNr = value
        End Set
    End Property

    ''' <summary>
    ''' Anzahl der Bytes.
    ''' </summary>
    Public Property iBytes() As Short
        Get
            Return m_iBytes
        End Get
        Set(value As Short)
            m_iBytes = value
        End Set
    End Property

    ''' <summary>
    ''' Typ des Elements (Char = 0, Short = 1, Long = 2, Single = 3, Double = 4).
    ''' </summary>
    Public Property iTyp() As Short
        Get
            Return m_iTyp
        End Get
        Set(value As Short)
            ' There is no range check. Any Short is stored and written, not only the type codes 0
            ' to 4 listed above.
            m_iTyp = value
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
    Public Sub Deserialize(transformation() As Byte) Implements ITransformable.Deserialize
        Dim ar As New ArchiveStream(transformation)
        Try
            Utility.Deserialize(ar, iIdNr)
            Utility.Deserialize(ar, iBytes)
            ' The read order must match Serialize and SizeOf below.
            Utility.Deserialize(ar, iTyp)

        Finally
            ar.Flush()
            ar.Close()
        End Try
    End Sub
#End Region ' Methods

#Region "ISimpleCloneable(Of BlockDaten)"
    Public Function Clone() As BlockDaten Implements ISimpleCloneable(Of BlockDaten).Clone
        Return New BlockDaten With {.iIdNr = Me.iIdNr,
            .iBytes = Me.iBytes,
            .iTyp = Me.iTyp
        }
    End Function
#End Region ' ISimpleCloneable(Of BlockDaten)

#Region "ITransformable Members"
    Public Function SizeOf() As Integer Implements ITransformable.SizeOf
        Dim iSizeof As Integer = 0

        iSizeof += Utility.SizeOf(iIdNr)
        iSizeof += Utility.SizeOf(iBytes)
        iSizeof += Utility.SizeOf(iTyp)
        Return iSizeof
    End Function

    Public Function Serialize() As Byte() Implements ITransformable.Serialize
        Dim ar As New ArchiveStream(SizeOf())
        Dim result As Byte() = Nothing

        Try
            ar.WriteBytes(Utility.Serialize(iIdNr))
            ar.WriteBytes(Utility.Serialize(iBytes))
            ar.WriteBytes(Utility.Serialize(iTyp))

            result = ar.ToArray()
        Finally
            ar.Flush()
            ar.Close()
        End Try

        Return result
    End Function
#End Region ' ITransformable Members

End Class

''' <summary>
''' Definiert den Block für das Setzen der Rahmen.rpl File.
''' </summary>
''' <remarks>
''' Rahmen.rpl besteht aus mehreren Blöcken und ist wie folgt aufgebaut:
''' <list type="number">
''' <item><see cref="BlockClass">BlockClass</item>
''' <item><see cref="BlockDaten">BlockDaten</item>
''' <item><see cref="BlockEnde">BlockEnde</item>
''' <item><see cref="BlockSequence">BlockSequence</item>
''' </list>
''' Je nach Datenaufbau können Elemente der Blöcke auch variieren!</remarks>
Public NotInheritable Class BlockEnde
    Implements ITransformable, ISimpleCloneable(Of BlockEnde)

#Region "Members"
    ''' <summary>
    ''' This is the smallest block, a single Short. With two bytes per Short it is 2 bytes.
    ''' </summary>
    Private m_iIdNr As Short
#End Region ' Members

#Region "Construction/Destruction"
    Public Sub New()
    End Sub

    Public Sub New(transformation() As Byte)
        Deserialize(transformation)
    End Sub
#End Region ' Construction/Destruction

#Region "Properties"
    ''' <summary>
    ''' Die Identifikation des Blocks.
    ''' </summary>
    Public Property iIdNr() As Short
        Get
            Return m_iIdNr
        End Get
        Set(value As Short)
            m_iIdNr = value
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
    Public Sub Deserialize(transformation() As Byte) Implements ITransformable.Deserialize
        Dim ar As New ArchiveStream(transformation)
        Try
            Utility.Deserialize(ar, iIdNr)

        Finally
            ar.Flush()
            ar.Close()
        End Try
    End Sub
#End Region ' Methods

#Region "ISimpleCloneable(Of BlockEnde)"
    Public Function Clone() As BlockEnde Implements ISimpleCloneable(Of BlockEnde).Clone
        Return New BlockEnde With {.iIdNr = Me.iIdNr
        }
    End Function
#End Region ' ISimpleCloneable(Of BlockEnde)

#Region "ITransformable Members"
    Public Function SizeOf() As Integer Implements ITransformable.SizeOf
        Dim iSizeof As Integer = 0

        iSizeof += Utility.SizeOf(iIdNr)
        Return iSizeof
    End Function

    Public Function Serialize() As Byte() Implements ITransformable.Serialize
        Dim ar As New ArchiveStream(SizeOf())
        Dim result As Byte() = Nothing

        Try
            ar.WriteBytes(Utility.Serialize(iIdNr))

            result = ar.ToArray()
        Finally
            ar.Flush()
            ar.Close()
        End Try

        Return result
    End Function
#End Region ' ITransformable Members

End Class

''' <summary>
''' Definiert den Block für das Setzen der Rahmen.rpl File.
''' </summary>
''' <remarks>
''' Rahmen.rpl besteht aus mehreren Blöcken und ist wie folgt aufgebaut:
''' <list type="number">
''' <item><see cref="BlockClass">BlockClass</item>
''' <item><see cref="BlockDaten">BlockDaten</item>
''' <item><see cref="BlockEnde">BlockEnde</item>
''' <item><see cref="BlockSequence">BlockSequence</item>
''' </list>
''' Je nach Datenaufbau können Elemente der Blöcke auch variieren!</remarks>
Public NotInheritable Class BlockSequence
    Implements ITransformable, ISimpleCloneable(Of BlockSequence)

#Region "Members"
    ''' <summary>
    ''' Record layout is iIdNr then iCount. With two bytes per Short the record is 4 bytes.
    ''' </summary>
    Private m_iIdNr As Short
    Private m_iCount As Short
#End Region ' Members

#Region "Construction/Destruction"
    Public Sub New()
    End Sub

    Public Sub New(transformation() As Byte)
        Deserialize(transformation)
    End Sub
#End Region ' Construction/Destruction

#Region "Properties"
    ''' <summary>
    ''' Die Identifikation des Blocks.
    ''' </summary>
    Public Property iIdNr() As Short
        Get
            Return m_iIdNr
        End Get
        Set(value As Short)
            m_iIdNr = value
        End Set
    End Property

    ''' <summary>
    ''' Wh. Sequenz.
    ''' </summary>
    Public Property iCount() As Short
        Get
            Return m_iCount
        End Get
        Set(value As Short)
            m_iCount = value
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
    Public Sub Deserialize(transformation() As Byte) Implements ITransformable.Deserialize
        Dim ar As New ArchiveStream(transformation)
        Try
            Utility.Deserialize(ar, iIdNr)
            ' The read order must match Serialize and SizeOf below.
            Utility.Deserialize(ar, iCount)

        Finally
            ar.Flush()
            ar.Close()
        End Try
    End Sub
#End Region ' Methods

#Region "ISimpleCloneable(Of BlockSequence)"
    Public Function Clone() As BlockSequence Implements ISimpleCloneable(Of BlockSequence).Clone
        Return New BlockSequence With {.iIdNr = Me.iIdNr,
            .iCount = Me.iCount
        }
    End Function
#End Region ' ISimpleCloneable(Of BlockSequence)

#Region "ITransformable Members"
    Public Function SizeOf() As Integer Implements ITransformable.SizeOf
        Dim iSizeof As Integer = 0

        iSizeof += Utility.SizeOf(iIdNr)
        iSizeof += Utility.SizeOf(iCount)
        Return iSizeof
    End Function

    Public Function Serialize() As Byte() Implements ITransformable.Serialize
        Dim ar As New ArchiveStream(SizeOf())
        Dim result As Byte() = Nothing

        Try
            ar.WriteBytes(Utility.Serialize(iIdNr))
            ar.WriteBytes(Utility.Serialize(iCount))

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
