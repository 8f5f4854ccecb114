' Defines record types that copy themselves; three of them (Standarddaten,
' StandardSonderVergleich, StandardundSonderGlas) also turn into byte arrays and back. Each of
' those three writes its fields in a fixed sequence with Utility.Serialize into an ArchiveStream
' sized by its own SizeOf. Deserialize reads the fields back in that same sequence, so the field
' order in Deserialize, SizeOf and Serialize together forms the byte layout. StandardundSonderGlas
' nests Standarddaten and StandardSonderVergleich and hands their bytes, sizes and copies on to
' Utility and their Clone methods. Fixed-length members keep their length: FixedString values are
' rebuilt at the field's own length, and most array setters copy into the existing array after a
' length check.
Imports Telbetra.Framework.IO
Imports Telbetra.Construction.Text

Namespace Types
    ''' <summary>
    ''' Holds iBreite and sLbez and copies itself; it has no byte form.
    ''' </summary>
    Public NotInheritable Class SprTyp6
        Implements ISimpleCloneable(Of SprTyp6)

        Public Property iBreite() As Short
        ''' <summary>
        ''' Rejects Nothing, so sLbez always holds a string; it starts as String.Empty.
        ''' </summary>
        Public Property sLbez() As String
            Get
                Return m_sLbez
            End Get
            Set(ByVal value As String)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sLbez = value
            End Set
        End Property
        Private m_sLbez As String = String.Empty

        ''' <summary>
        ''' .NET strings are immutable, so sharing sLbez between the original and the copy still
        ''' gives an independent clone.
        ''' </summary>
        Public Function Clone() As SprTyp6 Implements ISimpleCloneable(Of Types.SprTyp6).Clone
            Return New SprTyp6() With {.iBreite = Me.iBreite, .sLbez = Me.sLbez}
        End Function
    End Class

    ''' <summary>
    ''' Value type for a set of standard fields, with field-by-field equality and a positional byte
    ''' form.
    ''' </summary>
    Public NotInheritable Class Standarddaten
        Implements ISimpleCloneable(Of Standarddaten), ITransformable, IEquatable(Of Standarddaten)

        ''' <summary>
        ''' Two Nothing operands are equal. A Nothing left operand with an instance on the right
        ''' gives False.
        ''' </summary>
        Public Shared Operator =(ByVal left As Standarddaten, ByVal right As Standarddaten) As Boolean
            Dim result As Boolean = False
            If Not ReferenceEquals(left, Nothing) Then result = left.Equals(right) Else result = ReferenceEquals(right, Nothing)
            Return result
        End Operator

        ''' <summary>
        ''' Always gives the opposite of =, including when either side is Nothing.
        ''' </summary>
        Public Shared Operator <>(ByVal left As Standarddaten, ByVal right As Standarddaten) As Boolean
            Dim result As Boolean = False
            If Not ReferenceEquals(left, Nothing) Then result = Not left.Equals(right) Else result = Not ReferenceEquals(right, Nothing)
            Return result
        End Operator

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Builds an instance straight from bytes written by Serialize. Field initializers run
        ''' before Deserialize, so sEinGlasArt and sArithm already exist at their fixed sizes when
        ''' the stream is read into them.
        ''' </summary>
        Public Sub New(ByVal transformation() As Byte)
            MyBase.New()
            Me.Deserialize(transformation)
        End Sub

        Public Property sEinGlasArt() As FixedString
            Get
                Return m_sEinGlasArt
            End Get
            Set(ByVal value As FixedString)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' Copies the incoming text into a new FixedString with the field's current length.
                ' The stored value therefore keeps the length set by the field initializer,
                ' whatever the argument's length. The caller's instance is never stored.
                m_sEinGlasArt = New FixedString(m_sEinGlasArt.Length, value)
            End Set
        End Property
        Private m_sEinGlasArt As New FixedString(6)
        Public Property sKombi() As Char
        Public Property iRaster() As Short
        Public Property iRabstufe() As Short
        Public Property iGewicht() As Short
        Public Property sArithm() As FixedStringCollection
            Get
                Return m_sArithm
            End Get
            Set(ByVal value As FixedStringCollection)
                ' Stores the caller's collection itself, not a copy, so later changes made through
                ' that reference show up in this object; Clone hands it a separate copy made by
                ' sArithm.Clone.
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sArithm = value
            End Set
        End Property
        Private m_sArithm As New FixedStringCollection(2, 6)
        Public Property eMehrPrLzr1() As Single
        Public Property iVglmmLzr1() As Short
        Public Property eMehrPrLzr2() As Single
        Public Property iVglmmLzr2() As Short
        Public Property eMehrPr3f() As Single
        Public Property eMehrPrUV() As Single
        Public Property iPrBerArt() As Short
        Public Property ePrFuel() As Single
        Public Property eMindMass() As Single
        Public Property iMinKalkMass() As Short
        Public Property eMinKalkQm() As Single
        Public Property eUgWert() As Single
        Public Property ePsiWert() As Single

        ''' <summary>
        ''' Returns s_Version. Serialize does not write this number into the bytes, so the output
        ''' carries no version marker.
        ''' </summary>
        Public ReadOnly Property Version As Integer Implements ITransformable.Version
            Get
                Return Standarddaten.s_Version
            End Get
        End Property
        Private Const s_Version As Integer = 1I

        ''' <summary>
        ''' The layout is positional: moving, adding or removing a field here without the same
        ''' change in Serialize and SizeOf shifts every later field. If a read throws, Finally still
        ''' closes the stream, and fields read before the failure keep their new values.
        ''' </summary>
        Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
            Dim tStrm As ArchiveStream = New ArchiveStream(transformation)
            Try
                Utility.Deserialize(tStrm, Me.sEinGlasArt)
                Utility.Deserialize(tStrm, Me.sKombi)
                Utility.Deserialize(tStrm, Me.iRaster)
                Utility.Deserialize(tStrm, Me.iRabstufe)
                Utility.Deserialize(tStrm, Me.iGewicht)
                Utility.Deserialize(tStrm, Me.sArithm)
                Utility.Deserialize(tStrm, Me.eMehrPrLzr1)
                Utility.Deserialize(tStrm, Me.iVglmmLzr1)
                Utility.Deserialize(tStrm, Me.eMehrPrLzr2)
                Utility.Deserialize(tStrm, Me.iVglmmLzr2)
                Utility.Deserialize(tStrm, Me.eMehrPr3f)
                Utility.Deserialize(tStrm, Me.eMehrPrUV)
                Utility.Deserialize(tStrm, Me.iPrBerArt)
                Utility.Deserialize(tStrm, Me.ePrFuel)
                Utility.Deserialize(tStrm, Me.eMindMass)
                Utility.Deserialize(tStrm, Me.iMinKalkMass)
                Utility.Deserialize(tStrm, Me.eMinKalkQm)
                Utility.Deserialize(tStrm, Me.eUgWert)
                Utility.Deserialize(tStrm, Me.ePsiWert)
            Finally
                tStrm.Flush()
                tStrm.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Deep copy: the two reference fields get their own copies, and the rest are value types
        ''' copied as they are. sEinGlasArt also passes through its setter, so the cloned
        ''' FixedString is rebuilt once more at the field's length.
        ''' </summary>
        Public Function Clone() As Standarddaten Implements ISimpleCloneable(Of Types.Standarddaten).Clone
            Return New Standarddaten() With {.sEinGlasArt = Me.sEinGlasArt.Clone,
                                    .sKombi = Me.sKombi,
                                    .iRaster = Me.iRaster,
                                    .iRabstufe = Me.iRabstufe,
                                    .iGewicht = Me.iGewicht,
                                    .sArithm = Me.sArithm.Clone,
                                    .eMehrPrLzr1 = Me.eMehrPrLzr1,
                                    .iVglmmLzr1 = Me.iVglmmLzr1,
                                    .eMehrPrLzr2 = Me.eMehrPrLzr2,
                                    .iVglmmLzr2 = Me.iVglmmLzr2,
                                    .eMehrPr3f = Me.eMehrPr3f,
                                    .eMehrPrUV = Me.eMehrPrUV,
                                    .iPrBerArt = Me.iPrBerArt,
                                    .ePrFuel = Me.ePrFuel,
                                    .eMindMass = Me.eMindMass,
                                    .iMinKalkMass = Me.iMinKalkMass,
                                    .eMinKalkQm = Me.eMinKalkQm,
                                    .eUgWert = Me.eUgWert,
                                    .ePsiWert = Me.ePsiWert}
        End Function

        ''' <summary>
        ''' Sums the sizes of exactly the fields Serialize writes. Serialize passes this total to
        ''' the ArchiveStream constructor, so a field added to Serialize must also be added here.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Return 0I + Utility.SizeOf(Me.sEinGlasArt) +
                Utility.SizeOf(Me.sKombi) +
                Utility.SizeOf(Me.iRaster) +
                Utility.SizeOf(Me.iRabstufe) +
                Utility.SizeOf(Me.iGewicht) +
                Utility.SizeOf(Me.sArithm) +
                Utility.SizeOf(Me.eMehrPrLzr1) +
                Utility.SizeOf(Me.iVglmmLzr1) +
                Utility.SizeOf(Me.eMehrPrLzr2) +
                Utility.SizeOf(Me.iVglmmLzr2) +
                Utility.SizeOf(Me.eMehrPr3f) +
                Utility.SizeOf(Me.eMehrPrUV) +
                Utility.SizeOf(Me.iPrBerArt) +
                Utility.SizeOf(Me.ePrFuel) +
                Utility.SizeOf(Me.eMindMass) +
                Utility.SizeOf(Me.iMinKalkMass) +
                Utility.SizeOf(Me.eMinKalkQm) +
                Utility.SizeOf(Me.eUgWert) +
                Utility.SizeOf(Me.ePsiWert)
        End Function

        ''' <summary>
        ''' Writes each field's bytes in sequence and takes the result with ToArray before Finally
        ''' closes the stream. If a write throws, the stream is still closed and the exception
        ''' leaves the method before Return, so a failed write never returns a partial array.
        ''' </summary>
        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim tStrm As ArchiveStream = New ArchiveStream(Me.SizeOf)
            Dim bytes() As Byte = Nothing
            Try
                tStrm.WriteBytes(Utility.Serialize(Me.sEinGlasArt))
                tStrm.WriteBytes(Utility.Serialize(Me.sKombi))
                tStrm.WriteBytes(Utility.Serialize(Me.iRaster))
                tStrm.WriteBytes(Utility.Serialize(Me.iRabstufe))
                tStrm.WriteBytes(Utility.Serialize(Me.iGewicht))
                tStrm.WriteBytes(Utility.Serialize(Me.sArithm))
                tStrm.WriteBytes(Utility.Serialize(Me.eMehrPrLzr1))
                tStrm.WriteBytes(Utility.Serialize(Me.iVglmmLzr1))
                tStrm.WriteBytes(Utility.Serialize(Me.eMehrPrLzr2))
                tStrm.WriteBytes(Utility.Serialize(Me.iVglmmLzr2))
                tStrm.WriteBytes(Utility.Serialize(Me.eMehrPr3f))
                tStrm.WriteBytes(Utility.Serialize(Me.eMehrPrUV))
                tStrm.WriteBytes(Utility.Serialize(Me.iPrBerArt))
                tStrm.WriteBytes(Utility.Serialize(Me.ePrFuel))
                tStrm.WriteBytes(Utility.Serialize(Me.eMindMass))
                tStrm.WriteBytes(Utility.Serialize(Me.iMinKalkMass))
                tStrm.WriteBytes(Utility.Serialize(Me.eMinKalkQm))
                tStrm.WriteBytes(Utility.Serialize(Me.eUgWert))
                tStrm.WriteBytes(Utility.Serialize(Me.ePsiWert))
                bytes = tStrm.ToArray()
            Finally
                tStrm.Flush()
                tStrm.Close()
            End Try
            Return bytes
        End Function

        ''' <summary>
        ''' Requires the exact runtime type. Because the class is NotInheritable, that means any
        ''' non-Nothing Standarddaten; Nothing or any other type gives False.
        ''' </summary>
        Public Overrides Function Equals(ByVal obj As Object) As Boolean
            Dim result As Boolean = False
            If ReferenceEquals(obj, Nothing) = False AndAlso Me.GetType.Equals(obj.GetType) Then
                result = Me.Equals(CType(obj, Standarddaten))
            End If
            Return result
        End Function

        ''' <summary>
        ''' A reference to Me is equal without comparing fields. Otherwise every scalar field must
        ''' match, joined with And so all comparisons run. Single fields use =, so a NaN in one
        ''' instance makes it unequal to a separate copy of itself, though it still equals itself
        ''' through the reference check.
        ''' </summary>
        Public Overloads Function Equals(ByVal other As Standarddaten) As Boolean Implements IEquatable(Of Standarddaten).Equals
            Dim result As Boolean = False
            If ReferenceEquals(other, Nothing) = False Then
                If ReferenceEquals(other, Me) Then
                    result = True
                Else
                    If Me.sEinGlasArt.Equals(other.sEinGlasArt) And
                            Me.sKombi = other.sKombi And
                            Me.iRaster = other.iRaster And
                            Me.iRabstufe = other.iRabstufe And
                            Me.iGewicht = other.iGewicht And
                            Me.eMehrPrLzr1 = other.eMehrPrLzr1 And
                            Me.iVglmmLzr1 = other.iVglmmLzr1 And
                            Me.eMehrPrLzr2 = other.eMehrPrLzr2 And
                            Me.iVglmmLzr2 = other.iVglmmLzr2 And
                            Me.eMehrPr3f = other.eMehrPr3f And
                            Me.eMehrPrUV = other.eMehrPrUV And
                            Me.iPrBerArt = other.iPrBerArt And
                            Me.ePrFuel = other.ePrFuel And
                            Me.eMindMass = other.eMindMass And
                            Me.iMinKalkMass = other.iMinKalkMass And
                            Me.eMinKalkQm = other.eMinKalkQm And
                            Me.eUgWert = other.eUgWert And
                            Me.ePsiWert = other.ePsiWert Then
                        result = True
                        ' The sArithm entries are compared pairwise over Me.sArithm.Count, and
                        ' only once all scalar fields match. The first mismatching entry ends the
                        ' loop with False.
                        For i As Integer = 0 To Me.sArithm.Count - 1
                            If Me.sArithm(i).Equals(other.sArithm(i)) = False Then
                                result = False
                                Exit For
                            End If
                        Next
                    End If
                End If
            End If
            Return result
        End Function
    End Class

    ''' <summary>
    ''' Groups sSkizze, sText, iDicke and sStrukSch, with value equality and a byte form built the
    ''' same way as Standarddaten.
    ''' </summary>
    Public NotInheritable Class StandardSonderVergleich
        Implements ISimpleCloneable(Of StandardSonderVergleich), ITransformable, IEquatable(Of StandardSonderVergleich)

        ''' <summary>
        ''' Two Nothing operands are equal, a single Nothing operand gives False, and otherwise the
        ''' typed Equals decides.
        ''' </summary>
        Public Shared Operator =(ByVal left As StandardSonderVergleich, ByVal right As StandardSonderVergleich) As Boolean
            Dim result As Boolean = False
            If Not ReferenceEquals(left, Nothing) Then result = left.Equals(right) Else result = ReferenceEquals(right, Nothing)
            Return result
        End Operator

        ''' <summary>
        ''' Returns the negation of = in every case, including Nothing on either side.
        ''' </summary>
        Public Shared Operator <>(ByVal left As StandardSonderVergleich, ByVal right As StandardSonderVergleich) As Boolean
            Dim result As Boolean = False
            If Not ReferenceEquals(left, Nothing) Then result = Not left.Equals(right) Else result = Not ReferenceEquals(right, Nothing)
            Return result
        End Operator

        ''' <summary>
        ''' Passes 0 for iDicke and a space for sStrukSch to Utility.Initialize. Clone starts from
        ''' this constructor, so a copy holds these values until its fields are overwritten.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            Utility.Initialize(Me.iDicke, 0S)
            Utility.Initialize(Me.sStrukSch, " "c)
        End Sub

        ''' <summary>
        ''' Unlike the parameterless constructor, this one does not call Utility.Initialize; iDicke
        ''' and sStrukSch get their contents only from the stream.
        ''' </summary>
        Public Sub New(ByVal transformation() As Byte)
            MyBase.New()
            Me.Deserialize(transformation)
        End Sub

        Public Property sSkizze() As FixedString
            Get
                Return m_sSkizze
            End Get
            Set(ByVal value As FixedString)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' Rebuilt at the field's own length, so sSkizze keeps the size given by its
                ' initializer, whatever the argument's length.
                m_sSkizze = New FixedString(m_sSkizze.Length, value)
            End Set
        End Property
        Private m_sSkizze As New FixedString(5)
        Public Property sText() As FixedStringCollection
            Get
                Return m_sText
            End Get
            Set(ByVal value As FixedStringCollection)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sText = value
            End Set
        End Property
        Private m_sText As New FixedStringCollection(3I, 30I)
        ''' <summary>
        ''' The getter returns the internal array, so element writes through it change this object.
        ''' The setter keeps that array and copies into it, and it accepts only arrays of the same
        ''' length: six elements, since the field is declared with upper bound 5.
        ''' </summary>
        Public Property iDicke() As Short()
            Get
                Return m_iDicke
            End Get
            Set(ByVal value() As Short)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                If m_iDicke.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_iDicke, value.Length)
            End Set
        End Property
        Private m_iDicke(5) As Short
        Public Property sStrukSch() As Char()
            Get
                Return m_sStrukSch
            End Get
            Set(ByVal value() As Char)
                ' Copies value over the start of the three-element field without a length check of
                ' its own. A shorter array leaves the remaining chars as they were, and Array.Copy
                ' throws for Nothing or for more than three chars.
                Array.Copy(value, m_sStrukSch, value.Length)
            End Set
        End Property
        Private m_sStrukSch(2) As Char

        Public ReadOnly Property Version As Integer Implements ITransformable.Version
            Get
                Return StandardSonderVergleich.s_Version
            End Get
        End Property
        Private Const s_Version As Integer = 1I

        ''' <summary>
        ''' Fields are read positionally, so this sequence must stay in step with Serialize and
        ''' SizeOf.
        ''' </summary>
        Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
            Dim tStrm As ArchiveStream = New ArchiveStream(transformation)
            Try
                Utility.Deserialize(tStrm, Me.sSkizze)
                Utility.Deserialize(tStrm, Me.sText)
                Utility.Deserialize(tStrm, Me.iDicke)
                Utility.Deserialize(tStrm, Me.sStrukSch)
            Finally
                tStrm.Flush()
                tStrm.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Starts from a default instance, then replaces sSkizze and sText with copies. Array.Copy
        ''' fills the new object's own arrays, so the copy shares no array with the original.
        ''' </summary>
        Public Function Clone() As StandardSonderVergleich Implements ISimpleCloneable(Of Types.StandardSonderVergleich).Clone
            Dim tStdGls As StandardSonderVergleich = New StandardSonderVergleich()
            tStdGls.sSkizze = Me.sSkizze.Clone()
            tStdGls.sText = Me.sText.Clone()
            Array.Copy(Me.iDicke, tStdGls.iDicke, Me.iDicke.Length)
            Array.Copy(Me.sStrukSch, tStdGls.sStrukSch, Me.sStrukSch.Length)
            Return tStdGls
        End Function

        ''' <summary>
        ''' The total must cover every field Serialize writes, because Serialize passes it to the
        ''' ArchiveStream constructor.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Return 0I + Utility.SizeOf(Me.sSkizze) +
                Utility.SizeOf(Me.sText) +
                Utility.SizeOf(Me.iDicke) +
                Utility.SizeOf(Me.sStrukSch)
        End Function

        ''' <summary>
        ''' Same write-then-ToArray pattern as Standarddaten.Serialize; the Finally closes the
        ''' stream whether or not a write fails.
        ''' </summary>
        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim tStrm As ArchiveStream = New ArchiveStream(Me.SizeOf)
            Dim bytes() As Byte = Nothing
            Try
                tStrm.WriteBytes(Utility.Serialize(Me.sSkizze))
                tStrm.WriteBytes(Utility.Serialize(Me.sText))
                tStrm.WriteBytes(Utility.Serialize(Me.iDicke))
                tStrm.WriteBytes(Utility.Serialize(Me.sStrukSch))
                bytes = tStrm.ToArray()
            Finally
                tStrm.Flush()
                tStrm.Close()
            End Try
            Return bytes
        End Function

        ''' <summary>
        ''' Exact type check; Nothing or another type gives False.
        ''' </summary>
        Public Overrides Function Equals(ByVal obj As Object) As Boolean
            Dim result As Boolean = False
            If ReferenceEquals(obj, Nothing) = False AndAlso Me.GetType.Equals(obj.GetType) Then
                result = Me.Equals(CType(obj, StandardSonderVergleich))
            End If
            Return result
        End Function

        ''' <summary>
        ''' Checks sSkizze and the sStrukSch chars first, then the six iDicke values, then the sText
        ''' entries pairwise over Me.sText.Count. Each loop stops at the first difference. Example:
        ''' two instances that differ only in iDicke(4), 12 against 10, give False without any sText
        ''' entry being compared.
        ''' </summary>
        Public Overloads Function Equals(ByVal other As StandardSonderVergleich) As Boolean Implements IEquatable(Of Types.StandardSonderVergleich).Equals
            Dim result As Boolean = False
            If ReferenceEquals(other, Nothing) = False Then
                If ReferenceEquals(other, Me) Then
                    result = True
                Else
                    If Me.sSkizze.Equals(other.sSkizze) And
                            New String(Me.sStrukSch) = New String(other.sStrukSch) Then
                        result = True
                        For i As Integer = 0 To Me.iDicke.Length - 1
                            If Me.iDicke(i) <> other.iDicke(i) Then
                                result = False
                                Exit For
                            End If
                        Next

                        If result = True Then
                            For i As Integer = 0 To Me.sText.Count - 1
                                If Me.sText(i).Equals(other.sText(i)) = False Then
                                    result = False
                                    Exit For
                                End If
                            Next
                        End If
                    End If
                End If
            End If
            Return result
        End Function
    End Class

    ''' <summary>
    ''' Combines scalar fields, tFuEin, tStd, tSond, tVergleich and tSprosse into one record with a
    ''' byte form. Unlike the two nested types, it has no equality members, so = and Equals compare
    ''' references only.
    ''' </summary>
    Public NotInheritable Class StandardundSonderGlas
        Implements ISimpleCloneable(Of StandardundSonderGlas), ITransformable

        ''' <summary>
        ''' Passes iDicke, the three tSond slots and sStrukSch to Utility.Initialize; the other
        ''' reference fields are created by their field initializers.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            Utility.Initialize(Me.iDicke, 0S)
            Utility.Initialize(Me.tSond)
            Utility.Initialize(Me.sStrukSch, " "c)
        End Sub

        ''' <summary>
        ''' Skips the Utility.Initialize calls of the parameterless constructor; every field's
        ''' content comes from the stream or from its field initializer.
        ''' </summary>
        Public Sub New(ByVal transformation() As Byte)
            MyBase.New()
            Me.Deserialize(transformation)
        End Sub

        Public Property sFuellkz() As Char
        Public Property tFuEin() As FuellungsEingabe
            Get
                Return m_tFuEin
            End Get
            Set(ByVal value As FuellungsEingabe)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_tFuEin = value
            End Set
        End Property
        Private m_tFuEin As New FuellungsEingabe()
        Public Property sBermodjn() As FixedString
            Get
                Return m_sBermodjn
            End Get
            Set(ByVal value As FixedString)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' Rebuilt at the length set by the field initializer, so sBermodjn keeps its fixed
                ' size.
                m_sBermodjn = New FixedString(m_sBermodjn.Length, value)
            End Set
        End Property
        Private m_sBermodjn As New FixedString(3)
        Public Property iAnzDicke() As Short
        ''' <summary>
        ''' Same contract as StandardSonderVergleich.iDicke: the getter returns the internal array,
        ''' and the setter takes only six-element arrays and copies them in.
        ''' </summary>
        Public Property iDicke() As Short()
            Get
                Return m_iDicke
            End Get
            Set(ByVal value() As Short)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                If m_iDicke.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_iDicke, value.Length)
            End Set
        End Property
        Private m_iDicke(5) As Short
        Public Property sSonder() As FixedStringCollection
            Get
                Return m_sSonder
            End Get
            Set(ByVal value As FixedStringCollection)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sSonder = value
            End Set
        End Property
        Private m_sSonder As New FixedStringCollection(2, 6)
        Public Property sSortkz() As Char
        Public Property tStd() As Standarddaten
            Get
                Return m_tStd
            End Get
            Set(ByVal value As Standarddaten)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_tStd = value
            End Set
        End Property
        Private m_tStd As New Standarddaten()
        Public Property tSond() As Sonderglasdaten()
            Get
                Return m_tSond
            End Get
            Set(ByVal value() As Sonderglasdaten)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' Only three-element arrays pass. Their elements are copied into the existing
                ' array, so the caller's array itself is not kept.
                If m_tSond.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_tSond, value.Length)
            End Set
        End Property
        Private m_tSond(2) As Sonderglasdaten
        Public Property tVergleich() As StandardSonderVergleich
            Get
                Return m_tVergleich
            End Get
            Set(ByVal value As StandardSonderVergleich)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_tVergleich = value
            End Set
        End Property
        Private m_tVergleich As New StandardSonderVergleich()
        Public Property tSprosse() As FuellungsEingabeZusatz
            Get
                Return m_tSprosse
            End Get
            Set(ByVal value As FuellungsEingabeZusatz)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_tSprosse = value
            End Set
        End Property
        Private m_tSprosse As New FuellungsEingabeZusatz()
        Public Property sStrukSch() As Char()
            Get
                Return m_sStrukSch
            End Get
            Set(ByVal value() As Char)
                ' Same as StandardSonderVergleich.sStrukSch: elements are copied over the start of
                ' the three-char field with no length check here.
                Array.Copy(value, m_sStrukSch, value.Length)
            End Set
        End Property
        Private m_sStrukSch(2) As Char

        Public ReadOnly Property Version As Integer Implements ITransformable.Version
            Get
                Return StandardundSonderGlas.s_Version
            End Get
        End Property
        Private Const s_Version As Integer = 1I

        ''' <summary>
        ''' Nested objects are read from the same stream at their positions, so the number of bytes
        ''' each one consumes decides where every later field starts. The order must match Serialize
        ''' and SizeOf.
        ''' </summary>
        Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
            Dim tStrm As ArchiveStream = New ArchiveStream(transformation)
            Try
                Utility.Deserialize(tStrm, Me.sFuellkz)
                Utility.Deserialize(tStrm, Me.tFuEin)
                Utility.Deserialize(tStrm, Me.sBermodjn)
                Utility.Deserialize(tStrm, Me.iAnzDicke)
                Utility.Deserialize(tStrm, Me.iDicke)
                Utility.Deserialize(tStrm, Me.sSonder)
                Utility.Deserialize(tStrm, Me.sSortkz)
                Utility.Deserialize(tStrm, Me.tStd)
                Utility.Deserialize(tStrm, Me.tSond)
                Utility.Deserialize(tStrm, Me.tVergleich)
                Utility.Deserialize(tStrm, Me.tSprosse)
                Utility.Deserialize(tStrm, Me.sStrukSch)
            Finally
                tStrm.Flush()
                tStrm.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Every reference field gets its own copy. Nested objects copy through their Clone, and
        ''' the fixed arrays are filled through Array.Copy or Utility.Clone into the arrays the
        ''' default constructor created.
        ''' </summary>
        Public Function Clone() As StandardundSonderGlas Implements ISimpleCloneable(Of StandardundSonderGlas).Clone
            Dim tStdGls As StandardundSonderGlas = New StandardundSonderGlas()
            tStdGls.sFuellkz = Me.sFuellkz
            tStdGls.tFuEin = Me.tFuEin.Clone
            tStdGls.sBermodjn = Me.sBermodjn.Clone
            tStdGls.iAnzDicke = Me.iAnzDicke
            Array.Copy(Me.iDicke, tStdGls.iDicke, Me.iDicke.Length)
            tStdGls.sSonder = Me.sSonder.Clone
            tStdGls.sSortkz = Me.sSortkz
            tStdGls.tStd = Me.tStd.Clone
            ' Fills the new instance's own tSond slots from this one instead of handing over this
            ' object's array.
            Utility.Clone(Me.tSond, tStdGls.tSond)
            tStdGls.tVergleich = Me.tVergleich.Clone
            tStdGls.tSprosse = Me.tSprosse.Clone
            Array.Copy(Me.sStrukSch, tStdGls.sStrukSch, Me.sStrukSch.Length)
            Return tStdGls
        End Function

        ''' <summary>
        ''' The sum includes the nested objects' sizes and must follow Serialize field by field,
        ''' since Serialize passes it to the ArchiveStream constructor.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Return 0I + Utility.SizeOf(Me.sFuellkz) +
                Utility.SizeOf(Me.tFuEin) +
                Utility.SizeOf(Me.sBermodjn) +
                Utility.SizeOf(Me.iAnzDicke) +
                Utility.SizeOf(Me.iDicke) +
                Utility.SizeOf(Me.sSonder) +
                Utility.SizeOf(Me.sSortkz) +
                Utility.SizeOf(Me.tStd) +
                Utility.SizeOf(Me.tSond) +
                Utility.SizeOf(Me.tVergleich) +
                Utility.SizeOf(Me.tSprosse) +
                Utility.SizeOf(Me.sStrukSch)
        End Function

        ''' <summary>
        ''' Nested objects are written with Utility.Serialize into the same stream, in the order
        ''' Deserialize reads them back.
        ''' </summary>
        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim tStrm As ArchiveStream = New ArchiveStream(Me.SizeOf)
            Dim bytes() As Byte = Nothing
            Try
                tStrm.WriteBytes(Utility.Serialize(Me.sFuellkz))
                tStrm.WriteBytes(Utility.Serialize(Me.tFuEin))
                tStrm.WriteBytes(Utility.Serialize(Me.sBermodjn))
                tStrm.WriteBytes(Utility.Serialize(Me.iAnzDicke))
                tStrm.WriteBytes(Utility.Serialize(Me.iDicke))
                tStrm.WriteBytes(Utility.Serialize(Me.sSonder))
                tStrm.WriteBytes(Utility.Serialize(Me.sSortkz))
                tStrm.WriteBytes(Utility.Serialize(Me.tStd))
                tStrm.WriteBytes(Utility.Serialize(Me.tSond))
                tStrm.WriteBytes(Utility.Serialize(Me.tVergleich))
                tStrm.WriteBytes(Utility.Serialize(Me.tSprosse))
                tStrm.WriteBytes(Utility.Serialize(Me.sStrukSch))
                bytes = tStrm.ToArray()
            Finally
                tStrm.Flush()
                tStrm.Close()
            End Try
            Return bytes
        End Function
    End Class

    ''' <summary>
    ''' Holds sKbez, sBez and two sDruckText strings and copies itself; it has no byte form.
    ''' </summary>
    Public NotInheritable Class StdEntwDuebsysteme
        Implements ISimpleCloneable(Of StdEntwDuebsysteme)

        Public Sub New()
            MyBase.New()
            ' Passes String.Empty for the sDruckText slots to Utility.Initialize; sKbez and sBez
            ' already start as String.Empty from their initializers.
            Utility.Initialize(Me.sDruckText, String.Empty)
        End Sub

        Public Property sKbez() As String
            Get
                Return Me.m_sKbez
            End Get
            Set(ByVal value As String)
                ' Rejects Nothing, so sKbez always holds a string.
                If value Is Nothing Then Throw New ArgumentNullException("value")
                Me.m_sKbez = value
            End Set
        End Property
        Private m_sKbez As String = String.Empty
        Public Property sBez() As String
            Get
                Return Me.m_sBez
            End Get
            Set(ByVal value As String)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                Me.m_sBez = value
            End Set
        End Property
        Private m_sBez As String = String.Empty
        Public Property sDruckText() As String()
            Get
                Return Me.m_sDruckText
            End Get
            Set(ByVal value() As String)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' Only two-element arrays pass, matching the field's upper bound of 1. Elements
                ' are copied, so the caller's array is not kept.
                If Me.m_sDruckText.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, Me.m_sDruckText, value.Length)
            End Set
        End Property
        Private m_sDruckText(1) As String

        ''' <summary>
        ''' Shares the sKbez and sBez strings, which is enough because .NET strings are immutable;
        ''' sDruckText goes through Utility.Clone into the new object's own array.
        ''' </summary>
        Public Function Clone() As StdEntwDuebsysteme Implements ISimpleCloneable(Of Types.StdEntwDuebsysteme).Clone
            Dim tStd As StdEntwDuebsysteme = New StdEntwDuebsysteme()
            tStd.sKbez = Me.sKbez
            tStd.sBez = Me.sBez
            Utility.Clone(Me.sDruckText, tStd.sDruckText)
            Return tStd
        End Function
    End Class
End Namespace
