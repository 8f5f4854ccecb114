' Holds one record of eight values and converts it to and from a byte array through ArchiveStream
' and the Utility helpers. Serialize writes the values in a fixed order into a stream presized by
' SizeOf. Deserialize, which the byte-array constructor also runs, reads them back in that same
' order, so the layout is positional and all three methods must list the fields identically. Clone
' makes an independent copy, including a cloned tMinmax. The tMinmax value stays non-null from
' construction on, and Clone, SizeOf and Serialize depend on that.
Imports Telbetra.Framework.IO

Namespace Types

	Public NotInheritable Class UNfelddaten

		Implements ITransformable
		Implements ISimpleCloneable(Of UNfelddaten)

		''' <summary>The version of this class. This is used for serialization purposes.</summary>
		Private Const s_Version As Integer = 1

		Private m_lLsmNr As Integer
		''' <summary>
		''' Never Nothing: both constructors create it and the setter rejects Nothing.
		''' </summary>
		Private m_tMinmax As echtkoord
		Private m_iElement As Short
		Private m_iFeldNeu As Short
		Private m_iPosart As Short
		Private m_iStckart As Short
		Private m_eGriffsitz As Single
		Private m_sGriffLage As Char

		#Region "Construction"

		Public Sub New()
			m_tMinmax = New echtkoord()
		End Sub

		Public Sub New(ByVal transformation() As Byte)
			' Created before Deserialize so the tMinmax getter passes Utility.Deserialize an
			' existing instance rather than Nothing.
			m_tMinmax = New echtkoord()
			Deserialize(transformation)
		End Sub

		#End Region

		#Region "Properties"

		Public Property lLsmNr() As Integer
			Get
				Return m_lLsmNr
			End Get
			Set
				m_lLsmNr = Value
			End Set
		End Property

		Public Property tMinmax() As echtkoord
			Get
				Return m_tMinmax
			End Get
			Set
				' Keeps the non-null rule; if Utility.Deserialize takes its argument ByRef and
				' hands back Nothing, VB's write-back through this setter throws here.
				If Value Is Nothing Then Throw New ArgumentNullException("value")
				m_tMinmax = Value
			End Set
		End Property

		Public Property iElement() As Short
			Get
				Return m_iElement
			End Get
			Set
				m_iElement = Value
			End Set
		End Property

		Public Property iFeldNeu() As Short
			Get
				Return m_iFeldNeu
			End Get
			Set
				m_iFeldNeu = Value
			End Set
		End Property

		Public Property iPosart() As Short
			Get
				Return m_iPosart
			End Get
			Set
				m_iPosart = Value
			End Set
		End Property

		Public Property iStckart() As Short
			Get
				Return m_iStckart
			End Get
			Set
				m_iStckart = Value
			End Set
		End Property

		Public Property eGriffsitz() As Single
			Get
				Return m_eGriffsitz
			End Get
			Set
				m_eGriffsitz = Value
			End Set
		End Property

		Public Property sGriffLage() As Char
			Get
				Return m_sGriffLage
			End Get
			Set
				m_sGriffLage = Value
			End Set
		End Property

		#End Region

		#Region "ITransformable Implementation"

		''' <summary>
		''' Reconstruct the realworld object from the given binary stream.
		''' </summary>
		''' <param name="transformation">The binary data, representing a serialized version of this instance.</param>
		Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
			Dim archive As New ArchiveStream(transformation)
			Try
				' The read order must match the write order in Serialize. No version value is read
				' from the stream, so a changed layout is not detected. Properties passed to a
				' ByRef parameter are written back through their setters.
				Utility.Deserialize(archive, lLsmNr)
				Utility.Deserialize(archive, tMinmax)
				Utility.Deserialize(archive, iElement)
				Utility.Deserialize(archive, iFeldNeu)
				Utility.Deserialize(archive, iPosart)
				Utility.Deserialize(archive, iStckart)
				Utility.Deserialize(archive, eGriffsitz)
				Utility.Deserialize(archive, sGriffLage)
			Finally
				' Runs even when a read throws, so fields read before the failure keep their new
				' values while the rest stay as they were.
				archive.Flush()
				archive.Close()
			End Try
		End Sub

		Public ReadOnly Property Version() As Integer Implements ITransformable.Version
			Get
				Return s_Version
			End Get
		End Property

		#End Region

		#Region "ISimpleCloneable Implementation"

		Public Function Clone() As UNfelddaten Implements ISimpleCloneable(Of UNfelddaten).Clone
			' tMinmax is cloned so the copy and the original do not share that object; the other
			' seven values are value types and copy directly.
			Return New UNfelddaten() With {
				.lLsmNr = lLsmNr,
				.tMinmax = tMinmax.Clone(),
				.iElement = iElement,
				.iFeldNeu = iFeldNeu,
				.iPosart = iPosart,
				.iStckart = iStckart,
				.eGriffsitz = eGriffsitz,
				.sGriffLage = sGriffLage
			}
		End Function

		Public Function SizeOf() As Integer Implements ITransformable.SizeOf
			' Total byte length of the eight values, which Serialize uses as the archive's initial
			' size; the leading 0 only lets each term sit on its own line.
			Return 0 +
				Utility.SizeOf(lLsmNr) +
				Utility.SizeOf(tMinmax) +
				Utility.SizeOf(iElement) +
				Utility.SizeOf(iFeldNeu) +
				Utility.SizeOf(iPosart) +
				Utility.SizeOf(iStckart) +
				Utility.SizeOf(eGriffsitz) +
				Utility.SizeOf(sGriffLage)
		End Function

		''' <summary>
		''' Transforms this real world object into a byte array.
		''' </summary>
		''' <returns>The byte array, containing the transformed object, ready to be persistet on disc.</returns>
		Public Function Serialize() As Byte() Implements ITransformable.Serialize
			Dim archive As New ArchiveStream(SizeOf())
			Dim transformation As Byte() = Nothing
			Try
				archive.WriteBytes(Utility.Serialize(lLsmNr))
				archive.WriteBytes(Utility.Serialize(tMinmax))
				archive.WriteBytes(Utility.Serialize(iElement))
				archive.WriteBytes(Utility.Serialize(iFeldNeu))
				archive.WriteBytes(Utility.Serialize(iPosart))
				archive.WriteBytes(Utility.Serialize(iStckart))
				archive.WriteBytes(Utility.Serialize(eGriffsitz))
				archive.WriteBytes(Utility.Serialize(sGriffLage))
				' Taken before the Finally closes the stream; if any write throws, the exception
				' leaves the method and no array is returned.
				transformation = archive.ToArray()
			Finally
				archive.Flush()
				archive.Close()
			End Try
			Return transformation
		End Function

		#End Region

	End Class

End Namespace
