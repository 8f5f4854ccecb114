Namespace Types
    Partial Public NotInheritable Class lsrrecord
        ''' <summary>
        ''' Declared as Int16, the same type as the Short used by the other numeric properties. The
        ''' setter stores any value unchanged, so zero, negatives and Int16.MinValue all reach the
        ''' record without a range check.
        ''' </summary>
        Public Property iSatzken As Int16
            Get
                Return Me.m_iSatzken
            End Get
            Set(ByVal value As Int16)
                Me.m_iSatzken = value
            End Set
        End Property

        ''' <summary>
        ''' The getter returns the stored FixedString itself, not a copy. The setter never keeps the
        ''' caller's instance. It builds a new FixedString with this field's own length, 8 here, so
        ''' a wider or narrower value cannot change the width this field takes in the record.
        ''' Instances handed out earlier by the getter no longer belong to the record after a set.
        ''' Nothing throws and leaves the field unchanged.
        ''' </summary>
        Public Property sAtnr As Text.FixedString
            Get
                Return Me.m_sAtnr
            End Get
            Set(ByVal value As Text.FixedString)
                ' Testing here means this property itself raises ArgumentNullException for value
                ' before any FixedString is built, whatever the FixedString constructor would do
                ' with Nothing.
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                ' The width is read from the instance already stored, not from value, so m_sAtnr
                ' must hold a FixedString before the first set; if it were Nothing, reading Length
                ' would throw NullReferenceException. How value's text is fitted to that width is
                ' decided inside the FixedString constructor.
                Me.m_sAtnr = New Text.FixedString(Me.m_sAtnr.Length, value)
            End Set
        End Property

        ''' <summary>
        ''' Stored as given, with no bounds and no link to sAtnr. The two can be set in either
        ''' order, and neither setter reads the other.
        ''' </summary>
        Public Property iAtnrInd As Short
            Get
                Return Me.m_iAtnrInd
            End Get
            Set(ByVal value As Short)
                Me.m_iAtnrInd = value
            End Set
        End Property

        ''' <summary>
        ''' Same rule as sAtnr: the value is rebuilt at 8 characters, and Nothing throws.
        ''' </summary>
        Public Property sPos As Text.FixedString
            Get
                Return Me.m_sPos
            End Get
            Set(ByVal value As Text.FixedString)
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                ' The length is taken from m_sPos on every call. Repeated sets with values of
                ' different widths, say 3 characters and then 12, therefore still leave an
                ' instance of the same length as before.
                Me.m_sPos = New Text.FixedString(Me.m_sPos.Length, value)
            End Set
        End Property

        ''' <summary>
        ''' A Char holds one UTF-16 code unit. Any value, including Chr(0), is stored as given, and
        ''' nothing restricts it to letters.
        ''' </summary>
        Public Property sPosken As Char
            Get
                Return Me.m_sPosken
            End Get
            Set(ByVal value As Char)
                Me.m_sPosken = value
            End Set
        End Property

        ''' <summary>
        ''' The setter changes only m_iPosind and reads no other field, so sPos and sPosken are not
        ''' consulted or updated.
        ''' </summary>
        Public Property iPosind As Short
            Get
                Return Me.m_iPosind
            End Get
            Set(ByVal value As Short)
                Me.m_iPosind = value
            End Set
        End Property

        ''' <summary>
        ''' Integer is 32-bit here, wider than the Short fields around it, so values up to
        ''' 2,147,483,647 fit. No check stops zero or negatives.
        ''' </summary>
        Public Property lLfnr As Integer
            Get
                Return Me.m_lLfnr
            End Get
            Set(ByVal value As Integer)
                ' This assignment is the whole setter, so no event is raised and no derived field
                ' is refreshed when the value changes.
                Me.m_lLfnr = value
            End Set
        End Property

        ''' <summary>
        ''' Accepts the full Short range, -32,768 to 32,767, with no narrower check.
        ''' </summary>
        Public Property iLauf As Short
            Get
                Return Me.m_iLauf
            End Get
            Set(ByVal value As Short)
                Me.m_iLauf = value
            End Set
        End Property

        ''' <summary>
        ''' Single is a 32-bit float, so eStck keeps about seven significant digits: assigning
        ''' 16777217 stores 16777216. NaN, infinities and negative numbers are all stored without
        ''' any check.
        ''' </summary>
        Public Property eStck As Single
            Get
                Return Me.m_eStck
            End Get
            Set(ByVal value As Single)
                Me.m_eStck = value
            End Set
        End Property

        Public Property iPosart As Short
            Get
                Return Me.m_iPosart
            End Get
            Set(ByVal value As Short)
                Me.m_iPosart = value
            End Set
        End Property

        ''' <summary>
        ''' Stored without looking at eStck or iPosart. Each of these three setters touches only its
        ''' own backing field.
        ''' </summary>
        Public Property iStckart As Short
            Get
                Return Me.m_iStckart
            End Get
            Set(ByVal value As Short)
                Me.m_iStckart = value
            End Set
        End Property

        ''' <summary>
        ''' iAnzBereich and iBereich further down are separate fields, and setting one leaves the
        ''' other unchanged.
        ''' </summary>
        Public Property iAnzBereich As Short
            Get
                Return Me.m_iAnzBereich
            End Get
            Set(ByVal value As Short)
                Me.m_iAnzBereich = value
            End Set
        End Property

        ''' <summary>
        ''' The value is rebuilt at this field's 20 characters whatever length it arrives with, and
        ''' Nothing throws before anything changes.
        ''' </summary>
        Public Property sHersteller As Text.FixedString
            Get
                Return Me.m_sHersteller
            End Get
            Set(ByVal value As Text.FixedString)
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                ' The width argument comes first and is taken from the field. Passing value.Length
                ' instead would let each caller's text change how much room this field takes in
                ' the record.
                Me.m_sHersteller = New Text.FixedString(Me.m_sHersteller.Length, value)
            End Set
        End Property

        ''' <summary>
        ''' This is a 20-character field. The setter rebuilds the value at that width and rejects
        ''' Nothing.
        ''' </summary>
        Public Property sSystem As Text.FixedString
            Get
                Return Me.m_sSystem
            End Get
            Set(ByVal value As Text.FixedString)
                ' Rejecting Nothing here means the rebuild below is never reached, so the earlier
                ' m_sSystem instance stays in place after a failed call.
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                Me.m_sSystem = New Text.FixedString(Me.m_sSystem.Length, value)
            End Set
        End Property

        ''' <summary>
        ''' This is a 100-character field. The value is rebuilt at that width, and Nothing throws.
        ''' </summary>
        Public Property sBezSystem As Text.FixedString
            Get
                Return Me.m_sBezSystem
            End Get
            Set(ByVal value As Text.FixedString)
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                ' Only m_sBezSystem.Length sets the size. A value read from sSystem and assigned
                ' here gets this field's length, not sSystem's.
                Me.m_sBezSystem = New Text.FixedString(Me.m_sBezSystem.Length, value)
            End Set
        End Property

        ''' <summary>
        ''' Rebuilt at 20 characters. Nothing throws.
        ''' </summary>
        Public Property sAnsOben As Text.FixedString
            Get
                Return Me.m_sAnsOben
            End Get
            Set(ByVal value As Text.FixedString)
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                ' A value read from sAnsUnten can be assigned here and is rebuilt as a new
                ' instance. After a set, the two properties therefore never share one FixedString
                ' object.
                Me.m_sAnsOben = New Text.FixedString(Me.m_sAnsOben.Length, value)
            End Set
        End Property

        ''' <summary>
        ''' A plain Single with no tie to sAnsOben; either can be set without the other.
        ''' </summary>
        Public Property eMassFuehrOben As Single
            Get
                Return Me.m_eMassFuehrOben
            End Get
            Set(ByVal value As Single)
                Me.m_eMassFuehrOben = value
            End Set
        End Property

        ''' <summary>
        ''' Rebuilt at 20 characters. Nothing throws.
        ''' </summary>
        Public Property sAnsUnten As Text.FixedString
            Get
                Return Me.m_sAnsUnten
            End Get
            Set(ByVal value As Text.FixedString)
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                Me.m_sAnsUnten = New Text.FixedString(Me.m_sAnsUnten.Length, value)
            End Set
        End Property

        Public Property eMassFuehrUnten As Single
            Get
                Return Me.m_eMassFuehrUnten
            End Get
            Set(ByVal value As Single)
                Me.m_eMassFuehrUnten = value
            End Set
        End Property

        ''' <summary>
        ''' No range is enforced, so any Single, including negative values and NaN, stays exactly as
        ''' set.
        ''' </summary>
        Public Property eSchnittwinkel As Single
            Get
                Return Me.m_eSchnittwinkel
            End Get
            Set(ByVal value As Single)
                Me.m_eSchnittwinkel = value
            End Set
        End Property

        ''' <summary>
        ''' Stored as any Short. Nothing checks it against sSysKasten or sKasten.
        ''' </summary>
        Public Property iKastenNr As Short
            Get
                Return Me.m_iKastenNr
            End Get
            Set(ByVal value As Short)
                Me.m_iKastenNr = value
            End Set
        End Property

        ''' <summary>
        ''' Rebuilt at 20 characters, so a 100-character value still takes only 20 in the record.
        ''' Nothing throws.
        ''' </summary>
        Public Property sSysKasten As Text.FixedString
            Get
                Return Me.m_sSysKasten
            End Get
            Set(ByVal value As Text.FixedString)
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                Me.m_sSysKasten = New Text.FixedString(Me.m_sSysKasten.Length, value)
            End Set
        End Property

        ''' <summary>
        ''' Rebuilt at 100 characters. Nothing throws.
        ''' </summary>
        Public Property sBezSysKasten As Text.FixedString
            Get
                Return Me.m_sBezSysKasten
            End Get
            Set(ByVal value As Text.FixedString)
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                Me.m_sBezSysKasten = New Text.FixedString(Me.m_sBezSysKasten.Length, value)
            End Set
        End Property

        ''' <summary>
        ''' Rebuilt at 20 characters. Nothing throws.
        ''' </summary>
        Public Property sKasten As Text.FixedString
            Get
                Return Me.m_sKasten
            End Get
            Set(ByVal value As Text.FixedString)
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                ' Assigning back the very object the getter returned still goes through the
                ' constructor. m_sKasten then refers to the newly built instance, not the one
                ' passed in.
                Me.m_sKasten = New Text.FixedString(Me.m_sKasten.Length, value)
            End Set
        End Property

        ''' <summary>
        ''' Rebuilt at 100 characters. Nothing throws.
        ''' </summary>
        Public Property sBezKasten As Text.FixedString
            Get
                Return Me.m_sBezKasten
            End Get
            Set(ByVal value As Text.FixedString)
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                Me.m_sBezKasten = New Text.FixedString(Me.m_sBezKasten.Length, value)
            End Set
        End Property

        ''' <summary>
        ''' Stored as given. No relation to eKastenHoehe, eKastenTiefe or eKastenBereichHoehe is
        ''' checked, so any combination of these four Singles is accepted.
        ''' </summary>
        Public Property eKastenLaenge As Single
            Get
                Return Me.m_eKastenLaenge
            End Get
            Set(ByVal value As Single)
                Me.m_eKastenLaenge = value
            End Set
        End Property

        Public Property eKastenBereichHoehe As Single
            Get
                Return Me.m_eKastenBereichHoehe
            End Get
            Set(ByVal value As Single)
                Me.m_eKastenBereichHoehe = value
            End Set
        End Property

        Public Property eKastenHoehe As Single
            Get
                Return Me.m_eKastenHoehe
            End Get
            Set(ByVal value As Single)
                Me.m_eKastenHoehe = value
            End Set
        End Property

        Public Property eKastenTiefe As Single
            Get
                Return Me.m_eKastenTiefe
            End Get
            Set(ByVal value As Single)
                Me.m_eKastenTiefe = value
            End Set
        End Property

        ''' <summary>
        ''' The getter returns the stored array itself, so a caller can change single elements
        ''' without passing through this setter. The setter copies element by element into that same
        ''' array and requires exactly two values. A three-element array throws
        ''' ArgumentOutOfRangeException and Nothing throws ArgumentNullException; in both cases
        ''' nothing is copied.
        ''' </summary>
        Public Property eKastenKorrLg As Single()
            Get
                Return Me.m_eKastenKorrLg
            End Get
            Set(ByVal value As Single())
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                ' The accepted count comes from the stored array, not from a constant. With a
                ' stored length of 2, value {1.5F, 2.5F} passes, while {1.5F} or an empty array
                ' throws.
                If (Not Me.m_eKastenKorrLg.Length = value.Length) Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                ' Copying value.Length elements fills the target exactly because of the check
                ' above. Afterwards the record and the caller hold separate arrays, so later
                ' writes to the caller's array do not reach the record.
                Array.Copy(value, Me.m_eKastenKorrLg, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Exactly two values are required. They are copied into the existing array, so references
        ''' handed out earlier by the getter see the new values.
        ''' </summary>
        Public Property eEinstFuehrKasten As Single()
            Get
                Return Me.m_eEinstFuehrKasten
            End Get
            Set(ByVal value As Single())
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                ' An array longer than the stored one throws instead of having its extra elements
                ' dropped. A shorter one throws instead of leaving old values in the tail.
                If (Not Me.m_eEinstFuehrKasten.Length = value.Length) Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, Me.m_eEinstFuehrKasten, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' A plain Integer. Nothing here checks what it refers to, and 0 or -1 are stored like any
        ''' other value.
        ''' </summary>
        Public Property lPtrLSPkasten As Integer
            Get
                Return Me.m_lPtrLSPkasten
            End Get
            Set(ByVal value As Integer)
                Me.m_lPtrLSPkasten = value
            End Set
        End Property

        ''' <summary>
        ''' Independent of lPtrLSPkasten; setting one never changes the other.
        ''' </summary>
        Public Property lPtrLSPnrGMK As Integer
            Get
                Return Me.m_lPtrLSPnrGMK
            End Get
            Set(ByVal value As Integer)
                Me.m_lPtrLSPnrGMK = value
            End Set
        End Property

        ''' <summary>
        ''' Stored without reference to sSysBedienung or sBedienung; the setter reads no other
        ''' field.
        ''' </summary>
        Public Property iBedienNr As Short
            Get
                Return Me.m_iBedienNr
            End Get
            Set(ByVal value As Short)
                Me.m_iBedienNr = value
            End Set
        End Property

        ''' <summary>
        ''' Rebuilt at 20 characters. Nothing throws.
        ''' </summary>
        Public Property sSysBedienung As Text.FixedString
            Get
                Return Me.m_sSysBedienung
            End Get
            Set(ByVal value As Text.FixedString)
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                ' The null check and the rebuild are the only work done, so no other field is
                ' updated when this one changes.
                Me.m_sSysBedienung = New Text.FixedString(Me.m_sSysBedienung.Length, value)
            End Set
        End Property

        ''' <summary>
        ''' Rebuilt at 100 characters. Nothing throws.
        ''' </summary>
        Public Property sBezSysBedienung As Text.FixedString
            Get
                Return Me.m_sBezSysBedienung
            End Get
            Set(ByVal value As Text.FixedString)
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                Me.m_sBezSysBedienung = New Text.FixedString(Me.m_sBezSysBedienung.Length, value)
            End Set
        End Property

        ''' <summary>
        ''' Rebuilt at 20 characters. Nothing throws.
        ''' </summary>
        Public Property sBedienung As Text.FixedString
            Get
                Return Me.m_sBedienung
            End Get
            Set(ByVal value As Text.FixedString)
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                Me.m_sBedienung = New Text.FixedString(Me.m_sBedienung.Length, value)
            End Set
        End Property

        ''' <summary>
        ''' Rebuilt at 100 characters. Nothing throws.
        ''' </summary>
        Public Property sBezBedienung As Text.FixedString
            Get
                Return Me.m_sBezBedienung
            End Get
            Set(ByVal value As Text.FixedString)
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                Me.m_sBezBedienung = New Text.FixedString(Me.m_sBezBedienung.Length, value)
            End Set
        End Property

        ''' <summary>
        ''' Held as a Char, while iBedienSeiteJF further down is a Short. They are separate fields,
        ''' and neither setter writes the other.
        ''' </summary>
        Public Property sBedienSeite As Char
            Get
                Return Me.m_sBedienSeite
            End Get
            Set(ByVal value As Char)
                Me.m_sBedienSeite = value
            End Set
        End Property

        ''' <summary>
        ''' A single value, kept apart from the two-element eGurthoehe array; setting one leaves the
        ''' other unchanged.
        ''' </summary>
        Public Property eBedienGurthoehe As Single
            Get
                Return Me.m_eBedienGurthoehe
            End Get
            Set(ByVal value As Single)
                Me.m_eBedienGurthoehe = value
            End Set
        End Property

        ''' <summary>
        ''' Separate from iAnzBereich above and stored with no range check.
        ''' </summary>
        Public Property iBereich As Short
            Get
                Return Me.m_iBereich
            End Get
            Set(ByVal value As Short)
                Me.m_iBereich = value
            End Set
        End Property

        ''' <summary>
        ''' Rebuilt at 20 characters. Nothing throws.
        ''' </summary>
        Public Property sSysPanzer As Text.FixedString
            Get
                Return Me.m_sSysPanzer
            End Get
            Set(ByVal value As Text.FixedString)
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                Me.m_sSysPanzer = New Text.FixedString(Me.m_sSysPanzer.Length, value)
            End Set
        End Property

        ''' <summary>
        ''' Rebuilt at 100 characters. Nothing throws.
        ''' </summary>
        Public Property sBezSysPanzer As Text.FixedString
            Get
                Return Me.m_sBezSysPanzer
            End Get
            Set(ByVal value As Text.FixedString)
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                Me.m_sBezSysPanzer = New Text.FixedString(Me.m_sBezSysPanzer.Length, value)
            End Set
        End Property

        ''' <summary>
        ''' Rebuilt at 20 characters. Nothing throws.
        ''' </summary>
        Public Property sPanzer As Text.FixedString
            Get
                Return Me.m_sPanzer
            End Get
            Set(ByVal value As Text.FixedString)
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                Me.m_sPanzer = New Text.FixedString(Me.m_sPanzer.Length, value)
            End Set
        End Property

        ''' <summary>
        ''' Rebuilt at 100 characters. Nothing throws.
        ''' </summary>
        Public Property sBezPanzer As Text.FixedString
            Get
                Return Me.m_sBezPanzer
            End Get
            Set(ByVal value As Text.FixedString)
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                Me.m_sBezPanzer = New Text.FixedString(Me.m_sBezPanzer.Length, value)
            End Set
        End Property

        ''' <summary>
        ''' A single Integer kept apart from the two-element lPtrLSP array below; neither setter
        ''' touches the other.
        ''' </summary>
        Public Property lPtrLSPpanzer As Integer
            Get
                Return Me.m_lPtrLSPpanzer
            End Get
            Set(ByVal value As Integer)
                Me.m_lPtrLSPpanzer = value
            End Set
        End Property

        ''' <summary>
        ''' Two Integers exactly, copied into the stored array. The getter exposes that same array,
        ''' so element writes through it change the record directly.
        ''' </summary>
        Public Property lPtrLSP As Integer()
            Get
                Return Me.m_lPtrLSP
            End Get
            Set(ByVal value As Integer())
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                ' Nothing is tested first, so value.Length is never read from a null reference
                ' here.
                If (Not Me.m_lPtrLSP.Length = value.Length) Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                ' These are Integer values, so Array.Copy stores the numbers themselves. The
                ' caller can reuse or clear its array after the set without affecting the record.
                Array.Copy(value, Me.m_lPtrLSP, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Two Integers exactly. Any other count throws ArgumentOutOfRangeException and leaves the
        ''' stored values as they were.
        ''' </summary>
        Public Property lPtrFuehrLSP As Integer()
            Get
                Return Me.m_lPtrFuehrLSP
            End Get
            Set(ByVal value As Integer())
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                If (Not Me.m_lPtrFuehrLSP.Length = value.Length) Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, Me.m_lPtrFuehrLSP, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' A single Integer, unlike lPtrLSP and lPtrFuehrLSP, which each hold an array. Its value
        ''' is not checked.
        ''' </summary>
        Public Property lPtrAbrollLSP As Integer
            Get
                Return Me.m_lPtrAbrollLSP
            End Get
            Set(ByVal value As Integer)
                Me.m_lPtrAbrollLSP = value
            End Set
        End Property

        Public Property lPtrLSS As Integer
            Get
                Return Me.m_lPtrLSS
            End Get
            Set(ByVal value As Integer)
                Me.m_lPtrLSS = value
            End Set
        End Property

        ''' <summary>
        ''' Three values are required because the field is declared with upper bound 2. A
        ''' two-element array throws here even though most array fields take two.
        ''' </summary>
        Public Property eOben As Single()
            Get
                Return Me.m_eOben
            End Get
            Set(ByVal value As Single())
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                If (Not Me.m_eOben.Length = value.Length) Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                ' With a three-element stored array, value {0F, 1F, 2F} is copied index for index:
                ' m_eOben(0) becomes 0, m_eOben(1) becomes 1 and m_eOben(2) becomes 2.
                Array.Copy(value, Me.m_eOben, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Three values are required, as for eOben. Any other count throws and nothing is copied.
        ''' </summary>
        Public Property eUnten As Single()
            Get
                Return Me.m_eUnten
            End Get
            Set(ByVal value As Single())
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                If (Not Me.m_eUnten.Length = value.Length) Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, Me.m_eUnten, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Two values exactly. They are copied into the stored array, not assigned by reference.
        ''' </summary>
        Public Property eLinks As Single()
            Get
                Return Me.m_eLinks
            End Get
            Set(ByVal value As Single())
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                If (Not Me.m_eLinks.Length = value.Length) Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, Me.m_eLinks, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Two values exactly. They are copied into the stored array, not assigned by reference.
        ''' </summary>
        Public Property eRechts As Single()
            Get
                Return Me.m_eRechts
            End Get
            Set(ByVal value As Single())
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                If (Not Me.m_eRechts.Length = value.Length) Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, Me.m_eRechts, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Stored without any check against eLinks or eRechts, so any Single is accepted.
        ''' </summary>
        Public Property ePanzerBreite As Single
            Get
                Return Me.m_ePanzerBreite
            End Get
            Set(ByVal value As Single)
                Me.m_ePanzerBreite = value
            End Set
        End Property

        Public Property ePanzerHoehe As Single
            Get
                Return Me.m_ePanzerHoehe
            End Get
            Set(ByVal value As Single)
                Me.m_ePanzerHoehe = value
            End Set
        End Property

        Public Property eNutmass As Single
            Get
                Return Me.m_eNutmass
            End Get
            Set(ByVal value As Single)
                Me.m_eNutmass = value
            End Set
        End Property

        Public Property eNippelAufMass As Single
            Get
                Return Me.m_eNippelAufMass
            End Get
            Set(ByVal value As Single)
                Me.m_eNippelAufMass = value
            End Set
        End Property

        ''' <summary>
        ''' eMauerlicht and eFuehrlicht are independent Singles, and neither setter derives one from
        ''' the other.
        ''' </summary>
        Public Property eMauerlicht As Single
            Get
                Return Me.m_eMauerlicht
            End Get
            Set(ByVal value As Single)
                Me.m_eMauerlicht = value
            End Set
        End Property

        Public Property eFuehrlicht As Single
            Get
                Return Me.m_eFuehrlicht
            End Get
            Set(ByVal value As Single)
                Me.m_eFuehrlicht = value
            End Set
        End Property

        ''' <summary>
        ''' Two values exactly. A mismatched count or Nothing throws before any element changes.
        ''' </summary>
        Public Property eMontage As Single()
            Get
                Return Me.m_eMontage
            End Get
            Set(ByVal value As Single())
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                ' An empty array fails this comparison whenever the stored array has elements. It
                ' throws ArgumentOutOfRangeException instead of leaving the old values untouched
                ' without notice.
                If (Not Me.m_eMontage.Length = value.Length) Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, Me.m_eMontage, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Two values exactly. A mismatched count or Nothing throws before any element changes.
        ''' </summary>
        Public Property eGurthoehe As Single()
            Get
                Return Me.m_eGurthoehe
            End Get
            Set(ByVal value As Single())
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                If (Not Me.m_eGurthoehe.Length = value.Length) Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, Me.m_eGurthoehe, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Two values exactly. A mismatched count or Nothing throws before any element changes.
        ''' </summary>
        Public Property eNippelRahmen As Single()
            Get
                Return Me.m_eNippelRahmen
            End Get
            Set(ByVal value As Single())
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                If (Not Me.m_eNippelRahmen.Length = value.Length) Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, Me.m_eNippelRahmen, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Two values exactly. A mismatched count or Nothing throws before any element changes.
        ''' </summary>
        Public Property eLichteRahmen As Single()
            Get
                Return Me.m_eLichteRahmen
            End Get
            Set(ByVal value As Single())
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                If (Not Me.m_eLichteRahmen.Length = value.Length) Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, Me.m_eLichteRahmen, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Two values exactly. A mismatched count or Nothing throws before any element changes.
        ''' </summary>
        Public Property eNuttiefe As Single()
            Get
                Return Me.m_eNuttiefe
            End Get
            Set(ByVal value As Single())
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                If (Not Me.m_eNuttiefe.Length = value.Length) Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, Me.m_eNuttiefe, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Two values exactly. A mismatched count or Nothing throws before any element changes.
        ''' </summary>
        Public Property eSichtfuehr As Single()
            Get
                Return Me.m_eSichtfuehr
            End Get
            Set(ByVal value As Single())
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                If (Not Me.m_eSichtfuehr.Length = value.Length) Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                ' As in the other fixed-count arrays, the copy writes over the elements in place.
                ' The array object the getter returns is the same before and after any number of
                ' sets.
                Array.Copy(value, Me.m_eSichtfuehr, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' This is held as a Short, not a Boolean, so it occupies an Int16 in the record and
        ''' accepts any Short value.
        ''' </summary>
        Public Property bMassketteAusgeben As Short
            Get
                Return Me.m_bMassketteAusgeben
            End Get
            Set(ByVal value As Short)
                ' Non-zero values are not reduced to one value, so the Short read back is exactly
                ' what was written: 2 stays 2 and does not become 1 or -1.
                Me.m_bMassketteAusgeben = value
            End Set
        End Property

        ''' <summary>
        ''' iFeldNr and iGlasNr are stored independently, each taking the full Short range with no
        ''' check.
        ''' </summary>
        Public Property iFeldNr As Short
            Get
                Return Me.m_iFeldNr
            End Get
            Set(ByVal value As Short)
                Me.m_iFeldNr = value
            End Set
        End Property

        Public Property iGlasNr As Short
            Get
                Return Me.m_iGlasNr
            End Get
            Set(ByVal value As Short)
                Me.m_iGlasNr = value
            End Set
        End Property

        ''' <summary>
        ''' Rebuilt at 50 characters. Nothing throws.
        ''' </summary>
        Public Property sSystemJF As Text.FixedString
            Get
                Return Me.m_sSystemJF
            End Get
            Set(ByVal value As Text.FixedString)
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                ' The width comes from the stored instance's Length, so text taken from a wider
                ' field such as sSystemBezJF is fitted to this field's length, not its own.
                Me.m_sSystemJF = New Text.FixedString(Me.m_sSystemJF.Length, value)
            End Set
        End Property

        ''' <summary>
        ''' Rebuilt at 80 characters. Nothing throws.
        ''' </summary>
        Public Property sSystemBezJF As Text.FixedString
            Get
                Return Me.m_sSystemBezJF
            End Get
            Set(ByVal value As Text.FixedString)
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                Me.m_sSystemBezJF = New Text.FixedString(Me.m_sSystemBezJF.Length, value)
            End Set
        End Property

        ''' <summary>
        ''' Rebuilt at 50 characters. Nothing throws.
        ''' </summary>
        Public Property sSystemAusfJF As Text.FixedString
            Get
                Return Me.m_sSystemAusfJF
            End Get
            Set(ByVal value As Text.FixedString)
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                Me.m_sSystemAusfJF = New Text.FixedString(Me.m_sSystemAusfJF.Length, value)
            End Set
        End Property

        ''' <summary>
        ''' Rebuilt at 80 characters. Nothing throws.
        ''' </summary>
        Public Property sSystemAusfBezJF As Text.FixedString
            Get
                Return Me.m_sSystemAusfBezJF
            End Get
            Set(ByVal value As Text.FixedString)
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                Me.m_sSystemAusfBezJF = New Text.FixedString(Me.m_sSystemAusfBezJF.Length, value)
            End Set
        End Property

        ''' <summary>
        ''' Rebuilt at 50 characters. Nothing throws.
        ''' </summary>
        Public Property sBedienArtJF As Text.FixedString
            Get
                Return Me.m_sBedienArtJF
            End Get
            Set(ByVal value As Text.FixedString)
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                Me.m_sBedienArtJF = New Text.FixedString(Me.m_sBedienArtJF.Length, value)
            End Set
        End Property

        ''' <summary>
        ''' Rebuilt at 80 characters. Nothing throws.
        ''' </summary>
        Public Property sBedienArtBezJF As Text.FixedString
            Get
                Return Me.m_sBedienArtBezJF
            End Get
            Set(ByVal value As Text.FixedString)
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                Me.m_sBedienArtBezJF = New Text.FixedString(Me.m_sBedienArtBezJF.Length, value)
            End Set
        End Property

        ''' <summary>
        ''' A Short, whereas sBedienSeite above is a Char. Callers moving a value between them must
        ''' convert it themselves, because neither setter does.
        ''' </summary>
        Public Property iBedienSeiteJF As Short
            Get
                Return Me.m_iBedienSeiteJF
            End Get
            Set(ByVal value As Short)
                Me.m_iBedienSeiteJF = value
            End Set
        End Property

        ''' <summary>
        ''' Rebuilt at 50 characters. Nothing throws.
        ''' </summary>
        Public Property sLamGewFarbeJF As Text.FixedString
            Get
                Return Me.m_sLamGewFarbeJF
            End Get
            Set(ByVal value As Text.FixedString)
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                Me.m_sLamGewFarbeJF = New Text.FixedString(Me.m_sLamGewFarbeJF.Length, value)
            End Set
        End Property

        ''' <summary>
        ''' Rebuilt at 80 characters. Nothing throws.
        ''' </summary>
        Public Property sLamGewFarbeBezJF As Text.FixedString
            Get
                Return Me.m_sLamGewFarbeBezJF
            End Get
            Set(ByVal value As Text.FixedString)
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                Me.m_sLamGewFarbeBezJF = New Text.FixedString(Me.m_sLamGewFarbeBezJF.Length, value)
            End Set
        End Property

        ''' <summary>
        ''' Rebuilt at 50 characters. Nothing throws.
        ''' </summary>
        Public Property sSchienenFarbeJF As Text.FixedString
            Get
                Return Me.m_sSchienenFarbeJF
            End Get
            Set(ByVal value As Text.FixedString)
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                Me.m_sSchienenFarbeJF = New Text.FixedString(Me.m_sSchienenFarbeJF.Length, value)
            End Set
        End Property

        ''' <summary>
        ''' Rebuilt at 80 characters. Nothing throws.
        ''' </summary>
        Public Property sSchienenFarbeBezJF As Text.FixedString
            Get
                Return Me.m_sSchienenFarbeBezJF
            End Get
            Set(ByVal value As Text.FixedString)
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                Me.m_sSchienenFarbeBezJF = New Text.FixedString(Me.m_sSchienenFarbeBezJF.Length, value)
            End Set
        End Property

        ''' <summary>
        ''' The three iLieferArt fields are separate Shorts. Setting iLieferArtKasten leaves
        ''' iLieferArtPanzer and iLieferArtJF unchanged.
        ''' </summary>
        Public Property iLieferArtKasten As Short
            Get
                Return Me.m_iLieferArtKasten
            End Get
            Set(ByVal value As Short)
                Me.m_iLieferArtKasten = value
            End Set
        End Property

        Public Property iLieferArtPanzer As Short
            Get
                Return Me.m_iLieferArtPanzer
            End Get
            Set(ByVal value As Short)
                Me.m_iLieferArtPanzer = value
            End Set
        End Property

        Public Property iLieferArtJF As Short
            Get
                Return Me.m_iLieferArtJF
            End Get
            Set(ByVal value As Short)
                Me.m_iLieferArtJF = value
            End Set
        End Property

        ''' <summary>
        ''' Any Short is accepted. The setter does not react to the value, so setting it changes no
        ''' other field.
        ''' </summary>
        Public Property iPrfAendModus As Short
            Get
                Return Me.m_iPrfAendModus
            End Get
            Set(ByVal value As Short)
                Me.m_iPrfAendModus = value
            End Set
        End Property

        ''' <summary>
        ''' Two values exactly, copied into the stored array. Any other count throws
        ''' ArgumentOutOfRangeException.
        ''' </summary>
        Public Property eEinstandFremd As Single()
            Get
                Return Me.m_eEinstandFremd
            End Get
            Set(ByVal value As Single())
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                ' The element count is checked before copying, so a rejected array leaves every
                ' stored value of m_eEinstandFremd as it was.
                If (Not Me.m_eEinstandFremd.Length = value.Length) Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, Me.m_eEinstandFremd, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Two values exactly, copied into the stored array. Any other count throws
        ''' ArgumentOutOfRangeException.
        ''' </summary>
        Public Property eAbzugFremd As Single()
            Get
                Return Me.m_eAbzugFremd
            End Get
            Set(ByVal value As Single())
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                If (Not Me.m_eAbzugFremd.Length = value.Length) Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, Me.m_eAbzugFremd, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' A single Single, separate from the two-element eEinstandFremd array; setting one does
        ''' not touch the other.
        ''' </summary>
        Public Property eEinstandKasten As Single
            Get
                Return Me.m_eEinstandKasten
            End Get
            Set(ByVal value As Single)
                Me.m_eEinstandKasten = value
            End Set
        End Property

        ''' <summary>
        ''' Rebuilt at 90 characters, the width of the last field in the record. Nothing throws.
        ''' </summary>
        Public Property frei As Text.FixedString
            Get
                Return Me.m_frei
            End Get
            Set(ByVal value As Text.FixedString)
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                ' As in every FixedString setter in this class, the stored instance's Length sets
                ' the width, so assigning a shorter text does not shrink the space this field
                ' takes.
                Me.m_frei = New Text.FixedString(Me.m_frei.Length, value)
            End Set
        End Property
    End Class
End Namespace
