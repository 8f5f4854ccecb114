' Holds one fixed-layout record and converts it to and from a byte array. The record has nine
' scalar values and a two-entry Byte5X array. Deserialize reads the members from an ArchiveStream
' in declaration order. Serialize writes them in that same order into a stream whose size comes
' from SizeOf, and Clone copies each member into a fresh instance. The byte layout is defined only
' by that shared sequence, so reordering the members in one of the three methods without the
' others would shift every later value.
Imports Telbetra.Framework.Extensions
Imports Telbetra.Framework.IO
Imports Telbetra.Framework.Interop
Imports Telbetra.Framework.Interop.Win32

Namespace Types

    Public NotInheritable Class UMbogeneingabeX
        Implements ISimpleCloneable(Of UMbogeneingabeX)
        Implements ITransformable

#Region " Constructors "

        ''' <summary>
        ''' Runs k3p through Utility.Initialize. The byte constructor below repeats this call
        ''' instead of chaining to this one, so any new array member needs its Initialize call added
        ''' in both constructors.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            'Initialize Arrays
            Utility.Initialize(Me.k3p)
        End Sub
        ''' <summary>
        ''' Builds the record straight from bytes. k3p is passed through Utility.Initialize
        ''' first, so Deserialize can fill its entries in place.
        ''' </summary>
        Public Sub New(ByVal transformation As Byte())
            MyBase.New()
            'Initialize Arrays
            Utility.Initialize(Me.k3p)
            ' Field initializers have already run after MyBase.New, so every scalar holds a fresh
            ' instance and k3p has been through Utility.Initialize before the first byte is read.
            Me.Deserialize(transformation)
        End Sub

#End Region

#Region " Properties "
        Public Property bldrnr As Byte2
            Get
                Return Me.m_bldrnr
            End Get
            Set(value As Byte2)
                ' Every scalar setter in this class refuses Nothing, and the fields start as new
                ' instances. Because of this, Clone can call Clone() on each scalar without a null
                ' check.
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                Me.m_bldrnr = value
            End Set
        End Property
        Public Property eax As Byte2
            Get
                Return Me.m_eax
            End Get
            Set(value As Byte2)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                Me.m_eax = value
            End Set
        End Property
        Public Property eay As Byte2
            Get
                Return Me.m_eay
            End Get
            Set(value As Byte2)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                Me.m_eay = value
            End Set
        End Property
        Public Property radius As Byte5X
            Get
                Return Me.m_radius
            End Get
            Set(value As Byte5X)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                Me.m_radius = value
            End Set
        End Property
        Public Property stich As Byte5X
            Get
                Return Me.m_stich
            End Get
            Set(value As Byte5X)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                Me.m_stich = value
            End Set
        End Property
        ''' <summary>
        ''' The getter returns the backing array itself, so callers edit entries in place. The
        ''' setter never replaces the array; it copies entries into it, which keeps the length at
        ''' two.
        ''' </summary>
        Public Property k3p As Byte5X()
            Get
                Return Me.m_k3p
            End Get
            Set(value As Byte5X())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                ' The length must match exactly. With m_k3p holding two entries, a one-entry or
                ' three-entry array throws ArgumentOutOfRangeException before anything is copied,
                ' and the current entries stay as they were.
                If Me.m_k3p.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                ' Array.Copy copies the element references. After this call, the record and the
                ' caller's array hold the same Byte5X objects.
                Array.Copy(value, Me.m_k3p, value.Length)
            End Set
        End Property
        Public Property bax As Byte2
            Get
                Return Me.m_bax
            End Get
            Set(value As Byte2)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                Me.m_bax = value
            End Set
        End Property
        Public Property bay As Byte2
            Get
                Return Me.m_bay
            End Get
            Set(value As Byte2)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                Me.m_bay = value
            End Set
        End Property
        Public Property bex As Byte2
            Get
                Return Me.m_bex
            End Get
            Set(value As Byte2)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                Me.m_bex = value
            End Set
        End Property
        Public Property bey As Byte2
            Get
                Return Me.m_bey
            End Get
            Set(value As Byte2)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                Me.m_bey = value
            End Set
        End Property

#End Region

#Region " Fields "
        Private m_bldrnr As New Byte2
        Private m_eax As New Byte2
        Private m_eay As New Byte2
        Private m_radius As New Byte5X
        Private m_stich As New Byte5X
        ''' <summary>
        ''' VB declares arrays by upper bound, so (1) gives two entries, index 0 and index 1. The
        ''' k3p setter's length check compares against this count.
        ''' </summary>
        Private m_k3p(1) As Byte5X
        Private m_bax As New Byte2
        Private m_bay As New Byte2
        Private m_bex As New Byte2
        Private m_bey As New Byte2

        ''' <summary>
        ''' Returned only through Version. Neither Serialize nor Deserialize writes this value into
        ''' the byte layout or reads it from there.
        ''' </summary>
        Private Const s_Version As Int32 = 1
#End Region

#Region " ITransformable.Version "
        Public ReadOnly Property Version As Int32 Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property
#End Region

#Region " Methods "

#Region " ITransformable "
        ''' <summary>
        ''' Passes each member to Utility.Deserialize in the order Serialize writes them. The
        ''' Finally block flushes and closes the stream whether or not a read throws, and any
        ''' exception still reaches the caller.
        ''' </summary>
        Public Sub Deserialize(ByVal transformation As Byte()) Implements ITransformable.Deserialize
            Dim stream As New ArchiveStream(transformation)
            Try
                Utility.Deserialize(stream, Me.bldrnr)
                Utility.Deserialize(stream, Me.eax)
                Utility.Deserialize(stream, Me.eay)
                Utility.Deserialize(stream, Me.radius)
                Utility.Deserialize(stream, Me.stich)
                Utility.Deserialize(stream, Me.k3p)
                Utility.Deserialize(stream, Me.bax)
                Utility.Deserialize(stream, Me.bay)
                Utility.Deserialize(stream, Me.bex)
                Utility.Deserialize(stream, Me.bey)
            Finally
                stream.Flush()
                stream.Close()
            End Try
        End Sub
#End Region

#Region " ISimpleCloneable "
        Public Function Clone() As UMbogeneingabeX Implements ISimpleCloneable(Of UMbogeneingabeX).Clone
            Dim _clone As New UMbogeneingabeX
            _clone.bldrnr = Me.bldrnr.Clone()
            _clone.eax = Me.eax.Clone()
            _clone.eay = Me.eay.Clone()
            _clone.radius = Me.radius.Clone()
            _clone.stich = Me.stich.Clone()
            ' The k3p getter returns the clone's own backing array, so Utility.Clone receives that
            ' array as its target. It can fill the entries but cannot swap the array the clone
            ' holds.
            Utility.Clone(Me.k3p, _clone.k3p)
            _clone.bax = Me.bax.Clone()
            _clone.bay = Me.bay.Clone()
            _clone.bex = Me.bex.Clone()
            _clone.bey = Me.bey.Clone()
            Return _clone
        End Function
#End Region

#Region " ITransformable Serialization "

        ''' <summary>
        ''' Sums one Utility.SizeOf term per member in layout order. Serialize hands this total to
        ''' the ArchiveStream constructor, so a member added to Serialize belongs here as well.
        ''' </summary>
        Public Function SizeOf() As Int32 Implements ITransformable.SizeOf
            Dim size As Int32 = 0
            size += Utility.SizeOf(Me.bldrnr)
            size += Utility.SizeOf(Me.eax)
            size += Utility.SizeOf(Me.eay)
            size += Utility.SizeOf(Me.radius)
            size += Utility.SizeOf(Me.stich)
            size += Utility.SizeOf(Me.k3p)
            size += Utility.SizeOf(Me.bax)
            size += Utility.SizeOf(Me.bay)
            size += Utility.SizeOf(Me.bex)
            size += Utility.SizeOf(Me.bey)
            Return size
        End Function
        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim stream As New ArchiveStream(Me.SizeOf)
            Dim value As Byte() = Nothing
            Try
                stream.WriteBytes(Utility.Serialize(Me.bldrnr))
                stream.WriteBytes(Utility.Serialize(Me.eax))
                stream.WriteBytes(Utility.Serialize(Me.eay))
                stream.WriteBytes(Utility.Serialize(Me.radius))
                stream.WriteBytes(Utility.Serialize(Me.stich))
                stream.WriteBytes(Utility.Serialize(Me.k3p))
                stream.WriteBytes(Utility.Serialize(Me.bax))
                stream.WriteBytes(Utility.Serialize(Me.bay))
                stream.WriteBytes(Utility.Serialize(Me.bex))
                stream.WriteBytes(Utility.Serialize(Me.bey))
                ' ToArray runs inside Try, so the bytes are taken before Finally closes the
                ' stream. If any write throws, the exception propagates and the Nothing in value
                ' is never returned.
                value = stream.ToArray()
            Finally
                stream.Flush()
                stream.Close()
            End Try
            Return value
        End Function
#End Region

#End Region

    End Class

End Namespace
