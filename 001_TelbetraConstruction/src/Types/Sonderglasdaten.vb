' Holds one special-glass record of twelve fields and converts it to and from a byte array.
' Serialize asks SizeOf for the total byte count to size an ArchiveStream, then writes the fields
' one after another. Deserialize, which the byte-array constructor also uses, reads them back in
' the same order. That shared order is the record layout, so Serialize, Deserialize and SizeOf
' must change together. Clone and Equals walk the same twelve fields, and the = and <> operators
' pass through Equals.
Imports Telbetra.Construction.Text


Namespace Types

	Public NotInheritable Class Sonderglasdaten
		Implements ISimpleCloneable(Of Sonderglasdaten)
		Implements ITransformable
		Implements IEquatable(Of Sonderglasdaten)


		''' <summary>
		''' Vergleichsoperator
		''' </summary>
		Public Shared Operator =(ByVal left As Sonderglasdaten, ByVal right As Sonderglasdaten) As Boolean
			' A Nothing left operand cannot call Equals. In that case two Nothing operands count
			' as equal, and Nothing against an instance counts as unequal.
			Dim result As Boolean = False
			If Not ReferenceEquals(left, Nothing) Then
				result = left.Equals(right)
			Else
				result = ReferenceEquals(right, Nothing)
			End If

			Return result
		End Operator


		''' <summary>
		''' Ungleichheitsoperator
		''' </summary>
		Public Shared Operator <>(ByVal left As Sonderglasdaten, ByVal right As Sonderglasdaten) As Boolean
			Dim result As Boolean = False
			' Mirrors the = operator case by case, so a <> b gives Not (a = b) even when either
			' side is Nothing.
			If Not ReferenceEquals(left, Nothing) Then
				result = Not left.Equals(right)
			Else
				result = Not ReferenceEquals(right, Nothing)
			End If
			Return result
		End Operator


		''' <summary>
		''' Konstruktor
		''' </summary>
		''' <remarks></remarks>
		Public Sub New()
		End Sub


		''' <summary>
		''' Konstruktor
		''' </summary>
		''' <remarks></remarks>
		Public Sub New(ByVal transformation As Byte())
			' Deserialize overwrites the fields from the bytes, so the array is expected in the
			' layout that Serialize produces.
			Me.Deserialize(transformation)
		End Sub


		Public Property sEinGlasArt() As FixedString
			Get
				Return Me.m_sEinGlasArt
			End Get
			Set(ByVal value As FixedString)
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If

				' The new FixedString is built with the field's current width of 6, not the length
				' of value, so every assignment keeps that width. How value is fitted to the width
				' is left to FixedString.
				Me.m_sEinGlasArt = New FixedString(m_sEinGlasArt.Length, value)
			End Set
		End Property
		''' <summary>
		''' The width is set once here. The setter reuses it for every later value, so this number
		''' is the only place it is chosen.
		''' </summary>
		Private m_sEinGlasArt As New FixedString(6)


		Public Property iDicke() As Short
			Get
				Return Me.m_iDicke
			End Get
			Set(ByVal value As Short)
				Me.m_iDicke = value
			End Set
		End Property
		Private m_iDicke As Short


		Public Property iMaxSzr() As Short
			Get
				Return Me.m_iMaxSzr
			End Get
			Set(ByVal value As Short)
				Me.m_iMaxSzr = value
			End Set
		End Property
		Private m_iMaxSzr As Short


		Public Property sStrukV() As Char
			Get
				Return Me.m_sStrukV
			End Get
			Set(ByVal value As Char)
				Me.m_sStrukV = value
			End Set
		End Property
		Private m_sStrukV As Char


		Public Property sStrukSch() As Char
			Get
				Return Me.m_sStrukSch
			End Get
			Set(ByVal value As Char)
				Me.m_sStrukSch = value
			End Set
		End Property
		Private m_sStrukSch As Char


		Public Property sStrukS() As Char
			Get
				Return Me.m_sStrukS
			End Get
			Set(ByVal value As Char)
				Me.m_sStrukS = value
			End Set
		End Property
		Private m_sStrukS As Char


		Public Property eProzI() As Single
			Get
				Return Me.m_eProzI
			End Get
			Set(ByVal value As Single)
				Me.m_eProzI = value
			End Set
		End Property
		Private m_eProzI As Single


		Public Property sPreisGrp() As FixedString
			Get
				Return Me.m_sPreisGrp
			End Get
			Set(ByVal value As FixedString)
				If value Is Nothing Then
					Throw New ArgumentNullException("value")
				End If

				Me.m_sPreisGrp = New FixedString(m_sPreisGrp.Length, value)
			End Set
		End Property
		Private m_sPreisGrp As New FixedString(4)


		Public Property sProzDM() As Char
			Get
				Return Me.m_sProzDM
			End Get
			Set(ByVal value As Char)
				Me.m_sProzDM = value
			End Set
		End Property
		Private m_sProzDM As Char


		Public Property eAufPreis() As Single
			Get
				Return Me.m_eAufPreis
			End Get
			Set(ByVal value As Single)
				Me.m_eAufPreis = value
			End Set
		End Property
		Private m_eAufPreis As Single


		Public Property iErsetzt() As Short
			Get
				Return Me.m_iErsetzt
			End Get
			Set(ByVal value As Short)
				Me.m_iErsetzt = value
			End Set
		End Property
		Private m_iErsetzt As Short


		Public Property eMinKalkQm() As Single
			Get
				Return Me.m_eMinKalkQm
			End Get
			Set(ByVal value As Single)
				Me.m_eMinKalkQm = value
			End Set
		End Property
		Private m_eMinKalkQm As Single


#Region "ITransformable Members"

		''' <summary>
		''' Version is only reported through the property. Serialize does not write it into the
		''' bytes.
		''' </summary>
		Private Const s_Version As Integer = 1


		Public ReadOnly Property Version() As Integer Implements ITransformable.Version
			Get
				Return s_Version
			End Get
		End Property


		Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
			' Fields are read strictly in the order Serialize writes them, and reordering either
			' list corrupts every record. Each call is handed a property. If Utility.Deserialize
			' takes that argument ByRef, VB copies the result back through the property setter, so
			' the null check and width rule of the FixedString setters apply here too.
			Dim ms As New Framework.IO.ArchiveStream(transformation)
			Try
				Utility.Deserialize(ms, Me.sEinGlasArt)
				Utility.Deserialize(ms, Me.iDicke)
				Utility.Deserialize(ms, Me.iMaxSzr)
				Utility.Deserialize(ms, Me.sStrukV)
				Utility.Deserialize(ms, Me.sStrukSch)
				Utility.Deserialize(ms, Me.sStrukS)
				Utility.Deserialize(ms, Me.eProzI)
				Utility.Deserialize(ms, Me.sPreisGrp)
				Utility.Deserialize(ms, Me.sProzDM)
				Utility.Deserialize(ms, Me.eAufPreis)
				Utility.Deserialize(ms, Me.iErsetzt)
				Utility.Deserialize(ms, Me.eMinKalkQm)
			Finally
				' The Finally block closes the stream even when a read throws, and the exception
				' still reaches the caller.
				ms.Flush()
				ms.Close()
			End Try
		End Sub


#End Region


#Region "ISimpleCloneable(Of Sonderglasdaten) members"

		Public Function Clone() As Sonderglasdaten Implements ISimpleCloneable(Of Sonderglasdaten).Clone
			Dim result As New Sonderglasdaten()
			' The cloned FixedString passes through the setter, which wraps it once more at the
			' field's width. The clone therefore shares no FixedString with the original.
			result.sEinGlasArt = Me.sEinGlasArt.Clone()
			result.iDicke = Me.iDicke
			result.iMaxSzr = Me.iMaxSzr
			result.sStrukV = Me.sStrukV
			result.sStrukSch = Me.sStrukSch
			result.sStrukS = Me.sStrukS
			result.eProzI = Me.eProzI
			result.sPreisGrp = Me.sPreisGrp.Clone()
			result.sProzDM = Me.sProzDM
			result.eAufPreis = Me.eAufPreis
			result.iErsetzt = Me.iErsetzt
			result.eMinKalkQm = Me.eMinKalkQm

			Return result
		End Function


#End Region


#Region "Methods"

		''' <summary>
		''' Liefert die benötigte Größe, um das Objekt zu serialisieren 
		''' </summary>
		''' <returns></returns>
		Public Function SizeOf() As Integer Implements ITransformable.SizeOf
			Dim size As Integer
			size = 0

			' SizeOf adds up the per-field sizes in the same field list as Serialize. A field
			' added to one list but not the other leaves the preallocated stream size wrong.
			size += Utility.SizeOf(Me.sEinGlasArt)
			size += Utility.SizeOf(Me.iDicke)
			size += Utility.SizeOf(Me.iMaxSzr)
			size += Utility.SizeOf(Me.sStrukV)
			size += Utility.SizeOf(Me.sStrukSch)
			size += Utility.SizeOf(Me.sStrukS)
			size += Utility.SizeOf(Me.eProzI)
			size += Utility.SizeOf(Me.sPreisGrp)
			size += Utility.SizeOf(Me.sProzDM)
			size += Utility.SizeOf(Me.eAufPreis)
			size += Utility.SizeOf(Me.iErsetzt)
			size += Utility.SizeOf(Me.eMinKalkQm)

			Return size
		End Function


		Public Function Serialize() As Byte() Implements ITransformable.Serialize
			' The stream is created with the exact size from SizeOf before any write happens.
			Dim stream As New Framework.IO.ArchiveStream(SizeOf())
			Dim result As Byte() = Nothing

			Try
				stream.WriteBytes(Utility.Serialize(Me.sEinGlasArt))
				stream.WriteBytes(Utility.Serialize(Me.iDicke))
				stream.WriteBytes(Utility.Serialize(Me.iMaxSzr))
				stream.WriteBytes(Utility.Serialize(Me.sStrukV))
				stream.WriteBytes(Utility.Serialize(Me.sStrukSch))
				stream.WriteBytes(Utility.Serialize(Me.sStrukS))
				stream.WriteBytes(Utility.Serialize(Me.eProzI))
				stream.WriteBytes(Utility.Serialize(Me.sPreisGrp))
				stream.WriteBytes(Utility.Serialize(Me.sProzDM))
				stream.WriteBytes(Utility.Serialize(Me.eAufPreis))
				stream.WriteBytes(Utility.Serialize(Me.iErsetzt))
				stream.WriteBytes(Utility.Serialize(Me.eMinKalkQm))

				' The bytes are taken before the Finally block closes the stream. If a write
				' throws, result is never returned.
				result = stream.ToArray()
			Finally
				stream.Flush()
				stream.Close()
			End Try

			Return result
		End Function


#End Region


#Region "Overrides"

		Public Overloads Overrides Function Equals(obj As Object) As Boolean
			Dim result As Boolean = False
			If Not ReferenceEquals(obj, Nothing) Then
				' The class is NotInheritable, so this type test passes only for another
				' Sonderglasdaten. Any other type yields False.
				If Me.GetType().Equals(obj.GetType()) Then
					result = Me.Equals(DirectCast(obj, Sonderglasdaten))
				End If
			End If

			Return result
		End Function

#End Region


#Region "Implements IEquatable(Of Sonderglasdaten)"

		Public Overloads Function Equals(ByVal other As Sonderglasdaten) As Boolean Implements IEquatable(Of Sonderglasdaten).Equals
			Dim result As Boolean = False
			If Not ReferenceEquals(other, Nothing) Then
				' The same instance is equal without comparing its fields.
				If ReferenceEquals(other, Me) Then
					result = True
				Else
					' And does not short-circuit, so all twelve comparisons run every time. The
					' Single fields are compared exactly, so values that differ only by rounding
					' are unequal. The FixedString fields use their own Equals.
					If Me.sEinGlasArt.Equals(other.sEinGlasArt) And _
						 Me.iDicke = other.iDicke And _
						 Me.iMaxSzr = other.iMaxSzr And _
						 Me.sStrukV = other.sStrukV And _
						 Me.sStrukSch = other.sStrukSch And _
						 Me.sStrukS = other.sStrukS And _
						 Me.eProzI = other.eProzI And _
						 Me.sPreisGrp.Equals(other.sPreisGrp) And _
						 Me.sProzDM = other.sProzDM And _
						 Me.eAufPreis = other.eAufPreis And _
						 Me.iErsetzt = other.iErsetzt And _
						 Me.eMinKalkQm = other.eMinKalkQm Then

						result = True
					End If
				End If
			End If
			Return result
		End Function

#End Region


	End Class

End Namespace
