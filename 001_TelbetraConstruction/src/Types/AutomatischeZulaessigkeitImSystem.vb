' Holds an on/off flag (bEin) and two small values, iPtrWo and yWo, and converts them to and from
' a byte array for ITransformable. Serialize sizes its ArchiveStream from SizeOf and writes bEin,
' iPtrWo and yWo in that order. Deserialize, which the byte-array constructor also calls, reads
' them back in the same order. All three fields are value types, so Clone is a plain copy and the
' two instances share nothing.
Imports Telbetra.Framework.IO

Namespace Types
    ''' <summary>
    ''' automatikzcond
    ''' </summary>
    <Serializable()>
    Public NotInheritable Class AutomatischeZulaessigkeitImSystem : Implements ISimpleCloneable(Of AutomatischeZulaessigkeitImSystem), ITransformable

        ''' <summary>
        ''' version number
        ''' </summary>
        ''' <remarks>
        ''' <list type="bullet">
        '''   <item>Version 1: initial implementation</item>
        ''' </list>
        ''' </remarks>
        Private Const s_Version As Integer = 1

        ''' <remarks>on/off aktiv/inaktiv</remarks>
        Private m_bEin As Boolean
        Private m_iPtrWo As Short
        Private m_yWo As Byte

#Region "Declarations: Constructor"

        ''' <summary>
        ''' Leaves the defaults, so bEin is False and iPtrWo and yWo are 0.
        ''' </summary>
        Public Sub New()
        End Sub

        Public Sub New(ByVal transformation() As Byte)

            ' Call Deserialize.
            Me.Deserialize(transformation)

        End Sub

#End Region

        Public Property bEin As Boolean
            Get
                Return Me.m_bEin
            End Get
            Set(value As Boolean)
                Me.m_bEin = value
            End Set
        End Property
        Public Property iPtrWo As Short
            Get
                Return Me.m_iPtrWo
            End Get
            Set(value As Short)
                Me.m_iPtrWo = value
            End Set
        End Property
        Public Property yWo As Byte
            Get
                Return Me.m_yWo
            End Get
            Set(value As Byte)
                Me.m_yWo = value
            End Set
        End Property

        ''' <summary>
        ''' Returns the version number of this type.
        ''' </summary>
        ''' <returns>Version number</returns>
        ''' <remarks>Not to be confused with <see cref="s_Version"/></remarks>
        Public ReadOnly Property Version() As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        ''' <summary>
        ''' The read order bEin, iPtrWo, yWo must match Serialize exactly, or the bytes written for
        ''' one field end up in another. The reader is flushed and closed in Finally whether or not
        ''' a read fails.
        ''' </summary>
        Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize

            Dim reader As New ArchiveStream(transformation)
            Try
                Utility.Deserialize(reader, Me.bEin)
                Utility.Deserialize(reader, Me.iPtrWo)
                Utility.Deserialize(reader, Me.yWo)

            Finally
                reader.Flush()
                reader.Close()
            End Try

        End Sub
        Public Shadows Function Clone() As AutomatischeZulaessigkeitImSystem Implements ISimpleCloneable(Of AutomatischeZulaessigkeitImSystem).Clone

            Return New AutomatischeZulaessigkeitImSystem With {
                .bEin = Me.bEin,
                .iPtrWo = Me.iPtrWo,
                .yWo = Me.yWo
            }
        End Function

        ''' <summary>
        ''' Covers the same three fields as Serialize, so this byte count must change whenever a
        ''' field is added to Serialize or removed from it.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Return 0 +
                Utility.SizeOf(Me.bEin) +
                Utility.SizeOf(Me.iPtrWo) +
                Utility.SizeOf(Me.yWo)
        End Function

        Public Function Serialize() As Byte() Implements ITransformable.Serialize

            Dim writer As New ArchiveStream(Me.SizeOf)
            Try

                writer.WriteBytes(Utility.Serialize(Me.bEin))
                writer.WriteBytes(Utility.Serialize(Me.iPtrWo))
                writer.WriteBytes(Utility.Serialize(Me.yWo))
                ' ToArray is evaluated before the Finally block flushes and closes the writer.
                Return writer.ToArray

            Finally
                writer.Flush()
                writer.Close()
            End Try

        End Function
    End Class



End Namespace
