' Holds four Byte20 values and one Byte2 value and converts them to and from a flat byte array.
' SizeOf, Serialize and Deserialize each visit sAbstHalter, sAbstFarbe, sSekDicht, sDichtArt and
' bDruckAusgleich in that order. The byte layout is simply their encodings one after another, so
' reordering the members in one method alone misaligns every field after the change. Clone copies
' each wrapper through the setters, and the setters reject Nothing, so every field always refers
' to an object.
Option Strict On
Option Explicit On
Option Infer Off

Imports Telbetra.Framework.IO

Namespace Types
    Public NotInheritable Class UMGlasProduktRandVerbund
        Implements ISimpleCloneable(Of UMGlasProduktRandVerbund)
        Implements ITransformable

#Region "Fields"
        ''' <summary>
        ''' All five wrappers are created with the instance. A default-constructed object therefore
        ''' already serializes to a full array, and the byte-array constructor has objects to read
        ''' into.
        ''' </summary>
        Private m_sAbstHalter As New Byte20
        Private m_sAbstFarbe As New Byte20
        Private m_sSekDicht As New Byte20
        Private m_sDichtArt As New Byte20
        Private m_bDruckAusgleich As New Byte2
#End Region

#Region "Framework Members"
        Private Const s_Version As Integer = 1
#End Region

#Region "Constructor"
        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Any exception from Deserialize escapes the constructor, so this overload never hands a
        ''' caller a partly read instance.
        ''' </summary>
        Public Sub New(ByVal transformation() As Byte)
            MyBase.New()
            Deserialize(transformation)
        End Sub
#End Region

#Region "Properties"
        Public Property sAbstHalter() As Byte20
            Get
                Return m_sAbstHalter
            End Get
            Set(ByVal value As Byte20)
                ' The setter stores the given object itself, not a copy, so later changes made
                ' through the caller's reference show up here. Use Clone when an independent
                ' object is needed.
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sAbstHalter = value
            End Set
        End Property

        Public Property sAbstFarbe() As Byte20
            Get
                Return m_sAbstFarbe
            End Get
            Set(ByVal value As Byte20)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sAbstFarbe = value
            End Set
        End Property

        Public Property sSekDicht() As Byte20
            Get
                Return m_sSekDicht
            End Get
            Set(ByVal value As Byte20)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sSekDicht = value
            End Set
        End Property

        Public Property sDichtArt() As Byte20
            Get
                Return m_sDichtArt
            End Get
            Set(ByVal value As Byte20)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sDichtArt = value
            End Set
        End Property

        Public Property bDruckAusgleich() As Byte2
            Get
                Return m_bDruckAusgleich
            End Get
            Set(ByVal value As Byte2)
                ' This is a Byte2, unlike the four Byte20 members before it. It contributes its
                ' own size to SizeOf and is the last member read and written.
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_bDruckAusgleich = value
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
                ' Each wrapper is passed as a cast result, which cannot be assigned to, so each
                ' read can only fill the existing object in place.
                Utility.Deserialize(ar, CType(sAbstHalter, ITransformable))
                Utility.Deserialize(ar, CType(sAbstFarbe, ITransformable))
                Utility.Deserialize(ar, CType(sSekDicht, ITransformable))
                Utility.Deserialize(ar, CType(sDichtArt, ITransformable))
                Utility.Deserialize(ar, CType(bDruckAusgleich, ITransformable))
            Finally
                ' Finally closes the stream even when a read fails, and the failure still
                ' propagates to the caller.
                ar.Flush()
                ar.Close()
            End Try
        End Sub

        Public Function Clone() As UMGlasProduktRandVerbund Implements ISimpleCloneable(Of UMGlasProduktRandVerbund).Clone
            ' Each member is cloned before assignment, so the new instance and this one share no
            ' wrapper.
            Return New UMGlasProduktRandVerbund() With {.sAbstHalter = sAbstHalter.Clone,
                                                        .sAbstFarbe = sAbstFarbe.Clone,
                                                        .sSekDicht = sSekDicht.Clone,
                                                        .sDichtArt = sDichtArt.Clone,
                                                        .bDruckAusgleich = bDruckAusgleich.Clone}
        End Function

        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Dim ret As Integer = 0
            ' The total is the sum of the five member sizes, and Serialize uses it to create its
            ' stream.
            ret += Utility.SizeOf(CType(sAbstHalter, ITransformable))
            ret += Utility.SizeOf(CType(sAbstFarbe, ITransformable))
            ret += Utility.SizeOf(CType(sSekDicht, ITransformable))
            ret += Utility.SizeOf(CType(sDichtArt, ITransformable))
            ret += Utility.SizeOf(CType(bDruckAusgleich, ITransformable))
            Return ret
        End Function

        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim ret As Byte() = Nothing
            Dim ar As New ArchiveStream(SizeOf())
            Try
                ar.WriteBytes(Utility.Serialize(CType(sAbstHalter, ITransformable)))
                ar.WriteBytes(Utility.Serialize(CType(sAbstFarbe, ITransformable)))
                ar.WriteBytes(Utility.Serialize(CType(sSekDicht, ITransformable)))
                ar.WriteBytes(Utility.Serialize(CType(sDichtArt, ITransformable)))
                ar.WriteBytes(Utility.Serialize(CType(bDruckAusgleich, ITransformable)))

                ' ToArray runs inside Try, so the array is taken before Finally closes the stream.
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
