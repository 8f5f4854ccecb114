Imports Telbetra.Construction.Text

Namespace Types

    ''' <summary>
    ''' Shutter system record. It holds four single Int16 pointers and eight three-element pointer
    ''' arrays, four ending in Pf and four in Kp. It also keeps price-table codes as fixed-length
    ''' texts and two print texts.
    ''' </summary>
    Public NotInheritable Class TRSsystem
        Implements ISimpleCloneable(Of TRSsystem)

        ''' <summary>
        ''' The Int16 arrays already start at zero, and these calls pass 0S for them explicitly.
        ''' Without the last call the print-text array would hold two Nothing elements.
        ''' </summary>
        Public Sub New()
            ' Visual Basic runs the field initializers before the constructor body, so every array
            ' handed to Utility.Initialize here already exists, the eight pointer arrays with
            ' three elements each. The order of these calls does not matter, since each one names
            ' a different array.
            Utility.Initialize(iPtrFuehrPf, 0S)
            Utility.Initialize(iPtrZusatzPf, 0S)
            Utility.Initialize(iPtrAufsatzPf, 0S)
            Utility.Initialize(iPtrZubPf, 0S)
            Utility.Initialize(iPtrFuehrKp, 0S)
            Utility.Initialize(iPtrZusatzKp, 0S)
            Utility.Initialize(iPtrAufsatzKp, 0S)
            Utility.Initialize(iPtrZubKp, 0S)
            ' String.Empty here matches the initializers of sHersteller, sProfGrp, sKbez and sBez,
            ' so a fresh record reads the same empty value for its print texts as for its other
            ' text fields.
            Utility.Initialize(sDruckText, String.Empty)
        End Sub

        ''' <summary>
        ''' Char fields start at the .NET default, the character with code zero, and the Char
        ''' properties accept any value without a check; Clone copies them by value.
        ''' </summary>
        Private m_sDarstellung As Char
        Public Property sDarstellung As Char
            Get
                Return m_sDarstellung
            End Get
            Set(value As Char)
                m_sDarstellung = value
            End Set
        End Property

        ''' <summary>
        ''' sInfo follows the same rules as sDarstellung: any Char is stored as given, and a new
        ''' record reads the zero character.
        ''' </summary>
        Private m_sInfo As Char
        Public Property sInfo As Char
            Get
                Return m_sInfo
            End Get
            Set(value As Char)
                m_sInfo = value
            End Set
        End Property

        ''' <summary>
        ''' Starting at String.Empty together with the setter's null check keeps the rule that this
        ''' getter never returns Nothing, while an empty string is still accepted. sProfGrp, sKbez
        ''' and sBez keep the same rule.
        ''' </summary>
        Private m_sHersteller As String = String.Empty
        Public Property sHersteller As String
            Get
                Return m_sHersteller
            End Get
            Set(value As String)
                ' The throw comes before the assignment, so a rejected Nothing leaves the previous
                ' text in place; the exception names the parameter "value".
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sHersteller = value
            End Set
        End Property

        Private m_sProfGrp As String = String.Empty
        Public Property sProfGrp As String
            Get
                Return m_sProfGrp
            End Get
            Set(value As String)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sProfGrp = value
            End Set
        End Property

        ''' <summary>
        ''' No range check: any Int16 from -32768 to 32767 is stored as given, and a new record
        ''' reads 0.
        ''' </summary>
        Private m_iMatArtProfil As Int16
        Public Property iMatArtProfil As Int16
            Get
                Return m_iMatArtProfil
            End Get
            Set(value As Int16)
                m_iMatArtProfil = value
            End Set
        End Property

        Private m_sKbez As String = String.Empty
        Public Property sKbez As String
            Get
                Return m_sKbez
            End Get
            Set(value As String)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sKbez = value
            End Set
        End Property

        Private m_sBez As String = String.Empty
        Public Property sBez As String
            Get
                Return m_sBez
            End Get
            Set(value As String)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_sBez = value
            End Set
        End Property

        ''' <summary>
        ''' The lengths 3, 8 and 2 for sPreistabellenArt, sPreistabellenNr and sPreisfindungsNr are
        ''' set only by these initializers. Each setter builds a new FixedString of the stored
        ''' length and never keeps the assigned instance.
        ''' </summary>
        Private m_sPreistabellenArt As New FixedString(3)
        ''' <summary>
        ''' The getter returns the stored instance itself, so a reference read before a set keeps
        ''' pointing at the old FixedString after the setter replaces the field.
        ''' </summary>
        Public Property sPreistabellenArt As FixedString
            Get
                Return m_sPreistabellenArt
            End Get
            Set(value As FixedString)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' The length comes from the current field, not from value, so the length set by
                ' the initializer carries over every set. For example, assigning a FixedString(8)
                ' here still leaves a FixedString(3); how longer or shorter content is fitted is
                ' left to FixedString.
                m_sPreistabellenArt = New FixedString(m_sPreistabellenArt.Length, value)
            End Set
        End Property

        Private m_sPreistabellenNr As New FixedString(8)
        Public Property sPreistabellenNr As FixedString
            Get
                Return m_sPreistabellenNr
            End Get
            Set(value As FixedString)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' Same rule with the stored length 8: a caller may pass a FixedString of any
                ' length, and the field afterwards still has Length 8.
                m_sPreistabellenNr = New FixedString(m_sPreistabellenNr.Length, value)
            End Set
        End Property

        Private m_sPreisfindungsNr As New FixedString(2)
        Public Property sPreisfindungsNr As FixedString
            Get
                Return m_sPreisfindungsNr
            End Get
            Set(value As FixedString)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' Same rule with the stored length 2, so the field keeps Length 2 after every set.
                m_sPreisfindungsNr = New FixedString(m_sPreisfindungsNr.Length, value)
            End Set
        End Property

        ''' <summary>
        ''' sPreistabellenBezug is a single Char kept apart from the three FixedString codes; it has
        ''' no fixed-length rule and no check.
        ''' </summary>
        Private m_sPreistabellenBezug As Char
        Public Property sPreistabellenBezug As Char
            Get
                Return m_sPreistabellenBezug
            End Get
            Set(value As Char)
                m_sPreistabellenBezug = value
            End Set
        End Property

        ''' <summary>
        ''' The Single properties store any value, including negatives, zero, infinities and NaN,
        ''' with no check, and a new record reads 0. Single keeps only about seven significant
        ''' decimal digits.
        ''' </summary>
        Private m_eMinLichte As Single
        Public Property eMinLichte As Single
            Get
                Return m_eMinLichte
            End Get
            Set(value As Single)
                m_eMinLichte = value
            End Set
        End Property

        Private m_eMinSichtBr As Single
        Public Property eMinSichtBr As Single
            Get
                Return m_eMinSichtBr
            End Get
            Set(value As Single)
                m_eMinSichtBr = value
            End Set
        End Property

        Private m_ePanzerZugabe As Single
        Public Property ePanzerZugabe As Single
            Get
                Return m_ePanzerZugabe
            End Get
            Set(value As Single)
                m_ePanzerZugabe = value
            End Set
        End Property

        Private m_eLuftPanzer As Single
        Public Property eLuftPanzer As Single
            Get
                Return m_eLuftPanzer
            End Get
            Set(value As Single)
                m_eLuftPanzer = value
            End Set
        End Property

        Private m_eVerstAb As Single
        Public Property eVerstAb As Single
            Get
                Return m_eVerstAb
            End Get
            Set(value As Single)
                m_eVerstAb = value
            End Set
        End Property

        Private m_eVerstKurz As Single
        Public Property eVerstKurz As Single
            Get
                Return m_eVerstKurz
            End Get
            Set(value As Single)
                m_eVerstKurz = value
            End Set
        End Property

        ''' <summary>
        ''' The four single pointers are plain Int16 values with no range check, separate from the
        ''' three-element arrays; a new record reads 0 in each.
        ''' </summary>
        Private m_iPtrFuehr As Int16
        Public Property iPtrFuehr As Int16
            Get
                Return m_iPtrFuehr
            End Get
            Set(value As Int16)
                m_iPtrFuehr = value
            End Set
        End Property

        Private m_iPtrZusatz As Int16
        Public Property iPtrZusatz As Int16
            Get
                Return m_iPtrZusatz
            End Get
            Set(value As Int16)
                m_iPtrZusatz = value
            End Set
        End Property

        Private m_iPtrAufsatz As Int16
        Public Property iPtrAufsatz As Int16
            Get
                Return m_iPtrAufsatz
            End Get
            Set(value As Int16)
                m_iPtrAufsatz = value
            End Set
        End Property

        Private m_iPtrZub As Int16
        Public Property iPtrZub As Int16
            Get
                Return m_iPtrZub
            End Get
            Set(value As Int16)
                m_iPtrZub = value
            End Set
        End Property

        ''' <summary>
        ''' New Int16(2) {} has upper bound 2, so it holds three elements. Each pointer-array setter
        ''' rejects Nothing, and rejects any other length, such as a two- or four-element array,
        ''' with ArgumentOutOfRangeException. It then copies into the existing array, so the
        ''' instance returned by the getter never changes.
        ''' </summary>
        Private m_iPtrFuehrPf As Int16() = New Int16(2) {}
        Public Property iPtrFuehrPf As Int16()
            Get
                ' The getter hands out the internal array, so writing an element of the returned
                ' array, such as iPtrFuehrPf(0) = 5, changes the record directly without passing
                ' through the setter.
                Return m_iPtrFuehrPf
            End Get
            Set(value As Int16())
                ' The null check must come first, because the next line reads value.Length, which
                ' would throw NullReferenceException on Nothing instead of ArgumentNullException.
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' Both checks run before any element is copied, so a rejected array leaves all
                ' three stored values as they were.
                If (m_iPtrFuehrPf.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
                ' value.Length equals the stored length here, so exactly three elements are
                ' copied. The caller's array is not kept: changing it after the set does not
                ' change the record.
                Array.Copy(value, m_iPtrFuehrPf, value.Length)
            End Set
        End Property

        Private m_iPtrZusatzPf As Int16() = New Int16(2) {}
        Public Property iPtrZusatzPf As Int16()
            Get
                Return m_iPtrZusatzPf
            End Get
            Set(value As Int16())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                If (m_iPtrZusatzPf.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_iPtrZusatzPf, value.Length)
            End Set
        End Property

        Private m_iPtrAufsatzPf As Int16() = New Int16(2) {}
        Public Property iPtrAufsatzPf As Int16()
            Get
                Return m_iPtrAufsatzPf
            End Get
            Set(value As Int16())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                If (m_iPtrAufsatzPf.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_iPtrAufsatzPf, value.Length)
            End Set
        End Property

        Private m_iPtrZubPf As Int16() = New Int16(2) {}
        Public Property iPtrZubPf As Int16()
            Get
                Return m_iPtrZubPf
            End Get
            Set(value As Int16())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                If (m_iPtrZubPf.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_iPtrZubPf, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' sSitzFuehrPf is a single Char stored next to the Pf arrays, with no check on its value.
        ''' </summary>
        Private m_sSitzFuehrPf As Char
        Public Property sSitzFuehrPf As Char
            Get
                Return m_sSitzFuehrPf
            End Get
            Set(value As Char)
                m_sSitzFuehrPf = value
            End Set
        End Property

        ''' <summary>
        ''' The Kp arrays follow the same rule as the Pf arrays: exactly three elements, copied into
        ''' the existing array.
        ''' </summary>
        Private m_iPtrFuehrKp As Int16() = New Int16(2) {}
        ''' <summary>
        ''' The Kp getters, like the Pf ones, return the internal array, so element writes through
        ''' the returned reference change the record.
        ''' </summary>
        Public Property iPtrFuehrKp As Int16()
            Get
                Return m_iPtrFuehrKp
            End Get
            Set(value As Int16())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                If (m_iPtrFuehrKp.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_iPtrFuehrKp, value.Length)
            End Set
        End Property

        Private m_iPtrZusatzKp As Int16() = New Int16(2) {}
        Public Property iPtrZusatzKp As Int16()
            Get
                Return m_iPtrZusatzKp
            End Get
            Set(value As Int16())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                If (m_iPtrZusatzKp.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_iPtrZusatzKp, value.Length)
            End Set
        End Property

        Private m_iPtrAufsatzKp As Int16() = New Int16(2) {}
        Public Property iPtrAufsatzKp As Int16()
            Get
                Return m_iPtrAufsatzKp
            End Get
            Set(value As Int16())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                If (m_iPtrAufsatzKp.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_iPtrAufsatzKp, value.Length)
            End Set
        End Property

        Private m_iPtrZubKp As Int16() = New Int16(2) {}
        Public Property iPtrZubKp As Int16()
            Get
                Return m_iPtrZubKp
            End Get
            Set(value As Int16())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                If (m_iPtrZubKp.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, m_iPtrZubKp, value.Length)
            End Set
        End Property

        Private m_sSitzFuehrKp As Char
        Public Property sSitzFuehrKp As Char
            Get
                Return m_sSitzFuehrKp
            End Get
            Set(value As Char)
                m_sSitzFuehrKp = value
            End Set
        End Property

        ''' <summary>
        ''' Two elements with upper bound 1, unlike the three-element pointer arrays. Passing a
        ''' pointer-sized array here throws ArgumentOutOfRangeException.
        ''' </summary>
        Private m_sDruckText As String() = New String(1) {}
        ''' <summary>
        ''' The getter returns the internal two-element array, so writing sDruckText(1) changes the
        ''' record directly.
        ''' </summary>
        Public Property sDruckText As String()
            Get
                Return m_sDruckText
            End Get
            Set(value As String())
                ' Only the outer array is checked for Nothing; its elements are not, so an array
                ' holding Nothing passes and Nothing is copied in.
                If value Is Nothing Then Throw New ArgumentNullException("value")
                If (m_sDruckText.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
                ' Two string references are copied. String in .NET is immutable, so the record and
                ' the caller share text that neither can alter for the other.
                Array.Copy(value, m_sDruckText, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Fixed-length texts are cloned and then rebuilt by their setters. Chars, Int16s and
        ''' Singles are copied by value.
        ''' </summary>
        Public Function Clone() As TRSsystem Implements ISimpleCloneable(Of TRSsystem).Clone
            ' The constructor runs first, so the clone already has its own arrays of the right
            ' lengths and its own FixedStrings of lengths 3, 8 and 2 before any value is copied.
            Dim oCloned = New TRSsystem

            ' Each setter writes only its own field, so the order of the assignments below has no
            ' effect on the result.
            oCloned.sDarstellung = sDarstellung
            oCloned.sInfo = sInfo
            ' Assigning the same String reference is enough: strings are immutable, and a later
            ' set on either record replaces that record's reference without touching the other.
            oCloned.sHersteller = sHersteller
            oCloned.sProfGrp = sProfGrp
            oCloned.iMatArtProfil = iMatArtProfil
            oCloned.sKbez = sKbez
            oCloned.sBez = sBez
            ' After Clone, the setter builds yet another FixedString of the clone's stored length
            ' 3, so neither the source's instance nor the intermediate clone ends up in the new
            ' record.
            oCloned.sPreistabellenArt = sPreistabellenArt.Clone
            oCloned.sPreistabellenNr = sPreistabellenNr.Clone
            oCloned.sPreisfindungsNr = sPreisfindungsNr.Clone
            oCloned.sPreistabellenBezug = sPreistabellenBezug
            oCloned.eMinLichte = eMinLichte
            oCloned.eMinSichtBr = eMinSichtBr
            oCloned.ePanzerZugabe = ePanzerZugabe
            oCloned.eLuftPanzer = eLuftPanzer
            oCloned.eVerstAb = eVerstAb
            oCloned.eVerstKurz = eVerstKurz
            ' The single pointers are Int16 values, so changing iPtrFuehr on the clone later
            ' leaves the source as it was.
            oCloned.iPtrFuehr = iPtrFuehr
            oCloned.iPtrZusatz = iPtrZusatz
            oCloned.iPtrAufsatz = iPtrAufsatz
            oCloned.iPtrZub = iPtrZub
            ' These copy straight into the clone's own arrays, bypassing the setters. Both sides
            ' always have three elements, so the copy always fits. Int16 elements are values, so
            ' later changes on either record do not reach the other.
            Array.Copy(iPtrFuehrPf, oCloned.iPtrFuehrPf, iPtrFuehrPf.Length)
            ' Both arrays are reached through their getters, which return the internal arrays, so
            ' each copy lands in storage the clone owns. The length passed is the source's, which
            ' equals the clone's three.
            Array.Copy(iPtrZusatzPf, oCloned.iPtrZusatzPf, iPtrZusatzPf.Length)
            Array.Copy(iPtrAufsatzPf, oCloned.iPtrAufsatzPf, iPtrAufsatzPf.Length)
            Array.Copy(iPtrZubPf, oCloned.iPtrZubPf, iPtrZubPf.Length)
            ' sSitzFuehrPf and sSitzFuehrKp sit between the array groups but are plain Char
            ' copies.
            oCloned.sSitzFuehrPf = sSitzFuehrPf
            Array.Copy(iPtrFuehrKp, oCloned.iPtrFuehrKp, iPtrFuehrKp.Length)
            Array.Copy(iPtrZusatzKp, oCloned.iPtrZusatzKp, iPtrZusatzKp.Length)
            Array.Copy(iPtrAufsatzKp, oCloned.iPtrAufsatzKp, iPtrAufsatzKp.Length)
            Array.Copy(iPtrZubKp, oCloned.iPtrZubKp, iPtrZubKp.Length)
            oCloned.sSitzFuehrKp = sSitzFuehrKp
            ' Writes into the clone's own two-element array.
            Utility.Clone(sDruckText, oCloned.sDruckText)

            ' The returned record shares no array and no FixedString with the source; the only
            ' references it shares are immutable String values.
            Return oCloned
        End Function

    End Class

End Namespace
