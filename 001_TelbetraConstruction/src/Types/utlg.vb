' Holds one set of user-door input values: an identifier, six blocking numbers, movement values, a
' six-character input string, a numeric value and two coordinates. It can be cloned, turned into
' bytes through ArchiveStream and compared by value. Serialize, Deserialize and SizeOf all use one
' property order: kennung, bldrnr, eax, eay, sperre, eingabe, wert, koord1, koord2. Equals and
' Clone cover that same set, so adding a property means updating all of them together.
Imports Telbetra.Construction.Text

Namespace Types
    ''' <summary>
    ''' User Door Variablen
    ''' </summary>
    Public NotInheritable Class utlg
        Implements ISimpleCloneable(Of utlg), ITransformable, IEquatable(Of utlg)

        ''' <summary>
        ''' Utility.Initialize gives the six blocking numbers the start value 0. The array already
        ''' exists because field initializers run first.
        ''' </summary>
        Public Sub New()
            Utility.Initialize(bldrnr, 0S)
        End Sub

        Public Sub New(transformation As Byte())
            Deserialize(transformation)
        End Sub

        ''' <summary>
        ''' Kennung
        ''' </summary>
        Public Property kennung As Char

        ''' <summary>
        ''' Dim (5) gives six entries, indices 0 to 5, and both the setter and Equals depend on that
        ''' fixed length.
        ''' </summary>
        Private m_bldrnr(5) As Short

        ''' <summary>
        ''' Blockade-Nummer, falls Sperre
        ''' </summary>
        Public Property bldrnr As Short()
            Get
                ' Returns the live array, so bldrnr(2) = 7 changes this instance without going
                ' through the setter.
                Return m_bldrnr
            End Get
            Set(value As Short())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If m_bldrnr.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_bldrnr, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' allgemeine Bewegung
        ''' </summary>
        Public Property eax As Short

        ''' <summary>
        ''' allgemeine Bewegung
        ''' </summary>
        Public Property eay As Short

        ''' <summary>
        ''' allgemeine Bewegung
        ''' </summary>
        Public Property m_x As Short

        ''' <summary>
        ''' allgemeine Bewegung
        ''' </summary>
        Public Property m_y As Short

        ''' <summary>
        ''' Zuordnung zur Bewegung
        ''' </summary>
        Public Property sperre As Char

        Private m_eingabe As New FixedString(6)

        ''' <summary>
        ''' Eingabewerte
        ''' </summary>
        Public Property eingabe As FixedString
            Get
                Return m_eingabe
            End Get
            Set(value As FixedString)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                ' Stores a new FixedString built from the value at the current width of six. The
                ' width stays fixed, and the caller's reference is not kept.
                m_eingabe = New FixedString(m_eingabe.Length, value)
            End Set
        End Property

        ''' <summary>
        ''' Zahlenwerte
        ''' </summary>
        Public Property wert As Single

        ''' <summary>
        ''' Koordinaten
        ''' </summary>
        Public Property koord1 As Short

        ''' <summary>
        ''' Koordinaten
        ''' </summary>
        Public Property koord2 As Short


#Region "Serialization"
        Private Const s_Version As Integer = 1

        ''' <summary>
        ''' Version of utlg
        ''' </summary>
        Public ReadOnly Property Version As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        Public Sub Deserialize(transformation As Byte()) Implements ITransformable.Deserialize
            Dim ams As New Framework.IO.ArchiveStream(transformation)
            Try
                Utility.Deserialize(ams, kennung)
                ' bldrnr comes second, matching its position in Serialize and SizeOf.
                Utility.Deserialize(ams, bldrnr)
                Utility.Deserialize(ams, eax)
                Utility.Deserialize(ams, eay)
                Utility.Deserialize(ams, sperre)
                Utility.Deserialize(ams, eingabe)
                Utility.Deserialize(ams, wert)
                Utility.Deserialize(ams, koord1)
                Utility.Deserialize(ams, koord2)
            Finally
                ams.Flush()
                ams.Close()
            End Try
        End Sub

        Public Function Clone() As utlg Implements ISimpleCloneable(Of utlg).Clone
            Dim t As New utlg
            t.kennung = kennung
            Array.Copy(bldrnr, t.bldrnr, bldrnr.Length)
            t.eax = eax
            t.eay = eay
            t.sperre = sperre
            ' eingabe.Clone goes through the setter, which wraps it once more in a six-wide
            ' FixedString.
            t.eingabe = eingabe.Clone
            t.wert = wert
            t.koord1 = koord1
            t.koord2 = koord2
            Return t
        End Function

        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Dim size As Integer = 0
            size += Utility.SizeOf(kennung)
            size += Utility.SizeOf(bldrnr)
            size += Utility.SizeOf(eax)
            size += Utility.SizeOf(eay)
            size += Utility.SizeOf(sperre)
            size += Utility.SizeOf(eingabe)
            size += Utility.SizeOf(wert)
            size += Utility.SizeOf(koord1)
            size += Utility.SizeOf(koord2)
            Return size
        End Function

        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim ams As New Framework.IO.ArchiveStream(SizeOf)
            Dim s() As Byte = Nothing
            Try
                ams.WriteBytes(Utility.Serialize(kennung))
                ams.WriteBytes(Utility.Serialize(bldrnr))
                ams.WriteBytes(Utility.Serialize(eax))
                ams.WriteBytes(Utility.Serialize(eay))
                ams.WriteBytes(Utility.Serialize(sperre))
                ams.WriteBytes(Utility.Serialize(eingabe))
                ams.WriteBytes(Utility.Serialize(wert))
                ams.WriteBytes(Utility.Serialize(koord1))
                ams.WriteBytes(Utility.Serialize(koord2))
                s = ams.ToArray
            Finally
                ams.Flush()
                ams.Close()
            End Try
            Return s
        End Function
#End Region


#Region "Object"
        Public Overrides Function Equals(obj As Object) As Boolean
            Dim result As Boolean = False
            ' The GetType comparison requires the exact runtime type utlg. Because the class is
            ' NotInheritable, this amounts to checking that obj is a utlg, and any other object or
            ' Nothing gives False.
            If Not ReferenceEquals(obj, Nothing) AndAlso Me.GetType.Equals(obj.GetType) Then
                result = Equals(CType(obj, utlg))
            End If
            Return result
        End Function

        Public Overloads Function Equals(other As utlg) As Boolean Implements IEquatable(Of utlg).Equals
            Dim result As Boolean = False
            If Not ReferenceEquals(other, Nothing) Then
                If ReferenceEquals(other, Me) Then
                    result = True
                Else
                    ' And, not AndAlso, is used, so all eight comparisons are evaluated before the
                    ' result is known. eingabe is compared with FixedString's = operator and wert
                    ' as a Single, so an instance whose wert is NaN equals another instance only
                    ' through the reference check above.
                    If other.kennung = kennung And _
                       other.eax = eax And _
                       other.eay = eay And _
                       other.sperre = sperre And _
                       other.eingabe = eingabe And _
                       other.wert = wert And _
                       other.koord1 = koord1 And _
                       other.koord2 = koord2 Then
                        ' The array check starts from True and drops to False at the first
                        ' differing slot. For example, {1,2,0,0,0,0} against {1,3,0,0,0,0} stops
                        ' at index 1. Both arrays always have six entries because m_bldrnr is
                        ' never reassigned and the setter refuses other lengths, so indexing this
                        ' array with other's length stays in range.
                        result = True
                        For index = 0 To other.bldrnr.Length - 1
                            If Not bldrnr(index) = other.bldrnr(index) Then
                                result = False
                                Exit For
                            End If
                        Next
                    End If
                End If
            End If
            Return result
        End Function

        ''' <summary>
        ''' Predefines whether two instances of the type are to be regarded as equal.
        ''' </summary>
        Public Shared Operator =(left As utlg, right As utlg) As Boolean
            ' A Nothing left side is equal only to a Nothing right side. Otherwise Equals decides,
            ' and it returns False for a Nothing right side.
            Dim result As Boolean = False
            If Not ReferenceEquals(left, Nothing) Then
                result = left.Equals(right)
            Else
                result = ReferenceEquals(right, Nothing)
            End If
            Return result
        End Operator

        ''' <summary>
        ''' Predefines whether two instances of the type are not to be regarded as equal.
        ''' </summary>
        Public Shared Operator <>(left As utlg, right As utlg) As Boolean
            ' Mirrors the = operator case by case, so a <> b is always Not (a = b), including when
            ' either side is Nothing.
            Dim result As Boolean = False
            If Not ReferenceEquals(left, Nothing) Then
                result = Not left.Equals(right)
            Else
                result = Not ReferenceEquals(right, Nothing)
            End If
            Return result
        End Operator
#End Region
    End Class
End Namespace
