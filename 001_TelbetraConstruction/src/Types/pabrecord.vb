' Holds one record of Short values, an Integer, a Single, two Char values and twelve FixedString
' text fields with widths from 6 to 60, and converts it to and from bytes through ITransformable.
' SizeOf, Serialize and Deserialize each walk the same 25 fields in one order, and that order
' defines the byte layout. Every FixedString setter rebuilds the value at the width fixed in the
' field declaration. Clone copies all fields through those same setters.
Imports system.runtime.interopservices
Imports Telbetra.Construction.Text
Imports Telbetra.Framework
Imports Telbetra.Framework.IO

Namespace Types

	Public NotInheritable Class pabrecord
		Implements ISimpleCloneable(Of pabrecord), ITransformable

#Region "Private Values"

		Dim m_iSatzken As Short
		''' <summary>
		''' Every FixedString field is created here at its width. A new record therefore never holds
		''' Nothing in these fields, and the setters' null checks only guard later assignments.
		''' </summary>
		Dim m_sAtnr As FixedString = New FixedString(8)
		Dim m_iAtnrInd As Short
		Dim m_sPosken As Char
		Dim m_sPos As FixedString = New FixedString(8)
		Dim m_iPosInd As Short
		''' <summary>
		''' lLfnr is the only Integer field and eStck the only Single; the other numeric fields are
		''' Short.
		''' </summary>
		Dim m_lLfnr As Integer
		Dim m_eStck As Single

		Dim m_iLauf As Short
		Dim m_iPosart As Short
		Dim m_iElement As Short
		Dim m_iFeld As Short
		Dim m_iFeldNeu As Short

		''' <summary>
		''' This block is read and written after iFeldNeu and before sKeyText, the same order used
		''' in the three stream methods.
		''' </summary>
		Dim m_sFMKey As FixedString = New FixedString(6)
		Dim m_sKey As FixedString = New FixedString(12)
		Dim m_sName As FixedString = New FixedString(60)
		Dim m_sCatKey As FixedString = New FixedString(20)
		Dim m_sCatName As FixedString = New FixedString(60)
		Dim m_sValKey As FixedString = New FixedString(12)
		Dim m_sValText As FixedString = New FixedString(60)
		''' <summary>
		''' These two are Short rather than Boolean, and their setters store any Short value as
		''' given.
		''' </summary>
		Dim m_iChanged As Short
		Dim m_iShowInAV As Short

		Dim m_sKeyText As FixedString = New FixedString(20)
		Dim m_sValKeyText As FixedString = New FixedString(20)
		Dim m_sFrei As FixedString = New FixedString(60)

		''' <summary>
		''' Reported through Version. Deserialize does not check it when reading bytes back, so
		''' consistency depends only on the field order in the three stream methods.
		''' </summary>
		Private Const s_Version As Integer = 1

#End Region

#Region "Public Properties"

		Public Property iSatzken As Short
			Get
				Return m_iSatzken
			End Get
			Set(value As Short)
				m_iSatzken = value
			End Set
		End Property
		Public Property sAtnr As FixedString
			Get
				Return m_sAtnr
			End Get
			Set(value As FixedString)
				If value Is Nothing Then
					Throw New System.ArgumentNullException("value")
				End If

				' Rebuilt at the field's own width of 8, taken from the current instance's Length.
				' Assignments therefore never change the width, and the stored object is not the
				' caller's argument.
				m_sAtnr = New FixedString(m_sAtnr.Length, value)
			End Set
		End Property
		Public Property iAtnrInd As Short
			Get
				Return m_iAtnrInd
			End Get
			Set(value As Short)
				m_iAtnrInd = value
			End Set
		End Property
		Public Property sPosken As Char
			Get
				Return m_sPosken
			End Get
			Set(value As Char)
				m_sPosken = value
			End Set
		End Property
		Public Property sPos As FixedString
			Get
				Return m_sPos
			End Get
			Set(value As FixedString)
				If value Is Nothing Then
					Throw New System.ArgumentNullException("value")
				End If

				' Same width-preserving copy as sAtnr, at width 8.
				m_sPos = New FixedString(m_sPos.Length, value)
			End Set
		End Property
		Public Property iPosInd As Short
			Get
				Return m_iPosInd
			End Get
			Set(value As Short)
				m_iPosInd = value
			End Set
		End Property
		Public Property lLfnr As Integer
			Get
				Return m_lLfnr
			End Get
			Set(value As Integer)
				m_lLfnr = value
			End Set
		End Property
		Public Property eStck As Single
			Get
				Return m_eStck
			End Get
			Set(value As Single)
				m_eStck = value
			End Set
		End Property

		Public Property iLauf As Short
			Get
				Return m_iLauf
			End Get
			Set(value As Short)
				m_iLauf = value
			End Set
		End Property
		Public Property iPosart As Short
			Get
				Return m_iPosart
			End Get
			Set(value As Short)
				m_iPosart = value
			End Set
		End Property
		Public Property iElement As Short
			Get
				Return m_iElement
			End Get
			Set(value As Short)
				m_iElement = value
			End Set
		End Property
		Public Property iFeld As Short
			Get
				Return m_iFeld
			End Get
			Set(value As Short)
				m_iFeld = value
			End Set
		End Property
		Public Property iFeldNeu As Short
			Get
				Return m_iFeldNeu
			End Get
			Set(value As Short)
				m_iFeldNeu = value
			End Set
		End Property
		Public Property sFMKey As FixedString
			Get
				Return m_sFMKey
			End Get
			Set(value As FixedString)
				If value Is Nothing Then
					Throw New System.ArgumentNullException("value")
				End If

				' Width 6 here; every FixedString setter in this class follows this rule with its
				' own declared width.
				m_sFMKey = New FixedString(m_sFMKey.Length, value)
			End Set
		End Property
		Public Property sKey As FixedString
			Get
				Return m_sKey
			End Get
			Set(value As FixedString)
				If value Is Nothing Then
					Throw New System.ArgumentNullException("value")
				End If

				m_sKey = New FixedString(m_sKey.Length, value)
			End Set
		End Property
		Public Property sName As FixedString
			Get
				Return m_sName
			End Get
			Set(value As FixedString)
				If value Is Nothing Then
					Throw New System.ArgumentNullException("value")
				End If

				m_sName = New FixedString(m_sName.Length, value)
			End Set
		End Property
		Public Property sCatKey As FixedString
			Get
				Return m_sCatKey
			End Get
			Set(value As FixedString)
				If value Is Nothing Then
					Throw New System.ArgumentNullException("value")
				End If

				m_sCatKey = New FixedString(m_sCatKey.Length, value)
			End Set
		End Property
		Public Property sCatName As FixedString
			Get
				Return m_sCatName
			End Get
			Set(value As FixedString)
				If value Is Nothing Then
					Throw New System.ArgumentNullException("value")
				End If

				m_sCatName = New FixedString(m_sCatName.Length, value)
			End Set
		End Property
		Public Property sValKey As FixedString
			Get
				Return m_sValKey
			End Get
			Set(value As FixedString)
				If value Is Nothing Then
					Throw New System.ArgumentNullException("value")
				End If

				m_sValKey = New FixedString(m_sValKey.Length, value)
			End Set
		End Property
		Public Property sValText As FixedString
			Get
				Return m_sValText
			End Get
			Set(value As FixedString)
				If value Is Nothing Then
					Throw New System.ArgumentNullException("value")
				End If

				m_sValText = New FixedString(m_sValText.Length, value)
			End Set
		End Property
		Public Property iChanged As Short
			Get
				Return m_iChanged
			End Get
			Set(value As Short)
				m_iChanged = value
			End Set
		End Property
		Public Property iShowInAV As Short
			Get
				Return m_iShowInAV
			End Get
			Set(value As Short)
				m_iShowInAV = value
			End Set
		End Property

		Public Property sKeyText As FixedString
			Get
				Return m_sKeyText
			End Get
			Set(value As FixedString)
				If value Is Nothing Then
					Throw New System.ArgumentNullException("value")
				End If

				m_sKeyText = New FixedString(m_sKeyText.Length, value)
			End Set
		End Property
		Public Property sValKeyText As FixedString
			Get
				Return m_sValKeyText
			End Get
			Set(value As FixedString)
				If value Is Nothing Then
					Throw New System.ArgumentNullException("value")
				End If

				m_sValKeyText = New FixedString(m_sValKeyText.Length, value)
			End Set
		End Property
		Public Property sFrei As FixedString
			Get
				Return m_sFrei
			End Get
			Set(value As FixedString)
				If value Is Nothing Then
					Throw New System.ArgumentNullException("value")
				End If

				' sFrei is the last field written by Serialize and read by Deserialize.
				m_sFrei = New FixedString(m_sFrei.Length, value)
			End Set
		End Property


		Public ReadOnly Property Version As Integer Implements ITransformable.Version
			Get
				Return s_Version
			End Get
		End Property

#End Region

#Region "Public Methods"

		''' <summary>
		''' The field initializers have already created every FixedString at its width, and the
		''' numeric fields are zero, so there is nothing left to set.
		''' </summary>
		Public Sub New()

		End Sub
		''' <summary>
		''' Starts from the same initialized fields as the empty constructor, then hands the bytes
		''' to Deserialize.
		''' </summary>
		Public Sub New(ByVal transformation As Byte())
			Deserialize(transformation)
		End Sub

		''' <summary>
		''' Reads all 25 fields in the exact order Serialize writes them. Inserting, removing or
		''' reordering a line here without the same change in Serialize and SizeOf misaligns every
		''' field read after it. The stream is flushed and closed in Finally even when a read
		''' throws.
		''' </summary>
		Public Sub Deserialize(ByVal transformation As Byte()) Implements ITransformable.Deserialize
			Dim ms As New ArchiveStream(transformation)
			Try
				Utility.Deserialize(ms, iSatzken)
				Utility.Deserialize(ms, sAtnr)
				Utility.Deserialize(ms, iAtnrInd)
				Utility.Deserialize(ms, sPosken)
				Utility.Deserialize(ms, sPos)
				Utility.Deserialize(ms, iPosInd)
				Utility.Deserialize(ms, lLfnr)
				Utility.Deserialize(ms, eStck)

				Utility.Deserialize(ms, iLauf)
				Utility.Deserialize(ms, iPosart)
				Utility.Deserialize(ms, iElement)
				Utility.Deserialize(ms, iFeld)
				Utility.Deserialize(ms, iFeldNeu)

				Utility.Deserialize(ms, sFMKey)
				Utility.Deserialize(ms, sKey)
				Utility.Deserialize(ms, sName)
				Utility.Deserialize(ms, sCatKey)
				Utility.Deserialize(ms, sCatName)
				Utility.Deserialize(ms, sValKey)
				Utility.Deserialize(ms, sValText)
				Utility.Deserialize(ms, iChanged)
				Utility.Deserialize(ms, iShowInAV)

				Utility.Deserialize(ms, sKeyText)
				Utility.Deserialize(ms, sValKeyText)
				Utility.Deserialize(ms, sFrei)
			Finally
				ms.Flush()
				ms.Close()
			End Try
		End Sub
		''' <summary>
		''' Copies every field through the public setters, cloning each FixedString and then
		''' rewrapping it at the target field's width. Each FixedString field starts created and its
		''' setter refuses Nothing, so the source values read here are never Nothing.
		''' </summary>
		Public Function Clone() As pabrecord Implements ISimpleCloneable(Of pabrecord).Clone
			Return New pabrecord() With {
				.iSatzken = iSatzken, .sAtnr = sAtnr.Clone, .iAtnrInd = iAtnrInd, .sPosken = sPosken, .sPos = sPos.Clone, .iPosInd = iPosInd,
				.lLfnr = lLfnr, .eStck = eStck, .iLauf = iLauf, .iPosart = iPosart, .iElement = iElement, .iFeld = iFeld, .iFeldNeu = iFeldNeu,
				.sFMKey = sFMKey.Clone, .sKey = sKey.Clone, .sName = sName.Clone, .sCatKey = sCatKey.Clone, .sCatName = sCatName.Clone,
				.sValKey = sValKey.Clone, .sValText = sValText.Clone, .iChanged = iChanged, .iShowInAV = iShowInAV, .sKeyText = sKeyText.Clone,
				.sValKeyText = sValKeyText.Clone, .sFrei = sFrei.Clone
												}
		End Function
		''' <summary>
		''' Sums the per-field sizes from Utility.SizeOf in serialization order. Serialize passes
		''' the total to the ArchiveStream constructor, so a field added to Serialize must also be
		''' counted here.
		''' </summary>
		Public Function SizeOf() As Integer Implements ITransformable.SizeOf
			Dim size As Integer
			size = 0
			size += Utility.SizeOf(iSatzken)
			size += Utility.SizeOf(sAtnr)
			size += Utility.SizeOf(iAtnrInd)
			size += Utility.SizeOf(sPosken)
			size += Utility.SizeOf(sPos)
			size += Utility.SizeOf(iPosInd)
			size += Utility.SizeOf(lLfnr)
			size += Utility.SizeOf(eStck)

			size += Utility.SizeOf(iLauf)
			size += Utility.SizeOf(iPosart)
			size += Utility.SizeOf(iElement)
			size += Utility.SizeOf(iFeld)
			size += Utility.SizeOf(iFeldNeu)

			size += Utility.SizeOf(sFMKey)
			size += Utility.SizeOf(sKey)
			size += Utility.SizeOf(sName)
			size += Utility.SizeOf(sCatKey)
			size += Utility.SizeOf(sCatName)
			size += Utility.SizeOf(sValKey)
			size += Utility.SizeOf(sValText)
			size += Utility.SizeOf(iChanged)
			size += Utility.SizeOf(iShowInAV)

			size += Utility.SizeOf(sKeyText)
			size += Utility.SizeOf(sValKeyText)
			size += Utility.SizeOf(sFrei)
			Return size
		End Function
		''' <summary>
		''' Writes the 25 fields in the order Deserialize reads them, then copies the stream into
		''' rawData with ToArray before Finally flushes and closes it. If a write throws, the
		''' exception propagates after cleanup and nothing is returned.
		''' </summary>
		Public Function Serialize() As Byte() Implements ITransformable.Serialize
			Dim ms As New ArchiveStream(SizeOf())
			Dim rawData As Byte() = Nothing

			Try
				ms.WriteBytes(Utility.Serialize(iSatzken))
				ms.WriteBytes(Utility.Serialize(sAtnr))
				ms.WriteBytes(Utility.Serialize(iAtnrInd))
				ms.WriteBytes(Utility.Serialize(sPosken))
				ms.WriteBytes(Utility.Serialize(sPos))
				ms.WriteBytes(Utility.Serialize(iPosInd))
				ms.WriteBytes(Utility.Serialize(lLfnr))
				ms.WriteBytes(Utility.Serialize(eStck))

				ms.WriteBytes(Utility.Serialize(iLauf))
				ms.WriteBytes(Utility.Serialize(iPosart))
				ms.WriteBytes(Utility.Serialize(iElement))
				ms.WriteBytes(Utility.Serialize(iFeld))
				ms.WriteBytes(Utility.Serialize(iFeldNeu))

				ms.WriteBytes(Utility.Serialize(sFMKey))
				ms.WriteBytes(Utility.Serialize(sKey))
				ms.WriteBytes(Utility.Serialize(sName))
				ms.WriteBytes(Utility.Serialize(sCatKey))
				ms.WriteBytes(Utility.Serialize(sCatName))
				ms.WriteBytes(Utility.Serialize(sValKey))
				ms.WriteBytes(Utility.Serialize(sValText))
				ms.WriteBytes(Utility.Serialize(iChanged))
				ms.WriteBytes(Utility.Serialize(iShowInAV))

				ms.WriteBytes(Utility.Serialize(sKeyText))
				ms.WriteBytes(Utility.Serialize(sValKeyText))
				ms.WriteBytes(Utility.Serialize(sFrei))

				rawData = ms.ToArray
			Finally
				ms.Flush()
				ms.Close()
			End Try

			Return rawData
		End Function

#End Region


	End Class

End Namespace
