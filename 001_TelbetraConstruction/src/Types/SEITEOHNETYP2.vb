' Holds a fixed-layout record of two Short values, a three-element Boolean array and one Boolean,
' and converts it to and from a byte array through ArchiveStream and Utility. Serialize sizes its
' buffer with SizeOf and writes the fields in the same order that Deserialize reads them, so these
' three methods must change together. The byte-array constructor goes straight to Deserialize.
' Clone returns a copy whose bOffen array is separate from the source's.
Option Strict On
Option Explicit On

Imports System.IO
Imports Telbetra.Framework.IO

Namespace Types

    Public NotInheritable Class SeiteOhneTyp2
        Inherits Object
        Implements ITransformable
        Implements ISimpleCloneable(Of SeiteOhneTyp2)

        ''' <summary>
        ''' Returned through Version only. Serialize writes no version value into the bytes, so a
        ''' change of layout cannot be recognised from the data itself.
        ''' </summary>
        Private Const s_Version As Integer = 1

        Public Sub New()

            MyBase.New()
            ' m_bOffen already holds three elements from its declaration; this call fills them
            ' with False before any property is set.
            Utility.Initialize(Of Boolean)(Me.bOffen, False)
        End Sub

        ''' <summary>
        ''' Fills the instance from bytes in the layout that Serialize produces, read field by field
        ''' in the order Deserialize expects.
        ''' </summary>
        Public Sub New(ByVal transformation As Byte())

            MyBase.New()
            Me.Deserialize(transformation)
        End Sub

        Private m_iGlasNr As Short
        Public Property iGlasNr As Short
            Get
                Return m_iGlasNr
            End Get
            Set(value As Short)
                m_iGlasNr = value
            End Set
        End Property

        Private m_iIdx As Short
        Public Property iIdx As Short
            Get
                Return m_iIdx
            End Get
            Set(value As Short)
                m_iIdx = value
            End Set
        End Property

        ''' <summary>
        ''' Upper bound 2 gives three elements. The setter and Clone both depend on this length
        ''' staying fixed.
        ''' </summary>
        Private m_bOffen(2) As Boolean
        Public Property bOffen As Boolean()
            Get
                Return Me.m_bOffen
            End Get
            Set(value As Boolean())

                ' The setter copies into the existing array instead of keeping the caller's array.
                ' Null is refused first, then any other length: a two-element array, for example,
                ' throws ArgumentOutOfRangeException.
                If value Is Nothing Then Throw New ArgumentNullException("value")
                If Me.m_bOffen.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")

                Array.Copy(value, Me.m_bOffen, value.Length)
            End Set
        End Property

        Private m_bSperre As Boolean
        Public Property bSperre As Boolean
            Get
                Return Me.m_bSperre
            End Get
            Set(value As Boolean)
                Me.m_bSperre = value
            End Set
        End Property

#Region " ITransformable Members "

        Public ReadOnly Property Version As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        Public Sub Deserialize(ByVal transformation As Byte()) Implements ITransformable.Deserialize

            ' Reads iGlasNr, iIdx, the bOffen array, then bSperre, which is the order Serialize
            ' writes them; reordering either method breaks the round trip.
            Dim source As New ArchiveStream(transformation)
            Try
                source.Deserialize(Me.iGlasNr)
                source.Deserialize(Me.iIdx)
                source.Deserialize(Me.bOffen)
                source.Deserialize(Me.bSperre)
            Finally
                ' Runs whether or not a read throws, so the stream is flushed and closed while any
                ' exception still reaches the caller.
                source.Flush()
                source.Close()
            End Try
        End Sub

#End Region 'ITransformable Members

#Region " ISimpleCloneable(Of SeiteOhneTyp2) "

        Public Function Clone() As SeiteOhneTyp2 Implements ISimpleCloneable(Of SeiteOhneTyp2).Clone

            ' Starts from a fresh instance so the copy owns its own three-element bOffen array.
            ' The values are copied element by element rather than sharing the reference.
            Clone = New SeiteOhneTyp2
            Clone.iGlasNr = Me.iGlasNr
            Clone.iIdx = Me.iIdx
            Array.Copy(Me.bOffen, Clone.bOffen, Me.bOffen.Length)
            Clone.bSperre = Me.bSperre
        End Function

#End Region 'ISimpleCloneable(Of SeiteOhneTyp2)

        Public Function SizeOf() As Integer Implements ITransformable.SizeOf

            ' Sums the sizes of the same four fields that Serialize writes, and Serialize uses
            ' this as the ArchiveStream capacity. A field added to Serialize must be added here
            ' too.
            Return 0 + Utility.SizeOf(Of Short)(Me.iGlasNr) + _
                       Utility.SizeOf(Of Short)(Me.iIdx) + _
                       Utility.SizeOf(Of Boolean)(Me.bOffen) + _
                       Utility.SizeOf(Of Boolean)(Me.bSperre)
        End Function

        Public Function Serialize() As Byte() Implements ITransformable.Serialize

            Dim destination As New ArchiveStream(Me.SizeOf)
            Serialize = Nothing
            Try
                destination.WriteBytes(Utility.Serialize(Of Short)(Me.iGlasNr))
                destination.WriteBytes(Utility.Serialize(Of Short)(Me.iIdx))
                destination.WriteBytes(Utility.Serialize(Me.bOffen))
                destination.WriteBytes(Utility.Serialize(Me.bSperre))

                ' Assigned only after all four fields are written. If a write throws, the
                ' exception propagates once the Finally block has closed the stream.
                Serialize = destination.ToArray
            Finally
                destination.Flush()
                destination.Close()
            End Try
        End Function
    End Class
End Namespace
