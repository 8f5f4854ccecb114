' Holds a Byte20, a Byte4 and a Byte2 value for one entry of the four-slot Scheibe array in
' UMGlasProduktAufbau, and converts them to and from bytes. SizeOf, Serialize and Deserialize all
' use the order sKbez, eDicke, bGedreht. The output is just their encodings back to back, with no
' version or length written by this class. Setters refuse Nothing, and Clone rebuilds an instance
' through them using cloned wrappers.
Option Strict On
Option Explicit On
Option Infer Off

Imports Telbetra.Framework.IO

Namespace Types
    Public NotInheritable Class UMGlasProduktScheibe
        Implements ISimpleCloneable(Of UMGlasProduktScheibe)
        Implements ITransformable

#Region "Fields"
        ''' <summary>
        ''' Field initializers run before the constructor bodies, so Deserialize in the byte-array
        ''' constructor reads into existing objects.
        ''' </summary>
        Private m_sKbez As New Byte20
        Private m_eDicke As New Byte4
        Private m_bGedreht As New Byte2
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
            ' An exception from Deserialize leaves the constructor, so no partly read instance is
            ' returned.
            Deserialize(transformation)
        End Sub
#End Region

#Region "Properties"
        Public Property sKbez() As Byte20
            Get
                Return m_sKbez
            End Get
            Set(ByVal value As Byte20)
                ' The given object is stored by reference, so a caller that keeps it and modifies
                ' it also changes this instance.
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sKbez = value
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

        Public Property bGedreht() As Byte2
            Get
                Return m_bGedreht
            End Get
            Set(ByVal value As Byte2)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_bGedreht = value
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
                ' Reads follow the write order in Serialize exactly, and the two must always
                ' change together.
                Utility.Deserialize(ar, CType(sKbez, ITransformable))
                Utility.Deserialize(ar, CType(eDicke, ITransformable))
                Utility.Deserialize(ar, CType(bGedreht, ITransformable))
            Finally
                ' The stream is flushed and closed whether or not a read throws.
                ar.Flush()
                ar.Close()
            End Try
        End Sub

        Public Function Clone() As UMGlasProduktScheibe Implements ISimpleCloneable(Of UMGlasProduktScheibe).Clone
            ' All three wrappers are cloned, so the copy shares no object with this instance.
            Return New UMGlasProduktScheibe() With {.sKbez = sKbez.Clone,
                                                    .eDicke = eDicke.Clone,
                                                    .bGedreht = bGedreht.Clone}
        End Function

        ''' <summary>
        ''' The size is the sum of the three member sizes, and Serialize creates its stream from
        ''' this value.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Dim ret As Integer = 0
            ret += Utility.SizeOf(CType(sKbez, ITransformable))
            ret += Utility.SizeOf(CType(eDicke, ITransformable))
            ret += Utility.SizeOf(CType(bGedreht, ITransformable))
            Return ret
        End Function

        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim ret As Byte() = Nothing
            Dim ar As New ArchiveStream(SizeOf())
            Try
                ar.WriteBytes(Utility.Serialize(CType(sKbez, ITransformable)))
                ar.WriteBytes(Utility.Serialize(CType(eDicke, ITransformable)))
                ar.WriteBytes(Utility.Serialize(CType(bGedreht, ITransformable)))

                ' The array is taken before the stream is closed. An exception during writing
                ' propagates instead of returning Nothing.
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
