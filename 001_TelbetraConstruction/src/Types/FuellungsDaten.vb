' Holds a fixed-shape record of character flags, fixed-width strings, short and single values and
' fixed-length arrays of nested records, and converts it to a byte array and back. FuellungsDaten
' is the top-level record; it owns a FuellungsEingabe and a FuellungsEingabeZusatz instance along
' with other nested record types. Each class follows the same scheme of SizeOf, Serialize,
' Deserialize, Clone and field-by-field Equals. Serialize writes the fields in a fixed order into
' an ArchiveStream created from SizeOf, and Deserialize reads them back in that same order. The
' three field lists in each class therefore make up the byte layout and have to stay in step.
' Nested records are sized, serialized and cloned by delegating to their own implementations
' through Utility.
Imports Telbetra.Construction.Text
Imports Telbetra.Framework.IO

Namespace Types

    ''' <summary>
    ''' Top-level record. Its arrays are created with fixed lengths when the object is built. The
    ''' array setters copy into those arrays instead of replacing them, so Serialize, Clone and
    ''' Equals always see the lengths declared here.
    ''' </summary>
    Public NotInheritable Class FuellungsDaten
        Implements ISimpleCloneable(Of FuellungsDaten)
        Implements ITransformable
        Implements IEquatable(Of FuellungsDaten)

        Private m_sFuellkz As Char

        ''' <summary>
        ''' The tFuEin setter replaces this by reference, so an assigned instance is shared with the
        ''' caller rather than copied.
        ''' </summary>
        Private m_tFuEin As New FuellungsEingabe

        ''' <summary>
        ''' Three-character fixed string. The sBermodjn setter rebuilds it using the current Length,
        ''' so the width requested stays 3 whatever the width of the assigned value.
        ''' </summary>
        Private m_sBermodjn As New FixedString(3)

        Private m_sSortkz As Char

        Private m_iAnzDicke As Short

        ''' <summary>
        ''' Upper bound 5 gives six elements, indices 0 to 5. iAnzDicke is stored and compared
        ''' separately from this array.
        ''' </summary>
        Private m_iDicke(5) As Short

        ''' <summary>
        ''' The sSonder setter replaces this by reference. Equals walks it using this instance's
        ''' Count.
        ''' </summary>
        Private m_sSonder As New FixedStringCollection(2, 6)

        Private m_tStd As New Standarddaten

        ''' <summary>
        ''' Upper bound 2 gives three Sonderglasdaten entries. The constructor passes this array to
        ''' Initialize, and Deserialize later fills the entries.
        ''' </summary>
        Private m_tSond(2) As Sonderglasdaten

        Private m_tVergleich As New StandardSonderVergleich

        Private m_tSprosse As New FuellungsEingabeZusatz

        ''' <summary>
        ''' Three characters, indices 0 to 2. Equals compares them as one string built from the
        ''' whole array.
        ''' </summary>
        Private m_sStrukSch(2) As Char

        Private m_tVergleichS As New SandwichVergleich

        ''' <summary>
        ''' This field and m_ePsiwert are read and written directly, not through their properties as
        ''' most scalars in Deserialize are.
        ''' </summary>
        Private m_eUgWert As Single

        Private m_ePsiwert As Single

        Private m_iRabstufe As Short

        Private m_iGesDicke As Short

        Private m_iAnzTab As Short

        ''' <summary>
        ''' Upper bound 10 gives eleven Sandwichzeile rows. iAnzTab is kept as a separate value
        ''' beside this array.
        ''' </summary>
        Private m_tTabelle(10) As Sandwichzeile

        Private m_iPtrGPein As Short

        Private m_iPtrGPakt As Short

#Region " Initialisierung "

        ''' <summary>
        ''' Field initializers have already created the nested records by the time this runs. Each
        ''' fixed array is then handed to Initialize: the short array together with the value 0, the
        ''' char array with a space, and the two record arrays with no fill value.
        ''' </summary>
        Public Sub New()

            Initialize(m_iDicke, CShort(0))
            Initialize(m_tSond)
            Initialize(m_sStrukSch, " "c)
            Initialize(m_tTabelle)

        End Sub

#End Region

#Region " Serialisierung "

        ''' <summary>
        ''' This constructor chains to New(), so the Initialize calls there run on this path too.
        ''' The arrays hold those initial values until Deserialize fills them.
        ''' </summary>
        Public Sub New(ByVal transformation() As Byte)
            Me.New()
            ' Deserialize overwrites the defaults in place. The input has to follow the order
            ' Serialize writes, because fields are read back by position only.
            Deserialize(transformation)
        End Sub

        ''' <summary>
        ''' Reported through Version as 1. Neither Serialize nor Deserialize in this class reads or
        ''' writes this value.
        ''' </summary>
        Private Const s_Version As Integer = 1

        Public ReadOnly Property Version() As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        ''' <summary>
        ''' Reads each field from the byte array in the order Serialize writes them. Adding,
        ''' removing or reordering a field must be mirrored in Serialize and SizeOf, or every later
        ''' field is read from the wrong offset.
        ''' </summary>
        Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
            Dim ar As New ArchiveStream(transformation)
            Try
                ' Scalar and fixed-string fields are passed as properties. When VB passes a
                ' property to a ByRef parameter, it copies the result back through the setter. The
                ' null and width handling of setters such as sBermodjn and iDicke then applies to
                ' the values read.
                Utility.Deserialize(ar, sFuellkz)
                ' DirectCast produces a plain value, so nothing can be written back to tFuEin
                ' here. Whatever is read has to land in the existing FuellungsEingabe instance.
                Utility.Deserialize(ar, DirectCast(tFuEin, ITransformable))
                Utility.Deserialize(ar, sBermodjn)
                Utility.Deserialize(ar, sSortkz)
                Utility.Deserialize(ar, iAnzDicke)
                ' If written back, the value goes through the iDicke setter. That setter rejects
                ' an array whose length is not six and otherwise copies into the existing array.
                Utility.Deserialize(ar, iDicke)
                Utility.Deserialize(ar, sSonder)
                Utility.Deserialize(ar, DirectCast(tStd, ITransformable))
                ' VB array covariance lets the Sonderglasdaten() array be viewed as
                ' ITransformable() without copying. The same three-element array is handed over,
                ' so its elements are the targets.
                Utility.Deserialize(ar, DirectCast(tSond, ITransformable()))
                Utility.Deserialize(ar, DirectCast(tVergleich, ITransformable))
                Utility.Deserialize(ar, DirectCast(tSprosse, ITransformable))
                Utility.Deserialize(ar, sStrukSch)
                Utility.Deserialize(ar, DirectCast(tVergleichS, ITransformable))
                ' These two singles are passed as fields, so any ByRef result lands directly in
                ' them with no setter involved.
                Utility.Deserialize(ar, m_eUgWert)
                Utility.Deserialize(ar, m_ePsiwert)
                Utility.Deserialize(ar, iRabstufe)
                Utility.Deserialize(ar, iGesDicke)
                Utility.Deserialize(ar, iAnzTab)
                ' Uses the same in-place array view as tSond, covering all eleven rows. iAnzTab
                ' has already been read just before this.
                Utility.Deserialize(ar, DirectCast(tTabelle, ITransformable()))
                Utility.Deserialize(ar, iPtrGPein)
                Utility.Deserialize(ar, iPtrGPakt)
            Finally
                ' Runs whether or not a read fails, so the stream is closed on every path. An
                ' exception still reaches the caller, and fields read before the failure keep
                ' their new values while later ones keep their previous contents.
                ar.Flush()
                ar.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Builds a new instance and fills every field. Each reference-typed field is set from a
        ''' Clone call or an array copy, never by assigning the original reference.
        ''' </summary>
        Public Function Clone() As FuellungsDaten Implements ISimpleCloneable(Of FuellungsDaten).Clone
            ' The constructor has already created correctly sized arrays, and the Array.Copy and
            ' Utility.Clone calls below copy into them.
            Dim result As New FuellungsDaten
            result.sFuellkz = sFuellkz
            result.tFuEin = tFuEin.Clone
            ' The cloned string passes through the sBermodjn setter, which builds another
            ' FixedString at the existing width of 3.
            result.sBermodjn = sBermodjn.Clone
            result.sSortkz = sSortkz
            result.iAnzDicke = iAnzDicke
            ' Short is a value type, so copying the six elements is enough to detach the result's
            ' array from this one.
            Array.Copy(iDicke, result.iDicke, iDicke.Length)
            result.sSonder = sSonder.Clone
            result.tStd = tStd.Clone
            ' Utility.Clone receives the result's existing three-element array. The result's tSond
            ' field itself is not reassigned here.
            Utility.Clone(tSond, result.tSond)
            result.tVergleich = tVergleich.Clone
            result.tSprosse = tSprosse.Clone
            ' Char is a value type too, so the three characters are copied outright.
            Array.Copy(sStrukSch, result.sStrukSch, sStrukSch.Length)
            result.tVergleichS = tVergleichS.Clone
            result.m_eUgWert = m_eUgWert
            result.m_ePsiwert = m_ePsiwert
            result.iRabstufe = iRabstufe
            result.iGesDicke = iGesDicke
            result.iAnzTab = iAnzTab
            Utility.Clone(tTabelle, result.tTabelle)
            result.iPtrGPein = iPtrGPein
            result.iPtrGPakt = iPtrGPakt
            Return result
        End Function

        ''' <summary>
        ''' Adds up the serialized size of every field, in the same order as Serialize. Serialize
        ''' creates its ArchiveStream from this total, so a field added there without a matching
        ''' line here leaves the stream created with a size that no longer matches what is written.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf

            Dim result As Integer = 0

            result += Utility.SizeOf(m_sFuellkz)
            result += Utility.SizeOf(DirectCast(m_tFuEin, ITransformable))
            result += Utility.SizeOf(m_sBermodjn)
            result += Utility.SizeOf(m_sSortkz)
            result += Utility.SizeOf(m_iAnzDicke)
            result += Utility.SizeOf(m_iDicke)
            result += Utility.SizeOf(m_sSonder)
            result += Utility.SizeOf(DirectCast(m_tStd, ITransformable))
            ' Array entries are sized through the same covariant ITransformable() view that
            ' Serialize uses for them.
            result += Utility.SizeOf(DirectCast(m_tSond, ITransformable()))
            result += Utility.SizeOf(DirectCast(m_tVergleich, ITransformable))
            result += Utility.SizeOf(DirectCast(m_tSprosse, ITransformable))
            result += Utility.SizeOf(m_sStrukSch)
            result += Utility.SizeOf(DirectCast(m_tVergleichS, ITransformable))
            result += Utility.SizeOf(m_eUgWert)
            result += Utility.SizeOf(m_ePsiwert)
            result += Utility.SizeOf(m_iRabstufe)
            result += Utility.SizeOf(m_iGesDicke)
            result += Utility.SizeOf(m_iAnzTab)
            result += Utility.SizeOf(DirectCast(m_tTabelle, ITransformable()))
            result += Utility.SizeOf(m_iPtrGPein)
            result += Utility.SizeOf(m_iPtrGPakt)

            Return result

        End Function

        ''' <summary>
        ''' Writes each field's bytes in the fixed order that Deserialize and SizeOf follow, then
        ''' returns what ToArray gives.
        ''' </summary>
        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            ' SizeOf runs first, and its total is passed to the ArchiveStream constructor.
            Dim ar As New ArchiveStream(SizeOf)
            Dim result As Byte() = Nothing
            Try
                ar.WriteBytes(Utility.Serialize(m_sFuellkz))
                ar.WriteBytes(Utility.Serialize(DirectCast(m_tFuEin, ITransformable)))
                ar.WriteBytes(Utility.Serialize(m_sBermodjn))
                ar.WriteBytes(Utility.Serialize(m_sSortkz))
                ar.WriteBytes(Utility.Serialize(m_iAnzDicke))
                ar.WriteBytes(Utility.Serialize(m_iDicke))
                ar.WriteBytes(Utility.Serialize(m_sSonder))
                ar.WriteBytes(Utility.Serialize(DirectCast(m_tStd, ITransformable)))
                ar.WriteBytes(Utility.Serialize(DirectCast(m_tSond, ITransformable())))
                ar.WriteBytes(Utility.Serialize(DirectCast(m_tVergleich, ITransformable)))
                ar.WriteBytes(Utility.Serialize(DirectCast(m_tSprosse, ITransformable)))
                ar.WriteBytes(Utility.Serialize(m_sStrukSch))
                ar.WriteBytes(Utility.Serialize(DirectCast(m_tVergleichS, ITransformable)))
                ar.WriteBytes(Utility.Serialize(m_eUgWert))
                ar.WriteBytes(Utility.Serialize(m_ePsiwert))
                ar.WriteBytes(Utility.Serialize(m_iRabstufe))
                ar.WriteBytes(Utility.Serialize(m_iGesDicke))
                ar.WriteBytes(Utility.Serialize(m_iAnzTab))
                ar.WriteBytes(Utility.Serialize(DirectCast(m_tTabelle, ITransformable())))
                ar.WriteBytes(Utility.Serialize(m_iPtrGPein))
                ar.WriteBytes(Utility.Serialize(m_iPtrGPakt))

                ' Taken before the Finally block closes the stream. If any write throws, the
                ' exception leaves the method before the Return is reached.
                result = ar.ToArray
            Finally
                ar.Flush()
                ar.Close()
            End Try
            Return result
        End Function

#End Region

#Region " Properties "

        Public Property sFuellkz() As Char
            Get
                Return m_sFuellkz
            End Get
            Set(ByVal value As Char)
                m_sFuellkz = value
            End Set
        End Property

        ''' <summary>
        ''' The setter rejects Nothing and then keeps the given reference. Later changes the caller
        ''' makes to that object show up here too.
        ''' </summary>
        Public Property tFuEin() As FuellungsEingabe
            Get
                Return m_tFuEin
            End Get
            Set(ByVal value As FuellungsEingabe)

                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                m_tFuEin = value
            End Set
        End Property

        Public Property sBermodjn() As FixedString
            Get
                Return m_sBermodjn
            End Get
            Set(ByVal value As FixedString)

                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                ' Builds a new FixedString from this field's current Length and the assigned
                ' value. The width passed is the existing one, 3, and the caller's object is not
                ' the one stored.
                m_sBermodjn = New FixedString(m_sBermodjn.Length, value)
            End Set
        End Property

        Public Property sSortkz() As Char
            Get
                Return m_sSortkz
            End Get
            Set(ByVal value As Char)
                m_sSortkz = value
            End Set
        End Property

        Public Property iAnzDicke() As Short
            Get
                Return m_iAnzDicke
            End Get
            Set(ByVal value As Short)
                m_iAnzDicke = value
            End Set
        End Property

        ''' <summary>
        ''' The getter returns the internal array itself, so callers can change single entries in
        ''' place without going through the setter.
        ''' </summary>
        Public Property iDicke() As Short()
            Get
                Return m_iDicke
            End Get
            Set(ByVal value As Short())

                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                ' The declaration fixes the length at six. For example, a five-element value fails
                ' here with ArgumentOutOfRangeException instead of shrinking the array.
                If m_iDicke.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                ' Copies into the existing array instead of storing the caller's reference, so
                ' later edits to the caller's array do not reach this object.
                Array.Copy(value, m_iDicke, value.Length)
            End Set
        End Property

        Public Property sSonder() As FixedStringCollection
            Get
                Return m_sSonder
            End Get
            Set(ByVal value As FixedStringCollection)

                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                ' Unlike the fixed-string setters, this stores the collection itself, so the
                ' caller and this object share it.
                m_sSonder = value
            End Set
        End Property

        Public Property tStd() As Standarddaten
            Get
                Return m_tStd
            End Get
            Set(ByVal value As Standarddaten)

                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                m_tStd = value
            End Set
        End Property

        Public Property tSond() As Sonderglasdaten()
            Get
                Return m_tSond
            End Get
            Set(ByVal value As Sonderglasdaten())

                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                If m_tSond.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                ' Only element references are copied into the existing three-slot array, so both
                ' arrays then point to the same Sonderglasdaten objects.
                Array.Copy(value, m_tSond, value.Length)
            End Set
        End Property

        Public Property tVergleich() As StandardSonderVergleich
            Get
                Return m_tVergleich
            End Get
            Set(ByVal value As StandardSonderVergleich)

                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                m_tVergleich = value
            End Set
        End Property

        Public Property tSprosse() As FuellungsEingabeZusatz
            Get
                Return m_tSprosse
            End Get
            Set(ByVal value As FuellungsEingabeZusatz)

                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                m_tSprosse = value
            End Set
        End Property

        ''' <summary>
        ''' The getter hands out the internal three-character array.
        ''' </summary>
        Public Property sStrukSch() As Char()
            Get
                Return m_sStrukSch
            End Get
            Set(ByVal value As Char())
                ' Array.Copy decides the outcome here. Nothing raises ArgumentNullException, and
                ' more than three characters raise ArgumentException. A shorter value, for example
                ' two characters, overwrites indices 0 and 1 and leaves index 2 as it was.
                Array.Copy(value, m_sStrukSch, value.Length)
            End Set
        End Property

        Public Property tVergleichS() As SandwichVergleich
            Get
                Return m_tVergleichS
            End Get
            Set(ByVal value As SandwichVergleich)

                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                m_tVergleichS = value
            End Set
        End Property

        Public Property eUgWert() As Single
            Get
                Return m_eUgWert
            End Get
            Set(ByVal value As Single)
                m_eUgWert = value
            End Set
        End Property

        Public Property ePsiwert() As Single
            Get
                Return m_ePsiwert
            End Get
            Set(ByVal value As Single)
                m_ePsiwert = value
            End Set
        End Property

        Public Property iRabstufe() As Short
            Get
                Return m_iRabstufe
            End Get
            Set(ByVal value As Short)
                m_iRabstufe = value
            End Set
        End Property

        Public Property iGesDicke() As Short
            Get
                Return m_iGesDicke
            End Get
            Set(ByVal value As Short)
                m_iGesDicke = value
            End Set
        End Property

        Public Property iAnzTab() As Short
            Get
                Return m_iAnzTab
            End Get
            Set(ByVal value As Short)
                m_iAnzTab = value
            End Set
        End Property

        Public Property tTabelle() As Sandwichzeile()
            Get
                Return m_tTabelle
            End Get
            Set(ByVal value As Sandwichzeile())

                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                ' The row array stays at eleven entries; any other length fails here.
                If m_tTabelle.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                ' Element references are copied, so the rows are shared with the caller's array,
                ' while the array object stays this instance's own.
                Array.Copy(value, m_tTabelle, value.Length)
            End Set
        End Property

        Public Property iPtrGPein() As Short
            Get
                Return m_iPtrGPein
            End Get
            Set(ByVal value As Short)
                m_iPtrGPein = value
            End Set
        End Property

        Public Property iPtrGPakt() As Short
            Get
                Return m_iPtrGPakt
            End Get
            Set(ByVal value As Short)
                m_iPtrGPakt = value
            End Set
        End Property

#End Region

#Region " Operator overloads "

        ''' <summary>
        ''' Two Nothing operands are equal; a Nothing left side alone gives False.
        ''' </summary>
        Public Shared Operator =(ByVal left As FuellungsDaten, ByVal right As FuellungsDaten) As Boolean

            Dim result As Boolean = False

            If Not Object.ReferenceEquals(left, Nothing) Then
                result = left.Equals(right)
            Else
                result = Object.ReferenceEquals(right, Nothing)
            End If

            Return result

        End Operator

        ''' <summary>
        ''' Always gives the opposite of =, including when either side is Nothing.
        ''' </summary>
        Public Shared Operator <>(ByVal left As FuellungsDaten, ByVal right As FuellungsDaten) As Boolean

            Dim result As Boolean = False

            If Not Object.ReferenceEquals(left, Nothing) Then
                result = Not left.Equals(right)
            Else
                result = Not Object.ReferenceEquals(right, Nothing)
            End If

            Return result

        End Operator

        ''' <summary>
        ''' Matches only objects whose runtime type is exactly this class, then defers to the typed
        ''' Equals. Nothing or any other type gives False.
        ''' </summary>
        Public Overloads Overrides Function Equals(ByVal obj As Object) As Boolean

            Dim result As Boolean = False

            If obj IsNot Nothing Then
                If Me.GetType.Equals(obj.GetType) Then
                    result = Equals(DirectCast(obj, FuellungsDaten))
                End If
            End If

            Return result

        End Function

        ''' <summary>
        ''' Nothing gives False, and the same reference gives True without comparing fields. Two
        ''' distinct instances are equal only when every scalar, character, fixed string, nested
        ''' record and array element matches.
        ''' </summary>
        Public Overloads Function Equals(ByVal other As FuellungsDaten) As Boolean Implements IEquatable(Of FuellungsDaten).Equals

            Dim result As Boolean = False

            If Not Object.ReferenceEquals(other, Nothing) Then
                If Object.ReferenceEquals(other, Me) Then
                    result = True
                ElseIf (m_sFuellkz = other.sFuellkz) And (m_tFuEin.Equals(other.m_tFuEin)) And (m_sBermodjn.Equals(other.sBermodjn)) And
                       (m_sSortkz = other.sSortkz) And (m_iAnzDicke = other.iAnzDicke) And (m_tStd.Equals(other.m_tStd)) And
                       (m_tVergleich.Equals(other.m_tVergleich)) And (m_tSprosse.Equals(other.m_tSprosse)) And (New String(m_sStrukSch) = New String(other.m_sStrukSch)) And
                       (m_tVergleichS.Equals(other.m_tVergleichS)) And (m_eUgWert = other.m_eUgWert) And (m_ePsiwert = other.ePsiwert) And
                       (m_iRabstufe = other.iRabstufe) And (m_iGesDicke = other.iGesDicke) And (m_iPtrGPein = other.iPtrGPein) And
                       (m_iPtrGPakt = other.iPtrGPakt) And (m_iAnzTab = other.iAnzTab) Then

                    ' Reaching here means every comparison in the ElseIf held. They are joined
                    ' with And rather than AndAlso, so all of them are evaluated even after one
                    ' fails. The singles compare with =, so 0 and -0 count as equal, while a NaN
                    ' equals nothing, not even the same value in a clone.
                    result = True

                    ' Both thickness arrays have six elements, because the declaration fixes the
                    ' length and the iDicke setter rejects any other. Indexing other.iDicke by
                    ' this array's length therefore stays in range.
                    For i As Integer = 0 To m_iDicke.Length - 1
                        If m_iDicke(i) <> (other.iDicke(i)) Then
                            result = False
                            Exit For
                        End If
                    Next

                    If result = True Then
                        ' Runs only if the thicknesses matched, and stops at the first differing
                        ' entry.
                        For i As Integer = 0 To m_sSonder.Count - 1
                            If Not m_sSonder(i).Equals(other.sSonder(i)) Then
                                result = False
                                Exit For
                            End If
                        Next
                    End If

                    If result = True Then
                        ' Walks all three special-glass entries and lets each element's own Equals
                        ' decide.
                        For i As Integer = 0 To tSond.Count - 1
                            If Not tSond(i).Equals(other.tSond(i)) Then
                                result = False
                                Exit For
                            End If
                        Next
                    End If

                    If result = True Then
                        ' Compares the eleven table rows element by element, but only when every
                        ' earlier check held.
                        For i As Integer = 0 To tTabelle.Count - 1
                            If Not tTabelle(i).Equals(other.tTabelle(i)) Then
                                result = False
                                Exit For
                            End If
                        Next
                    End If

                End If
            End If


            Return result

        End Function

#End Region

    End Class

    ''' <summary>
    ''' Nested record held in FuellungsDaten.tFuEin: five fixed strings, four single characters and
    ''' a text collection. It uses the same serialize, clone and compare scheme as its owner.
    ''' </summary>
    Public NotInheritable Class FuellungsEingabe
        Implements ISimpleCloneable(Of FuellungsEingabe)
        Implements ITransformable
        Implements IEquatable(Of FuellungsEingabe)

        ''' <summary>
        ''' Six-character fixed string. Like the other FixedString fields here, its setter rebuilds
        ''' it at this width.
        ''' </summary>
        Private m_sStandard As New FixedString(6)

        Private m_sFehlerKz As Char

        Private m_sChByte As Char


        Private m_sKosten As New FixedString(6)

        Private m_sModus As Char

        Private m_sModell As New FixedString(6)

        ''' <summary>
        ''' Five characters wide, as is sSkizze2, unlike the six-character fields above.
        ''' </summary>
        Private m_sSkizze As New FixedString(5)

        Private m_sSkizze2 As New FixedString(5)

        Private m_sVerglOrt As Char

        ''' <summary>
        ''' The sText setter replaces this by reference. Equals walks it using this instance's
        ''' Count.
        ''' </summary>
        Private m_sText As New FixedStringCollection(3, 30)

#Region " Initialisierung "

        ''' <summary>
        ''' Field initializers already create every fixed string and the text collection.
        ''' </summary>
        Public Sub New()
            'nothing to do at this point
        End Sub

#End Region

#Region " Serialisierung "

        ''' <summary>
        ''' This constructor does not chain to New(), but VB runs the field initializers here too.
        ''' The fixed strings and the collection therefore exist before Deserialize writes into
        ''' them.
        ''' </summary>
        Public Sub New(ByVal transformation() As Byte)
            Deserialize(transformation)
        End Sub

        Private Const s_Version As Integer = 1

        Public ReadOnly Property Version() As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        ''' <summary>
        ''' Reads the fields in the order Serialize writes them. Every field is passed through its
        ''' property, so any fixed string written back goes through the width-preserving setters.
        ''' </summary>
        Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
            Dim ar As New ArchiveStream(transformation)
            Try
                Utility.Deserialize(ar, sStandard)
                Utility.Deserialize(ar, sFehlerKz)
                Utility.Deserialize(ar, sChByte)
                Utility.Deserialize(ar, sKosten)
                Utility.Deserialize(ar, sModus)
                Utility.Deserialize(ar, sModell)
                Utility.Deserialize(ar, sSkizze)
                Utility.Deserialize(ar, sSkizze2)
                Utility.Deserialize(ar, sVerglOrt)
                Utility.Deserialize(ar, sText)
            Finally
                ' Closes the stream on success and on failure alike. A failed read leaves the
                ' fields read before it already updated.
                ar.Flush()
                ar.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Each fixed string and the text collection is copied with its own Clone and then assigned
        ''' through the setters. For fixed strings, those setters build one more instance at the
        ''' stored width.
        ''' </summary>
        Public Function Clone() As FuellungsEingabe Implements ISimpleCloneable(Of FuellungsEingabe).Clone
            Dim result As New FuellungsEingabe
            result.sStandard = sStandard.Clone
            result.sFehlerKz = sFehlerKz
            result.sChByte = sChByte
            result.sKosten = sKosten.Clone
            result.sModus = sModus
            result.sModell = sModell.Clone
            result.sSkizze = sSkizze.Clone
            result.sSkizze2 = sSkizze2.Clone
            result.sVerglOrt = sVerglOrt
            result.sText = sText.Clone
            Return result
        End Function

        ''' <summary>
        ''' Sums the same ten fields in the same order as Serialize, so Serialize can create its
        ''' stream from this total.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf

            Dim result As Integer = 0

            result += Utility.SizeOf(m_sStandard)
            result += Utility.SizeOf(m_sFehlerKz)
            result += Utility.SizeOf(m_sChByte)
            result += Utility.SizeOf(m_sKosten)
            result += Utility.SizeOf(m_sModus)
            result += Utility.SizeOf(m_sModell)
            result += Utility.SizeOf(m_sSkizze)
            result += Utility.SizeOf(m_sSkizze2)
            result += Utility.SizeOf(m_sVerglOrt)
            result += Utility.SizeOf(m_sText)

            Return result

        End Function

        ''' <summary>
        ''' Writes the ten fields in the order Deserialize expects and returns ToArray's result,
        ''' taken before the stream is closed.
        ''' </summary>
        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim ar As New ArchiveStream(SizeOf)
            Dim result As Byte() = Nothing
            Try
                ar.WriteBytes(Utility.Serialize(m_sStandard))
                ar.WriteBytes(Utility.Serialize(m_sFehlerKz))
                ar.WriteBytes(Utility.Serialize(m_sChByte))
                ar.WriteBytes(Utility.Serialize(m_sKosten))
                ar.WriteBytes(Utility.Serialize(m_sModus))
                ar.WriteBytes(Utility.Serialize(m_sModell))
                ar.WriteBytes(Utility.Serialize(m_sSkizze))
                ar.WriteBytes(Utility.Serialize(m_sSkizze2))
                ar.WriteBytes(Utility.Serialize(m_sVerglOrt))
                ar.WriteBytes(Utility.Serialize(m_sText))

                result = ar.ToArray
            Finally
                ar.Flush()
                ar.Close()
            End Try
            Return result
        End Function

#End Region

#Region " Properties "

        Public Property sStandard() As FixedString
            Get
                Return m_sStandard
            End Get
            Set(ByVal value As FixedString)

                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                ' The caller's FixedString is not kept; a new one is built from it using the
                ' current width of 6.
                m_sStandard = New FixedString(m_sStandard.Length, value)
            End Set
        End Property

        Public Property sFehlerKz() As Char
            Get
                Return m_sFehlerKz
            End Get
            Set(ByVal value As Char)
                m_sFehlerKz = value
            End Set
        End Property

        Public Property sChByte() As Char
            Get
                Return m_sChByte
            End Get
            Set(ByVal value As Char)
                m_sChByte = value
            End Set
        End Property

        Public Property sKosten() As FixedString
            Get
                Return m_sKosten
            End Get
            Set(ByVal value As FixedString)

                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                m_sKosten = New FixedString(m_sKosten.Length, value)
            End Set
        End Property

        Public Property sModus() As Char
            Get
                Return m_sModus
            End Get
            Set(ByVal value As Char)
                m_sModus = value
            End Set
        End Property

        Public Property sModell() As FixedString
            Get
                Return m_sModell
            End Get
            Set(ByVal value As FixedString)

                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                m_sModell = New FixedString(m_sModell.Length, value)
            End Set
        End Property

        Public Property sSkizze() As FixedString
            Get
                Return m_sSkizze
            End Get
            Set(ByVal value As FixedString)

                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                ' Built at the current width of 5, not at the width of the value passed in.
                m_sSkizze = New FixedString(m_sSkizze.Length, value)
            End Set
        End Property

        Public Property sSkizze2() As FixedString
            Get
                Return m_sSkizze2
            End Get
            Set(ByVal value As FixedString)

                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                m_sSkizze2 = New FixedString(m_sSkizze2.Length, value)
            End Set
        End Property

        Public Property sVerglOrt() As Char
            Get
                Return m_sVerglOrt
            End Get
            Set(ByVal value As Char)
                m_sVerglOrt = value
            End Set
        End Property

        Public Property sText() As FixedStringCollection
            Get
                Return m_sText
            End Get
            Set(ByVal value As FixedStringCollection)

                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                ' Stored by reference, so the collection is shared with whoever assigned it.
                m_sText = value
            End Set
        End Property

#End Region

#Region " Operator overloads "

        ''' <summary>
        ''' Nothing on both sides compares equal, and Nothing on one side only compares unequal.
        ''' Otherwise the typed Equals decides.
        ''' </summary>
        Public Shared Operator =(ByVal left As FuellungsEingabe, ByVal right As FuellungsEingabe) As Boolean

            Dim result As Boolean = False

            If Not Object.ReferenceEquals(left, Nothing) Then
                result = left.Equals(right)
            Else
                result = Object.ReferenceEquals(right, Nothing)
            End If

            Return result

        End Operator

        ''' <summary>
        ''' Gives the negation of = in every case. For example, x &lt;&gt; Nothing evaluates Not
        ''' x.Equals(Nothing), which is True.
        ''' </summary>
        Public Shared Operator <>(ByVal left As FuellungsEingabe, ByVal right As FuellungsEingabe) As Boolean

            Dim result As Boolean = False

            If Not Object.ReferenceEquals(left, Nothing) Then
                result = Not left.Equals(right)
            Else
                result = Not Object.ReferenceEquals(right, Nothing)
            End If

            Return result

        End Operator

        ''' <summary>
        ''' Requires an exact runtime type match before the typed comparison. Because the class is
        ''' NotInheritable, that type can only be this class.
        ''' </summary>
        Public Overloads Overrides Function Equals(ByVal obj As Object) As Boolean

            Dim result As Boolean = False

            If obj IsNot Nothing Then
                If Me.GetType.Equals(obj.GetType) Then
                    result = Equals(DirectCast(obj, FuellungsEingabe))
                End If
            End If

            Return result

        End Function

        ''' <summary>
        ''' All nine character and fixed-string comparisons run, since they are joined with And. If
        ''' they all hold, the text collection is then compared entry by entry.
        ''' </summary>
        Public Overloads Function Equals(ByVal other As FuellungsEingabe) As Boolean Implements IEquatable(Of FuellungsEingabe).Equals

            Dim result As Boolean = False

            If Not Object.ReferenceEquals(other, Nothing) Then
                If Object.ReferenceEquals(other, Me) Then
                    result = True
                ElseIf (m_sStandard.Equals(other.sStandard)) And (m_sFehlerKz = other.sFehlerKz) And (m_sChByte = other.sChByte) And
                       (m_sKosten.Equals(other.sKosten)) And (m_sModus = other.sModus) And (m_sModell.Equals(other.sModell)) And
                       (m_sSkizze.Equals(other.sSkizze)) And (m_sSkizze2.Equals(other.sSkizze2)) And
                       (m_sVerglOrt = other.sVerglOrt) Then

                    result = True

                    ' Loops using this instance's Count and stops at the first entry that differs.
                    For i As Integer = 0 To m_sText.Count - 1
                        If Not m_sText(i).Equals(other.sText(i)) Then
                            result = False
                            Exit For
                        End If
                    Next
                End If
            End If

            Return result

        End Function

#End Region

    End Class

    ''' <summary>
    ''' Small nested record held in FuellungsDaten.tSprosse, made of two six-character fixed strings
    ''' and one character. It is serialized, cloned and compared by the same scheme as the other
    ''' classes here.
    ''' </summary>
    Public NotInheritable Class FuellungsEingabeZusatz
        Implements ISimpleCloneable(Of FuellungsEingabeZusatz)
        Implements ITransformable
        Implements IEquatable(Of FuellungsEingabeZusatz)

        Private m_sSprKosten As New FixedString(6)

        Private m_sSprModus As Char

        Private m_sSprModell As New FixedString(6)

#Region " Initialisierung "

        Public Sub New()
        End Sub

#End Region

#Region " Serialisierung "

        ''' <summary>
        ''' Field initializers run here as well, so Deserialize finds both fixed strings in place.
        ''' </summary>
        Public Sub New(ByVal transformation() As Byte)
            Deserialize(transformation)
        End Sub

        Private Const s_Version As Integer = 1

        Public ReadOnly Property Version() As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        ''' <summary>
        ''' Three reads, in the order Serialize writes them: the first fixed string, the character,
        ''' then the second fixed string.
        ''' </summary>
        Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
            Dim ar As New ArchiveStream(transformation)
            Try
                Utility.Deserialize(ar, sSprKosten)
                Utility.Deserialize(ar, sSprModus)
                Utility.Deserialize(ar, sSprModell)
            Finally
                ar.Flush()
                ar.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Clones both fixed strings; the setters then rebuild each of them at width 6.
        ''' </summary>
        Public Function Clone() As FuellungsEingabeZusatz Implements ISimpleCloneable(Of FuellungsEingabeZusatz).Clone
            Dim result As New FuellungsEingabeZusatz
            result.sSprKosten = sSprKosten.Clone
            result.sSprModus = sSprModus
            result.sSprModell = sSprModell.Clone
            Return result
        End Function

        ''' <summary>
        ''' Sum of the three field sizes, in the same order as the writes in Serialize.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf

            Dim result As Integer = 0

            result += Utility.SizeOf(m_sSprKosten)
            result += Utility.SizeOf(m_sSprModus)
            result += Utility.SizeOf(m_sSprModell)

            Return result

        End Function

        ''' <summary>
        ''' Writes the three fields in the order Deserialize reads them. The array comes from
        ''' ToArray before the stream is closed.
        ''' </summary>
        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim ar As New ArchiveStream(SizeOf)
            Dim result As Byte() = Nothing
            Try
                ar.WriteBytes(Utility.Serialize(m_sSprKosten))
                ar.WriteBytes(Utility.Serialize(m_sSprModus))
                ar.WriteBytes(Utility.Serialize(m_sSprModell))

                result = ar.ToArray
            Finally
                ar.Flush()
                ar.Close()
            End Try
            Return result
        End Function

#End Region

#Region " Properties "

        Public Property sSprKosten() As FixedString
            Get
                Return m_sSprKosten
            End Get
            Set(ByVal value As FixedString)

                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                ' Rebuilt at the existing width of 6, so the stored field is never the caller's
                ' instance.
                m_sSprKosten = New FixedString(m_sSprKosten.Length, value)
            End Set
        End Property

        Public Property sSprModus() As Char
            Get
                Return m_sSprModus
            End Get
            Set(ByVal value As Char)
                m_sSprModus = value
            End Set
        End Property

        Public Property sSprModell() As FixedString
            Get
                Return m_sSprModell
            End Get
            Set(ByVal value As FixedString)

                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                m_sSprModell = New FixedString(m_sSprModell.Length, value)
            End Set
        End Property

#End Region

#Region " Operator overloads "

        ''' <summary>
        ''' Both sides Nothing gives True, and a Nothing left side alone gives False. Otherwise the
        ''' typed Equals decides.
        ''' </summary>
        Public Shared Operator =(ByVal left As FuellungsEingabeZusatz, ByVal right As FuellungsEingabeZusatz) As Boolean

            Dim result As Boolean = False

            If Not Object.ReferenceEquals(left, Nothing) Then
                result = left.Equals(right)
            Else
                result = Object.ReferenceEquals(right, Nothing)
            End If

            Return result

        End Operator

        ''' <summary>
        ''' Gives the opposite of = in every case, including a Nothing right side against a real
        ''' instance, where it returns True.
        ''' </summary>
        Public Shared Operator <>(ByVal left As FuellungsEingabeZusatz, ByVal right As FuellungsEingabeZusatz) As Boolean

            Dim result As Boolean = False

            If Not Object.ReferenceEquals(left, Nothing) Then
                result = Not left.Equals(right)
            Else
                result = Not Object.ReferenceEquals(right, Nothing)
            End If

            Return result

        End Operator

        ''' <summary>
        ''' Requires an exact type match, then defers to the typed Equals.
        ''' </summary>
        Public Overloads Overrides Function Equals(ByVal obj As Object) As Boolean

            Dim result As Boolean = False

            If obj IsNot Nothing Then
                If Me.GetType.Equals(obj.GetType) Then
                    result = Equals(DirectCast(obj, FuellungsEingabeZusatz))
                End If
            End If

            Return result

        End Function

        ''' <summary>
        ''' Nothing gives False and the same reference gives True. Otherwise all three fields must
        ''' match, and each is compared even if an earlier one already differs.
        ''' </summary>
        Public Overloads Function Equals(ByVal other As FuellungsEingabeZusatz) As Boolean Implements IEquatable(Of FuellungsEingabeZusatz).Equals

            Dim result As Boolean = False

            If Not Object.ReferenceEquals(other, Nothing) Then
                If Object.ReferenceEquals(other, Me) Then
                    result = True
                ElseIf (m_sSprKosten.Equals(other.sSprKosten)) And (m_sSprModus = other.sSprModus) And
                       (m_sSprModell.Equals(other.sSprModell)) Then

                    result = True
                End If
            End If

            Return result

        End Function

#End Region

    End Class


End Namespace
