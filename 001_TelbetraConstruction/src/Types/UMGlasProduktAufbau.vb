' Groups four UMGlasProduktScheibe entries and three UMGlasProduktSZR entries in fixed-length
' arrays and converts them to and from bytes. Serialize writes the whole Scheibe array and then
' the whole SZR array, passing each to the Utility helpers as ITransformable(). Deserialize reads
' them back in the same order. The array lengths never change, because the setters check the
' length and then copy into the existing arrays.
Option Strict On
Option Explicit On
Option Infer Off

Imports Telbetra.Framework.IO

Namespace Types
    Public NotInheritable Class UMGlasProduktAufbau
        Implements ISimpleCloneable(Of UMGlasProduktAufbau)
        Implements ITransformable

#Region "Fields"
        ''' <summary>
        ''' Upper bounds 3 and 2 give 4 Scheibe slots and 3 SZR slots.
        ''' </summary>
        Private m_tScheibe(3) As UMGlasProduktScheibe
        Private m_tSZR(2) As UMGlasProduktSZR
#End Region

#Region "Framework Members"
        Private Const s_Version As Integer = 1
#End Region

#Region "Constructor"
        Public Sub New()
            MyBase.New()
            ' Only the default constructor calls Utility.Initialize. Clone depends on this,
            ' because it creates its target with New and then copies into that target's arrays.
            Utility.Initialize(tScheibe)
            Utility.Initialize(tSZR)
        End Sub

        Public Sub New(ByVal transformation() As Byte)
            MyBase.New()
            Deserialize(transformation)
        End Sub
#End Region

#Region "Properties"
        Public Property tScheibe() As UMGlasProduktScheibe()
            Get
                ' The getter returns the internal array itself, so callers can replace elements
                ' directly and bypass the length check in the setter.
                Return m_tScheibe
            End Get
            Set(ByVal value As UMGlasProduktScheibe())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' Example: assigning a 3-element array throws here because m_tScheibe holds 4.
                ' Array.Copy copies references, so the elements become shared with the caller's
                ' array.
                If m_tScheibe.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_tScheibe, value.Length)
            End Set
        End Property

        Public Property tSZR() As UMGlasProduktSZR()
            Get
                Return m_tSZR
            End Get
            Set(ByVal value As UMGlasProduktSZR())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                If m_tSZR.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_tSZR, value.Length)
            End Set
        End Property
#End Region

#Region "Framework Methods"
        Public ReadOnly Property Version() As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
            Dim ar As New ArchiveStream(transformation)
            Try
                ' Converting to ITransformable() is array covariance: it is the same array viewed
                ' through the interface, not a copy, so elements that Deserialize stores land in
                ' m_tScheibe.
                Utility.Deserialize(ar, CType(tScheibe, ITransformable()))
                Utility.Deserialize(ar, CType(tSZR, ITransformable()))
            Finally
                ar.Flush()
                ar.Close()
            End Try
        End Sub

        Public Function Clone() As UMGlasProduktAufbau Implements ISimpleCloneable(Of UMGlasProduktAufbau).Clone
            Dim ret As New UMGlasProduktAufbau
            ' Copies into the arrays of the new instance built just above rather than replacing
            ' them, which keeps their fixed lengths.
            Utility.Clone(tScheibe, ret.tScheibe)
            Utility.Clone(tSZR, ret.tSZR)
            Return ret
        End Function

        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Dim ret As Integer = 0
            ret += Utility.SizeOf(CType(tScheibe, ITransformable()))
            ret += Utility.SizeOf(CType(tSZR, ITransformable()))
            Return ret
        End Function

        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim ret As Byte() = Nothing
            Dim ar As New ArchiveStream(SizeOf())
            Try
                ar.WriteBytes(Utility.Serialize(CType(tScheibe, ITransformable())))
                ar.WriteBytes(Utility.Serialize(CType(tSZR, ITransformable())))

                ret = ar.ToArray
            Finally
                ar.Flush()
                ar.Close()
            End Try
            Return ret
        End Function
#End Region

    End Class
End Namespace
