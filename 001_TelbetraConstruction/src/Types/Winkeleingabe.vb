' Holds one record of eleven fields that round-trips to a byte array through
' Telbetra.Framework.IO.ArchiveStream. Serialize sizes the stream with SizeOf and writes the
' fields in declaration order. Deserialize, which the byte-array constructor also runs, reads them
' back in that same order. Serialize, Deserialize, SizeOf, Clone and Equals must therefore all
' cover the same fields, and the first three in the same sequence. Equality compares every field,
' and the = and <> operators go through it after handling Nothing. The eingabe text is a
' fixed-length string that each constructor creates before anything else touches it.
Namespace Types
    Public NotInheritable Class winkeleingabe
        Implements ISimpleCloneable(Of winkeleingabe)
        Implements ITransformable
        Implements IEquatable(Of winkeleingabe)

        ''' <summary>
        ''' Reported only through Version. Serialize does not write it into the byte array, so the
        ''' byte layout carries no version marker.
        ''' </summary>
        Private Const s_Version As Integer = 1

#Region "Public-Properties"
        ''' <summary>
        ''' Nothing = Nothing gives True, because result starts as whether right is Nothing. Once
        ''' left is set, left.Equals decides, so x = Nothing gives False, and Nothing = x also gives
        ''' False.
        ''' </summary>
        Public Overloads Shared Operator =(ByVal left As winkeleingabe, ByVal right As winkeleingabe) As Boolean
            Dim result As Boolean = ReferenceEquals(right, Nothing)
            If Not ReferenceEquals(left, Nothing) Then
                result = left.Equals(right)
            End If
            Return result
        End Operator

        ''' <summary>
        ''' Mirror of =: Nothing &lt;&gt; Nothing gives False and Nothing &lt;&gt; x gives True.
        ''' With left set, the answer is the negation of left.Equals(right).
        ''' </summary>
        Public Overloads Shared Operator <>(ByVal left As winkeleingabe, ByVal right As winkeleingabe) As Boolean
            Dim result As Boolean = Not ReferenceEquals(right, Nothing)
            If Not ReferenceEquals(left, Nothing) Then
                result = Not left.Equals(right)
            End If
            Return result
        End Operator
#End Region

#Region "Public-Interface"
        Public Sub New()
            ' Length 5 fixes the size of eingabe for the object's life, because the eingabe setter
            ' always rebuilds the string at m_eingabe.Length.
            m_eingabe = New Text.FixedString(5)
        End Sub

        Public Sub New(ByVal transformation() As Byte)
            ' Must come before Deserialize, which hands the eingabe getter's value to
            ' Utility.Deserialize, so m_eingabe has to exist first.
            m_eingabe = New Text.FixedString(5)
            Deserialize(transformation)
        End Sub

        Public Property bldrnr() As Int16
            Get
                Return m_bldrnr
            End Get
            Set(ByVal value As Int16)
                m_bldrnr = value
            End Set
        End Property

        Public Property berechtyp() As Char
            Get
                Return m_berechtyp
            End Get
            Set(ByVal value As Char)
                m_berechtyp = value
            End Set
        End Property

        Public Property eax() As Int16
            Get
                Return m_eax
            End Get
            Set(ByVal value As Int16)
                m_eax = value
            End Set
        End Property

        Public Property eay() As Int16
            Get
                Return m_eay
            End Get
            Set(ByVal value As Int16)
                m_eay = value
            End Set
        End Property

        Public Property eingabe() As Text.FixedString
            Get
                Return m_eingabe
            End Get
            Set(ByVal value As Text.FixedString)
                ' Nothing is refused so m_eingabe can never become Nothing. Clone, SizeOf,
                ' Serialize and Equals all read eingabe without checking.
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' Stores a FixedString built at the current length rather than the caller's
                ' object, so the length set by the constructor is kept.
                m_eingabe = New Text.FixedString(m_eingabe.Length, value)
            End Set
        End Property

        Public Property sperre() As Char
            Get
                Return m_sperre
            End Get
            Set(ByVal value As Char)
                m_sperre = value
            End Set
        End Property

        Public Property plwink() As Single
            Get
                Return m_plwink
            End Get
            Set(ByVal value As Single)
                m_plwink = value
            End Set
        End Property

        Public Property mpx() As Int16
            Get
                Return m_mpx
            End Get
            Set(ByVal value As Int16)
                m_mpx = value
            End Set
        End Property

        Public Property mpy() As Int16
            Get
                Return m_mpy
            End Get
            Set(ByVal value As Int16)
                m_mpy = value
            End Set
        End Property

        Public Property awi() As Int16
            Get
                Return m_awi
            End Get
            Set(ByVal value As Int16)
                m_awi = value
            End Set
        End Property

        Public Property ewi() As Int16
            Get
                Return m_ewi
            End Get
            Set(ByVal value As Int16)
                m_ewi = value
            End Set
        End Property

        ''' <summary>
        ''' Constant 1 for every instance; Serialize and Deserialize do not consult it.
        ''' </summary>
        Public ReadOnly Property Version() As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        ''' <summary>
        ''' Reads in exactly the order Serialize writes: bldrnr, berechtyp, eax, eay, eingabe,
        ''' sperre, plwink, mpx, mpy, awi, ewi. Reordering either side, or adding a field to only
        ''' one of them, misplaces every later value.
        ''' </summary>
        Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
            Dim stream As New Telbetra.Framework.IO.ArchiveStream(transformation)
            Try
                Utility.Deserialize(Of Int16)(stream, bldrnr)
                Utility.Deserialize(Of Char)(stream, berechtyp)
                Utility.Deserialize(Of Int16)(stream, eax)
                Utility.Deserialize(Of Int16)(stream, eay)
                Utility.Deserialize(stream, eingabe)
                Utility.Deserialize(Of Char)(stream, sperre)
                Utility.Deserialize(Of Single)(stream, plwink)
                Utility.Deserialize(Of Int16)(stream, mpx)
                Utility.Deserialize(Of Int16)(stream, mpy)
                Utility.Deserialize(Of Int16)(stream, awi)
                Utility.Deserialize(Of Int16)(stream, ewi)
            Finally
                ' The Finally block flushes and closes the stream whether or not a read throws.
                stream.Flush()
                stream.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Copies each field into a new instance. eingabe is cloned, and the new instance's setter
        ''' then rebuilds it at length 5.
        ''' </summary>
        Public Function Clone() As winkeleingabe Implements ISimpleCloneable(Of winkeleingabe).Clone
            Return New winkeleingabe With {
                .bldrnr = Me.bldrnr, .berechtyp = Me.berechtyp,
                .eax = Me.eax, .eay = Me.eay, .eingabe = Me.eingabe.Clone(), .sperre = Me.sperre,
                .plwink = Me.plwink, .mpx = Me.mpx, .mpy = Me.mpy,
                .awi = Me.awi, .ewi = Me.ewi}
        End Function

        ''' <summary>
        ''' Sums the serialized size of each field. The leading 0 only starts the addition.
        ''' Serialize uses the total as the stream's starting size, so this list must cover the same
        ''' fields Serialize writes.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Return 0 + Utility.SizeOf(Of Int16)(Me.bldrnr) + _
                    Utility.SizeOf(Of Char)(Me.berechtyp) + _
                    Utility.SizeOf(Of Int16)(Me.eax) + _
                    Utility.SizeOf(Of Int16)(Me.eay) + _
                    Utility.SizeOf(Me.eingabe) + _
                    Utility.SizeOf(Of Char)(Me.sperre) + _
                    Utility.SizeOf(Of Single)(Me.plwink) + _
                    Utility.SizeOf(Of Int16)(Me.mpx) + _
                    Utility.SizeOf(Of Int16)(Me.mpy) + _
                    Utility.SizeOf(Of Int16)(Me.awi) + _
                    Utility.SizeOf(Of Int16)(Me.ewi)
        End Function

        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            ' The stream is created with SizeOf's total before any bytes are written.
            Dim stream As New Telbetra.Framework.IO.ArchiveStream(Me.SizeOf)
            Dim transformation() As Byte = Nothing
            Try
                stream.WriteBytes(Utility.Serialize(Of Int16)(Me.bldrnr))
                stream.WriteBytes(Utility.Serialize(Of Char)(Me.berechtyp))
                stream.WriteBytes(Utility.Serialize(Of Int16)(Me.eax))
                stream.WriteBytes(Utility.Serialize(Of Int16)(Me.eay))
                stream.WriteBytes(Utility.Serialize(Me.eingabe))
                stream.WriteBytes(Utility.Serialize(Of Char)(Me.sperre))
                stream.WriteBytes(Utility.Serialize(Of Single)(Me.plwink))
                stream.WriteBytes(Utility.Serialize(Of Int16)(Me.mpx))
                stream.WriteBytes(Utility.Serialize(Of Int16)(Me.mpy))
                stream.WriteBytes(Utility.Serialize(Of Int16)(Me.awi))
                stream.WriteBytes(Utility.Serialize(Of Int16)(Me.ewi))
                ' The array is taken here, before the Finally block closes the stream.
                transformation = stream.ToArray
            Finally
                stream.Flush()
                stream.Close()
            End Try
            Return transformation
        End Function
#End Region

#Region "Non-Public Interface"
        Private m_bldrnr As Int16
        Private m_berechtyp As Char
        Private m_eax As Int16
        Private m_eay As Int16
        ''' <summary>
        ''' Never Nothing after construction: both constructors create it, and the setter refuses
        ''' Nothing.
        ''' </summary>
        Private m_eingabe As Text.FixedString
        Private m_sperre As Char
        Private m_plwink As Single
        Private m_mpx As Int16
        Private m_mpy As Int16
        Private m_awi As Int16
        Private m_ewi As Int16
#End Region

#Region "Object"
        ''' <summary>
        ''' The GetType comparison accepts only another winkeleingabe. Nothing, or any other type,
        ''' gives False before the typed overload runs.
        ''' </summary>
        Public Overrides Function Equals(ByVal obj As Object) As Boolean
            Dim result As Boolean = False
            If Not ReferenceEquals(obj, Nothing) AndAlso Me.GetType().Equals(obj.GetType()) Then
                result = Me.Equals(DirectCast(obj, winkeleingabe))
            End If
            Return result
        End Function

        Public Overloads Function Equals(ByVal other As winkeleingabe) As Boolean Implements IEquatable(Of winkeleingabe).Equals
            Dim result As Boolean = False
            If Not ReferenceEquals(other, Nothing) Then
                ' The same reference is equal at once. Otherwise all eleven fields must match, and
                ' they are joined with And, so every comparison runs. plwink is compared as a
                ' Single, so a NaN there makes a copy unequal to its source, while the instance
                ' still equals itself through this reference check. eingabe uses the FixedString =
                ' operator.
                If ReferenceEquals(other, Me) Then
                    result = True
                ElseIf other.bldrnr = Me.bldrnr And _
                            other.berechtyp = Me.berechtyp And _
                            other.eax = Me.eax And _
                            other.eay = Me.eay And _
                            other.eingabe = Me.eingabe And _
                            other.sperre = Me.sperre And _
                            other.plwink = Me.plwink And _
                            other.mpx = Me.mpx And _
                            other.mpy = Me.mpy And _
                            other.awi = Me.awi And _
                            other.ewi = Me.ewi Then
                    result = True
                End If
            End If
            Return result
        End Function
#End Region
    End Class

End Namespace
