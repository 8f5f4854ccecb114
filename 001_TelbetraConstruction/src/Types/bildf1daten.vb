Option Explicit On
Option Strict On

Namespace Types

    ''' <summary>
    ''' Image record of ten fields: nine Short values and one Single (vbf). All ten are written to
    ''' the binary form in declaration order.
    ''' </summary>
    Public NotInheritable Class bildf1daten
        Implements ISimpleCloneable(Of bildf1daten)
        Implements ITransformable

        ''' <summary>
        ''' The ten backing fields keep the parameterless constructor's zero defaults until a
        ''' setter, Deserialize or Clone assigns them; there is no validation, so any Short or
        ''' Single value is accepted.
        ''' </summary>
        Private m_gewx As Short
        Private m_gewy As Short
        Private m_snr As Short
        Private m_snrv As Short
        Private m_snrn As Short
        ''' <summary>
        ''' m_vbf is the only Single, so its Utility.Serialize, Utility.Deserialize and
        ''' Utility.SizeOf calls resolve to the Single overloads; changing its type changes the byte
        ''' layout for every field after it.
        ''' </summary>
        Private m_vbf As Single
        Private m_sxn As Short
        Private m_syn As Short
        Private m_vptr As Short
        Private m_vart As Short

        ''' <summary>
        ''' The version is reported through the Version property only; Serialize writes just the ten
        ''' field values, so the byte array carries no version marker of its own.
        ''' </summary>
        Private Const s_Version As Integer = 1

        ''' <summary>
        ''' Clone relies on this constructor, then fills all ten fields through the object
        ''' initializer.
        ''' </summary>
        Public Sub New()

        End Sub

        ''' <summary>
        ''' Expects bytes produced by Serialize of this type.
        ''' </summary>
        Public Sub New(transformation As Byte())
            ' Every field is overwritten from the array in Serialize's order, so the new instance
            ' mirrors the one that produced the bytes.
            Me.Deserialize(transformation)
        End Sub

        Public Property gewx As Short
            Get
                Return Me.m_gewx
            End Get
            Set(value As Short)
                Me.m_gewx = value
            End Set
        End Property

        Public Property gewy As Short
            Get
                Return Me.m_gewy
            End Get
            Set(value As Short)
                Me.m_gewy = value
            End Set
        End Property

        Public Property snr As Short
            Get
                Return Me.m_snr
            End Get
            Set(value As Short)
                Me.m_snr = value
            End Set
        End Property

        Public Property snrv As Short
            Get
                Return Me.m_snrv
            End Get
            Set(value As Short)
                Me.m_snrv = value
            End Set
        End Property

        Public Property snrn As Short
            Get
                Return Me.m_snrn
            End Get
            Set(value As Short)
                Me.m_snrn = value
            End Set
        End Property

        Public Property vbf As Single
            Get
                Return Me.m_vbf
            End Get
            Set(value As Single)
                Me.m_vbf = value
            End Set
        End Property

        Public Property sxn As Short
            Get
                Return Me.m_sxn
            End Get
            Set(value As Short)
                Me.m_sxn = value
            End Set
        End Property

        Public Property syn As Short
            Get
                Return Me.m_syn
            End Get
            Set(value As Short)
                Me.m_syn = value
            End Set
        End Property

        Public Property vptr As Short
            Get
                Return Me.m_vptr
            End Get
            Set(value As Short)
                Me.m_vptr = value
            End Set
        End Property

        Public Property vart As Short
            Get
                Return Me.m_vart
            End Get
            Set(value As Short)
                Me.m_vart = value
            End Set
        End Property

        ''' <summary>
        ''' Returns the class constant, so every instance reports the same value whatever its field
        ''' contents.
        ''' </summary>
        Public ReadOnly Property Version As Integer Implements ITransformable.Version
            Get
                Return bildf1daten.s_Version
            End Get
        End Property

        ''' <summary>
        ''' The order must match Serialize and SizeOf field for field. vbf sits between snrn and
        ''' sxn, so moving it shifts every later value. The stream is closed even if a read throws.
        ''' </summary>
        Public Sub Deserialize(transformation As Byte()) Implements ITransformable.Deserialize
            ' The archive reads from the given array in sequence, and each Utility.Deserialize
            ' call consumes the next value.
            Dim archive As New Framework.IO.ArchiveStream(transformation)
            Try
                ' The property is passed, not the backing field. If the parameter is ByRef, Visual
                ' Basic copies the value read back through the setter after the call returns.
                Utility.Deserialize(archive, Me.gewx)
                Utility.Deserialize(archive, Me.gewy)
                Utility.Deserialize(archive, Me.snr)
                Utility.Deserialize(archive, Me.snrv)
                Utility.Deserialize(archive, Me.snrn)
                Utility.Deserialize(archive, Me.vbf)
                Utility.Deserialize(archive, Me.sxn)
                Utility.Deserialize(archive, Me.syn)
                Utility.Deserialize(archive, Me.vptr)
                Utility.Deserialize(archive, Me.vart)
            Finally
                archive.Flush()
                archive.Close()
            End Try
        End Sub

        ''' <summary>
        ''' All ten members are value types, so the copy shares no state with the original; changing
        ''' one afterwards leaves the other unchanged.
        ''' </summary>
        Public Function Clone() As bildf1daten Implements ISimpleCloneable(Of bildf1daten).Clone
            Return New bildf1daten() With {
                .gewx = Me.gewx,
                .gewy = Me.gewy,
                .snr = Me.snr,
                .snrv = Me.snrv,
                .snrn = Me.snrn,
                .vbf = Me.vbf,
                .sxn = Me.sxn,
                .syn = Me.syn,
                .vptr = Me.vptr,
                .vart = Me.vart
            }
        End Function

        ''' <summary>
        ''' Sum of the ten fields Serialize writes; keep it in step with Serialize whenever a field
        ''' is added or removed.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            ' The leading zero only lets each term sit on its own line. Serialize uses this total
            ' to size the archive before writing, so a field written but not counted here would
            ' make that capacity too small.
            Return 0 +
                   Utility.SizeOf(Me.gewx) +
                   Utility.SizeOf(Me.gewy) +
                   Utility.SizeOf(Me.snr) +
                   Utility.SizeOf(Me.snrv) +
                   Utility.SizeOf(Me.snrn) +
                   Utility.SizeOf(Me.vbf) +
                   Utility.SizeOf(Me.sxn) +
                   Utility.SizeOf(Me.syn) +
                   Utility.SizeOf(Me.vptr) +
                   Utility.SizeOf(Me.vart)
        End Function

        ''' <summary>
        ''' Either returns the filled array or throws. The initial Nothing is never returned.
        ''' </summary>
        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            ' The archive is created with a capacity of SizeOf bytes, the sum of the ten
            ' Utility.SizeOf terms.
            Dim archive As New Framework.IO.ArchiveStream(Me.SizeOf)
            Dim transformation As Byte() = Nothing
            Try
                ' The ten values are appended in declaration order, each converted to bytes by the
                ' Utility.Serialize overload matching its type.
                archive.WriteBytes(Utility.Serialize(Me.gewx))
                archive.WriteBytes(Utility.Serialize(Me.gewy))
                archive.WriteBytes(Utility.Serialize(Me.snr))
                archive.WriteBytes(Utility.Serialize(Me.snrv))
                archive.WriteBytes(Utility.Serialize(Me.snrn))
                archive.WriteBytes(Utility.Serialize(Me.vbf))
                archive.WriteBytes(Utility.Serialize(Me.sxn))
                archive.WriteBytes(Utility.Serialize(Me.syn))
                archive.WriteBytes(Utility.Serialize(Me.vptr))
                archive.WriteBytes(Utility.Serialize(Me.vart))

                ' The bytes are copied out inside the Try, before the Finally block flushes and
                ' closes the archive.
                transformation = archive.ToArray
            Finally
                archive.Flush()
                archive.Close()
            End Try

            ' If any write or ToArray throws, the exception propagates after the archive is
            ' closed, and this line is not reached.
            Return transformation
        End Function
    End Class

End Namespace
