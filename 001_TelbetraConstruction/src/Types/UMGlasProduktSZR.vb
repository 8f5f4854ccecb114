' Pairs a Byte20 and a Byte4 value and converts them to and from bytes through ITransformable.
' Serialize writes sGas and then eDicke into an ArchiveStream created from SizeOf, and Deserialize
' reads them back in the same order. Those two methods and SizeOf must agree on both the members
' and their sequence. UMGlasProduktAufbau keeps three of these in a fixed array and serializes
' them as a group.
Option Strict On
Option Explicit On
Option Infer Off

Imports Telbetra.Framework.IO

Namespace Types
    Public NotInheritable Class UMGlasProduktSZR
        Implements ISimpleCloneable(Of UMGlasProduktSZR)
        Implements ITransformable

#Region "Fields"
        ''' <summary>
        ''' Both wrappers are created with the instance, so neither property ever returns Nothing.
        ''' </summary>
        Private m_sGas As New Byte20
        Private m_eDicke As New Byte4
#End Region

#Region "Framework Members"
        Private Const s_Version As Integer = 1
#End Region

#Region "Constructor"
        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Deserialize fills the already initialized fields. If it throws, no instance is produced.
        ''' </summary>
        Public Sub New(ByVal transformation() As Byte)
            MyBase.New()
            Deserialize(transformation)
        End Sub
#End Region

#Region "Properties"
        Public Property sGas() As Byte20
            Get
                Return m_sGas
            End Get
            Set(ByVal value As Byte20)
                ' Refusing Nothing protects SizeOf, Serialize, Deserialize and Clone, which all
                ' use the field without checking it. The given object is stored by reference, not
                ' copied.
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sGas = value
            End Set
        End Property

        Public Property eDicke() As Byte4
            Get
                Return m_eDicke
            End Get
            Set(ByVal value As Byte4)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_eDicke = value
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
                Utility.Deserialize(ar, CType(sGas, ITransformable))
                ' eDicke is read second, matching its position in Serialize.
                Utility.Deserialize(ar, CType(eDicke, ITransformable))
            Finally
                ar.Flush()
                ar.Close()
            End Try
        End Sub

        Public Function Clone() As UMGlasProduktSZR Implements ISimpleCloneable(Of UMGlasProduktSZR).Clone
            ' Both wrappers are cloned, so changing the copy's sGas or eDicke contents does not
            ' affect this instance.
            Return New UMGlasProduktSZR() With {.sGas = sGas.Clone,
                                                .eDicke = eDicke.Clone}
        End Function

        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Dim ret As Integer = 0
            ret += Utility.SizeOf(CType(sGas, ITransformable))
            ret += Utility.SizeOf(CType(eDicke, ITransformable))
            Return ret
        End Function

        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim ret As Byte() = Nothing
            ' The stream is created from SizeOf, so a member added to the write sequence must also
            ' be counted there and read in Deserialize.
            Dim ar As New ArchiveStream(SizeOf())
            Try
                ar.WriteBytes(Utility.Serialize(CType(sGas, ITransformable)))
                ar.WriteBytes(Utility.Serialize(CType(eDicke, ITransformable)))

                ' The array is taken inside Try, before Finally closes the stream.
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
