' Holds a point as two single-precision coordinates, ePx and ePy, with cloning and byte conversion
' through ArchiveStream. Serialize writes ePx before ePy and Deserialize reads them in the same
' order. Swapping the order on only one side exchanges the coordinates without raising any error.
Imports Telbetra.Construction.Types

Namespace Types

	Public NotInheritable Class punkt
		Implements ISimpleCloneable(Of punkt), ITransformable

#Region "Constants"

		''' <summary>
		''' Exposed by Version only; the bytes themselves carry no version.
		''' </summary>
		Private Const s_Version As Integer = 1

#End Region

#Region "Constructors"

		Sub New()
			MyBase.New()
		End Sub

		Sub New(ByVal transformation As Byte())
			Deserialize(transformation)
		End Sub

#End Region

#Region "Fields"

		Private m_ePx As Single
		Private m_ePy As Single

#End Region

#Region "Properties"

		Public Property ePx() As Single
			Get
				Return m_ePx
			End Get
			Set(ByVal Value As Single)
				m_ePx = Value
			End Set
		End Property

		Public Property ePy() As Single
			Get
				Return m_ePy
			End Get
			Set(ByVal Value As Single)
				m_ePy = Value
			End Set
		End Property

#End Region

#Region "ctors() and finalizers"
#End Region

#Region "Private variables and methods"
#End Region

#Region "Methods"
#End Region

#Region "Base class method overrides"
#End Region

#Region "ITransformable"

		Public ReadOnly Property Version() As Integer Implements ITransformable.Version
			Get
				Return s_Version
			End Get
		End Property

		''' <summary>
		''' Flush and Close run in Finally, so the stream is released even if a read throws, and the
		''' exception still reaches the caller.
		''' </summary>
		Public Sub Deserialize(ByVal transformation As Byte()) Implements ITransformable.Deserialize
			Dim stream As New Telbetra.Framework.IO.ArchiveStream(transformation)
			Try
				Utility.Deserialize(stream, Me.ePx)
				Utility.Deserialize(stream, Me.ePy)
			Finally
				stream.Flush()
				stream.Close()
			End Try
		End Sub

#End Region

#Region "ISimpleCloneable Members"

		''' <summary>
		''' Both fields are values, so plain assignment gives a fully independent copy.
		''' </summary>
		Public Function Clone() As punkt Implements ISimpleCloneable(Of punkt).Clone
			Dim other As New punkt()
			With other
				.ePx = Me.ePx
				.ePy = Me.ePy
			End With
			Return other
		End Function

		Public Function SizeOf() As Integer Implements ITransformable.SizeOf
			Return 0 _
				 + Utility.SizeOf(Me.ePx) _
				 + Utility.SizeOf(Me.ePy)
		End Function

		Public Function Serialize() As Byte() Implements ITransformable.Serialize
			Dim result As Byte() = Nothing
			' The stream is sized from SizeOf, which counts the same two values written here.
			Dim stream As New Telbetra.Framework.IO.ArchiveStream(Me.SizeOf())
			Try
				stream.WriteBytes(Utility.Serialize(Me.ePx))
				stream.WriteBytes(Utility.Serialize(Me.ePy))
				result = stream.ToArray()
			Finally
				stream.Flush()
				stream.Close()
			End Try
			Return result
		End Function

#End Region

	End Class

End Namespace
