' Holds a nested rasterseite, nine Short values, two three-element Short arrays, a four-element
' gerade array and a final Short, and converts all of them to and from one byte array. Serialize,
' SizeOf and Deserialize walk the members in the same order. The nested rasterseite and the gerade
' elements are handed to Utility as ITransformable, so their own encodings are embedded in this
' one. The arrays are created once by the field initializers, and setters only copy contents into
' them, so their length and identity never change. Clone builds a fresh instance and copies values
' into its existing arrays, leaving seite and parall to their own cloning helpers.
Option Strict On
Option Explicit On
Option Infer Off

Imports System
Imports Telbetra.Framework.IO

Namespace Types

    Public NotInheritable Class neurasterseite
        Implements ISimpleCloneable(Of neurasterseite), ITransformable

#Region " Fields "

#Region " Structure_1 "
        ''' <summary>
        ''' The field initializer runs before either constructor body, so seite starts as a real
        ''' instance. Its setter refuses Nothing.
        ''' </summary>
        Private m_seite As New rasterseite
        Private m_ax As Short
        Private m_ay As Short
        Private m_ex As Short
        Private m_ey As Short
        Private m_mpx As Short
        Private m_mpy As Short
        Private m_radius As Short
        Private m_breite As Short
        ''' <summary>
        ''' Declaring (0 To 2) creates three elements, so xschnitt and yschnitt each hold three
        ''' Shorts, all zero at creation.
        ''' </summary>
        Private m_xschnitt(0 To 2) As Short
        Private m_yschnitt(0 To 2) As Short
        ''' <summary>
        ''' Four slots, each Nothing when the array is created.
        ''' </summary>
        Private m_parall(0 To 3) As gerade
        Private m_durch As Short
#End Region

        Private Const s_Version As Integer = 1

#End Region

#Region " Constructors "

        ''' <summary>
        ''' Passes the arrays to Utility for their starting contents. The byte-array constructor
        ''' skips these calls and depends on Deserialize alone.
        ''' </summary>
        Public Sub New()
            Utility.Initialize(Me.xschnitt, 0S)
            Utility.Initialize(Me.yschnitt, 0S)
            Utility.Initialize(Me.parall)
        End Sub

        Public Sub New(ByVal transformation As Byte())
            Me.Deserialize(transformation)
        End Sub

#End Region

#Region " Properties "

        Public Property seite() As rasterseite
            Get
                Return m_seite
            End Get
            Set(ByVal value As rasterseite)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_seite = value
            End Set
        End Property

        Public Property ax() As Short
            Get
                Return m_ax
            End Get
            Set(ByVal value As Short)
                m_ax = value
            End Set
        End Property

        Public Property ay() As Short
            Get
                Return m_ay
            End Get
            Set(ByVal value As Short)
                m_ay = value
            End Set
        End Property

        Public Property ex() As Short
            Get
                Return m_ex
            End Get
            Set(ByVal value As Short)
                m_ex = value
            End Set
        End Property

        Public Property ey() As Short
            Get
                Return m_ey
            End Get
            Set(ByVal value As Short)
                m_ey = value
            End Set
        End Property

        Public Property mpx() As Short
            Get
                Return m_mpx
            End Get
            Set(ByVal value As Short)
                m_mpx = value
            End Set
        End Property

        Public Property mpy() As Short
            Get
                Return m_mpy
            End Get
            Set(ByVal value As Short)
                m_mpy = value
            End Set
        End Property

        Public Property radius() As Short
            Get
                Return m_radius
            End Get
            Set(ByVal value As Short)
                m_radius = value
            End Set
        End Property

        Public Property breite() As Short
            Get
                Return m_breite
            End Get
            Set(ByVal value As Short)
                m_breite = value
            End Set
        End Property

        Public Property xschnitt() As Short()
            Get
                Return m_xschnitt
            End Get
            Set(ByVal value As Short())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' Only the length is checked, and the contents are then copied into the existing
                ' array. The caller's array is not kept, but the getter returns the internal array
                ' itself, so writes through it change this object.
                If m_xschnitt.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_xschnitt, value.Length)
            End Set
        End Property

        Public Property yschnitt() As Short()
            Get
                Return m_yschnitt
            End Get
            Set(ByVal value As Short())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                If m_yschnitt.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_yschnitt, value.Length)
            End Set
        End Property

        Public Property parall() As gerade()
            Get
                Return m_parall
            End Get
            Set(ByVal value As gerade())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                If m_parall.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                ' Array.Copy of a gerade array copies references, so after the set both arrays
                ' point at the same gerade objects.
                Array.Copy(value, m_parall, value.Length)
            End Set
        End Property

        Public Property durch() As Short
            Get
                Return m_durch
            End Get
            Set(ByVal value As Short)
                m_durch = value
            End Set
        End Property

        Public ReadOnly Property Version() As Integer Implements ITransformable.Version
            Get
                Return 1
            End Get
        End Property

#End Region

#Region " Methods "

        Public Sub Deserialize(ByVal transformation As Byte()) Implements ITransformable.Deserialize
            Dim strm As New ArchiveStream(transformation)
            Try
                ' seite is passed as a cast expression, not as a property, so even a ByRef
                ' parameter cannot replace the field. Any data read must land in the existing
                ' instance. The order here must match Serialize and SizeOf.
                Utility.Deserialize(strm, DirectCast(Me.seite, ITransformable))
                Utility.Deserialize(strm, Me.ax)
                Utility.Deserialize(strm, Me.ay)
                Utility.Deserialize(strm, Me.ex)
                Utility.Deserialize(strm, Me.ey)
                Utility.Deserialize(strm, Me.mpx)
                Utility.Deserialize(strm, Me.mpy)
                Utility.Deserialize(strm, Me.radius)
                Utility.Deserialize(strm, Me.breite)
                Utility.Deserialize(strm, Me.xschnitt)
                Utility.Deserialize(strm, Me.yschnitt)
                ' DirectCast of an array keeps the same array object through array covariance.
                ' Elements Utility stores land in parall, and the runtime accepts only gerade
                ' instances there.
                Utility.Deserialize(strm, DirectCast(Me.parall, ITransformable()))
                Utility.Deserialize(strm, Me.durch)
            Finally
                strm.Flush()
                strm.Close()
            End Try
        End Sub

        Public Function Clone() As neurasterseite Implements ISimpleCloneable(Of neurasterseite).Clone
            Dim retval As New neurasterseite
            ' The setter throws ArgumentNullException if rasterseite's Clone returns Nothing.
            retval.seite = Me.seite.Clone
            retval.ax = Me.ax
            retval.ay = Me.ay
            retval.ex = Me.ex
            retval.ey = Me.ey
            retval.mpx = Me.mpx
            retval.mpy = Me.mpy
            retval.radius = Me.radius
            retval.breite = Me.breite
            ' retval already owns its own arrays from its field initializers. Copying values into
            ' them keeps the two instances from sharing arrays.
            Array.Copy(Me.xschnitt, retval.xschnitt, Me.xschnitt.Length)
            Array.Copy(Me.yschnitt, retval.yschnitt, Me.yschnitt.Length)
            ' Utility.Clone receives retval's own four-slot array as the target, not a new array.
            Utility.Clone(Me.parall, retval.parall)
            retval.durch = Me.durch
            Return retval
        End Function

        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Dim retval As Integer = 0
            ' Sums the per-member sizes in the same order Serialize writes them, including the
            ' encoded sizes of the nested seite and each parall element.
            retval += Utility.SizeOf(DirectCast(Me.seite, ITransformable))
            retval += Utility.SizeOf(Me.ax)
            retval += Utility.SizeOf(Me.ay)
            retval += Utility.SizeOf(Me.ex)
            retval += Utility.SizeOf(Me.ey)
            retval += Utility.SizeOf(Me.mpx)
            retval += Utility.SizeOf(Me.mpy)
            retval += Utility.SizeOf(Me.radius)
            retval += Utility.SizeOf(Me.breite)
            retval += Utility.SizeOf(Me.xschnitt)
            retval += Utility.SizeOf(Me.yschnitt)
            retval += Utility.SizeOf(DirectCast(Me.parall, ITransformable()))
            retval += Utility.SizeOf(Me.durch)
            Return retval
        End Function

        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim strm As New ArchiveStream(Me.SizeOf)
            Dim retval As Byte() = Nothing
            Try
                ' seite's encoding comes first, so every later field starts after however many
                ' bytes seite produces.
                strm.WriteBytes(Utility.Serialize(DirectCast(Me.seite, ITransformable)))
                strm.WriteBytes(Utility.Serialize(Me.ax))
                strm.WriteBytes(Utility.Serialize(Me.ay))
                strm.WriteBytes(Utility.Serialize(Me.ex))
                strm.WriteBytes(Utility.Serialize(Me.ey))
                strm.WriteBytes(Utility.Serialize(Me.mpx))
                strm.WriteBytes(Utility.Serialize(Me.mpy))
                strm.WriteBytes(Utility.Serialize(Me.radius))
                strm.WriteBytes(Utility.Serialize(Me.breite))
                strm.WriteBytes(Utility.Serialize(Me.xschnitt))
                strm.WriteBytes(Utility.Serialize(Me.yschnitt))
                strm.WriteBytes(Utility.Serialize(DirectCast(Me.parall, ITransformable())))
                strm.WriteBytes(Utility.Serialize(Me.durch))
                retval = strm.ToArray
            Finally
                strm.Flush()
                strm.Close()
            End Try
            Return retval
        End Function

#End Region

    End Class

End Namespace
