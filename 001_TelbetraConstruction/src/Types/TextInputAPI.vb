' Holds two Integer values (lBytes, lPos), a Boolean bEOF and an Int16 iWas, plus an in-memory
' flag bUseStringList, and converts the record to and from a byte array through ITransformable.
' SizeOf adds up the encoded size of each stored field, and Serialize sizes an ArchiveStream with
' that sum and writes the fields in a fixed order. Deserialize, also run by the byte-array
' constructor, reads them back in that same order. SizeOf, Serialize and Deserialize must list the
' same fields in the same order, or decoding shifts every later field. Clone copies the same four
' stored fields.
Option Strict On
Imports System
Imports Telbetra.Framework
Imports Telbetra.Framework.IO

Namespace Types

#Region "TextInputAPI"

    ''' <summary>
    ''' API Schnittstelle zum Schreiben in Textdateien, die mehr als 64K
    ''' überschreiten dürfen
    ''' </summary>
    Public NotInheritable Class TextInputAPI
        Implements ISimpleCloneable(Of TextInputAPI)
        Implements ITransformable

#Region "Constants"
        ''' <summary>
        ''' Returned by Version; this class itself neither writes it into the bytes nor checks it on
        ''' reading.
        ''' </summary>
        Const s_Version As Integer = 1
#End Region

#Region "Construction"

        ''' <summary>
        ''' Konstruktor
        ''' </summary>
        Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Konstruktor
        ''' </summary>
        Sub New(ByVal transformation() As Byte)
            MyBase.New()
            ' Runs Deserialize on a fresh instance, so any exception raised while reading the
            ' bytes escapes from construction.
            Deserialize(transformation)
        End Sub
#End Region

#Region "standard properties"

        Private m_lBytes As Integer
        Public Property lBytes() As Integer
            Get
                Return m_lBytes
            End Get
            Set(ByVal value As Integer)
                m_lBytes = value
            End Set
        End Property

        Private m_lPos As Integer
        Public Property lPos() As Integer
            Get
                Return m_lPos
            End Get
            Set(ByVal value As Integer)
                m_lPos = value
            End Set
        End Property

        Private m_bEOF As Boolean
        Public Property bEOF() As Boolean
            Get
                Return m_bEOF
            End Get
            Set(ByVal value As Boolean)
                m_bEOF = value
            End Set
        End Property

        Private m_bUseStringList As Boolean
        ''' <summary>
        ''' Lives only in memory: SizeOf, Serialize, Deserialize and Clone all leave it out, so a
        ''' clone, or an instance built from bytes, has False here.
        ''' </summary>
        Public Property bUseStringList() As Boolean
            Get
                Return m_bUseStringList
            End Get
            Set(ByVal value As Boolean)
                m_bUseStringList = value
            End Set
        End Property

        Private m_iWas As Int16
        Public Property iWas() As Int16
            Get
                Return m_iWas
            End Get
            Set(ByVal value As Int16)
                m_iWas = value
            End Set
        End Property

#End Region

#Region "ITransformable"
        ''' <summary>
        ''' Versionsnummer
        ''' </summary>
        Public ReadOnly Property Version() As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        ''' <summary>
        ''' übertragen des Byte-Array in den Record
        ''' </summary>
        Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
            ' Reads lBytes, lPos, bEOF and iWas in exactly the order Serialize writes them. The
            ' Finally block flushes and closes the stream whether or not a read throws, and any
            ' exception still reaches the caller.
            Dim t_transformer As New ArchiveStream(transformation)
            Try
                Utility.Deserialize(Of Integer)(t_transformer, lBytes)
                Utility.Deserialize(Of Integer)(t_transformer, lPos)
                Utility.Deserialize(t_transformer, bEOF)
                Utility.Deserialize(Of Int16)(t_transformer, iWas)
            Finally
                t_transformer.Flush()
                t_transformer.Close()
            End Try
        End Sub

#End Region

#Region "Methods"
        ''' <summary>
        ''' Erzeuge eine Kopie
        ''' </summary>
        ''' <returns>Kopie</returns>
        Public Function Clone() As TextInputAPI Implements ISimpleCloneable(Of TextInputAPI).Clone
            Dim t_Clone As New TextInputAPI() With
                                       {.lBytes = lBytes,
                                        .lPos = lPos,
                                        .bEOF = bEOF,
                                        .iWas = iWas
                                       }


            Return t_Clone
        End Function

        ''' <summary>
        ''' Ermittelt die Größe des konvertierten Archivs
        ''' </summary>
        ''' <remarks>Bei Verwendung von komplexen Typen, 
        ''' muss der SizeOf reserved werden und
        ''' dem Owner-SizeOf zugewiesen werden</remarks>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Dim t_size As Integer = 0
            ' Sums the encoded size of the same four fields Serialize writes; Serialize uses this
            ' total to size its stream, so a field added there must be added here too.
            t_size = _
            t_size + Utility.SizeOf(Of Integer)(lBytes) + _
            Utility.SizeOf(Of Integer)(lPos) + _
            Utility.SizeOf(Of Boolean)(bEOF) + _
            Utility.SizeOf(Of Int16)(iWas)
            Return t_size
        End Function

        ''' <summary>
        ''' Übertragen des Records zu einem Verbund aus Byte-Arrays
        ''' </summary>
        ''' <returns>Byte-Array der Member akkumuliert</returns>
        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            ' The stream is created with the SizeOf() total as its size before any bytes are
            ' written.
            Dim t_transformer As New ArchiveStream(SizeOf())
            Dim t_transformation() As Byte = Nothing
            Try
                t_transformer.WriteBytes(Utility.Serialize(Of Integer)(lBytes))
                t_transformer.WriteBytes(Utility.Serialize(Of Integer)(lPos))
                t_transformer.WriteBytes(Utility.Serialize(bEOF))
                t_transformer.WriteBytes(Utility.Serialize(Of Int16)(iWas))
                ' ToArray is taken inside Try, so if a write throws, nothing is returned and the
                ' exception propagates after the stream has been flushed and closed.
                t_transformation = t_transformer.ToArray()
            Finally
                t_transformer.Flush()
                t_transformer.Close()
            End Try
            Return t_transformation
        End Function
#End Region

    End Class

#End Region

End Namespace
