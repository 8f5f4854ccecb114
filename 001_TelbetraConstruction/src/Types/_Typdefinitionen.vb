' Defines serializable record classes for mask and file records, each exposing its values as
' properties marked for data-contract serialization and implementing ISimpleCloneable with a Clone
' that builds a fresh instance and sets every property. Fixed-length array members live in
' privately owned backing arrays whose sizes come from field initializers and again from an
' OnDeserializing callback. Their setters never replace the array; they copy the incoming values
' into it and reject Nothing or any array of a different total length. Reference members such as
' echtkoord values are checked for Nothing on set, and Clone copies arrays element by element and
' echtkoord values through their own Clone, so a copy never shares an array with its source.
' Constructors hand each backing array to Utility.Initialize with a zero or False value after the
' field initializers have run.
Option Explicit On
Option Infer Off
Option Strict On

Imports Telbetra.Framework.ApplicationServices
Imports System.Runtime.Serialization

Namespace Types

#Region "MAKimp/MAKmodels.bas"
	''' <summary>
	'''   Zusatz-Rec (auch fuer Zusatzhobel etc. als Tmkzusatz2punkte verwendbar)
	'''   sowie Massrechner-Typen
	''' </summary>
	<DataContract()>
	Public NotInheritable Class TMKzusatz2punkte
		Implements ISimpleCloneable(Of TMKzusatz2punkte)

		''' <summary>
		''' Data-contract deserialization creates the object without running the constructor or
		''' field initializers, so the backing arrays would still be Nothing when the eX and eVs
		''' setters run. This callback fires before any member is assigned and allocates
		''' four-element arrays (upper bound 4 - 1 = 3), so the setters' length check and Array.Copy
		''' have a target.
		''' </summary>
		<OnDeserializing()>
		Private Sub InitializeArrays(ByVal context As StreamingContext)
			Me.m_eX = New Single(4 - 1) {}
			Me.m_eVs = New Single(4 - 1) {}
		End Sub

		''' <summary>
		''' Runs after the field initializers, so eX and eVs already return allocated four-element
		''' arrays when they are passed to Utility.Initialize with a Single zero.
		''' </summary>
		Public Sub New()
			Utility.Initialize(Me.eX, 0!)
			Utility.Initialize(Me.eVs, 0!)
		End Sub

		<DataMember()>
		Public Property iSatzart As Int16
		<DataMember()>
		Public Property iLgType As Int16
		''' <summary>
		''' The getter hands out the live backing array, so writing an element such as eX(2) = 1.5
		''' changes this record directly, while assigning the whole property copies values instead
		''' of replacing the array.
		''' </summary>
		<DataMember()>
		Public Property eX() As Single()
			Get
				Return Me.m_eX
			End Get
			Set(ByVal value As Single())
				' Nothing is refused because the setter keeps the existing backing array and only
				' overwrites its contents.
				If value Is Nothing Then
					Throw New ArgumentNullException("value")

				ElseIf Me.m_eX.Length <> value.Length Then
					' Only an array of exactly the same length passes: a three- or five-element
					' array throws here, so the record keeps four X values.
					Throw New ArgumentOutOfRangeException("value")
				End If

				' Copies element by element into the existing array, so the caller's array stays
				' independent: changing it afterwards does not affect the stored values.
				Array.Copy(value, Me.m_eX, value.Length)
			End Set
		End Property
		''' <summary>
		''' Follows the same copy-in rules as eX: the length must be 4, and the setter does not
		''' replace the stored array object.
		''' </summary>
		<DataMember()>
		Public Property eVs As Single()
			Get
				Return Me.m_eVs
			End Get
			Set(value As Single())
				If value Is Nothing Then
					Throw New ArgumentNullException("value")

				ElseIf Me.m_eVs.Length <> value.Length Then
					Throw New ArgumentOutOfRangeException("value")
				End If

				Array.Copy(value, Me.m_eVs, value.Length)
			End Set
		End Property
		<DataMember()>
		Public Property eRadius As Single
		<DataMember()>
		Public Property eMpx As Single
		<DataMember()>
		Public Property eMpy As Single
		<DataMember()>
		Public Property iSchicht As Int16
		<DataMember()>
		Public Property lLSPnr As Int32

		Private m_iSatzart As Int16
		Private m_iLgType As Int16
		''' <summary>
		''' The field initializer sizes the array for normal construction, and the OnDeserializing
		''' callback repeats the same size, so both must change together if the number of values
		''' changes.
		''' </summary>
		Private m_eX() As Single = New Single(4 - 1) {}
		Private m_eVs() As Single = New Single(4 - 1) {}
		Private m_eRadius As Single
		Private m_eMpx As Single
		Private m_eMpy As Single
		Private m_iSchicht As Int16
		Private m_lLSPnr As Int32

		''' <summary>
		''' Builds a fresh instance, whose own arrays already exist from its field initializers,
		''' then assigns scalars and copies arrays with Array.Copy so the clone and the source hold
		''' separate arrays.
		''' </summary>
		Public Function Clone() As TMKzusatz2punkte Implements ISimpleCloneable(Of TMKzusatz2punkte).Clone
			Dim sTarget As New TMKzusatz2punkte

			sTarget.iSatzart = Me.iSatzart
			sTarget.iLgType = Me.iLgType
			' The length comes from the source; both arrays have four elements, so all of them are
			' written straight into the clone's own array.
			Array.Copy(Me.eX, sTarget.eX, Me.eX.Length)
			Array.Copy(Me.eVs, sTarget.eVs, Me.eVs.Length)
			sTarget.eRadius = Me.eRadius
			sTarget.eMpx = Me.eMpx
			sTarget.eMpy = Me.eMpy
			sTarget.iSchicht = Me.iSchicht
			sTarget.lLSPnr = Me.lLSPnr

			Return sTarget
		End Function

	End Class

	''' <summary>
	'''   '1'-Rec-Typen fuer Einstiegsmaske
	''' </summary>
	<DataContract()>
	Public NotInheritable Class TMKlaengsKontur
		Implements ISimpleCloneable(Of TMKlaengsKontur)

		''' <summary>
		''' Same role as in TMKzusatz2punkte: it restores the two four-element arrays that
		''' deserialization would otherwise leave as Nothing before the eX and eVs setters copy into
		''' them.
		''' </summary>
		<OnDeserializing()>
		Private Sub InitializeArrays(ByVal context As StreamingContext)
			Me.m_eX = New Single(4 - 1) {}
			Me.m_eVs = New Single(4 - 1) {}
		End Sub

		Public Sub New()
			Utility.Initialize(Me.eX, 0!)
			Utility.Initialize(Me.eVs, 0!)
		End Sub

		<DataMember()>
		Public Property iSatzart As Int16

		<DataMember()>
		Public Property eX As Single()
			Get
				Return Me.m_eX
			End Get
			Set(value As Single())
				If value Is Nothing Then
					Throw New ArgumentNullException("value")

				ElseIf Me.m_eX.Length <> value.Length Then
					Throw New ArgumentOutOfRangeException("value")
				End If

				Array.Copy(value, Me.m_eX, value.Length)
			End Set
		End Property
		<DataMember()>
		Public Property eVs As Single()
			Get
				Return Me.m_eVs
			End Get
			Set(value As Single())
				If value Is Nothing Then
					Throw New ArgumentNullException("value")

				ElseIf Me.m_eVs.Length <> value.Length Then
					Throw New ArgumentOutOfRangeException("value")
				End If

				Array.Copy(value, Me.m_eVs, value.Length)
			End Set
		End Property
		<DataMember()>
		Public Property eRadius As Single
		<DataMember()>
		Public Property eMpx As Single
		<DataMember()>
		Public Property eMpy As Single
		<DataMember()>
		Public Property iDrehRichtung As Int16
		<DataMember()>
		Public Property iArtSeite As Int16
		''' <summary>
		''' The string is stored by reference, which is enough because strings cannot be changed in
		''' place; Nothing is refused with an ArgumentNullException.
		''' </summary>
		<DataMember()>
		Public Property sEndprofil As String
			Get
				Return Me.m_sEndProfil
			End Get
			Set(value As String)
				If value Is Nothing Then
					Throw New ArgumentNullException("value")

				End If

				Me.m_sEndProfil = value
			End Set
		End Property

		Private m_iSatzart As Int16
		Private m_eX() As Single = New Single(4 - 1) {}
		Private m_eVs() As Single = New Single(4 - 1) {}
		Private m_eRadius As Single
		Private m_eMpx As Single
		Private m_eMpy As Single
		Private m_iDrehRichtung As Int16
		Private m_iArtSeite As Int16
		''' <summary>
		''' A constructed record starts with an empty end profile from this initializer; during
		''' deserialization the value arrives through the sEndprofil setter instead.
		''' </summary>
		Private m_sEndProfil As String = String.Empty

		''' <summary>
		''' Only the two arrays need element copies; the string and the value-type members are
		''' carried over by plain assignment.
		''' </summary>
		Public Function Clone() As TMKlaengsKontur Implements ISimpleCloneable(Of TMKlaengsKontur).Clone
			Dim sTarget As New TMKlaengsKontur

			sTarget.iSatzart = Me.iSatzart
			Array.Copy(Me.eX, sTarget.eX, Me.eX.Length)
			Array.Copy(Me.eVs, sTarget.eVs, Me.eVs.Length)
			sTarget.eRadius = Me.eRadius
			sTarget.eMpx = Me.eMpx
			sTarget.eMpy = Me.eMpy
			sTarget.iDrehRichtung = Me.iDrehRichtung
			sTarget.iArtSeite = Me.iArtSeite
			sTarget.sEndprofil = Me.sEndprofil

			Return sTarget
		End Function
	End Class

	''' <summary>
	'''   '5'-Rec-Typen fuer Zusatzhobel-Maske
	''' </summary>
	<DataContract()>
	Public NotInheritable Class TMKzusatzhobel
		Implements ISimpleCloneable(Of TMKzusatzhobel)

		''' <summary>
		''' Allocates eX and eVs before deserialized values arrive. These sizes must match the field
		''' initializers below, or the setters would reject data written from a constructed instance
		''' because of the length mismatch.
		''' </summary>
		<OnDeserializing()>
		Private Sub InitializeArrays(ByVal context As StreamingContext)
			Me.m_eX = New Single(4 - 1) {}
			Me.m_eVs = New Single(4 - 1) {}
		End Sub

		Public Sub New()
			Utility.Initialize(Me.eX, 0!)
			Utility.Initialize(Me.eVs, 0!)
		End Sub

		<DataMember()>
		Public Property iSatzart As Int16

		<DataMember()>
		Public Property eX As Single()
			Get
				Return Me.m_eX
			End Get
			Set(value As Single())
				If value Is Nothing Then
					Throw New ArgumentNullException("value")

				ElseIf Me.m_eX.Length <> value.Length Then
					Throw New ArgumentOutOfRangeException("value")
				End If

				Array.Copy(value, Me.m_eX, value.Length)
			End Set
		End Property
		<DataMember()>
		Public Property eVs As Single()
			Get
				Return Me.m_eVs
			End Get
			Set(value As Single())
				If value Is Nothing Then
					Throw New ArgumentNullException("value")

				ElseIf Me.m_eVs.Length <> value.Length Then
					Throw New ArgumentOutOfRangeException("value")
				End If

				Array.Copy(value, Me.m_eVs, value.Length)
			End Set
		End Property
		<DataMember()>
		Public Property eRadius As Single
		<DataMember()>
		Public Property eMpx As Single
		<DataMember()>
		Public Property eMpy As Single
		<DataMember()>
		Public Property iDrehRichtung As Int16
		<DataMember()>
		Public Property iArtSeite As Int16

		Private m_iSatzart As Int16
		Private m_eX() As Single = New Single(4 - 1) {}
		Private m_eVs() As Single = New Single(4 - 1) {}
		Private m_eRadius As Single
		Private m_eMpx As Single
		Private m_eMpy As Single
		Private m_iDrehRichtung As Int16
		Private m_iArtSeite As Int16

		''' <summary>
		''' Same field set as TMKlaengsKontur without sEndprofil; all eight properties are carried
		''' over.
		''' </summary>
		Public Function Clone() As TMKzusatzhobel Implements ISimpleCloneable(Of TMKzusatzhobel).Clone
			Dim sTarget As New TMKzusatzhobel

			sTarget.iSatzart = Me.iSatzart
			Array.Copy(Me.eX, sTarget.eX, Me.eX.Length)
			Array.Copy(Me.eVs, sTarget.eVs, Me.eVs.Length)
			sTarget.eRadius = Me.eRadius
			sTarget.eMpx = Me.eMpx
			sTarget.eMpy = Me.eMpy
			sTarget.iDrehRichtung = Me.iDrehRichtung
			sTarget.iArtSeite = Me.iArtSeite

			Return sTarget
		End Function
	End Class

	''' <summary>
	'''   '4'-Rec-Typen fuer Zusatzindex-Maske
	''' </summary>
	<DataContract()>
	Public NotInheritable Class TMKzusatzindex
		Implements ISimpleCloneable(Of TMKzusatzindex)

		''' <summary>
		''' Only the three arrays are reallocated here; the echtkoord members need no slot prepared
		''' because their setters replace the reference with the deserialized object.
		''' </summary>
		<OnDeserializing()>
		Private Sub InitializeArrays(ByVal context As StreamingContext)
			Me.m_eOffsetKetteX = New Single(2 - 1) {}
			Me.m_eOffsetKetteY = New Single(2 - 1) {}
			' Two by two gives a total Length of 4, which is the count the eOfw setter compares
			' against.
			Me.m_eOfw = New Single(2 - 1, 2 - 1) {}
		End Sub

		''' <summary>
		''' A Single zero is passed for all three arrays, including the two-dimensional eOfw.
		''' </summary>
		Public Sub New()
			Utility.Initialize(Me.eOffsetKetteX, 0!)
			Utility.Initialize(Me.eOffsetKetteY, 0!)
			Utility.Initialize(Me.eOfw, 0!)
		End Sub

		<DataMember()>
		Public Property iSatzart As Int16
		<DataMember()>
		Public Property iIdxOben As Int16
		''' <summary>
		''' Unlike the array properties, this setter keeps the caller's object itself, so the record
		''' and the caller refer to the same echtkoord; Clone avoids that sharing by cloning it.
		''' </summary>
		<DataMember()>
		Public Property tNorm As echtkoord
			Get
				Return Me.m_tNorm
			End Get
			Set(value As echtkoord)
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If

				Me.m_tNorm = value
			End Set
		End Property
		''' <summary>
		''' Same reference-storing rule and Nothing check as tNorm.
		''' </summary>
		<DataMember()>
		Public Property tUmh As echtkoord
			Get
				Return Me.m_tUmh
			End Get
			Set(value As echtkoord)
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If

				Me.m_tUmh = value
			End Set
		End Property
		''' <summary>
		''' Holds two values, so a caller must pass exactly two elements; eOffsetKetteY below
		''' follows the same rule.
		''' </summary>
		<DataMember()>
		Public Property eOffsetKetteX As Single()
			Get
				Return Me.m_eOffsetKetteX
			End Get
			Set(value As Single())
				If value Is Nothing Then
					Throw New ArgumentNullException("value")

				ElseIf Me.m_eOffsetKetteX.Length <> value.Length Then
					Throw New ArgumentOutOfRangeException("value")
				End If

				Array.Copy(value, Me.m_eOffsetKetteX, value.Length)
			End Set
		End Property
		<DataMember()>
		Public Property eOffsetKetteY As Single()
			Get
				Return Me.m_eOffsetKetteY
			End Get
			Set(value As Single())
				If value Is Nothing Then
					Throw New ArgumentNullException("value")

				ElseIf Me.m_eOffsetKetteY.Length <> value.Length Then
					Throw New ArgumentOutOfRangeException("value")
				End If

				Array.Copy(value, Me.m_eOffsetKetteY, value.Length)
			End Set
		End Property
		<DataMember()>
		Public Property eMpx As Single
		<DataMember()>
		Public Property eMpy As Single
		<DataMember()>
		Public Property eRadius As Single
		''' <summary>
		''' Only the total Length is compared, so any two-dimensional array with four cells passes,
		''' and Array.Copy fills eOfw in row-major order: the elements of a 1 x 4 input land at
		''' (0,0), (0,1), (1,0) and (1,1).
		''' </summary>
		<DataMember()>
		Public Property eOfw As Single(,)
			Get
				Return Me.m_eOfw
			End Get
			Set(value As Single(,))
				If value Is Nothing Then
					Throw New ArgumentNullException("value")

				ElseIf Me.m_eOfw.Length <> value.Length Then
					Throw New ArgumentOutOfRangeException("value")
				End If

				Array.Copy(value, Me.m_eOfw, value.Length)
			End Set
		End Property
		<DataMember()>
		Public Property iDrehRichtung As Int16

		Private m_iSatzart As Int16
		Private m_iIdxOben As Int16
		''' <summary>
		''' Each new record gets its own echtkoord objects, so tNorm and tUmh are not Nothing before
		''' anything is assigned.
		''' </summary>
		Private m_tNorm As New echtkoord
		Private m_tUmh As New echtkoord
		Private m_eOffsetKetteX() As Single = New Single(2 - 1) {}
		Private m_eOffsetKetteY() As Single = New Single(2 - 1) {}
		Private m_eMpx As Single
		Private m_eMpy As Single
		Private m_eRadius As Single
		Private m_eOfw(2 - 1, 2 - 1) As Single
		Private m_iDrehRichtung As Int16

		Public Function Clone() As TMKzusatzindex Implements ISimpleCloneable(Of TMKzusatzindex).Clone
			Dim sTarget As New TMKzusatzindex

			sTarget.iSatzart = Me.iSatzart
			sTarget.iIdxOben = Me.iIdxOben
			' echtkoord.Clone gives the copy its own coordinate objects; assigning Me.tNorm
			' directly would leave both records pointing at the same object.
			sTarget.tNorm = Me.tNorm.Clone
			sTarget.tUmh = Me.tUmh.Clone
			Array.Copy(Me.eOffsetKetteX, sTarget.eOffsetKetteX, Me.eOffsetKetteX.Length)
			Array.Copy(Me.eOffsetKetteY, sTarget.eOffsetKetteY, Me.eOffsetKetteY.Length)
			sTarget.eMpx = Me.eMpx
			sTarget.eMpy = Me.eMpy
			sTarget.eRadius = Me.eRadius
			' Array.Copy with the total Length copies all four cells of the two-dimensional array
			' in one call.
			Array.Copy(Me.eOfw, sTarget.eOfw, Me.eOfw.Length)
			sTarget.iDrehRichtung = Me.iDrehRichtung

			Return sTarget
		End Function
	End Class

	''' <summary>
	'''   '3'-Rec-Typen fuer Zusatzlicht-Maske
	''' </summary>
	<DataContract()>
	Public NotInheritable Class TMKzusatzlicht
		Implements ISimpleCloneable(Of TMKzusatzlicht)

		''' <summary>
		''' Reallocates the four-element eX and eVs arrays for deserialization, the same way as the
		''' other contour records.
		''' </summary>
		<OnDeserializing()>
		Private Sub InitializeArrays(ByVal context As StreamingContext)
			Me.m_eX = New Single(4 - 1) {}
			Me.m_eVs = New Single(4 - 1) {}
		End Sub

		Public Sub New()
			Utility.Initialize(Me.eX, 0!)
			Utility.Initialize(Me.eVs, 0!)
		End Sub

		<DataMember()>
		Public Property iSatzart As Int16

		<DataMember()>
		Public Property eX As Single()
			Get
				Return Me.m_eX
			End Get
			Set(value As Single())
				If value Is Nothing Then
					Throw New ArgumentNullException("value")

				ElseIf Me.m_eX.Length <> value.Length Then
					Throw New ArgumentOutOfRangeException("value")
				End If

				Array.Copy(value, Me.m_eX, value.Length)
			End Set
		End Property
		<DataMember()>
		Public Property eVs As Single()
			Get
				Return Me.m_eVs
			End Get
			Set(value As Single())
				If value Is Nothing Then
					Throw New ArgumentNullException("value")

				ElseIf Me.m_eVs.Length <> value.Length Then
					Throw New ArgumentOutOfRangeException("value")
				End If

				Array.Copy(value, Me.m_eVs, value.Length)
			End Set
		End Property
		<DataMember()>
		Public Property eRadius As Single
		<DataMember()>
		Public Property eMpx As Single
		<DataMember()>
		Public Property eMpy As Single
		<DataMember()>
		Public Property eZapfen As Single
		<DataMember()>
		Public Property iDrehRichtung As Int16
		<DataMember()>
		Public Property iArtSeite As Int16

		Private m_iSatzart As Int16
		Private m_eX() As Single = New Single(4 - 1) {}
		Private m_eVs() As Single = New Single(4 - 1) {}
		Private m_eRadius As Single
		Private m_eMpx As Single
		Private m_eMpy As Single
		Private m_eZapfen As Single
		Private m_iDrehRichtung As Int16
		Private m_iArtSeite As Int16

		''' <summary>
		''' Carries over all nine properties; eZapfen is the member that sets this record apart from
		''' TMKzusatzhobel.
		''' </summary>
		Public Function Clone() As TMKzusatzlicht Implements ISimpleCloneable(Of TMKzusatzlicht).Clone
			Dim sTarget As New TMKzusatzlicht

			sTarget.iSatzart = Me.iSatzart
			Array.Copy(Me.eX, sTarget.eX, Me.eX.Length)
			Array.Copy(Me.eVs, sTarget.eVs, Me.eVs.Length)
			sTarget.eRadius = Me.eRadius
			sTarget.eMpx = Me.eMpx
			sTarget.eMpy = Me.eMpy
			sTarget.eZapfen = Me.eZapfen
			sTarget.iDrehRichtung = Me.iDrehRichtung
			sTarget.iArtSeite = Me.iArtSeite

			Return sTarget
		End Function

	End Class

	''' <summary>
	'''   '2'-Rec-Typen fuer Zusatzsegment-Maske
	''' </summary>
	<DataContract()>
	Public NotInheritable Class TMKzusatzsegment
		Implements ISimpleCloneable(Of TMKzusatzsegment)

		''' <summary>
		''' Reallocates three two-by-two arrays and the two-element radius array; each size must
		''' equal its field declaration below so the setters accept serialized data.
		''' </summary>
		<OnDeserializing()>
		Private Sub InitializeArrays(ByVal context As StreamingContext)
			Me.m_eX = New Single(2 - 1, 2 - 1) {}
			Me.m_eVs = New Single(2 - 1, 2 - 1) {}
			Me.m_iNr = New Int16(2 - 1, 2 - 1) {}
			Me.m_eRadius = New Single(2 - 1) {}
		End Sub

		Public Sub New()
			Utility.Initialize(Me.eX, 0!)
			Utility.Initialize(Me.eVs, 0!)
			' iNr is an Int16 array, so it takes the Int16 zero literal 0S rather than the Single
			' literal 0!.
			Utility.Initialize(Me.iNr, 0S)
			Utility.Initialize(Me.eRadius, 0!)
		End Sub

		<DataMember()>
		Public Property iSatzart As Int16

		''' <summary>
		''' Two-dimensional, 2 x 2: the setter checks the total Length of 4 and copies cell by cell
		''' in row-major order.
		''' </summary>
		<DataMember()>
		Public Property eX As Single(,)
			Get
				Return Me.m_eX
			End Get
			Set(value As Single(,))
				If value Is Nothing Then
					Throw New ArgumentNullException("value")

				ElseIf Me.m_eX.Length <> value.Length Then
					Throw New ArgumentOutOfRangeException("value")
				End If

				Array.Copy(value, Me.m_eX, value.Length)
			End Set
		End Property
		<DataMember()>
		Public Property eVs As Single(,)
			Get
				Return Me.m_eVs
			End Get
			Set(value As Single(,))
				If value Is Nothing Then
					Throw New ArgumentNullException("value")

				ElseIf Me.m_eVs.Length <> value.Length Then
					Throw New ArgumentOutOfRangeException("value")
				End If

				Array.Copy(value, Me.m_eVs, value.Length)
			End Set
		End Property
		<DataMember()>
		Public Property eMpx As Single
		<DataMember()>
		Public Property eMpy As Single
		''' <summary>
		''' Here the radius is an array of two values, unlike the other record types, where eRadius
		''' is a single Single.
		''' </summary>
		<DataMember()>
		Public Property eRadius As Single()
			Get
				Return Me.m_eRadius
			End Get
			Set(value As Single())
				If value Is Nothing Then
					Throw New ArgumentNullException("value")

				ElseIf Me.m_eRadius.Length <> value.Length Then
					Throw New ArgumentOutOfRangeException("value")
				End If

				Array.Copy(value, Me.m_eRadius, value.Length)
			End Set
		End Property
		<DataMember()>
		Public Property iNr As Int16(,)
			Get
				Return Me.m_iNr
			End Get
			Set(value As Int16(,))
				If value Is Nothing Then
					Throw New ArgumentNullException("value")

				ElseIf Me.m_iNr.Length <> value.Length Then
					Throw New ArgumentOutOfRangeException("value")
				End If

				Array.Copy(value, Me.m_iNr, value.Length)
			End Set
		End Property
		<DataMember()>
		Public Property iDrehRichtung As Int16
		''' <summary>
		''' A Char value type, so it is copied by assignment and starts as the null character on a
		''' new record.
		''' </summary>
		<DataMember()>
		Public Property sBogenGedreht As Char

		Private m_iSatzart As Int16
		Private m_eX(2 - 1, 2 - 1) As Single
		Private m_eVs(2 - 1, 2 - 1) As Single
		Private m_iNr(2 - 1, 2 - 1) As Int16
		Private m_eMpx As Single
		Private m_eMpy As Single
		Private m_eRadius() As Single = New Single(2 - 1) {}
		Private m_iDrehRichtung As Int16
		Private m_sBogenGedreht As Char

		Public Function Clone() As TMKzusatzsegment Implements ISimpleCloneable(Of TMKzusatzsegment).Clone
			Dim sTarget As New TMKzusatzsegment

			sTarget.iSatzart = Me.iSatzart
			Array.Copy(Me.eX, sTarget.eX, Me.eX.Length)
			Array.Copy(Me.eVs, sTarget.eVs, Me.eVs.Length)
			' iNr is copied like the Single arrays, so the clone gets its own Int16 grid.
			Array.Copy(Me.iNr, sTarget.iNr, Me.iNr.Length)
			sTarget.eMpx = Me.eMpx
			sTarget.eMpy = Me.eMpy
			Array.Copy(Me.eRadius, sTarget.eRadius, Me.eRadius.Length)
			sTarget.iDrehRichtung = Me.iDrehRichtung
			sTarget.sBogenGedreht = Me.sBogenGedreht

			Return sTarget
		End Function

	End Class

	''' <summary>
	'''   '4'-Rec-Typen fuer Zusatzzaehler-Maske
	''' </summary>
	<DataContract()>
	Public NotInheritable Class TMKzusatzzaehler
		Implements ISimpleCloneable(Of TMKzusatzzaehler)

		<DataMember()>
		Public Property iAnzU As Int16
		<DataMember()>
		Public Property iAnz2 As Int16
		<DataMember()>
		Public Property iSegm As Int16
		<DataMember()>
		Public Property iFalz As Int16

		''' <summary>
		''' Every member is a value type, so an object initializer that copies the four counters is
		''' a complete copy.
		''' </summary>
		Public Function Clone() As TMKzusatzzaehler Implements ISimpleCloneable(Of TMKzusatzzaehler).Clone

			Return New TMKzusatzzaehler With {
				.iAnzU = Me.iAnzU,
				.iAnz2 = Me.iAnz2,
				.iSegm = Me.iSegm,
				.iFalz = Me.iFalz
			}

		End Function
	End Class

	''' <summary>
	'''   '4'-Rec-Typen fuer Modell-Liefervon-P4W
	''' </summary>
	<DataContract()>
	Public NotInheritable Class TModellProzentAufschlag
		Implements ISimpleCloneable(Of TModellProzentAufschlag)

		<DataMember()>
		Public Property iModellNr As Int16
		<DataMember()>
		Public Property eGlas As Single
		<DataMember()>
		Public Property eSandwich As Single
		<DataMember()>
		Public Property eSprosse As Single
		<DataMember()>
		Public Property iFehler As Int16
		''' <summary>
		''' Rejects Nothing; a new record begins with String.Empty from the field initializer.
		''' </summary>
		<DataMember()>
		Public Property sLieferant As String
			Get
				Return Me.m_sLieferant
			End Get
			Set(value As String)
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If

				Me.m_sLieferant = value
			End Set
		End Property

		Private m_sLieferant As String = String.Empty

		''' <summary>
		''' The object initializer runs the sLieferant setter on the new instance, so the copied
		''' supplier string passes the same Nothing check.
		''' </summary>
		Public Function Clone() As TModellProzentAufschlag Implements ISimpleCloneable(Of TModellProzentAufschlag).Clone

			Return New TModellProzentAufschlag With {
				.iModellNr = Me.iModellNr,
				.eGlas = Me.eGlas,
				.eSandwich = Me.eSandwich,
				.eSprosse = Me.eSprosse,
				.iFehler = Me.iFehler,
				.sLieferant = Me.sLieferant
			}

		End Function

	End Class

#End Region

#Region "MAKimp/MAKPModels.bas"

	''' <summary>
	'''   '2' - Rec - Typen für Panstrich - Maske
	''' </summary>
	<DataContract()>
	Public NotInheritable Class TMPallgemein
		Implements ISimpleCloneable(Of TMPallgemein)

		<DataMember()>
		Public Property iTptr As Int16
		<DataMember()>
		Public Property iTanz As Int16

		''' <summary>
		''' Both members are Int16, so the object initializer yields a fully independent copy.
		''' </summary>
		Public Function Clone() As TMPallgemein Implements ISimpleCloneable(Of TMPallgemein).Clone

			Return New TMPallgemein With {
				.iTptr = Me.iTptr,
				.iTanz = Me.iTanz
			}

		End Function

	End Class

	''' <summary>
	'''   '2' - Rec - Typen für Panstrich - Maske
	''' </summary>
	<DataContract()>
	Public NotInheritable Class TMPanstrich
		Implements ISimpleCloneable(Of TMPanstrich)

		''' <summary>
		''' The sizes must match the field declarations: 68 values in eWert, 2 in eFarbMenge and 2
		''' flags in bMitArtikel. A mismatch would make the setters throw while reading data written
		''' by a constructed instance.
		''' </summary>
		<OnDeserializing()>
		Private Sub InitializeArrays(ByVal context As StreamingContext)
			Me.m_eWert = New Single(68 - 1) {}
			Me.m_eFarbMenge = New Single(2 - 1) {}
			Me.m_bMitArtikel = New Boolean(2 - 1) {}
		End Sub

		Public Sub New()
			Utility.Initialize(Me.eWert, 0!)
			Utility.Initialize(Me.eFarbMenge, 0!)
			' bMitArtikel is a Boolean array, so its starting value is False rather than a numeric
			' zero.
			Utility.Initialize(Me.bMitArtikel, False)
		End Sub

		''' <summary>
		''' Fixed at 68 entries; callers change values either by passing a 68-element array or by
		''' writing single elements through the returned live array.
		''' </summary>
		<DataMember()>
		Public Property eWert As Single()
			Get
				Return Me.m_eWert
			End Get
			Set(value As Single())
				If value Is Nothing Then
					Throw New ArgumentNullException("value")

				ElseIf Me.m_eWert.Length <> value.Length Then
					Throw New ArgumentOutOfRangeException("value")
				End If

				Array.Copy(value, Me.m_eWert, value.Length)
			End Set
		End Property
		<DataMember()>
		Public Property eFarbMenge As Single()
			Get
				Return Me.m_eFarbMenge
			End Get
			Set(value As Single())
				If value Is Nothing Then
					Throw New ArgumentNullException("value")

				ElseIf Me.m_eFarbMenge.Length <> value.Length Then
					Throw New ArgumentOutOfRangeException("value")
				End If

				Array.Copy(value, Me.m_eFarbMenge, value.Length)
			End Set
		End Property
		<DataMember()>
		Public Property bMitArtikel As Boolean()
			Get
				Return Me.m_bMitArtikel
			End Get
			Set(value As Boolean())
				If value Is Nothing Then
					Throw New ArgumentNullException("value")

				ElseIf Me.m_bMitArtikel.Length <> value.Length Then
					Throw New ArgumentOutOfRangeException("value")
				End If

				Array.Copy(value, Me.m_bMitArtikel, value.Length)
			End Set
		End Property
		<DataMember()>
		Public Property iTptr As Int16
		<DataMember()>
		Public Property iTanz As Int16
		<DataMember()>
		Public Property iDptr As Int16
		<DataMember()>
		Public Property iDanz As Int16
		<DataMember()>
		Public Property iPrGrp As Int16
		<DataMember()>
		Public Property iPrGrpPrf As Int16
		<DataMember()>
		Public Property iOberFl As Int16
		<DataMember()>
		Public Property iAnstrGrp As Int16
		''' <summary>
		''' This and the two following string setters share one rule: Nothing throws, and any other
		''' string, including an empty one, is stored as given.
		''' </summary>
		<DataMember()>
		Public Property sKbez As String
			Get
				Return Me.m_sKbez
			End Get
			Set(value As String)
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If

				Me.m_sKbez = value
			End Set
		End Property
		<DataMember()>
		Public Property sTrennKz As String
			Get
				Return Me.m_sTrennKz
			End Get
			Set(value As String)
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If

				Me.m_sTrennKz = value
			End Set
		End Property
		<DataMember()>
		Public Property sSortKz As String
			Get
				Return Me.m_sSortKz
			End Get
			Set(value As String)
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If

				Me.m_sSortKz = value
			End Set
		End Property

		Private m_eWert(68 - 1) As Single
		Private m_eFarbMenge(2 - 1) As Single
		Private m_bMitArtikel(2 - 1) As Boolean
		Private m_iTptr As Int16
		Private m_iTanz As Int16
		Private m_iDptr As Int16
		Private m_iDanz As Int16
		Private m_iPrGrp As Int16
		Private m_iPrGrpPrf As Int16
		Private m_iOberFl As Int16
		Private m_iAnstrGrp As Int16
		Private m_sKbez As String = String.Empty
		Private m_sTrennKz As String = String.Empty
		Private m_sSortKz As String = String.Empty

		''' <summary>
		''' Each of the three arrays is copied by its own Length, so all 68 + 2 + 2 = 72 elements
		''' reach the clone; the eleven scalar and string properties are assigned.
		''' </summary>
		Public Function Clone() As TMPanstrich Implements ISimpleCloneable(Of TMPanstrich).Clone
			Dim sTarget As New TMPanstrich

			Array.Copy(Me.eWert, sTarget.eWert, Me.eWert.Length)
			Array.Copy(Me.eFarbMenge, sTarget.eFarbMenge, Me.eFarbMenge.Length)
			Array.Copy(Me.bMitArtikel, sTarget.bMitArtikel, Me.bMitArtikel.Length)
			sTarget.iTptr = Me.iTptr
			sTarget.iTanz = Me.iTanz
			sTarget.iDptr = Me.iDptr
			sTarget.iDanz = Me.iDanz
			sTarget.iPrGrp = Me.iPrGrp
			sTarget.iPrGrpPrf = Me.iPrGrpPrf
			sTarget.iOberFl = Me.iOberFl
			sTarget.iAnstrGrp = Me.iAnstrGrp
			sTarget.sKbez = Me.sKbez
			sTarget.sTrennKz = Me.sTrennKz
			sTarget.sSortKz = Me.sSortKz

			Return sTarget
		End Function

	End Class

	''' <summary>
	'''   '2' - Rec - Typen für Partikel - Datei
	''' </summary>
	<DataContract()>
	Public NotInheritable Class TMPartikel
		Implements ISimpleCloneable(Of TMPartikel)

		<DataMember()>
		Public Property iIdxArtNr As Int16
		<DataMember()>
		Public Property iArt As Int16
		<DataMember()>
		Public Property sArtNr As String
			Get
				Return Me.m_sArtNr
			End Get
			Set(value As String)
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If
				Me.m_sArtNr = value
			End Set
		End Property
		''' <summary>
		''' Unlike sArtNr, this setter turns Nothing into String.Empty instead of throwing, so a
		''' missing formula is stored as an empty string.
		''' </summary>
		<DataMember()>
		Public Property sFormel As String
			Get
				Return Me.m_sFormel
			End Get
			Set(value As String)
				If value Is Nothing Then
					value = String.Empty
				End If

				Me.m_sFormel = value
			End Set
		End Property

		Private m_iIdxArtNr As Int16
		Private m_iArt As Int16
		Private m_sArtNr As String = String.Empty
		Private m_sFormel As String = String.Empty

		''' <summary>
		''' Both strings go through their setters on the new instance; since the source values are
		''' never Nothing after a set, neither setter throws here.
		''' </summary>
		Public Function Clone() As TMPartikel Implements ISimpleCloneable(Of TMPartikel).Clone

			Return New TMPartikel With {
				.iIdxArtNr = Me.iIdxArtNr,
				.iArt = Me.iArt,
				.sArtNr = Me.sArtNr,
				.sFormel = Me.sFormel
			}

		End Function
	End Class

	''' <summary>
	'''   '2' - Rec - Typen für Panstrich - Maske
	''' </summary>
	<DataContract()>
	Public NotInheritable Class TMPdetail
		Implements ISimpleCloneable(Of TMPdetail)

		''' <summary>
		''' Only eWert is an array in this record, with nine entries; eFarbMenge and bMitArtikel are
		''' single values here, unlike in TMPanstrich.
		''' </summary>
		<OnDeserializing()>
		Private Sub InitializeArrays(ByVal context As StreamingContext)
			Me.m_eWert = New Single(9 - 1) {}
		End Sub

		Public Sub New()
			Utility.Initialize(Me.eWert, 0!)
		End Sub

		<DataMember()>
		Public Property eWert As Single()
			Get
				Return Me.m_eWert
			End Get
			Set(value As Single())
				If value Is Nothing Then
					Throw New ArgumentNullException("value")

				ElseIf Me.m_eWert.Length <> value.Length Then
					Throw New ArgumentOutOfRangeException("value")
				End If

				Array.Copy(value, Me.m_eWert, value.Length)
			End Set
		End Property
		<DataMember()>
		Public Property eFarbMenge As Single
		<DataMember()>
		Public Property bMitArtikel As Boolean
		<DataMember()>
		Public Property iBereich As Int16
		<DataMember()>
		Public Property iLage As Int16
		<DataMember()>
		Public Property iFarbe As Int16
		<DataMember()>
		Public Property iPrGrp As Int16
		<DataMember()>
		Public Property iPrGrpPrf As Int16
		<DataMember()>
		Public Property iAnstrGrp As Int16
		<DataMember()>
		Public Property iMawiHand As Int16
		''' <summary>
		''' Nothing throws; a new record starts with an empty string from the field initializer.
		''' </summary>
		<DataMember()>
		Public Property sRalNr As String
			Get
				Return Me.m_sRalNr
			End Get
			Set(value As String)
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If

				Me.m_sRalNr = value
			End Set
		End Property

		Private m_eWert(9 - 1) As Single
		Private m_eFarbMenge As Single
		Private m_bMitArtikel As Boolean
		Private m_iBereich As Int16
		Private m_iLage As Int16
		Private m_iFarbe As Int16
		Private m_iPrGrp As Int16
		Private m_iPrGrpPrf As Int16
		Private m_iAnstrGrp As Int16
		Private m_iMawiHand As Int16
		Private m_sRalNr As String = String.Empty

		''' <summary>
		''' Copies the nine eWert entries into the clone's own array and assigns the ten other
		''' properties.
		''' </summary>
		Public Function Clone() As TMPdetail Implements ISimpleCloneable(Of TMPdetail).Clone
			Dim sTarget As New TMPdetail

			Array.Copy(Me.eWert, sTarget.eWert, Me.eWert.Length)
			sTarget.eFarbMenge = Me.eFarbMenge
			sTarget.bMitArtikel = Me.bMitArtikel
			sTarget.iBereich = Me.iBereich
			sTarget.iLage = Me.iLage
			sTarget.iFarbe = Me.iFarbe
			sTarget.iPrGrp = Me.iPrGrp
			sTarget.iPrGrpPrf = Me.iPrGrpPrf
			sTarget.iAnstrGrp = Me.iAnstrGrp
			sTarget.iMawiHand = Me.iMawiHand
			sTarget.sRalNr = Me.sRalNr

			Return sTarget
		End Function
	End Class

	''' <summary>
	'''   '2' - Rec - Typen für Grundmaterial - Datei
	''' </summary>
	<DataContract()>
	Public NotInheritable Class TMPgrundmaterial
		Implements ISimpleCloneable(Of TMPgrundmaterial)

		<DataMember()>
		Public Property dPreis As Double
		<DataMember()>
		Public Property dMinPreis As Double
		<DataMember()>
		Public Property eMinMass As Single
		<DataMember()>
		Public Property iForm As Int16
		<DataMember()>
		Public Property iEinheit As Int16
		<DataMember()>
		Public Property iBezug As Int16
		<DataMember()>
		Public Property iAptr As Int16
		''' <summary>
		''' Nothing throws, as in the other string properties of this file except
		''' TMPartikel.sFormel.
		''' </summary>
		<DataMember()>
		Public Property sBez As String
			Get
				Return Me.m_sBez
			End Get
			Set(value As String)
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If

				Me.m_sBez = value
			End Set
		End Property

		Private m_dPreis As Double
		Private m_dMinPreis As Double
		Private m_eMinMass As Single
		Private m_iForm As Int16
		Private m_iEinheit As Int16
		Private m_iBezug As Int16
		Private m_iAptr As Int16
		Private m_sBez As String = String.Empty

		''' <summary>
		''' All members are value types or an immutable string, so the object initializer produces a
		''' complete copy with nothing that can be changed through the other object.
		''' </summary>
		Public Function Clone() As TMPgrundmaterial Implements ISimpleCloneable(Of TMPgrundmaterial).Clone

			Return New TMPgrundmaterial With {
				.dPreis = Me.dPreis,
				.dMinPreis = Me.dMinPreis,
				.eMinMass = Me.eMinMass,
				.iForm = Me.iForm,
				.iEinheit = Me.iEinheit,
				.iBezug = Me.iBezug,
				.iAptr = Me.iAptr,
				.sBez = Me.sBez
			}

		End Function
	End Class

#End Region

End Namespace
