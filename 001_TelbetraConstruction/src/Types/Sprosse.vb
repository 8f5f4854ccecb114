' Defines data records that hold fixed-width strings, numbers and fixed-size arrays, and gives
' each a Clone method that copies the nested strings and objects it holds. Three of the records
' (TSprosseAluSteg, TSprossenHalter and TSprosseProBlock) also turn themselves into a byte array
' and back through ArchiveStream and the Utility helpers. Each of them walks its fields in one
' fixed order in SizeOf, Serialize and Deserialize, so the three lists must stay in step. Array
' and FixedString setters keep the sizes set by the constructor: arrays are copied into the
' existing storage, and strings are rebuilt at the existing length. Tsprossebenutzer also defines
' value equality over a chosen subset of its fields.
Option Strict On
Option Explicit On
Option Infer Off

Imports System.IO

Imports Telbetra.Construction.Interop.Helpers
Imports Telbetra.Construction.Interop.Structures
Imports Telbetra.Construction.Text
Imports Telbetra.Framework.IO


Namespace Types


''' <summary>
''' Record with three fixed-width text fields and eleven numeric or character fields, which
''' round-trips through a byte array. The field order in SizeOf, Serialize and Deserialize is the
''' binary layout, so a new field must go into all three at the same position.
''' </summary>
Public NotInheritable Class TSprosseAluSteg
	Implements ISimpleCloneable(Of TSprosseAluSteg), ITransformable


	Private m_sKurzBez As FixedString
	Private m_sBez As FixedString
	Private m_sArtNr As FixedString

	Private m_ePreis As Single
	Private m_eBreite As Single
	Private m_sGegenlauf As Char
	Private m_sKreuzVerb As Char

	Private m_iPtrSprH As Int16
	Private m_eKorrLgR As Single
	Private m_iPtrKrzVbR As Int16

	Private m_eKorrLgS As Single
	Private m_iPtrKrzVbS As Int16

	Private m_eLgGes As Single

	''' <summary>
	''' Reported through the Version property only; Serialize below does not write it into the byte
	''' array.
	''' </summary>
	Private Const s_Version As Int32 = 1


	Public Sub New()

		' The widths 11, 30 and 20 are fixed here once. Each setter below rebuilds its value at
		' the stored width, so assignment never changes them.
		Me.m_sKurzBez = New FixedString(11)
		Me.m_sBez = New FixedString(30)
		Me.m_sArtNr = New FixedString(20)
	End Sub

	''' <summary>
	''' Chains to New() first, so the three FixedString fields exist before Deserialize reads into
	''' them.
	''' </summary>
	Public Sub New(ByVal transformation As Byte())
		Me.New()

		Me.Deserialize(transformation)
	End Sub

	Public Property sKurzBez() As FixedString
		Get
			Return Me.m_sKurzBez
		End Get
		Set(value As FixedString)
			' Rejecting Nothing keeps the field non-null, which Clone, SizeOf and Serialize rely
			' on when they call members on it.
			If value Is Nothing Then
				Throw New ArgumentNullException("value")
			End If

			' The incoming string is not stored directly; a new FixedString is built at the
			' current field's length from it, so the caller's object is not shared with this
			' record.
			Me.m_sKurzBez = New FixedString(Me.m_sKurzBez.Length, value)
		End Set
	End Property

	Public Property sBez() As FixedString
		Get
			Return Me.m_sBez
		End Get
		Set(value As FixedString)
			If value Is Nothing Then
				Throw New ArgumentNullException("value")
			End If

			Me.m_sBez = New FixedString(Me.m_sBez.Length, value)
		End Set
	End Property

	Public Property sArtNr() As FixedString
		Get
			Return Me.m_sArtNr
		End Get
		Set(value As FixedString)
			If value Is Nothing Then
				Throw New ArgumentNullException("value")
			End If

			Me.m_sArtNr = New FixedString(Me.m_sArtNr.Length, value)
		End Set
	End Property

	Public Property ePreis() As Single
		Get
			Return Me.m_ePreis
		End Get
		Set(ByVal value As Single)
			Me.m_ePreis = value
		End Set
	End Property

	Public Property eBreite() As Single
		Get
			Return Me.m_eBreite
		End Get
		Set(ByVal value As Single)
			Me.m_eBreite = value
		End Set
	End Property

	Public Property sGegenlauf() As Char
		Get
			Return Me.m_sGegenlauf
		End Get
		Set(ByVal value As Char)
			Me.m_sGegenlauf = value
		End Set
	End Property

	Public Property sKreuzVerb() As Char
		Get
			Return Me.m_sKreuzVerb
		End Get
		Set(ByVal value As Char)
			Me.m_sKreuzVerb = value
		End Set
	End Property

	Public Property iPtrSprH() As Int16
		Get
			Return Me.m_iPtrSprH
		End Get
		Set(ByVal value As Int16)
			Me.m_iPtrSprH = value
		End Set
	End Property

	Public Property eKorrLgR() As Single
		Get
			Return Me.m_eKorrLgR
		End Get
		Set(ByVal value As Single)
			Me.m_eKorrLgR = value
		End Set
	End Property

	Public Property iPtrKrzVbR() As Int16
		Get
			Return Me.m_iPtrKrzVbR
		End Get
		Set(ByVal value As Int16)
			Me.m_iPtrKrzVbR = value
		End Set
	End Property

	Public Property eKorrLgS() As Single
		Get
			Return Me.m_eKorrLgS
		End Get
		Set(ByVal value As Single)
			Me.m_eKorrLgS = value
		End Set
	End Property

	Public Property iPtrKrzVbS() As Int16
		Get
			Return Me.m_iPtrKrzVbS
		End Get
		Set(ByVal value As Int16)
			Me.m_iPtrKrzVbS = value
		End Set
	End Property

	Public Property eLgGes() As Single
		Get
			Return Me.m_eLgGes
		End Get
		Set(ByVal value As Single)
			Me.m_eLgGes = value
		End Set
	End Property


#Region "Implementation of ITransformable"
	Public ReadOnly Property Version() As Integer Implements ITransformable.Version
		Get
			Return s_Version
		End Get
	End Property

	''' <summary>
	''' Reads each field from the byte array in the same order Serialize writes them. A byte array
	''' written with a different field order or count would put values into the wrong fields.
	''' </summary>
	Public Sub Deserialize(ByVal transformation As Byte()) Implements ITransformable.Deserialize
		Dim stream As ArchiveStream = Nothing

		Try
			stream = New ArchiveStream(transformation)
			Utility.Deserialize(stream, Me.sKurzBez)
			Utility.Deserialize(stream, Me.sBez)
			Utility.Deserialize(stream, Me.sArtNr)
			Utility.Deserialize(stream, Me.ePreis)
			Utility.Deserialize(stream, Me.eBreite)
			Utility.Deserialize(stream, Me.sGegenlauf)
			Utility.Deserialize(stream, Me.sKreuzVerb)
			Utility.Deserialize(stream, Me.iPtrSprH)
			Utility.Deserialize(stream, Me.eKorrLgR)
			Utility.Deserialize(stream, Me.iPtrKrzVbR)
			Utility.Deserialize(stream, Me.eKorrLgS)
			Utility.Deserialize(stream, Me.iPtrKrzVbS)
			Utility.Deserialize(stream, Me.eLgGes)
		Finally
			If (stream IsNot Nothing) Then
				stream.Flush()
				stream.Close()
				stream = Nothing
			End If
		End Try
	End Sub
#End Region

	''' <summary>
	''' The copy starts from the default constructor, so its strings already have the right widths.
	''' Clone of each FixedString plus the width-preserving setters gives the copy its own string
	''' objects. Numbers and characters are plain value copies.
	''' </summary>
	Public Function Clone() As TSprosseAluSteg Implements ISimpleCloneable(Of TSprosseAluSteg).Clone
		Dim copy As New TSprosseAluSteg()

		copy.sKurzBez = Me.sKurzBez.Clone()
		copy.sBez = Me.sBez.Clone()
		copy.sArtNr = Me.sArtNr.Clone()
		copy.ePreis = Me.ePreis
		copy.eBreite = Me.eBreite
		copy.sGegenlauf = Me.sGegenlauf
		copy.sKreuzVerb = Me.sKreuzVerb
		copy.iPtrSprH = Me.iPtrSprH
		copy.eKorrLgR = Me.eKorrLgR
		copy.iPtrKrzVbR = Me.iPtrKrzVbR
		copy.eKorrLgS = Me.eKorrLgS
		copy.iPtrKrzVbS = Me.iPtrKrzVbS
		copy.eLgGes = Me.eLgGes

		Return copy
	End Function

	''' <summary>
	''' Adds up the size Utility reports for each field, in the same order Serialize writes them.
	''' Serialize uses this total as the stream size.
	''' </summary>
	Public Function SizeOf() As Integer Implements ITransformable.SizeOf
		Dim size As Integer = 0

		size += Utility.SizeOf(Me.sKurzBez)
		size += Utility.SizeOf(Me.sBez)
		size += Utility.SizeOf(Me.sArtNr)
		size += Utility.SizeOf(Me.ePreis)
		size += Utility.SizeOf(Me.eBreite)
		size += Utility.SizeOf(Me.sGegenlauf)
		size += Utility.SizeOf(Me.sKreuzVerb)
		size += Utility.SizeOf(Me.iPtrSprH)
		size += Utility.SizeOf(Me.eKorrLgR)
		size += Utility.SizeOf(Me.iPtrKrzVbR)
		size += Utility.SizeOf(Me.eKorrLgS)
		size += Utility.SizeOf(Me.iPtrKrzVbS)
		size += Utility.SizeOf(Me.eLgGes)

		Return size
	End Function

	''' <summary>
	''' Writes every field's bytes one after another, so the output length is the sum SizeOf
	''' computes from the same fields.
	''' </summary>
	Public Function Serialize() As Byte() Implements ITransformable.Serialize
		Dim stream As ArchiveStream = Nothing
		Dim result As Byte() = Nothing

		Try
			' Created with the SizeOf total, so the stream is sized for exactly the bytes written
			' below.
			stream = New ArchiveStream(Me.SizeOf())
			stream.WriteBytes(Utility.Serialize(Me.sKurzBez))
			stream.WriteBytes(Utility.Serialize(Me.sBez))
			stream.WriteBytes(Utility.Serialize(Me.sArtNr))
			stream.WriteBytes(Utility.Serialize(Me.ePreis))
			stream.WriteBytes(Utility.Serialize(Me.eBreite))
			stream.WriteBytes(Utility.Serialize(Me.sGegenlauf))
			stream.WriteBytes(Utility.Serialize(Me.sKreuzVerb))
			stream.WriteBytes(Utility.Serialize(Me.iPtrSprH))
			stream.WriteBytes(Utility.Serialize(Me.eKorrLgR))
			stream.WriteBytes(Utility.Serialize(Me.iPtrKrzVbR))
			stream.WriteBytes(Utility.Serialize(Me.eKorrLgS))
			stream.WriteBytes(Utility.Serialize(Me.iPtrKrzVbS))
			stream.WriteBytes(Utility.Serialize(Me.eLgGes))
			' Taken inside the Try, before the Finally closes the stream. If a write throws, the
			' method never returns and result stays Nothing.
			result = stream.ToArray()
		Finally
			If (stream IsNot Nothing) Then
				stream.Flush()
				stream.Close()
				stream = Nothing
			End If
		End Try

		Return result
	End Function
End Class


''' <summary>
''' Record of scalars, fixed-width strings and fixed-size arrays, with deep Clone and value
''' equality. Every array is created once in the constructor; the getters hand out those arrays
''' themselves, and the setters only copy contents into them.
''' </summary>
Public NotInheritable Class Tsprossebenutzer
	Implements ISimpleCloneable(Of Tsprossebenutzer)
	Implements IEquatable(Of Tsprossebenutzer)


	Private m_bDeleteVstAufbau As Boolean
	''' <summary>
	''' Its setter rejects Nothing, so Equals and Clone can call members on it without a null check.
	''' </summary>
	Private m_daten As SprossenEingabe
	Private m_tPos As SprosseEinzelPosition()
	Private m_iSitz As Int16()

	Private m_feld As FixedString
	Private m_wptr As Int16
	Private m_zptr As Int16
	Private m_flgid As FixedString
	''' <summary>
	''' Two-dimensional array of 3 by 3; its Length is the total element count, 9.
	''' </summary>
	Private m_iStdI As Int16(,)

	Private m_iFarbNr As Int16()
	Private m_tWiener As TsprosseWienerSave()

	Private m_eAnkerPos As Single()
	Private m_eLzAktPosX As Single()
	Private m_eLzAktPosY As Single()
	Private m_sEckVbG As FixedString


	''' <summary>
	''' Returns True when both sides are Nothing and False when only one is. Otherwise the result
	''' is that of Equals.
	''' </summary>
	Public Shared Operator =(ByVal left As Tsprossebenutzer, ByVal right As Tsprossebenutzer) As Boolean
		Dim bRetVal As Boolean = False

		' ReferenceEquals tests for Nothing without calling this overloaded operator again, which
		' a comparison written with = would do.
		If Not (Object.ReferenceEquals(left, Nothing)) Then
			bRetVal = left.Equals(right)
		Else
			bRetVal = Object.ReferenceEquals(right, Nothing)
		End If

		Return bRetVal
	End Operator

	''' <summary>
	''' Always gives the opposite of =, including when either side is Nothing.
	''' </summary>
	Public Shared Operator <>(ByVal left As Tsprossebenutzer, ByVal right As Tsprossebenutzer) As Boolean
		Dim bRetVal As Boolean = False

		' Mirrors the = operator branch by branch, with each result negated.
		If Not (Object.ReferenceEquals(left, Nothing)) Then
			bRetVal = Not left.Equals(right)
		Else
			bRetVal = Not Object.ReferenceEquals(right, Nothing)
		End If

		Return bRetVal
	End Operator


	''' <summary>
	''' VB array bounds are upper indexes, so New T(2) gives three elements (0 to 2) and New
	''' Single(3) gives four. For example, iStdI as New Int16(2, 2) holds 3 times 3, or 9, values.
	''' </summary>
	Public Sub New()
		MyBase.New()

		Me.m_daten = New SprossenEingabe()
		Me.m_tPos = New SprosseEinzelPosition(2) {}
		Me.m_iSitz = New Int16(2) {}

		Me.m_feld = New FixedString(5)
		Me.m_flgid = New FixedString(2)
		Me.m_iStdI = New Int16(2, 2) {}
		Me.m_iFarbNr = New Int16(2) {}
		Me.m_tWiener = New TsprosseWienerSave(2) {}

		Me.m_eAnkerPos = New Single(2) {}
		Me.m_eLzAktPosX = New Single(3) {}
		Me.m_eLzAktPosY = New Single(3) {}
		Me.m_sEckVbG = New FixedString(3)


		' The object arrays go through the generic Utility.Initialize, while the numeric arrays
		' are passed an explicit zero of the matching type.
		Utility.Initialize(Of SprosseEinzelPosition)(Me.tPos)
		Utility.Initialize(Me.iSitz, CType(0, Int16))
		Utility.Initialize(Me.iStdI, CType(0, Int16))
		Utility.Initialize(Me.iFarbNr, CType(0, Int16))
		Utility.Initialize(Of TsprosseWienerSave)(Me.tWiener)

		Utility.Initialize(Me.eAnkerPos, 0.0F)
		Utility.Initialize(Me.eLzAktPosX, 0.0F)
		Utility.Initialize(Me.eLzAktPosY, 0.0F)
	End Sub

	Public Property bDeleteVstAufbau() As Boolean
		Get
			Return Me.m_bDeleteVstAufbau
		End Get
		Set(ByVal value As Boolean)
			Me.m_bDeleteVstAufbau = value
		End Set
	End Property

	Public Property daten() As SprossenEingabe
		Get
			Return Me.m_daten
		End Get
		Set(ByVal value As SprossenEingabe)
			' Stores the reference it is given, not a copy, so later changes through the caller's
			' object show up here. Clone uses daten.Clone to avoid that sharing.
			If value Is Nothing Then
				Throw New ArgumentNullException("value")
			End If

			Me.m_daten = value
		End Set
	End Property

	''' <summary>
	''' The getter returns the internal array itself, so callers can change elements in place
	''' without going through the setter.
	''' </summary>
	Public Property tPos() As SprosseEinzelPosition()
		Get
			Return Me.m_tPos
		End Get
		Set(ByVal value As SprosseEinzelPosition())
			If value Is Nothing Then
				Throw New ArgumentNullException("value")
			End If
			' Only an array of the same length as the one created in the constructor is accepted,
			' here three elements. The array's size therefore never changes after construction.
			If Me.m_tPos.Length <> value.Length Then
				Throw New ArgumentOutOfRangeException("value")
			End If

			' Copies element references into the existing array, so the objects are shared with
			' the caller's array even though the array itself is not.
			Array.Copy(value, Me.m_tPos, value.Length)
		End Set
	End Property

	Public Property iSitz() As Int16()
		Get
			Return Me.m_iSitz
		End Get
		Set(ByVal value As Int16())
			If value Is Nothing Then
				Throw New ArgumentNullException("value")
			End If
			If Me.m_iSitz.Length <> value.Length Then
				Throw New ArgumentOutOfRangeException("value")
			End If

			Array.Copy(value, Me.m_iSitz, value.Length)
		End Set
	End Property

	Public Property feld() As FixedString
		Get
			Return Me.m_feld
		End Get
		Set(ByVal value As FixedString)
			If value Is Nothing Then
				Throw New ArgumentNullException("value")
			End If

			Me.m_feld = New FixedString(Me.m_feld.Length, value)
		End Set
	End Property

	Public Property wptr() As Int16
		Get
			Return Me.m_wptr
		End Get
		Set(ByVal value As Int16)
			Me.m_wptr = value
		End Set
	End Property

	Public Property zptr() As Int16
		Get
			Return Me.m_zptr
		End Get
		Set(ByVal value As Int16)
			Me.m_zptr = value
		End Set
	End Property

	Public Property flgid() As FixedString
		Get
			Return Me.m_flgid
		End Get
		Set(ByVal value As FixedString)
			If value Is Nothing Then
				Throw New ArgumentNullException("value")
			End If

			Me.m_flgid = New FixedString(Me.m_flgid.Length, value)
		End Set
	End Property

	Public Property iStdI() As Int16(,)
		Get
			Return Me.m_iStdI
		End Get
		Set(ByVal value As Int16(,))
			If value Is Nothing Then
				Throw New ArgumentNullException("value")
			End If
			' Compares total element counts, so any array with 9 elements passes this check before
			' Array.Copy copies the values in row-major order.
			If Me.m_iStdI.Length <> value.Length Then
				Throw New ArgumentOutOfRangeException("value")
			End If

			Array.Copy(value, Me.m_iStdI, value.Length)
		End Set
	End Property

	Public Property iFarbNr() As Int16()
		Get
			Return Me.m_iFarbNr
		End Get
		Set(ByVal value As Int16())
			If value Is Nothing Then
				Throw New ArgumentNullException("value")
			End If
			If Me.m_iFarbNr.Length <> value.Length Then
				Throw New ArgumentOutOfRangeException("value")
			End If

			Array.Copy(value, Me.m_iFarbNr, value.Length)
		End Set
	End Property

	Public Property tWiener() As TsprosseWienerSave()
		Get
			Return Me.m_tWiener
		End Get
		Set(ByVal value As TsprosseWienerSave())
			If value Is Nothing Then
				Throw New ArgumentNullException("value")
			End If
			If Me.m_tWiener.Length <> value.Length Then
				Throw New ArgumentOutOfRangeException("value")
			End If

			Array.Copy(value, Me.m_tWiener, value.Length)
		End Set
	End Property

	Public Property eAnkerPos() As Single()
		Get
			Return Me.m_eAnkerPos
		End Get
		Set(ByVal value As Single())
			If value Is Nothing Then
				Throw New ArgumentNullException("value")
			End If
			If Me.m_eAnkerPos.Length <> value.Length Then
				Throw New ArgumentOutOfRangeException("value")
			End If

			Array.Copy(value, Me.m_eAnkerPos, value.Length)
		End Set
	End Property

	Public Property eLzAktPosX() As Single()
		Get
			Return Me.m_eLzAktPosX
		End Get
		Set(ByVal value As Single())
			If value Is Nothing Then
				Throw New ArgumentNullException("value")
			End If
			If Me.m_eLzAktPosX.Length <> value.Length Then
				Throw New ArgumentOutOfRangeException("value")
			End If

			Array.Copy(value, Me.m_eLzAktPosX, value.Length)
		End Set
	End Property

	Public Property eLzAktPosY() As Single()
		Get
			Return Me.m_eLzAktPosY
		End Get
		Set(ByVal value As Single())
			If value Is Nothing Then
				Throw New ArgumentNullException("value")
			End If
			If Me.m_eLzAktPosY.Length <> value.Length Then
				Throw New ArgumentOutOfRangeException("value")
			End If

			Array.Copy(value, Me.m_eLzAktPosY, value.Length)
		End Set
	End Property

	Public Property sEckVbG() As FixedString
		Get
			Return Me.m_sEckVbG
		End Get

		Set(ByVal value As FixedString)
			If value Is Nothing Then
				Throw New ArgumentNullException("value")
			End If

			Me.m_sEckVbG = New FixedString(Me.m_sEckVbG.Length, value)
		End Set
	End Property


	''' <summary>
	''' Builds the copy with the constructor, so every array already has its final size. Values are
	''' then copied into those arrays rather than replacing them.
	''' </summary>
	Public Function Clone() As Tsprossebenutzer Implements ISimpleCloneable(Of Tsprossebenutzer).Clone
		Dim copy As Tsprossebenutzer = New Tsprossebenutzer()

		copy.bDeleteVstAufbau = Me.bDeleteVstAufbau
		' Goes through the daten setter, so the copy holds the cloned object and does not share
		' the original.
		copy.daten = Me.daten.Clone()
		' Fills the copy's existing tPos array from this one through the Utility helper, rather
		' than copying references the way the tPos setter does.
		Utility.Clone(Of SprosseEinzelPosition)(Me.tPos, copy.tPos)
		Array.Copy(Me.iSitz, copy.iSitz, Me.iSitz.Length)

		copy.feld = Me.feld.Clone()
		copy.wptr = Me.wptr
		copy.zptr = Me.zptr
		copy.flgid = Me.flgid.Clone()
		Array.Copy(Me.iStdI, copy.iStdI, Me.iStdI.Length)
		Array.Copy(Me.iFarbNr, copy.iFarbNr, Me.iFarbNr.Length)
		' tWiener is also copied here, though Equals does not compare it.
		Utility.Clone(Of TsprosseWienerSave)(Me.tWiener, copy.tWiener)

		Array.Copy(Me.eAnkerPos, copy.eAnkerPos, Me.eAnkerPos.Length)
		Array.Copy(Me.eLzAktPosX, copy.eLzAktPosX, Me.eLzAktPosX.Length)
		Array.Copy(Me.eLzAktPosY, copy.eLzAktPosY, Me.eLzAktPosY.Length)
		copy.sEckVbG = Me.sEckVbG.Clone()

		Return copy
	End Function

	''' <summary>
	''' Exact runtime-type equality is required before the cast. The class cannot be inherited, so
	''' this accepts only Tsprossebenutzer instances and then defers to the typed overload.
	''' </summary>
	Public Overrides Function Equals(ByVal obj As Object) As Boolean
		Dim bRetVal As Boolean = False

		If Not (Object.ReferenceEquals(obj, Nothing)) AndAlso
		   Me.GetType().Equals(obj.GetType()) Then
			bRetVal = Me.Equals(CType(obj, Tsprossebenutzer))
		End If

		Return bRetVal
	End Function

	''' <summary>
	''' The same instance is equal at once. Otherwise the scalars and strings are checked first,
	''' then the arrays tPos, iSitz, iStdI and iFarbNr element by element. bDeleteVstAufbau,
	''' tWiener, eAnkerPos, eLzAktPosX, eLzAktPosY and sEckVbG take no part in the result.
	''' </summary>
	Public Overloads Function Equals(ByVal other As Tsprossebenutzer) As Boolean Implements IEquatable(Of Tsprossebenutzer).Equals
		Dim bRetVal As Boolean = False

		' The scalar test joins its parts with And rather than AndAlso, so every part, including
		' daten.Equals, is evaluated even after one is False.
		If Not (Object.ReferenceEquals(other, Nothing)) Then
			If (Object.ReferenceEquals(other, Me)) Then
				bRetVal = True
			ElseIf (Me.daten.Equals(other.daten) And (Me.feld = other.feld) And (Me.wptr = other.wptr) And
				   (Me.zptr = other.zptr) And (Me.flgid = other.flgid)) Then
				bRetVal = True

				' Indexing other's arrays with this instance's lengths stays in range, because
				' both instances get their array sizes from the constructor and the setters never
				' change them.
				For index As Int32 = 0 To (Me.tPos.Length - 1) Step 1
					If Not (Me.tPos(index).Equals(other.tPos(index))) Then
						bRetVal = False
						Exit For
					End If
				Next

				If (bRetVal) Then
					For index As Int32 = 0 To (Me.iSitz.Length - 1) Step 1
						If (Me.iSitz(index) <> other.iSitz(index)) Then
							bRetVal = False
							Exit For
						End If
					Next
				End If

				If (bRetVal) Then
					' Exit For leaves only the inner loop, so the outer loop goes on scanning the
					' remaining rows. bRetVal is never set back to True, however, so the result
					' stays False.
					Dim lenLast As Int32 = Me.iStdI.GetLength(0)
					Dim lenLastLast As Int32 = Me.iStdI.GetLength(1)

					For indexLast As Int32 = 0 To (lenLast - 1) Step 1
						For indexLastLast As Int32 = 0 To (lenLastLast - 1) Step 1
							If (Me.iStdI(indexLast, indexLastLast) <> other.iStdI(indexLast, indexLastLast)) Then
								bRetVal = False
								Exit For
							End If
						Next
					Next
				End If

				' Each array block runs only while bRetVal is still True, so the first mismatch
				' skips every later comparison.
				If (bRetVal) Then
					For index As Int32 = 0 To (Me.iFarbNr.Length - 1) Step 1
						If (Me.iFarbNr(index) <> other.iFarbNr(index)) Then
							bRetVal = False
							Exit For
						End If
					Next
				End If

			End If
		End If

		Return bRetVal
	End Function
End Class


''' <summary>
''' Small record holding three Int16 values and a three-element Int16 array, with a copying Clone.
''' </summary>
Public NotInheritable Class TsprosseMachtEinleger
	Implements ISimpleCloneable(Of TsprosseMachtEinleger)


	Private m_iSprNr As Int16
	Private m_iFeldSeite As Int16
	Private m_iEinl As Int16()
	Private m_iSchicht As Int16


	Public Sub New()
		MyBase.New()

		' Three elements, indexes 0 to 2. The iEinl setter accepts only arrays of this same
		' length.
		Me.m_iEinl = New Int16(2) {}

		Utility.Initialize(Me.iEinl, CType(0, Int16))
	End Sub

	Public Property iSprNr() As Int16
		Get
			Return Me.m_iSprNr
		End Get
		Set(ByVal value As Int16)
			Me.m_iSprNr = value
		End Set
	End Property

	Public Property iFeldSeite() As Int16
		Get
			Return Me.m_iFeldSeite
		End Get
		Set(ByVal value As Int16)
			Me.m_iFeldSeite = value
		End Set
	End Property

	Public Property iEinl() As Int16()
		Get
			Return Me.m_iEinl
		End Get
		Set(ByVal value As Int16())
			If value Is Nothing Then
				Throw New ArgumentNullException("value")
			End If
			If Me.m_iEinl.Length <> value.Length Then
				Throw New ArgumentOutOfRangeException("value")
			End If

			Array.Copy(value, Me.m_iEinl, value.Length)
		End Set
	End Property

	Public Property iSchicht() As Int16
		Get
			Return Me.m_iSchicht
		End Get
		Set(ByVal value As Int16)
			Me.m_iSchicht = value
		End Set
	End Property


	''' <summary>
	''' The new instance already owns its own three-element array, so Array.Copy fills it and the
	''' two objects never share storage.
	''' </summary>
	Public Function Clone() As TsprosseMachtEinleger Implements ISimpleCloneable(Of TsprosseMachtEinleger).Clone
		Dim copy As New TsprosseMachtEinleger()

		copy.iSprNr = Me.iSprNr
		copy.iFeldSeite = Me.iFeldSeite
		Array.Copy(Me.iEinl, copy.iEinl, Me.iEinl.Length)
		copy.iSchicht = Me.iSchicht

		Return copy
	End Function
End Class


''' <summary>
''' Record holding three characters, four Int16 values, two Single coordinates and one echtkoord
''' object, with a Clone that copies that object too.
''' </summary>
Public NotInheritable Class Tsprossenfeldseite
	Implements ISimpleCloneable(Of Tsprossenfeldseite)


	Private m_kz As Char
	Private m_typ As Char
	Private m_kurs As Char
	Private m_urseite As Int16
	Private m_ax As Single
	Private m_ay As Single
	Private m_tLicht As echtkoord
	Private m_wptr As Int16
	Private m_ptr As Int16
	Private m_iPtrL As Int16


	Public Sub New()
		MyBase.New()

		' Created here so tLicht is never Nothing; the setter below keeps that true.
		Me.m_tLicht = New echtkoord()
	End Sub

	Public Property kz() As Char
		Get
			Return Me.m_kz
		End Get
		Set(ByVal value As Char)
			Me.m_kz = value
		End Set
	End Property

	Public Property typ() As Char
		Get
			Return Me.m_typ
		End Get
		Set(ByVal value As Char)
			Me.m_typ = value
		End Set
	End Property

	Public Property kurs() As Char
		Get
			Return Me.m_kurs
		End Get
		Set(ByVal value As Char)
			Me.m_kurs = value
		End Set
	End Property

	Public Property urseite() As Int16
		Get
			Return Me.m_urseite
		End Get
		Set(ByVal value As Int16)
			Me.m_urseite = value
		End Set
	End Property

	Public Property ax() As Single
		Get
			Return Me.m_ax
		End Get
		Set(ByVal value As Single)
			Me.m_ax = value
		End Set
	End Property

	Public Property ay() As Single
		Get
			Return Me.m_ay
		End Get
		Set(ByVal value As Single)
			Me.m_ay = value
		End Set
	End Property

	Public Property tLicht() As echtkoord
		Get
			Return Me.m_tLicht
		End Get
		Set(ByVal value As echtkoord)
			If value Is Nothing Then
				Throw New ArgumentNullException("value")
			End If

			' Stores the caller's object by reference, so it stays shared until Clone replaces it
			' with tLicht.Clone().
			Me.m_tLicht = value
		End Set
	End Property

	Public Property wptr() As Int16
		Get
			Return Me.m_wptr
		End Get
		Set(ByVal value As Int16)
			Me.m_wptr = value
		End Set
	End Property

	Public Property ptr() As Int16
		Get
			Return Me.m_ptr
		End Get
		Set(ByVal value As Int16)
			Me.m_ptr = value
		End Set
	End Property

	Public Property iPtrL() As Int16
		Get
			Return Me.m_iPtrL
		End Get
		Set(ByVal value As Int16)
			Me.m_iPtrL = value
		End Set
	End Property


	''' <summary>
	''' Scalars are copied by value. tLicht is cloned so the copy does not share the coordinate
	''' object with the original.
	''' </summary>
	Public Function Clone() As Tsprossenfeldseite Implements ISimpleCloneable(Of Tsprossenfeldseite).Clone
		Dim copy As New Tsprossenfeldseite()

		copy.kz = Me.kz
		copy.typ = Me.typ
		copy.kurs = Me.kurs
		copy.urseite = Me.urseite
		copy.ax = Me.ax
		copy.ay = Me.ay
		copy.tLicht = Me.tLicht.Clone()
		copy.wptr = Me.wptr
		copy.ptr = Me.ptr
		copy.iPtrL = Me.iPtrL

		Return copy
	End Function
End Class


''' <summary>
''' Record holding two characters, three Int16 values, a five-character FixedString and one
''' echtkoord object, with a Clone that copies the nested objects too.
''' </summary>
Public NotInheritable Class Tsprossenfeldueberblick
	Implements ISimpleCloneable(Of Tsprossenfeldueberblick)


	Private m_kz As Char
	Private m_sMerkKz As Char
	Private m_fptr As Int16
	Private m_wptr As Int16
	Private m_rptr As Int16
	Private m_uf As FixedString
	Private m_maus As echtkoord


	Public Sub New()
		MyBase.New()

		' The width of 5 is kept by the uf setter, which rebuilds any assigned string at this
		' length.
		Me.m_uf = New FixedString(5)
		Me.m_maus = New echtkoord()
	End Sub

	Public Property kz() As Char
		Get
			Return Me.m_kz
		End Get
		Set(ByVal value As Char)
			Me.m_kz = value
		End Set
	End Property

	Public Property sMerkKz() As Char
		Get
			Return Me.m_sMerkKz
		End Get
		Set(ByVal value As Char)
			Me.m_sMerkKz = value
		End Set
	End Property

	Public Property fptr() As Int16
		Get
			Return Me.m_fptr
		End Get
		Set(ByVal value As Int16)
			Me.m_fptr = value
		End Set
	End Property

	Public Property wptr() As Int16
		Get
			Return Me.m_wptr
		End Get
		Set(ByVal value As Int16)
			Me.m_wptr = value
		End Set
	End Property

	Public Property rptr() As Int16
		Get
			Return Me.m_rptr
		End Get
		Set(ByVal value As Int16)
			Me.m_rptr = value
		End Set
	End Property

	Public Property uf() As FixedString
		Get
			Return Me.m_uf
		End Get
		Set(ByVal value As FixedString)
			If value Is Nothing Then
				Throw New ArgumentNullException("value")
			End If

			Me.m_uf = New FixedString(Me.m_uf.Length, value)
		End Set
	End Property

	Public Property maus() As echtkoord
		Get
			Return Me.m_maus
		End Get
		Set(ByVal value As echtkoord)
			If value Is Nothing Then
				Throw New ArgumentNullException("value")
			End If

			' Stored by reference like tLicht above; only Clone makes an independent copy of it.
			Me.m_maus = value
		End Set
	End Property


	''' <summary>
	''' Both nested objects are cloned before assignment, so the copy shares neither the string nor
	''' the coordinate with the original.
	''' </summary>
	Public Function Clone() As Tsprossenfeldueberblick Implements ISimpleCloneable(Of Tsprossenfeldueberblick).Clone
		Dim copy As New Tsprossenfeldueberblick

		copy.kz = Me.kz
		copy.sMerkKz = Me.sMerkKz
		copy.fptr = Me.fptr
		copy.wptr = Me.wptr
		copy.rptr = Me.rptr
		copy.uf = Me.uf.Clone()
		copy.maus = Me.maus.Clone()

		Return copy
	End Function
End Class


''' <summary>
''' Serializable record with one 20-character FixedString, a Single and two Int16 values. It follows
''' the same SizeOf, Serialize and Deserialize pattern as TSprosseAluSteg, with its own field order.
''' </summary>
Public NotInheritable Class TSprossenHalter
	Implements ISimpleCloneable(Of TSprossenHalter), ITransformable


	Private m_sArtNr As FixedString

	Private m_ePreis As Single

	Private m_iStckLfm As Int16
	Private m_iStckGes As Int16

	Private Const s_Version As Int32 = 1


	Public Sub New()

		Me.m_sArtNr = New FixedString(20)
	End Sub

	''' <summary>
	''' Chains to New() so sArtNr exists at width 20 before Deserialize reads into it.
	''' </summary>
	Public Sub New(ByVal transformation As Byte())
		Me.New()

		Me.Deserialize(transformation)
	End Sub

	Public Property sArtNr() As FixedString
		Get
			Return Me.m_sArtNr
		End Get
		Set(value As FixedString)
			If value Is Nothing Then
				Throw New ArgumentNullException("value")
			End If

			Me.m_sArtNr = New FixedString(Me.m_sArtNr.Length, value)
		End Set
	End Property

	Public Property ePreis() As Single
		Get
			Return Me.m_ePreis
		End Get
		Set(ByVal value As Single)
			Me.m_ePreis = value
		End Set
	End Property

	Public Property iStckLfm() As Int16
		Get
			Return Me.m_iStckLfm
		End Get
		Set(ByVal value As Int16)
			Me.m_iStckLfm = value
		End Set
	End Property

	Public Property iStckGes() As Int16
		Get
			Return Me.m_iStckGes
		End Get
		Set(ByVal value As Int16)
			Me.m_iStckGes = value
		End Set
	End Property


#Region "Implementation of ITransformable"
	Public ReadOnly Property Version() As Integer Implements ITransformable.Version
		Get
			Return s_Version
		End Get
	End Property

	''' <summary>
	''' Reads sArtNr, ePreis, iStckLfm and iStckGes in that order, matching Serialize. Changing the
	''' order breaks reading bytes written by the current layout.
	''' </summary>
	Public Sub Deserialize(ByVal transformation As Byte()) Implements ITransformable.Deserialize
		Dim stream As ArchiveStream = Nothing

		Try
			stream = New ArchiveStream(transformation)
			Utility.Deserialize(stream, Me.sArtNr)
			Utility.Deserialize(stream, Me.ePreis)
			Utility.Deserialize(stream, Me.iStckLfm)
			Utility.Deserialize(stream, Me.iStckGes)
		Finally
			If (stream IsNot Nothing) Then
				stream.Flush()
				stream.Close()
				stream = Nothing
			End If
		End Try
	End Sub
#End Region

	Public Function Clone() As TSprossenHalter Implements ISimpleCloneable(Of TSprossenHalter).Clone
		Dim copy As New TSprossenHalter()

		copy.sArtNr = Me.sArtNr.Clone()
		copy.ePreis = Me.ePreis
		copy.iStckLfm = Me.iStckLfm
		copy.iStckGes = Me.iStckGes

		Return copy
	End Function

	''' <summary>
	''' Sums the four field sizes. Serialize uses this total as the stream size, so it must cover
	''' exactly the fields Serialize writes.
	''' </summary>
	Public Function SizeOf() As Integer Implements ITransformable.SizeOf
		Dim size As Integer = 0

		size += Utility.SizeOf(Me.sArtNr)
		size += Utility.SizeOf(Me.ePreis)
		size += Utility.SizeOf(Me.iStckLfm)
		size += Utility.SizeOf(Me.iStckGes)

		Return size
	End Function

	''' <summary>
	''' Writes the same four fields in the order Deserialize reads them, then returns the stream
	''' contents as a new array.
	''' </summary>
	Public Function Serialize() As Byte() Implements ITransformable.Serialize
		Dim stream As ArchiveStream = Nothing
		Dim result As Byte() = Nothing

		Try
			stream = New ArchiveStream(Me.SizeOf())
			stream.WriteBytes(Utility.Serialize(Me.sArtNr))
			stream.WriteBytes(Utility.Serialize(Me.ePreis))
			stream.WriteBytes(Utility.Serialize(Me.iStckLfm))
			stream.WriteBytes(Utility.Serialize(Me.iStckGes))
			result = stream.ToArray()
		Finally
			If (stream IsNot Nothing) Then
				stream.Flush()
				stream.Close()
				stream = Nothing
			End If
		End Try

		Return result
	End Function
End Class


''' <summary>
''' Serializable record with two Single values and no strings or arrays; it follows the same pattern
''' as the two records above.
''' </summary>
Public NotInheritable Class TSprosseProBlock
	Implements ISimpleCloneable(Of TSprosseProBlock), ITransformable


	Private m_eBreite As Single
	Private m_eXY As Single

	Private Const s_Version As Int32 = 1


	''' <summary>
	''' Nothing needs allocating, since both fields are value types that start at 0.
	''' </summary>
	Public Sub New()
	End Sub

	Public Sub New(ByVal transformation As Byte())
		Me.New()

		Me.Deserialize(transformation)
	End Sub

	Public Property eBreite() As Single
		Get
			Return Me.m_eBreite
		End Get
		Set(ByVal value As Single)
			Me.m_eBreite = value
		End Set
	End Property

	Public Property eXY() As Single
		Get
			Return Me.m_eXY
		End Get
		Set(ByVal value As Single)
			Me.m_eXY = value
		End Set
	End Property


#Region "Implementation of ITransformable"
	Public ReadOnly Property Version() As Integer Implements ITransformable.Version
		Get
			Return s_Version
		End Get
	End Property

	''' <summary>
	''' Reads eBreite and then eXY, the same order Serialize writes them. The stream is closed in
	''' Finally even if a read throws.
	''' </summary>
	Public Sub Deserialize(ByVal transformation As Byte()) Implements ITransformable.Deserialize
		Dim stream As ArchiveStream = Nothing

		Try
			stream = New ArchiveStream(transformation)
			Utility.Deserialize(stream, Me.eBreite)
			Utility.Deserialize(stream, Me.eXY)
		Finally
			If (stream IsNot Nothing) Then
				stream.Flush()
				stream.Close()
				stream = Nothing
			End If
		End Try
	End Sub
#End Region

	Public Function Clone() As TSprosseProBlock Implements ISimpleCloneable(Of TSprosseProBlock).Clone
		Dim copy As New TSprosseProBlock()

		copy.eBreite = Me.eBreite
		copy.eXY = Me.eXY

		Return copy
	End Function

	Public Function SizeOf() As Integer Implements ITransformable.SizeOf
		Dim size As Integer = 0

		size += Utility.SizeOf(Me.eBreite)
		size += Utility.SizeOf(Me.eXY)

		Return size
	End Function

	''' <summary>
	''' The output holds just the two Single fields, sized by SizeOf.
	''' </summary>
	Public Function Serialize() As Byte() Implements ITransformable.Serialize
		Dim stream As ArchiveStream = Nothing
		Dim result As Byte() = Nothing

		Try
			stream = New ArchiveStream(Me.SizeOf())
			stream.WriteBytes(Utility.Serialize(Me.eBreite))
			stream.WriteBytes(Utility.Serialize(Me.eXY))
			result = stream.ToArray()
		Finally
			If (stream IsNot Nothing) Then
				stream.Flush()
				stream.Close()
				stream = Nothing
			End If
		End Try

		Return result
	End Function
End Class


''' <summary>
''' Record with a flag, an eight-element Int16 array, two Int16 counters and a two-element array of
''' echtkoord, with a Clone that fills the copy's own arrays.
''' </summary>
Public NotInheritable Class TsprosseTeiltEinleger
	Implements ISimpleCloneable(Of TsprosseTeiltEinleger)


	Private m_bBelegt As Boolean
	Private m_iId As Int16()
	Private m_iAnzDurch As Int16
	Private m_iIdxSpr As Int16
	Private m_tKoord As echtkoord()


	Public Sub New()
		MyBase.New()

		' New Int16(7) gives eight elements (0 to 7) and New echtkoord(1) gives two. The length
		' checks in the setters hold both arrays to these sizes.
		Me.m_iId = New Int16(7) {}
		Me.m_tKoord = New echtkoord(1) {}

		Utility.Initialize(Me.iId, CType(0, Int16))
		Utility.Initialize(Of echtkoord)(Me.tKoord)
	End Sub

	Public Property bBelegt() As Boolean
		Get
			Return Me.m_bBelegt
		End Get
		Set(ByVal value As Boolean)
			Me.m_bBelegt = value
		End Set
	End Property

	Public Property iId() As Int16()
		Get
			Return Me.m_iId
		End Get
		Set(ByVal value As Int16())
			If value Is Nothing Then
				Throw New ArgumentNullException("value")
			End If
			If Me.m_iId.Length <> value.Length Then
				Throw New ArgumentOutOfRangeException("value")
			End If

			Array.Copy(value, Me.m_iId, value.Length)
		End Set
	End Property

	Public Property iAnzDurch() As Int16
		Get
			Return Me.m_iAnzDurch
		End Get
		Set(ByVal value As Int16)
			Me.m_iAnzDurch = value
		End Set
	End Property

	Public Property iIdxSpr() As Int16
		Get
			Return Me.m_iIdxSpr
		End Get
		Set(ByVal value As Int16)
			Me.m_iIdxSpr = value
		End Set
	End Property

	Public Property tKoord() As echtkoord()
		Get
			Return Me.m_tKoord
		End Get
		Set(ByVal value As echtkoord())
			If value Is Nothing Then
				Throw New ArgumentNullException("value")
			End If
			If Me.m_tKoord.Length <> value.Length Then
				Throw New ArgumentOutOfRangeException("value")
			End If

			' Array.Copy copies echtkoord references, so after this setter the elements are shared
			' with the caller's array.
			Array.Copy(value, Me.m_tKoord, value.Length)
		End Set
	End Property


	''' <summary>
	''' iId is copied value by value into the copy's own array. tKoord goes through Utility.Clone
	''' into the copy's existing two-element array rather than through the reference-copying setter.
	''' </summary>
	Public Function Clone() As TsprosseTeiltEinleger Implements ISimpleCloneable(Of TsprosseTeiltEinleger).Clone
		Dim copy As New TsprosseTeiltEinleger()

		copy.bBelegt = Me.bBelegt
		Array.Copy(Me.iId, copy.iId, Me.iId.Length)
		copy.iAnzDurch = Me.iAnzDurch
		copy.iIdxSpr = Me.iIdxSpr
		Utility.Clone(Of echtkoord)(Me.tKoord, copy.tKoord)

		Return copy
	End Function
End Class


End Namespace
