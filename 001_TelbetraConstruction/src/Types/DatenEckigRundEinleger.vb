' Holds three Int16 values and converts them to and from a byte array through ArchiveStream.
' Serialize sizes the stream with SizeOf, then writes iFeld, iProfil and iIdx in that order.
' Deserialize reads them back in the same order, so SizeOf, Serialize and Deserialize must change
' together whenever a field is added, removed or reordered. The byte-array constructor rebuilds an
' instance straight from Serialize output. Clone copies the three values into a fresh instance
' without a byte round trip.
Option Explicit On
Option Strict On
Option Infer Off

Imports System.IO
Imports Telbetra.Framework.IO

Namespace Types

    Public NotInheritable Class DatenEckigRundEinleger
        Implements ISimpleCloneable(Of DatenEckigRundEinleger)
        Implements ITransformable

#Region " Constructor "
        Public Sub New()
        End Sub

        ''' <summary>
        ''' Immutable Deep-Clone Constructor
        ''' </summary>
        Public Sub New(ByVal transformation As Byte())
            ' The bytes must follow Serialize's layout, because Deserialize neither reads nor
            ' compares Version.
            Deserialize(transformation)
        End Sub
#End Region


#Region " ITransformable "
#Region " Version "
        ''' <summary>
        ''' Version is reported through ITransformable, but Serialize writes only the three field
        ''' values, not this number.
        ''' </summary>
        Const s_Version As Integer = 1
        Public ReadOnly Property Version() As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property
#End Region

#Region " Factory "
        Public Sub Deserialize(ByVal transformation As Byte()) Implements ITransformable.Deserialize
            Dim stream As New ArchiveStream(transformation)
            Try
                ' Read order must match Serialize's write order: iFeld, then iProfil, then iIdx.
                Utility.Deserialize(stream, iFeld)
                Utility.Deserialize(stream, iProfil)
                Utility.Deserialize(stream, iIdx)
            Finally
                ' Runs in Finally, so the stream is closed even when a read throws partway
                ' through.
                stream.Flush()
                stream.Close()
            End Try
        End Sub
#End Region

#Region " ISimpleCloneable "
        ''' <summary>
        ''' Deep clone factory method
        ''' </summary>
        Public Function Clone() As DatenEckigRundEinleger Implements ISimpleCloneable(Of DatenEckigRundEinleger).Clone
            Return New DatenEckigRundEinleger With
                {
                    .iFeld = iFeld,
                    .iProfil = iProfil,
                    .iIdx = iIdx
                }
        End Function
#End Region

#Region " Inquiries "
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Return 0 + Utility.SizeOf(iFeld) + Utility.SizeOf(iProfil) + Utility.SizeOf(iIdx)
        End Function
#End Region

#Region " Mutators "
        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            ' The stream is presized with SizeOf, so SizeOf has to account for exactly the fields
            ' written below.
            Dim stream As New ArchiveStream(SizeOf())
            Dim obj As Byte() = Nothing
            Try
                stream.WriteBytes(Utility.Serialize(iFeld))
                stream.WriteBytes(Utility.Serialize(iProfil))
                stream.WriteBytes(Utility.Serialize(iIdx))
                ' The array is taken before the Finally closes the stream. If a write throws, the
                ' exception propagates past Return, so Nothing is never returned normally.
                obj = stream.ToArray()
            Finally
                stream.Flush()
                stream.Close()
            End Try
            Return obj
        End Function
#End Region
#End Region

#Region "Properties"
        Private m_iFeld As Int16
        Public Property iFeld() As Int16
            Get
                Return m_iFeld
            End Get

            Set(ByVal value As Int16)
                m_iFeld = value
            End Set
        End Property

        Private m_iProfil As Int16
        Public Property iProfil() As Int16
            Get
                Return m_iProfil
            End Get

            Set(ByVal value As Int16)
                m_iProfil = value
            End Set
        End Property

        Private m_iIdx As Int16
        Public Property iIdx() As Int16
            Get
                Return m_iIdx
            End Get

            Set(ByVal value As Int16)
                m_iIdx = value
            End Set
        End Property

#End Region


    End Class

End Namespace
