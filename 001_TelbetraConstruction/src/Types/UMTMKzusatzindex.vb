' Holds one record of eighteen fields, three of them arrays, and turns it into a byte array and
' back in one fixed field order. Serialize creates an ArchiveStream sized by SizeOf and writes the
' output of Utility.Serialize for each field in turn. Deserialize reads the fields back in the
' same order with Utility.Deserialize. Clone creates a new instance and copies every field into
' it. The field list is repeated in SizeOf, Serialize, Deserialize and Clone, so all four must
' change together. The array lengths are fixed by their declarations and enforced by their
' setters.
Option Explicit On
Option Infer Off
Option Strict On

Imports System.IO
Imports Telbetra.Framework.IO

Namespace Types
Public NotInheritable Class UMTMKzusatzindex
	Implements ISimpleCloneable(Of UMTMKzusatzindex)
	Implements ITransformable

#Region "Versioning"
	''' <summary>
	''' Exposed only through Version. No method here writes or reads it, so changing the layout does
	''' not change it automatically.
	''' </summary>
	Private Const s_Version As Integer = 1
#End Region

#Region "Konstruktor"
	''' <summary>
	''' VB runs the field initializers before this body, so the two two-element arrays and the
	''' two-by-two array already exist, with every element Nothing. Only these three array fields
	''' are passed to Utility.Initialize. The scalar fields were created by their own New
	''' initializers.
	''' </summary>
	Public Sub New()
		Utility.Initialize(eOffsetKetteX)
		Utility.Initialize(eOffsetKetteY)
		Utility.Initialize(eOfw)
	End Sub

	''' <summary>
	''' This runs the parameterless constructor, so the arrays are passed to
	''' Utility.Initialize before Deserialize reads into them.
	''' </summary>
	Public Sub New(ByVal transformation() As Byte)
		' After the parameterless constructor has prepared the arrays, Deserialize overwrites the
		' fields from the supplied bytes.
		Me.New()
		Deserialize(transformation)
	End Sub
#End Region

#Region "Properties"
	''' <summary>
	''' Each scalar field starts as a new object, so a freshly constructed instance already has a
	''' value in every field for SizeOf and Serialize.
	''' </summary>
	Private m_iSatzart As New Byte2
	Private m_iLgType As New Byte2
	Private m_iIdxOben As New Byte2
	Private m_eNormAx As New Byte4
	Private m_eNormAy As New Byte4
	Private m_eNormEx As New Byte4
	Private m_eNormEy As New Byte4
	Private m_eUmhULx As New Byte4
	Private m_eUmhULy As New Byte4
	Private m_eUmhORx As New Byte4
	Private m_eUmhORy As New Byte4
	''' <summary>
	''' Indices 0 and 1. Its setter accepts only arrays of Length 2.
	''' </summary>
	Private m_eOffsetKetteX As Byte4() = New Byte4(1) {}
	Private m_eOffsetKetteY As Byte4() = New Byte4(1) {}
	Private m_eMpx As New Byte4
	Private m_eMpy As New Byte4
	Private m_eRadius As New Byte4
	''' <summary>
	''' A two-by-two array, indices (0,0) to (1,1), four elements in all.
	''' </summary>
	Private m_eOfw As Byte4(,) = New Byte4(1, 1) {}
	Private m_iDrehRichtung As New Byte2

	''' <summary>
	''' The setter keeps the caller's object by reference without copying it. Assigning Nothing
	''' throws ArgumentNullException, so no field can be cleared through its property.
	''' </summary>
	Public Property iSatzart As Byte2
		Get
			Return m_iSatzart
		End Get
		Set(ByVal value As Byte2)
			If value Is Nothing Then
				Throw New ArgumentNullException("value")
			End If
			m_iSatzart = value
		End Set
	End Property

	Public Property iLgType As Byte2
		Get
			Return m_iLgType
		End Get
		Set(ByVal value As Byte2)
			If value Is Nothing Then
				Throw New ArgumentNullException("value")
			End If
			m_iLgType = value
		End Set
	End Property

	Public Property iIdxOben As Byte2
		Get
			Return m_iIdxOben
		End Get
		Set(ByVal value As Byte2)
			If value Is Nothing Then
				Throw New ArgumentNullException("value")
			End If
			m_iIdxOben = value
		End Set
	End Property

	Public Property eNormAx As Byte4
		Get
			Return m_eNormAx
		End Get
		Set(ByVal value As Byte4)
			If value Is Nothing Then
				Throw New ArgumentNullException("value")
			End If
			m_eNormAx = value
		End Set
	End Property

	Public Property eNormAy As Byte4
		Get
			Return m_eNormAy
		End Get
		Set(ByVal value As Byte4)
			If value Is Nothing Then
				Throw New ArgumentNullException("value")
			End If
			m_eNormAy = value
		End Set
	End Property

	Public Property eNormEx As Byte4
		Get
			Return m_eNormEx
		End Get
		Set(ByVal value As Byte4)
			If value Is Nothing Then
				Throw New ArgumentNullException("value")
			End If
			m_eNormEx = value
		End Set
	End Property

	Public Property eNormEy As Byte4
		Get
			Return m_eNormEy
		End Get
		Set(ByVal value As Byte4)
			If value Is Nothing Then
				Throw New ArgumentNullException("value")
			End If
			m_eNormEy = value
		End Set
	End Property

	Public Property eUmhULx As Byte4
		Get
			Return m_eUmhULx
		End Get
		Set(ByVal value As Byte4)
			If value Is Nothing Then
				Throw New ArgumentNullException("value")
			End If
			m_eUmhULx = value
		End Set
	End Property

	Public Property eUmhULy As Byte4
		Get
			Return m_eUmhULy
		End Get
		Set(ByVal value As Byte4)
			If value Is Nothing Then
				Throw New ArgumentNullException("value")
			End If
			m_eUmhULy = value
		End Set
	End Property

	Public Property eUmhORx As Byte4
		Get
			Return m_eUmhORx
		End Get
		Set(ByVal value As Byte4)
			If value Is Nothing Then
				Throw New ArgumentNullException("value")
			End If
			m_eUmhORx = value
		End Set
	End Property

	Public Property eUmhORy As Byte4
		Get
			Return m_eUmhORy
		End Get
		Set(ByVal value As Byte4)
			If value Is Nothing Then
				Throw New ArgumentNullException("value")
			End If
			m_eUmhORy = value
		End Set
	End Property

	''' <summary>
	''' The getter returns the internal array, so element changes by callers affect this record. The
	''' setter copies value's references into that same array. Example: a two-element value is
	''' copied; a three-element value throws ArgumentOutOfRangeException and leaves the array
	''' unchanged.
	''' </summary>
	Public Property eOffsetKetteX As Byte4()
		Get
			Return m_eOffsetKetteX
		End Get
		Set(ByVal value As Byte4())
			If value Is Nothing Then
				Throw New ArgumentNullException("value")
			End If
			If m_eOffsetKetteX.Length <> value.Length Then
				Throw New ArgumentOutOfRangeException("value")
			End If
			Array.Copy(value, m_eOffsetKetteX, value.Length)
		End Set
	End Property

	Public Property eOffsetKetteY As Byte4()
		Get
			Return m_eOffsetKetteY
		End Get
		Set(ByVal value As Byte4())
			If value Is Nothing Then
				Throw New ArgumentNullException("value")
			End If
			If m_eOffsetKetteY.Length <> value.Length Then
				Throw New ArgumentOutOfRangeException("value")
			End If
			Array.Copy(value, m_eOffsetKetteY, value.Length)
		End Set
	End Property

	Public Property eMpx As Byte4
		Get
			Return m_eMpx
		End Get
		Set(ByVal value As Byte4)
			If value Is Nothing Then
				Throw New ArgumentNullException("value")
			End If
			m_eMpx = value
		End Set
	End Property

	Public Property eMpy As Byte4
		Get
			Return m_eMpy
		End Get
		Set(ByVal value As Byte4)
			If value Is Nothing Then
				Throw New ArgumentNullException("value")
			End If
			m_eMpy = value
		End Set
	End Property

	Public Property eRadius As Byte4
		Get
			Return m_eRadius
		End Get
		Set(ByVal value As Byte4)
			If value Is Nothing Then
				Throw New ArgumentNullException("value")
			End If
			m_eRadius = value
		End Set
	End Property

	''' <summary>
	''' Length on a two-dimensional array is the total element count, 2 × 2 = 4 here, and only that
	''' total is compared. Array.Copy then copies the elements in row-major order into the existing
	''' array, so value(1,0) lands in m_eOfw(1,0) when both are two by two. As with the other
	''' arrays, the Byte4 references are shared with value, not cloned.
	''' </summary>
	Public Property eOfw As Byte4(,)
		Get
			Return m_eOfw
		End Get
		Set(ByVal value As Byte4(,))
			If value Is Nothing Then
				Throw New ArgumentNullException("value")
			End If
			If m_eOfw.Length <> value.Length Then
				Throw New ArgumentOutOfRangeException("value")
			End If
			Array.Copy(value, m_eOfw, value.Length)
		End Set
	End Property

	''' <summary>
	''' The setter stores the given object as is and refuses Nothing, matching the other scalar
	''' properties.
	''' </summary>
	Public Property iDrehRichtung As Byte2
		Get
			Return m_iDrehRichtung
		End Get
		Set(ByVal value As Byte2)
			If value Is Nothing Then
				Throw New ArgumentNullException("value")
			End If
			m_iDrehRichtung = value
		End Set
	End Property
#End Region

#Region "Implementierung von ITransformable"
	Public ReadOnly Property Version As Integer Implements ITransformable.Version
		Get
			Return s_Version
		End Get
	End Property

	Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
		Dim a As New ArchiveStream(transformation)

		' Every call picks up at the stream position where the previous one stopped, so these
		' eighteen reads must follow the Serialize order exactly, with the arrays in their places.
		' Finally closes the stream even if a read throws.
		Try
			' Version wird derzeit nicht beachtet
			Utility.Deserialize(a, Me.iSatzart)
			Utility.Deserialize(a, Me.iLgType)
			Utility.Deserialize(a, Me.iIdxOben)
			Utility.Deserialize(a, Me.eNormAx)
			Utility.Deserialize(a, Me.eNormAy)
			Utility.Deserialize(a, Me.eNormEx)
			Utility.Deserialize(a, Me.eNormEy)
			Utility.Deserialize(a, Me.eUmhULx)
			Utility.Deserialize(a, Me.eUmhULy)
			Utility.Deserialize(a, Me.eUmhORx)
			Utility.Deserialize(a, Me.eUmhORy)
			' Reads into the existing two-element array that the constructor prepared, so its
			' length matches what Serialize wrote for it.
			Utility.Deserialize(a, Me.eOffsetKetteX)
			Utility.Deserialize(a, Me.eOffsetKetteY)
			Utility.Deserialize(a, Me.eMpx)
			Utility.Deserialize(a, Me.eMpy)
			Utility.Deserialize(a, Me.eRadius)
			' The two-by-two array goes through its own Utility.Deserialize call, just as it does
			' in SizeOf, Serialize and Clone.
			Utility.Deserialize(a, Me.eOfw)
			Utility.Deserialize(a, Me.iDrehRichtung)

		Finally
			a.Flush()
			a.Close()
		End Try
	End Sub

	''' <summary>
	''' New gives the target its own initialized arrays. Each scalar field then receives a clone of
	''' the source's object, and the three arrays go through Utility.Clone with the target's
	''' existing arrays rather than through the array setters.
	''' </summary>
	Public Function Clone() As UMTMKzusatzindex Implements ISimpleCloneable(Of UMTMKzusatzindex).Clone
		Dim target As New UMTMKzusatzindex

		target.iSatzart = Me.iSatzart.Clone
		target.iLgType = Me.iLgType.Clone
		target.iIdxOben = Me.iIdxOben.Clone
		target.eNormAx = Me.eNormAx.Clone
		target.eNormAy = Me.eNormAy.Clone
		target.eNormEx = Me.eNormEx.Clone
		target.eNormEy = Me.eNormEy.Clone
		target.eUmhULx = Me.eUmhULx.Clone
		target.eUmhULy = Me.eUmhULy.Clone
		target.eUmhORx = Me.eUmhORx.Clone
		target.eUmhORy = Me.eUmhORy.Clone
		Utility.Clone(Me.eOffsetKetteX, target.eOffsetKetteX)
		Utility.Clone(Me.eOffsetKetteY, target.eOffsetKetteY)
		target.eMpx = Me.eMpx.Clone
		target.eMpy = Me.eMpy.Clone
		target.eRadius = Me.eRadius.Clone
		' The rectangular array is handled by its own Utility.Clone call. The target's array
		' already has the matching two-by-two shape from its field initializer.
		Utility.Clone(Me.eOfw, target.eOfw)
		target.iDrehRichtung = Me.iDrehRichtung.Clone

		Return target
	End Function

	''' <summary>
	''' Adds up Utility.SizeOf over all eighteen fields in the order Serialize writes them, arrays
	''' included. Serialize passes the total to the ArchiveStream constructor, so a field added to
	''' Serialize but not here leaves the two out of step. The leading 0 only lets every line start
	''' with a plus sign.
	''' </summary>
	Public Function SizeOf() As Integer Implements ITransformable.SizeOf
		Return _
			0 _
			+ Utility.SizeOf(Me.iSatzart) _
			+ Utility.SizeOf(Me.iLgType) _
			+ Utility.SizeOf(Me.iIdxOben) _
			+ Utility.SizeOf(Me.eNormAx) _
			+ Utility.SizeOf(Me.eNormAy) _
			+ Utility.SizeOf(Me.eNormEx) _
			+ Utility.SizeOf(Me.eNormEy) _
			+ Utility.SizeOf(Me.eUmhULx) _
			+ Utility.SizeOf(Me.eUmhULy) _
			+ Utility.SizeOf(Me.eUmhORx) _
			+ Utility.SizeOf(Me.eUmhORy) _
			+ Utility.SizeOf(Me.eOffsetKetteX) _
			+ Utility.SizeOf(Me.eOffsetKetteY) _
			+ Utility.SizeOf(Me.eMpx) _
			+ Utility.SizeOf(Me.eMpy) _
			+ Utility.SizeOf(Me.eRadius) _
			+ Utility.SizeOf(Me.eOfw) _
			+ Utility.SizeOf(Me.iDrehRichtung)
	End Function

	''' <summary>
	''' The eighteen fields are written back to back in the order Deserialize expects, and ToArray
	''' runs only after the last write. A failing write leaves through Finally, which still flushes
	''' and closes the stream, so no partial result is returned.
	''' </summary>
	Public Function Serialize() As Byte() Implements ITransformable.Serialize
		Dim a As New ArchiveStream(SizeOf)
		Dim result As Byte() = Nothing

		Try
			' Version wird derzeit nicht in den Stream geschrieben
			a.WriteBytes(Utility.Serialize(Me.iSatzart))
			a.WriteBytes(Utility.Serialize(Me.iLgType))
			a.WriteBytes(Utility.Serialize(Me.iIdxOben))
			a.WriteBytes(Utility.Serialize(Me.eNormAx))
			a.WriteBytes(Utility.Serialize(Me.eNormAy))
			a.WriteBytes(Utility.Serialize(Me.eNormEx))
			a.WriteBytes(Utility.Serialize(Me.eNormEy))
			a.WriteBytes(Utility.Serialize(Me.eUmhULx))
			a.WriteBytes(Utility.Serialize(Me.eUmhULy))
			a.WriteBytes(Utility.Serialize(Me.eUmhORx))
			a.WriteBytes(Utility.Serialize(Me.eUmhORy))
			a.WriteBytes(Utility.Serialize(Me.eOffsetKetteX))
			a.WriteBytes(Utility.Serialize(Me.eOffsetKetteY))
			a.WriteBytes(Utility.Serialize(Me.eMpx))
			a.WriteBytes(Utility.Serialize(Me.eMpy))
			a.WriteBytes(Utility.Serialize(Me.eRadius))
			a.WriteBytes(Utility.Serialize(Me.eOfw))
			' The last field written. Anything added after it must also be read after
			' iDrehRichtung in Deserialize and counted in SizeOf.
			a.WriteBytes(Utility.Serialize(Me.iDrehRichtung))
			result = a.ToArray()

		Finally
			a.Flush()
			a.Close()
		End Try

		Return result
	End Function
#End Region

End Class
End Namespace
