' Defines two record classes that turn to and from byte arrays and support cloning and value
' equality. schrecke holds a set of Short values, one FixedString, one FixedStringCollection and
' two fixed-length Short arrays; schrutlg holds one Short plus an array of exactly two schrecke
' instances. Serialize writes each field through Utility into an ArchiveStream in one fixed order,
' SizeOf adds up the same fields to size that stream, and Deserialize reads them back in the same
' order. All of these must list the fields in the same sequence, or a round trip puts bytes into
' the wrong fields. The array properties keep their own storage and fixed lengths, so callers
' change contents in place rather than swapping arrays.
Imports Telbetra.Construction.Text
Imports Telbetra.Framework.IO

Namespace Types
    ''' <summary>
    ''' A flat record of Short values and fixed-width text, compared field by field and stored as
    ''' bytes in the order used by Serialize and Deserialize.
    ''' </summary>
    Public NotInheritable Class schrecke
        Implements ISimpleCloneable(Of schrecke), ITransformable, IEquatable(Of schrecke)
        ' Daten
        Private m_enr As Short
        Private m_eckax As Short
        Private m_eckay As Short
        ''' <summary>
        ''' Created with the argument 2 in both constructors. The erftyp setter reads this field's
        ''' Length, so it must exist before any assignment, including one made during Deserialize.
        ''' </summary>
        Private m_erftyp As FixedString
        Private m_anzein As Short
        ''' <summary>
        ''' Three elements (indexes 0 to 2). The smit setter rejects arrays of any other length, so
        ''' the count never changes.
        ''' </summary>
        Private m_smit(0 To 2) As Short
        ''' <summary>
        ''' Unlike the array fields, this reference is replaced outright by the mass setter and is
        ''' not copied.
        ''' </summary>
        Private m_mass As FixedStringCollection
        Private m_weax As Short
        Private m_weay As Short
        Private m_wsw As Short
        Private m_wew As Short
        Private m_bznr As Short
        Private m_berechnung As Short
        Private m_bezug As Short
        Private m_offset As Short
        Private m_richtungAX As Short
        Private m_richtungY As Short
        Private m_anzpara As Short
        ''' <summary>
        ''' Six elements (indexes 0 to 5), kept at that length by the para setter in the same way as
        ''' m_smit.
        ''' </summary>
        Private m_para(0 To 5) As Short
        Private m_pausw As Short

#Region "Construction and Destruction"

        ''' <summary>
        ''' Two Nothing operands are equal; a Nothing left alone gives False. Otherwise it
        ''' defers to Equals, which returns False for a Nothing right.
        ''' </summary>
        Public Shared Operator =(ByVal left As schrecke, ByVal right As schrecke) As Boolean
            Dim result = False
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
        Public Shared Operator <>(ByVal left As schrecke, ByVal right As schrecke) As Boolean
            Dim result = False
            If Not Object.ReferenceEquals(left, Nothing) Then
                result = Not left.Equals(right)
            Else
                result = Not Object.ReferenceEquals(right, Nothing)
            End If
            Return result
        End Operator

        ''' <summary>
        ''' Initializes a new instance of the <see cref="schrecke"/> class. 
        ''' </summary>
        Public Sub New()
            ' Must run before anything assigns erftyp, because the erftyp setter sizes its copy
            ' from m_erftyp.Length.
            m_erftyp = New FixedString(2)
            m_mass = New FixedStringCollection(3, 5)
            ' The smit and para getters return the field arrays themselves, so Initialize works
            ' directly on this instance's storage.
            Call Utility.Initialize(Me.smit, 0S)
            Call Utility.Initialize(Me.para, 0S)
        End Sub

        ''' <summary>
        ''' Initializes a new instance of the <see cref="schrecke"/> class.
        ''' </summary>
        ''' <param name="transformation">The byte array.</param>
        Public Sub New(ByVal transformation As Byte())
            ' Same setup as the default constructor, and for the same reason. Deserialize assigns
            ' erftyp and mass, so m_erftyp must already exist when the erftyp setter reads its
            ' Length.
            m_erftyp = New FixedString(2)
            m_mass = New FixedStringCollection(3, 5)
            Call Deserialize(transformation)
        End Sub

#End Region

#Region "Public Properties"

        Public Property enr As Short
            Get
                Return m_enr
            End Get
            Set(ByVal value As Short)
                m_enr = value
            End Set
        End Property

        Public Property eckax As Short
            Get
                Return m_eckax
            End Get
            Set(ByVal value As Short)
                m_eckax = value
            End Set
        End Property

        Public Property eckay As Short
            Get
                Return m_eckay
            End Get
            Set(ByVal value As Short)
                m_eckay = value
            End Set
        End Property

        Public Property erftyp As FixedString
            Get
                Return m_erftyp
            End Get
            Set(ByVal value As FixedString)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' Keeps a new FixedString rather than the caller's object, so the width stays at
                ' the length set in the constructor and later changes to the argument do not reach
                ' this instance.
                m_erftyp = New FixedString(m_erftyp.Length, value)
            End Set
        End Property

        Public Property anzein As Short
            Get
                Return m_anzein
            End Get
            Set(ByVal value As Short)
                m_anzein = value
            End Set
        End Property

        Public Property smit As Short()
            Get
                ' Returns the stored array, not a copy, so element writes through the result
                ' change this instance directly.
                Return m_smit
            End Get
            Set(ByVal value As Short())
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                ' The length must match exactly (3). A shorter or longer array is rejected rather
                ' than truncated or padded.
                If (m_smit.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
                ' Copies values into the existing array, so the caller's array stays separate from
                ' this instance afterwards.
                System.Array.Copy(value, m_smit, value.Length)
            End Set
        End Property

        Public Property mass As FixedStringCollection
            Get
                Return m_mass
            End Get
            Set(ByVal value As FixedStringCollection)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                ' Stores the caller's collection by reference, so later changes made through that
                ' reference show up here. Clone passes mass.Clone for this reason.
                m_mass = value
            End Set
        End Property

        Public Property weax As Short
            Get
                Return m_weax
            End Get
            Set(ByVal value As Short)
                m_weax = value
            End Set
        End Property

        Public Property weay As Short
            Get
                Return m_weay
            End Get
            Set(ByVal value As Short)
                m_weay = value
            End Set
        End Property

        Public Property wsw As Short
            Get
                Return m_wsw
            End Get
            Set(ByVal value As Short)
                m_wsw = value
            End Set
        End Property

        Public Property wew As Short
            Get
                Return m_wew
            End Get
            Set(ByVal value As Short)
                m_wew = value
            End Set
        End Property

        Public Property bznr As Short
            Get
                Return m_bznr
            End Get
            Set(ByVal value As Short)
                m_bznr = value
            End Set
        End Property

        Public Property berechnung As Short
            Get
                Return m_berechnung
            End Get
            Set(ByVal value As Short)
                m_berechnung = value
            End Set
        End Property

        Public Property bezug As Short
            Get
                Return m_bezug
            End Get
            Set(ByVal value As Short)
                m_bezug = value
            End Set
        End Property

        Public Property offset As Short
            Get
                Return m_offset
            End Get
            Set(ByVal value As Short)
                m_offset = value
            End Set
        End Property

        Public Property richtungAX As Short
            Get
                Return m_richtungAX
            End Get
            Set(ByVal value As Short)
                m_richtungAX = value
            End Set
        End Property

        Public Property richtungY As Short
            Get
                Return m_richtungY
            End Get
            Set(ByVal value As Short)
                m_richtungY = value
            End Set
        End Property

        Public Property anzpara As Short
            Get
                Return m_anzpara
            End Get
            Set(ByVal value As Short)
                m_anzpara = value
            End Set
        End Property

        Public Property para As Short()
            Get
                Return m_para
            End Get
            Set(ByVal value As Short())
                ' Only a six-element array passes, matching the declared bounds of m_para.
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                If (m_para.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
                ' As with smit, the values are copied and the field keeps its own array.
                System.Array.Copy(value, m_para, value.Length)
            End Set
        End Property

        Public Property pausw As Short
            Get
                Return m_pausw
            End Get
            Set(ByVal value As Short)
                m_pausw = value
            End Set
        End Property

#End Region

#Region "Public Procedures"

#Region "TransformationTypes"

#Region "ITransformable"

        ''' <summary>
        ''' Returned through Version. The byte layout itself carries no version field written by
        ''' Serialize.
        ''' </summary>
        Private Const s_Version As Integer = 1

        Public ReadOnly Property Version As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        ''' <summary>
        ''' Deserializes the specified byte array.
        ''' </summary>
        ''' <param name="transformation">The byte array to deserialize.</param>
        Public Sub Deserialize(ByVal transformation As Byte()) Implements ITransformable.Deserialize
            ' The archive is read in the field order that Serialize writes. Adding, removing or
            ' reordering a line here without the same change in Serialize and SizeOf shifts every
            ' later field.
            Dim archive = New ArchiveStream(transformation)
            Try
                Call Utility.Deserialize(archive, Me.enr)
                Call Utility.Deserialize(archive, Me.eckax)
                Call Utility.Deserialize(archive, Me.eckay)
                ' Assigning erftyp goes through its setter, which needs m_erftyp to exist already.
                ' Both constructors create it beforehand for this reason.
                Call Utility.Deserialize(archive, Me.erftyp)
                Call Utility.Deserialize(archive, Me.anzein)
                Call Utility.Deserialize(archive, Me.smit)
                Call Utility.Deserialize(archive, Me.mass)
                Call Utility.Deserialize(archive, Me.weax)
                Call Utility.Deserialize(archive, Me.weay)
                Call Utility.Deserialize(archive, Me.wsw)
                Call Utility.Deserialize(archive, Me.wew)
                Call Utility.Deserialize(archive, Me.bznr)
                Call Utility.Deserialize(archive, Me.berechnung)
                Call Utility.Deserialize(archive, Me.bezug)
                Call Utility.Deserialize(archive, Me.offset)
                Call Utility.Deserialize(archive, Me.richtungAX)
                Call Utility.Deserialize(archive, Me.richtungY)
                Call Utility.Deserialize(archive, Me.anzpara)
                Call Utility.Deserialize(archive, Me.para)
                Call Utility.Deserialize(archive, Me.pausw)
            Finally
                ' Runs even when a read throws, so the archive is always closed. The exception
                ' still reaches the caller.
                Call archive.Flush()
                Call archive.Close()
            End Try
        End Sub

#End Region

#End Region

#End Region

#Region "ISimpleCloneable<schrecke>"

        Public Function Clone() As schrecke Implements ISimpleCloneable(Of schrecke).Clone
            ' The default constructor allocates erftyp, mass and both arrays, so the copies below
            ' write into storage owned by the new instance.
            Dim schrecke = New schrecke()
            With schrecke
                .enr = enr
                .eckax = eckax
                .eckay = eckay
                ' The erftyp setter copies again into a FixedString of its own width, so the clone
                ' never shares text storage with this instance.
                .erftyp = erftyp.Clone
                .anzein = anzein
                ' Copies element values into the clone's own three-element array instead of
                ' assigning the property, so the two instances stay independent.
                System.Array.Copy(smit, .smit, smit.Length)
                ' Needed because the mass setter stores references. Assigning mass directly would
                ' make both instances share one collection.
                .mass = mass.Clone
                .weax = weax
                .weay = weay
                .wsw = wsw
                .wew = wew
                .bznr = bznr
                .berechnung = berechnung
                .bezug = bezug
                .offset = offset
                .richtungAX = richtungAX
                .richtungY = richtungY
                .anzpara = anzpara
                ' Same independent copy for the six para values.
                System.Array.Copy(para, .para, para.Length)
                .pausw = pausw
            End With
            Return schrecke
        End Function

#End Region

#Region "ITransformable"

        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            ' Adds up the sizes of the same fields Serialize writes, in the same order. Serialize
            ' uses the total to size its archive, so a field added to Serialize must also be added
            ' here.
            Return 0 +
                Utility.SizeOf(enr) +
                Utility.SizeOf(eckax) +
                Utility.SizeOf(eckay) +
                Utility.SizeOf(erftyp) +
                Utility.SizeOf(anzein) +
                Utility.SizeOf(smit) +
                Utility.SizeOf(mass) +
                Utility.SizeOf(weax) +
                Utility.SizeOf(weay) +
                Utility.SizeOf(wsw) +
                Utility.SizeOf(wew) +
                Utility.SizeOf(bznr) +
                Utility.SizeOf(berechnung) +
                Utility.SizeOf(bezug) +
                Utility.SizeOf(offset) +
                Utility.SizeOf(richtungAX) +
                Utility.SizeOf(richtungY) +
                Utility.SizeOf(anzpara) +
                Utility.SizeOf(para) +
                Utility.SizeOf(pausw)
        End Function

        ''' <summary>
        ''' Returns the current element as byte array.
        ''' </summary>
        ''' <returns>The current instance as byte array.</returns>
        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            ' The stream is created with the byte count from SizeOf, so that count must cover
            ' everything written below.
            Dim archive = New ArchiveStream(SizeOf())
            Dim OutputBytes As Byte() = Nothing
            Try
                ' The write order here defines the byte layout that Deserialize expects. It must
                ' stay identical to the read order there.
                Call archive.WriteBytes(Utility.Serialize(enr))
                Call archive.WriteBytes(Utility.Serialize(eckax))
                Call archive.WriteBytes(Utility.Serialize(eckay))
                Call archive.WriteBytes(Utility.Serialize(erftyp))
                Call archive.WriteBytes(Utility.Serialize(anzein))
                Call archive.WriteBytes(Utility.Serialize(smit))
                Call archive.WriteBytes(Utility.Serialize(mass))
                Call archive.WriteBytes(Utility.Serialize(weax))
                Call archive.WriteBytes(Utility.Serialize(weay))
                Call archive.WriteBytes(Utility.Serialize(wsw))
                Call archive.WriteBytes(Utility.Serialize(wew))
                Call archive.WriteBytes(Utility.Serialize(bznr))
                Call archive.WriteBytes(Utility.Serialize(berechnung))
                Call archive.WriteBytes(Utility.Serialize(bezug))
                Call archive.WriteBytes(Utility.Serialize(offset))
                Call archive.WriteBytes(Utility.Serialize(richtungAX))
                Call archive.WriteBytes(Utility.Serialize(richtungY))
                Call archive.WriteBytes(Utility.Serialize(anzpara))
                Call archive.WriteBytes(Utility.Serialize(para))
                Call archive.WriteBytes(Utility.Serialize(pausw))
                ' Taken inside the Try so the bytes are captured before the Finally block closes
                ' the archive.
                OutputBytes = archive.ToArray
            Finally
                Call archive.Flush()
                Call archive.Close()
            End Try
            ' Reached only when every write succeeded. Any exception passes through the Finally
            ' block to the caller instead.
            Return OutputBytes
        End Function

#End Region

#Region "IEquatable(Of schrecke)"

        Public Overrides Function Equals(ByVal obj As Object) As Boolean
            Dim isEqual As Boolean = False
            ' Requires the exact runtime type and rejects Nothing before the cast, so the typed
            ' overload only ever receives a schrecke.
            If Not Object.ReferenceEquals(obj, Nothing) AndAlso Me.GetType.Equals(obj.GetType) Then
                isEqual = Me.Equals(DirectCast(obj, schrecke))
            Else
                isEqual = False
            End If
            Return isEqual
        End Function

        Public Overloads Function Equals(ByVal other As schrecke) As Boolean Implements IEquatable(Of schrecke).Equals
            Dim isEqual = False
            If Not Object.ReferenceEquals(other, Nothing) Then
                If Object.ReferenceEquals(other, Me) Then
                    isEqual = True
                Else
                    ' Uses And rather than AndAlso, so every scalar comparison is evaluated even
                    ' after one fails. erftyp is compared with the FixedString = operator, not by
                    ' reference. The collection and the two arrays are checked afterwards in
                    ' loops.
                    If other.enr = enr And
                        other.eckax = eckax And
                        other.eckay = eckay And
                        other.erftyp = erftyp And
                        other.anzein = anzein And
                        other.weax = weax And
                        other.weay = weay And
                        other.wsw = wsw And
                        other.wew = wew And
                        other.bznr = bznr And
                        other.berechnung = berechnung And
                        other.bezug = bezug And
                        other.offset = offset And
                        other.richtungAX = richtungAX And
                        other.richtungY = richtungY And
                        other.anzpara = anzpara And
                        other.pausw = pausw Then
                        ' Set to True on the assumption of a match. Each following loop can reset
                        ' it and runs only while it is still True. Example: two instances
                        ' differing only in para(3) pass the scalars and mass, the para loop
                        ' clears isEqual at i = 3, and the smit loop is skipped.
                        isEqual = True
                        ' Walks indexes 0 to this instance's mass.Count minus 1, compares items
                        ' with <>, and stops at the first difference.
                        For i = 0 To mass.Count - 1 Step 1
                            If other.mass(i) <> mass(i) Then
                                isEqual = False
                                Exit For
                            End If
                        Next
                        If isEqual Then
                            ' Compares all six para values by position and stops at the first
                            ' mismatch.
                            For i = 0 To para.Length - 1 Step 1
                                If other.para(i) <> para(i) Then
                                    isEqual = False
                                    Exit For
                                End If
                            Next
                        End If
                        If isEqual Then
                            ' Compares the three smit values the same way, so two instances with
                            ' identical scalars still differ if any single element differs.
                            For i = 0 To smit.Length - 1 Step 1
                                If other.smit(i) <> smit(i) Then
                                    isEqual = False
                                    Exit For
                                End If
                            Next
                        End If
                    End If
                End If
            End If
            Return isEqual
        End Function

#End Region

    End Class

    ''' <summary>
    ''' Pairs one Short with exactly two schrecke records. It is compared, cloned and stored as
    ''' bytes by delegating to each schrecke.
    ''' </summary>
    Public NotInheritable Class schrutlg
        Implements ISimpleCloneable(Of schrutlg), ITransformable, IEquatable(Of schrutlg)

        ' Variablen
        Private m_snr As Short
        ''' <summary>
        ''' Always two elements (indexes 0 and 1). The ecke setter enforces this length, and Equals
        ''' loops over the fixed range 0 to 1.
        ''' </summary>
        Private m_ecke(0 To 1) As schrecke

#Region "Construction and Destruction"

        ''' <summary>
        ''' Two Nothing operands are equal; a Nothing left alone gives False. Otherwise it
        ''' defers to Equals.
        ''' </summary>
        Public Shared Operator =(ByVal left As schrutlg, ByVal right As schrutlg) As Boolean
            Dim result = False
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
        Public Shared Operator <>(ByVal left As schrutlg, ByVal right As schrutlg) As Boolean
            Dim result = False
            If Not Object.ReferenceEquals(left, Nothing) Then
                result = Not left.Equals(right)
            Else
                result = Not Object.ReferenceEquals(right, Nothing)
            End If
            Return result
        End Operator

        ''' <summary>
        ''' Initializes a new instance of the <see cref="schrutlg"/> class.
        ''' </summary>
        Public Sub New()
            ' Runs through the ecke getter, so Initialize works on this instance's own two-element
            ' array.
            Call Utility.Initialize(ecke)
        End Sub

        ''' <summary>
        ''' Initializes a new instance of the <see cref="schrutlg"/> class.
        ''' </summary>
        ''' <param name="transformation">The byte array.</param>
        Public Sub New(ByVal transformation As Byte())
            ' Does not call Utility.Initialize. m_ecke starts as the two-element array from its
            ' declaration, and Deserialize reads into it.
            Call Deserialize(transformation)
        End Sub

#End Region

#Region "TransformationTypes"

#Region "ITransformable"

        Private Const s_Version As Integer = 1

        Public ReadOnly Property Version As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        ''' <summary>
        ''' Deserializes the specified byte array.
        ''' </summary>
        ''' <param name="transformation">The byte array to deserialize.</param>
        Public Sub Deserialize(ByVal transformation As Byte()) Implements ITransformable.Deserialize
            Dim archive = New ArchiveStream(transformation)
            Try
                ' snr is read first, then ecke, matching the write order in Serialize.
                Call Utility.Deserialize(archive, Me.snr)
                Call Utility.Deserialize(archive, Me.ecke)
            Finally
                Call archive.Flush()
                Call archive.Close()
            End Try
        End Sub

#End Region

#End Region

#Region "Public Properties"

        Public Property snr As Short
            Get
                Return m_snr
            End Get
            Set(ByVal value As Short)
                m_snr = value
            End Set
        End Property

        Public Property ecke As schrecke()
            Get
                ' Returns the live array, so replacing an element through it changes which
                ' schrecke this instance holds.
                Return m_ecke
            End Get
            Set(ByVal value As schrecke())
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                ' Only a two-element array is accepted.
                If (m_ecke.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
                ' Array.Copy of a reference-type array copies references, so after the assignment
                ' this instance and the caller's array point to the same schrecke objects.
                System.Array.Copy(value, m_ecke, value.Length)
            End Set
        End Property

#End Region

#Region "ISimpleCloneable<schrutlg>"

        Public Function Clone() As schrutlg Implements ISimpleCloneable(Of schrutlg).Clone
            Dim schrutlg = New schrutlg()
            With schrutlg
                .snr = snr
                ' Targets the new instance's own ecke array rather than assigning the property, so
                ' the clone keeps its own array storage.
                Utility.Clone(ecke, .ecke)
            End With
            Return schrutlg
        End Function

#End Region

#Region "ITransformable"

        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            ' The total is snr plus whatever Utility reports for the two-element ecke array.
            ' Serialize relies on it to size its archive.
            Return 0 +
                Utility.SizeOf(snr) +
                Utility.SizeOf(ecke)
        End Function

        ''' <summary>
        ''' Returns the current element as byte array.
        ''' </summary>
        ''' <returns>The current instance as byte array.</returns>
        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            ' Writes snr then ecke. Deserialize reads them back in that order, so the two methods
            ' must change together.
            Dim archive = New ArchiveStream(SizeOf())
            Dim OutputBytes As Byte() = Nothing
            Try
                Call archive.WriteBytes(Utility.Serialize(snr))
                Call archive.WriteBytes(Utility.Serialize(ecke))
                OutputBytes = archive.ToArray
            Finally
                Call archive.Flush()
                Call archive.Close()
            End Try
            Return OutputBytes
        End Function

#End Region

#Region "IEquatable(Of schrutlg)"

        Public Overrides Function Equals(ByVal obj As Object) As Boolean
            Dim isEqual As Boolean = False
            If Not Object.ReferenceEquals(obj, Nothing) AndAlso Me.GetType.Equals(obj.GetType) Then
                isEqual = Me.Equals(DirectCast(obj, schrutlg))
            Else
                isEqual = False
            End If
            Return isEqual
        End Function

        Public Overloads Function Equals(ByVal other As schrutlg) As Boolean Implements IEquatable(Of schrutlg).Equals
            Dim isEqual = False
            If Not Object.ReferenceEquals(other, Nothing) Then
                If Object.ReferenceEquals(other, Me) Then
                    isEqual = True
                Else
                    ' snr is checked first. The elements are compared only when snr matches.
                    If other.snr = snr Then
                        isEqual = True
                        ' The range 0 to 1 matches the declared bounds of m_ecke. Each pair is
                        ' compared with schrecke.Equals, so equality means field-by-field equality
                        ' of both records, not shared references. The loop stops at the first pair
                        ' that differs.
                        For i = 0 To 1 Step 1
                            If Not other.ecke(i).Equals(ecke(i)) Then
                                isEqual = False
                                Exit For
                            End If
                        Next
                    End If
                End If
            End If
            Return isEqual
        End Function

#End Region

    End Class
End Namespace
