' Holds a Short and a 3×3 Single matrix, and converts them to and from a byte array with
' ArchiveStream and Utility. Serialize writes feldnr and then xymin into a stream created from
' SizeOf. Deserialize, which the byte-array constructor also calls, reads them back in that order.
' Clone copies the matrix values into the new instance's own matrix rather than sharing it.
Option Strict On
Option Explicit On
Option Infer Off

Imports System
Imports Telbetra.Framework.IO

Namespace Types

    Public NotInheritable Class normierungebene
        Implements ISimpleCloneable(Of normierungebene), ITransformable

#Region " Fields "

#Region " Structure_1 "
        Private m_feldnr As Short
        ''' <summary>
        ''' (0 To 2, 0 To 2) makes a 3×3 matrix of nine elements, all zero at creation.
        ''' </summary>
        Private m_xymin(0 To 2, 0 To 2) As Single
#End Region

        Private Const s_Version As Integer = 1

#End Region

#Region " Constructors "

        Public Sub New()
            Utility.Initialize(Me.xymin, 0.0F)
        End Sub

        Public Sub New(ByVal transformation As Byte())
            Me.Deserialize(transformation)
        End Sub

#End Region

#Region " Properties "

        Public Property feldnr() As Short
            Get
                Return m_feldnr
            End Get
            Set(ByVal value As Short)
                m_feldnr = value
            End Set
        End Property

        Public Property xymin() As Single(,)
            Get
                Return m_xymin
            End Get
            Set(ByVal value As Single(,))
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' Length counts every element, so any two-dimensional Single array with nine
                ' elements passes this check. A 1×9 array would be accepted and copied in
                ' row-major order across the three rows.
                If m_xymin.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_xymin, value.Length)
            End Set
        End Property

        Public ReadOnly Property Version() As Integer Implements ITransformable.Version
            Get
                Return 1
            End Get
        End Property

#End Region

#Region " Methods "

        Public Sub Deserialize(ByVal transformation As Byte()) Implements ITransformable.Deserialize
            Dim strm As New ArchiveStream(transformation)
            Try
                Utility.Deserialize(strm, Me.feldnr)
                Utility.Deserialize(strm, Me.xymin)
            Finally
                strm.Flush()
                strm.Close()
            End Try
        End Sub

        Public Function Clone() As normierungebene Implements ISimpleCloneable(Of normierungebene).Clone
            Dim retval As New normierungebene
            retval.feldnr = Me.feldnr
            ' Array.Copy treats both matrices as nine consecutive elements, so each value lands at
            ' the same row and column in the copy.
            Array.Copy(Me.xymin, retval.xymin, Me.xymin.Length)
            Return retval
        End Function

        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Dim retval As Integer = 0
            retval += Utility.SizeOf(Me.feldnr)
            retval += Utility.SizeOf(Me.xymin)
            Return retval
        End Function

        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim strm As New ArchiveStream(Me.SizeOf)
            Dim retval As Byte() = Nothing
            Try
                strm.WriteBytes(Utility.Serialize(Me.feldnr))
                strm.WriteBytes(Utility.Serialize(Me.xymin))
                retval = strm.ToArray
            Finally
                strm.Flush()
                strm.Close()
            End Try
            Return retval
        End Function

#End Region

    End Class

End Namespace
