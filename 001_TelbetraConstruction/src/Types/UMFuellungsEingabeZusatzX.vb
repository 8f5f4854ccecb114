' Matches UMfuellungsEingabeZusatz field for field, except that the two outer members are Byte6X;
' a single byte sits between them. Instances round-trip through ITransformable. Serialize
' concatenates the member encodings in declaration order into an ArchiveStream created from
' SizeOf, and Deserialize walks a byte array in that same order. Version reports 1, but neither
' Serialize nor Deserialize writes or checks it, so the bytes carry no marker of their layout.
Option Strict On
Option Explicit On
Option Infer Off

Imports Telbetra.Framework.IO

Namespace Types
    Public NotInheritable Class UMfuellungsEingabeZusatzX
        Implements ISimpleCloneable(Of UMfuellungsEingabeZusatzX)
        Implements ITransformable

#Region "Fields"
        ''' <summary>
        ''' These are initialized here rather than in the constructors, so the byte-array
        ''' constructor finds live Byte6X objects to read into.
        ''' </summary>
        Private m_sSprKosten As New Byte6X
        Private m_sSprModus As Byte
        Private m_sSprModell As New Byte6X
#End Region

#Region "Framework Members"
        Private Const s_Version As Integer = 1
#End Region

#Region "Constructor"
        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Deserialize runs against the freshly initialized fields. Any exception from it leaves
        ''' this constructor, so no half-built instance is returned.
        ''' </summary>
        Public Sub New(ByVal transformation() As Byte)
            MyBase.New()
            Deserialize(transformation)
        End Sub
#End Region

#Region "Properties"
        Public Property sSprKosten() As Byte6X
            Get
                Return m_sSprKosten
            End Get
            Set(ByVal value As Byte6X)
                ' Null is refused so that the Clone call and the ITransformable casts in the
                ' framework methods always have an object to work on.
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sSprKosten = value
            End Set
        End Property

        Public Property sSprModus() As Byte
            Get
                Return m_sSprModus
            End Get
            Set(ByVal value As Byte)
                m_sSprModus = value
            End Set
        End Property

        Public Property sSprModell() As Byte6X
            Get
                Return m_sSprModell
            End Get
            Set(ByVal value As Byte6X)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sSprModell = value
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
                Utility.Deserialize(ar, CType(sSprKosten, ITransformable))
                ' The byte member is read between the two Byte6X reads, which matches its position
                ' in Serialize and SizeOf.
                Utility.Deserialize(ar, sSprModus)
                Utility.Deserialize(ar, CType(sSprModell, ITransformable))
            Finally
                ar.Flush()
                ar.Close()
            End Try
        End Sub

        Public Function Clone() As UMfuellungsEingabeZusatzX Implements ISimpleCloneable(Of UMfuellungsEingabeZusatzX).Clone
            ' Each Byte6X is cloned and assigned through its setter, so the copy shares no wrapper
            ' with this instance. The byte is copied by value.
            Return New UMfuellungsEingabeZusatzX() With {.sSprKosten = sSprKosten.Clone,
                                                         .sSprModus = sSprModus,
                                                         .sSprModell = sSprModell.Clone}
        End Function

        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Dim ret As Integer = 0
            ret += Utility.SizeOf(CType(sSprKosten, ITransformable))
            ret += Utility.SizeOf(sSprModus)
            ret += Utility.SizeOf(CType(sSprModell, ITransformable))
            Return ret
        End Function

        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim ret As Byte() = Nothing
            ' The stream size comes from SizeOf, so a member written here must also be counted
            ' there and read back in Deserialize.
            Dim ar As New ArchiveStream(SizeOf())
            Try
                ar.WriteBytes(Utility.Serialize(CType(sSprKosten, ITransformable)))
                ar.WriteBytes(Utility.Serialize(sSprModus))
                ar.WriteBytes(Utility.Serialize(CType(sSprModell, ITransformable)))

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
