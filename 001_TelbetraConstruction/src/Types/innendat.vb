' Holds a Short, a FixedStringCollection and a three-element Short array as one record, and
' converts it to and from bytes through ITransformable. Deserialize, SizeOf and Serialize handle
' pnr, kz and ecke in that order, which defines the layout. Clone gives the copy its own
' collection and array.
Option Strict On
Option Explicit On
Option Infer Off

Imports Telbetra.Framework.IO

Namespace Types

    Public NotInheritable Class innendat
        Inherits System.Object
        Implements ISimpleCloneable(Of innendat), ITransformable

        Private m_pnr As Short
        Private m_kz As New Telbetra.Construction.Text.FixedStringCollection(2, 1)
        ''' <summary>
        ''' An upper bound of 2 gives three elements. The array object is never replaced, because
        ''' the setter copies into it.
        ''' </summary>
        Private m_ecke(2) As Short

        Public Sub New()
            ' Fills all three ecke entries with zero. The byte constructor skips this and leaves
            ' the values to Deserialize.
            Utility.Initialize(ecke, CShort(0))
        End Sub

        Public Sub New(ByVal transformation() As Byte)
            Me.Deserialize(transformation)
        End Sub


        Public Property pnr() As Short
            Get
                Return m_pnr
            End Get
            Set(ByVal value As Short)
                m_pnr = value
            End Set
        End Property
        Public Property kz() As Telbetra.Construction.Text.FixedStringCollection
            Get
                Return m_kz
            End Get
            Set(ByVal Value As Telbetra.Construction.Text.FixedStringCollection)
                If Value Is Nothing Then Throw New ArgumentNullException("value")
                m_kz = Value
            End Set
        End Property
        ''' <summary>
        ''' The getter hands out the live array, so element changes by a caller alter this record.
        ''' The setter accepts only an array of the same length, three, and copies its elements, so
        ''' the caller's array is not kept.
        ''' </summary>
        Public Property ecke() As Short()
            Get
                Return m_ecke
            End Get
            Set(ByVal Value As Short())
                If Value Is Nothing Then Throw New ArgumentNullException("value")
                If m_ecke.Length <> Value.Length Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(Value, m_ecke, Value.Length)
            End Set
        End Property

        Private Const s_Version As Integer = 1

        Public ReadOnly Property Version() As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property
        Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
            Dim Stream As New ArchiveStream(transformation)
            Try
                Utility.Deserialize(Stream, pnr)
                Utility.Deserialize(Stream, kz)
                Utility.Deserialize(Stream, ecke)
            Finally
                Stream.Flush()
                Stream.Close()
            End Try
        End Sub
        Public Function Clone() As innendat Implements ISimpleCloneable(Of innendat).Clone
            Dim copy As New innendat
            copy.pnr = Me.pnr
            copy.kz = Me.kz.Clone
            ' Copies into the array the new instance already owns, so the two records never share
            ' ecke.
            Array.Copy(Me.ecke, copy.ecke, Me.ecke.Length)
            Return copy
        End Function
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Dim length As Integer = 0
            length += Utility.SizeOf(pnr)
            length += Utility.SizeOf(kz)
            length += Utility.SizeOf(ecke)
            Return length
        End Function
        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            ' Written in the same order Deserialize reads. The stream is closed in Finally even if
            ' a write throws.
            Dim Stream As New ArchiveStream(SizeOf)
            Dim result() As Byte = Nothing
            Try
                Stream.WriteBytes(Utility.Serialize(pnr))
                Stream.WriteBytes(Utility.Serialize(kz))
                Stream.WriteBytes(Utility.Serialize(ecke))
                result = Stream.ToArray
            Finally
                Stream.Flush()
                Stream.Close()
            End Try
            Return result
        End Function


    End Class

End Namespace
