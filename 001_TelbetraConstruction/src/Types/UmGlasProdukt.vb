' Combines a FuellungsEingabe, a FuellungsEingabeZusatz and two Short values and converts them to
' and from a flat byte array. Serialize writes tFuEin, tSprosse, iPtrGPein and iPtrGPakt in that
' order, with each nested object contributing its own encoding. Deserialize reads the same
' sequence back, and SizeOf adds up the same four parts to size the output stream. Clone
' deep-copies the two nested objects and copies the shorts by value.
Option Strict On
Option Explicit On
Option Infer Off

Imports Telbetra.Framework.IO

Namespace Types
    Public NotInheritable Class UmGlasProdukt
        Implements ISimpleCloneable(Of UmGlasProdukt)
        Implements ITransformable

#Region "Fields"
        ''' <summary>
        ''' Both nested objects are created with the instance, so they are never Nothing and
        ''' Deserialize has objects to read into.
        ''' </summary>
        Private m_tFuEin As New FuellungsEingabe
        Private m_tSprosse As New FuellungsEingabeZusatz
        ''' <summary>
        ''' Shorts default to 0, and their setters need no check because Short is a value type.
        ''' </summary>
        Private m_iPtrGPein As Short
        Private m_iPtrGPakt As Short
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
        Public Property tFuEin() As FuellungsEingabe
            Get
                Return m_tFuEin
            End Get
            Set(ByVal value As FuellungsEingabe)
                ' The setter keeps the given object by reference; Clone is the way to get an
                ' independent copy.
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_tFuEin = value
            End Set
        End Property

        Public Property tSprosse() As FuellungsEingabeZusatz
            Get
                Return m_tSprosse
            End Get
            Set(ByVal value As FuellungsEingabeZusatz)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_tSprosse = value
            End Set
        End Property

        Public Property iPtrGPein() As Short
            Get
                Return m_iPtrGPein
            End Get
            Set(ByVal value As Short)
                m_iPtrGPein = value
            End Set
        End Property

        Public Property iPtrGPakt() As Short
            Get
                Return m_iPtrGPakt
            End Get
            Set(ByVal value As Short)
                m_iPtrGPakt = value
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
                ' The cast result cannot be assigned to, so the read fills the existing tFuEin
                ' object in place rather than replacing it.
                Utility.Deserialize(ar, CType(tFuEin, ITransformable))
                Utility.Deserialize(ar, CType(tSprosse, ITransformable))
                ' The two Short members come last in both directions, after the nested objects.
                Utility.Deserialize(ar, iPtrGPein)
                Utility.Deserialize(ar, iPtrGPakt)
            Finally
                ' Finally closes the stream even when a read throws.
                ar.Flush()
                ar.Close()
            End Try
        End Sub

        Public Function Clone() As UmGlasProdukt Implements ISimpleCloneable(Of UmGlasProdukt).Clone
            ' The nested objects are cloned and the Short values copied, so the copy can be
            ' changed without touching this instance.
            Return New UmGlasProdukt() With {.tFuEin = tFuEin.Clone,
                                             .tSprosse = tSprosse.Clone,
                                             .iPtrGPein = iPtrGPein,
                                             .iPtrGPakt = iPtrGPakt}
        End Function

        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Dim ret As Integer = 0
            ret += Utility.SizeOf(CType(tFuEin, ITransformable))
            ret += Utility.SizeOf(CType(tSprosse, ITransformable))
            ret += Utility.SizeOf(iPtrGPein)
            ret += Utility.SizeOf(iPtrGPakt)
            Return ret
        End Function

        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim ret As Byte() = Nothing
            ' The stream is created from SizeOf, so a part added here must also be counted there
            ' and read back in Deserialize.
            Dim ar As New ArchiveStream(SizeOf())
            Try
                ar.WriteBytes(Utility.Serialize(CType(tFuEin, ITransformable)))
                ar.WriteBytes(Utility.Serialize(CType(tSprosse, ITransformable)))
                ar.WriteBytes(Utility.Serialize(iPtrGPein))
                ar.WriteBytes(Utility.Serialize(iPtrGPakt))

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
