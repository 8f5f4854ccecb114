' Holds a descriptor made of nine nested objects plus a fixed two-slot array k3p, and converts it
' to and from a byte series. Both constructors prepare the k3p slots through Utility.Initialize,
' and the byte-array constructor then runs Deserialize. Serialize sizes its stream with SizeOf and
' writes bldrnr, eax, eay, radius, stich, both k3p entries, bax, bay, bex and bey in that order,
' and Deserialize reads them back the same way into the existing objects. Clone builds a new
' instance, so its k3p slots are prepared too, and then fills them from this instance.
#Region "Imports"

Imports Telbetra
Imports Telbetra.Framework.IO
Imports Telbetra.Framework.Math
#End Region

Namespace Types
    ''' <summary>
    ''' Deskriptor für Massenermittlung aus Özeichnung
    ''' </summary>
    Public NotInheritable Class UMbogeneingabe
        Implements ISimpleCloneable(Of UMbogeneingabe)
        Implements ITransformable

#Region "Fields"
        ''' <summary>
        ''' Exposed only by the Version property; Serialize does not write it.
        ''' </summary>
        Private Const s_Version As Integer = 1
#End Region

#Region "Ctor & finalizer"

        ''' <summary>
        ''' Initializes a new instance of the <see cref="UMbogeneingabe" /> class.
        ''' </summary>
        Public Sub New()
            ' m_k3p is declared with slots but no elements, so this call has to run before k3p is
            ' read, cloned or serialized.
            Utility.Initialize(Of Byte5)(k3p)
        End Sub

        ''' <summary>
        ''' Initializes a new instance of the <see cref="UMbogeneingabe" /> class.
        ''' </summary>
        Public Sub New(transformation As Byte())
            ' Field initializers have created the nested objects, and the two k3p slots are
            ' initialized here, before Deserialize fills them.
            Utility.Initialize(Of Byte5)(k3p)
            Deserialize(transformation)
        End Sub
#End Region

#Region "Public Properties"

        ''' <summary>
        ''' Never Nothing: created by its initializer and protected by the setter, as are all the
        ''' other Byte2 and Byte5 fields here, since Deserialize fills them in place.
        ''' </summary>
        Private m_bldrnr As New Byte2()
        Public Property bldrnr As Byte2
            Get
                Return m_bldrnr
            End Get
            Set(value As Byte2)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_bldrnr = value
            End Set
        End Property

        Private m_eax As New Byte2()
        Public Property eax As Byte2
            Get
                Return m_eax
            End Get
            Set(value As Byte2)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_eax = value
            End Set
        End Property

        Private m_eay As New Byte2()
        Public Property eay As Byte2
            Get
                Return m_eay
            End Get
            Set(value As Byte2)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_eay = value
            End Set
        End Property

        Private m_radius As New Byte5()
        Public Property radius As Byte5
            Get
                Return m_radius
            End Get
            Set(value As Byte5)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_radius = value
            End Set
        End Property

        Private m_stich As New Byte5()
        Public Property stich As Byte5
            Get
                Return m_stich
            End Get
            Set(value As Byte5)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_stich = value
            End Set
        End Property

        ''' <summary>
        ''' An upper bound of 1 gives two slots, indices 0 and 1. The array object itself is never
        ''' replaced; the setter copies into it.
        ''' </summary>
        Private m_k3p(1) As Byte5
        Public Property k3p As Byte5()
            Get
                Return m_k3p
            End Get
            Set(value As Byte5())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                ' Only an array of exactly the held length is accepted: with two slots held, an
                ' array of 2 is copied, while one of 3 or 1 throws.
                If m_k3p.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                ' Array.Copy copies the element references, so afterwards this descriptor and the
                ' caller's array point at the same Byte5 objects.
                Array.Copy(value, m_k3p, value.Length)
            End Set
        End Property

        Private m_bax As New Byte2()
        Public Property bax As Byte2
            Get
                Return m_bax
            End Get
            Set(value As Byte2)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_bax = value
            End Set
        End Property

        Private m_bay As New Byte2()
        Public Property bay As Byte2
            Get
                Return m_bay
            End Get
            Set(value As Byte2)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_bay = value
            End Set
        End Property

        Private m_bex As New Byte2()
        Public Property bex As Byte2
            Get
                Return m_bex
            End Get
            Set(value As Byte2)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_bex = value
            End Set
        End Property

        Private m_bey As New Byte2()
        Public Property bey As Byte2
            Get
                Return m_bey
            End Get
            Set(value As Byte2)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_bey = value
            End Set
        End Property
#End Region

#Region "ITransformable"

        Public ReadOnly Property Version As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        Public Sub Deserialize(transformation() As Byte) Implements ITransformable.Deserialize
            Dim stream As New ArchiveStream(transformation)
            Try
                ' Each field is read in turn from the stream in the order Serialize wrote it.
                Utility.Deserialize(stream, DirectCast(Me.bldrnr, ITransformable))
                Utility.Deserialize(stream, DirectCast(Me.eax, ITransformable))
                Utility.Deserialize(stream, DirectCast(Me.eay, ITransformable))
                Utility.Deserialize(stream, DirectCast(Me.radius, ITransformable))
                Utility.Deserialize(stream, DirectCast(Me.stich, ITransformable))
                ' Array covariance makes the cast refer to the same array, so its two Byte5
                ' entries are filled in place and need to exist before this call.
                Utility.Deserialize(stream, DirectCast(Me.k3p, ITransformable()))
                Utility.Deserialize(stream, DirectCast(Me.bax, ITransformable))
                Utility.Deserialize(stream, DirectCast(Me.bay, ITransformable))
                Utility.Deserialize(stream, DirectCast(Me.bex, ITransformable))
                Utility.Deserialize(stream, DirectCast(Me.bey, ITransformable))
            Finally
                ' Closes the stream whether or not a read threw; fields read before a failure keep
                ' their new values.
                stream.Flush()
                stream.Close()
            End Try
        End Sub

#End Region

        Public Function Clone() As UMbogeneingabe Implements ISimpleCloneable(Of UMbogeneingabe).Clone
            ' The parameterless constructor also prepares the k3p slots of res before they are
            ' filled below.
            Dim res = New UMbogeneingabe

            res.bldrnr = Me.bldrnr.Clone()
            res.eax = Me.eax.Clone()
            res.eay = Me.eay.Clone()
            res.radius = Me.radius.Clone()
            res.stich = Me.stich.Clone()
            ' k3p is filled through Utility.Clone into the array res already holds, because that
            ' array is never replaced.
            Utility.Clone(Of Byte5)(Me.k3p, res.k3p)
            res.bax = Me.bax.Clone()
            res.bay = Me.bay.Clone()
            res.bex = Me.bex.Clone()
            res.bey = Me.bey.Clone()

            Return res
        End Function

        ''' <summary>
        ''' Gibt die Anzahl von Bytes zurück, die für die Serialisierung benötigt werden.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            ' Counts the k3p array as a whole between stich and bax, the same place it has in
            ' Serialize and Deserialize.
            Return 0 +
                Utility.SizeOf(DirectCast(Me.bldrnr, ITransformable)) +
                Utility.SizeOf(DirectCast(Me.eax, ITransformable)) +
                Utility.SizeOf(DirectCast(Me.eay, ITransformable)) +
                Utility.SizeOf(DirectCast(Me.radius, ITransformable)) +
                Utility.SizeOf(DirectCast(Me.stich, ITransformable)) +
                Utility.SizeOf(DirectCast(Me.k3p, ITransformable())) +
                Utility.SizeOf(DirectCast(Me.bax, ITransformable)) +
                Utility.SizeOf(DirectCast(Me.bay, ITransformable)) +
                Utility.SizeOf(DirectCast(Me.bex, ITransformable)) +
                Utility.SizeOf(DirectCast(Me.bey, ITransformable))
        End Function

        ''' <summary>
        ''' Erzeugt eine Byte-Serie, die den Inhalt dieser Klasse repräsentiert.
        ''' </summary>
        Public Function Serialize() As Byte() Implements ITransformable.Serialize

            ' Starts with the size SizeOf computes, so both methods must cover the same fields.
            Dim stream As New ArchiveStream(Me.SizeOf())
            Dim transformation As Byte() = Nothing

            Try

                stream.WriteBytes(Utility.Serialize(DirectCast(Me.bldrnr, ITransformable)))
                stream.WriteBytes(Utility.Serialize(DirectCast(Me.eax, ITransformable)))
                stream.WriteBytes(Utility.Serialize(DirectCast(Me.eay, ITransformable)))
                stream.WriteBytes(Utility.Serialize(DirectCast(Me.radius, ITransformable)))
                stream.WriteBytes(Utility.Serialize(DirectCast(Me.stich, ITransformable)))
                ' Both k3p entries are written here as one block, between stich and bax.
                stream.WriteBytes(Utility.Serialize(DirectCast(Me.k3p, ITransformable())))
                stream.WriteBytes(Utility.Serialize(DirectCast(Me.bax, ITransformable)))
                stream.WriteBytes(Utility.Serialize(DirectCast(Me.bay, ITransformable)))
                stream.WriteBytes(Utility.Serialize(DirectCast(Me.bex, ITransformable)))
                stream.WriteBytes(Utility.Serialize(DirectCast(Me.bey, ITransformable)))

                ' Reached only when every write succeeded; if one throws, the stream is closed and
                ' nothing is returned.
                transformation = stream.ToArray()

            Finally
                stream.Flush()
                stream.Close()
            End Try

            Return transformation
        End Function
    End Class
End Namespace
