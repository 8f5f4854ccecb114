' Holds two plain bytes and six Byte2 values and converts them to and from a flat byte array. The
' layout starts with ebene and rang, followed by gnr, fuptr, iLieferArt, iLieferArtGll,
' bHatTuerFuellung and iSkizzen. SizeOf, Serialize and Deserialize all follow that sequence, so
' any change must be made in all three together. The byte members are value types copied directly.
' The Byte2 members are objects kept by reference, null-checked in their setters and cloned one by
' one in Clone.
Option Strict On
Option Explicit On
Option Infer Off

Imports Telbetra.Framework.IO

Namespace Types
    Public NotInheritable Class UMglasupdate
        Implements ISimpleCloneable(Of UMglasupdate)
        Implements ITransformable

#Region "Fields"
        ''' <summary>
        ''' Plain Byte fields default to 0 and need no initializer. They are copied by value
        ''' wherever they are assigned.
        ''' </summary>
        Private m_ebene As Byte
        Private m_rang As Byte
        ''' <summary>
        ''' The six Byte2 wrappers are created here, so the byte-array constructor has objects to
        ''' read into and the getters never return Nothing.
        ''' </summary>
        Private m_gnr As New Byte2
        Private m_fuptr As New Byte2
        Private m_iLieferArt As New Byte2
        Private m_iLieferArtGll As New Byte2
        Private m_bHatTuerFuellung As New Byte2
        Private m_iSkizzen As New Byte2
#End Region

#Region "Framework Members"
        Private Const s_Version As Integer = 1
#End Region

#Region "Constructor"
        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' If Deserialize throws, the exception leaves the constructor and no instance is produced.
        ''' </summary>
        Public Sub New(ByVal transformation() As Byte)
            MyBase.New()
            Deserialize(transformation)
        End Sub
#End Region

#Region "Properties"
        ''' <summary>
        ''' The two byte setters need no null check because Byte is a value type.
        ''' </summary>
        Public Property ebene() As Byte
            Get
                Return m_ebene
            End Get
            Set(ByVal value As Byte)
                m_ebene = value
            End Set
        End Property

        Public Property rang() As Byte
            Get
                Return m_rang
            End Get
            Set(ByVal value As Byte)
                m_rang = value
            End Set
        End Property

        Public Property gnr() As Byte2
            Get
                Return m_gnr
            End Get
            Set(ByVal value As Byte2)
                ' Each wrapper setter refuses Nothing and stores the given object itself. A caller
                ' that keeps its reference can therefore still change this instance's value.
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_gnr = value
            End Set
        End Property

        Public Property fuptr() As Byte2
            Get
                Return m_fuptr
            End Get
            Set(ByVal value As Byte2)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_fuptr = value
            End Set
        End Property

        Public Property iLieferArt() As Byte2
            Get
                Return m_iLieferArt
            End Get
            Set(ByVal value As Byte2)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_iLieferArt = value
            End Set
        End Property

        Public Property iLieferArtGll() As Byte2
            Get
                Return m_iLieferArtGll
            End Get
            Set(ByVal value As Byte2)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_iLieferArtGll = value
            End Set
        End Property

        Public Property bHatTuerFuellung() As Byte2
            Get
                Return m_bHatTuerFuellung
            End Get
            Set(ByVal value As Byte2)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_bHatTuerFuellung = value
            End Set
        End Property

        Public Property iSkizzen() As Byte2
            Get
                Return m_iSkizzen
            End Get
            Set(ByVal value As Byte2)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_iSkizzen = value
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
                ' The two byte members are read first, matching Serialize. They are passed as
                ' properties, without an ITransformable cast.
                Utility.Deserialize(ar, ebene)
                Utility.Deserialize(ar, rang)
                ' From here on, each wrapper is cast to ITransformable. The cast is an expression
                ' that cannot be reassigned, so each read fills the existing object in place.
                Utility.Deserialize(ar, CType(gnr, ITransformable))
                Utility.Deserialize(ar, CType(fuptr, ITransformable))
                Utility.Deserialize(ar, CType(iLieferArt, ITransformable))
                Utility.Deserialize(ar, CType(iLieferArtGll, ITransformable))
                Utility.Deserialize(ar, CType(bHatTuerFuellung, ITransformable))
                Utility.Deserialize(ar, CType(iSkizzen, ITransformable))
            Finally
                ' Finally releases the stream whether or not a read throws. Members read before a
                ' failure keep their new values.
                ar.Flush()
                ar.Close()
            End Try
        End Sub

        Public Function Clone() As UMglasupdate Implements ISimpleCloneable(Of UMglasupdate).Clone
            ' ebene and rang are copied as values and the six wrappers are cloned, so the new
            ' instance shares no object with this one.
            Return New UMglasupdate() With {.ebene = ebene,
                                            .rang = rang,
                                            .gnr = gnr.Clone,
                                            .fuptr = fuptr.Clone,
                                            .iLieferArt = iLieferArt.Clone,
                                            .iLieferArtGll = iLieferArtGll.Clone,
                                            .bHatTuerFuellung = bHatTuerFuellung.Clone,
                                            .iSkizzen = iSkizzen.Clone}
        End Function

        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Dim ret As Integer = 0
            ' The total is the two byte sizes plus the six wrapper sizes, and Serialize creates
            ' its stream from it.
            ret += Utility.SizeOf(ebene)
            ret += Utility.SizeOf(rang)
            ret += Utility.SizeOf(CType(gnr, ITransformable))
            ret += Utility.SizeOf(CType(fuptr, ITransformable))
            ret += Utility.SizeOf(CType(iLieferArt, ITransformable))
            ret += Utility.SizeOf(CType(iLieferArtGll, ITransformable))
            ret += Utility.SizeOf(CType(bHatTuerFuellung, ITransformable))
            ret += Utility.SizeOf(CType(iSkizzen, ITransformable))
            Return ret
        End Function

        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim ret As Byte() = Nothing
            Dim ar As New ArchiveStream(SizeOf())
            Try
                ' The write order must stay identical to the read order in Deserialize. Example:
                ' swapping ebene and rang in only one of the two methods would exchange their
                ' values on a round trip.
                ar.WriteBytes(Utility.Serialize(ebene))
                ar.WriteBytes(Utility.Serialize(rang))
                ar.WriteBytes(Utility.Serialize(CType(gnr, ITransformable)))
                ar.WriteBytes(Utility.Serialize(CType(fuptr, ITransformable)))
                ar.WriteBytes(Utility.Serialize(CType(iLieferArt, ITransformable)))
                ar.WriteBytes(Utility.Serialize(CType(iLieferArtGll, ITransformable)))
                ar.WriteBytes(Utility.Serialize(CType(bHatTuerFuellung, ITransformable)))
                ar.WriteBytes(Utility.Serialize(CType(iSkizzen, ITransformable)))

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
