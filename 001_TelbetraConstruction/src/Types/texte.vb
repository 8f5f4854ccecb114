' Pairs a fixed-length key schl with a FixedStringCollection text and converts both to and from a
' byte array through ITransformable. SizeOf sums their encoded sizes, and Serialize writes schl
' then text into an ArchiveStream sized by that sum. Deserialize, also run by the byte-array
' constructor, reads them back in the same order. Clone copies both objects, so the copy shares
' neither with the source.
Option Strict On
Imports System
Imports Telbetra.Framework
Imports Telbetra.Construction.Text
Imports Telbetra.Framework.IO

Namespace Types

    Public NotInheritable Class texte
        Implements ISimpleCloneable(Of texte)
        Implements ITransformable

#Region "Constants"
        Const s_Version As Integer = 1
#End Region

#Region "Construction"

        ''' <summary>
        ''' konstruktor
        ''' </summary>
        Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Konstruktor, initialisierung mit den Byte-Array
        ''' </summary>
        ''' <param name="transformation">Bytes</param>
        Sub New(ByVal transformation() As Byte)
            MyBase.New()
            Deserialize(transformation)
        End Sub

#End Region

#Region "standard properties"

        ''' <summary>
        ''' Created with length 14; the setter always rebuilds the key with the current length, so
        ''' it stays 14 for the life of the object and the caller's FixedString is never kept.
        ''' </summary>
        Private m_schl As New FixedString(14)
        Public Property schl() As FixedString
            Get
                Return m_schl
            End Get
            Set(value As FixedString)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_schl = New FixedString(m_schl.Length, value)
            End Set
        End Property

        ''' <summary>
        ''' Unlike schl, the setter keeps the caller's collection itself, so later changes to that
        ''' instance show up here; only Nothing is rejected.
        ''' </summary>
        Private m_text As New FixedStringCollection(20, 51)
        Public Property text() As FixedStringCollection
            Get
                Return m_text
            End Get
            Set(value As FixedStringCollection)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_text = value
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
        Public Sub Deserialize(ByVal transformation() As Byte) _
        Implements ITransformable.Deserialize

            ' Reads schl before text, mirroring Serialize; the stream is flushed and closed in
            ' Finally even when a read fails.
            Dim t_transformer As New ArchiveStream(transformation)
            Try
                Utility.Deserialize(t_transformer, schl)
                Utility.Deserialize(t_transformer, text)
            Finally
                t_transformer.Flush()
                t_transformer.Close()
            End Try
        End Sub

#End Region

#Region "Methods"

        Public Function Clone() As texte Implements ISimpleCloneable(Of texte).Clone
            ' schl.Clone() goes through the setter and so is rebuilt once more at length 14, while
            ' text.Clone() is stored as given.
            Dim t_Clone As New texte() With
                                       {.schl = schl.Clone(),
                                        .text = text.Clone()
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
            ' Must cover exactly the members Serialize writes, since Serialize uses this total to
            ' size its stream.
            t_size = _
            t_size + Utility.SizeOf(schl) + Utility.SizeOf(text)
            Return t_size
        End Function

        ''' <summary>
        ''' Übertragen des Records zu einem Verbund aus Byte-Arrays
        ''' </summary>
        ''' <returns>Byte-Array der Member akkumuliert</returns>
        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim t_transformer As New ArchiveStream(SizeOf())
            Dim t_transformation() As Byte = Nothing
            Try
                ' The order, schl then text, must match Deserialize.
                t_transformer.WriteBytes(Utility.Serialize(schl))
                t_transformer.WriteBytes(Utility.Serialize(text))
                t_transformation = t_transformer.ToArray()
            Finally
                t_transformer.Flush()
                t_transformer.Close()
            End Try
            Return t_transformation
        End Function
#End Region

    End Class
End Namespace
