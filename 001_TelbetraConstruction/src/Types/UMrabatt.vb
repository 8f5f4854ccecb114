' Holds a record of five single fields followed by a 265-element Byte1 array, sFrei, and turns it
' into a byte array and back through ArchiveStream and Utility. Deserialize, SizeOf and Serialize
' list the fields in the same order with sFrei last, and that order is the byte layout. The sFrei
' array object is never replaced: its setter and Clone copy elements into the array this instance
' owns.
Option Strict On

Imports Telbetra.Construction.Types
Imports Telbetra.Framework.IO

Namespace Types
	''' <summary>
	''' Beschreibt die Struktur UMrabatt.
	''' </summary>
	Public NotInheritable Class UMrabatt
		Implements ISimpleCloneable(Of UMrabatt)
		Implements ITransformable

#Region "Konstruktoren"

		''' <summary>
		''' Initialisiert eine neue Instanz der <see cref="UMrabatt"/>-Klasse.
		''' </summary>
		Public Sub New()
			' Both constructors prepare sFrei with Utility.Initialize. The byte-array
			' constructor then leaves its contents to Deserialize.
			Utility.Initialize(sFrei)
		End Sub

		''' <summary>
		''' Initialisiert eine neue Instanz der <see cref="UMrabatt"/>-Klasse.
		''' </summary>
		''' <remarks>
		''' Die übergebene Transformation wird in dieser Instanz "ausgerollt".
		''' </remarks>
		Public Sub New(transformation As Byte())
			Utility.Initialize(sFrei)
			Deserialize(transformation)
		End Sub

#End Region

#Region "Felder"

		''' <summary>
		''' sKenn is the first field in the layout, so its bytes open the encoded data.
		''' </summary>
		Private m_sKenn As New Byte1
		''' <summary>
		''' Feld 1
		''' </summary>
		Public Property sKenn As Byte1
			Get
				Return m_sKenn
			End Get
			Set(value As Byte1)
				m_sKenn = value
			End Set
		End Property

		Private m_iLaufNr As New Byte2
		''' <summary>
		''' Feld 2
		''' </summary>
		Public Property iLaufNr As Byte2
			Get
				Return m_iLaufNr
			End Get
			Set(value As Byte2)
				If value Is Nothing Then Throw New ArgumentNullException(NameOf(value))
				m_iLaufNr = value
			End Set
		End Property

		Private m_sKurzBez As New Byte6
		''' <summary>
		''' Feld 3
		''' </summary>
		Public Property sKurzBez As Byte6
			Get
				Return m_sKurzBez
			End Get
			Set(value As Byte6)
				If value Is Nothing Then Throw New ArgumentNullException(NameOf(value))
				m_sKurzBez = value
			End Set
		End Property

		Private m_sBez As New Byte30
		''' <summary>
		''' Feld 4
		''' </summary>
		Public Property sBez As Byte30
			Get
				Return m_sBez
			End Get
			Set(value As Byte30)
				If value Is Nothing Then Throw New ArgumentNullException(NameOf(value))
				m_sBez = value
			End Set
		End Property

		Private m_eRab As New Byte4
		''' <summary>
		''' Feld 5
		''' </summary>
		Public Property eRab As Byte4
			Get
				Return m_eRab
			End Get
			Set(value As Byte4)
				If value Is Nothing Then Throw New ArgumentNullException(NameOf(value))
				m_eRab = value
			End Set
		End Property

		''' <summary>
		''' 0 To 264 gives 265 elements. The length stays fixed, because the setter accepts only
		''' arrays of equal length and copies into this one.
		''' </summary>
		Private m_sFrei(0 To 264) As Byte1
		''' <summary>
		''' Feld 6
		''' </summary>
		Public Property sFrei As Byte1()
			Get
				Return m_sFrei
			End Get
			Set(value As Byte1())
				If value Is Nothing Then Throw New ArgumentNullException(NameOf(value))
				' The check runs before any copying, so a wrong length changes nothing. For
				' example, a 264-element array throws ArgumentOutOfRangeException, while a
				' 265-element one is copied.
				If m_sFrei.Length <> value.Length Then Throw New ArgumentOutOfRangeException(NameOf(value))

				' The caller's array is not kept; its elements go into the existing array, so the
				' getter keeps returning the same array object.
				Array.Copy(value, m_sFrei, value.Length)
			End Set
		End Property

#End Region

#Region "Implementierung von ITransformable"

		Private Const s_Version As Integer = 1

		Public ReadOnly Property Version As Integer Implements ITransformable.Version
			Get
				Return s_Version
			End Get
		End Property

		''' <summary>
		''' Reads follow the shared layout order, and sFrei is read last into the array the
		''' constructor prepared.
		''' </summary>
		Public Sub Deserialize(transformation() As Byte) Implements ITransformable.Deserialize
			Dim ar As New ArchiveStream(transformation)

			Try
				Utility.Deserialize(ar, sKenn)
				Utility.Deserialize(ar, iLaufNr)
				Utility.Deserialize(ar, sKurzBez)
				Utility.Deserialize(ar, sBez)
				Utility.Deserialize(ar, eRab)
				Utility.Deserialize(ar, sFrei)
			Finally
				ar.Flush()
				' Finally closes the stream even when a read throws, and the exception still
				' propagates.
				ar.Close()
			End Try
		End Sub

		Public Function SizeOf() As Integer Implements ITransformable.SizeOf
			' The result is the sum of the per-field sizes in layout order. sFrei adds whatever
			' Utility.SizeOf reports for the whole array.
			Return 0 +
				Utility.SizeOf(sKenn) +
				Utility.SizeOf(iLaufNr) +
				Utility.SizeOf(sKurzBez) +
				Utility.SizeOf(sBez) +
				Utility.SizeOf(eRab) +
				Utility.SizeOf(sFrei)
		End Function

		Public Function Serialize() As Byte() Implements ITransformable.Serialize
			' The stream is sized from SizeOf() before any bytes are written.
			Dim ar As New ArchiveStream(SizeOf())
			Dim b As Byte() = Nothing

			Try
				ar.WriteBytes(Utility.Serialize(sKenn))
				ar.WriteBytes(Utility.Serialize(iLaufNr))
				ar.WriteBytes(Utility.Serialize(sKurzBez))
				ar.WriteBytes(Utility.Serialize(sBez))
				ar.WriteBytes(Utility.Serialize(eRab))
				ar.WriteBytes(Utility.Serialize(sFrei))

				' The bytes are taken before Finally flushes and closes the stream. If a write
				' throws, Return is never reached.
				b = ar.ToArray()
			Finally
				ar.Flush()
				ar.Close()
			End Try

			Return b
		End Function

#End Region

#Region "Implementierung von ISimpleCloneable(Of UMrabatt)"

		Public Function Clone() As UMrabatt Implements ISimpleCloneable(Of UMrabatt).Clone
			' The parameterless constructor gives c its own sFrei array, so the copy never shares
			' that array object with this instance.
			Dim c As New UMrabatt()

			' The single fields are assigned through their Clone instead of the same references.
			c.sKenn = sKenn.Clone
			c.iLaufNr = iLaufNr.Clone
			c.sKurzBez = sKurzBez.Clone
			c.sBez = sBez.Clone
			c.eRab = eRab.Clone
			' Each element is cloned into the array the new instance initialized.
			Utility.Clone(sFrei, c.sFrei)

			Return c
		End Function

#End Region

	End Class
End Namespace
