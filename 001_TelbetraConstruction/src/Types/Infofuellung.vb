' Holds thirteen Short, Single and echtkoord values as one record and turns it to and from a byte
' array through ITransformable. Deserialize, SizeOf and Serialize each walk the same fields in the
' same fixed order, and that order alone defines the byte layout. Adding, removing or moving a
' field therefore means changing all three together. The two echtkoord members are nested
' ITransformable objects that are sized, written and read inside the same stream. Clone gives them
' their own copies, so a clone shares no mutable state with its source.
Option Strict On
Option Explicit On
Option Infer Off

Imports Telbetra.Framework.IO

Namespace Types

    Public NotInheritable Class Infofuellung
        Inherits System.Object
        Implements ISimpleCloneable(Of Infofuellung), ITransformable

        Private m_fluegel As Short
        Private m_verbund As Short
        Private m_zoomen1 As Short
        Private m_zoomen2 As Short
        Private m_scheibe As Short
        Private m_sxnull As Short
        Private m_synull As Short
        Private m_skfaktor As Single
        ''' <summary>
        ''' Created with the object, and the setter refuses Nothing, so Serialize, SizeOf,
        ''' Deserialize and Clone can use it without a null check.
        ''' </summary>
        Private m_minmax As New echtkoord
        Private m_sandwich As Short
        Private m_altskfaktor As Single
        ''' <summary>
        ''' Same rule as m_minmax: it exists from construction and the setter refuses Nothing.
        ''' </summary>
        Private m_altminmax As New echtkoord
        Private m_iDicke As Short

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Field initializers run before this body, so minmax and altminmax already hold fresh
        ''' echtkoord instances when Deserialize fills them. The bytes must follow the layout
        ''' Serialize produces.
        ''' </summary>
        Public Sub New(ByVal transformation() As Byte)
            Me.Deserialize(transformation)
        End Sub


        Public Property fluegel() As Short
            Get
                Return m_fluegel
            End Get
            Set(ByVal value As Short)
                m_fluegel = value
            End Set
        End Property
        Public Property verbund() As Short
            Get
                Return m_verbund
            End Get
            Set(ByVal value As Short)
                m_verbund = value
            End Set
        End Property
        Public Property zoomen1() As Short
            Get
                Return m_zoomen1
            End Get
            Set(ByVal value As Short)
                m_zoomen1 = value
            End Set
        End Property
        Public Property zoomen2() As Short
            Get
                Return m_zoomen2
            End Get
            Set(ByVal value As Short)
                m_zoomen2 = value
            End Set
        End Property
        Public Property scheibe() As Short
            Get
                Return m_scheibe
            End Get
            Set(ByVal value As Short)
                m_scheibe = value
            End Set
        End Property
        Public Property sxnull() As Short
            Get
                Return m_sxnull
            End Get
            Set(ByVal value As Short)
                m_sxnull = value
            End Set
        End Property
        Public Property synull() As Short
            Get
                Return m_synull
            End Get
            Set(ByVal value As Short)
                m_synull = value
            End Set
        End Property
        Public Property skfaktor() As Single
            Get
                Return m_skfaktor
            End Get
            Set(ByVal value As Single)
                m_skfaktor = value
            End Set
        End Property
        ''' <summary>
        ''' The getter returns the live instance, so changes a caller makes to it alter this record
        ''' and what Serialize writes next.
        ''' </summary>
        Public Property minmax() As echtkoord
            Get
                Return m_minmax
            End Get
            Set(ByVal Value As echtkoord)
                If Value Is Nothing Then Throw New ArgumentNullException("value")
                m_minmax = Value
            End Set
        End Property
        Public Property sandwich() As Short
            Get
                Return m_sandwich
            End Get
            Set(ByVal value As Short)
                m_sandwich = value
            End Set
        End Property
        Public Property altskfaktor() As Single
            Get
                Return m_altskfaktor
            End Get
            Set(ByVal value As Single)
                m_altskfaktor = value
            End Set
        End Property
        Public Property altminmax() As echtkoord
            Get
                Return m_altminmax
            End Get
            Set(ByVal Value As echtkoord)
                If Value Is Nothing Then Throw New ArgumentNullException("value")
                m_altminmax = Value
            End Set
        End Property
        Public Property iDicke() As Short
            Get
                Return m_iDicke
            End Get
            Set(ByVal value As Short)
                m_iDicke = value
            End Set
        End Property

        ''' <summary>
        ''' Reported only through Version. Serialize does not write it into the bytes, so nothing in
        ''' the stream marks which layout produced them.
        ''' </summary>
        Private Const s_Version As Integer = 1

        Public ReadOnly Property Version() As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property
        ''' <summary>
        ''' Reads the fields back in exactly the order Serialize wrote them. A different order would
        ''' shift every later value by the width of the misplaced one.
        ''' </summary>
        Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
            Dim Stream As New ArchiveStream(transformation)
            Try
                Utility.Deserialize(Stream, fluegel)
                Utility.Deserialize(Stream, verbund)
                Utility.Deserialize(Stream, zoomen1)
                Utility.Deserialize(Stream, zoomen2)
                Utility.Deserialize(Stream, scheibe)
                Utility.Deserialize(Stream, sxnull)
                Utility.Deserialize(Stream, synull)
                Utility.Deserialize(Stream, skfaktor)
                ' The cast is an expression, not the property, so anything written back to that
                ' argument cannot replace m_minmax. Only changes made to the existing instance
                ' reach this record; the same holds for altminmax below.
                Utility.Deserialize(Stream, CType(minmax, ITransformable))
                Utility.Deserialize(Stream, sandwich)
                Utility.Deserialize(Stream, altskfaktor)
                Utility.Deserialize(Stream, CType(altminmax, ITransformable))
                Utility.Deserialize(Stream, iDicke)
            Finally
                Stream.Flush()
                Stream.Close()
            End Try
        End Sub
        ''' <summary>
        ''' Short and Single fields are copied by value, while both echtkoord members are cloned, so
        ''' editing the copy's minmax or altminmax does not touch this instance.
        ''' </summary>
        Public Function Clone() As Infofuellung Implements ISimpleCloneable(Of Infofuellung).Clone
            Dim copy As New Infofuellung
            copy.fluegel = Me.fluegel
            copy.verbund = Me.verbund
            copy.zoomen1 = Me.zoomen1
            copy.zoomen2 = Me.zoomen2
            copy.scheibe = Me.scheibe
            copy.sxnull = Me.sxnull
            copy.synull = Me.synull
            copy.skfaktor = Me.skfaktor
            copy.minmax = Me.minmax.Clone
            copy.sandwich = Me.sandwich
            copy.altskfaktor = Me.altskfaktor
            copy.altminmax = Me.altminmax.Clone
            copy.iDicke = Me.iDicke
            Return copy
        End Function
        ''' <summary>
        ''' Adds the byte size of every field in serialization order. Serialize creates its stream
        ''' from this total, so it has to match what Serialize actually writes.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Dim length As Integer = 0
            length += Utility.SizeOf(fluegel)
            length += Utility.SizeOf(verbund)
            length += Utility.SizeOf(zoomen1)
            length += Utility.SizeOf(zoomen2)
            length += Utility.SizeOf(scheibe)
            length += Utility.SizeOf(sxnull)
            length += Utility.SizeOf(synull)
            length += Utility.SizeOf(skfaktor)
            length += Utility.SizeOf(CType(minmax, ITransformable))
            length += Utility.SizeOf(sandwich)
            length += Utility.SizeOf(altskfaktor)
            length += Utility.SizeOf(CType(altminmax, ITransformable))
            length += Utility.SizeOf(iDicke)
            Return length
        End Function
        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim Stream As New ArchiveStream(SizeOf)
            Dim result() As Byte = Nothing
            Try
                Stream.WriteBytes(Utility.Serialize(fluegel))
                Stream.WriteBytes(Utility.Serialize(verbund))
                Stream.WriteBytes(Utility.Serialize(zoomen1))
                Stream.WriteBytes(Utility.Serialize(zoomen2))
                Stream.WriteBytes(Utility.Serialize(scheibe))
                Stream.WriteBytes(Utility.Serialize(sxnull))
                Stream.WriteBytes(Utility.Serialize(synull))
                Stream.WriteBytes(Utility.Serialize(skfaktor))
                Stream.WriteBytes(Utility.Serialize(CType(minmax, ITransformable)))
                Stream.WriteBytes(Utility.Serialize(sandwich))
                Stream.WriteBytes(Utility.Serialize(altskfaktor))
                Stream.WriteBytes(Utility.Serialize(CType(altminmax, ITransformable)))
                Stream.WriteBytes(Utility.Serialize(iDicke))
                ' result is assigned only after every field is written. If a write throws, Finally
                ' still closes the stream and the exception propagates, so the Return below is
                ' never reached with Nothing.
                result = Stream.ToArray
            Finally
                Stream.Flush()
                Stream.Close()
            End Try
            Return result
        End Function


    End Class

End Namespace
