' Pairs two Short values, pnr and knr, and converts them to and from bytes through ITransformable.
' SizeOf, Serialize and Deserialize always handle pnr first and knr second. Clone copies both
' values into a new instance.
Option Explicit On
Option Strict On

Namespace Types

    ''' <summary>
    ''' Tkopplungkopie.cls 
    ''' </summary>
    Public NotInheritable Class Tkopplungkopie
        Implements ISimpleCloneable(Of Tkopplungkopie)
        Implements ITransformable

        'Der Index des Profiles im Kopplungskoordinatenfeld (die Nummer des Profils im Kopplungsfeld)
        Private m_pnr As Short

        'Der Index des Knotens im Knotenfeld (die Nummer des Knotens im Knotenfeld)
        Private m_knr As Short

        Private Const s_Version As Integer = 1

        Public Sub New()
        End Sub

        Public Sub New(ByVal transformation() As Byte)
            ' Reads pnr and knr from a buffer written by Serialize. The field order there decides
            ' which value lands where.
            Me.Deserialize(transformation)
        End Sub

        'Der Index des Profiles im Kopplungskoordinatenfeld (die Nummer des Profils im Kopplungsfeld)
        Public Property pnr() As Short
            Get
                Return Me.m_pnr
            End Get
            Set(ByVal Value As Short)
                Me.m_pnr = Value
            End Set
        End Property

        'Der Index des Knotens im Knotenfeld (die Nummer des Knotens im Knotenfeld)
        Public Property knr() As Short
            Get
                Return Me.m_knr
            End Get
            Set(ByVal Value As Short)
                Me.m_knr = Value
            End Set
        End Property

        Public ReadOnly Property Version() As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
            Dim stream As New Telbetra.Framework.IO.ArchiveStream(transformation)

            Try
                ' The read order, pnr then knr, mirrors Serialize. Swapping only one side would
                ' exchange the two values on every round trip.
                Utility.Deserialize(stream, Me.m_pnr)
                Utility.Deserialize(stream, Me.m_knr)
            Finally
                ' Finally closes the stream even when a read throws, which can leave pnr updated
                ' and knr not.
                stream.Flush()
                stream.Close()
            End Try
        End Sub

        Public Function Clone() As Tkopplungkopie Implements ISimpleCloneable(Of Tkopplungkopie).Clone
            ' Both fields are value types, so the initializer copies them fully with no shared
            ' state.
            Return New Tkopplungkopie() With {.pnr = Me.pnr, .knr = Me.knr}
        End Function

#Region "ITransformable Support"

        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Dim size As Integer = 0

            size += Utility.SizeOf(Me.m_pnr)
            ' Covers the same two fields as Serialize, whose stream is created with this size.
            size += Utility.SizeOf(Me.m_knr)

            Return size
        End Function

        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim stream As New Telbetra.Framework.IO.ArchiveStream(Me.SizeOf())
            Dim result() As Byte = Nothing

            Try
                stream.WriteBytes(Utility.Serialize(Me.m_pnr))
                stream.WriteBytes(Utility.Serialize(Me.m_knr))

                ' Read out before the Finally block closes the stream.
                result = stream.ToArray
            Finally
                stream.Flush()
                stream.Close()
            End Try

            Return result
        End Function

#End Region

    End Class

End Namespace
