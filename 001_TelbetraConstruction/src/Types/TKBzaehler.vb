' Holds four Short counts, for modes, items, modes Ein and items Ein, and converts them to a byte
' buffer and back. It follows the same pattern as the other counter type: SizeOf gives the stream
' size for Serialize, and Serialize writes the counts in declaration order. Deserialize, called by
' the byte-array constructor, reads them in that same order. Clone copies the four counts into a
' new instance.
Option Strict On
Option Explicit On

Imports Telbetra.Framework.IO

Namespace Types

    ''' <summary>
    ''' Enthält Informationen zu einem konfiguratorfunktion zähler.
    ''' </summary>
    Public NotInheritable Class TKBzaehler
        Implements ISimpleCloneable(Of TKBzaehler)
        Implements ITransformable

        ''' <summary>
        ''' Anzahl Modi
        ''' </summary>
        Private m_iModus As Short

        ''' <summary>
        ''' Anzahl item
        ''' </summary>
        Private m_iItem As Short

        ''' <summary>
        ''' Anzahl Modi Ein
        ''' </summary>
        Private m_iModusEin As Short

        ''' <summary>
        ''' Anzahl item Ein
        ''' </summary>
        Private m_iItemEin As Short

        ''' <summary>
        ''' All four counts start at the Short default of zero.
        ''' </summary>
        Public Sub New()
        End Sub

        ''' <summary>
        ''' Fills the counts from a buffer in the layout Serialize produces.
        ''' </summary>
        Public Sub New(ByVal transformation() As Byte)
            Deserialize(transformation)
        End Sub

        ''' <summary>
        ''' Anzahl Modi
        ''' </summary>
        Public Property iModus() As Short
            Get
                Return m_iModus
            End Get
            Set(ByVal value As Short)
                m_iModus = value
            End Set
        End Property

        ''' <summary>
        ''' Anzahl item
        ''' </summary>
        Public Property iItem() As Short
            Get
                Return m_iItem
            End Get
            Set(ByVal value As Short)
                m_iItem = value
            End Set
        End Property

        ''' <summary>
        ''' Anzahl Modi Ein
        ''' </summary>
        Public Property iModusEin() As Short
            Get
                Return m_iModusEin
            End Get
            Set(ByVal value As Short)
                m_iModusEin = value
            End Set
        End Property

        ''' <summary>
        ''' Anzahl item Ein
        ''' </summary>
        Public Property iItemEin() As Short
            Get
                Return m_iItemEin
            End Get
            Set(ByVal value As Short)
                m_iItemEin = value
            End Set
        End Property

#Region "IVersionable Members"


        ''' <summary>
        ''' This number is reported only through Version. The serialized bytes contain only the four
        ''' counts.
        ''' </summary>
        Private Const s_Version As Integer = 1


        Public ReadOnly Property Version() As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

#End Region

#Region "ITransformatable Members"

        Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
            Dim stream As New ArchiveStream(transformation)
            Try
                ' The counts are read in the order they are written: iModus, iItem, iModusEin,
                ' iItemEin. A buffer written in another order would swap counts without any error.
                Utility.Deserialize(stream, iModus)
                Utility.Deserialize(stream, iItem)
                Utility.Deserialize(stream, iModusEin)
                Utility.Deserialize(stream, iItemEin)
            Finally
                ' Runs even if reading throws, so the stream is always flushed and closed.
                stream.Flush()
                stream.Close()
            End Try
        End Sub

#End Region

        Public Function Clone() As TKBzaehler Implements ISimpleCloneable(Of TKBzaehler).Clone
            ' All counts are value types, so this initializer yields a fully independent copy.
            Return New TKBzaehler() With { _
                .iModus = Me.iModus, _
                .iItem = Me.iItem, _
                .iModusEin = Me.iModusEin, _
                .iItemEin = Me.iItemEin _
            }
        End Function

        Function SizeOf() As Integer Implements ITransformable.SizeOf
            ' The result is four times the size Utility.SizeOf reports for one Short, since every
            ' field is Short.
            Return 0 + _
                   Utility.SizeOf(iModus) + _
                   Utility.SizeOf(iItem) + _
                   Utility.SizeOf(iModusEin) + _
                   Utility.SizeOf(iItemEin)
        End Function

        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            ' The stream is created with the size SizeOf expects for the four counts written
            ' below.
            Dim stream As New ArchiveStream(SizeOf())
            Dim buffer As Byte() = Nothing
            Try
                stream.WriteBytes(Utility.Serialize(iModus))
                stream.WriteBytes(Utility.Serialize(iItem))
                stream.WriteBytes(Utility.Serialize(iModusEin))
                stream.WriteBytes(Utility.Serialize(iItemEin))
                ' The bytes are taken out before the Finally block closes the stream. If a write
                ' throws, the exception propagates and nothing is returned.
                buffer = stream.ToArray()
            Finally
                stream.Flush()
                stream.Close()
            End Try
            Return buffer
        End Function

    End Class

End Namespace
