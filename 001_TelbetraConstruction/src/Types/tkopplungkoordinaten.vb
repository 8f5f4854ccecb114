' Holds a left and a right echtkoord plus three three-element Short arrays (lsnr, rsnr, iZwNr),
' and converts them to and from bytes through ITransformable. Each serialization method handles
' the five fields in one fixed order: lkoord, rkoord, lsnr, rsnr, iZwNr. That order is the byte
' layout. The array setters copy values into arrays that exist for the object's whole life, while
' the coordinate setters store the given reference. Clone copies every array element and clones
' both coordinates.
Option Explicit On
Option Strict On

Namespace Types

    ''' <summary>
    ''' Tkopplungkoordinaten.cls
    ''' </summary>
    Public NotInheritable Class Tkopplungkoordinaten
        Implements ISimpleCloneable(Of Tkopplungkoordinaten)
        Implements ITransformable

        ''' <summary>Die Koordinaten des linken Profils</summary>
        Private m_lkoord As New echtkoord

        'Die Koordinaten des rechten Profils
        Private m_rkoord As New echtkoord

        'Seitennummern des linken Feldes
        Private m_lsnr(2) As Short
        ''' <summary>
        ''' Like m_lsnr and m_iZwNr, this is declared with upper bound 2, so it has three elements.
        ''' All three array setters reject any other length.
        ''' </summary>
        Private m_rsnr(2) As Short

        'Zwischennummer (Programminternes Feld)
        Private m_iZwNr(2) As Short

        Private Const s_Version As Integer = 1

        Public Sub New()
            ' Sets all nine array slots, three per array, to 0S. The byte constructor skips this
            ' and goes straight to Deserialize.
            Utility.Initialize(Me.lsnr, 0S)
            Utility.Initialize(Me.rsnr, 0S)
            Utility.Initialize(Me.iZwNr, 0S)
        End Sub

        Public Sub New(ByVal transformation() As Byte)
            ' Expects the five fields in the order Serialize writes them.
            Me.Deserialize(transformation)
        End Sub

        ''' <summary>Die Koordinaten des linken Profils</summary>
        Public Property lkoord() As echtkoord
            Get
                Return Me.m_lkoord
            End Get
            Set(ByVal Value As echtkoord)
                If Value Is Nothing Then
                    Throw New ArgumentNullException("value")
                Else
                    ' Keeps the caller's object itself; no copy is made.
                    Me.m_lkoord = Value
                End If
            End Set
        End Property

        'Die Koordinaten des rechten Profils
        Public Property rkoord() As echtkoord
            Get
                Return Me.m_rkoord
            End Get
            Set(ByVal Value As echtkoord)
                If Value Is Nothing Then
                    Throw New ArgumentNullException("value")
                Else
                    Me.m_rkoord = Value
                End If
            End Set
        End Property

        ''' <summary>Seitennummern des linken Feldes</summary>
        Public Property lsnr() As Short()
            Get
                Return Me.m_lsnr
            End Get
            Set(ByVal Value As Short())
                If Value Is Nothing Then
                    Throw New ArgumentNullException("value")
                ElseIf Me.m_lsnr.Length <> Value.Length Then
                    ' For example, a four-element array throws here and leaves m_lsnr unchanged,
                    ' while a three-element array is copied slot by slot.
                    Throw New ArgumentOutOfRangeException("value")
                Else
                    Array.Copy(Value, Me.m_lsnr, Value.Length)
                End If
            End Set
        End Property

        'Seitennummern des rechten Feldes
        Public Property rsnr() As Short()
            Get
                Return Me.m_rsnr
            End Get
            Set(ByVal Value As Short())
                If Value Is Nothing Then
                    Throw New ArgumentNullException("value")
                ElseIf Me.m_rsnr.Length <> Value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                Else
                    ' Copying keeps m_rsnr the same array instance, so references obtained earlier
                    ' from the rsnr getter still see the new values.
                    Array.Copy(Value, Me.m_rsnr, Value.Length)
                End If
            End Set
        End Property

        ''' <summary>Zwischennummer (Programminternes Feld)</summary>
        Public Property iZwNr() As Short()
            Get
                Return Me.m_iZwNr
            End Get
            Set(ByVal Value As Short())
                ' Nothing is rejected first, so the Length comparison below never dereferences a
                ' null array.
                If Value Is Nothing Then
                    Throw New ArgumentNullException("value")
                ElseIf Me.m_iZwNr.Length <> Value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                Else
                    Array.Copy(Value, Me.m_iZwNr, Value.Length)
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

            ' The read order must stay in step with Serialize and SizeOf. Swapping lsnr and rsnr
            ' in only one of them would load the left values into rsnr.
            Try
                Utility.Deserialize(stream, Me.m_lkoord)
                Utility.Deserialize(stream, Me.m_rkoord)
                Utility.Deserialize(stream, Me.m_lsnr)
                Utility.Deserialize(stream, Me.m_rsnr)
                Utility.Deserialize(stream, Me.m_iZwNr)
            Finally
                ' Closes the stream whether or not every read succeeded. On a failed read, the
                ' earlier fields are already overwritten.
                stream.Flush()
                stream.Close()
            End Try
        End Sub

        Public Function Clone() As Tkopplungkoordinaten Implements ISimpleCloneable(Of Tkopplungkoordinaten).Clone
            Dim res As New Tkopplungkoordinaten
            ' Both coordinates go through echtkoord's Clone instead of assigning the reference.
            ' The setter stores references, so plain assignment would leave the copy sharing them
            ' with this instance.
            res.lkoord = Me.lkoord.Clone
            res.rkoord = Me.rkoord.Clone
            ' Array.Copy writes into the clone's own arrays, created by its constructor, so the
            ' three arrays stay separate from this instance's.
            Array.Copy(Me.lsnr, res.lsnr, Me.lsnr.Length)
            Array.Copy(Me.rsnr, res.rsnr, Me.rsnr.Length)
            Array.Copy(Me.iZwNr, res.iZwNr, Me.iZwNr.Length)

            Return res
        End Function

#Region "ITransformable Support"

        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Dim size As Integer = 0

            ' Sums the sizes of the five fields and is passed to the stream constructor in
            ' Serialize. It has to cover the same fields that Serialize writes.
            size += Utility.SizeOf(Me.m_lkoord)
            size += Utility.SizeOf(Me.m_rkoord)
            size += Utility.SizeOf(Me.m_lsnr)
            size += Utility.SizeOf(Me.m_rsnr)
            size += Utility.SizeOf(Me.m_iZwNr)

            Return size
        End Function

        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim stream As New Telbetra.Framework.IO.ArchiveStream(Me.SizeOf())
            Dim result() As Byte = Nothing

            Try
                stream.WriteBytes(Utility.Serialize(Me.m_lkoord))
                stream.WriteBytes(Utility.Serialize(Me.m_rkoord))
                stream.WriteBytes(Utility.Serialize(Me.m_lsnr))
                stream.WriteBytes(Utility.Serialize(Me.m_rsnr))
                stream.WriteBytes(Utility.Serialize(Me.m_iZwNr))
                ' The bytes are taken before Finally closes the stream. On a write failure, the
                ' exception propagates and nothing is returned.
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
