' Groups nine echtkoord values, two three-element punkt arrays, a three-element Single array, a
' Single and a three-element Boolean array, and turns them into bytes and back through
' ITransformable. Serialize presizes an ArchiveStream with SizeOf and appends each member in
' declaration order. Deserialize reads them back in that same order, so SizeOf, Serialize and
' Deserialize must list the members identically. Clone returns a deep copy: each coordinate is
' cloned, the punkt arrays go through Utility.Clone into the copy's own arrays, and the value
' arrays are copied with Array.Copy. Coordinate setters store the reference they are given, while
' array setters copy into fixed storage.
Imports Telbetra.Framework

Namespace Types
Public NotInheritable Class segmentAusw
	Implements ISimpleCloneable(Of segmentAusw)
	Implements ITransformable

#Region "Declarations"
	''' <summary>
	''' Each coordinate is created up front, so both constructors start with non-null coordinates.
	''' The setters below keep them non-null by rejecting Nothing.
	''' </summary>
	Private m_tSchnBogen As New echtkoord
	Private m_tBezBogen As New echtkoord
	Private m_lkoord As New echtkoord
	Private m_korrL As New echtkoord
	Private m_tSkoL As New echtkoord
	Private m_rkoord As New echtkoord
	Private m_korrR As New echtkoord
	Private m_tSkoR As New echtkoord
	Private m_tSenk As New echtkoord
	''' <summary>
	''' A bound of 2 gives each of these arrays three elements (indices 0 to 2), and the array
	''' setters reject any other length.
	''' </summary>
	Private m_tZus(2) As punkt
	Private m_tZusSko(2) As punkt
	Private m_eMzLg(2) As Single
	Private m_eBreite As Single
	Private m_bZusDa(2) As Boolean
	Private Const s_Version As Integer = 1
#End Region

#Region "Constructors"
	Public Sub New()
		' Only the parameterless constructor runs Utility.Initialize on the arrays; the byte-array
		' constructor relies on Deserialize to supply their contents.
		Utility.Initialize(tZus)
		Utility.Initialize(tZusSko)
		Utility.Initialize(eMzLg, 0)
		Utility.Initialize(bZusDa, False)
	End Sub

	Public Sub New(transformation() As Byte)
		Deserialize(transformation)
	End Sub
#End Region

#Region "Properties"
	''' <summary>
	''' Assignment keeps the caller's instance, not a copy, so later changes made through either
	''' reference are seen by both; Clone is what produces independent coordinates.
	''' </summary>
	Public Property tSchnBogen As echtkoord
		Get
			Return m_tSchnBogen
		End Get
		Set(ByVal value As echtkoord)
			If value Is Nothing Then
				Throw New ArgumentNullException("value")
			Else
				m_tSchnBogen = value
			End If
		End Set
	End Property

	Public Property tBezBogen As echtkoord
		Get
			Return m_tBezBogen
		End Get
		Set(ByVal value As echtkoord)
			If value Is Nothing Then
				Throw New ArgumentNullException("value")
			Else
				m_tBezBogen = value
			End If
		End Set
	End Property

	Public Property lkoord As echtkoord
		Get
			Return m_lkoord
		End Get
		Set(ByVal value As echtkoord)
			If value Is Nothing Then
				Throw New ArgumentNullException("value")
			Else
				m_lkoord = value
			End If
		End Set
	End Property

	Public Property korrL As echtkoord
		Get
			Return m_korrL
		End Get
		Set(ByVal value As echtkoord)
			If value Is Nothing Then
				Throw New ArgumentNullException("value")
			Else
				m_korrL = value
			End If
		End Set
	End Property

	Public Property tSkoL As echtkoord
		Get
			Return m_tSkoL
		End Get
		Set(ByVal value As echtkoord)
			If value Is Nothing Then
				Throw New ArgumentNullException("value")
			Else
				m_tSkoL = value
			End If
		End Set
	End Property

	Public Property rkoord As echtkoord
		Get
			Return m_rkoord
		End Get
		Set(ByVal value As echtkoord)
			If value Is Nothing Then
				Throw New ArgumentNullException("value")
			Else
				m_rkoord = value
			End If
		End Set
	End Property

	Public Property korrR As echtkoord
		Get
			Return m_korrR
		End Get
		Set(ByVal value As echtkoord)
			If value Is Nothing Then
				Throw New ArgumentNullException("value")
			Else
				m_korrR = value
			End If
		End Set
	End Property

	Public Property tSkoR As echtkoord
		Get
			Return m_tSkoR
		End Get
		Set(ByVal value As echtkoord)
			If value Is Nothing Then
				Throw New ArgumentNullException("value")
			Else
				m_tSkoR = value
			End If
		End Set
	End Property

	Public Property tSenk As echtkoord
		Get
			Return m_tSenk
		End Get
		Set(ByVal value As echtkoord)
			If value Is Nothing Then
				Throw New ArgumentNullException("value")
			Else
				m_tSenk = value
			End If
		End Set
	End Property

	''' <summary>
	''' Assignment requires exactly three elements and copies them into the existing array. The
	''' field therefore never changes identity, and callers holding the old reference keep seeing
	''' the current contents.
	''' </summary>
	Public Property tZus As punkt()
		Get
			Return m_tZus
		End Get
		Set(ByVal value As punkt())
			If value Is Nothing Then
				Throw New ArgumentNullException("value")
			ElseIf (m_tZus.Length <> value.Length) Then
				Throw New ArgumentOutOfRangeException("value")
			Else
				Array.Copy(value, m_tZus, value.Length)
			End If
		End Set
	End Property

	Public Property tZusSko As punkt()
		Get
			Return m_tZusSko
		End Get
		Set(ByVal value As punkt())
			If value Is Nothing Then
				Throw New ArgumentNullException("value")
			ElseIf (m_tZusSko.Length <> value.Length) Then
				Throw New ArgumentOutOfRangeException("value")
			Else
				Array.Copy(value, m_tZusSko, value.Length)
			End If
		End Set
	End Property

	Public Property eMzLg As Single()
		Get
			Return m_eMzLg
		End Get
		Set(ByVal value As Single())
			If value Is Nothing Then
				Throw New ArgumentNullException("value")
			ElseIf (m_eMzLg.Length <> value.Length) Then
				Throw New ArgumentOutOfRangeException("value")
			Else
				Array.Copy(value, m_eMzLg, value.Length)
			End If
		End Set
	End Property

	Public Property eBreite As Single
		Get
			Return m_eBreite
		End Get
		Set(ByVal value As Single)
			m_eBreite = value
		End Set
	End Property

	''' <summary>
	''' Because the length check runs before Array.Copy, assigning a two-element array raises
	''' ArgumentOutOfRangeException and leaves the current three flags untouched.
	''' </summary>
	Public Property bZusDa As Boolean()
		Get
			Return m_bZusDa
		End Get
		Set(ByVal value As Boolean())
			If value Is Nothing Then
				Throw New ArgumentNullException("value")
			ElseIf (m_bZusDa.Length <> value.Length) Then
				Throw New ArgumentOutOfRangeException("value")
			Else
				Array.Copy(value, m_bZusDa, value.Length)
			End If
		End Set
	End Property
#End Region

#Region "Interfaces"

	Public ReadOnly Property Version As Integer Implements ITransformable.Version
		Get
			Return s_Version
		End Get
	End Property

	''' <summary>
	''' Fields are read back strictly in the order Serialize writes them, each from where the
	''' previous read stopped. Inserting or moving a field in one method without the others
	''' misaligns every following value. If a read fails, the Finally block still flushes and closes
	''' the stream before the exception propagates.
	''' </summary>
	Public Sub Deserialize(transformation() As Byte) Implements ITransformable.Deserialize
		Dim a As New IO.ArchiveStream(transformation)
		Try
			Utility.Deserialize(a, tSchnBogen)
			Utility.Deserialize(a, tBezBogen)
			Utility.Deserialize(a, lkoord)
			Utility.Deserialize(a, korrL)
			Utility.Deserialize(a, tSkoL)
			Utility.Deserialize(a, rkoord)
			Utility.Deserialize(a, korrR)
			Utility.Deserialize(a, tSkoR)
			Utility.Deserialize(a, tSenk)
			Utility.Deserialize(a, tZus)
			Utility.Deserialize(a, tZusSko)
			Utility.Deserialize(Of Single)(a, eMzLg)
			Utility.Deserialize(a, eBreite)
			Utility.Deserialize(a, bZusDa)
		Finally
			a.Flush()
			a.Close()
		End Try
	End Sub

	''' <summary>
	''' Builds a fresh instance and replaces each coordinate with its own clone. The punkt arrays
	''' are filled into the new instance's existing arrays, and the Single and Boolean arrays are
	''' copied by value.
	''' </summary>
	Public Function Clone() As segmentAusw Implements ISimpleCloneable(Of segmentAusw).Clone
		Dim result As New segmentAusw
		result.tSchnBogen = tSchnBogen.Clone
		result.tBezBogen = tBezBogen.Clone
		result.lkoord = lkoord.Clone
		result.korrL = korrL.Clone
		result.tSkoL = tSkoL.Clone
		result.rkoord = rkoord.Clone
		result.korrR = korrR.Clone
		result.tSkoR = tSkoR.Clone
		result.tSenk = tSenk.Clone
		Utility.Clone(tZus, result.tZus)
		Utility.Clone(tZusSko, result.tZusSko)
		Array.Copy(eMzLg, result.eMzLg, eMzLg.Length)
		result.eBreite = eBreite
		Array.Copy(bZusDa, result.bZusDa, bZusDa.Length)
		Return result
	End Function

	Public Function SizeOf() As Integer Implements ITransformable.SizeOf
		Return 0 + _
			Utility.SizeOf(tSchnBogen) + _
			Utility.SizeOf(tBezBogen) + _
			Utility.SizeOf(lkoord) + _
			Utility.SizeOf(korrL) + _
			Utility.SizeOf(tSkoL) + _
			Utility.SizeOf(rkoord) + _
			Utility.SizeOf(korrR) + _
			Utility.SizeOf(tSkoR) + _
			Utility.SizeOf(tSenk) + _
			Utility.SizeOf(tZus) + _
			Utility.SizeOf(tZusSko) + _
			Utility.SizeOf(Of Single)(eMzLg) + _
			Utility.SizeOf(Of Single)(eBreite) + _
			Utility.SizeOf(Of Boolean)(bZusDa)
	End Function

	Public Function Serialize() As Byte() Implements ITransformable.Serialize
		Dim result As Byte() = Nothing
		' The stream is constructed with the size SizeOf reports, so SizeOf has to account for
		' every member written below. The result is whatever ToArray returns after all fourteen
		' writes.
		Dim a As New IO.ArchiveStream(SizeOf)
		Try
			a.WriteBytes(Utility.Serialize(tSchnBogen))
			a.WriteBytes(Utility.Serialize(tBezBogen))
			a.WriteBytes(Utility.Serialize(lkoord))
			a.WriteBytes(Utility.Serialize(korrL))
			a.WriteBytes(Utility.Serialize(tSkoL))
			a.WriteBytes(Utility.Serialize(rkoord))
			a.WriteBytes(Utility.Serialize(korrR))
			a.WriteBytes(Utility.Serialize(tSkoR))
			a.WriteBytes(Utility.Serialize(tSenk))
			a.WriteBytes(Utility.Serialize(tZus))
			a.WriteBytes(Utility.Serialize(tZusSko))
			a.WriteBytes(Utility.Serialize(Of Single)(eMzLg))
			a.WriteBytes(Utility.Serialize(Of Single)(eBreite))
			a.WriteBytes(Utility.Serialize(bZusDa))
			result = a.ToArray
		Finally
			a.Flush()
			a.Close()
		End Try
		Return result
	End Function
#End Region

End Class
End Namespace
