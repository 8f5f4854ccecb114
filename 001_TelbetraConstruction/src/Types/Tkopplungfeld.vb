' Holds a Short snr and an echtkoord koord, and converts them to and from a byte array through
' ITransformable. SizeOf, Serialize and Deserialize all handle snr first and koord second. Clone
' produces a copy whose koord comes from echtkoord's own Clone.
Option Strict On
Option Explicit On

Namespace Types

    ''' <summary>
    ''' Tkopplungfeld.cls
    ''' </summary>
    ''' <remarks>
    ''' Vollständig überprüft!!!!!!
    ''' </remarks>
    Public NotInheritable Class Tkopplungfeld
        Implements ISimpleCloneable(Of Tkopplungfeld)
        Implements ITransformable

        ''' <summary>
        ''' Die Seitennummer (Man hat also um 2^15 Seiten mehr zur Verfügung. Damit hätte man den Kopplungsbereich als Datenspeicherung mißbrauchen können.)
        ''' </summary>
        Private m_snr As Short

        ''' <summary>Die Koordinaten </summary>
        Private m_koord As New echtkoord

        Private Const s_Version As Integer = 1

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Fills snr and koord from bytes in the order Serialize wrote them.
        ''' </summary>
        Public Sub New(ByVal transformation() As Byte)
            Me.Deserialize(transformation)
        End Sub

        ''' <summary>Die Seitennummer (Man hat also um 2^15 Seiten mehr zur Verfügung. Damit hätte man den Kopplungsbereich als Datenspeicherung mißbrauchen können.)</summary>
        Public Property snr() As Short
            Get
                Return Me.m_snr
            End Get
            Set(ByVal Value As Short)
                Me.m_snr = Value
            End Set
        End Property

        ''' <summary>  Die Koordinaten </summary>
        Public Property koord() As echtkoord
            Get
                Return Me.m_koord
            End Get
            Set(ByVal Value As echtkoord)
                If Value Is Nothing Then
                    Throw New ArgumentNullException("value")
                Else
                    ' Stores the caller's echtkoord reference without copying it, so later changes
                    ' made through that reference show up here.
                    Me.m_koord = Value
                End If
            End Set
        End Property

        Public ReadOnly Property Version() As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
            Dim stream As New Telbetra.Framework.IO.ArchiveStream(transformation)

            ' The order, snr then koord, must mirror Serialize. The Finally block closes the
            ' stream even when a read throws.
            Try

                Utility.Deserialize(stream, Me.m_snr)
                Utility.Deserialize(stream, Me.m_koord)

            Finally
                stream.Flush()
                stream.Close()
            End Try
        End Sub

        Public Function Clone() As Tkopplungfeld Implements ISimpleCloneable(Of Tkopplungfeld).Clone
            ' koord goes through echtkoord's Clone instead of passing the reference along. snr is
            ' a value and copies directly.
            Return New Tkopplungfeld() With {.snr = Me.snr,
                                             .koord = Me.koord.Clone
                                             }
        End Function


#Region "ITransformable Support"

        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Dim size As Integer = 0

            size += Utility.SizeOf(Me.m_snr)
            ' Must list the same fields as Serialize, since its sum is passed to the stream
            ' constructor there.
            size += Utility.SizeOf(Me.m_koord)

            Return size
        End Function

        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim stream As New Telbetra.Framework.IO.ArchiveStream(Me.SizeOf())
            Dim result() As Byte = Nothing

            Try

                stream.WriteBytes(Utility.Serialize(Me.m_snr))
                stream.WriteBytes(Utility.Serialize(Me.m_koord))

                ' Taken inside Try so the bytes are read out before Finally closes the stream.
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
