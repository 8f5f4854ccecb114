' Holds one fixed-layout record as twenty-one wrapper fields and converts it to and from a byte
' array. Serialize writes the fields one after another into a stream presized by SizeOf, and
' Deserialize reads them back in that same order into the existing field objects. Because of that,
' the field lists in Serialize, Deserialize, SizeOf and Clone have to stay aligned. Two fields are
' fixed-length arrays whose lengths the setters enforce, and the constructors prepare them before
' any data is read.
Option Strict On
Option Explicit On
Option Infer Off

Imports Telbetra.Framework
Imports Telbetra.Framework.Extensions
Imports Telbetra.Framework.Types

Namespace Types

	''' <summary>
	''' Implements ITransformable so a record can be rebuilt from, and written back to, a byte
	''' array; implements ISimpleCloneable so callers get an independent instance to edit.
	''' </summary>
	Public NotInheritable Class UMbtrsonder
		Implements ISimpleCloneable(Of UMbtrsonder)
		Implements ITransformable

		'SQL-Struktur
		Private m_sKennung As New Byte1		'Byte '=sonderdickenmatrix
		Private m_iLaufNr As New Byte2
		Private m_sKurzBez As New Byte6		'Kurzbezeichnung
		Private m_sBez As New Byte30		'Bezeichnung
		Private m_iDicke As New Byte2
		Private m_sPreisGrp As New Byte4S
		Private m_sProzDM As New Byte1		'prozentuale Änderung
		''' <summary>
		''' The upper bound of 1 gives two elements, and the iSverh setter rejects any array of
		''' another length.
		''' </summary>
		Private m_iSverh(1) As Byte2
		Private m_iMaxSzr As New Byte2		'maximale Sprosse
		Private m_iZulBreite As New Byte2	'maximale Glasbreite
		Private m_iZulHoehe As New Byte2	'maximale Glashöhe
		Private m_sStrukSch As New Byte1	'struktur
		Private m_sStrukS As New Byte1		'struktur
		Private m_eProzI As New Byte4		'Real 'prozentuale Aufpreise Inlay
		Private m_sStrukV As New Byte1		'Struktur
		Private m_eOberfl As New Byte4		'Real
		Private m_sSortkz As New Byte1
		Private m_sFolgeGlas As New Byte6
		Private m_eAufPreis As New Byte4	'Real 'Zuschlag zum Glaspreis in DM
		Private m_eMinKalkQm As New Byte4	'Real 'MindestGlasfläche bei berechnung
		''' <summary>
		''' The upper bound of 223 gives 224 elements. All of them are serialized with the record
		''' and counted in SizeOf.
		''' </summary>
		Private m_sFrei(223) As Byte1 'Byte	'=frei

		''' <summary>
		''' Only reported through ITransformable.Version. Serialize does not write it into the byte
		''' array.
		''' </summary>
		Private Const s_Version As Integer = 1

#Region " lifetime management "
		''' <summary>
		''' Passes both fixed arrays to Utility.Initialize, so even an instance built without data
		''' can be cloned or serialized straight away. The scalar fields get their objects from
		''' their New initializers.
		''' </summary>
		Public Sub New()
			Utility.Initialize(Me.iSverh)
			Utility.Initialize(Me.sFrei)
		End Sub

		''' <summary>
		''' Chains to New() first so the arrays are prepared before Deserialize reads into them.
		''' </summary>
		Public Sub New(transformation As Byte())
			Me.New()
			Deserialize(transformation)
		End Sub
#End Region

#Region " ISimpleCloneable Member "
		''' <summary>
		''' Builds the copy through the parameterless constructor, so the target arrays already
		''' exist before Utility.Clone fills them.
		''' </summary>
		Public Function Clone() As UMbtrsonder Implements ISimpleCloneable(Of UMbtrsonder).Clone
			Dim result As New UMbtrsonder

			With result
				' sKennung is the one field Clone guards against Nothing, because its setter
				' accepts Nothing; in that case the copy also gets Nothing.
				.sKennung = If(sKennung Is Nothing, Nothing, sKennung.Clone())
				.iLaufNr = iLaufNr.Clone()
				.sKurzBez = sKurzBez.Clone()
				.sBez = sBez.Clone()
				.iDicke = iDicke.Clone()
				.sPreisGrp = sPreisGrp.Clone()
				.sProzDM = sProzDM
				' Fills the array that result's constructor created; the iSverh setter would only
				' copy into that same array anyway.
				Utility.Clone(Me.iSverh, result.iSverh)
				.iMaxSzr = iMaxSzr.Clone()
				.iZulBreite = iZulBreite.Clone()
				.iZulHoehe = iZulHoehe.Clone()
				.sStrukSch = sStrukSch
				.sStrukS = sStrukS
				.eProzI = eProzI.Clone
				.sStrukV = sStrukV
				.eOberfl = eOberfl.Clone
				.sSortkz = sSortkz
				.sFolgeGlas = sFolgeGlas.Clone
				.eAufPreis = eAufPreis.Clone
				.eMinKalkQm = eMinKalkQm.Clone
				' Same approach for the 224-element array, whose length already matches because
				' both instances come from the parameterless constructor.
				Utility.Clone(Me.sFrei, result.sFrei)
			End With

			Return result
		End Function
#End Region

#Region "Properties"
		''' <summary>
		''' The setter has no null check, unlike the setters of the wider fields.
		''' </summary>
		Public Property sKennung() As Byte1
			Get
				Return Me.m_sKennung
			End Get
			Set(value As Byte1)
				Me.m_sKennung = value
			End Set
		End Property

		''' <summary>
		''' The setter rejects Nothing, and the field starts as a new object, so m_iLaufNr never
		''' holds Nothing.
		''' </summary>
		Public Property iLaufNr() As Byte2
			Get
				Return Me.m_iLaufNr
			End Get
			Set(value As Byte2)
				If value Is Nothing Then Throw New ArgumentNullException("value")
				Me.m_iLaufNr = value
			End Set
		End Property

		Public Property sKurzBez() As Byte6
			Get
				Return Me.m_sKurzBez
			End Get
			Set(value As Byte6)
				If value Is Nothing Then Throw New ArgumentNullException("value")
				Me.m_sKurzBez = value
			End Set
		End Property

		Public Property sBez() As Byte30
			Get
				Return Me.m_sBez
			End Get
			Set(value As Byte30)
				If value Is Nothing Then Throw New ArgumentNullException("value")
				Me.m_sBez = value
			End Set
		End Property

		Public Property iDicke() As Byte2
			Get
				Return Me.m_iDicke
			End Get
			Set(value As Byte2)
				If value Is Nothing Then Throw New ArgumentNullException("value")
				Me.m_iDicke = value
			End Set
		End Property

		Public Property sPreisGrp() As Byte4S
			Get
				Return Me.m_sPreisGrp
			End Get
			Set(value As Byte4S)
				If value Is Nothing Then Throw New ArgumentNullException("value")
				Me.m_sPreisGrp = value
			End Set
		End Property

		Public Property sProzDM() As Byte1
			Get
				Return Me.m_sProzDM
			End Get
			Set(value As Byte1)
				Me.m_sProzDM = value
			End Set
		End Property

		''' <summary>
		''' The getter hands out the internal array itself, so callers can change its elements in
		''' place. The setter copies elements into that array instead of replacing the reference.
		''' </summary>
		Public Property iSverh() As Byte2()
			Get
				Return Me.m_iSverh
			End Get
			Set(value As Byte2())
				If value Is Nothing Then Throw New ArgumentNullException("value")
				' For example, a three-element array fails here, since m_iSverh is only ever the
				' two-element array from its declaration.
				If Me.m_iSverh.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
				Array.Copy(value, Me.m_iSverh, value.Length)
			End Set
		End Property

		Public Property iMaxSzr() As Byte2
			Get
				Return Me.m_iMaxSzr
			End Get
			Set(value As Byte2)
				If value Is Nothing Then Throw New ArgumentNullException("value")
				Me.m_iMaxSzr = value
			End Set
		End Property

		Public Property iZulBreite() As Byte2
			Get
				Return Me.m_iZulBreite
			End Get
			Set(value As Byte2)
				If value Is Nothing Then Throw New ArgumentNullException("value")
				Me.m_iZulBreite = value
			End Set
		End Property

		Public Property iZulHoehe() As Byte2
			Get
				Return Me.m_iZulHoehe
			End Get
			Set(value As Byte2)
				If value Is Nothing Then Throw New ArgumentNullException("value")
				Me.m_iZulHoehe = value
			End Set
		End Property

		Public Property sStrukSch() As Byte1
			Get
				Return Me.m_sStrukSch
			End Get
			Set(value As Byte1)
				Me.m_sStrukSch = value
			End Set
		End Property

		Public Property sStrukS() As Byte1
			Get
				Return Me.m_sStrukS
			End Get
			Set(value As Byte1)
				Me.m_sStrukS = value
			End Set
		End Property

		Public Property eProzI() As Byte4
			Get
				Return Me.m_eProzI
			End Get
			Set(value As Byte4)
				If value Is Nothing Then Throw New ArgumentNullException("value")
				Me.m_eProzI = value
			End Set
		End Property

		Public Property sStrukV() As Byte1
			Get
				Return Me.m_sStrukV
			End Get
			Set(value As Byte1)
				Me.m_sStrukV = value
			End Set
		End Property

		Public Property eOberfl() As Byte4
			Get
				Return Me.m_eOberfl
			End Get
			Set(value As Byte4)
				If value Is Nothing Then Throw New ArgumentNullException("value")
				Me.m_eOberfl = value
			End Set
		End Property

		Public Property sSortkz() As Byte1
			Get
				Return Me.m_sSortkz
			End Get
			Set(value As Byte1)
				Me.m_sSortkz = value
			End Set
		End Property

		Public Property sFolgeGlas() As Byte6
			Get
				Return Me.m_sFolgeGlas
			End Get
			Set(value As Byte6)
				If value Is Nothing Then Throw New ArgumentNullException("value")
				Me.m_sFolgeGlas = value
			End Set
		End Property

		Public Property eAufPreis() As Byte4
			Get
				Return Me.m_eAufPreis
			End Get
			Set(value As Byte4)
				If value Is Nothing Then Throw New ArgumentNullException("value")
				Me.m_eAufPreis = value
			End Set
		End Property

		Public Property eMinKalkQm() As Byte4
			Get
				Return Me.m_eMinKalkQm
			End Get
			Set(value As Byte4)
				If value Is Nothing Then Throw New ArgumentNullException("value")
				Me.m_eMinKalkQm = value
			End Set
		End Property

		''' <summary>
		''' Works like iSverh: the getter exposes the internal array, and the setter copies into it.
		''' </summary>
		Public Property sFrei() As Byte1()
			Get
				Return Me.m_sFrei
			End Get
			Set(value As Byte1())
				If value Is Nothing Then Throw New ArgumentNullException("value")
				' Any array that does not have exactly 224 elements is rejected before copying, so
				' a partial copy never happens.
				If Me.m_sFrei.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
				Array.Copy(value, Me.m_sFrei, value.Length)
			End Set
		End Property
#End Region

#Region " ITransformable Member "
		Public ReadOnly Property Version() As Integer Implements ITransformable.Version
			Get
				Return s_Version
			End Get
		End Property

		''' <summary>
		''' Reads the fields in exactly the order Serialize writes them. Reordering either list, or
		''' adding a field to only one of them, shifts every later field by the size of the
		''' mismatch.
		''' </summary>
		Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
			Dim stream As New Telbetra.Framework.IO.ArchiveStream(transformation)

			Try
				' Each call reads into the object the property currently returns, so this relies
				' on the constructor having created every field first.
				Utility.Deserialize(stream, Me.sKennung)
				Utility.Deserialize(stream, Me.iLaufNr)
				Utility.Deserialize(stream, Me.sKurzBez)
				Utility.Deserialize(stream, Me.sBez)
				Utility.Deserialize(stream, Me.iDicke)
				Utility.Deserialize(stream, Me.sPreisGrp)
				Utility.Deserialize(stream, Me.sProzDM)
				Utility.Deserialize(stream, Me.iSverh)
				Utility.Deserialize(stream, Me.iMaxSzr)
				Utility.Deserialize(stream, Me.iZulBreite)
				Utility.Deserialize(stream, Me.iZulHoehe)
				Utility.Deserialize(stream, Me.sStrukSch)
				Utility.Deserialize(stream, Me.sStrukS)
				Utility.Deserialize(stream, Me.eProzI)
				Utility.Deserialize(stream, Me.sStrukV)
				Utility.Deserialize(stream, Me.eOberfl)
				Utility.Deserialize(stream, Me.sSortkz)
				Utility.Deserialize(stream, Me.sFolgeGlas)
				Utility.Deserialize(stream, Me.eAufPreis)
				Utility.Deserialize(stream, Me.eMinKalkQm)
				Utility.Deserialize(stream, Me.sFrei)
			Finally
				stream.Flush()
				stream.Close()
			End Try
		End Sub

		''' <summary>
		''' Adds up the size of every field, in the same sequence Serialize uses. Serialize presizes
		''' its stream with this total, so a field added there must be added here too.
		''' </summary>
		Public Function SizeOf() As Integer Implements ITransformable.SizeOf
			Return 0 + Utility.SizeOf(Me.sKennung) _
					 + Utility.SizeOf(Me.iLaufNr) _
					 + Utility.SizeOf(Me.sKurzBez) _
					 + Utility.SizeOf(Me.sBez) _
					 + Utility.SizeOf(Me.iDicke) _
					 + Utility.SizeOf(Me.sPreisGrp) _
					 + Utility.SizeOf(Me.sProzDM) _
					 + Utility.SizeOf(Me.iSverh) _
					 + Utility.SizeOf(Me.iMaxSzr) _
					 + Utility.SizeOf(Me.iZulBreite) _
					 + Utility.SizeOf(Me.iZulHoehe) _
					 + Utility.SizeOf(Me.sStrukSch) _
					 + Utility.SizeOf(Me.sStrukS) _
					 + Utility.SizeOf(Me.eProzI) _
					 + Utility.SizeOf(Me.sStrukV) _
					 + Utility.SizeOf(Me.eOberfl) _
					 + Utility.SizeOf(Me.sSortkz) _
					 + Utility.SizeOf(Me.sFolgeGlas) _
					 + Utility.SizeOf(Me.eAufPreis) _
					 + Utility.SizeOf(Me.eMinKalkQm) _
					 + Utility.SizeOf(Me.sFrei)
		End Function

		Public Function Serialize() As Byte() Implements ITransformable.Serialize
			' Sizing the stream with SizeOf matches its capacity to the bytes the writes below
			' produce.
			Dim stream As New Telbetra.Framework.IO.ArchiveStream(SizeOf())
			Dim result() As Byte = Nothing

			Try
				' The write order here defines the byte layout that Deserialize expects.
				stream.WriteBytes(Utility.Serialize(Me.sKennung))
				stream.WriteBytes(Utility.Serialize(Me.iLaufNr))
				stream.WriteBytes(Utility.Serialize(Me.sKurzBez))
				stream.WriteBytes(Utility.Serialize(Me.sBez))
				stream.WriteBytes(Utility.Serialize(Me.iDicke))
				stream.WriteBytes(Utility.Serialize(Me.sPreisGrp))
				stream.WriteBytes(Utility.Serialize(Me.sProzDM))
				stream.WriteBytes(Utility.Serialize(Me.iSverh))
				stream.WriteBytes(Utility.Serialize(Me.iMaxSzr))
				stream.WriteBytes(Utility.Serialize(Me.iZulBreite))
				stream.WriteBytes(Utility.Serialize(Me.iZulHoehe))
				stream.WriteBytes(Utility.Serialize(Me.sStrukSch))
				stream.WriteBytes(Utility.Serialize(Me.sStrukS))
				stream.WriteBytes(Utility.Serialize(Me.eProzI))
				stream.WriteBytes(Utility.Serialize(Me.sStrukV))
				stream.WriteBytes(Utility.Serialize(Me.eOberfl))
				stream.WriteBytes(Utility.Serialize(Me.sSortkz))
				stream.WriteBytes(Utility.Serialize(Me.sFolgeGlas))
				stream.WriteBytes(Utility.Serialize(Me.eAufPreis))
				stream.WriteBytes(Utility.Serialize(Me.eMinKalkQm))
				stream.WriteBytes(Utility.Serialize(Me.sFrei))

				' result is set only after every field has been written. If a write throws, the
				' exception leaves the method and no array is returned.
				result = stream.ToArray
			Finally
				' Runs on success and on failure, so the stream is always closed once ToArray has
				' taken its bytes or an error occurred.
				stream.Flush()
				stream.Close()
			End Try

			Return result
		End Function
#End Region

	End Class

End Namespace
