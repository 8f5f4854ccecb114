' Holds a record of shorts, characters, one six-character FixedString and a single, with value
' equality, cloning and conversion to and from bytes through ArchiveStream. Serialize, Deserialize
' and SizeOf walk the same sixteen fields in one fixed order, which is the byte layout, and Equals
' compares those same sixteen. The two properties m_x and m_y sit outside all of these. Clone
' copies them, but they are never written, read, counted or compared, so they are lost in a byte
' round trip, and two objects that differ only there are equal.
Imports Telbetra.Construction.Types

Namespace Types

	Public NotInheritable Class prsutlg
		Implements IEquatable(Of prsutlg), ISimpleCloneable(Of prsutlg), ITransformable


#Region "Constants"

		''' <summary>
		''' Returned by Version only; the serialized bytes carry no version marker.
		''' </summary>
		Private Const s_Version As Integer = 1

#End Region

#Region "Constructors"

		''' <summary>
		''' A Nothing left side yields True only when the right side is also Nothing. A Nothing
		''' right side otherwise reaches Equals, which returns False.
		''' </summary>
		Public Shared Operator =(ByVal left As prsutlg, ByVal right As prsutlg) As Boolean
			Dim bResult As Boolean = False
			' right is typed prsutlg here, so this calls the IEquatable overload directly and
			' skips the type check in Equals(Object).
			If Object.ReferenceEquals(left, Nothing) Then bResult = Object.ReferenceEquals(right, Nothing) Else bResult = left.Equals(right)
			Return bResult
		End Operator

		''' <summary>
		''' With a Nothing left side this returns True unless the right side is also Nothing, so
		''' = and &lt;&gt; are exact opposites.
		''' </summary>
		Public Shared Operator <>(ByVal left As prsutlg, ByVal right As prsutlg) As Boolean
			Dim bResult As Boolean = False
			If Object.ReferenceEquals(left, Nothing) Then bResult = Not Object.ReferenceEquals(right, Nothing) Else bResult = Not left.Equals(right)
			Return bResult
		End Operator

		Sub New()
			MyBase.New()
		End Sub

		''' <summary>
		''' The field initializers run first and create a fresh six-character eingabe, then
		''' Deserialize overwrites the values. m_x and m_y stay zero because they are not part of
		''' the stream.
		''' </summary>
		Sub New(ByVal transformation As Byte())
			Deserialize(transformation)
		End Sub

#End Region

#Region "Fields"

		Private m_koord1 As Short
		Private m_typ1 As Char
		Private m_merkmal1 As Char
		Private m_ken1 As Char
		Private m_nr1 As Short
		Private m_koord2 As Short
		Private m_typ2 As Char
		Private m_merkmal2 As Char
		Private m_ken2 As Char
		Private m_nr2 As Short
		Private m_teilung As Char
		Private m_eax As Short
		Private m_eay As Short
		Private m_mx As Short
		Private m_my As Short
		''' <summary>
		''' The length of 6 set here lasts for the object's life, because the setter rebuilds the
		''' value using m_eingabe.Length instead of keeping the given instance.
		''' </summary>
		Private m_eingabe As New Text.FixedString(6)
		Private m_sperre As Char
		Private m_wert As Single

#End Region

#Region "Properties"

		Public Property koord1() As Short
			Get
				Return m_koord1
			End Get
			Set(ByVal Value As Short)
				m_koord1 = Value
			End Set
		End Property

		Public Property typ1() As Char
			Get
				Return m_typ1
			End Get
			Set(ByVal Value As Char)
				m_typ1 = Value
			End Set
		End Property

		Public Property merkmal1() As Char
			Get
				Return m_merkmal1
			End Get
			Set(ByVal Value As Char)
				m_merkmal1 = Value
			End Set
		End Property

		Public Property ken1() As Char
			Get
				Return m_ken1
			End Get
			Set(ByVal Value As Char)
				m_ken1 = Value
			End Set
		End Property

		Public Property nr1() As Short
			Get
				Return m_nr1
			End Get
			Set(ByVal Value As Short)
				m_nr1 = Value
			End Set
		End Property

		Public Property koord2() As Short
			Get
				Return m_koord2
			End Get
			Set(ByVal Value As Short)
				m_koord2 = Value
			End Set
		End Property

		Public Property typ2() As Char
			Get
				Return m_typ2
			End Get
			Set(ByVal Value As Char)
				m_typ2 = Value
			End Set
		End Property

		Public Property merkmal2() As Char
			Get
				Return m_merkmal2
			End Get
			Set(ByVal Value As Char)
				m_merkmal2 = Value
			End Set
		End Property

		Public Property ken2() As Char
			Get
				Return m_ken2
			End Get
			Set(ByVal Value As Char)
				m_ken2 = Value
			End Set
		End Property

		Public Property nr2() As Short
			Get
				Return m_nr2
			End Get
			Set(ByVal Value As Short)
				m_nr2 = Value
			End Set
		End Property

		Public Property teilung() As Char
			Get
				Return m_teilung
			End Get
			Set(ByVal Value As Char)
				m_teilung = Value
			End Set
		End Property

		Public Property eax() As Short
			Get
				Return m_eax
			End Get
			Set(ByVal Value As Short)
				m_eax = Value
			End Set
		End Property

		Public Property eay() As Short
			Get
				Return m_eay
			End Get
			Set(ByVal Value As Short)
				m_eay = Value
			End Set
		End Property

		''' <summary>
		''' This public property is backed by the field m_mx, and m_y is backed by m_my. The
		''' property names look like field names, but they are the accessors.
		''' </summary>
		Public Property m_x() As Short
			Get
				Return m_mx
			End Get
			Set(ByVal Value As Short)
				m_mx = Value
			End Set
		End Property

		Public Property m_y() As Short
			Get
				Return m_my
			End Get
			Set(ByVal Value As Short)
				m_my = Value
			End Set
		End Property

		Public Property eingabe() As Text.FixedString
			Get
				Return m_eingabe
			End Get
			Set(ByVal Value As Text.FixedString)
				If Value Is Nothing Then Throw New ArgumentNullException("value")
				' Builds a new FixedString of the current length from Value, so the stored
				' instance is always a new object, never the caller's.
				m_eingabe = New Text.FixedString(m_eingabe.Length, Value)
			End Set
		End Property

		Public Property sperre() As Char
			Get
				Return m_sperre
			End Get
			Set(ByVal Value As Char)
				m_sperre = Value
			End Set
		End Property

		Public Property wert() As Single
			Get
				Return m_wert
			End Get
			Set(ByVal Value As Single)
				m_wert = Value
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
		''' Reads must follow the exact order of Serialize. Swapping two same-typed fields such as
		''' koord1 and nr1 would still read without error but put each value in the other field.
		''' Flush and Close in Finally run even when a read throws.
		''' </summary>
		Public Sub Deserialize(ByVal transformation As Byte()) Implements ITransformable.Deserialize
			Dim stream As New Telbetra.Framework.IO.ArchiveStream(transformation)
			Try
				Utility.Deserialize(stream, Me.koord1)
				Utility.Deserialize(stream, Me.typ1)
				Utility.Deserialize(stream, Me.merkmal1)
				Utility.Deserialize(stream, Me.ken1)
				Utility.Deserialize(stream, Me.nr1)
				Utility.Deserialize(stream, Me.koord2)
				Utility.Deserialize(stream, Me.typ2)
				Utility.Deserialize(stream, Me.merkmal2)
				Utility.Deserialize(stream, Me.ken2)
				Utility.Deserialize(stream, Me.nr2)
				Utility.Deserialize(stream, Me.teilung)
				Utility.Deserialize(stream, Me.eax)
				Utility.Deserialize(stream, Me.eay)
				Utility.Deserialize(stream, Me.eingabe)
				Utility.Deserialize(stream, Me.sperre)
				Utility.Deserialize(stream, Me.wert)
			Finally
				stream.Flush()
				stream.Close()
			End Try
		End Sub

#End Region

#Region "ISimpleCloneable Members"

		Public Function Clone() As prsutlg Implements ISimpleCloneable(Of prsutlg).Clone
			Dim other As New prsutlg()
			With other
				.koord1 = Me.koord1
				.typ1 = Me.typ1
				.merkmal1 = Me.merkmal1
				.ken1 = Me.ken1
				.nr1 = Me.nr1
				.koord2 = Me.koord2
				.typ2 = Me.typ2
				.merkmal2 = Me.merkmal2
				.ken2 = Me.ken2
				.nr2 = Me.nr2
				.teilung = Me.teilung
				.eax = Me.eax
				.eay = Me.eay
				.m_x = Me.m_x
				.m_y = Me.m_y
				' The cloned eingabe passes through a setter that builds yet another FixedString
				' of length 6, so the copy's value is a separate instance.
				.eingabe = Me.eingabe.Clone()
				.sperre = Me.sperre
				.wert = Me.wert
			End With
			Return other
		End Function


		Public Function SizeOf() As Integer Implements ITransformable.SizeOf
			Return 0 _
				+ Utility.SizeOf(Me.koord1) _
				+ Utility.SizeOf(Me.typ1) _
				+ Utility.SizeOf(Me.merkmal1) _
				+ Utility.SizeOf(Me.ken1) _
				+ Utility.SizeOf(Me.nr1) _
				+ Utility.SizeOf(Me.koord2) _
				+ Utility.SizeOf(Me.typ2) _
				+ Utility.SizeOf(Me.merkmal2) _
				+ Utility.SizeOf(Me.ken2) _
				+ Utility.SizeOf(Me.nr2) _
				+ Utility.SizeOf(Me.teilung) _
				+ Utility.SizeOf(Me.eax) _
				+ Utility.SizeOf(Me.eay) _
				+ Utility.SizeOf(Me.eingabe) _
				+ Utility.SizeOf(Me.sperre) _
				+ Utility.SizeOf(Me.wert)
		End Function

		Public Function Serialize() As Byte() Implements ITransformable.Serialize
			Dim result As Byte() = Nothing
			' SizeOf sets the stream's capacity, so it must cover the same sixteen fields written
			' below.
			Dim stream As New Telbetra.Framework.IO.ArchiveStream(SizeOf())
			Try
				stream.WriteBytes(Utility.Serialize(Me.koord1))
				stream.WriteBytes(Utility.Serialize(Me.typ1))
				stream.WriteBytes(Utility.Serialize(Me.merkmal1))
				stream.WriteBytes(Utility.Serialize(Me.ken1))
				stream.WriteBytes(Utility.Serialize(Me.nr1))
				stream.WriteBytes(Utility.Serialize(Me.koord2))
				stream.WriteBytes(Utility.Serialize(Me.typ2))
				stream.WriteBytes(Utility.Serialize(Me.merkmal2))
				stream.WriteBytes(Utility.Serialize(Me.ken2))
				stream.WriteBytes(Utility.Serialize(Me.nr2))
				stream.WriteBytes(Utility.Serialize(Me.teilung))
				stream.WriteBytes(Utility.Serialize(Me.eax))
				stream.WriteBytes(Utility.Serialize(Me.eay))
				stream.WriteBytes(Utility.Serialize(Me.eingabe))
				stream.WriteBytes(Utility.Serialize(Me.sperre))
				stream.WriteBytes(Utility.Serialize(Me.wert))
				result = stream.ToArray()
			Finally
				stream.Flush()
				stream.Close()
			End Try
			Return result
		End Function

#End Region

#Region "System.Object overrides"

		Public Overrides Function Equals(ByVal obj As Object) As Boolean
			Dim bResult As Boolean = False
			' Since the class is NotInheritable, the GetType comparison accepts only prsutlg
			' instances. Any other type, or Nothing, yields False.
			If (False = Object.ReferenceEquals(obj, Nothing) AndAlso Me.GetType().Equals(obj.GetType())) Then
				bResult = Equals(DirectCast(obj, prsutlg))
			End If
			Return bResult
		End Function

#End Region

#Region "IEquatable(of prsutlg) Members"

		Public Overloads Function Equals(ByVal other As prsutlg) As Boolean Implements IEquatable(Of prsutlg).Equals
			Dim bResult As Boolean = False
			' Nothing yields False, matching how the = operator treats a Nothing right side.
			If (Not Object.ReferenceEquals(other, Nothing)) Then
				If Object.ReferenceEquals(other, Me) Then
					bResult = True
				ElseIf (other.koord1 = Me.koord1 _
						And other.typ1 = Me.typ1 _
						And other.merkmal1 = Me.merkmal1 _
						And other.ken1 = Me.ken1 _
						And other.nr1 = Me.nr1 _
						And other.koord2 = Me.koord2 _
						And other.typ2 = Me.typ2 _
						And other.merkmal2 = Me.merkmal2 _
						And other.ken2 = Me.ken2 _
						And other.nr2 = Me.nr2 _
						And other.teilung = Me.teilung _
						And other.eax = Me.eax _
						And other.eay = Me.eay _
						And other.eingabe = Me.eingabe _
						And other.sperre = Me.sperre _
						And other.wert = Me.wert) Then
					' The comparison above uses And, not AndAlso, so all sixteen comparisons run
					' even after one fails. wert is compared with = on Single, so a NaN wert makes
					' an object unequal to its own clone. The reference check above still makes
					' such an object equal to itself.
					bResult = True
				End If
			End If
			Return bResult
		End Function

#End Region

	End Class

End Namespace
