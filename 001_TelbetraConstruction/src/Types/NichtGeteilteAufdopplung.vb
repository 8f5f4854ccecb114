' Holds four Short values and converts them to and from a byte array through ArchiveStream and the
' Utility helpers. Serialize writes the fields in a fixed order into a stream created with the
' total from SizeOf. Deserialize, which the byte-array constructor also calls, reads the fields
' back in that same order. Serialize, SizeOf and Deserialize must therefore list the same fields
' in the same sequence. Clone copies all four values into a new instance.
Option Strict On
Option Explicit On
Option Infer Off

Imports System
Imports Telbetra.Framework.IO

Namespace Types
    Public NotInheritable Class NichtGeteilteAufdopplung
        Implements ISimpleCloneable(Of NichtGeteilteAufdopplung), ITransformable

#Region " Fields "

#Region " Felder "
        Private m_iIdx As Short
        Private m_iSchicht As Short
        Private m_iPnr As Short
        Private m_iTeilNr As Short
#End Region

        Private Const s_Version As Integer = 1
#End Region

#Region " Constructors "

        Public Sub New()
        End Sub

        Public Sub New(ByVal transformation As Byte())
            Me.Deserialize(transformation)
        End Sub

#End Region

#Region " Properties "

        Public Property iIdx() As Short
            Get
                Return m_iIdx
            End Get
            Set(ByVal value As Short)
                m_iIdx = value
            End Set
        End Property

        Public Property iSchicht() As Short
            Get
                Return m_iSchicht
            End Get
            Set(ByVal value As Short)
                m_iSchicht = value
            End Set
        End Property

        Public Property iPnr() As Short
            Get
                Return m_iPnr
            End Get
            Set(ByVal value As Short)
                m_iPnr = value
            End Set
        End Property

        Public Property iTeilNr() As Short
            Get
                Return m_iTeilNr
            End Get
            Set(ByVal value As Short)
                m_iTeilNr = value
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
                ' The properties are passed rather than the fields. If Utility.Deserialize takes
                ' this argument ByRef, VB writes the value it reads back through each setter, and
                ' that is how the fields get filled.
                Utility.Deserialize(strm, Me.iIdx)
                Utility.Deserialize(strm, Me.iSchicht)
                Utility.Deserialize(strm, Me.iPnr)
                Utility.Deserialize(strm, Me.iTeilNr)
            Finally
                ' Flush and Close sit in Finally, so the stream is released even when a read
                ' fails, and the exception still reaches the caller.
                strm.Flush()
                strm.Close()
            End Try
        End Sub

        Public Function Clone() As NichtGeteilteAufdopplung Implements ISimpleCloneable(Of NichtGeteilteAufdopplung).Clone
            ' Every member is a Short value, so the copy shares no state with the original.
            Return New NichtGeteilteAufdopplung() With {.iIdx = Me.iIdx, .iSchicht = Me.iSchicht, .iPnr = Me.iPnr, .iTeilNr = Me.iTeilNr}
        End Function

        ''' <summary>
        ''' Adds up the encoded size of each field as Utility reports it. Serialize creates its
        ''' stream from this total, so a field added there must also be added here.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Dim retval As Integer = 0
            retval += Utility.SizeOf(Me.iIdx)
            retval += Utility.SizeOf(Me.iSchicht)
            retval += Utility.SizeOf(Me.iPnr)
            retval += Utility.SizeOf(Me.iTeilNr)
            Return retval
        End Function

        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim strm As New ArchiveStream(Me.SizeOf)
            Dim retval As Byte() = Nothing
            Try
                ' Each field is encoded separately and appended in order, giving exactly the
                ' layout Deserialize expects.
                strm.WriteBytes(Utility.Serialize(Me.iIdx))
                strm.WriteBytes(Utility.Serialize(Me.iSchicht))
                strm.WriteBytes(Utility.Serialize(Me.iPnr))
                strm.WriteBytes(Utility.Serialize(Me.iTeilNr))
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
