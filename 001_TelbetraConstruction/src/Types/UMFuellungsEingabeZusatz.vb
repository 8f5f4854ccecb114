' Keeps two Byte6 values with one byte between them and converts them to and from a flat byte
' array through ITransformable. Serialize writes sSprKosten, sSprModus and sSprModell in that
' order into an ArchiveStream created from SizeOf, and Deserialize reads them back in the same
' order. SizeOf, Serialize and Deserialize must therefore list the members identically, or every
' later field shifts. Clone builds a new instance through the property setters, so the copy gets
' its own Byte6 objects.
Option Strict On
Option Explicit On
Option Infer Off

Imports Telbetra.Framework.IO

Namespace Types
    Public NotInheritable Class UMfuellungsEingabeZusatz
        Implements ISimpleCloneable(Of UMfuellungsEingabeZusatz)
        Implements ITransformable

#Region "Fields"
        ''' <summary>
        ''' Field initializers run before either constructor body, so both Byte6 fields already
        ''' exist when the byte-array constructor calls Deserialize.
        ''' </summary>
        Private m_sSprKosten As New Byte6
        Private m_sSprModus As Byte
        Private m_sSprModell As New Byte6
#End Region

#Region "Framework Members"
        Private Const s_Version As Integer = 1
#End Region

#Region "Constructor"
        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal transformation() As Byte)
            MyBase.New()
            Deserialize(transformation)
        End Sub
#End Region

#Region "Properties"
        Public Property sSprKosten() As Byte6
            Get
                Return m_sSprKosten
            End Get
            Set(ByVal value As Byte6)
                ' Rejecting Nothing keeps the fields non-null. SizeOf, Serialize and Clone need
                ' this because they call into these objects without checking them first.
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

        Public Property sSprModell() As Byte6
            Get
                Return m_sSprModell
            End Get
            Set(ByVal value As Byte6)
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
                ' The cast produces an expression, not a variable, so anything read can only
                ' change the existing sSprKosten object and can never replace it.
                Utility.Deserialize(ar, CType(sSprKosten, ITransformable))
                Utility.Deserialize(ar, sSprModus)
                Utility.Deserialize(ar, CType(sSprModell, ITransformable))
            Finally
                ' Finally closes the stream even when a read throws. The exception still
                ' propagates, and fields read before the failure keep their new contents.
                ar.Flush()
                ar.Close()
            End Try
        End Sub

        Public Function Clone() As UMfuellungsEingabeZusatz Implements ISimpleCloneable(Of UMfuellungsEingabeZusatz).Clone
            Return New UMfuellungsEingabeZusatz() With {.sSprKosten = sSprKosten.Clone,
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
            Dim ar As New ArchiveStream(SizeOf())
            Try
                ar.WriteBytes(Utility.Serialize(CType(sSprKosten, ITransformable)))
                ar.WriteBytes(Utility.Serialize(sSprModus))
                ar.WriteBytes(Utility.Serialize(CType(sSprModell, ITransformable)))

                ' ToArray is captured before the Finally closes the stream. If a write throws, the
                ' exception leaves the method and the Nothing default is never returned.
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
