Option Explicit On
Option Infer Off
Option Strict On

Imports Telbetra.Construction.Text
Imports Telbetra.Framework

Namespace Types

    Partial Public NotInheritable Class lsprecord
        Implements ISimpleCloneable(Of lsprecord)
        Implements ITransformable


#Region "Construction"

        ''' <summary>
        ''' This is the only constructor in this block. It runs after every field initializer in the
        ''' class, so each FixedString, FixedStringCollection and fixed-size array already has its
        ''' size when Deserialize fills it from the byte data. Whatever Deserialize does with a
        ''' short, empty or Nothing array is also what this constructor does.
        ''' </summary>
        Public Sub New(transformation as Byte())
            ' The constructor hands the caller's array straight to Deserialize and checks nothing
            ' itself, so any exception Deserialize raises means no record is created.
            Deserialize(transformation)
        End Sub

#End Region


#Region "Properties"

        ''' <summary>
        ''' This setter, like every scalar setter in this record, stores any value of its type
        ''' without a check. Zero and negative values are kept as given.
        ''' </summary>
        Public Property satzken as short 
            Get
                ' The stored Short comes back exactly as it was last set or deserialized. Zero is
                ' returned as zero, with no default put in its place.
                return m_satzken
            End Get
            Set(ByVal value As short)
                ' Under Option Strict On a caller with an Integer must convert it first.
                ' CShort(40000) throws an OverflowException before this setter runs, because Short
                ' ends at 32767.
                m_satzken = value
            End Set
        End Property

        ''' <summary>
        ''' The getter hands out the stored FixedString and the setter replaces it, so the text can
        ''' change while the field's length stays fixed.
        ''' </summary>
        Public Property atnr As FixedString
            Get
                ' This returns the field's own instance. The caller and the record share that
                ' object until the next set puts a new one in the field.
                Return m_atnr
            End Get
            Set(ByVal value As FixedString)
                ' The Nothing check runs before the field is replaced, so a rejected call keeps
                ' the old text and length.
                If value Is Nothing Then
                    ' The name given is "value", the setter's parameter, so the exception names
                    ' that argument and not the property.
                    Throw New ArgumentNullException("value")
                End If
                ' The replacement is built with the current field's length, so atnr stays at
                ' length 8 whatever length the passed value has. How longer or shorter text is
                ' fitted is decided by FixedString. The field then holds a new instance, so a
                ' FixedString taken earlier from the getter is no longer the stored one.
                m_atnr = New FixedString(m_atnr.Length, value)
            End Set
        End Property
        ''' <summary>
        ''' This field must keep its initializer. The setter reads m_atnr.Length to size the
        ''' replacement, so without New here the setter would fail with a NullReferenceException
        ''' before any value is set. The same holds for every FixedString field that has a property.
        ''' </summary>

        Public Property atnrind as short 
            Get
                ' Like satzken, the stored Short is returned with no conversion.
                return m_atnrind
            End Get
            Set(ByVal value As short)
                ' Any Short is accepted, -1 included. Nothing in this block ties this value to
                ' atnr or checks one against the other.
                m_atnrind = value
            End Set
        End Property

        ''' <summary>
        ''' The field is Chr(0) until it is set or deserialized. No check limits which character can
        ''' be stored here or in the other Char properties.
        ''' </summary>
        Public Property posken as char 
            Get
                return m_posken
            End Get
            Set(ByVal value As char)
                ' Under Option Strict On a String cannot be passed directly. CChar("AB") yields
                ' "A"c and drops the rest, so longer text is cut before it reaches this setter.
                m_posken = value
            End Set
        End Property

        ''' <summary>
        ''' pos follows the atnr pattern: Nothing is rejected, and any other value goes into a new
        ''' FixedString built with the field's current length.
        ''' </summary>
        Public Property pos As FixedString
            Get
                Return m_pos
            End Get
            Set(ByVal value As FixedString)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                ' The new instance takes m_pos.Length, so the length set by the field's
                ' initializer holds through every assignment made with this property.
                m_pos = New FixedString(m_pos.Length, value)
            End Set
        End Property

        Public Property posind as short 
            Get
                return m_posind
            End Get
            Set(ByVal value As short)
                ' The value is stored with no range check. A 0 is kept as 0 and is not treated as
                ' unset.
                m_posind = value
            End Set
        End Property

        Public Property lfnr as int32 
            Get
                return m_lfnr
            End Get
            Set(ByVal value As int32)
                ' Int32 reaches 2147483647. The full range is accepted here, negative numbers
                ' included.
                m_lfnr = value
            End Set
        End Property

        Public Property lauf as short 
            Get
                return m_lauf
            End Get
            Set(ByVal value As short)
                ' Any Short is stored. No other counter in this block, lfnr among them, changes
                ' when lauf does.
                m_lauf = value
            End Set
        End Property

        Public Property profilgr As FixedString
            Get
                Return m_profilgr
            End Get
            Set(ByVal value As FixedString)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                ' The field now points to a new instance, not to the caller's object. The
                ' collection setters such as sAusfTextIA work differently and store the caller's
                ' object itself.
                m_profilgr = New FixedString(m_profilgr.Length, value)
            End Set
        End Property

        Public Property ausf As FixedString
            Get
                Return m_ausf
            End Get
            Set(ByVal value As FixedString)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                ' Same pattern as profilgr: a Nothing value throws, and any other value is fitted
                ' to the stored length in a new instance.
                m_ausf = New FixedString(m_ausf.Length, value)
            End Set
        End Property

        Public Property sAusfTextIA As FixedStringCollection
            Get
                ' The getter returns the very collection the setter stored. Entries changed
                ' through the returned reference are changed in the collection the record holds.
                Return m_sAusfTextIA
            End Get
            Set(ByVal value As FixedStringCollection)
                ' A rejected Nothing leaves the previous collection in place. An empty collection
                ' is not Nothing and is accepted.
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                ' The caller's collection is stored as given. No size check is made, so it
                ' replaces the 1, 25 dimensions set below, and the record and the caller share one
                ' instance afterwards. The same holds for verb, verbart, verbform,
                ' sBestellkodeBeschichter, sAusfAnstrGrdIA and sRaltonIA.
                m_sAusfTextIA = value
            End Set
        End Property
        ''' <summary>
        ''' These are the dimensions the record starts with. They stay in place only until the
        ''' setter is given another collection.
        ''' </summary>

        Public Property sTrennKz As FixedString
            Get
                ' Like the other FixedString getters, this returns the live instance, not a copy.
                Return m_sTrennKz
            End Get
            Set(ByVal value As FixedString)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                ' The length check is FixedString's job. The setter only makes sure the
                ' replacement has the length m_sTrennKz already has.
                m_sTrennKz = New FixedString(m_sTrennKz.Length, value)
            End Set
        End Property

        Public Property iRGBinnen as Int16() 
            Get
                Return m_iRGBinnen
            End Get
            Set(ByVal value As Int16())
                ' An empty Int16 array is not Nothing. It passes this check and is then stopped by
                ' the length test, because its length of 0 differs from the field's.
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                ' The size is fixed by the declaration below: upper bound 2 means exactly 3
                ' values. The check runs before the copy, so an array of the wrong size throws and
                ' leaves the old values untouched.
                If Not (m_iRGBinnen.Length = value.Length) Then Throw New ArgumentOutOfRangeException("value")
                ' The values are copied into the existing array and the caller's array is not
                ' kept. The field keeps its size, and later writes to the caller's array do not
                ' reach the record. The getter still returns the field array itself, so writing to
                ' its elements changes the record directly, with no size check involved.
                Array.Copy(value, m_iRGBinnen, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' iRGBaussen works like iRGBinnen. Values are copied into the existing field array and the
        ''' caller's array is never stored.
        ''' </summary>
        Public Property iRGBaussen as Int16() 
            Get
                Return m_iRGBaussen
            End Get
            Set(ByVal value As Int16())
                ' For example, New Int16() {10, 20, 30} passes both checks and its three values
                ' replace the old ones. New Int16() {10, 20} fails the length test and nothing
                ' changes.
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                ' The caller must pass exactly 3 values (upper bound 2), the same as iRGBinnen.
                If Not (m_iRGBaussen.Length = value.Length) Then Throw New ArgumentOutOfRangeException("value")
                ' By this point value.Length equals the field's length, so every element is
                ' overwritten and no earlier value stays behind.
                Array.Copy(value, m_iRGBaussen, value.Length)
            End Set
        End Property

        Public Property stck as single 
            Get
                return m_stck
            End Get
            Set(ByVal value As single)
                ' Single has a 24-bit significand, so 16777217 is stored as 16777216. NaN and
                ' infinities are stored as given.
                m_stck = value
            End Set
        End Property

        Public Property feld as short 
            Get
                return m_feld
            End Get
            Set(ByVal value As short)
                ' This writes m_feld only. The separate feldneu field is left unchanged.
                m_feld = value
            End Set
        End Property

        Public Property bogennr as short 
            Get
                return m_bogennr
            End Get
            Set(ByVal value As short)
                ' The value is kept as given. No link to the bogenlaenge array is maintained, so
                ' changing one leaves the other as it was.
                m_bogennr = value
            End Set
        End Property

        Public Property hauptident as short 
            Get
                return m_hauptident
            End Get
            Set(ByVal value As short)
                ' Any Short is stored. Nothing here compares it with teilident.
                m_hauptident = value
            End Set
        End Property

        ''' <summary>
        ''' This setter has no Nothing check, unlike the FixedString and array properties, and it
        ''' stores the value as passed.
        ''' </summary>
        Public Property teilident as Byte2S
            Get
                ' The field is returned as stored, with no conversion or check.
                return m_teilident
            End Get
            Set(ByVal value As Byte2S)
                m_teilident = value
            End Set
        End Property

        Public Property prnr As FixedString
            Get
                Return m_prnr
            End Get
            Set(ByVal value As FixedString)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                ' Same pattern as atnr. A failed Nothing check leaves the previous prnr in place.
                m_prnr = New FixedString(m_prnr.Length, value)
            End Set
        End Property

        Public Property sProfilNr As FixedString
            Get
                Return m_sProfilNr
            End Get
            Set(ByVal value As FixedString)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                ' The replacement keeps m_sProfilNr.Length, so prnr and sProfilNr each keep their
                ' own fixed length, whichever value is passed to either.
                m_sProfilNr = New FixedString(m_sProfilNr.Length, value)
            End Set
        End Property

        Public Property iVariantenNr as int32 
            Get
                return m_iVariantenNr
            End Get
            Set(ByVal value As int32)
                ' Stored without a check. A variant number of 0 or below is kept as given.
                m_iVariantenNr = value
            End Set
        End Property

        Public Property bez As FixedString
            Get
                Return m_bez
            End Get
            Set(ByVal value As FixedString)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                ' The stored length of m_bez decides how the passed text is fitted. A longer value
                ' passed in does not grow the field.
                m_bez = New FixedString(m_bez.Length, value)
            End Set
        End Property
        ''' <summary>
        ''' This is the longest FixedString with a property apart from the two 100-character and
        ''' 65-character fields. Text is held at 60 characters whatever the setter is given.
        ''' </summary>

        Public Property quernr As FixedString
            Get
                Return m_quernr
            End Get
            Set(ByVal value As FixedString)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                ' quernr uses the same replace-with-fixed-length step. The quernr instance a
                ' caller read earlier is no longer the stored one after this runs.
                m_quernr = New FixedString(m_quernr.Length, value)
            End Set
        End Property

        Public Property typ as short 
            Get
                return m_typ
            End Get
            Set(ByVal value As short)
                ' Any Short is accepted. No list of allowed type codes is checked here.
                m_typ = value
            End Set
        End Property

        Public Property sprtyp as char 
            Get
                return m_sprtyp
            End Get
            Set(ByVal value As char)
                ' Any Char is stored, Chr(0) included. Under Option Strict On a caller passes a
                ' Char literal such as "A"c.
                m_sprtyp = value
            End Set
        End Property

        Public Property sprvar as short 
            Get
                return m_sprvar
            End Get
            Set(ByVal value As short)
                ' Stored as given, with no link to sprtyp.
                m_sprvar = value
            End Set
        End Property

        Public Property posart as short 
            Get
                return m_posart
            End Get
            Set(ByVal value As short)
                ' posart, elementart, feldart and stckart are each stored on their own. Setting
                ' one leaves the others unchanged.
                m_posart = value
            End Set
        End Property

        Public Property elementart as short 
            Get
                return m_elementart
            End Get
            Set(ByVal value As short)
                ' Any Short, negative ones included, is stored unchanged.
                m_elementart = value
            End Set
        End Property

        Public Property feldart as short 
            Get
                return m_feldart
            End Get
            Set(ByVal value As short)
                ' Nothing here checks that feldart agrees with feld or feldneu.
                m_feldart = value
            End Set
        End Property

        Public Property stckart as short 
            Get
                return m_stckart
            End Get
            Set(ByVal value As short)
                ' Stored without a check, like the other kind fields above.
                m_stckart = value
            End Set
        End Property

        Public Property stcklage as char 
            Get
                return m_stcklage
            End Get
            Set(ByVal value As char)
                ' A single Char is kept. There is no check against a set of allowed positions.
                m_stcklage = value
            End Set
        End Property

        Public Property verb As FixedStringCollection
            Get
                ' The caller gets the shared collection instance, so changes to its entries show
                ' up in the record.
                Return m_verb
            End Get
            Set(ByVal value As FixedStringCollection)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                ' The record now shares the caller's collection. Later changes the caller makes to
                ' it are visible through verb.
                m_verb = value
            End Set
        End Property

        Public Property verbart As FixedStringCollection
            Get
                Return m_verbart
            End Get
            Set(ByVal value As FixedStringCollection)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                ' Same as verb: only Nothing is rejected, and the caller's object becomes the
                ' stored one.
                m_verbart = value
            End Set
        End Property

        Public Property verbform As FixedStringCollection
            Get
                Return m_verbform
            End Get
            Set(ByVal value As FixedStringCollection)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                ' An empty or differently sized collection is accepted, because only Nothing is
                ' checked.
                m_verbform = value
            End Set
        End Property

        Public Property laenge as Single() 
            Get
                Return m_laenge
            End Get
            Set(ByVal value As Single())
                ' An array that is Nothing throws at once. An empty Single array gets past this
                ' check and then fails the length test.
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                ' The caller must pass exactly 4 values, because the declaration below has upper
                ' bound 3.
                If Not (m_laenge.Length = value.Length) Then Throw New ArgumentOutOfRangeException("value")
                ' New Single(3) {} has upper bound 3 and so 4 elements, which passes the test
                ' above. New Single(4) {} has 5 elements and throws before this copy.
                Array.Copy(value, m_laenge, value.Length)
            End Set
        End Property

        Public Property bogenlaenge as Single() 
            Get
                Return m_bogenlaenge
            End Get
            Set(ByVal value As Single())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                ' The caller must pass exactly 3 values (upper bound 2).
                If Not (m_bogenlaenge.Length = value.Length) Then Throw New ArgumentOutOfRangeException("value")
                ' The copy overwrites all three elements in place, so the field array keeps its
                ' identity for anyone who read it earlier through the getter.
                Array.Copy(value, m_bogenlaenge, value.Length)
            End Set
        End Property

        Public Property eLichtbogenlaenge as Single() 
            Get
                Return m_eLichtbogenlaenge
            End Get
            Set(ByVal value As Single())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                ' The caller must pass exactly 3 values (upper bound 2).
                If Not (m_eLichtbogenlaenge.Length = value.Length) Then Throw New ArgumentOutOfRangeException("value")
                ' Same copy-in-place rule as bogenlaenge. The caller's array can be reused
                ' afterwards without touching the record.
                Array.Copy(value, m_eLichtbogenlaenge, value.Length)
            End Set
        End Property

        Public Property sekwink as Single() 
            Get
                Return m_sekwink
            End Get
            Set(ByVal value As Single())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                ' The caller must pass exactly 2 values (upper bound 1).
                If Not (m_sekwink.Length = value.Length) Then Throw New ArgumentOutOfRangeException("value")
                ' Both elements are overwritten. A one-element array never gets here because of
                ' the length test.
                Array.Copy(value, m_sekwink, value.Length)
            End Set
        End Property

        Public Property eLichtsekwink as Single() 
            Get
                Return m_eLichtsekwink
            End Get
            Set(ByVal value As Single())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                ' The caller must pass exactly 2 values (upper bound 1).
                If Not (m_eLichtsekwink.Length = value.Length) Then Throw New ArgumentOutOfRangeException("value")
                ' The same size rule as sekwink, applied to a separate field. Setting one of the
                ' two leaves the other unchanged.
                Array.Copy(value, m_eLichtsekwink, value.Length)
            End Set
        End Property

        Public Property breite as Single() 
            Get
                Return m_breite
            End Get
            Set(ByVal value As Single())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                ' The caller must pass exactly 3 values (upper bound 2).
                If Not (m_breite.Length = value.Length) Then Throw New ArgumentOutOfRangeException("value")
                ' The copy runs only after both checks pass, so a failed call leaves all three old
                ' values in place.
                Array.Copy(value, m_breite, value.Length)
            End Set
        End Property

        Public Property staerke as Single() 
            Get
                Return m_staerke
            End Get
            Set(ByVal value As Single())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                ' The caller must pass exactly 3 values (upper bound 2).
                If Not (m_staerke.Length = value.Length) Then Throw New ArgumentOutOfRangeException("value")
                ' Values are copied one by one. NaN or negative thicknesses are kept as given.
                Array.Copy(value, m_staerke, value.Length)
            End Set
        End Property

        Public Property lima as Single() 
            Get
                Return m_lima
            End Get
            Set(ByVal value As Single())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                ' The caller must pass exactly 2 values (upper bound 1).
                If Not (m_lima.Length = value.Length) Then Throw New ArgumentOutOfRangeException("value")
                ' Exactly two values are copied into the existing array.
                Array.Copy(value, m_lima, value.Length)
            End Set
        End Property

        Public Property falzlima as Single() 
            Get
                Return m_falzlima
            End Get
            Set(ByVal value As Single())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                ' The caller must pass exactly 2 values (upper bound 1).
                If Not (m_falzlima.Length = value.Length) Then Throw New ArgumentOutOfRangeException("value")
                ' The same two-value copy as lima, into its own field.
                Array.Copy(value, m_falzlima, value.Length)
            End Set
        End Property

        Public Property wink as Single() 
            Get
                Return m_wink
            End Get
            Set(ByVal value As Single())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                ' The caller must pass exactly 4 values (upper bound 3).
                If Not (m_wink.Length = value.Length) Then Throw New ArgumentOutOfRangeException("value")
                ' All four values are replaced together. A partial update needs the getter's array
                ' and a write to one element.
                Array.Copy(value, m_wink, value.Length)
            End Set
        End Property

        Public Property gwink as Single() 
            Get
                Return m_gwink
            End Get
            Set(ByVal value As Single())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                ' The caller must pass exactly 4 values (upper bound 3).
                If Not (m_gwink.Length = value.Length) Then Throw New ArgumentOutOfRangeException("value")
                ' The same four-value rule as wink. Values in one array are not checked against
                ' the other.
                Array.Copy(value, m_gwink, value.Length)
            End Set
        End Property

        Public Property innenrad as single 
            Get
                return m_innenrad
            End Get
            Set(ByVal value As single)
                ' No check makes innenrad smaller than aussenrad. Each radius is stored on its
                ' own.
                m_innenrad = value
            End Set
        End Property

        Public Property aussenrad as single 
            Get
                return m_aussenrad
            End Get
            Set(ByVal value As single)
                ' Stored as given. Zero or negative radii are accepted.
                m_aussenrad = value
            End Set
        End Property

        Public Property stckprf as single 
            Get
                return m_stckprf
            End Get
            Set(ByVal value As single)
                ' Single values are stored without rounding beyond what Single itself does.
                m_stckprf = value
            End Set
        End Property

        Public Property stange as single 
            Get
                return m_stange
            End Get
            Set(ByVal value As single)
                ' Any Single is accepted, NaN included.
                m_stange = value
            End Set
        End Property

        ''' <summary>
        ''' Single keeps only about 7 significant digits. A price such as 123456.78 is already at
        ''' the limit of what it can hold to the cent. The same holds for the other price fields.
        ''' </summary>
        Public Property eBruttoPreis as single 
            Get
                ' Returns the stored price. It is not computed from other fields in this block.
                return m_eBruttoPreis
            End Get
            Set(ByVal value As single)
                m_eBruttoPreis = value
            End Set
        End Property

        Public Property iKgPreis as short 
            Get
                return m_iKgPreis
            End Get
            Set(ByVal value As short)
                ' A Short, so a caller with an Integer needs CShort. Values outside -32768 to
                ' 32767 throw at that conversion.
                m_iKgPreis = value
            End Set
        End Property

        Public Property eBruttoPreisOberfl as single 
            Get
                return m_eBruttoPreisOberfl
            End Get
            Set(ByVal value As single)
                ' Stored on its own. Setting it does not change eBruttoPreis.
                m_eBruttoPreisOberfl = value
            End Set
        End Property

        Public Property epr as single 
            Get
                return m_epr
            End Get
            Set(ByVal value As single)
                ' epr is not derived from eprProf and eprOberfl. Each setter writes its own field
                ' only, so a caller must keep them consistent.
                m_epr = value
            End Set
        End Property

        Public Property eprProf as single 
            Get
                return m_eprProf
            End Get
            Set(ByVal value As single)
                ' Stored as given, with no link to epr.
                m_eprProf = value
            End Set
        End Property

        Public Property eprOberfl as single 
            Get
                return m_eprOberfl
            End Get
            Set(ByVal value As single)
                ' Stored as given, with no link to epr.
                m_eprOberfl = value
            End Set
        End Property

        Public Property eprBeschichter as Single() 
            Get
                Return m_eprBeschichter
            End Get
            Set(ByVal value As Single())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                ' The caller must pass exactly 2 values (upper bound 1).
                If Not (m_eprBeschichter.Length = value.Length) Then Throw New ArgumentOutOfRangeException("value")
                ' Both elements are overwritten after the length test. One value alone can be
                ' changed only through the getter's array.
                Array.Copy(value, m_eprBeschichter, value.Length)
            End Set
        End Property

        Public Property gpr as single 
            Get
                return m_gpr
            End Get
            Set(ByVal value As single)
                ' gpr and posgpr are separate fields. Neither setter updates the other.
                m_gpr = value
            End Set
        End Property

        Public Property posgpr as single 
            Get
                return m_posgpr
            End Get
            Set(ByVal value As single)
                ' Stored as given.
                m_posgpr = value
            End Set
        End Property

        Public Property verschn as single 
            Get
                return m_verschn
            End Get
            Set(ByVal value As single)
                ' Any Single is kept. Negative values are not rejected.
                m_verschn = value
            End Set
        End Property

        Public Property sBestellkodeAllg As FixedString
            Get
                Return m_sBestellkodeAllg
            End Get
            Set(ByVal value As FixedString)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                ' The replacement keeps m_sBestellkodeAllg.Length, whatever length the passed
                ' value has.
                m_sBestellkodeAllg = New FixedString(m_sBestellkodeAllg.Length, value)
            End Set
        End Property
        ''' <summary>
        ''' This is the largest fixed text length among the properties, 100 characters.
        ''' </summary>

        Public Property sBestellkodeAusf As FixedString
            Get
                Return m_sBestellkodeAusf
            End Get
            Set(ByVal value As FixedString)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                ' Same pattern: the new instance is sized by the field, so passing 100 or more
                ' characters cannot grow it.
                m_sBestellkodeAusf = New FixedString(m_sBestellkodeAusf.Length, value)
            End Set
        End Property

        Public Property sBestellkodeProf As FixedString
            Get
                Return m_sBestellkodeProf
            End Get
            Set(ByVal value As FixedString)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                ' Same replace-with-fixed-length step as the other order code fields.
                m_sBestellkodeProf = New FixedString(m_sBestellkodeProf.Length, value)
            End Set
        End Property

        Public Property sBestellkodeBeschichter As FixedStringCollection
            Get
                Return m_sBestellkodeBeschichter
            End Get
            Set(ByVal value As FixedStringCollection)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                ' Unlike the three FixedString order code fields above, this stores the caller's
                ' collection itself.
                m_sBestellkodeBeschichter = value
            End Set
        End Property

        Public Property ptrSKO as int32 
            Get
                return m_ptrSKO
            End Get
            Set(ByVal value As int32)
                ' The value is stored as a plain Int32. Nothing here checks that it refers to any
                ' existing record.
                m_ptrSKO = value
            End Set
        End Property

        Public Property ptrLSM as int32 
            Get
                return m_ptrLSM
            End Get
            Set(ByVal value As int32)
                ' Stored as given, like ptrSKO.
                m_ptrLSM = value
            End Set
        End Property

        Public Property ptrLSE as int32 
            Get
                return m_ptrLSE
            End Get
            Set(ByVal value As int32)
                ' Stored as given. Zero and negative values are kept.
                m_ptrLSE = value
            End Set
        End Property

        Public Property ptrLSK as int32 
            Get
                return m_ptrLSK
            End Get
            Set(ByVal value As int32)
                ' No range check. Any Int32 is accepted.
                m_ptrLSK = value
            End Set
        End Property

        Public Property ptrLSD as int32 
            Get
                return m_ptrLSD
            End Get
            Set(ByVal value As int32)
                ' Stored as given.
                m_ptrLSD = value
            End Set
        End Property

        Public Property ptrLSPaufd as int32 
            Get
                return m_ptrLSPaufd
            End Get
            Set(ByVal value As int32)
                ' Stored as given.
                m_ptrLSPaufd = value
            End Set
        End Property

        Public Property ptrLSR as int32 
            Get
                return m_ptrLSR
            End Get
            Set(ByVal value As int32)
                ' Stored as given.
                m_ptrLSR = value
            End Set
        End Property

        Public Property kglfm as single 
            Get
                return m_kglfm
            End Get
            Set(ByVal value As single)
                ' Any Single is stored, with no link to the length or piece count fields.
                m_kglfm = value
            End Set
        End Property

        Public Property fach as short 
            Get
                return m_fach
            End Get
            Set(ByVal value As short)
                ' A Short with no range check.
                m_fach = value
            End Set
        End Property

        Public Property einh As FixedString
            Get
                Return m_einh
            End Get
            Set(ByVal value As FixedString)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                ' The replacement keeps the length of m_einh. Shorter or longer text is fitted by
                ' FixedString.
                m_einh = New FixedString(m_einh.Length, value)
            End Set
        End Property

        Public Property einhnr as char 
            Get
                return m_einhnr
            End Get
            Set(ByVal value As char)
                ' A single Char is stored. einh and einhnr are set separately and not checked
                ' against each other.
                m_einhnr = value
            End Set
        End Property

        Public Property bem As FixedString
            Get
                Return m_bem
            End Get
            Set(ByVal value As FixedString)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                ' Same fixed-length replacement. A caller's earlier reference to bem no longer
                ' points at the stored text after this runs.
                m_bem = New FixedString(m_bem.Length, value)
            End Set
        End Property

        Public Property element as short 
            Get
                return m_element
            End Get
            Set(ByVal value As short)
                ' Stored as given.
                m_element = value
            End Set
        End Property

        Public Property feldneu as short 
            Get
                return m_feldneu
            End Get
            Set(ByVal value As short)
                ' Writes m_feldneu only. feld keeps its own value.
                m_feldneu = value
            End Set
        End Property

        Public Property lssvh as char 
            Get
                return m_lssvh
            End Get
            Set(ByVal value As char)
                ' Any Char is accepted.
                m_lssvh = value
            End Set
        End Property

        Public Property standaend as char 
            Get
                return m_standaend
            End Get
            Set(ByVal value As char)
                ' Any Char is accepted, Chr(0) included.
                m_standaend = value
            End Set
        End Property

        Public Property kalkberech as char 
            Get
                return m_kalkberech
            End Get
            Set(ByVal value As char)
                ' Stored without a check against a set of allowed flags.
                m_kalkberech = value
            End Set
        End Property

        Public Property glsdicht As FixedString
            Get
                Return m_glsdicht
            End Get
            Set(ByVal value As FixedString)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                ' Same Nothing check, then a new FixedString of the stored length.
                m_glsdicht = New FixedString(m_glsdicht.Length, value)
            End Set
        End Property

        Public Property sLageLO as char 
            Get
                return m_sLageLO
            End Get
            Set(ByVal value As char)
                ' A single Char is kept as given.
                m_sLageLO = value
            End Set
        End Property

        Public Property iAnzVerst as short 
            Get
                return m_iAnzVerst
            End Get
            Set(ByVal value As short)
                ' A negative count is accepted, because no range check is made.
                m_iAnzVerst = value
            End Set
        End Property

        Public Property falzrad as single 
            Get
                return m_falzrad
            End Get
            Set(ByVal value As single)
                ' Any Single is kept. It is separate from eFalzradSpr.
                m_falzrad = value
            End Set
        End Property

        Public Property eWink42 as Single(,) 
            Get
                ' The getter returns the two-dimensional field itself. Writing eWink42(1, 0)
                ' changes the record directly.
                Return m_eWink42
            End Get
            Set(ByVal value As Single(,))
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                ' Length counts the elements of both dimensions, so only the total of 4 is
                ' checked, not the shape. A 1 x 4 array passes, and Array.Copy treats both arrays
                ' as one flat run, so its values land in row-major order in the 2 x 2 field.
                If Not (m_eWink42.Length = value.Length) Then Throw New ArgumentOutOfRangeException("value")
                ' From {{1, 2}, {3, 4}}, field(0, 1) becomes 2 and field(1, 0) becomes 3. From a 1
                ' x 4 array {{1, 2, 3, 4}}, field(1, 0) also becomes 3.
                Array.Copy(value, m_eWink42, value.Length)
            End Set
        End Property

        Public Property RolladenAuswertung as char 
            Get
                return m_RolladenAuswertung
            End Get
            Set(ByVal value As char)
                ' Any Char is stored.
                m_RolladenAuswertung = value
            End Set
        End Property

        Public Property ptrLSMfeld as int32 
            Get
                return m_ptrLSMfeld
            End Get
            Set(ByVal value As int32)
                ' Stored as a plain Int32 with no check, like the other ptr fields.
                m_ptrLSMfeld = value
            End Set
        End Property

        Public Property eFalzAufFalz as Single() 
            Get
                Return m_eFalzAufFalz
            End Get
            Set(ByVal value As Single())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                ' The caller must pass exactly 2 values (upper bound 1).
                If Not (m_eFalzAufFalz.Length = value.Length) Then Throw New ArgumentOutOfRangeException("value")
                ' Two values are copied into the existing array. A wrong length throws before
                ' anything changes.
                Array.Copy(value, m_eFalzAufFalz, value.Length)
            End Set
        End Property

        Public Property sArtNrIntern As FixedString
            Get
                Return m_sArtNrIntern
            End Get
            Set(ByVal value As FixedString)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                ' The replacement keeps the length m_sArtNrIntern already has.
                m_sArtNrIntern = New FixedString(m_sArtNrIntern.Length, value)
            End Set
        End Property

        Public Property sHolzartbez As FixedString
            Get
                Return m_sHolzartbez
            End Get
            Set(ByVal value As FixedString)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                ' Same Nothing check and fixed-length replacement.
                m_sHolzartbez = New FixedString(m_sHolzartbez.Length, value)
            End Set
        End Property

        Public Property lPtrProfTeil as int32 
            Get
                return m_lPtrProfTeil
            End Get
            Set(ByVal value As int32)
                ' Any Int32 is stored.
                m_lPtrProfTeil = value
            End Set
        End Property

        Public Property sAusfAnstrGrd As FixedString
            Get
                Return m_sAusfAnstrGrd
            End Get
            Set(ByVal value As FixedString)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                ' The single sAusfAnstrGrd text is separate from the sAusfAnstrGrdIA collection
                ' below. Setting one does not change the other.
                m_sAusfAnstrGrd = New FixedString(m_sAusfAnstrGrd.Length, value)
            End Set
        End Property
        ''' <summary>
        ''' Its length of 65 is the same as m_oberfl and m_sAusftextorg below.
        ''' </summary>

        Public Property sAusfAnstrGrdIA As FixedStringCollection
            Get
                Return m_sAusfAnstrGrdIA
            End Get
            Set(ByVal value As FixedStringCollection)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                ' The caller's collection becomes the stored one, with no size check.
                m_sAusfAnstrGrdIA = value
            End Set
        End Property

        Public Property iLieferArt as short 
            Get
                return m_iLieferArt
            End Get
            Set(ByVal value As short)
                ' Any Short is stored.
                m_iLieferArt = value
            End Set
        End Property

        Public Property eFalzradSpr as single 
            Get
                return m_eFalzradSpr
            End Get
            Set(ByVal value As single)
                ' Separate from falzrad. Each is set on its own.
                m_eFalzradSpr = value
            End Set
        End Property

        Public Property sRaltonIA As FixedStringCollection
            Get
                Return m_sRaltonIA
            End Get
            Set(ByVal value As FixedStringCollection)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                ' Stored as given. The record and the caller then share one collection.
                m_sRaltonIA = value
            End Set
        End Property

        Public Property sVentNr As FixedString
            Get
                Return m_sVentNr
            End Get
            Set(ByVal value As FixedString)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                ' New instance of the stored length, so sVentNr keeps its size.
                m_sVentNr = New FixedString(m_sVentNr.Length, value)
            End Set
        End Property

        Public Property sVentSkz As FixedString
            Get
                Return m_sVentSkz
            End Get
            Set(ByVal value As FixedString)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                ' Same pattern as sVentNr, with its own length.
                m_sVentSkz = New FixedString(m_sVentSkz.Length, value)
            End Set
        End Property

        Public Property eVentBreite as single 
            Get
                return m_eVentBreite
            End Get
            Set(ByVal value As single)
                ' Stored as given, with no check against eVentHoehe.
                m_eVentBreite = value
            End Set
        End Property

        Public Property eVentHoehe as single 
            Get
                return m_eVentHoehe
            End Get
            Set(ByVal value As single)
                ' Any Single, zero and negative values included, is kept.
                m_eVentHoehe = value
            End Set
        End Property

        Public Property eVentAbstand as single 
            Get
                return m_eVentAbstand
            End Get
            Set(ByVal value As single)
                ' Stored as given. No check ties the spacing to the width or height.
                m_eVentAbstand = value
            End Set
        End Property


        ''' <summary>
        ''' This collection has no property in this block, so its 1, 20 dimensions are changed only
        ''' by code that writes the field directly.
        ''' </summary>
        ''' <summary>
        ''' The text length of each entry is the last argument, 11 here. The two Dimension arguments
        ''' set the shape.
        ''' </summary>

#End Region

    End Class

End Namespace
