' Holds one record of nine fields and converts it to and from a byte array, always in the same
' field order. Serialize creates an ArchiveStream with the size from SizeOf and appends the bytes
' from Utility.Serialize for each field. Deserialize reads them back in that order through
' Utility.Deserialize. Clone returns a new instance whose fields are clones of this one's. SizeOf,
' Serialize, Deserialize and Clone each repeat the field list, so they have to change together. eX
' and eVs are fixed at three elements.
Option Explicit On
Option Infer Off
Option Strict On

Imports System.IO
Imports Telbetra.Framework.IO

Namespace Types
Public NotInheritable Class UMTMKzusatzhobel
	Implements ISimpleCloneable(Of UMTMKzusatzhobel)
	Implements ITransformable

#Region "Versioning"
	''' <summary>
	''' Read only through Version. Neither Serialize nor Deserialize uses this constant.
	''' </summary>
	Private Const s_Version As Integer = 1
#End Region

#Region "Konstruktor"
	''' <summary>
	''' By the time this body runs, VB has already run the field initializers, so eX and eVs each
	''' hold three Nothing elements that Utility.Initialize receives.
	''' </summary>
	Public Sub New()
		Utility.Initialize(eX)
		Utility.Initialize(eVs)
	End Sub

	''' <summary>
	''' This runs the parameterless constructor, so the arrays are passed to
	''' Utility.Initialize before reading.
	''' </summary>
	Public Sub New(ByVal transformation() As Byte)
		Me.New()
		Deserialize(transformation)
	End Sub
#End Region

#Region "Properties"
	Private m_iSatzart As New Byte2
	Private m_iLgType As New Byte2
	''' <summary>
	''' Three slots, indices 0 to 2. The setter only copies into this array and checks the length,
	''' so the array is never replaced or resized.
	''' </summary>
	Private m_eX As Byte4() = New Byte4(2) {}
	Private m_eVs As Byte4() = New Byte4(2) {}
	Private m_eRadius As New Byte4
	Private m_eMpx As New Byte4
	Private m_eMpy As New Byte4
	Private m_iDrehRichtung As New Byte2
	Private m_iArtSeite As New Byte2

	''' <summary>
	''' The setter keeps a reference to the caller's object rather than a copy, and throws
	''' ArgumentNullException for Nothing, so the field can never be cleared through the property.
	''' </summary>
	Public Property iSatzart() As Byte2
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

	Public Property iLgType() As Byte2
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

	''' <summary>
	''' The getter hands out the internal array itself. The setter copies value's elements into it
	''' instead of replacing it, and since Array.Copy copies references, the Byte4 objects become
	''' shared with value. Example: a three-element array is accepted; a four-element array throws
	''' ArgumentOutOfRangeException.
	''' </summary>
	Public Property eX() As Byte4()
		Get
			Return m_eX
		End Get
		Set(ByVal value As Byte4())
			If value Is Nothing Then
				Throw New ArgumentNullException("value")
			End If
			If m_eX.Length <> value.Length Then
				Throw New ArgumentOutOfRangeException("value")
			End If
			Array.Copy(value, m_eX, value.Length)
		End Set
	End Property

	Public Property eVs() As Byte4()
		Get
			Return m_eVs
		End Get
		Set(ByVal value As Byte4())
			If value Is Nothing Then
				Throw New ArgumentNullException("value")
			End If
			If m_eVs.Length <> value.Length Then
				Throw New ArgumentOutOfRangeException("value")
			End If
			Array.Copy(value, m_eVs, value.Length)
		End Set
	End Property

	Public Property eRadius() As Byte4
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
	''' The setter stores the reference unchanged and rejects Nothing, the same as every other
	''' scalar property here.
	''' </summary>
	Public Property eMpx() As Byte4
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

	Public Property eMpy() As Byte4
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

	Public Property iDrehRichtung() As Byte2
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

	Public Property iArtSeite() As Byte2
		Get
			Return m_iArtSeite
		End Get
		Set(ByVal value As Byte2)
			If value Is Nothing Then
				Throw New ArgumentNullException("value")
			End If
			m_iArtSeite = value
		End Set
	End Property

#End Region

#Region "Implementierung von ITransformable"
	Public ReadOnly Property Version() As Integer Implements ITransformable.Version
		Get
			Return s_Version
		End Get
	End Property

	Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
		Dim a As New ArchiveStream(transformation)

		' The read order must match Serialize exactly, because each call starts at the position
		' where the previous one ended. Finally closes the stream even if a read throws.
		Try
			' Version wird derzeit nicht beachtet
			Utility.Deserialize(a, Me.iSatzart)
			Utility.Deserialize(a, Me.iLgType)
			Utility.Deserialize(a, Me.eX)
			Utility.Deserialize(a, Me.eVs)
			Utility.Deserialize(a, Me.eRadius)
			Utility.Deserialize(a, Me.eMpx)
			Utility.Deserialize(a, Me.eMpy)
			Utility.Deserialize(a, Me.iDrehRichtung)
			Utility.Deserialize(a, Me.iArtSeite)

		Finally
			a.Flush()
			a.Close()
		End Try
	End Sub

	''' <summary>
	''' The target comes from the parameterless constructor, so its arrays are already initialized.
	''' Utility.Clone fills those arrays, and the scalar fields receive clones of the source's
	''' objects.
	''' </summary>
	Public Function Clone() As UMTMKzusatzhobel Implements ISimpleCloneable(Of UMTMKzusatzhobel).Clone
		Dim target As New UMTMKzusatzhobel

		target.iSatzart = Me.iSatzart.Clone
		target.iLgType = Me.iLgType.Clone
		Utility.Clone(Me.eX, target.eX)
		Utility.Clone(Me.eVs, target.eVs)
		target.eRadius = Me.eRadius.Clone
		target.eMpx = Me.eMpx.Clone
		target.eMpy = Me.eMpy.Clone
		target.iDrehRichtung = Me.iDrehRichtung.Clone
		target.iArtSeite = Me.iArtSeite.Clone

		Return target
	End Function

	''' <summary>
	''' Totals Utility.SizeOf over the nine fields in the order Serialize writes them, and Serialize
	''' passes the total to the ArchiveStream constructor. The leading 0 is only there so every
	''' field line can begin with a plus sign.
	''' </summary>
	Public Function SizeOf() As Integer Implements ITransformable.SizeOf
		Return _
			0 _
			+ Utility.SizeOf(Me.iSatzart) _
			+ Utility.SizeOf(Me.iLgType) _
			+ Utility.SizeOf(Me.eX) _
			+ Utility.SizeOf(Me.eVs) _
			+ Utility.SizeOf(Me.eRadius) _
			+ Utility.SizeOf(Me.eMpx) _
			+ Utility.SizeOf(Me.eMpy) _
			+ Utility.SizeOf(Me.iDrehRichtung) _
			+ Utility.SizeOf(Me.iArtSeite)
	End Function

	''' <summary>
	''' All nine fields are written in sequence before ToArray produces the result. If a write
	''' fails, Finally closes the stream and the exception propagates, so the method never returns a
	''' partial array.
	''' </summary>
	Public Function Serialize() As Byte() Implements ITransformable.Serialize
		Dim a As New ArchiveStream(SizeOf)
		Dim result As Byte() = Nothing

		Try
			' Version wird derzeit nicht in den Stream geschrieben
			a.WriteBytes(Utility.Serialize(Me.iSatzart))
			a.WriteBytes(Utility.Serialize(Me.iLgType))
			a.WriteBytes(Utility.Serialize(Me.eX))
			a.WriteBytes(Utility.Serialize(Me.eVs))
			a.WriteBytes(Utility.Serialize(Me.eRadius))
			a.WriteBytes(Utility.Serialize(Me.eMpx))
			a.WriteBytes(Utility.Serialize(Me.eMpy))
			a.WriteBytes(Utility.Serialize(Me.iDrehRichtung))
			a.WriteBytes(Utility.Serialize(Me.iArtSeite))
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
