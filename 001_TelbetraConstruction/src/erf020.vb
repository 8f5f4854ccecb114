' Looks up glass types by short name, turns their raw BTR records into typed structures, fills a
' glass's standard, special or sandwich data, and checks its dimensions against stored limits.
' PRUEFE_STD_Glas and PRUEFE_SOND_Glas loop: they fetch criteria through the HolePruefKriterien
' methods, which call GL1_leseGlasart, then run the Statik check. On failure they follow the
' record's follow-up glass until one passes, none is named or a name repeats, and GLAS_Abgleich
' merges an adopted follow-up. Repeat names are served from the SSGstd, SSGsand and SSGso caches
' counted in SSGz, and criteria are kept in BSstdpruef and BSsopruef. Each method sets
' CSfehlerzeile to klModulID plus its own offset and restores the saved value on a normal exit.
Option Strict Off
Option Explicit On

Imports Telbetra.Construction.Text

Public Module erf020
	''' <summary>
	''' klModulID is this number times 1000 (6009 becomes 6009000); the methods add even offsets
	''' from 2 to 38 to it.
	''' </summary>
	Const klModul As Short = 6009
	Const klModulID As Integer = 6009000


	''' <summary>
	''' Resets the entry fields of ptFuEin. sText(1), sStandard and the sketch fields are not
	''' touched, so callers set those first and call this afterwards without losing them.
	''' </summary>
	Public Sub GL1_InitFuellungsEingabe(ByVal ptFuEin As Types.FuellungsEingabe)
		'Jetzige Zeile wird der Fehlermeldung zugewiesen!
		Dim hFehlerZeileAlt As Integer = CSfehlerzeile
		' Each method stores its own marker here and puts the caller's value back before it
		' returns normally, so CSfehlerzeile names the innermost running method.
		CSfehlerzeile = klModulID + 2
		'initialisiert Standardfuellungseingabe
		ptFuEin.sChByte = StringTools.Chr(0)
		ptFuEin.sFehlerKz = StringTools.Chr(0)
		ptFuEin.sKosten = FixedString.Space
		ptFuEin.sModus = " "
		ptFuEin.sModell = FixedString.Space
		ptFuEin.sVerglOrt = " "
		ptFuEin.sText(2) = FixedString.Space
		ptFuEin.sText(3) = FixedString.Space
		'Jetzige Zeile wird der Fehlermeldung zugewiesen!
		CSfehlerzeile = hFehlerZeileAlt
	End Sub

    ''' <summary>
    ''' Resolves psGlasArt to glass data. With psKz "g" it looks for a special glass; with any other
    ''' psKz it tries standard first and then sandwich, so a name found in both caches resolves as
    ''' standard. piGlasTyp returns 3 for special, 1 for standard, 4 for a standard record flagged
    ''' "F", 2 for sandwich, and 0 when the file read fails. piPruefIdx receives the criteria index
    ''' for standard and special glass only. On a cache hit piFehler is left as passed, except for
    ''' the 104 rule.
    ''' </summary>
    Public Sub GL1_leseGlasart(ByVal piModus As Integer, ByVal psKz As String, ByVal piIdxSonder As Integer, ByVal psGlasArt As String, ByRef piGlasTyp As Short, ByRef piPruefIdx As Short, ByVal ptStandard As Types.StandardundSonderGlas, ByVal ptSandwich As Types.Sandwichdaten, ByRef piFehler As Short, Optional ByVal pbAusWebshop As Boolean = False)
        'Jetzige Zeile wird der Fehlermeldung zugewiesen!
        Dim hFehlerZeileAlt As Integer = CSfehlerzeile
        CSfehlerzeile = klModulID + 4
        'liest Lisanummer und anschliessend Daten aus der BTR
        'raus.

        Dim xiIdx As Short

        Dim slBtrSchluessel As Short
        Dim xsSchluesselbereich As Short
        Dim xsRet As Short
        Dim xsLen As Integer
        ' The buffer has 613 bytes (indices 0 to 612), and the length handed to BTRCALL is UBound,
        ' which is 612.
        Dim xsPuffer(612) As Byte
        Dim sstemp As String = String.Empty
        Dim sGlasArtIntern As String = String.Empty

        Dim ssBtrAllg7 As New Types.Byte7
        Dim sbtrSand As New Types.btrsandwich
        Dim tsand As New Types.UMbtrsandwich

        Dim son As New Types.btrsonder
        Dim tson As New Types.UMbtrsonder

        Dim std As New Types.btrstandard
        Dim tstd As New Types.UMbtrstandard
        Dim n As Short
        'Feststellen, ob die BTR GL1.btr geöffnet ist
        '-------------------------------------------------------
        If CSoffen(11) = False Then
            ' The GL1 file is flagged in CSoffen(11). If PGM_OeffneGL1 cannot open it, the method
            ' leaves without touching any output, so piFehler keeps the caller's value.
            n = -1
            PGM_OeffneGL1(n)
            If CSoffen(11) = False Then
                CSfehlerzeile = hFehlerZeileAlt
                Exit Sub
            End If
        End If

        ' The caches store short names that may be padded, so both sides are trimmed before
        ' comparing.
        sGlasArtIntern = Trim(psGlasArt)
        If psKz = "g" Then
            ' The cache arrays are 1-based and SSGz.iSo holds the number of special glasses read
            ' so far. With a count of 0 the loop does not run and the file is read.
            n = SSGz.iSo
            For xiIdx = 1 To n
                If Trim(SSGso(xiIdx).sKurzBez.ToString) = sGlasArtIntern Then
                    son = SSGso(xiIdx).Clone
                    ' SonderFuellen writes the record into slot piIdxSonder of ptStandard, and
                    ' Sonderkriterien finds or adds its criteria entry and returns the index
                    ' through piPruefIdx.
                    Call GL1_SonderFuellen(piModus, piIdxSonder, ptStandard, son)
                    Call GL1_Sonderkriterien(son, piPruefIdx)
                    piGlasTyp = 3
                    CSfehlerzeile = hFehlerZeileAlt
                    Return
                End If
            Next xiIdx
        Else
            For xiIdx = 1 To SSGz.iStd
                If Trim(SSGstd(xiIdx).sKurzBez.ToString) = sGlasArtIntern Then
                    std = SSGstd(xiIdx).Clone
                    Call GL1_StandardFuellen(piModus, ptStandard, std)
                    Call GL1_Standardkriterien(std, piPruefIdx)
                    ' GL1_StandardFuellen sets sFuellkz to Chr(4) only when the record's own flag
                    ' is "F"; that case is reported as type 4.
                    If ptStandard.sFuellkz = StringTools.Chr(4) Then
                        piGlasTyp = 4
                    Else
                        piGlasTyp = 1
                    End If
                    ' With gbGlasProdukt set, a plain type 1 standard glass that does not come
                    ' from the web shop is reported as 104. The data has already been filled in at
                    ' this point.
                    If gbGlasProdukt AndAlso piGlasTyp = 1 AndAlso pbAusWebshop = False Then piFehler = 104
                    CSfehlerzeile = hFehlerZeileAlt
                    Return
                End If
            Next xiIdx

            For xiIdx = 1 To SSGz.iSand
                If Trim(SSGsand(xiIdx).sKurzBez.ToString) = sGlasArtIntern Then
                    ' Sandwiches are copied from the cache by index with all ten table rows.
                    ' piPruefIdx is left unchanged because sandwiches have no criteria entry.
                    Call GL1_SandwichFuellenAusCache(xiIdx, ptSandwich)
                    piGlasTyp = 2

                    'Jetzige Zeile wird der Fehlermeldung zugewiesen!
                    CSfehlerzeile = hFehlerZeileAlt
                    Return
                End If
            Next xiIdx

        End If

        ' The file path is reached only on a cache miss. Resetting piGlasTyp to 0 makes a failed
        ' read report no type.
        piFehler = 0
        piGlasTyp = 0

        ' These two values are passed unchanged to every BTRCALL below, including the second
        ' sandwich read.
        xsSchluesselbereich = 1 '<-------- welcher Satz soll von der BTR-Datei gelesen werden
        slBtrSchluessel = 255   '<-------- welcher Schlüssel ist der Suchschlüssel
        ' The file key is the kind letter followed by the untrimmed name: "g" and "ESG" give
        ' "gESG". The cache comparison above uses the trimmed name.
        sGlasArtIntern = psKz & psGlasArt

        'Hier wird der Schlüssel (ssBtrAllg) aufgebaut für die Glasart
        Call AufbauBtrKeyAllg(sGlasArtIntern, 0, False, 0, 0, False, 0, 0, False, String.Empty, 0, ssBtrAllg7.y)

        'die Laenge vom Feld wird beim Lesen vom BTR-Aufruf benoetigt!
        '-------------------------------------------------------------
        xsLen = UBound(xsPuffer)

        '-----------------------------------------------------
        'die Standardglasart wird von der BTR gelesen
        '-----------------------------------------------------
        xsRet = Dec60g.BTRCALL(5, gtCSblk(11).y, xsPuffer, xsLen, ssBtrAllg7.y, slBtrSchluessel, xsSchluesselbereich)
        ' A status of 0 means the record arrived in xsPuffer. Special glass is decoded in its own
        ' layout; every other kind is first decoded as a standard record to read its fill flag.
        If xsRet = 0 Then
            If psKz = "g" Then
                piGlasTyp = 3
                ' The raw bytes are split into the UM structure, and GL1_UMsonder converts them
                ' into the typed btrsonder.
                tson.Deserialize(xsPuffer)

                'der Vollstaendigkeit wegen!
                Call GL1_UMsonder(tson, son)

                '-----------------------------------------------------------
                SSGz.iSo = SSGz.iSo + 1I
                ' The count is raised before ReDim Preserve so the new last slot has index
                ' SSGz.iSo. Storing the record there lets the next request for this name hit the
                ' cache.
                ReDim Preserve SSGso(SSGz.iSo)
                Utility.Initialize(SSGso)
                SSGso(SSGz.iSo) = son.Clone

                'Abgleich Sonderglas
                Call GL1_SonderFuellen(piModus, piIdxSonder, ptStandard, son)

                Call GL1_Sonderkriterien(son, piPruefIdx)

                '-----------------------------------------------------------
                Call STDRU_Texte(2, 0, "2", psGlasArt, "", SSGso(SSGz.iSo).sDruckText)

            Else

                'uni: 08.08.1996: dekodieren des Typs (Sandwich oder Sprosse??)
                tstd.Deserialize(xsPuffer)

                ' The fill flag is read from the standard layout. An "S" in either case marks the
                ' record as a sandwich, and the same buffer is then decoded again in the sandwich
                ' layout.
                ALLG_ByteInString(True, False, sstemp, 0, 0, tstd.sFuellkz.y, 0, False)
                If StringTools.UCase(sstemp) = "S" Then
                    piGlasTyp = 2
                    tsand.Deserialize(xsPuffer)

                    'der Vollstaendigkeit wegen!
                    Call GL1_UMsandwich(tsand, sbtrSand)

                    ' The sandwich cache slot is created before GL1_SandwichFuellen runs, because
                    ' that method writes straight into SSGsand(SSGz.iSand).
                    SSGz.iSand = SSGz.iSand + 1
                    ReDim Preserve SSGsand(SSGz.iSand)
                    Utility.Initialize(SSGsand)

                    'Abgleich Sandwich
                    Call GL1_SandwichFuellen(1, ptSandwich, sbtrSand)

                    ' Part 1 fills the header and rows 1 to 5; a second record read with the key
                    ' prefix "f" supplies rows 6 to 10.
                    Call STDRU_Texte(2, 0, "1", psGlasArt, "", SSGsand(SSGz.iSand).sDruckText)

                    xsLen = UBound(xsPuffer)
                    slBtrSchluessel = 255   '<-------- welcher Schlüssel ist der Suchschlüssel
                    ' The second sandwich key is "f" followed by the untrimmed name, so "ISO"
                    ' becomes "fISO".
                    sGlasArtIntern = "f" & psGlasArt

                    'Hier wird der Schlüssel (ssBtrAllg) aufgebaut für die Glasart
                    Call AufbauBtrKeyAllg(sGlasArtIntern, 0, False, 0, 0, False, 0, 0, False, String.Empty, 0, ssBtrAllg7.y)

                    '-----------------------------------------------------
                    'der naechste Sandwich wird von der BTR gelesen
                    '-----------------------------------------------------
                    xsRet = Dec60g.BTRCALL(5, gtCSblk(11).y, xsPuffer, xsLen, ssBtrAllg7.y, slBtrSchluessel, xsSchluesselbereich)
                    ' Status 4 is taken as no second record: ptSandwich keeps five rows and
                    ' iAnzTab stays 5. Status 0 fills rows 6 to 10. Any other status is reported
                    ' as status plus 100, so 7 becomes 107.
                    Select Case xsRet
                        Case 4
                            'Kein weiteres Glas in der BTR!!!
                        Case 0
                            tsand.Deserialize(xsPuffer)

                            'der Vollstaendigkeit wegen!
                            Call GL1_UMsandwich(tsand, sbtrSand)

                            Call GL1_SandwichFuellen(2, ptSandwich, sbtrSand)
                        Case Else
                            piFehler = xsRet + 100
                    End Select
                Else

                    'der Vollstaendigkeit wegen!
                    Call GL1_UMstandard(tstd, std)

                    ' A standard record gets its own cache slot in the same way before it is
                    ' filled and its criteria are registered.
                    SSGz.iStd = SSGz.iStd + 1
                    ReDim Preserve SSGstd(SSGz.iStd)
                    Utility.Initialize(SSGstd)
                    SSGstd(SSGz.iStd) = std.Clone

                    'Abgleich Standard
                    'ACHTUNG: Bei einem neuen Argument mu Änderung eingetragen werden!
                    '-----------------------------------------------------------------------
                    Call GL1_StandardFuellen(piModus, ptStandard, std)
                    ' The type is decided after StandardFuellen, because only that call turns the
                    ' record flag "F" into Chr(4).
                    If ptStandard.sFuellkz = StringTools.Chr(4) Then
                        piGlasTyp = 4
                    Else
                        piGlasTyp = 1
                    End If
                    Call GL1_Standardkriterien(std, piPruefIdx)

                    '-----------------------------------------------------------
                    Call STDRU_Texte(2, 0, "1", psGlasArt, "", SSGstd(SSGz.iStd).sDruckText)
                    ' This is the same rule as the cache path. StandardFuellen sets sFuellkz to
                    ' either Chr(4) or Chr(0), so Chr(0) here matches type 1 there.
                    If gbGlasProdukt AndAlso ptStandard.sFuellkz = StringTools.Chr(0) AndAlso pbAusWebshop = False Then piFehler = 104


                End If
            End If
        Else
            ' Status 4 on the first read becomes 104, which equals status plus 100. For special
            ' glass in program 2 the requested name is still written into the special slot.
            If xsRet = 4 Then
                piFehler = 104
                If psKz = "g" And xiProgramm = 2 Then
                    ptStandard.sSonder(piIdxSonder) = psGlasArt
                End If
            Else
                ' csanzeige is emptied before the read error is reported as status plus 100.
                csanzeige = String.Empty
                piFehler = xsRet + 100
            End If
        End If

        'Jetzige Zeile wird der Fehlermeldung zugewiesen!
        '-----------------------------------------------
        CSfehlerzeile = hFehlerZeileAlt
    End Sub

	''' <summary>
	''' Copies one sandwich record of five rows into ptSandwich and into cache entry
	''' SSGsand(SSGz.iSand). piIdx 1 fills the header and rows 1 to 5; piIdx 2 fills rows 6 to 10.
	''' SSGz.iSand must already point at the entry being built.
	''' </summary>
	Public Sub GL1_SandwichFuellen(ByRef piIdx As Short, ByRef ptSandwich As Types.Sandwichdaten, ByRef ptBtrsandwich As Types.btrsandwich)
		'Jetzige Zeile wird der Fehlermeldung zugewiesen!
		Dim hFehlerZeileAlt As Integer = CSfehlerzeile
		CSfehlerzeile = klModulID + 6
        Dim xiZ As Short
        Dim lindex As Short

        'FuellungsEingabe nur bei der ersten Standardsandwichfolge ausfuellen!
        '----------------------------------------------------------------------
		If piIdx = 1 Then
			'uni: 08.08.1996: enaehlte Ausgabe der Standardglasartbeschriftung
			ptSandwich.sFuellkz = StringTools.Chr(1)

            ptSandwich.tFuEin.sStandard = ptBtrsandwich.sKurzBez
            SSGsand(SSGz.iSand).sKurzBez = ptBtrsandwich.sKurzBez

            ' The value "jjj" is fixed for every sandwich.
            ptSandwich.sBermodjn = "jjj"
            ptSandwich.iRabstufe = ptBtrsandwich.iRabstufe
            SSGsand(SSGz.iSand).iRabstufe = ptBtrsandwich.iRabstufe

            'n3: 28.11.95
            ptSandwich.sSortkz = ptBtrsandwich.sSortkz
            SSGsand(SSGz.iSand).sSortkz = ptBtrsandwich.sSortkz

            ptSandwich.eUgWert = ptBtrsandwich.eUgWert
            SSGsand(SSGz.iSand).eUgWert = ptBtrsandwich.eUgWert

            ptSandwich.ePsiWert = ptBtrsandwich.ePsiWert
            SSGsand(SSGz.iSand).ePsiWert = ptBtrsandwich.ePsiWert

            ptSandwich.tFuEin.sText(1) = ptBtrsandwich.sBez
            SSGsand(SSGz.iSand).sBez = ptBtrsandwich.sBez

            ' tVergleich keeps copies of the text and the sketch so that later checks can restore
            ' or compare the values shown to the user.
            ptSandwich.tVergleich.sText = ptSandwich.tFuEin.sText(1)
            SSGsand(SSGz.iSand).iSkzNr = ptBtrsandwich.iSkzNr
            ' A sketch number above 0 is stored as text ("12" for 12); 0 or a negative number
            ' leaves a single space in both sketch fields.
            If ptBtrsandwich.iSkzNr > 0 Then
                ptSandwich.tFuEin.sSkizze = CStr(ptBtrsandwich.iSkzNr)
                ptSandwich.tFuEin.sSkizze2 = CStr(ptBtrsandwich.iSkzNr)
            Else
                ptSandwich.tFuEin.sSkizze = " "
                ptSandwich.tFuEin.sSkizze2 = " "
            End If

            ptSandwich.tVergleich.sSkizze = ptSandwich.tFuEin.sSkizze

            ' The reset runs after sText(1) and the sketches are set, because
            ' GL1_InitFuellungsEingabe does not touch those fields.
            Call GL1_InitFuellungsEingabe(ptSandwich.tFuEin)
        End If

        ' iAnzTab counts the rows filled so far: 5 after part 1 and 10 after part 2.
        ptSandwich.iAnzTab = piIdx * 5

        For xiZ = 1 To 5
            ' Rows of part 2 continue after part 1: piIdx 2 with xiZ 3 gives (2-1)*5+3 = 8.
            lindex = (piIdx - 1) * 5 + xiZ

            ptSandwich.tTabelle(lindex).sArtikelNr = ptBtrsandwich.sArtikelNr(xiZ)
            SSGsand(SSGz.iSand).sArtikelNr(lindex) = ptBtrsandwich.sArtikelNr(xiZ)

            ptSandwich.tTabelle(lindex).iStueck = ptBtrsandwich.iStueck(xiZ)
            SSGsand(SSGz.iSand).iStueck(lindex) = ptBtrsandwich.iStueck(xiZ)

            ptSandwich.tTabelle(lindex).iDicke = ptBtrsandwich.iDicke(xiZ)
            SSGsand(SSGz.iSand).iDicke(lindex) = ptBtrsandwich.iDicke(xiZ)
            ' Thicknesses are added to whatever iGesDicke already holds. This method never resets
            ' the total, so part 2 adds on top of part 1.
            ptSandwich.iGesDicke = ptSandwich.iGesDicke + ptSandwich.tTabelle(lindex).iDicke

            ' The correction is converted with Val, so text such as "15" becomes 15 and text with
            ' no leading number becomes 0. The cache keeps the text form.
            ptSandwich.tTabelle(lindex).lHoehe = CInt(StringTools.Val(ptBtrsandwich.sKorrekturh(xiZ)))
            SSGsand(SSGz.iSand).sKorrekturh(lindex) = ptBtrsandwich.sKorrekturh(xiZ)

            ptSandwich.tTabelle(lindex).lBreite = CInt(StringTools.Val(ptBtrsandwich.sKorrekturb(xiZ)))
            SSGsand(SSGz.iSand).sKorrekturb(lindex) = ptBtrsandwich.sKorrekturb(xiZ)

            ptSandwich.tTabelle(lindex).iDeckBreite = ptBtrsandwich.iDeckBreite(xiZ)
            SSGsand(SSGz.iSand).iDeckBreite(lindex) = ptBtrsandwich.iDeckBreite(xiZ)
            ' Only the first character of the record's course value goes into the table; the cache
            ' keeps the whole value.
            ptSandwich.tTabelle(lindex).sVerlauf = ptBtrsandwich.sVerlauf(xiZ)(0)
            SSGsand(SSGz.iSand).sVerlauf(lindex) = ptBtrsandwich.sVerlauf(xiZ)

            'Bis die Unimen das geaendert haben (od. nicht gemerkt haben!!)
            If ptSandwich.tTabelle(lindex).sVerlauf = StringTools.Chr(0) Then ptSandwich.tTabelle(lindex).sVerlauf = " "
            ' Chr(0) becomes a space. Any character other than B or H in either case also becomes
            ' a space, so the table holds only B, H, b, h or a space.
            If InStr("BH", StringTools.UCase(ptSandwich.tTabelle(lindex).sVerlauf.ToString)) = 0 Then ptSandwich.tTabelle(lindex).sVerlauf = " "

            ptSandwich.tTabelle(lindex).ePreis = ptBtrsandwich.ePreis(xiZ)
            SSGsand(SSGz.iSand).ePreis(lindex) = ptBtrsandwich.ePreis(xiZ)

        Next xiZ

        'Jetzige Zeile wird der Fehlermeldung zugewiesen!
        CSfehlerzeile = hFehlerZeileAlt
    End Sub

    ''' <summary>
    ''' Builds ptSandwich from cache entry piIdx without reading the file. It covers the header and
    ''' all ten rows in one pass, unlike GL1_SandwichFuellen, which works in two halves, and it
    ''' leaves sSkizze2 untouched.
    ''' </summary>
    Public Sub GL1_SandwichFuellenAusCache(ByVal piIdx As Integer, ByVal ptSandwich As Types.Sandwichdaten)
        'Jetzige Zeile wird der Fehlermeldung zugewiesen!
        Dim hFehlerZeileAlt As Integer = CSfehlerzeile
        CSfehlerzeile = klModulID + 7
        Dim x As Short

        ptSandwich.sFuellkz = StringTools.Chr(1)

        ptSandwich.tFuEin.sStandard = SSGsand(piIdx).sKurzBez

        ptSandwich.sBermodjn = "jjj"
        ptSandwich.iRabstufe = SSGsand(piIdx).iRabstufe

        'n3: 28.11.95
        ptSandwich.sSortkz = SSGsand(piIdx).sSortkz

        ptSandwich.eUgWert = SSGsand(piIdx).eUgWert
        ptSandwich.ePsiWert = SSGsand(piIdx).ePsiWert
        ptSandwich.tFuEin.sText(1) = SSGsand(piIdx).sBez

        ptSandwich.tVergleich.sText = ptSandwich.tFuEin.sText(1)
        If SSGsand(piIdx).iSkzNr > 0 Then
            ptSandwich.tFuEin.sSkizze = CStr(SSGsand(piIdx).iSkzNr)
        Else
            ptSandwich.tFuEin.sSkizze = " "
        End If

        ptSandwich.tVergleich.sSkizze = ptSandwich.tFuEin.sSkizze

        Call GL1_InitFuellungsEingabe(ptSandwich.tFuEin)

        ' Ten rows are always copied, whether or not the second record was found when the entry
        ' was cached.
        ptSandwich.iAnzTab = 10


        For x = 1 To 10
            ptSandwich.tTabelle(x).sArtikelNr = SSGsand(piIdx).sArtikelNr(x)
            ptSandwich.tTabelle(x).iStueck = SSGsand(piIdx).iStueck(x)
            ptSandwich.tTabelle(x).iDicke = SSGsand(piIdx).iDicke(x)
            ' As in GL1_SandwichFuellen, the thicknesses are added to the existing iGesDicke.
            ptSandwich.iGesDicke = ptSandwich.iGesDicke + ptSandwich.tTabelle(x).iDicke

            ptSandwich.tTabelle(x).lHoehe = CInt(StringTools.Val(SSGsand(piIdx).sKorrekturh(x)))
            ptSandwich.tTabelle(x).lBreite = CInt(StringTools.Val(SSGsand(piIdx).sKorrekturb(x)))
            ptSandwich.tTabelle(x).iDeckBreite = SSGsand(piIdx).iDeckBreite(x)
            ptSandwich.tTabelle(x).sVerlauf = SSGsand(piIdx).sVerlauf(x).ToString

            'Bis die Unimen das geaendert haben (od. nicht gemerkt haben!!)
            If ptSandwich.tTabelle(x).sVerlauf = StringTools.Chr(0) Then ptSandwich.tTabelle(x).sVerlauf = " "
            ' The cache keeps the raw course value, so the same B and H filter is applied again
            ' here.
            If InStr("BH", StringTools.UCase(ptSandwich.tTabelle(x).sVerlauf.ToString)) = 0 Then ptSandwich.tTabelle(x).sVerlauf = " "

            ptSandwich.tTabelle(x).ePreis = SSGsand(piIdx).ePreis(x)
        Next x

        'Jetzige Zeile wird der Fehlermeldung zugewiesen!
        CSfehlerzeile = hFehlerZeileAlt
    End Sub

    ''' <summary>
    ''' Writes a special glass into slot piIdxSonder (1 or 2) of ptStandard. Its texts sit at index
    ''' piIdxSonder+1 because text 1 belongs to the standard glass. With piModus other than 1 the
    ''' entered glass type is also set; with piModus 3 an existing user text is kept unless it is
    ''' blank.
    ''' </summary>
    Public Sub GL1_SonderFuellen(ByVal piModus As Integer, ByVal piIdxSonder As Integer, ByVal ptStandard As Types.StandardundSonderGlas, ByVal ptBtrSonder As Types.btrsonder)
        'Jetzige Zeile wird der Fehlermeldung zugewiesen!
        Dim hFehlerZeileAlt As Integer = CSfehlerzeile
        CSfehlerzeile = klModulID + 8


        ptStandard.sSonder(piIdxSonder) = ptBtrSonder.sKurzBez
        If piModus <> 1 Then
            ptStandard.tSond(piIdxSonder).sEinGlasArt = ptStandard.sSonder(piIdxSonder)
        End If
        ptStandard.tVergleich.sStrukSch(piIdxSonder) = ptBtrSonder.sStrukSch

        ptStandard.tVergleich.sText(piIdxSonder + 1) = ptBtrSonder.sBez
        If piModus <> 3 Then
            ptStandard.tFuEin.sText(piIdxSonder + 1) = ptBtrSonder.sBez
        Else
            ' A text that compares at or below a run of spaces of its own length counts as blank.
            ' This covers texts made only of spaces and the empty string.
            If ptStandard.tFuEin.sText(piIdxSonder + 1) <= Space(ptStandard.tFuEin.sText(piIdxSonder + 1).Length) Then
                ptStandard.tFuEin.sText(piIdxSonder + 1) = ptBtrSonder.sBez
            End If
        End If

        ptStandard.tSond(piIdxSonder).iDicke = ptBtrSonder.iDicke
        ptStandard.tSond(piIdxSonder).iMaxSzr = ptBtrSonder.iMaxSzr
        ptStandard.tSond(piIdxSonder).sStrukV = ptBtrSonder.sStrukV
        ptStandard.tSond(piIdxSonder).sStrukS = ptBtrSonder.sStrukS
        ptStandard.tSond(piIdxSonder).sStrukSch = ptBtrSonder.sStrukSch

        ' Replacing one standard thickness with the special glass thickness depends on the
        ' structure schemes, so it runs after tSond has been filled.
        Call GLAS_AbgleichDickeSonder(piIdxSonder, ptStandard.sStrukSch(piIdxSonder), ptStandard.tSond(piIdxSonder).sStrukSch, ptStandard)

        'n6: 08.12.95: Sortierkennzeichen Sonderglas
        If piIdxSonder = 1 And ptBtrSonder.sSortkz > " " Then
            ' Only slot 1, and only with a sort key above a space, overrides the standard glass
            ' sort key.
            ptStandard.sSortkz = ptBtrSonder.sSortkz
        End If

        'SP5: 15.01.96
        If xiProgramm = 2 Then
            ' Price fields are copied only in program 2.
            ptStandard.tSond(piIdxSonder).eProzI = ptBtrSonder.eProzI
            ptStandard.tSond(piIdxSonder).sPreisGrp = ptBtrSonder.sPreisGrp
            ptStandard.tSond(piIdxSonder).sProzDM = ptBtrSonder.sProzDM

            'n9: 30.09.99 Aufpreis fuer Sonderglas
            ptStandard.tSond(piIdxSonder).eAufPreis = ptBtrSonder.eAufPreis

            ptStandard.tSond(piIdxSonder).eMinKalkQm = ptBtrSonder.eMinKalkQm
            ' A value whose size is below 1e-10 is set to exactly 0, so later zero tests see 0.
            If Math.Abs(ptStandard.tSond(piIdxSonder).eMinKalkQm) < 0.0000000001 Then ptStandard.tSond(piIdxSonder).eMinKalkQm = 0.0
        End If


        'Jetzige Zeile wird der Fehlermeldung zugewiesen!
        CSfehlerzeile = hFehlerZeileAlt
    End Sub

    ''' <summary>
    ''' Finds or adds the criteria entry for a special glass by trimmed short name and returns its
    ''' index in piPruefIdx. An existing entry is returned as it is and is not refreshed from
    ''' ptBtrSonder.
    ''' </summary>
    Public Sub GL1_Sonderkriterien(ByVal ptBtrSonder As Types.btrsonder, ByRef piPruefIdx As Short)
        'Jetzige Zeile wird der Fehlermeldung zugewiesen!
        Dim hFehlerZeileAlt As Integer = CSfehlerzeile
        CSfehlerzeile = klModulID + 10

        Dim i As Short
        Dim sTemp As String = String.Empty

        sTemp = Trim(ptBtrSonder.sKurzBez.Value)

        ' A linear search where the first match wins. With BSzsopruef at 0 the loop is skipped and
        ' the entry is added.
        For i = 1 To BSzsopruef
            If Trim(BSsopruef(i).sKbez.Value) = sTemp Then
                piPruefIdx = i
                CSfehlerzeile = hFehlerZeileAlt
                Exit Sub
            End If
        Next i

        'Die Glasart wurde noch nie geprueft!!!
        BSzsopruef = BSzsopruef + 1
        ' The count is raised first so that the new last slot, BSzsopruef, receives the entry.
        ReDim Preserve BSsopruef(BSzsopruef)
        Utility.Initialize(BSsopruef)

        BSsopruef(BSzsopruef).sKbez = sTemp

        BSsopruef(BSzsopruef).tPruefKrit.iZulHoehe = ptBtrSonder.iZulHoehe
        BSsopruef(BSzsopruef).tPruefKrit.iZulBreite = ptBtrSonder.iZulBreite

        ' Special glass has two aspect-ratio values, which PRUEFE_SOND_Statik compares as a pair.
        For i = 1 To 2
            BSsopruef(BSzsopruef).tPruefKrit.iSverh(i) = ptBtrSonder.iSverh(i)
        Next i

        BSsopruef(BSzsopruef).tPruefKrit.iMaxSzr = ptBtrSonder.iMaxSzr
        BSsopruef(BSzsopruef).tPruefKrit.eOberfl = ptBtrSonder.eOberfl
        ' A follow-up name that sorts below six spaces is stored as a single space.
        ' PRUEFE_SOND_Glas trims that to empty, which ends the follow-up chain.
        If ptBtrSonder.sFolgeGlas < Space(6) Then
            BSsopruef(BSzsopruef).tPruefKrit.sFolgeGlas = " "
        Else
            BSsopruef(BSzsopruef).tPruefKrit.sFolgeGlas = ptBtrSonder.sFolgeGlas
        End If
        BSsopruef(BSzsopruef).tPruefKrit.sStrukSch = ptBtrSonder.sStrukSch
        BSsopruef(BSzsopruef).tPruefKrit.sStrukV = ptBtrSonder.sStrukV

        piPruefIdx = BSzsopruef

        'Jetzige Zeile wird der Fehlermeldung zugewiesen!
        CSfehlerzeile = hFehlerZeileAlt
    End Sub

    ''' <summary>
    ''' Fills the standard part of ptStandard from a btrstandard record, clears both special slots
    ''' and resets the entry fields. piModus other than 1 also records the entered glass type, and
    ''' price data is copied only in program 2.
    ''' </summary>
    Public Sub GL1_StandardFuellen(ByVal piModus As Integer, ByVal ptStandard As Types.StandardundSonderGlas, ByVal ptBtrStandard As Types.btrstandard)
        'Jetzige Zeile wird der Fehlermeldung zugewiesen!
        Dim hFehlerZeileAlt As Integer = CSfehlerzeile
        CSfehlerzeile = klModulID + 12

        Dim i As Short

        ' uni: 08.08.1996: unterscheidung standard oder sprossenSatz einfuegen!
        If ptBtrStandard.sFuellkz = "F" Then
            ' The record flag "F" is turned into Chr(4), and GL1_leseGlasart reports that as type
            ' 4; every other flag becomes Chr(0).
            ptStandard.sFuellkz = StringTools.Chr(4)
        Else
            ptStandard.sFuellkz = StringTools.Chr(0)
        End If

        ptStandard.tFuEin.sStandard = ptBtrStandard.sKurzBez
        ptStandard.tFuEin.sText(1) = ptBtrStandard.sBez
        ptStandard.sBermodjn = ptBtrStandard.sBermodjn
        ptStandard.sSortkz = ptBtrStandard.sSortkz

        If piModus <> 1 Then ptStandard.tStd.sEinGlasArt = ptStandard.tFuEin.sStandard
        If ptStandard.tFuEin.sText(1) <= Space(ptStandard.tFuEin.sText(1).Length) Then
            ptStandard.tFuEin.sText(1) = ptBtrStandard.sBez
        End If
        ptStandard.tVergleich.sText(1) = ptStandard.tFuEin.sText(1)
        If ptBtrStandard.iSkzNr > 0 Then
            ptStandard.tFuEin.sSkizze = CStr(ptBtrStandard.iSkzNr)
            ptStandard.tFuEin.sSkizze2 = CStr(ptBtrStandard.iSkzNr)
        Else
            ptStandard.tFuEin.sSkizze = " "
            ptStandard.tFuEin.sSkizze2 = " "
        End If
        ptStandard.tVergleich.sSkizze = ptStandard.tFuEin.sSkizze

        ' iAnzDicke ends at the highest index with a positive thickness. Thicknesses 4, 16, 4, 0,
        ' 0 give 3. If all five are 0, iAnzDicke keeps its earlier value.
        For i = 1 To 5
            ptStandard.iDicke(i) = ptBtrStandard.iDicke(i)
            ptStandard.tVergleich.iDicke(i) = ptStandard.iDicke(i)
            'KM: 07.11.95  Änderung der Anzahl der moeglichen Dicken
            If ptStandard.iDicke(i) > 0 Then ptStandard.iAnzDicke = i
        Next i

        ptStandard.tStd.sKombi = ptBtrStandard.sKombi
        ptStandard.tStd.iGewicht = ptBtrStandard.iGewicht

        'SP5: 14.01.96
        If xiProgramm = 2 Then
            ptStandard.tStd.iRabstufe = ptBtrStandard.iRabstufe
            ptStandard.tStd.iRaster = ptBtrStandard.iRaster

            ptStandard.tStd.sArithm(1) = ptBtrStandard.sArithm(1)
            ptStandard.tStd.sArithm(2) = ptBtrStandard.sArithm(2)

            ptStandard.tStd.eMehrPrLzr1 = ptBtrStandard.eMehrPrLzr1
            ptStandard.tStd.iVglmmLzr1 = ptBtrStandard.iVglmmLzr1
            ptStandard.tStd.eMehrPrLzr2 = ptBtrStandard.eMehrPrLzr2
            ptStandard.tStd.iVglmmLzr2 = ptBtrStandard.iVglmmLzr2
            ' The two surcharge pairs are ordered so that Lzr1 has the smaller comparison size.
            ' Comparison sizes of 20 and 12 are swapped together with their prices, leaving 12 in
            ' Lzr1.
            If ptStandard.tStd.iVglmmLzr1 > ptStandard.tStd.iVglmmLzr2 Then
                Swap(ptStandard.tStd.eMehrPrLzr1, ptStandard.tStd.eMehrPrLzr2)
                Swap(ptStandard.tStd.iVglmmLzr1, ptStandard.tStd.iVglmmLzr2)
            End If

            ptStandard.tStd.eMehrPr3f = ptBtrStandard.eMehrPr3f
            ptStandard.tStd.eMehrPrUV = ptBtrStandard.eMehrPrUV

            'CP: 14.03.96
            ptStandard.tStd.iPrBerArt = ptBtrStandard.iPrBerArt

            'CP: 22.10.96
            ptStandard.tStd.ePrFuel = ptBtrStandard.ePrFuel
            ptStandard.tStd.eMindMass = ptBtrStandard.eMindMass

            'SP2: 02.02.99: Mindestmaß für KalkMass
            ptStandard.tStd.iMinKalkMass = ptBtrStandard.iZulBrei(1)
            ' iZulBrei(1) is reused as the minimum calculation measure. A value equal to the Int16
            ' that StringTools.GetInt16 reads from two spaces is set to 0.
            If ptStandard.tStd.iMinKalkMass = StringTools.GetInt16("  ") Then ptStandard.tStd.iMinKalkMass = 0

            'n9: 16.02.99
            ptStandard.tStd.eMinKalkQm = ptBtrStandard.eMinKalkQm
            If Math.Abs(ptStandard.tStd.eMinKalkQm) < 0.0000000001 Then ptStandard.tStd.eMinKalkQm = 0.0
        End If

        'n2: 04.05.2005: HL-Waerme
        ptStandard.tStd.eUgWert = ptBtrStandard.eUgWert
        ptStandard.tStd.ePsiWert = ptBtrStandard.ePsiWert

        ' The entry fields are reset after sText(1) and the sketches are set, which survive the
        ' reset.
        Call GL1_InitFuellungsEingabe(ptStandard.tFuEin)

        ptStandard.tSprosse.sSprKosten = " "
        ptStandard.tSprosse.sSprModus = " "
        ptStandard.tSprosse.sSprModell = " "

        ' Both special slots and their entered types are emptied. A structure scheme at or below a
        ' space becomes an empty string.
        For i = 1 To 2
            ptStandard.sSonder(i) = " "
            ptStandard.tSond(i).sEinGlasArt = " "
            If ptStandard.sStrukSch(i) <= " " Then
                ptStandard.sStrukSch(i) = String.Empty
            End If
        Next i

        ' Only the comparison texts of the two special slots (2 and 3) are reset; text 1 was set
        ' above.
        For i = 2 To 3
            ptStandard.tVergleich.sText(i) = " "
        Next i

        'Jetzige Zeile wird der Fehlermeldung zugewiesen!
        CSfehlerzeile = hFehlerZeileAlt
    End Sub

    ''' <summary>
    ''' Finds or adds the criteria entry for a standard glass by trimmed short name and returns its
    ''' index in piPruefIdx. An existing entry wins and is not updated from the record.
    ''' </summary>
    Public Sub GL1_Standardkriterien(ByVal ptBtrStandard As Types.btrstandard, ByRef piPruefIdx As Short)
        'Jetzige Zeile wird der Fehlermeldung zugewiesen!
        Dim hFehlerZeileAlt As Integer = CSfehlerzeile
        CSfehlerzeile = klModulID + 14

        Dim i As Short
        Dim sTemp As String = String.Empty

        sTemp = Trim(ptBtrStandard.sKurzBez.Value)

        For i = 1 To BSzstdpruef
            If Trim(BSstdpruef(i).sKbez) = sTemp Then
                piPruefIdx = i
                CSfehlerzeile = hFehlerZeileAlt
                Exit Sub
            End If
        Next i

        'Die Glasart wurde noch nie geprueft!
        BSzstdpruef = BSzstdpruef + 1
        ReDim Preserve BSstdpruef(BSzstdpruef)
        Utility.Initialize(BSstdpruef)
        BSstdpruef(BSzstdpruef).sKbez = sTemp

        BSstdpruef(BSzstdpruef).tPruefKrit.sKombi = ptBtrStandard.sKombi
        ' Height limits come from iZulHoeh(1) and iZulHoeh(2). The width minimum comes from
        ' iMinZulBreite and the maximum from iZulBrei(2), because iZulBrei(1) serves as the
        ' minimum calculation measure in GL1_StandardFuellen.
        BSstdpruef(BSzstdpruef).tPruefKrit.iZulHoehe(1) = ptBtrStandard.iZulHoeh(1)
        BSstdpruef(BSzstdpruef).tPruefKrit.iZulHoehe(2) = ptBtrStandard.iZulHoeh(2)
        BSstdpruef(BSzstdpruef).tPruefKrit.iZulBreite(1) = ptBtrStandard.iMinZulBreite
        BSstdpruef(BSzstdpruef).tPruefKrit.iZulBreite(2) = ptBtrStandard.iZulBrei(2)

        ' Four ratio values form two pairs, (1,2) and (3,4). PRUEFE_STD_Statik chooses the pair
        ' from iKante.
        For i = 1 To 4
            BSstdpruef(BSzstdpruef).tPruefKrit.iSverh(i) = ptBtrStandard.iSverh(i)
        Next i

        BSstdpruef(BSzstdpruef).tPruefKrit.iKante = ptBtrStandard.iKante
        BSstdpruef(BSzstdpruef).tPruefKrit.eOberfl = ptBtrStandard.eOberfl
        BSstdpruef(BSzstdpruef).tPruefKrit.sFolgeglas = ptBtrStandard.sFolgeGlas.Value

        piPruefIdx = BSzstdpruef

        'Jetzige Zeile wird der Fehlermeldung zugewiesen!
        CSfehlerzeile = hFehlerZeileAlt
    End Sub

    ''' <summary>
    ''' Merges a newly read glass (the G arguments) into the current glass. piGlasTyp selects how to
    ''' merge: 1 or 4 for a standard change, 2 for the current sandwich, 3 for a special slot.
    ''' piGlasTypG is the type of the new glass. piModus 1 keeps values the user entered. Errors are
    ''' returned in piFehler, and in program 2 a rejected combination raises error 208.
    ''' </summary>
    Public Sub GLAS_Abgleich(ByRef piModus As Short, ByRef piIdxSonder As Short, ByRef piGlasTyp As Short, ByRef ptStandard As Types.StandardundSonderGlas, ByRef ptSandwich As Types.Sandwichdaten, ByRef piGlasTypG As Short, ByRef ptStandardG As Types.StandardundSonderGlas, ByRef ptSandwichG As Types.Sandwichdaten, ByRef piFehler As Short)
        'Jetzige Zeile wird der Fehlermeldung zugewiesen!
        Dim hFehlerZeileAlt As Integer = CSfehlerzeile
        CSfehlerzeile = klModulID + 16

        'Prozedur vergleicht das ermittelte Element mit dem BES -Element.
        'Es wird derm.Fehler ausgeloest falls Unterschiede auftreten
        'Die BTR-Variable wird neu in BES uebertragen

        Dim piSFlg As Short
        Dim LIndex As Short
        Dim piNeueDicke As Short

        Select Case piGlasTyp
            Case 1, 4
                Select Case piGlasTypG
                    Case 1, 4
                        For LIndex = 1 To 2 'Achtung: Änderung!!!
                            ' piSFlg collects a bit for each used special slot: slot 1 adds 1 and
                            ' slot 2 adds 2, so both slots give 3. A slot counts as used when its
                            ' name or entered type sorts above six spaces.
                            If ptStandard.sSonder(LIndex) > Space(6) Or ptStandard.tSond(LIndex).sEinGlasArt > Space(6) Then piSFlg = piSFlg Or LIndex
                            ptStandardG.sStrukSch(LIndex) = ptStandard.sStrukSch(LIndex)
                        Next LIndex

                        If piSFlg > 0 Then 'Sonderglas im einzufuegenden Standardglas enthalten!
                            ' ALLG_angeXt decides from the new glass's combination value whether
                            ' special glasses may be carried over.
                            If ALLG_angeXt(ptStandardG.tStd.sKombi) Then 'Abgleich mit BTR ist in Ordnung!
                                ' The new standard needs at least piSFlg thicknesses: only slot 2
                                ' in use (2) with a single thickness fails, and both slots (3)
                                ' need three. Mode 1 reports 5014 and other modes 5006.
                                If ptStandardG.iAnzDicke < piSFlg Then 'einzufuegende Standardglas ergibt keine 1.Seitenscheibe
                                    '+ bei Sonder notwendig --> Fehler!!!
                                    If piModus = 1 Then
                                        piFehler = 5014
                                    Else
                                        piFehler = 5006
                                    End If
                                Else
                                    ' Each used slot is copied with its texts and its thickness
                                    ' replacement. The change bit of a slot is &H10 for slot 1 and
                                    ' &H20 for slot 2 (LIndex times &H10) and is carried over when
                                    ' it is set.
                                    For LIndex = 1 To 2
                                        If (piSFlg And LIndex) > 0 Then
                                            ptStandardG.sSonder(LIndex) = ptStandard.sSonder(LIndex)
                                            ptStandardG.tSond(LIndex) = ptStandard.tSond(LIndex).Clone
                                            Call GLAS_AbgleichDickeSonder(LIndex, ptStandardG.sStrukSch(LIndex), ptStandardG.tSond(LIndex).sStrukSch, ptStandardG)
                                            ptStandardG.tFuEin.sText(LIndex + 1) = ptStandard.tFuEin.sText(LIndex + 1)
                                            If (Asc_C(ptStandard.tFuEin.sChByte) And LIndex * &H10S) > 0 Then
                                                Call ALLG_SetzeBit(ptStandardG.tFuEin.sChByte, LIndex * &H10S, 1)
                                            End If
                                        ElseIf (Asc_C(ptStandard.tFuEin.sChByte) And LIndex * &H10S) > 0 Then
                                            ptStandardG.tFuEin.sText(LIndex + 1) = ptStandard.tFuEin.sText(LIndex + 1)
                                            Call ALLG_SetzeBit(ptStandardG.tFuEin.sChByte, LIndex * &H10S, 1)
                                        End If
                                    Next LIndex
                                End If
                            Else
                                ' The combination rejects special glass: mode 1 reports 5013 and
                                ' other modes 5005. In program 2 the error is recorded and
                                ' run-time error 208 is raised.
                                If piModus = 1 Then piFehler = 5013 Else piFehler = 5005
                                If xiProgramm = 2 Then
                                    Call ALLG_FEHL_aufnehmen(2, 410, 0, ptStandardG.tFuEin.sStandard.Value, piFehler, False)
                                    Err.Raise(208)
                                End If
                            End If
                        Else
                            ' Without special glasses only the manually changed slot texts and
                            ' their bits carry over.
                            For LIndex = 1 To 2 'Sonderwerte uebernehmen
                                If (Asc_C(ptStandard.tFuEin.sChByte) And LIndex * &H10S) > 0 Then
                                    ptStandardG.tFuEin.sText(LIndex + 1) = ptStandard.tFuEin.sText(LIndex + 1)
                                    Call ALLG_SetzeBit(ptStandardG.tFuEin.sChByte, LIndex * &H10S, 1)
                                End If
                            Next LIndex
                        End If
                        ' Manual changes to the model, place, sketch, cost and mode move to the
                        ' new glass before it replaces the current one.
                        Call GLAS_AbgleichAenderung(piModus, ptStandard.tFuEin, ptStandardG.tFuEin)
                        ptStandardG.tSprosse = ptStandard.tSprosse.Clone
                        If piModus = 1 Then ptStandardG.tStd.sEinGlasArt = ptStandard.tStd.sEinGlasArt
                        ' The merged new standard becomes the current glass, keeping the current
                        ' glazing-bar data and, in mode 1, the entered glass type.
                        ptStandard = ptStandardG.Clone

                    Case 2
                        ' A sandwich replaces a standard only in mode 0; in any other mode the
                        ' change is refused with 5015.
                        If piModus = 0 Then
                            ptSandwich = ptSandwichG
                        Else
                            piFehler = 5015
                        End If
                End Select

            Case 2
                Select Case piGlasTypG
                    Case 1, 4
                        ' For a current sandwich, a new standard is taken only in mode 0. A new
                        ' sandwich is always taken after the manual changes have been carried
                        ' over.
                        If piModus = 0 Then ptStandard = ptStandardG.Clone
                    Case 2
                        Call GLAS_AbgleichAenderung(piModus, ptSandwich.tFuEin, ptSandwichG.tFuEin)
                        ptSandwich = ptSandwichG.Clone
                End Select

            Case 3
                'n6: 08.12.95: Sortierkennzeichen Sonderglas
                If piIdxSonder = 1 And ptStandardG.sSortkz > " " Then
                    ' As in GL1_SonderFuellen, only slot 1 with a non-blank sort key changes the
                    ' standard sort key.
                    ptStandard.sSortkz = ptStandardG.sSortkz
                End If

                'Geaenderte Sonderglasart kopieren
                ptStandard.sSonder(piIdxSonder) = ptStandardG.sSonder(piIdxSonder)
                ptStandard.tFuEin.sText(piIdxSonder + 1) = ptStandardG.tFuEin.sText(piIdxSonder + 1)
                ptStandard.tVergleich.sText(piIdxSonder + 1) = ptStandardG.tVergleich.sText(piIdxSonder + 1)
                ptStandard.tVergleich.sStrukSch(piIdxSonder) = ptStandardG.tVergleich.sStrukSch(piIdxSonder)

                ' The thickness that the old special glass had replaced is first restored from the
                ' comparison copy in tVergleich.
                piNeueDicke = ptStandard.tSond(piIdxSonder).iErsetzt
                If piNeueDicke > 0 Then ptStandard.iDicke(piNeueDicke) = ptStandard.tVergleich.iDicke(piNeueDicke)


                ' In mode 1 the entered type of the old slot is moved to the new record so that it
                ' survives the copy below.
                If piModus = 1 Then ptStandardG.tSond(piIdxSonder).sEinGlasArt = ptStandard.tSond(piIdxSonder).sEinGlasArt
                ' For slot 2 the old iErsetzt is kept across the copy, so the thickness it points
                ' at is restored again below.
                If piIdxSonder = 2 Then piNeueDicke = ptStandard.tSond(piIdxSonder).iErsetzt
                ptStandard.tSond(piIdxSonder) = ptStandardG.tSond(piIdxSonder).Clone
                If piIdxSonder = 2 Then ptStandard.tSond(piIdxSonder).iErsetzt = piNeueDicke

                ' The slot's change bit is cleared, because its text now comes from the new glass.
                Call ALLG_SetzeBit(ptStandard.tFuEin.sChByte, piIdxSonder * &H10S, 0)

                piNeueDicke = ptStandard.tSond(piIdxSonder).iErsetzt
                If piNeueDicke > 0 Then ptStandard.iDicke(piNeueDicke) = ptStandard.tVergleich.iDicke(piNeueDicke)

                ' The replaced thickness is worked out again for the new special glass.
                Call GLAS_AbgleichDickeSonder(piIdxSonder, ptStandard.sStrukSch(piIdxSonder), ptStandard.tSond(piIdxSonder).sStrukSch, ptStandard)
                ' Slot 2's choice depends on tSond(1).iErsetzt, so changing slot 1 restores slot
                ' 2's thickness and works it out again.
                If piIdxSonder = 1 Then
                    piNeueDicke = ptStandard.tSond(2).iErsetzt
                    If piNeueDicke > 0 Then
                        ptStandard.iDicke(piNeueDicke) = ptStandard.tVergleich.iDicke(piNeueDicke)
                        Call GLAS_AbgleichDickeSonder(2, ptStandard.sStrukSch(2), ptStandard.tSond(2).sStrukSch, ptStandard)
                    End If
                End If
        End Select

        'Jetzige Zeile wird der Fehlermeldung zugewiesen!
        CSfehlerzeile = hFehlerZeileAlt
    End Sub

    ''' <summary>
    ''' Carries manual changes from the current entry ptFuEin to the new entry ptFuEinG. The model
    ''' and place always move. The sketches move only when the new one is blank and bit 4 is set. In
    ''' mode 1, cost (bit 1) and mode (bit 2) move when their bits are set, and every moved value
    ''' sets the same bit on the new entry.
    ''' </summary>
    Public Sub GLAS_AbgleichAenderung(ByVal piModus As Integer, ByVal ptFuEin As Types.FuellungsEingabe, ByVal ptFuEinG As Types.FuellungsEingabe)
        'Jetzige Zeile wird der Fehlermeldung zugewiesen!
        Dim hFehlerZeileAlt As Integer = CSfehlerzeile
        'aendert Standardfuellungseingabe nach mGrid
        CSfehlerzeile = klModulID + 18
        '-------------------------------------------

        ptFuEinG.sModell = ptFuEin.sModell
        ptFuEinG.sVerglOrt = ptFuEin.sVerglOrt

        If Trim(ptFuEinG.sSkizze.Value) = String.Empty AndAlso (Asc_C(ptFuEin.sChByte) And &H4S) = &H4S Then
            ptFuEinG.sSkizze = ptFuEin.sSkizze
            Call ALLG_SetzeBit(ptFuEinG.sChByte, &H4S, 1)
        End If

        ' The second sketch follows the same rule and shares bit 4 with the first.
        If Trim(ptFuEinG.sSkizze2.Value) = String.Empty AndAlso (Asc_C(ptFuEin.sChByte) And &H4S) = &H4S Then
            ptFuEinG.sSkizze2 = ptFuEin.sSkizze2
            Call ALLG_SetzeBit(ptFuEinG.sChByte, &H4S, 1)
        End If

        If piModus = 1 Then

            If (Asc_C(ptFuEin.sChByte) And &H1S) = &H1S Then
                ptFuEinG.sKosten = ptFuEin.sKosten
                Call ALLG_SetzeBit(ptFuEinG.sChByte, &H1S, 1)
            End If

            If (Asc_C(ptFuEin.sChByte) And &H2S) = &H2S Then
                ptFuEinG.sModus = ptFuEin.sModus
                Call ALLG_SetzeBit(ptFuEinG.sChByte, &H2S, 1)
            End If

        End If
        'Jetzige Zeile wird der Fehlermeldung zugewiesen!
        '-------------------------------------------
        CSfehlerzeile = hFehlerZeileAlt
    End Sub

    ''' <summary>
    ''' Chooses which standard thickness index (1, 3 or 5) the special glass in slot piIdxSonder
    ''' replaces, puts the old thickness back and writes the special glass thickness there. Slot 2
    ''' is chosen relative to slot 1's choice, so slot 1 must be settled first.
    ''' </summary>
    Public Sub GLAS_AbgleichDickeSonder(ByVal piIdxSonder As Integer, ByVal psEinStrukSch As String, ByVal psStrukSch As String, ByVal ptStandard As Types.StandardundSonderGlas)

        'Tauscht die Standarddicke nach Sonderglas-Prüfung um.
        '-----------------------------------------------------
        Dim piNeueDicke As Short
        'Jetzige Zeile wird der Fehlermeldung zugewiesen!
        Dim hFehlerZeileAlt As Integer = CSfehlerzeile
        CSfehlerzeile = klModulID + 20

        '-----------------------------------------------------

        Dim bGleich As Boolean
        Dim sSlp As String = String.Empty

        ' For slot 1 the entered scheme is used when it is found in "AIM", and otherwise the
        ' record's scheme.
        If piIdxSonder = 1 Then
            If InStr("AIM", psEinStrukSch) > 0 Then
                sSlp = psEinStrukSch
            Else
                sSlp = psStrukSch
            End If
            Select Case StringTools.UCase(sSlp)
                Case "M"
                    If ptStandard.iAnzDicke < 3 Then
                        piNeueDicke = 1
                    Else
                        piNeueDicke = 3
                    End If
                Case "I"
                    If ptStandard.iAnzDicke < 3 Then
                        piNeueDicke = 1
                    ElseIf ptStandard.iAnzDicke < 5 Then
                        piNeueDicke = 3
                    Else
                        piNeueDicke = 5
                    End If
                Case "A", "X"
                    piNeueDicke = 1
                Case Else
                    piNeueDicke = 1
            End Select
        Else

            bGleich = True
            If InStr("AIM", psEinStrukSch) > 0 Then
                sSlp = psEinStrukSch
                Select Case StringTools.UCase(sSlp)
                    Case "M"
                        If ptStandard.iAnzDicke < 3 Then
                            piNeueDicke = 1
                        Else
                            piNeueDicke = 3
                        End If
                    Case "I"
                        If ptStandard.iAnzDicke < 3 Then
                            piNeueDicke = 1
                        ElseIf ptStandard.iAnzDicke < 5 Then
                            piNeueDicke = 3
                        Else
                            piNeueDicke = 5
                        End If
                    Case "A", "X"
                        piNeueDicke = 1
                    Case Else
                        piNeueDicke = 1
                End Select
                If piNeueDicke <> ptStandard.tSond(1).iErsetzt Then
                    bGleich = False
                End If
            End If

            ' When slot 1 is at 1, slot 2 takes the last thickness; when slot 1 is at 3, slot 2
            ' takes 5 if there are more than three thicknesses and 1 otherwise; when slot 1 is at
            ' the last index, slot 2 takes 1. The cases are tried in order, so with three
            ' thicknesses and slot 1 at 3 the result is 1.
            If bGleich Then
                Select Case ptStandard.tSond(1).iErsetzt
                    Case 1
                        piNeueDicke = ptStandard.iAnzDicke
                    Case 3
                        If ptStandard.iAnzDicke > 3 Then
                            piNeueDicke = 5
                        Else
                            piNeueDicke = 1
                        End If
                    Case ptStandard.iAnzDicke
                        piNeueDicke = 1
                End Select
            End If
        End If

        ' If the slot had replaced a different index before, that thickness is restored from
        ' tVergleich before the new one is overwritten.
        If ptStandard.tSond(piIdxSonder).iErsetzt > 0 And ptStandard.tSond(piIdxSonder).iErsetzt <> piNeueDicke _
            Then
            ptStandard.iDicke(ptStandard.tSond(piIdxSonder).iErsetzt) = ptStandard.tVergleich.iDicke(ptStandard.tSond(piIdxSonder).iErsetzt)
        End If

        ptStandard.tSond(piIdxSonder).iErsetzt = piNeueDicke
        ' Example: slot 1 with scheme M and three thicknesses sets iErsetzt to 3 and iDicke(3) to
        ' the special glass thickness.
        ptStandard.iDicke(piNeueDicke) = ptStandard.tSond(piIdxSonder).iDicke

        'Jetzige Zeile wird der Fehlermeldung zugewiesen!
        CSfehlerzeile = hFehlerZeileAlt
    End Sub

    ''' <summary>
    ''' Checks special glass slot piIdxSonder against its criteria and follows the follow-up chain
    ''' while the static check fails. When a follow-up passes, it is merged into ptStandard as type
    ''' 3. Errors are recorded per glass in program 1; in other programs any error raises 208.
    ''' </summary>
    Public Sub PRUEFE_SOND_Glas(ByRef piGlasNr As Short, ByRef piIdxSonder As Short, ByRef psGlasArt As String, ByRef peGlasBreite As Single, ByRef peGlasHoehe As Single, ByRef ptStandard As Types.StandardundSonderGlas, ByRef psFolgeGlasArt As String, ByRef piFehler As Short)

        'Prüft Sonderglas gegen Vorgaben gemaess BTR
        '-------------------------------------------
        'Parameterliste:
        '1: piGlasNr:           Nummer des Glases in der Bestellung.
        '2: piIdxSonder:        Index gewuenschtes Sonderglas in der Sonderglasliste des Glases.
        '3: psGlasArt:          gewuenschte Glasart.
        '4: peGlasBreite:       Glasbreite.
        '5: peGlasHoehe:        Glashöhe.
        '6: ptStandard:         Standarddatensatz des Glases.
        '7: psFolgeGlasArt:     Zeiger auf die Zeichenkette mit der Glasart, die gemaess der
        '                       Sonderglaspruefung als Folgeglasart einzuspielen ist.
        '8: piFehler:           Fehlermeldung.
        'Ergebnis:  -


        'Jetzige Zeile wird der Fehlermeldung zugewiesen!
        Dim hFehlerZeileAlt As Integer = CSfehlerzeile
        CSfehlerzeile = klModulID + 22


        'uni: 08.08.1996: Folgeglas auch bei rechter Seite unterstuezen
        Dim vergleich As String = ptStandard.tVergleich.sText(piIdxSonder + 1).Value

        'Zunaechst Pruefkriterien holen
        Dim pbGelesen As Boolean
        Dim pbFolgeGlas As Boolean
        Dim piIdxBtr As Short
        Dim piGlasTyp As Short
        Dim piGlasTypG As Short

        Dim sSGlas As String = String.Empty
        Dim sGlas As String = String.Empty
        Dim sOrgText As String = String.Empty
        ' The array has slots 0 and 1; only slot 1 is used by the criteria routines.
        Dim ptPruefKritSonder(1) As Types.Tsonderkriterien
        Call Utility.Initialize(ptPruefKritSonder)
        Dim ptStandardG As New Types.StandardundSonderGlas
        Dim ptSandwich As New Types.Sandwichdaten
        Dim ptSandwichG As New Types.Sandwichdaten

        Dim iAddDicke As Short
        ' Dicken picks the update bit of the slot in BSglasupd(piGlasNr).kz: 32 for slot 1 and 64
        ' for slot 2. Index 0 is not used.
        Dim Dicken() As Short = {0, 32, 64}


        sGlas = Trim(psGlasArt)
        ' Names are wrapped in Chr(1) so that a name contained in another name, such as "ESG" in
        ' "ESG2", is not taken as a repeat. After A and B the chain holds Chr(1)A Chr(1) Chr(1)B
        ' Chr(1).
        sOrgText = StringTools.Chr(1) & sGlas & StringTools.Chr(1)

        Do
            ' Each round starts clean, so piFehler at loop exit belongs to the last glass checked.
            piFehler = 0

            'Gibt es bereits Pruefkriterien oder nicht ?
            Call PRUEFE_SOND_HolePruefKriterien(piIdxSonder, pbGelesen, sGlas, ptPruefKritSonder, ptStandardG, ptSandwichG, piFehler)
            ' A read error ends the chain and keeps the read error.
            If piFehler > 0 Then
                Exit Do
            End If

            'Statikpruefung durchfuehren
            Call PRUEFE_SOND_Statik(peGlasBreite, peGlasHoehe, ptStandard.iDicke, ptPruefKritSonder, piFehler)
            ' A static result of 0 or below passes and ends the loop with the current name.
            If piFehler <= 0 Then
                Exit Do
            End If

            'Testen auf Folgeglasart
            pbFolgeGlas = True
            ' As in PRUEFE_STD_Glas, the follow-up goes into sSGlas first, so an empty
            ' follow-up leaves sGlas naming the last glass checked.
            sSGlas = Trim(ptPruefKritSonder(1).sFolgeGlas.Value)

            ' The follow-up name goes into sSGlas first, so when none is named sGlas still names
            ' the last glass checked and the static error stays.
            If Trim(sSGlas) = String.Empty Then Exit Do
            sGlas = sSGlas

            'Sitzt dieses Glas bereits in der Glas#Kette? Moeglicherweise handelt es sich
            'um eine Endlosschleife
            'Wenn Chr(1) & sGlas & Chr(1) in sOrgText vorkommt: Tschuess!

            If InStr(sOrgText, StringTools.Chr(1) & sGlas & StringTools.Chr(1)) > 0 Then
                ' A name already in the chain is recorded as error 5018 and ends the loop. The
                ' last static error remains in piFehler.
                Call ALLG_FEHL_aufnehmen(4, 8002, 19, psGlasArt, 5018, False)
                Exit Do
            End If

            'ansonsten nochmal los und Glaskette darf ruhig wachsen!
            sOrgText = sOrgText & StringTools.Chr(1) & sGlas & StringTools.Chr(1)
        Loop

        ' The caller receives the last name checked, whether it passed or not.
        psFolgeGlasArt = sGlas

        csanzeige = sGlas & " " & csanzeige


        ' Merging happens only when a follow-up was needed and the last one passed. ptStandardG
        ' then holds the glass last read by PRUEFE_SOND_HolePruefKriterien.
        If piFehler = 0 And pbFolgeGlas Then
            If pbGelesen = False Then
                'Folgeglasart holen
                Call GL1_leseGlasart(1, "g", piIdxSonder, sGlas, piGlasTyp, piGlasTypG, ptStandardG, ptSandwichG, piFehler)
            End If
            ' Type 3 makes GLAS_Abgleich swap only slot piIdxSonder and its thicknesses.
            If piFehler = 0 Then Call GLAS_Abgleich(1, piIdxSonder, 3, ptStandard, ptSandwich, piGlasTyp, ptStandardG, ptSandwichG, piFehler)
        Else

            'Holen der ursprpnglichen Beschriftung aus vergleich!
            ptStandard.tVergleich.sText(piIdxSonder + 1) = vergleich
        End If


        ' csanzeige ist im Abgrenzer zwischen den Texten = ptStandard.tFuEin.sText
        'Änderung 27.06.94
        '----------------------------------------------------------------------

        If ptStandard.tFuEin.sText(piIdxSonder + 1) <= Space(ptStandard.tFuEin.sText(piIdxSonder + 1).Length) Then

            ' A blank slot text is filled from the new glass.
            ptStandard.tFuEin.sText(piIdxSonder + 1) = ptStandardG.tFuEin.sText(piIdxSonder + 1)
        End If

        If xiProgramm = 1 Then
            'CS: 30.07.2004: Bei Änderungserfassung n#e Dickentabelle zurücksetzen!
            '-------------------------------------------------------------------
            iAddDicke = Dicken(piIdxSonder)
            ' The slot's update bit is cleared first and set again only when the error belongs to
            ' the glass itself (104 or above 1000).
            Call ALLG_SetzeBit(BSglasupd(piGlasNr).kz, iAddDicke, 0)

            'CP: 19.05.1997: Fehleraufnahme bei Manuellem Eingriff
            Call ALLG_FEHL_KlassNr_GLAS(piIdxBtr, (Asc_C(BSglas(piGlasNr).kz) And &H40S), 81 + piIdxSonder)
            ' Earlier errors of this glass are deleted with the class worked out just before, 82
            ' for slot 1 and 83 for slot 2 (81 plus the slot), so that only the current result
            ' remains.
            Call ALLG_FEHL_loeschen(3, piIdxBtr, piIdxBtr, piGlasNr, 0)

            If piFehler = 104 Or piFehler > 1000 Then
                ' A 104 reached through a follow-up also records 5017 naming that follow-up. Other
                ' positive codes such as 108 go to the general list.
                If piFehler = 104 And pbFolgeGlas Then Call ALLG_FEHL_aufnehmen(4, 8002, 19, sGlas, 5017, False)
                Call ALLG_SetzeBit(BSglasupd(piGlasNr).kz, iAddDicke, 1)
                Call ALLG_FEHL_aufnehmen(1, piIdxBtr, piGlasNr, csanzeige, piFehler, False)
            ElseIf piFehler > 0 Then
                Call ALLG_FEHL_aufnehmen(2, 8002, 19, csanzeige, piFehler, False)
            End If
        Else
            ' Outside program 1 any error is recorded and run-time error 208 is raised, which
            ' leaves the method at this point.
            If piFehler > 0 Then
                Call ALLG_FEHL_aufnehmen(2, 410, 0, csanzeige, piFehler, False)
                Err.Raise(208)
            End If
        End If


        'Jetzige Zeile wird der Fehlermeldung zugewiesen!
        CSfehlerzeile = hFehlerZeileAlt
    End Sub

    ''' <summary>
    ''' Fetches the special glass criteria by reading the glass through GL1_leseGlasart, which
    ''' serves cached names from SSGso, and copies the BSsopruef entry at the index it returns.
    ''' pbGelesen is only ever set to True here, never back to False.
    ''' </summary>
    Public Sub PRUEFE_SOND_HolePruefKriterien(ByRef piIdxSonder As Short, ByRef pbGelesen As Boolean, ByRef psKurzbez As String, ByRef ptPruefKritSonder() As Types.Tsonderkriterien, ByRef ptStandard As Types.StandardundSonderGlas, ByRef ptSandwich As Types.Sandwichdaten, ByRef piFehler As Short)
        'Holt die Pruefkriterien gemaess BTR

        'Jetzige Zeile wird der Fehlermeldung zugewiesen!
        Dim hFehlerZeileAlt As Integer = CSfehlerzeile
        CSfehlerzeile = klModulID + 24

        'Parameterliste:
        '1: piIdxSonder:        Index gewuenschtes Sonderglas in der Sonderglasliste des Glases.
        '2: pbGelesen:          Flag, ob Pruefkriterien gelesen wurden. Wenn True, wurden Kriterien
        '                       gemaess Glasart gelesen (man kann sich stattdessen den Zugriff auf die
        '                       BTR-Datei sparen).
        '3: psKurzbez:          Kurzbezeichnung der Glasart.
        '4: ptPruefKritSonder:  Sonderkriterien als Zeiger, 1: Pruefkriterien, 2: Sprossenkriterien.
        '5: ptStandard:         Standarddatensatz des Glases.
        '6: ptSandwich:          Sandwichdatensatz des Glases.
        '7: piFehler:           Fehlermeldung.
        'Ergebnis:
        ' Unterfunktionen:

        Dim xiIdxBtr As Short
        Dim xiGlasTyp As Short

        ' Mode 1 is passed, so the read leaves the entered glass type of the slot unchanged.
        Call GL1_leseGlasart(1, "g", piIdxSonder, psKurzbez, xiGlasTyp, xiIdxBtr, ptStandard, ptSandwich, piFehler)

        If piFehler = 0 Then
            pbGelesen = True
            ptPruefKritSonder(1) = BSsopruef(xiIdxBtr).tPruefKrit.Clone
        End If

        'Jetzige Zeile wird der Fehlermeldung zugewiesen!
        CSfehlerzeile = hFehlerZeileAlt
    End Sub

    ''' <summary>
    ''' Checks width, height, aspect ratio, area and maximum gap of a special glass against the
    ''' criteria in slot 1. The first failing check sets piFehler (5008 to 5012), fills the error
    ''' values and returns; the gap check is last.
    ''' </summary>
    Public Sub PRUEFE_SOND_Statik(ByRef peBreite As Single, ByRef peHoehe As Single, ByRef piDicke() As Short, ByRef ptPruefKritSonder() As Types.Tsonderkriterien, ByRef piFehler As Short)
        'Führt statische Prüfungen von Breite, Höhe, soweit möglich Seitenverhaeltnis,
        'Dicke und Grösse, sofern möglich, durch.

        'Jetzige Zeile wird der Fehlermeldung zugewiesen!
        Dim hFehlerZeileAlt As Integer = CSfehlerzeile
        CSfehlerzeile = klModulID + 26


        'Parameterliste:
        '1: peGlasBreite:       Glasbreite.
        '2: peGlasHoehe:        Glashöhe.
        '3: piDicke:            Dicken des einzufuegenden Standardglases fuer 1. Seitenscheibe, Gas- und
        '                       2. Seitenscheibe.
        '4: ptPruefKritSonder:  Sonderkriterien als Zeiger, 1: Pruefkriterien, 2: Sprossenkriterien.
        '5: piFehler:           Fehlermeldung.
        'Ergebnis:  Fehlerzahl
        'Unterfunktionen:

        Dim xbHochquer As Boolean
        Dim xbItern As Boolean
        Dim bSigma As Boolean
        Dim ebreite As Single
        Dim ehoehe As Single
        Dim es1 As Single
        Dim es2 As Single
        Dim peOberfl As Single
        Dim xsText As String = String.Empty

        Dim es1s As String = " X"
        ' Rotation is allowed only when the upper-case structure value is found in " X", that is a
        ' space or X.
        bSigma = InStr(es1s, StringTools.UCase(ptPruefKritSonder(1).sStrukV.ToString)) > 0

        ' Both sides are divided by 10 before comparing: 1250 becomes 125.
        es1 = peBreite / 10
        es2 = peHoehe / 10
        xbHochquer = False

        'Glas querformatisch machen:
        If es1 > es2 Then
            ' When rotation is allowed the shorter side goes first, and xbHochquer notes that the
            ' sides were swapped.
            If bSigma Then
                Call Swap(es1, es2)
                xbHochquer = True
            End If
        End If

        'Ist es unbedingt notwendig, daß ein Sigma stattfinden muss ?
        xbItern = True

        ' When rotation is allowed and the glass fits the limits in either orientation, the width
        ' and height checks are skipped. Without rotation xbItern stays True and both checks
        ' always run.
        If bSigma Then
            If es1 <= ptPruefKritSonder(1).iZulBreite And es2 <= ptPruefKritSonder(1).iZulHoehe Then
                xbItern = False
            End If
            If xbItern Then
                If es1 <= ptPruefKritSonder(1).iZulHoehe And es2 <= ptPruefKritSonder(1).iZulBreite _
                    Then
                    xbItern = False
                End If
            End If
        End If

        'Die Glasbreite wird gegen das Zulaessige geprüft
        '-------------------------------------------------------------
        If xbItern And es1 > ptPruefKritSonder(1).iZulBreite Then
            ' After a swap the width and height codes trade places, so the error names the side
            ' the user entered.
            If xbHochquer Then
                piFehler = 5009
            Else
                piFehler = 5008
            End If
            Call ALLG_FuelleFehlerwerte(es1, ">", ptPruefKritSonder(1).iZulBreite)
            CSfehlerzeile = hFehlerZeileAlt
            Return
        End If

        'Die Glaslaenge wird gegen das Zulaessige geprüft
        '-------------------------------------------------------------
        If xbItern And es2 > ptPruefKritSonder(1).iZulHoehe Then
            If xbHochquer Then
                piFehler = 5008
            Else
                piFehler = 5009
            End If
            Call ALLG_FuelleFehlerwerte(es2, ">", ptPruefKritSonder(1).iZulHoehe)
            CSfehlerzeile = hFehlerZeileAlt
            Return
        End If

        'Das Seitenverhaeltnis wird nur geprueft, wenn Breite > Hoehe
        '-------------------------------------------------------------
        If es1 > es2 Then
            ' The glass ratio is always the shorter side over the longer one, at most 1: 60 by 150
            ' gives 0.4.
            ehoehe = es2 / es1
        Else
            ehoehe = es1 / es2
        End If

        ' The ratio is checked only when both values are non-zero, and it is put in the same
        ' short-over-long form: 1 and 4 give 0.25 with the text "1/4".
        If ptPruefKritSonder(1).iSverh(1) <> 0 And ptPruefKritSonder(1).iSverh(2) <> 0 Then
            If ptPruefKritSonder(1).iSverh(1) > ptPruefKritSonder(1).iSverh(2) Then
                ebreite = ptPruefKritSonder(1).iSverh(2) / ptPruefKritSonder(1).iSverh(1)
                xsText = CStr(ptPruefKritSonder(1).iSverh(2)) & "/" & CStr(ptPruefKritSonder(1).iSverh(1))
            Else
                ebreite = ptPruefKritSonder(1).iSverh(1) / ptPruefKritSonder(1).iSverh(2)
                xsText = CStr(ptPruefKritSonder(1).iSverh(1)) & "/" & CStr(ptPruefKritSonder(1).iSverh(2))
            End If

            ' A glass ratio below the limit fails: 20 by 100 gives 0.2, which is below 0.25, so
            ' the result is 5010 with "<?1/4".
            If ebreite < 1 And ehoehe < ebreite Or ebreite >= 1 And ehoehe > ebreite Then
                piFehler = 5010
                If ebreite < 1 Then
                    Call ALLG_FuelleFehlerwerte(ehoehe, "<?" & xsText, ebreite)
                Else
                    Call ALLG_FuelleFehlerwerte(ehoehe, ">?" & xsText, ebreite)
                End If
                CSfehlerzeile = hFehlerZeileAlt
                Return
            End If
        End If

        'Maximale Oberflaechengroesse prüfen
        '-------------------------------------------------------------
        peOberfl = es1 / 100 * es2 / 100
        ' Area is (short/100) times (long/100): 100 by 200 gives 2.
        If peOberfl > ptPruefKritSonder(1).eOberfl Then
            piFehler = 5011
            Call ALLG_FuelleFehlerwerte(peOberfl, ">", ptPruefKritSonder(1).eOberfl)
            CSfehlerzeile = hFehlerZeileAlt
            Return
        End If

        'Maximale Szr
        '-------------------------------------------------------------
        Select Case StringTools.UCase(ptPruefKritSonder(1).sStrukSch.ToString)
            Case "I"
                If piDicke(4) = 0 Then
                    If piDicke(2) > ptPruefKritSonder(1).iMaxSzr Then
                        piFehler = 5012
                        Call ALLG_FuelleFehlerwerte(piDicke(2), ">", ptPruefKritSonder(1).iMaxSzr)
                    End If
                Else
                    If piDicke(4) > ptPruefKritSonder(1).iMaxSzr Then
                        piFehler = 5012
                        Call ALLG_FuelleFehlerwerte(piDicke(4), ">", ptPruefKritSonder(1).iMaxSzr)
                    End If
                End If
            Case " ", "A", "M", "X"
                If piDicke(2) > ptPruefKritSonder(1).iMaxSzr Then
                    piFehler = 5012
                    Call ALLG_FuelleFehlerwerte(piDicke(2), ">", ptPruefKritSonder(1).iMaxSzr)
                End If
        End Select


        'Jetzige Zeile wird der Fehlermeldung zugewiesen!
        CSfehlerzeile = hFehlerZeileAlt
    End Sub

    ''' <summary>
    ''' Checks a standard glass against its criteria and follows the follow-up chain while the
    ''' static check fails. When a follow-up passes, it is merged into ptStandard as type 1. Errors
    ''' are handled as in PRUEFE_SOND_Glas, using update bit &amp;H10 and error class 81.
    ''' </summary>
    Public Sub PRUEFE_STD_Glas(ByRef piGlasNr As Short, ByRef psGlasArt As String, ByRef peGlasBreite As Single, ByRef peGlasHoehe As Single, ByRef ptStandard As Types.StandardundSonderGlas, ByRef psFolgeGlasArt As String, ByRef piFehler As Short)
        'Prüft Standardglas gegen Vorgaben gemaess BTR
        '-------------------------------------------
        'Parameterliste:
        '1: piGlasNr:           Nummer des Glases in der Bestellung.
        '2: psGlasArt:          gewuenschte Glasart.
        '3: peGlasBreite:       Glasbreite.
        '4: peGlasHoehe:        Glashöhe.
        '5: ptStandard:         Standarddatensatz des Glases.
        '6: psFolgeGlasArt:     Zeiger auf die Zeichenkette mit der Glasart, die gemaess der
        '                       Sonderglaspruefung als Folgeglasart einzuspielen ist.
        '7: piFehler:           Fehlermeldung.
        'Ergebnis:  -


        'Jetzige Zeile wird der Fehlermeldung zugewiesen!
        Dim hFehlerZeileAlt As Integer = CSfehlerzeile
        CSfehlerzeile = klModulID + 28

        'Zunaechst Pruefkriterien holen
        Dim pbGelesen As Boolean
        Dim pbFolgeGlas As Boolean
        Dim piIdxBtr As Short
        Dim piGlasTyp As Short
        Dim piGlasTypG As Short
        Dim sSGlas As String = String.Empty
        Dim sGlas As String = String.Empty
        Dim sOrgText As String = String.Empty
        Dim ptPruefKritStd(1) As Types.Tstandardkriterien
        Call Utility.Initialize(ptPruefKritStd)

        Dim ptStandardG As New Types.StandardundSonderGlas
        Dim ptSandwich As New Types.Sandwichdaten
        Dim ptSandwichG As New Types.Sandwichdaten


        sGlas = Trim(psGlasArt)
        ' Chr(1) separators keep the repeat test to whole names, as in PRUEFE_SOND_Glas.
        sOrgText = StringTools.Chr(1) & sGlas & StringTools.Chr(1)

        Do
            piFehler = 0
            'Gibt es bereits Pruefkriterien oder nicht ?
            Call PRUEFE_STD_HolePruefKriterien(pbGelesen, sGlas, ptPruefKritStd, piGlasTyp, ptStandardG, ptSandwichG, piFehler)
            ' A read error, for example 104 for an unknown name, ends the chain and keeps that
            ' error.
            If piFehler > 0 Then
                Exit Do
            End If

            '1. Ueberpruefen, ob Standardglas oder nicht. Wenn es sich um ein Sprossenglas handelt,
            '   wurde bereits in erf10 darauf geprüft !

            If piGlasTyp = 2 Then
                ' Sandwiches get no static check. Reaching one through a follow-up is refused with
                ' 5015. piGlasTyp is set only when the criteria were not cached; otherwise it
                ' keeps its earlier value.
                If pbFolgeGlas Then
                    piFehler = 5015
                End If
                Exit Do
            End If

            'Statikpruefung durchfuehren
            '----------------------------
            Call PRUEFE_STD_Statik(peGlasBreite, peGlasHoehe, ptPruefKritStd, piFehler)
            ' A result of 0 or below means the glass fits, and the loop ends with sGlas naming it.
            If piFehler <= 0 Then
                Exit Do
            End If

            'Testen auf Folgeglasart
            pbFolgeGlas = True
            ' An empty follow-up name ends the loop, keeping the static error and the last name
            ' checked.
            sSGlas = Trim(ptPruefKritStd(1).sFolgeglas)

            If Trim(sSGlas) = String.Empty Then Exit Do
            sGlas = sSGlas

            'Sitzt dieses Glas bereits in der Glas#Kette? Moeglicherweise handelt es sich
            'um eine Endlosschleife
            'Wenn Chr(1) & sGlas & Chr(1) in sOrgText vorkommt: Tschuess!

            If InStr(sOrgText, StringTools.Chr(1) & sGlas & StringTools.Chr(1)) > 0 Then
                ' A repeated name is recorded as 5018 and the static error stays.
                Call ALLG_FEHL_aufnehmen(4, 8002, 19, psGlasArt, 5018, False)
                Exit Do
            End If

            'ansonsten nochmal los und Glaskette darf ruhig wachsen!
            sOrgText = sOrgText & StringTools.Chr(1) & sGlas & StringTools.Chr(1)

        Loop

        psFolgeGlasArt = sGlas

        csanzeige = sGlas & " " & csanzeige

        ' When the criteria came from BSstdpruef, no glass data was read and pbGelesen is False.
        ' In that case the follow-up is read here before GLAS_Abgleich merges it as type 1.
        If piFehler = 0 And pbFolgeGlas Then
            'FB: 16.03.1995 uni: Pruefcode eingefuehrt, KM: Nicht, wenn PCode=AUTO-S!
            If pbGelesen = False Then
                'Folgeglasart holen
                Call GL1_leseGlasart(1, "s", 0, sGlas, piGlasTyp, piGlasTypG, ptStandardG, ptSandwichG, piFehler)
            End If
            If piFehler = 0 Then Call GLAS_Abgleich(1, 0, 1, ptStandard, ptSandwich, piGlasTyp, ptStandardG, ptSandwichG, piFehler)
        End If

        If xiProgramm = 1 Then
            'CS: 30.07.2004: Bei Änderungserfassung n#e Dickentabelle zurücksetzen!
            '-------------------------------------------------------------------
            Call ALLG_SetzeBit(BSglasupd(piGlasNr).kz, &H10S, 0)

            'CP: 19.05.1997: Fehleraufnahme bei Manuellem Eingriff
            Call ALLG_FEHL_KlassNr_GLAS(piIdxBtr, (Asc_C(BSglas(piGlasNr).kz) And &H40S), 81)
            ' ALLG_FEHL_KlassNr_GLAS receives piIdxBtr, and the same value is used to delete the
            ' glass's earlier errors and to record new ones.
            Call ALLG_FEHL_loeschen(3, piIdxBtr, piIdxBtr, piGlasNr, 0)

            ' 104 and codes above 1000 go to the glass's own error list and set update bit &H10. A
            ' 104 after a follow-up also records 5017 naming it.
            If piFehler = 104 Or piFehler > 1000 Then
                If piFehler = 104 And pbFolgeGlas Then Call ALLG_FEHL_aufnehmen(4, 8002, 19, sGlas, 5017, False)
                Call ALLG_SetzeBit(BSglasupd(piGlasNr).kz, &H10S, 1)
                Call ALLG_FEHL_aufnehmen(1, piIdxBtr, piGlasNr, csanzeige, piFehler, False)
            ElseIf piFehler > 0 Then
                Call ALLG_FEHL_aufnehmen(2, 8002, 19, csanzeige, piFehler, False)
            End If
        Else
            ' Outside program 1 any error is recorded and then run-time error 208 is raised.
            If piFehler > 0 Then
                Call ALLG_FEHL_aufnehmen(2, 410, 0, csanzeige, piFehler, False)
                Err.Raise(208)
            End If
        End If

        'Jetzige Zeile wird der Fehlermeldung zugewiesen!
        CSfehlerzeile = hFehlerZeileAlt
    End Sub

    ''' <summary>
    ''' Looks for cached standard criteria first; a hit copies them and leaves pbGelesen False,
    ''' piGlasTyp and ptStandard untouched. On a miss the glass is read, pbGelesen becomes True, and
    ''' criteria are copied only for types 1 and 4, so a sandwich leaves ptPruefKritStd as it was.
    ''' </summary>
    Public Sub PRUEFE_STD_HolePruefKriterien(ByRef pbGelesen As Boolean, ByRef psKurzbez As String, ByRef ptPruefKritStd() As Types.Tstandardkriterien, ByRef piGlasTyp As Short, ByRef ptStandard As Types.StandardundSonderGlas, ByRef ptSandwich As Types.Sandwichdaten, ByRef piFehler As Short)
        'Holt die Pruefkriterien gemaess BTR


        'Jetzige Zeile wird der Fehlermeldung zugewiesen!
        Dim hFehlerZeileAlt As Integer = CSfehlerzeile
        CSfehlerzeile = klModulID + 30

        'Parameterliste:
        '2: psKurzbez:          Kurzbezeichnung der Glasart.
        '3: ptPruefKritStd:     Standardkriterien als Zeiger, 1: Pruefkriterien, 2: Sprossenkriterien.
        '4: piFehler:           Fehlermeldung.
        'Ergebnis:
        ' Unterfunktionen:

        Dim xiIdx As Short
        Dim xiIdxBtr As Short

        pbGelesen = False

        'Existieren schon Pruefkriterien?
        For xiIdx = 1 To BSzstdpruef
            ' Stored names are right-trimmed and compared with psKurzbez as passed;
            ' PRUEFE_STD_Glas already trims the name.
            If RTrim(BSstdpruef(xiIdx).sKbez) = psKurzbez Then
                ptPruefKritStd(1) = BSstdpruef(xiIdx).tPruefKrit.Clone()
                CSfehlerzeile = hFehlerZeileAlt
                Exit Sub
            End If
        Next xiIdx


        'Nicht gefunden, also neu einlesen!
        Call GL1_leseGlasart(1, "s", 0, psKurzbez, piGlasTyp, xiIdxBtr, ptStandard, ptSandwich, piFehler)

        If piFehler = 0 Then
            pbGelesen = True

            'Hier wird die Standarddatei ausgewertet!
            If piGlasTyp = 1 Or piGlasTyp = 4 Then
                ' xiIdxBtr is the BSstdpruef index that GL1_Standardkriterien returned through
                ' GL1_leseGlasart.
                ptPruefKritStd(1) = BSstdpruef(xiIdxBtr).tPruefKrit.Clone
            End If
        End If


        'Jetzige Zeile wird der Fehlermeldung zugewiesen!
        CSfehlerzeile = hFehlerZeileAlt
    End Sub

    ''' <summary>
    ''' Checks a standard glass against the width, height, ratio and area limits of slot 1. It
    ''' returns on the first failure with codes 5008 to 5011 and the values filled in, and the area
    ''' check comes last.
    ''' </summary>
    Public Sub PRUEFE_STD_Statik(ByRef peBreite As Single, ByRef peHoehe As Single, ByRef ptPruefKritStd() As Types.Tstandardkriterien, ByRef piFehler As Short)
        'Führt statische Prüfungen von Breite, Höhe, soweit möglich Seitenverhaeltnis,
        'Dicke und Grösse, sofern möglich, durch.

        Dim z2 As Short
        Dim z1 As Short

        'Jetzige Zeile wird der Fehlermeldung zugewiesen!
        Dim hFehlerZeileAlt As Integer = CSfehlerzeile
        CSfehlerzeile = klModulID + 32


        'Parameterliste:
        '1: peGlasBreite:       Glasbreite.
        '2: peGlasHoehe:        Glashöhe.
        '3: ptPruefKrit:        Kriterien als Zeiger, 1: Pruefkriterien, 2: Sprossenkriterien.
        '4: piFehler:           Fehlermeldung.
        'Ergebnis:  Fehlerzahl
        'Unterfunktionen:

        Dim bHochquer As Boolean
        Dim bItern As Boolean
        Dim peBreiten As Single
        Dim peHoehen As Single
        Dim se1 As Single
        Dim se2 As Single
        Dim peOberfl As Single
        Dim x As String = String.Empty

        'Korrektur Einzelscheibe

        se1 = peBreite / 10
        ' Sides are divided by 10 and always ordered short first, so rotation is always allowed
        ' here, unlike special glass.
        se2 = peHoehe / 10
        bHochquer = False

        'Glas querformatisch machen:
        If se1 > se2 Then
            Call Swap(se1, se2)
            bHochquer = True
        End If

        'Ist es unbedingt notwendig, daß ein Sigma stattfinden muss ?
        bItern = True
        ' A glass that lies inside both ranges in either orientation skips the width and height
        ' checks: 50 by 120 with width 40 to 60 and height 100 to 200 passes.
        If se1 >= ptPruefKritStd(1).iZulBreite(1) And se1 <= ptPruefKritStd(1).iZulBreite(2) And se2 >= ptPruefKritStd(1).iZulHoehe(1) And se2 <= ptPruefKritStd(1).iZulHoehe(2) Then
            bItern = False
        End If

        If bItern Then
            If se1 >= ptPruefKritStd(1).iZulHoehe(1) And se1 <= ptPruefKritStd(1).iZulHoehe(2) And se2 >= ptPruefKritStd(1).iZulBreite(1) And se2 <= ptPruefKritStd(1).iZulBreite(2) Then
                bItern = False
            End If
        End If


        'Die Glasbreite wird gegen das Zulaessige geprüft
        '-------------------------------------------------------------
        If bItern Then
            ' A width outside its range reports the bound that was crossed: below the minimum with
            ' "<", above the maximum with ">".
            If (se1 < ptPruefKritStd(1).iZulBreite(1)) Or (se1 > ptPruefKritStd(1).iZulBreite(2)) Then
                If bHochquer Then
                    piFehler = 5009
                Else
                    piFehler = 5008
                End If

                If se1 < ptPruefKritStd(1).iZulBreite(1) Then
                    Call ALLG_FuelleFehlerwerte(se1, "<", ptPruefKritStd(1).iZulBreite(1))
                Else
                    Call ALLG_FuelleFehlerwerte(se1, ">", ptPruefKritStd(1).iZulBreite(2))
                End If

                CSfehlerzeile = hFehlerZeileAlt
                Return
            End If

            'Die Glaslaenge wird gegen das Zulaessige geprüft
            '-------------------------------------------------------------
            If (se2 < ptPruefKritStd(1).iZulHoehe(1)) Or (se2 > ptPruefKritStd(1).iZulHoehe(2)) Then
                ' The height check follows the same pattern, and the codes trade places after a
                ' swap.
                If bHochquer Then
                    piFehler = 5008
                Else
                    piFehler = 5009
                End If

                If se2 < ptPruefKritStd(1).iZulHoehe(1) Then
                    Call ALLG_FuelleFehlerwerte(se2, "<", ptPruefKritStd(1).iZulHoehe(1))
                Else
                    Call ALLG_FuelleFehlerwerte(se2, ">", ptPruefKritStd(1).iZulHoehe(2))
                End If

                CSfehlerzeile = hFehlerZeileAlt
                Return
            End If
        End If

        'Das Seitenverhaeltnis wird nur geprueft, wenn Breite > Hoehe
        '-------------------------------------------------------------
        peHoehen = se1 / se2
        ' A short side below iKante uses ratio pair 3 and 4, otherwise pair 1 and 2. With iKante
        ' 30, a 25 by 100 glass uses pair 3 and 4.
        If se1 < ptPruefKritStd(1).iKante Then
            z1 = 3
            z2 = 4
        Else
            z1 = 1
            z2 = 2
        End If

        If ptPruefKritStd(1).iSverh(z1) <> 0 And ptPruefKritStd(1).iSverh(z2) <> 0 Then
            ' This ratio keeps the stored order and can exceed 1. With 1 and 5 it is 0.2, so a 30
            ' by 200 glass (0.15) fails with 5010. A limit of 1 or more fails only when the glass
            ' ratio exceeds it.
            peBreiten = CSng(ptPruefKritStd(1).iSverh(z1) / ptPruefKritStd(1).iSverh(z2))
            x = CStr(ptPruefKritStd(1).iSverh(z1)) & "/" & CStr(ptPruefKritStd(1).iSverh(z2))
            If peBreiten < 1 And peHoehen < peBreiten Or peHoehen > peBreiten And peBreiten >= 1 _
                Then
                piFehler = 5010
                If peBreiten < 1 Then
                    Call ALLG_FuelleFehlerwerte(peHoehen, "<" & "?" & x, peBreiten)
                Else
                    Call ALLG_FuelleFehlerwerte(peHoehen, ">" & "?" & x, peBreiten)
                End If
                CSfehlerzeile = hFehlerZeileAlt
                Return
            End If
        End If

        'Maximale Oberflaechengroesse prüfen
        '-------------------------------------------------------------
        peOberfl = se1 / 100 * se2 / 100
        ' The area check is last and sets 5011 without an early return.
        If peOberfl > ptPruefKritStd(1).eOberfl Then
            piFehler = 5011
            Call ALLG_FuelleFehlerwerte(peOberfl, ">", ptPruefKritStd(1).eOberfl)
        End If


        'Jetzige Zeile wird der Fehlermeldung zugewiesen!
        CSfehlerzeile = hFehlerZeileAlt
    End Sub

    ''' <summary>
    ''' Converts a raw standard record into btrstandard field by field: text fields through
    ''' ALLG_ByteInString and numbers through ByteBuffer. The raw arrays start at 0 and the typed
    ''' ones at 1, hence xiZ - 1.
    ''' </summary>
    Public Sub GL1_UMstandard(ByRef ptUmStandard As Types.UMbtrstandard, ByRef ptStandard As Types.btrstandard)
        'Jetzige Zeile wird der Fehlermeldung zugewiesen!
        Dim hFehlerZeileAlt As Integer = CSfehlerzeile
        CSfehlerzeile = klModulID + 34

        Dim xiZ As Short

        Dim sTemp As String = String.Empty

        ALLG_ByteInString(ptStandard.sKennung, 0, 0, ptUmStandard.sKennung.y, 0, False)
        ptStandard.iLaufNr = ByteBuffer.ToInt16(ptUmStandard.iLaufNr.y)
        ALLG_ByteInString(sTemp, 0, 0, ptUmStandard.sKurzBez.y)
        ptStandard.sKurzBez = sTemp
        ALLG_ByteInString(sTemp, 0, 0, ptUmStandard.sBez.y)
        ptStandard.sBez = sTemp
        ptStandard.iRabstufe = ByteBuffer.ToInt16(ptUmStandard.iRabstufe.y)
        ALLG_ByteInString(sTemp, 0, 0, ptUmStandard.sFolgeGlas.y)
        ptStandard.sFolgeGlas = sTemp
        ptStandard.iSkzNr = ByteBuffer.ToInt16(ptUmStandard.iSkzNr.y)
        ALLG_ByteInString(ptStandard.sFuellkz, 0, 0, ptUmStandard.sFuellkz.y, 0, False)
        ALLG_ByteInString(ptStandard.sSortkz, 0, 0, ptUmStandard.sSortkz.y, 0, False)
        ' Five thicknesses are read; GL1_StandardFuellen later derives iAnzDicke from them.
        For xiZ = 1 To 5
            ptStandard.iDicke(xiZ) = ByteBuffer.ToInt16(ptUmStandard.iDicke(xiZ - 1).y)
        Next xiZ
        ptStandard.iGesDicke = ByteBuffer.ToInt16(ptUmStandard.iGesDicke.y)
        ptStandard.iRaster = ByteBuffer.ToInt16(ptUmStandard.iRaster.y)
        For xiZ = 1 To 2
            ALLG_ByteInString(sTemp, 0, 0, ptUmStandard.sArithm(xiZ - 1).y)
            ptStandard.sArithm(xiZ) = sTemp
        Next xiZ
        For xiZ = 1 To 2
            ' Two height limits and two width values are read. GL1_Standardkriterien and
            ' GL1_StandardFuellen use the widths differently.
            ptStandard.iZulHoeh(xiZ) = ByteBuffer.ToInt16(ptUmStandard.iZulHoeh(xiZ - 1).y)
        Next xiZ
        For xiZ = 1 To 2
            ptStandard.iZulBrei(xiZ) = ByteBuffer.ToInt16(ptUmStandard.iZulBrei(xiZ - 1).y)
        Next xiZ
        For xiZ = 1 To 4
            ptStandard.iSverh(xiZ) = ByteBuffer.ToInt16(ptUmStandard.iSverh(xiZ - 1).y)
        Next xiZ
        ptStandard.iKante = ByteBuffer.ToInt16(ptUmStandard.iKante.y)
        ptStandard.eOberfl = ByteBuffer.ToSingle(ptUmStandard.eOberfl.y)
        ptStandard.iGewicht = ByteBuffer.ToInt16(ptUmStandard.iGewicht.y)
        ptStandard.eMehrPrLzr1 = ByteBuffer.ToSingle(ptUmStandard.eMehrPrLzr1.y)
        ptStandard.iVglmmLzr1 = ByteBuffer.ToInt16(ptUmStandard.iVglmmLzr1.y)
        ptStandard.eMehrPrLzr2 = ByteBuffer.ToSingle(ptUmStandard.eMehrPrLzr2.y)
        ptStandard.iVglmmLzr2 = ByteBuffer.ToInt16(ptUmStandard.iVglmmLzr2.y)
        ptStandard.eMehrPr3f = ByteBuffer.ToSingle(ptUmStandard.eMehrPr3f.y)
        ptStandard.eMehrPrUV = ByteBuffer.ToSingle(ptUmStandard.eMehrPrUV.y)
        ptStandard.iPrBerArt = ByteBuffer.ToInt16(ptUmStandard.iPrBerArt.y)
        ptStandard.ePrFuel = ByteBuffer.ToSingle(ptUmStandard.ePrFuel.y)
        ptStandard.eMindMass = ByteBuffer.ToSingle(ptUmStandard.eMindMass.y)
        ' The processing flag uses the ALLG_ByteInString form with two leading Booleans, as the
        ' fill flag read in GL1_leseGlasart does.
        ALLG_ByteInString(False, False, sTemp, 0, 0, ptUmStandard.sBermodjn.y, 0, False)
        ptStandard.sBermodjn = sTemp
        ALLG_ByteInString(ptStandard.sKombi, 0, 0, ptUmStandard.sKombi.y, 0, False)
        ptStandard.iMinZulBreite = ByteBuffer.ToInt16(ptUmStandard.iMinZulBreite.y)
        ptStandard.eMinKalkQm = ByteBuffer.ToSingle(ptUmStandard.eMinKalkQm.y)
        ptStandard.eUgWert = ByteBuffer.ToSingle(ptUmStandard.eUgWert.y)
        ptStandard.ePsiWert = ByteBuffer.ToSingle(ptUmStandard.ePsiWert.y)


        'Jetzige Zeile wird der Fehlermeldung zugewiesen!
        CSfehlerzeile = hFehlerZeileAlt
    End Sub

    ''' <summary>
    ''' Converts a raw sandwich record of five rows into btrsandwich. Blank numeric fields become 0:
    ''' Single fields are tested as text first, and an Int16 of 8224 is replaced by 0.
    ''' </summary>
    Public Sub GL1_UMsandwich(ByRef ptUmSandwich As Types.UMbtrsandwich, ByRef ptSandwich As Types.btrsandwich)
        'Jetzige Zeile wird der Fehlermeldung zugewiesen!
        Dim hFehlerZeileAlt As Integer = CSfehlerzeile
        CSfehlerzeile = klModulID + 36

        Dim xiZ As Short

        Dim sTemp As String = String.Empty

        ALLG_ByteInString(ptSandwich.sKennung, 0, 0, ptUmSandwich.sKennung.y, 0, False)
        ptSandwich.iLaufNr = ByteBuffer.ToInt16(ptUmSandwich.iLaufNr.y)
        ALLG_ByteInString(sTemp, 0, 0, ptUmSandwich.sKurzBez.y)
        ptSandwich.sKurzBez = sTemp
        ALLG_ByteInString(sTemp, 0, 0, ptUmSandwich.sBez.y)
        ptSandwich.sBez = sTemp
        ptSandwich.iRabstufe = ByteBuffer.ToInt16(ptUmSandwich.iRabstufe.y)
        ALLG_ByteInString(sTemp, 0, 0, ptUmSandwich.sFolgeGlas.y)
        ptSandwich.sFolgeGlas = sTemp
        ptSandwich.iSkzNr = ByteBuffer.ToInt16(ptUmSandwich.iSkzNr.y)
        ALLG_ByteInString(ptSandwich.sFuellkz, 0, 0, ptUmSandwich.sFuellkz.y, 0, False)
        ALLG_ByteInString(ptSandwich.sSortkz, 0, 0, ptUmSandwich.sSortkz.y, 0, False)

        ' When the bytes of the Ug value read as blank text, 0 is stored; otherwise the bytes are
        ' read as a Single. Psi and the prices follow the same rule.
        ALLG_ByteInString(sTemp, 0, 0, ptUmSandwich.eUgWert.y)
        If Trim(sTemp) = "" Then  'n3: 26.01.2007
            ptSandwich.eUgWert = 0.0
        Else
            ptSandwich.eUgWert = ByteBuffer.ToSingle(ptUmSandwich.eUgWert.y)
        End If

        ALLG_ByteInString(sTemp, 0, 0, ptUmSandwich.ePsiWert.y)
        If Trim(sTemp) = "" Then  'n3: 26.01.2007
            ptSandwich.ePsiWert = 0.0
        Else
            ptSandwich.ePsiWert = ByteBuffer.ToSingle(ptUmSandwich.ePsiWert.y)
        End If

        For xiZ = 1 To 5
            ALLG_ByteInString(sTemp, 0, 0, ptUmSandwich.sArtikelNr(xiZ - 1).y)
            ptSandwich.sArtikelNr(xiZ) = sTemp
        Next xiZ
        For xiZ = 1 To 5
            ptSandwich.iDicke(xiZ) = ByteBuffer.ToInt16(ptUmSandwich.iDicke(xiZ - 1).y)
            ' A thickness read as 8224 is stored as 0, as are the covering width and the piece
            ' count below.
            If ptSandwich.iDicke(xiZ) = 8224S Then ptSandwich.iDicke(xiZ) = 0
        Next xiZ
        For xiZ = 1 To 5
            ALLG_ByteInString(sTemp, 0, 0, ptUmSandwich.sKorrekturh(xiZ - 1).y)
            ptSandwich.sKorrekturh(xiZ) = sTemp
        Next xiZ
        For xiZ = 1 To 5
            ALLG_ByteInString(sTemp, 0, 0, ptUmSandwich.sKorrekturb(xiZ - 1).y)
            ptSandwich.sKorrekturb(xiZ) = sTemp
        Next xiZ
        For xiZ = 1 To 5
            ptSandwich.iDeckBreite(xiZ) = ByteBuffer.ToInt16(ptUmSandwich.iDeckBreite(xiZ - 1).y)
            If ptSandwich.iDeckBreite(xiZ) = 8224S Then ptSandwich.iDeckBreite(xiZ) = 0
        Next xiZ
        For xiZ = 1 To 5
            ALLG_ByteInString(ptSandwich.sVerlauf(xiZ), 0, 0, ptUmSandwich.sVerlauf(xiZ - 1).y, 0S, False)
            ' The course value is kept only when it is b, B, h or H; anything else becomes a
            ' space.
            If InStr("bBhH", ptSandwich.sVerlauf(xiZ).Value) = 0 Then ptSandwich.sVerlauf(xiZ) = " "
        Next xiZ
        For xiZ = 1 To 5
            ALLG_ByteInString(sTemp, 0, 0, ptUmSandwich.ePreis(xiZ - 1).y)
            If Trim(sTemp) = "" Then  'n3: 26.01.2007
                ptSandwich.ePreis(xiZ) = 0.0
            Else
                ptSandwich.ePreis(xiZ) = ByteBuffer.ToSingle(ptUmSandwich.ePreis(xiZ - 1).y)
            End If
        Next xiZ
        For xiZ = 1 To 5
            ' The piece count is read as Int16 from the bytes of sStueck.
            ptSandwich.iStueck(xiZ) = ByteBuffer.ToInt16(ptUmSandwich.sStueck(xiZ - 1).y)
            If ptSandwich.iStueck(xiZ) = 8224S Then ptSandwich.iStueck(xiZ) = 0
        Next xiZ

        'Jetzige Zeile wird der Fehlermeldung zugewiesen!
        CSfehlerzeile = hFehlerZeileAlt
    End Sub

    ''' <summary>
    ''' Converts a raw special glass record into btrsonder. Strings go through ALLG_ByteInString and
    ''' numbers through ByteBuffer, and the two ratio values move from 0-based to 1-based slots.
    ''' </summary>
    Public Sub GL1_UMsonder(ByVal ptUmSonder As Types.UMbtrsonder, ByVal ptSonder As Types.btrsonder)
        'Jetzige Zeile wird der Fehlermeldung zugewiesen!
        Dim hFehlerZeileAlt As Integer = CSfehlerzeile
        CSfehlerzeile = klModulID + 38

        Dim xiZ As Short

        Dim sTemp As String = String.Empty

        ALLG_ByteInString(ptSonder.sKennung, 0, 0, ptUmSonder.sKennung.y, 0, False)
        ptSonder.iLaufNr = ByteBuffer.ToInt16(ptUmSonder.iLaufNr.y)
        ALLG_ByteInString(sTemp, 0, 0, ptUmSonder.sKurzBez.y)
        ptSonder.sKurzBez = sTemp
        ALLG_ByteInString(sTemp, 0, 0, ptUmSonder.sBez.y)
        ptSonder.sBez = sTemp
        ptSonder.iDicke = ByteBuffer.ToInt16(ptUmSonder.iDicke.y)
        ALLG_ByteInString(sTemp, 0, 0, ptUmSonder.sPreisGrp.y)
        ptSonder.sPreisGrp = sTemp
        ALLG_ByteInString(ptSonder.sProzDM, 0, 0, ptUmSonder.sProzDM.y, 0, False)
        For xiZ = 1 To 2
            ptSonder.iSverh(xiZ) = ByteBuffer.ToInt16(ptUmSonder.iSverh(xiZ - 1).y)
        Next xiZ
        ptSonder.iMaxSzr = ByteBuffer.ToInt16(ptUmSonder.iMaxSzr.y)
        ptSonder.iZulBreite = ByteBuffer.ToInt16(ptUmSonder.iZulBreite.y)
        ptSonder.iZulHoehe = ByteBuffer.ToInt16(ptUmSonder.iZulHoehe.y)
        ' The three structure values feed GLAS_AbgleichDickeSonder (sStrukSch) and the rotation
        ' rule in PRUEFE_SOND_Statik (sStrukV).
        ALLG_ByteInString(ptSonder.sStrukSch, 0, 0, ptUmSonder.sStrukSch.y, 0, False)
        ALLG_ByteInString(ptSonder.sStrukS, 0, 0, ptUmSonder.sStrukS.y, 0, False)
        ALLG_ByteInString(ptSonder.sStrukV, 0, 0, ptUmSonder.sStrukV.y, 0, False)
        ALLG_ByteInString(ptSonder.sSortkz, 0, 0, ptUmSonder.sSortkz.y, 0, False)
        ptSonder.eProzI = ByteBuffer.ToSingle(ptUmSonder.eProzI.y)
        ptSonder.eOberfl = ByteBuffer.ToSingle(ptUmSonder.eOberfl.y)
        ' A follow-up name that sorts below six spaces is later stored as a single space by
        ' GL1_Sonderkriterien, which ends the follow-up chain.
        ALLG_ByteInString(sTemp, 0, 0, ptUmSonder.sFolgeGlas.y)
        ptSonder.sFolgeGlas = sTemp
        ptSonder.eAufPreis = ByteBuffer.ToSingle(ptUmSonder.eAufPreis.y)
        ptSonder.eMinKalkQm = ByteBuffer.ToSingle(ptUmSonder.eMinKalkQm.y)


        'Jetzige Zeile wird der Fehlermeldung zugewiesen!
        CSfehlerzeile = hFehlerZeileAlt
    End Sub
End Module
