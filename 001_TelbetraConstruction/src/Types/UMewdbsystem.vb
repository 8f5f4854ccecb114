' Defines UMewdbsystem and the smaller UMewdbsystemX, records that mix ByteN values with two-slot
' arrays. Each is converted to and from a flat byte array through ArchiveStream and the Utility
' helpers. Serialize writes fields in declaration order into a stream created with the SizeOf
' total, and Deserialize reads them back in the same order. The array fields are never replaced:
' the setters check the length and copy elements into the existing arrays, and Clone fills the new
' instance's arrays through Utility.Clone instead of assigning them.
Imports Telbetra.Framework.Serialization
Imports Telbetra.Framework.IO
Imports System
Imports System.Linq
Imports Telbetra.Framework

Namespace Types

	Public NotInheritable Class UMewdbsystem
		Implements ISimpleCloneable(Of UMewdbsystem)
		Implements ITransformable

		Private m_sEntwaesserung As Byte2S = New Byte2S()
		Private m_sDuebel As Byte2S = New Byte2S()
		''' <summary>
		''' New Byte20(1) {} gives a two-element array (upper bound 1); its elements start as
		''' Nothing until something assigns them.
		''' </summary>
		Private m_sText As Byte20() = New Byte20(1) {}
		Private m_sTextErw As Byte80() = New Byte80(1) {}

		''' <summary>
		''' Calls Utility.Initialize on both arrays; the constructor taking bytes skips this and
		''' goes straight to Deserialize.
		''' </summary>
		Public Sub New()

			Utility.Initialize(sText)
			Utility.Initialize(sTextErw)

		End Sub

		Public Sub New(transformation As Byte())

			Deserialize(transformation)

		End Sub

		Public Property sEntwaesserung As Byte2S
			Get
				Return m_sEntwaesserung
			End Get
			Set(value As Byte2S)
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				m_sEntwaesserung = value
			End Set
		End Property

		Public Property sDuebel As Byte2S
			Get
				Return m_sDuebel
			End Get
			Set(value As Byte2S)
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				m_sDuebel = value
			End Set
		End Property

		Public Property sText As Byte20()
			Get
				Return m_sText
			End Get
			Set(value As Byte20())
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				' The length must stay 2. A three-element array, for example, throws
				' ArgumentOutOfRangeException before anything is copied.
				If m_sText.Length <> value.Length Then
					Throw New ArgumentOutOfRangeException("value")
				End If
				' Array.Copy copies the element references, so afterwards this object and the
				' caller's array point to the same Byte20 instances.
				Array.Copy(value, m_sText, value.Length)
			End Set
		End Property

		Public Property sTextErw As Byte80()
			Get
				Return m_sTextErw
			End Get
			Set(value As Byte80())
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				If m_sTextErw.Length <> value.Length Then
					Throw New ArgumentOutOfRangeException("value")
				End If
				Array.Copy(value, m_sTextErw, value.Length)
			End Set
		End Property

		Private Const s_Version As Integer = 1

		Public ReadOnly Property Version As Integer Implements ITransformable.Version
			Get
				Return s_Version
			End Get
		End Property

		Public Sub Deserialize(transformation As Byte()) Implements ITransformable.Deserialize
			Dim stream As New ArchiveStream(transformation)
			Try
				Utility.Deserialize(stream, sEntwaesserung)
				Utility.Deserialize(stream, sDuebel)
				' sText is passed through the property, so any array written back goes through the
				' length-checked setter and lands in m_sText by copy.
				Utility.Deserialize(stream, sText)
				Utility.Deserialize(stream, sTextErw)
			Finally
				stream.Flush()
				stream.Close()
			End Try
		End Sub

		''' <summary>
		''' Starts from the parameterless constructor so the new arrays exist before Utility.Clone
		''' writes into them.
		''' </summary>
		Public Function Clone() As UMewdbsystem Implements ISimpleCloneable(Of UMewdbsystem).Clone

			Dim x = New UMewdbsystem()

			x.sEntwaesserung = Me.sEntwaesserung.Clone()

			x.sDuebel = Me.sDuebel.Clone()

			Utility.Clone(Me.sText, x.sText)

			Utility.Clone(Me.sTextErw, x.sTextErw)

			Return x

		End Function

		Public Function SizeOf() As Integer Implements ITransformable.SizeOf

			Return 0 _
			+ Utility.SizeOf(Me.sEntwaesserung) _
			+ Utility.SizeOf(Me.sDuebel) _
			+ Utility.SizeOf(Me.sText) _
			+ Utility.SizeOf(Me.sTextErw)

		End Function

		Public Function Serialize() As Byte() Implements ITransformable.Serialize

			Dim stream As New ArchiveStream(SizeOf())
			Dim blob As Byte() = Nothing
			Try
				stream.WriteBytes(Utility.Serialize(Me.sEntwaesserung))
				stream.WriteBytes(Utility.Serialize(Me.sDuebel))
				stream.WriteBytes(Utility.Serialize(Me.sText))
				stream.WriteBytes(Utility.Serialize(Me.sTextErw))

				blob = stream.ToArray()
			Finally
				stream.Flush()
				stream.Close()
			End Try

			Return blob

		End Function

	End Class


	''' <summary>
	''' A three-field variant: sEntwaesserung and sDuebel are Byte2 instead of Byte2S, sText holds
	''' Byte20X elements, and there is no sTextErw. Its layout therefore differs from UMewdbsystem.
	''' </summary>
	Public NotInheritable Class UMewdbsystemX
		Implements ISimpleCloneable(Of UMewdbsystemX)
		Implements ITransformable

		Private m_sEntwaesserung As Byte2 = New Byte2()
		Private m_sDuebel As Byte2 = New Byte2()
		''' <summary>
		''' Two Byte20X slots (upper bound 1), with the same copy-in setter rule as
		''' UMewdbsystem.sText.
		''' </summary>
		Private m_sText As Byte20X() = New Byte20X(1) {}

		Public Sub New()

			Utility.Initialize(sText)

		End Sub

		Public Sub New(transformation As Byte())

			Deserialize(transformation)

		End Sub

		Public Property sEntwaesserung As Byte2
			Get
				Return m_sEntwaesserung
			End Get
			Set(value As Byte2)
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				m_sEntwaesserung = value
			End Set
		End Property

		Public Property sDuebel As Byte2
			Get
				Return m_sDuebel
			End Get
			Set(value As Byte2)
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				m_sDuebel = value
			End Set
		End Property

		Public Property sText As Byte20X()
			Get
				Return m_sText
			End Get
			Set(value As Byte20X())
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				If m_sText.Length <> value.Length Then
					Throw New ArgumentOutOfRangeException("value")
				End If
				Array.Copy(value, m_sText, value.Length)
			End Set
		End Property

		Private Const s_Version As Integer = 1

		Public ReadOnly Property Version As Integer Implements ITransformable.Version
			Get
				Return s_Version
			End Get
		End Property

		Public Sub Deserialize(transformation As Byte()) Implements ITransformable.Deserialize
			Dim stream As New ArchiveStream(transformation)
			Try
				Utility.Deserialize(stream, sEntwaesserung)
				Utility.Deserialize(stream, sDuebel)
				Utility.Deserialize(stream, sText)
			Finally
				stream.Flush()
				stream.Close()
			End Try
		End Sub

		Public Function Clone() As UMewdbsystemX Implements ISimpleCloneable(Of UMewdbsystemX).Clone

			Dim x = New UMewdbsystemX()

			x.sEntwaesserung = Me.sEntwaesserung.Clone()

			x.sDuebel = Me.sDuebel.Clone()

			' Copies into the array the new instance already owns rather than replacing it.
			Utility.Clone(Me.sText, x.sText)

			Return x

		End Function

		Public Function SizeOf() As Integer Implements ITransformable.SizeOf

			Return 0 _
			+ Utility.SizeOf(Me.sEntwaesserung) _
			+ Utility.SizeOf(Me.sDuebel) _
			+ Utility.SizeOf(Me.sText)

		End Function

		Public Function Serialize() As Byte() Implements ITransformable.Serialize

			' The stream is created with the SizeOf total of the three fields written below.
			Dim stream As New ArchiveStream(SizeOf())
			Dim blob As Byte() = Nothing
			Try
				stream.WriteBytes(Utility.Serialize(Me.sEntwaesserung))
				stream.WriteBytes(Utility.Serialize(Me.sDuebel))
				stream.WriteBytes(Utility.Serialize(Me.sText))

				blob = stream.ToArray()
			Finally
				stream.Flush()
				stream.Close()
			End Try

			Return blob

		End Function

	End Class


End Namespace
