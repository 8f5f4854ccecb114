Imports Telbetra.Construction.Text

Namespace Types
''' <summary>
''' Flat record of the order and position attributes of one window or door position. Plain string
''' setters reject Nothing. FixedString setters keep each field's declared width. Array setters copy
''' element by element into arrays that are created by the field declarations. Clone builds a copy
''' whose array and FixedString fields are separate instances from the source's.
''' </summary>
Public NotInheritable Class auftragsmerkmale
    Implements ISimpleCloneable(Of auftragsmerkmale)

    ''' <summary>
    ''' Plain String fields start as String.Empty, and their setters reject Nothing, so their
    ''' getters always return a string. The byte counts noted beside them are not enforced by any
    ''' setter.
    ''' </summary>
    Private m_sHerstellerKunst As String = String.Empty                    ' 20 Bytes
    ''' <summary>
    ''' Like m_sHerstellerKunst, this field starts as String.Empty and only changes through its
    ''' setter, which refuses Nothing. Clone gives the copy the same string reference, and because
    ''' .NET strings are immutable the two records stay independent.
    ''' </summary>
    Private m_sHerstellerRollladen As String = String.Empty          ' 20 Bytes
    ''' <summary>
    ''' FixedString fields get their width here. Each setter passes this width to every later value,
    ''' so changing the number here changes the width of everything stored in the field.
    ''' </summary>
    Private m_bearbeiter As FixedString = New FixedString(6)                   ' 6 Bytes
    ''' <summary>
    ''' Held as a plain String rather than a FixedString, so the 8 noted beside it is only a label.
    ''' fertauftrnr stores a string of any length, and an empty string passes the setter's check.
    ''' </summary>
    Private m_fertauftrnr As String = String.Empty                       ' 8 Bytes
    ''' <summary>
    ''' Accepts any non-Nothing string through auftrnr. Nothing limits it to the 25 noted beside it,
    ''' so a 40-character order number is stored unchanged.
    ''' </summary>
    Private m_auftrnr As String = String.Empty                    ' 25 Bytes
    ''' <summary>
    ''' A Short value field that starts at 0. The setter has no range check, and Clone copies it by
    ''' plain assignment because Short is a value type.
    ''' </summary>
    Private m_auftrind As Short                                             ' 2 Bytes
    ''' <summary>
    ''' Kept as a String even though one character is noted. The datendung setter checks only for
    ''' Nothing, so String.Empty or a longer string is kept exactly as given.
    ''' </summary>
    Private m_datendung As String = String.Empty                   ' 1 Byte
    ''' <summary>
    ''' A String, unlike m_physpos below, which is a FixedString. posnr keeps whatever length is
    ''' assigned, while physpos is rebuilt at its own width on every set.
    ''' </summary>
    Private m_posnr As String = String.Empty                       ' 4 Byte
    ''' <summary>
    ''' FixedString of width 4. The physpos setter passes m_physpos.Length to the new instance, so
    ''' this 4 is the only place that decides the width of every later value.
    ''' </summary>
    Private m_physpos As New FixedString(4)                       ' 4 Byte
    ''' <summary>
    ''' Char fields start as ChrW(0) until set. Short, Single and Byte fields start at 0, Boolean
    ''' fields at False.
    ''' </summary>
    Private m_posken As Char                                                ' 1 Byte
    ''' <summary>
    ''' Starts at 0 and accepts any Short, negative values included. No setter relates it to
    ''' m_posken or m_posnr.
    ''' </summary>
    Private m_posind As Short                                               ' 2 Bytes


    ''' <summary>
    ''' Declared with lower-case short, which Visual Basic treats the same as Short because keywords
    ''' are case-insensitive. The property below is declared the same way.
    ''' </summary>
    Private m_iPosfolgeIndex As short   'Index der Position in Posfolge
    ''' <summary>
    ''' Set independently of m_iPosfolgeIndex. Neither setter compares the two, so an index of 7
    ''' with a count of 3 is stored without complaint.
    ''' </summary>
    Private m_iNumPos As Short                  ' Anzahl der Positionen

    ''' <summary>
    ''' A Single, so a fractional quantity such as 1.5 can be held. It starts at 0.0 and the setter
    ''' stores any value, NaN and negatives included.
    ''' </summary>
    Private m_stck As Single                                            ' 4 Bytes
    ''' <summary>
    ''' FixedString of width 8. Whatever width the argument to matpreis has, the stored instance is
    ''' built at this 8.
    ''' </summary>
    Private m_matpreis As New FixedString(8)                 ' ??
    ''' <summary>
    ''' m_glas and m_sGlasMapping both have width 7 but are separate instances. Each setter builds
    ''' from its own field's Length, so changing one declaration does not change the other field.
    ''' </summary>
    Private m_glas As New FixedString(7)                                       ' ?? + Trennzeichen
    ''' <summary>
    ''' Set only through sGlasMapping. The glas setter never touches this field, so the two can hold
    ''' unrelated values.
    ''' </summary>
    Private m_sGlasMapping As New FixedString(7)               ' ?? + Trennzeichen

    ''' <summary>
    ''' m_glaslief and m_lief both have width 15. Their companion fields m_glasliefnr and m_liefnr
    ''' both have width 2.
    ''' </summary>
    Private m_glaslief As New FixedString(15)    ' Ueber Lookup gefüllter (TYP, IDX) Schlüssel
    ''' <summary>
    ''' Width 2. An argument longer than 2 is still passed to a New FixedString of width 2 by the
    ''' glasliefnr setter.
    ''' </summary>
    Private m_glasliefnr As New FixedString(2)
    ''' <summary>
    ''' Each name field and its number field, lief and liefnr or glaslief and glasliefnr, is set
    ''' through its own property. Nothing checks that the two parts of a pair belong together.
    ''' </summary>
    Private m_lief As New FixedString(15)             ' Ueber Lookup gefüllter (TYP, IDX) Schlüssel
    Private m_liefnr As New FixedString(2)
    ''' <summary>
    ''' A Single without range checks. kgpreiskalk stores negative values as given, and Clone copies
    ''' the value by assignment.
    ''' </summary>
    Private m_kgpreiskalk As Single

    'PRW1023 20060908
    Private m_stdglas(3) As String
    ''' <summary>
    ''' A Visual Basic array declaration gives the upper bound, not the count: m_stdglas(3) above
    ''' holds 4 elements and this one 3. The setters demand exactly these counts.
    ''' </summary>
    Private m_iGlasMerkmale(2) As Short

    ''' <summary>
    ''' Upper bound 1, so 2 flags. The constructor passes this field by name rather than through its
    ''' property, and since the getter returns this same array, the effect is the same.
    ''' </summary>
    Private m_bGlasNehmeDatenFlg(1) As Boolean
    ''' <summary>
    ''' 3 Booleans, indices 0 to 2, all False until set. bGlasTWOutOfDate refuses any array that
    ''' does not have exactly 3 elements.
    ''' </summary>
    Private m_bGlasTWOutOfDate(2) As Boolean
    ''' <summary>
    ''' Upper bound 1 gives 2 strings. This differs from the 3-element glass product arrays that
    ''' follow, so code that loops over those must not reuse their count here.
    ''' </summary>
    Private m_sGlasSF(1) As String
    ''' <summary>
    ''' This array and the next three all have upper bound 2, so each holds 3 strings. Their setters
    ''' accept only 3-element arrays.
    ''' </summary>
    Private m_sGlasProduktLieferant(2) As String
    Private m_sGlasPermittedBy(2) As String
    Private m_sGlasPermittedAt(2) As String
    ''' <summary>
    ''' 3 Shorts. Clone copies them with Array.Copy, which is enough because Short elements are
    ''' values.
    ''' </summary>
    Private m_iGlasProduktChange(2) As Short
    ''' <summary>
    ''' 3 × 4 = 12 elements. m_tSZR below has 3 × 3 = 9. The setters compare only these totals.
    ''' </summary>
    Private m_tGlas(2, 3) As GlasProduktScheibeGRD
    ''' <summary>
    ''' Shares the first bound 2 with m_tGlas, but its second bound is 2 rather than 3. An index
    ''' pair such as (1, 3) is valid for m_tGlas but throws IndexOutOfRangeException here.
    ''' </summary>
    Private m_tSZR(2, 2) As GlasProduktSZRGRD
    ''' <summary>
    ''' m_tRV and m_tTW each hold 3 structures, indices 0 to 2. m_tSpr below holds only 2.
    ''' </summary>
    Private m_tRV(2) As GlasProduktRandVerbundGRD
    Private m_tTW(2) As GlasProduktTechnischeWerte
    ''' <summary>
    ''' 2 elements, indices 0 and 1. The tSpr setter refuses the 3-element arrays that tRV and tTW
    ''' take.
    ''' </summary>
    Private m_tSpr(1) As GlasProduktSprosse
    ''' <summary>
    ''' 4 strings, the same count as m_stdglas. The two arrays are still checked and copied
    ''' separately, and no setter links their contents.
    ''' </summary>
    Private m_sSoglas(3) As String

    ''' <summary>
    ''' Starts at 0 and accepts any Short. m_iRandVbFarbNr next to it has its own setter, and
    ''' neither setter reads the other field.
    ''' </summary>
    Private m_iRandVbNr As Short
    Private m_iRandVbFarbNr As Short
    ''' <summary>
    ''' Width 6, the same as m_bearbeiter. The beschlag setter rebuilds each value at this width.
    ''' </summary>
    Private m_beschlag As New FixedString(6)
    ''' <summary>
    ''' m_sProfGrpH and m_sProfGrpK are separate plain strings. Their setters refuse Nothing but
    ''' accept String.Empty.
    ''' </summary>
    Private m_sProfGrpH As String = String.Empty
    Private m_sProfGrpK As String = String.Empty

    ''' <summary>
    ''' Starts as a Material of MaterialType.Unknown, so a newly constructed record has a material
    ''' that Clone can copy.
    ''' </summary>
    Private m_material As New Material(MaterialType.Unknown)

    ''' <summary>
    ''' A Byte, so its type alone limits it to 0 to 255. m_yVermPfRie below is the same.
    ''' </summary>
    Private m_yVermUmr As Byte
    Private m_yVermPfRie As Byte
    ''' <summary>
    ''' A single Char that starts as ChrW(0). A record whose pgmversion was never set returns that
    ''' character, not a space.
    ''' </summary>
    Private m_pgmversion As Char
    ''' <summary>
    ''' Width 20, like m_preistab below. Each of the two is rebuilt at its own field's Length when
    ''' set.
    ''' </summary>
    Private m_fenstertyp As New FixedString(20)
    Private m_preistab As New FixedString(20)
    ''' <summary>
    ''' Upper bound 4 gives 5 elements, indices 0 to 4. A value set through lichtzu must have
    ''' exactly 5.
    ''' </summary>
    Private m_lichtzu(4) As Single      ' 4 Stck / 7 Bytes
    ''' <summary>
    ''' 3 Shorts, indices 0 to 2.
    ''' </summary>
    Private m_iSprVar(2) As Short
    ''' <summary>
    ''' 18 elements, indices 0 to 17.
    ''' </summary>
    Private m_iLieferArt(17) As Short
    ''' <summary>
    ''' m_iWienerNr has 3 elements and m_iWienerFarbNr has 3 × 3 = 9. They share the first bound 2,
    ''' but no setter links their contents.
    ''' </summary>
    Private m_iWienerNr(2) As short
    ''' <summary>
    ''' Its setter compares only the total of 9. A 1 × 9 rank-2 array is therefore accepted and laid
    ''' into this 3 × 3 field in row-major order: source element (0, 4) lands at (1, 1).
    ''' </summary>
    Private m_iWienerFarbNr(2, 2) As short

    ''' <summary>
    ''' m_iHolzArt and m_sKantelAufbau share the upper bound 27, so each holds 28 elements.
    ''' </summary>
    Private m_iHolzArt(27) As Short
    Private m_sKantelAufbau(27) As String
    Private m_iAnstrich(5) As Short
    ''' <summary>
    ''' (5, 1) holds 6 × 2 = 12 elements, and m_sAnstrich (5, 3) holds 6 × 4 = 24. The rank-1 arrays
    ''' m_iAnstrich, m_iAnstrichDptr and m_iAnstrichDanz hold 6 each.
    ''' </summary>
    Private m_iAnstrichPalette(5, 1) As Short
    Private m_iAnstrichDptr(5) As Short
    Private m_iAnstrichDanz(5) As Short
    Private m_sAnstrich(5, 3) As String
    ''' <summary>
    ''' (5, 1) gives 6 × 2 = 12 strings, the same shape as m_iAnstrichPalette. The two are set and
    ''' cloned separately.
    ''' </summary>
    Private m_sRalTonH(5, 1) As String
    ''' <summary>
    ''' 5 Shorts, indices 0 to 4. That is one fewer than the 6-element Anstrich arrays above, so
    ''' index 5 is valid there but not here.
    ''' </summary>
    Private m_iMawiHandH(4) As Short       'bei Anstrich handgemischt (3.)     '100113

    ''' <summary>
    ''' m_iAlu and m_sAluText both hold 11 elements, indices 0 to 10.
    ''' </summary>
    Private m_iAlu(10) As Short
    Private m_sAluText(10) As String
    ''' <summary>
    ''' m_iDicht and m_sDicht are independent. Setting one does not update the other.
    ''' </summary>
    Private m_iDicht As Short
    Private m_sDicht As String = String.Empty
    ''' <summary>
    ''' A single Short. m_sVersieg next to it is an array of 4 strings, and the two have separate
    ''' setters.
    ''' </summary>
    Private m_iVersieg As Short
    Private m_sVersieg(3) As String
    ''' <summary>
    ''' The (2, 2) arguments go only to this first collection. A value set through sDuebEntw
    ''' replaces the whole instance.
    ''' </summary>
    Private m_sDuebEntw As New FixedStringCollection(2, 2)
    ''' <summary>
    ''' An array of 3 strings kept next to the m_sDuebEntw collection. Unlike that collection's
    ''' setter, sDuebEntwText copies the elements into this array and does not keep the caller's
    ''' array.
    ''' </summary>
    Private m_sDuebEntwText(2) As String

    ''' <summary>
    ''' 12 Shorts, indices 0 to 11. This matches the first bound of m_sAusf, so an index valid here
    ''' is valid as the first index there.
    ''' </summary>
    Private m_iAusf(11) As Short
    ''' <summary>
    ''' 10 × 2 = 20 TASfarbe elements.
    ''' </summary>
    Private m_tAusfFarben(9, 1) As TASfarbe

    ''' <summary>
    ''' 5 × 2 = 10 strings, one row fewer than m_sRalTonH. Row index 5 exists in m_sRalTonH but
    ''' throws here.
    ''' </summary>
    Private m_sRalTonK(4, 1) As String
    ''' <summary>
    ''' 4 Shorts, indices 0 to 3.
    ''' </summary>
    Private m_iAusfMawiHand(3) As Short  'bei kunststoff handgemischt

    ''' <summary>
    ''' m_sPalGll, m_sAttrGll, m_sRalGll and m_iMawiHandGll all have bounds (3, 1), which is 4 × 2 =
    ''' 8 elements each. The same index pair is therefore valid in all four arrays.
    ''' </summary>
    Private m_sPalGll(3, 1) As String
    Private m_sAttrGll(3, 1) As String
    Private m_sRalGll(3, 1) As String
    Private m_iMawiHandGll(3, 1) As Short

    ''' <summary>
    ''' This group of four shares bounds (3, 2), which is 4 × 3 = 12 elements each. An index pair
    ''' valid in one array is valid in all four.
    ''' </summary>
    Private m_sPal1farbig(3, 2) As String
    Private m_sAttr1farbig(3, 2) As String
    Private m_sRal1farbig(3, 2) As String
    Private m_iMawiHand1farbig(3, 2) As Short

    ''' <summary>
    ''' 3 × 34 × 3 = 306 Shorts. m_bRGBda below has the same first two bounds and holds 3 × 34 = 102
    ''' flags.
    ''' </summary>
    Private m_iRGB(2, 33, 2) As Short
    Private m_bRGBda(2, 33) As Boolean

    ''' <summary>
    ''' 12 × 4 = 48 strings. Its first bound, 11, is the same as that of m_iAusf.
    ''' </summary>
    Private m_sAusf(11, 3) As String

    ''' <summary>
    ''' A plain string. The setter refuses Nothing but imposes no length.
    ''' </summary>
    Private m_sAusfTrennKz As String = String.Empty
    ''' <summary>
    ''' This array and the next five share bounds (2, 1), which is 3 × 2 = 6 elements each. Each
    ''' setter requires exactly 6.
    ''' </summary>
    Private m_sAusfPalette(2, 1) As String
    Private m_sAusfDrucktextI(2, 1) As String
    Private m_sAusfDrucktextVarI(2, 1) As String
    Private m_sAusfDrucktextVarA(2, 1) As String
    Private m_sAusfDrucktextA(2, 1) As String
    Private m_iAusfPaletteHand(2, 1) As Short
    ''' <summary>
    ''' Created with the arguments (4, 2). The sVbTausch setter replaces this instance with the
    ''' caller's, so these arguments apply only until the first set.
    ''' </summary>
    Private m_sVbTausch As New FixedStringCollection(4, 2)

    ''' <summary>
    ''' m_rolladen, m_rollanoben and m_rollanunten are each 20 wide. Each setter rebuilds at its own
    ''' field's Length, so changing one declaration changes only that field.
    ''' </summary>
    Private m_rolladen As New FixedString(20)
    Private m_rollanoben As New FixedString(20)  ' Rollladensystem an Oberkante Blend-
    Private m_rollanunten As New FixedString(20)  ' rahmen bzw. Fensterbrett
    ''' <summary>
    ''' A Single stored as given, with no range check.
    ''' </summary>
    Private m_rollfuehrseitl As Single 'PRW1038 23112006
    ''' <summary>
    ''' 6 elements, indices 0 to 5.
    ''' </summary>
    Private m_rollmasse(5) As Single ' 2 Maße und 2 Stück Nebenlichtanschlag +oberes maß noch dazu : 26.01.2008 PRW1038
    ''' <summary>
    ''' A Char that holds ChrW(0) until rollvermassung is set.
    ''' </summary>
    Private m_rollvermassung As Char
    ''' <summary>
    ''' This FixedString and the next three all have width 20. Each is rebuilt at its own width on
    ''' every set.
    ''' </summary>
    Private m_sKastenSystem As New FixedString(20)  ' Kastensystem
    Private m_sKasten As New FixedString(20)     ' Kastenausführung
    Private m_sPanzerSystem As New FixedString(20)  ' Rollladensystem Oberpanzer
    Private m_sBediensystem As New FixedString(20)                          'Bedienteilsystem des Rollladens
    ''' <summary>
    ''' Accepts any Short, because the iBedienSeite setter has no range check.
    ''' </summary>
    Private m_iBedienSeite As Short                                         'Seite des Bedienteils
    ''' <summary>
    ''' 6 Shorts, indices 0 to 5.
    ''' </summary>
    Private m_iRollAusfuehrung(5) As Short
    ''' <summary>
    ''' Created with (5, 25). Like the other collections, it is replaced as a whole when
    ''' sRollAusfuehrungtext is set.
    ''' </summary>
    Private m_sRollAusfuehrungtext As New FixedStringCollection(5, 25)
    ''' <summary>
    ''' m_iRollAusfuehrungStd and m_tRollAusfFarben both hold 14 elements, indices 0 to 13.
    ''' </summary>
    Private m_iRollAusfuehrungStd(13) As Short
    Private m_tRollAusfFarben(13) As TASfarbe

    ''' <summary>
    ''' Starts at 0 and stores any Short. No setter checks it against a table, so a negative value
    ''' is kept as well.
    ''' </summary>
    Private m_iPtrAnsOben As Short                                          ' Zeiger auf Ansichtsart oben
    Private m_iPtrAnsUnten As Short                                        ' Zeiger auf Ansichtsart unten
    Private m_iPtrRolladensystem As Short                                 ' Pointer auf Sortimentstabelle Rolladensystem

    ''' <summary>
    ''' Declared as Char despite the s prefix, so it holds exactly one character and starts as
    ''' ChrW(0).
    ''' </summary>
    Private m_sRolladenMassBasis As Char                                    ' Massbasis der Maßangaben/-formeln
    ''' <summary>
    ''' A Single that is stored exactly as set. No code in this class computes it.
    ''' </summary>
    Private m_eLichteRahmen As Single                                       ' Berechneter Wert der Lichten Rahmengroesse

    ''' <summary>
    ''' Typed Short despite the b prefix, so any Short value is kept.
    ''' </summary>
    Private m_bRolladenAenderung As Short                                    ' Indikator, ob Rolladenrecord geändert wurde


    'RfmKasten
    Private m_sSystemJ As String = String.Empty
    ''' <summary>
    ''' The eleven plain strings from m_sSystemJ to m_sGewebeFarbe all start as String.Empty. Their
    ''' setters refuse Nothing, so their getters never return Nothing.
    ''' </summary>
    Private m_sSystemAusfJ As String = String.Empty
    Private m_sBedienArtJ As String = String.Empty
    Private m_sBedienArtAltJ As String = String.Empty
    Private m_sLamellenFarbe As String = String.Empty
    ''' <summary>
    ''' The fields ending in F follow the same naming as those ending in J above, but each is set
    ''' and copied on its own. No setter keeps a pair in step.
    ''' </summary>
    Private m_sSystemF As String = String.Empty
    Private m_sSystemAusfF As String = String.Empty
    Private m_sBedienArtF As String = String.Empty
    Private m_sBedienArtAltF As String = String.Empty
    Private m_sSchienenFarbe As String = String.Empty
    Private m_sGewebeFarbe As String = String.Empty


    ''' <summary>
    ''' Width 11, the same as m_sprrahm, m_sYsprEnd, m_sAeIrEnd, m_sMehrfEnd and both Basisprofil
    ''' fields. Each of these is rebuilt at 11 on set.
    ''' </summary>
    Private m_bldholz As New FixedString(11)                               ' 11 Bytes inkl. Fremdsprachen
    ''' <summary>
    ''' 3 strings. m_evsholz has the same count, while m_aprofil between them has 5.
    ''' </summary>
    Private m_flgholz(2) As String
    ''' <summary>
    ''' 5 strings, indices 0 to 4.
    ''' </summary>
    Private m_aprofil(4) As String
    Private m_evsholz(2) As String
    Private m_sprrahm As New FixedString(11)                            ' 6+5 Byte Sprossenrahmen-Farbe
    ''' <summary>
    ''' A plain String. The one-character note is not enforced, so a longer string is stored as
    ''' given.
    ''' </summary>
    Private m_sDichtSys As String = String.Empty                  ' 1 Kennzeichen
    Private m_sSerie As String = String.Empty                          ' ein Zeichen
    Private m_sVglVar As String = String.Empty                                ' ein Zeichen
    Private m_sVstVar As String = String.Empty                                ' ein Zeichen
    ''' <summary>
    ''' No length is noted here, unlike m_sVstVar. Both setters accept any non-Nothing string.
    ''' </summary>
    Private m_sVstVarGrd As String = String.Empty
    ''' <summary>
    ''' A Short that starts at 0 and is stored without checks.
    ''' </summary>
    Private m_iVstKatGrd As Short
    ''' <summary>
    ''' A plain String, whereas m_bldholz is a FixedString of width 11. A value set here keeps its
    ''' own length.
    ''' </summary>
    Private m_bldkunst As String = String.Empty                    ' 9 Byte inkl. Fremdsprachen
    ''' <summary>
    ''' m_flgkunst and m_evskunst hold 3 strings each, the same as m_flgholz and m_evsholz.
    ''' </summary>
    Private m_flgkunst(2) As String
    Private m_evskunst(2) As String
    ''' <summary>
    ''' m_sRschiene and m_iPtrRS share the upper bound 3, so each holds 4 elements.
    ''' </summary>
    Private m_sRschiene(3) As String
    Private m_iPtrRS(3) As Short
    ''' <summary>
    ''' (3, 2) gives 4 × 3 = 12 strings. m_klinkmass (2, 2) below gives 3 × 3 = 9 Singles.
    ''' </summary>
    Private m_sKlinksch(3, 2) As String
    Private m_klinkmass(2, 2) As Single
    ''' <summary>
    ''' m_iPtrAbdeck, m_iAbdeckKenn and m_sAbdeckFormel each have 3 elements, indices 0 to 2. One
    ''' index is therefore valid in all three.
    ''' </summary>
    Private m_iPtrAbdeck(2) As Short
    Private m_iAbdeckKenn(2) As Short
    Private m_sAbdeckFormel(2) As String
    ''' <summary>
    ''' Created with the arguments (2, 11). The vgltab setter replaces it with the caller's instance
    ''' without checking those sizes.
    ''' </summary>
    Private m_vgltab As New FixedStringCollection(2, 11)
    ''' <summary>
    ''' Width 5. The textListe setter rebuilds each value at this width.
    ''' </summary>
    Private m_textListe As New FixedString(5)                          ' Nr. der Textliste
    ''' <summary>
    ''' 6 Singles, indices 0 to 5.
    ''' </summary>
    Private m_segment(5) As Single
    ''' <summary>
    ''' 2 Shorts. m_sProfTeilenEnd and m_sAnkerpunktEnd below also hold 2 elements each.
    ''' </summary>
    Private m_iPtrSegmEnd(1) As Short
    ''' <summary>
    ''' 4 Shorts, indices 0 to 3.
    ''' </summary>
    Private m_segmans(3) As Short
    ''' <summary>
    ''' 3 Shorts, indices 0 to 2.
    ''' </summary>
    Private m_iSegmGrzBr(2) As Short
    Private m_sYsprEnd As New FixedString(11)
    Private m_sProfTeilenEnd(1) As String
    Private m_sAnkerpunktEnd(1) As String
    Private m_sAeIrEnd As New FixedString(11)                                'Änderungslinien gefüllt?
    Private m_sMehrfEnd As New FixedString(11)
    ''' <summary>
    ''' A Single stored as given.
    ''' </summary>
    Private m_grzwinksegm As Single
    ''' <summary>
    ''' m_steuaufdH and m_steuaufdK are single Chars that start at ChrW(0) and are set
    ''' independently.
    ''' </summary>
    Private m_steuaufdH As Char                                            '' 05.10.2006
    Private m_steuaufdK As Char                                            '' 05.10.2006
    ''' <summary>
    ''' m_iUmV and m_iEkV each hold 5 Shorts, indices 0 to 4.
    ''' </summary>
    Private m_iUmV(4) As Short
    Private m_iEkV(4) As Short
    ''' <summary>
    ''' m_gstatus and m_vstatus are separate Chars, each starting at ChrW(0).
    ''' </summary>
    Private m_gstatus As Char
    Private m_vstatus As Char
    ''' <summary>
    ''' A Byte, so its type restricts it to 0 to 255.
    ''' </summary>
    Private m_yBerPrf As Byte
    ''' <summary>
    ''' m_bldr and the four Short fields after it start at 0 and are stored without range checks.
    ''' </summary>
    Private m_bldr As Short
    Private m_tw As Short
    Private m_ts As Short
    Private m_webene As Short
    Private m_sebene As Short
    ''' <summary>
    ''' A Char that starts at ChrW(0).
    ''' </summary>
    Private m_aenderung As Char
    ''' <summary>
    ''' merkmal and merkmal1 to merkmal11 are twelve Chars in all. Each has its own property without
    ''' validation and starts as ChrW(0).
    ''' </summary>
    Private m_merkmal As Char
    Private m_merkmal1 As Char
    Private m_merkmal2 As Char
    Private m_merkmal3 As Char
    Private m_merkmal4 As Char
    Private m_merkmal5 As Char
    Private m_merkmal6 As Char
    Private m_merkmal7 As Char
    Private m_merkmal8 As Char
    Private m_merkmal9 As Char
    Private m_merkmal10 As Char
    Private m_merkmal11 As Char
    ''' <summary>
    ''' aktion and aktion1 to aktion4, five Chars in all, behave the same way: no validation,
    ''' starting at ChrW(0).
    ''' </summary>
    Private m_aktion As Char
    Private m_aktion1 As Char
    Private m_aktion2 As Char
    Private m_aktion3 As Char
    Private m_aktion4 As Char
    ''' <summary>
    ''' A Char that starts at ChrW(0).
    ''' </summary>
    Private m_typinfo As Char
    ''' <summary>
    ''' A Char despite the s prefix, so it holds one character.
    ''' </summary>
    Private m_sPtkInfo As Char
    ''' <summary>
    ''' m_breitetyp and m_hoehetyp are Singles stored as set, with no check that either is positive.
    ''' </summary>
    Private m_breitetyp As Single
    Private m_hoehetyp As Single
    ''' <summary>
    ''' A Short, so it holds whole numbers from -32768 to 32767.
    ''' </summary>
    Private m_achsmass As Short
    ''' <summary>
    ''' A Short that starts at 0.
    ''' </summary>
    Private m_uniint As Short
    ''' <summary>
    ''' The (2, 1) arguments size only the initial collection. The bldstatus setter replaces it with
    ''' the caller's instance.
    ''' </summary>
    Private m_bldstatus As New FixedStringCollection(2, 1)
    ''' <summary>
    ''' m_flgstatus and m_kalkberech are single Chars that start at ChrW(0).
    ''' </summary>
    Private m_flgstatus As Char
    Private m_kalkberech As Char

    ''' <summary>
    ''' The Boolean flags from here to m_bAbdeckSpr45 start False. Each is changed only through its
    ''' own property.
    ''' </summary>
    Private m_bAluGlasDickeKorrektur As Boolean
    Private m_bTabelleLaengsstossAuswerten As Boolean                       ' 20100203 Laengsstoßtabelle auswerten bei AL146 Glasfalz
    ''' <summary>
    ''' A Boolean that starts False.
    ''' </summary>
    Private m_bRolladenStulpAufAchse As Boolean
    ''' <summary>
    ''' m_bTeilbogenAuswertung and m_bTeilbogenMaterial are separate Booleans. No setter stops both
    ''' from being True, or both False, at the same time.
    ''' </summary>
    Private m_bTeilbogenAuswertung As Boolean                               ' True: An Teilbogenfenstern soll die Auswertung
    Private m_bTeilbogenMaterial As Boolean   '                             ' False: An Teilbogenfenstern soll das Gesamtbogenmaterial mit Abzug ausgegeben werden

    'Abdeckkappe und sechseckige Sprossen
    Private m_bAbdeckSpr45 As Boolean

    'neuimix
    Private m_NachKomma As Short

    ''' <summary>
    ''' A Short that starts at 0. Its setter does not compare it with m_NachKomma.
    ''' </summary>
    Private m_rundungsformat As Short
    ''' <summary>
    ''' m_eGrzLgGll, m_eGrzQuetsch and m_eQuetsch are Singles stored as given, with no range checks.
    ''' </summary>
    Private m_eGrzLgGll As Single       'Grenzlänge für Langschenkelglasleistenauswertung
    Private m_eGrzQuetsch As Single     'Grenze Umschalten von Pfosten/Riegel einfach zu Pfosten/Riegel verquetscht
    Private m_eQuetsch As Single        'Mehraufpreis pro verquetschtes Eckverbindungsstück

    Private m_iKorrBogen As Short   '0=nein (default), 1=ja
    ''' <summary>
    ''' Starts at 0.
    ''' </summary>
    Private m_iIPSChip As Short

    ''' <summary>
    ''' The Alt and Neu fields are independent FixedStrings of width 11. Setting one does not change
    ''' the other.
    ''' </summary>
    Private m_sBasisprofilAlt As New FixedString(11)
    Private m_sBasisprofilNeu As New FixedString(11)

    ''' <summary>
    ''' A Single stored as given.
    ''' </summary>
    Private m_eBasisprofilbreite As Single
    ''' <summary>
    ''' A plain String that starts as String.Empty. Its setter refuses Nothing.
    ''' </summary>
    Private m_sGrdSchema As String = String.Empty

    '2017 Grundmodelle auch weitere Varianten
    Private m_sGrdVariante As String() = New String(4) {}
    ''' <summary>
    ''' New String(2) {} also gives an upper bound, so this holds 3 elements. m_sGrdVariante above
    ''' holds 5.
    ''' </summary>
    Private m_sAluPlusVar As String() = New String(2) {}

    '2020 Material-Structuring
    Private m_sBearbSysteme As String() = New String(14) {}  'Kumulation der Bearbsysteme zu den Materialien
    ''' <summary>
    ''' m_iPtrBearbSys and m_sBearbSysteme above both hold 15 elements, indices 0 to 14.
    ''' </summary>
    Private m_iPtrBearbSys As Short() = New Short(14) {}

    'Kasten RGB-Werte
    Private m_iRGBKasten As Short() = New Short(3) {}
    'Kasten Blende RGB-Werte
    Private m_iRGBKastenBlende As Short() = New Short(3) {}

    'Quickplaner Verbundbreite
    Private m_tRandverbundVorgabe As GrdRandverbundVorgabe = New GrdRandverbundVorgabe()

    ''' <summary>
    ''' Passes every array field to Utility.Initialize. The String, Short, Single and Boolean arrays
    ''' get the default shown. The structure arrays use the overload without a default. A new array
    ''' field has to be listed here as well to be handled the same way.
    ''' </summary>
    Public Sub New()
        ' stdglas here is the property getter, which returns m_stdglas. The field's own array is
        ' therefore handed to Utility.Initialize, not a copy.
        Utility.Initialize(Of String)(stdglas, String.Empty)
        Utility.Initialize(Of Short)(iGlasMerkmale, 0S)
        ' This line names the field m_bGlasNehmeDatenFlg rather than the property. Because the
        ' getter returns the same array, the target is the same either way.
        Utility.Initialize(Of Boolean)(m_bGlasNehmeDatenFlg, False)
        Utility.Initialize(Of Boolean)(bGlasTWOutOfDate, False)
        Utility.Initialize(Of String)(sGlasSF, String.Empty)
        Utility.Initialize(Of String)(sGlasProduktLieferant, String.Empty)
        Utility.Initialize(Of String)(sGlasPermittedBy, String.Empty)
        Utility.Initialize(Of String)(sGlasPermittedAt, String.Empty)
        Utility.Initialize(Of Short)(iGlasProduktChange, 0S)
        ' The structure arrays here are passed without a default value, which uses the other
        ' overload of Utility.Initialize. tGlas is the 3 × 4 array of 12 elements.
        Utility.Initialize(Of GlasProduktScheibeGRD)(tGlas)
        Utility.Initialize(Of GlasProduktSZRGRD)(tSZR)
        Utility.Initialize(Of GlasProduktRandVerbundGRD)(tRV)
        Utility.Initialize(Of GlasProduktTechnischeWerte)(tTW)
        Utility.Initialize(Of GlasProduktSprosse)(tSpr)
        ' sSoglas is the 4-element string array, set up with String.Empty like the other string
        ' arrays.
        Utility.Initialize(Of String)(sSoglas, String.Empty)
        ' Singles get 0.0F. The F suffix makes the literal a Single, so the generic argument and
        ' the default agree.
        Utility.Initialize(Of Single)(lichtzu, 0.0F)
        Utility.Initialize(Of Short)(iLieferArt, 0S)
        Utility.Initialize(Of Short)(iSprVar, 0S)
        Utility.Initialize(Of Short)(iWienerNr, 0S)
        ' iWienerFarbNr is rank 2, yet the same call form is used as for the rank-1 arrays around
        ' it.
        Utility.Initialize(Of Short)(iWienerFarbNr, 0S)
        Utility.Initialize(Of Short)(iHolzArt, 0S)
        Utility.Initialize(Of String)(sKantelAufbau, String.Empty)
        Utility.Initialize(Of Short)(iAnstrich, 0S)
        Utility.Initialize(Of Short)(iAnstrichPalette, 0S)
        Utility.Initialize(Of Short)(iAnstrichDptr, 0S)
        Utility.Initialize(Of Short)(iAnstrichDanz, 0S)
        Utility.Initialize(Of String)(sAnstrich, String.Empty)
        ' m_sRalTonH is passed by field name. The getter would return the same array, so the
        ' result is unchanged.
        Utility.Initialize(Of String)(m_sRalTonH, String.Empty)
        Utility.Initialize(Of Short)(iMawiHandH, 0S)
        Utility.Initialize(Of Short)(iAlu, 0S)
        Utility.Initialize(Of String)(sVersieg, String.Empty)
        Utility.Initialize(Of String)(sDuebEntwText, String.Empty)
        Utility.Initialize(Of Short)(iAusf, 0S)
        ' tAusfFarben is the 10 × 2 TASfarbe array of 20 elements. As a structure array it is
        ' passed without a default.
        Utility.Initialize(Of TASfarbe)(tAusfFarben)
        Utility.Initialize(Of String)(m_sAluText, String.Empty)
        Utility.Initialize(Of String)(m_sRalTonK, String.Empty)
        Utility.Initialize(Of Short)(iAusfMawiHand, 0S)
        Utility.Initialize(Of String)(m_sPalGll, String.Empty)
        Utility.Initialize(Of String)(m_sAttrGll, String.Empty)
        Utility.Initialize(Of String)(m_sRalGll, String.Empty)
        Utility.Initialize(Of Short)(m_iMawiHandGll, 0S)
        Utility.Initialize(Of String)(m_sPal1farbig, String.Empty)
        Utility.Initialize(Of String)(m_sAttr1farbig, String.Empty)
        Utility.Initialize(Of String)(m_sRal1farbig, String.Empty)
        Utility.Initialize(Of Short)(m_iMawiHand1farbig, 0S)
        ' iRGB is the rank-3 array of 306 Shorts, and it is handled with the same call form as the
        ' rank-1 and rank-2 arrays.
        Utility.Initialize(Of Short)(iRGB, 0S)
        Utility.Initialize(Of Boolean)(bRGBda, False)
        Utility.Initialize(Of String)(sAusf, String.Empty)
        Utility.Initialize(Of String)(sAusfPalette, String.Empty)
        Utility.Initialize(Of String)(sAusfDrucktextI, String.Empty)
        Utility.Initialize(Of String)(sAusfDrucktextVarI, String.Empty)
        Utility.Initialize(Of String)(sAusfDrucktextA, String.Empty)
        Utility.Initialize(Of String)(sAusfDrucktextVarA, String.Empty)
        Utility.Initialize(Of Short)(iAusfPaletteHand, 0S)
        ' rollmasse holds 6 Singles, each given 0.0F.
        Utility.Initialize(Of Single)(rollmasse, 0.0F)
        Utility.Initialize(Of Short)(iRollAusfuehrung, 0S)
        Utility.Initialize(Of Short)(iRollAusfuehrungStd, 0S)
        ' tRollAusfFarben is the 14-element TASfarbe array, passed without a default like
        ' tAusfFarben.
        Utility.Initialize(Of TASfarbe)(tRollAusfFarben)
        Utility.Initialize(Of String)(flgholz, String.Empty)
        Utility.Initialize(Of String)(aprofil, String.Empty)
        Utility.Initialize(Of String)(evsholz, String.Empty)
        Utility.Initialize(Of String)(flgkunst, String.Empty)
        Utility.Initialize(Of String)(evskunst, String.Empty)
        Utility.Initialize(Of String)(sRschiene, String.Empty)
        Utility.Initialize(Of Short)(iPtrRS, 0S)
        ' sKlinksch is 4 × 3 = 12 strings, and klinkmass on the next line is 3 × 3 = 9 Singles.
        Utility.Initialize(Of String)(sKlinksch, String.Empty)
        Utility.Initialize(Of Single)(klinkmass, 0.0F)
        Utility.Initialize(Of Short)(iPtrAbdeck, 0S)
        Utility.Initialize(Of Short)(iAbdeckKenn, 0S)
        Utility.Initialize(Of String)(sAbdeckFormel, String.Empty)
        ' Me.segment is the property, which returns m_segment, so this is the same kind of call as
        ' the others.
        Utility.Initialize(Of Single)(Me.segment, 0.0F)
        Utility.Initialize(Of Short)(iPtrSegmEnd, 0S)
        Utility.Initialize(Of Short)(segmans, 0S)
        Utility.Initialize(Of Short)(iSegmGrzBr, 0S)
        Utility.Initialize(Of String)(sProfTeilenEnd, String.Empty)
        Utility.Initialize(Of String)(sAnkerpunktEnd, String.Empty)
        Utility.Initialize(Of Short)(iUmV, 0S)
        Utility.Initialize(Of Short)(iEkV, 0S)
        ' m_sGrdVariante, m_sAluPlusVar and m_sBearbSysteme were created with New T(n) {}. They
        ' are passed by field name, which reaches the same arrays as their properties.
        Utility.Initialize(Of String)(m_sGrdVariante, String.Empty)
        Utility.Initialize(Of String)(m_sAluPlusVar, String.Empty)
        Utility.Initialize(Of String)(m_sBearbSysteme, String.Empty)
        Utility.Initialize(Of Short)(iPtrBearbSys, 0S)
        ' iRGBKasten and iRGBKastenBlende hold 4 Shorts each.
        Utility.Initialize(Of Short)(iRGBKasten, 0S)
        Utility.Initialize(Of Short)(iRGBKastenBlende, 0S)
    End Sub

    '*** PROPERTIES     ***********************************************************
    Public Property sHerstellerKunst As String
        Get
            ' Never returns Nothing, because the field starts as String.Empty and the setter below
            ' refuses Nothing.
            Return m_sHerstellerKunst
        End Get
        Set(ByVal Value As String)
            ' The null check runs before the assignment, so a refused Nothing leaves the previous
            ' value in place.
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            m_sHerstellerKunst = Value
        End Set
    End Property
    Public Property sHerstellerRollladen As String
        Get
            Return m_sHerstellerRollladen
        End Get
        Set(ByVal Value As String)
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            m_sHerstellerRollladen = Value
        End Set
    End Property
    Public Property bearbeiter As FixedString
        Get
            ' Returns the stored FixedString itself, not a copy.
            Return m_bearbeiter
        End Get
        Set(ByVal Value As FixedString)
            ' Checked first because the next line passes Value to the FixedString constructor, and
            ' the record's field is only replaced once that succeeds.
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            ' The value passed in is not stored. A New FixedString is built with the current
            ' field's Length, here 6, so the field keeps its declared width whatever width the
            ' argument has. The caller's instance is never held by this record.
            m_bearbeiter = New FixedString(m_bearbeiter.Length, Value)
        End Set
    End Property
    Public Property fertauftrnr As String
        Get
            Return m_fertauftrnr
        End Get
        Set(ByVal Value As String)
            ' An empty string passes this check. Only Nothing is refused.
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            m_fertauftrnr = Value
        End Set
    End Property
    Public Property auftrnr As String
        Get
            Return m_auftrnr
        End Get
        Set(ByVal Value As String)
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            m_auftrnr = Value
        End Set
    End Property
    Public Property auftrind As Short
        Get
            Return m_auftrind
        End Get
        Set(ByVal Value As Short)
            ' Like every value-type property in this class, the setter stores any Short without
            ' checks.
            m_auftrind = Value
        End Set
    End Property
    Public Property datendung As String
        Get
            Return m_datendung
        End Get
        Set(ByVal Value As String)
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            m_datendung = Value
        End Set
    End Property
    Public Property posnr As String
        Get
            Return m_posnr
        End Get
        Set(ByVal Value As String)
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            m_posnr = Value
        End Set
    End Property
    Public Property physpos As FixedString
        Get
            Return m_physpos
        End Get
        Set(ByVal Value As FixedString)
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            ' Rebuilt at m_physpos.Length, which is 4. The current field's width is passed on each
            ' time, so the value read later has width 4 as well.
            m_physpos = New FixedString(m_physpos.Length, Value)
        End Set
    End Property
    Public Property posken As Char
        Get
            Return m_posken
        End Get
        Set(ByVal Value As Char)
            ' Any Char is stored, ChrW(0) included.
            m_posken = Value
        End Set
    End Property
    Public Property posind As Short
        Get
            Return m_posind
        End Get
        Set(ByVal Value As Short)
            m_posind = Value
        End Set
    End Property

    Public Property iPosfolgeIndex As short
       Get
          Return m_iPosfolgeIndex
       End Get
       Set(ByVal Value As short)
          ' Any Short is stored, negative values included.
          m_iPosfolgeIndex = Value
       End Set
    End Property

    Public Property iNumPos As Short
        Get
            Return m_iNumPos
        End Get
        Set(ByVal value As Short)
            m_iNumPos = value
        End Set
     End Property

    Public Property stck As Single
        Get
            Return m_stck
        End Get
        Set(ByVal Value As Single)
            ' Stored as given. Clone copies it by plain assignment.
            m_stck = Value
        End Set
    End Property
    Public Property matpreis As FixedString
        Get
            Return m_matpreis
        End Get
        Set(ByVal Value As FixedString)
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            ' Rebuilt at 8 characters, the width of m_matpreis.
            m_matpreis = New FixedString(m_matpreis.Length, Value)
        End Set
    End Property
    Public Property glas As FixedString
        Get
            Return m_glas
        End Get
        Set(ByVal Value As FixedString)
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            ' The new value is built at 7 characters, the width of m_glas.
            m_glas = New FixedString(m_glas.Length, Value)
        End Set
    End Property
    Public Property sGlasMapping As FixedString
        Get
            Return m_sGlasMapping
        End Get
        Set(ByVal Value As FixedString)
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            ' Rebuilt at 7, the same width as glas, but from this field's own Length.
            m_sGlasMapping = New FixedString(m_sGlasMapping.Length, Value)
        End Set
    End Property
    Public Property glaslief As FixedString
        Get
            Return m_glaslief
        End Get
        Set(ByVal Value As FixedString)
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            ' Built at 15 characters, the width of m_glaslief.
            m_glaslief = New FixedString(m_glaslief.Length, Value)
        End Set
    End Property
    Public Property glasliefnr As FixedString
        Get
            Return m_glasliefnr
        End Get
        Set(ByVal Value As FixedString)
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            ' Rebuilt at 2 characters, the width of m_glasliefnr.
            m_glasliefnr = New FixedString(m_glasliefnr.Length, Value)
        End Set
    End Property
    Public Property lief As FixedString
        Get
            Return m_lief
        End Get
        Set(ByVal Value As FixedString)
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            ' Rebuilt at 15, the width of m_lief.
            m_lief = New FixedString(m_lief.Length, Value)
        End Set
    End Property
    Public Property liefnr As FixedString
        Get
            Return m_liefnr
        End Get
        Set(ByVal Value As FixedString)
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            ' Rebuilt at 2, the width of m_liefnr.
            m_liefnr = New FixedString(m_liefnr.Length, Value)
        End Set
    End Property
    Public Property kgpreiskalk As Single
        Get
            Return m_kgpreiskalk
        End Get
        Set(ByVal Value As Single)
            ' Any Single is stored.
            m_kgpreiskalk = Value
        End Set
    End Property
    Public Property stdglas As String()
        Get
            ' Returns the internal array, not a copy. Writing into the returned array changes this
            ' record directly and skips the setter's checks. Clone relies on this to fill the
            ' copy's arrays in place.
            Return m_stdglas
        End Get
        Set(ByVal Value As String())
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            ' The check compares only the total element count, here 4 (bounds 0 to 3). A shorter
            ' or longer array throws ArgumentOutOfRangeException before anything is copied, so the
            ' field keeps its old contents.
            If ((m_stdglas.Length <> Value.Length)) Then Throw New ArgumentOutOfRangeException("value")
            ' Copies into the existing array instead of keeping the caller's array. Later changes
            ' to the caller's array therefore do not reach this record. String elements are taken
            ' over as they are, Nothing included.
            Array.Copy(Value, m_stdglas, Value.Length)

        End Set
    End Property
    Public Property iGlasMerkmale As Short()
        Get
            ' Returns the live 3-element array. A write such as iGlasMerkmale(0) = 5 changes this
            ' record without going through the setter.
            Return m_iGlasMerkmale
        End Get
        Set(ByVal Value As Short())
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            ' Exactly 3 elements are required. New Short(3) {} has 4 elements and is refused with
            ' ArgumentOutOfRangeException before anything is copied.
            If ((m_iGlasMerkmale.Length <> Value.Length)) Then Throw New ArgumentOutOfRangeException("value")
            ' Short elements are values, so after this copy the record and the caller hold
            ' independent data.
            Array.Copy(Value, m_iGlasMerkmale, Value.Length)

        End Set
    End Property
    Public Property bGlasNehmeDatenFlg As Boolean()
        Get
            Return m_bGlasNehmeDatenFlg
        End Get
        Set(ByVal Value As Boolean())
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            ' Exactly 2 elements are required. New Boolean(1) {} passes, while New Boolean(2) {}
            ' with 3 elements is refused.
            If ((m_bGlasNehmeDatenFlg.Length <> Value.Length)) Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(Value, m_bGlasNehmeDatenFlg, Value.Length)

        End Set
    End Property
    Public Property bGlasTWOutOfDate As Boolean()
        Get
            Return m_bGlasTWOutOfDate
        End Get
        Set(ByVal Value As Boolean())
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            ' Exactly 3 flags are required, indices 0 to 2.
            If ((m_bGlasTWOutOfDate.Length <> Value.Length)) Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(Value, m_bGlasTWOutOfDate, Value.Length)

        End Set
    End Property
    Public Property sGlasSF As String()
        Get
            Return m_sGlasSF
        End Get
        Set(ByVal Value As String())
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            ' Exactly 2 strings are required. This differs from the 3 required by the glass
            ' product string setters that follow.
            If ((m_sGlasSF.Length <> Value.Length)) Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(Value, m_sGlasSF, Value.Length)

        End Set
    End Property
    Public Property sGlasProduktLieferant As String()
        Get
            Return m_sGlasProduktLieferant
        End Get
        Set(ByVal Value As String())
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            ' Exactly 3 strings are required. The elements are copied as references, and Nothing
            ' entries are taken over as well.
            If ((m_sGlasProduktLieferant.Length <> Value.Length)) Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(Value, m_sGlasProduktLieferant, Value.Length)

        End Set
    End Property
    Public Property sGlasPermittedBy As String()
        Get
            Return m_sGlasPermittedBy
        End Get
        Set(ByVal Value As String())
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            ' Exactly 3 strings are required.
            If ((m_sGlasPermittedBy.Length <> Value.Length)) Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(Value, m_sGlasPermittedBy, Value.Length)

        End Set
    End Property
    Public Property sGlasPermittedAt As String()
        Get
            Return m_sGlasPermittedAt
        End Get
        Set(ByVal Value As String())
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            ' Exactly 3 strings are required.
            If ((m_sGlasPermittedAt.Length <> Value.Length)) Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(Value, m_sGlasPermittedAt, Value.Length)

        End Set
    End Property
    Public Property iGlasProduktChange As Short()
        Get
            Return m_iGlasProduktChange
        End Get
        Set(ByVal Value As Short())
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            ' Exactly 3 Shorts are required.
            If ((m_iGlasProduktChange.Length <> Value.Length)) Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(Value, m_iGlasProduktChange, Value.Length)

        End Set
    End Property
    Public Property tGlas As GlasProduktScheibeGRD(,)
        Get
            ' Returns the field itself. Clone uses this getter on the new record to get the target
            ' passed to Utility.Clone.
            Return m_tGlas
        End Get
        Set(ByVal Value As GlasProduktScheibeGRD(,))
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            ' Only the total element count is compared: tGlas is declared (2, 3), so 3 × 4 = 12
            ' elements. Any rank-2 array of 12 elements passes, for example a 4 × 3 one.
            ' Array.Copy then fills the 3 × 4 field in row-major order, so elements end up at
            ' different index pairs. An array of another rank with Length 12 also passes the
            ' check, but Array.Copy then throws a RankException.
            If ((m_tGlas.Length <> Value.Length)) Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(Value, m_tGlas, Value.Length)

        End Set
    End Property
    Public Property tSZR As GlasProduktSZRGRD(,)
        Get
            Return m_tSZR
        End Get
        Set(ByVal Value As GlasProduktSZRGRD(,))
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            ' 9 elements, 3 × 3. As for tGlas, only the total is compared, so a 1 × 9 array passes
            ' and is laid out row by row.
            If ((m_tSZR.Length <> Value.Length)) Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(Value, m_tSZR, Value.Length)

        End Set
    End Property
    Public Property tRV As GlasProduktRandVerbundGRD()
        Get
            Return m_tRV
        End Get
        Set(ByVal Value As GlasProduktRandVerbundGRD())
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            ' Exactly 3 elements are required.
            If ((m_tRV.Length <> Value.Length)) Then Throw New ArgumentOutOfRangeException("value")
            ' Array.Copy copies each element as it is stored in the array. Whether caller and
            ' record then share data depends on whether GlasProduktRandVerbundGRD is a value type
            ' or a reference type.
            Array.Copy(Value, m_tRV, Value.Length)

        End Set
    End Property
    Public Property tTW As GlasProduktTechnischeWerte()
        Get
            Return m_tTW
        End Get
        Set(ByVal Value As GlasProduktTechnischeWerte())
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            ' Exactly 3 elements are required.
            If ((m_tTW.Length <> Value.Length)) Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(Value, m_tTW, Value.Length)

        End Set
    End Property
    Public Property tSpr As GlasProduktSprosse()
        Get
            Return m_tSpr
        End Get
        Set(ByVal Value As GlasProduktSprosse())
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            ' Exactly 2 elements are required, one fewer than for tRV and tTW.
            If ((m_tSpr.Length <> Value.Length)) Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(Value, m_tSpr, Value.Length)

        End Set
    End Property
    Public Property sSoglas As String()
        Get
            Return m_sSoglas
        End Get
        Set(ByVal Value As String())
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            ' Exactly 4 strings are required, the same as for stdglas.
            If ((m_sSoglas.Length <> Value.Length)) Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(Value, m_sSoglas, Value.Length)

        End Set
    End Property
    Public Property iRandVbNr As Short
        Get
            Return m_iRandVbNr
        End Get
        Set(ByVal Value As Short)
            ' Any Short is stored.
            m_iRandVbNr = Value
        End Set
    End Property
    Public Property iRandVbFarbNr As Short
        Get
            Return m_iRandVbFarbNr
        End Get
        Set(ByVal Value As Short)
            m_iRandVbFarbNr = Value
        End Set
    End Property
    Public Property beschlag As FixedString
        Get
            Return m_beschlag
        End Get
        Set(ByVal Value As FixedString)
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            ' Rebuilt at 6, the width of m_beschlag.
            m_beschlag = New FixedString(m_beschlag.Length, Value)
        End Set
    End Property
    Public Property sProfGrpH As String
        Get
            Return m_sProfGrpH
        End Get
        Set(ByVal Value As String)
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            ' String.Empty is accepted. Only Nothing throws.
            m_sProfGrpH = Value
        End Set
    End Property
    Public Property sProfGrpK As String
        Get
            Return m_sProfGrpK
        End Get
        Set(ByVal Value As String)
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            m_sProfGrpK = Value
        End Set
    End Property
    Public Property material As Material
        Get
            ' Returns the stored Material itself, so changes made through it affect this record
            ' directly.
            Return m_material
        End Get
        Set(ByVal Value As Material)
            ' Keeps the Material reference it is given, without copying. Unlike the string and
            ' FixedString setters, it does not test for Nothing.
            m_material = Value
        End Set
    End Property
    Public Property yVermUmr As Byte
        Get
            Return m_yVermUmr
        End Get
        Set(ByVal Value As Byte)
            ' The parameter is a Byte, so callers must already supply a value from 0 to 255.
            m_yVermUmr = Value
        End Set
    End Property
    Public Property yVermPfRie As Byte
        Get
            Return m_yVermPfRie
        End Get
        Set(ByVal Value As Byte)
            m_yVermPfRie = Value
        End Set
    End Property
    Public Property pgmversion As Char
        Get
            Return m_pgmversion
        End Get
        Set(ByVal Value As Char)
            ' Any Char is stored.
            m_pgmversion = Value
        End Set
    End Property
    Public Property fenstertyp As FixedString
        Get
            Return m_fenstertyp
        End Get
        Set(ByVal Value As FixedString)
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            ' Built at 20 characters, the width of m_fenstertyp.
            m_fenstertyp = New FixedString(m_fenstertyp.Length, Value)
        End Set
    End Property
    Public Property preistab As FixedString
        Get
            Return m_preistab
        End Get
        Set(ByVal Value As FixedString)
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            ' Rebuilt at 20, the width of m_preistab.
            m_preistab = New FixedString(m_preistab.Length, Value)
        End Set
    End Property
    Public Property lichtzu As Single()
        Get
            Return m_lichtzu
        End Get
        Set(ByVal Value As Single())
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            ' New Single(4) {} with 5 elements passes. New Single(5) {} with 6 elements is
            ' refused.
            If ((m_lichtzu.Length <> Value.Length)) Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(Value, m_lichtzu, Value.Length)

        End Set
    End Property
    Public Property iLieferArt As Short()
        Get
            Return m_iLieferArt
        End Get
        Set(ByVal Value As Short())
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            ' Exactly 18 elements are required. An array declared with upper bound 18 holds 19 and
            ' is refused.
            If ((m_iLieferArt.Length <> Value.Length)) Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(Value, m_iLieferArt, Value.Length)

        End Set
    End Property
    Public Property iSprVar As Short()
        Get
            Return m_iSprVar
        End Get
        Set(ByVal Value As Short())
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            ' Exactly 3 Shorts are required.
            If ((m_iSprVar.Length <> Value.Length)) Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(Value, m_iSprVar, Value.Length)

        End Set
    End Property
    Public Property iWienerNr As Short()
        Get
            Return m_iWienerNr
        End Get
        Set(ByVal Value As Short())
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            ' Exactly 3 Shorts are required.
            If ((m_iWienerNr.Length <> Value.Length)) Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(Value, m_iWienerNr, Value.Length)

        End Set
    End Property
    Public Property iWienerFarbNr As Short(,)
        Get
            Return m_iWienerFarbNr
        End Get
        Set(ByVal Value As Short(,))
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            ' 9 elements, 3 × 3. Only the total is compared before the row-major copy.
            If ((m_iWienerFarbNr.Length <> Value.Length)) Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(Value, m_iWienerFarbNr, Value.Length)

        End Set
    End Property
    Public Property iHolzArt As Short()
        Get
            Return m_iHolzArt
        End Get
        Set(ByVal Value As Short())
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            ' Exactly 28 elements are required, the same count as sKantelAufbau.
            If ((m_iHolzArt.Length <> Value.Length)) Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(Value, m_iHolzArt, Value.Length)

        End Set
    End Property
    Public Property sKantelAufbau As String()
        Get
            Return m_sKantelAufbau
        End Get
        Set(ByVal Value As String())
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            ' Exactly 28 strings are required.
            If ((m_sKantelAufbau.Length <> Value.Length)) Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(Value, m_sKantelAufbau, Value.Length)

        End Set
    End Property
    Public Property iAnstrich As Short()
        Get
            Return m_iAnstrich
        End Get
        Set(ByVal Value As Short())
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            ' Exactly 6 Shorts are required, the same as iAnstrichDptr and iAnstrichDanz.
            If ((m_iAnstrich.Length <> Value.Length)) Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(Value, m_iAnstrich, Value.Length)

        End Set
    End Property
    Public Property iAnstrichPalette As Short(,)
        Get
            Return m_iAnstrichPalette
        End Get
        Set(ByVal Value As Short(,))
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            ' 12 elements, 6 × 2. A 2 × 6 array also passes, and its elements then land at
            ' different index pairs.
            If ((m_iAnstrichPalette.Length <> Value.Length)) Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(Value, m_iAnstrichPalette, Value.Length)

        End Set
    End Property
    Public Property iAnstrichDptr As Short()
        Get
            Return m_iAnstrichDptr
        End Get
        Set(ByVal Value As Short())
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            ' Exactly 6 elements are required.
            If ((m_iAnstrichDptr.Length <> Value.Length)) Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(Value, m_iAnstrichDptr, Value.Length)

        End Set
    End Property
    Public Property iAnstrichDanz As Short()
        Get
            Return m_iAnstrichDanz
        End Get
        Set(ByVal Value As Short())
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            ' Exactly 6 elements are required.
            If ((m_iAnstrichDanz.Length <> Value.Length)) Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(Value, m_iAnstrichDanz, Value.Length)

        End Set
    End Property
    Public Property sAnstrich As String(,)
        Get
            Return m_sAnstrich
        End Get
        Set(ByVal Value As String(,))
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            ' 24 strings, 6 × 4. Only the total is compared.
            If ((m_sAnstrich.Length <> Value.Length)) Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(Value, m_sAnstrich, Value.Length)

        End Set
    End Property
    Public Property sRalTonH As String(,)
        Get
            Return m_sRalTonH
        End Get
        Set(ByVal Value As String(,))
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            ' 12 strings, 6 × 2.
            If ((m_sRalTonH.Length <> Value.Length)) Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(Value, m_sRalTonH, Value.Length)

        End Set
    End Property
    Public Property iMawiHandH As Short()
        Get
            Return m_iMawiHandH
        End Get
        Set(ByVal Value As Short())
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            ' Exactly 5 Shorts are required.
            If ((m_iMawiHandH.Length <> Value.Length)) Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(Value, m_iMawiHandH, Value.Length)

        End Set
    End Property
    Public Property iAlu As Short()
        Get
            Return m_iAlu
        End Get
        Set(ByVal Value As Short())
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            ' Exactly 11 Shorts are required, the same as sAluText.
            If ((m_iAlu.Length <> Value.Length)) Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(Value, m_iAlu, Value.Length)

        End Set
    End Property
    Public Property sAluText As String()
        Get
            Return m_sAluText
        End Get
        Set(ByVal Value As String())
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            ' Exactly 11 strings are required.
            If ((m_sAluText.Length <> Value.Length)) Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(Value, m_sAluText, Value.Length)

        End Set
    End Property
    Public Property iDicht As Short
        Get
            Return m_iDicht
        End Get
        Set(ByVal Value As Short)
            ' Any Short is stored. sDicht is not touched.
            m_iDicht = Value
        End Set
    End Property
    Public Property sDicht As String
        Get
            Return m_sDicht
        End Get
        Set(ByVal Value As String)
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            ' Only Nothing is refused.
            m_sDicht = Value
        End Set
    End Property
    Public Property iVersieg As Short
        Get
            Return m_iVersieg
        End Get
        Set(ByVal Value As Short)
            m_iVersieg = Value
        End Set
    End Property
    Public Property sVersieg As String()
        Get
            Return m_sVersieg
        End Get
        Set(ByVal Value As String())
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            ' Exactly 4 strings are required.
            If ((m_sVersieg.Length <> Value.Length)) Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(Value, m_sVersieg, Value.Length)

        End Set
    End Property
    Public Property sDuebEntw As FixedStringCollection
        Get
            ' Returns the stored collection. After a set, this is the caller's own instance.
            Return m_sDuebEntw
        End Get
        Set(ByVal Value As FixedStringCollection)
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            ' Stores the caller's collection itself, so caller and record share one instance from
            ' here on. The FixedStringCollection(2, 2) created by the declaration is replaced, and
            ' no size is checked on the new value.
            m_sDuebEntw = Value
        End Set
    End Property
    Public Property sDuebEntwText As String()
        Get
            Return m_sDuebEntwText
        End Get
        Set(ByVal Value As String())
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            ' Exactly 3 strings are required.
            If ((m_sDuebEntwText.Length <> Value.Length)) Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(Value, m_sDuebEntwText, Value.Length)

        End Set
    End Property
    Public Property iAusf As Short()
        Get
            Return m_iAusf
        End Get
        Set(ByVal Value As Short())
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            ' Exactly 12 Shorts are required.
            If ((m_iAusf.Length <> Value.Length)) Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(Value, m_iAusf, Value.Length)

        End Set
    End Property
    Public Property tAusfFarben As TASfarbe(,)
        Get
            Return m_tAusfFarben
        End Get
        Set(ByVal Value As TASfarbe(,))
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            ' 20 elements, 10 × 2. Only the total is compared.
            If ((m_tAusfFarben.Length <> Value.Length)) Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(Value, m_tAusfFarben, Value.Length)

        End Set
    End Property
    Public Property sRalTonK As String(,)
        Get
            Return m_sRalTonK
        End Get
        Set(ByVal Value As String(,))
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            ' 10 strings, 5 × 2.
            If ((m_sRalTonK.Length <> Value.Length)) Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(Value, m_sRalTonK, Value.Length)

        End Set
    End Property
    Public Property iAusfMawiHand As Short()
        Get
            Return m_iAusfMawiHand
        End Get
        Set(ByVal Value As Short())
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            ' Exactly 4 Shorts are required.
            If ((m_iAusfMawiHand.Length <> Value.Length)) Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(Value, m_iAusfMawiHand, Value.Length)

        End Set
    End Property
    Public Property sPalGll As String(,)
        Get
            Return m_sPalGll
        End Get
        Set(ByVal Value As String(,))
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            ' 8 strings, 4 × 2. sAttrGll, sRalGll and iMawiHandGll below require the same 8.
            If ((m_sPalGll.Length <> Value.Length)) Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(Value, m_sPalGll, Value.Length)

        End Set
    End Property
    Public Property sAttrGll As String(,)
        Get
            Return m_sAttrGll
        End Get
        Set(ByVal Value As String(,))
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            ' 8 strings, 4 × 2.
            If ((m_sAttrGll.Length <> Value.Length)) Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(Value, m_sAttrGll, Value.Length)

        End Set
    End Property
    Public Property sRalGll As String(,)
        Get
            Return m_sRalGll
        End Get
        Set(ByVal Value As String(,))
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            ' 8 strings, 4 × 2.
            If ((m_sRalGll.Length <> Value.Length)) Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(Value, m_sRalGll, Value.Length)

        End Set
    End Property
    Public Property iMawiHandGll As Short(,)
        Get
            Return m_iMawiHandGll
        End Get
        Set(ByVal Value As Short(,))
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            ' 8 Shorts, 4 × 2.
            If ((m_iMawiHandGll.Length <> Value.Length)) Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(Value, m_iMawiHandGll, Value.Length)

        End Set
    End Property
    Public Property sPal1farbig As String(,)
        Get
            Return m_sPal1farbig
        End Get
        Set(ByVal Value As String(,))
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            ' 12 strings, 4 × 3. The other three 1farbig setters below require the same 12.
            If ((m_sPal1farbig.Length <> Value.Length)) Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(Value, m_sPal1farbig, Value.Length)

        End Set
    End Property
    Public Property sAttr1farbig As String(,)
        Get
            Return m_sAttr1farbig
        End Get
        Set(ByVal Value As String(,))
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            ' 12 strings, 4 × 3.
            If ((m_sAttr1farbig.Length <> Value.Length)) Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(Value, m_sAttr1farbig, Value.Length)

        End Set
    End Property
    Public Property sRal1farbig As String(,)
        Get
            Return m_sRal1farbig
        End Get
        Set(ByVal Value As String(,))
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            ' 12 strings, 4 × 3.
            If ((m_sRal1farbig.Length <> Value.Length)) Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(Value, m_sRal1farbig, Value.Length)

        End Set
    End Property
    Public Property iMawiHand1farbig As Short(,)
        Get
            Return m_iMawiHand1farbig
        End Get
        Set(ByVal Value As Short(,))
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            ' 12 Shorts, 4 × 3.
            If ((m_iMawiHand1farbig.Length <> Value.Length)) Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(Value, m_iMawiHand1farbig, Value.Length)

        End Set
    End Property
    Public Property iRGB As Short(,,)
        Get
            Return m_iRGB
        End Get
        Set(ByVal Value As Short(,,))
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            ' 306 elements, 3 × 34 × 3. A rank-3 array of any shape with 306 elements is accepted.
            If ((m_iRGB.Length <> Value.Length)) Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(Value, m_iRGB, Value.Length)

        End Set
    End Property
    Public Property bRGBda As Boolean(,)
        Get
            Return m_bRGBda
        End Get
        Set(ByVal Value As Boolean(,))
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            ' 102 elements, 3 × 34. As for iRGB, only the total is compared.
            If ((m_bRGBda.Length <> Value.Length)) Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(Value, m_bRGBda, Value.Length)

        End Set
    End Property
    Public Property sAusf As String(,)
        Get
            Return m_sAusf
        End Get
        Set(ByVal Value As String(,))
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            ' 48 strings, 12 × 4. Only the total is compared.
            If ((m_sAusf.Length <> Value.Length)) Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(Value, m_sAusf, Value.Length)

        End Set
    End Property
    Public Property sAusfTrennKz As String
        Get
            Return m_sAusfTrennKz
        End Get
        Set(ByVal Value As String)
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            ' Only Nothing is refused, and any length is kept.
            m_sAusfTrennKz = Value
        End Set
    End Property
    Public Property sAusfPalette As String(,)
        Get
            Return m_sAusfPalette
        End Get
        Set(ByVal Value As String(,))
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            ' 6 strings, 3 × 2. The next five setters each require the same 6.
            If ((m_sAusfPalette.Length <> Value.Length)) Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(Value, m_sAusfPalette, Value.Length)

        End Set
    End Property
    Public Property sAusfDrucktextI As String(,)
        Get
            Return m_sAusfDrucktextI
        End Get
        Set(ByVal Value As String(,))
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            ' 6 strings, 3 × 2.
            If ((m_sAusfDrucktextI.Length <> Value.Length)) Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(Value, m_sAusfDrucktextI, Value.Length)

        End Set
    End Property
    Public Property sAusfDrucktextVarI As String(,)
        Get
            Return m_sAusfDrucktextVarI
        End Get
        Set(ByVal Value As String(,))
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            ' 6 strings, 3 × 2.
            If ((m_sAusfDrucktextVarI.Length <> Value.Length)) Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(Value, m_sAusfDrucktextVarI, Value.Length)

        End Set
    End Property
    Public Property sAusfDrucktextA As String(,)
        Get
            Return m_sAusfDrucktextA
        End Get
        Set(ByVal Value As String(,))
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            ' 6 strings, 3 × 2.
            If ((m_sAusfDrucktextA.Length <> Value.Length)) Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(Value, m_sAusfDrucktextA, Value.Length)

        End Set
    End Property
    Public Property sAusfDrucktextVarA As String(,)
        Get
            Return m_sAusfDrucktextVarA
        End Get
        Set(ByVal Value As String(,))
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            ' 6 strings, 3 × 2.
            If ((m_sAusfDrucktextVarA.Length <> Value.Length)) Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(Value, m_sAusfDrucktextVarA, Value.Length)

        End Set
    End Property
    Public Property iAusfPaletteHand As Short(,)
        Get
            Return m_iAusfPaletteHand
        End Get
        Set(ByVal Value As Short(,))
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            ' 6 Shorts, 3 × 2.
            If ((m_iAusfPaletteHand.Length <> Value.Length)) Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(Value, m_iAusfPaletteHand, Value.Length)

        End Set
    End Property
    Public Property sVbTausch As FixedStringCollection
        Get
            ' Returns the stored collection. After a set, this is the caller's own instance.
            Return m_sVbTausch
        End Get
        Set(ByVal Value As FixedStringCollection)
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            ' Keeps the caller's instance, as sDuebEntw does.
            m_sVbTausch = Value
        End Set
    End Property
    Public Property rolladen As FixedString
        Get
            Return m_rolladen
        End Get
        Set(ByVal Value As FixedString)
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            ' Rebuilt at 20, the width of m_rolladen.
            m_rolladen = New FixedString(m_rolladen.Length, Value)
        End Set
    End Property
    Public Property rollanoben As FixedString
        Get
            Return m_rollanoben
        End Get
        Set(ByVal Value As FixedString)
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            ' Rebuilt at 20, the width of m_rollanoben.
            m_rollanoben = New FixedString(m_rollanoben.Length, Value)
        End Set
    End Property
    Public Property rollanunten As FixedString
        Get
            Return m_rollanunten
        End Get
        Set(ByVal Value As FixedString)
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            ' Rebuilt at 20, the width of m_rollanunten.
            m_rollanunten = New FixedString(m_rollanunten.Length, Value)
        End Set
    End Property
    Public Property rollfuehrseitl As Single
        Get
            Return m_rollfuehrseitl
        End Get
        Set(ByVal Value As Single)
            ' Any Single is stored.
            m_rollfuehrseitl = Value
        End Set
    End Property
    Public Property rollmasse As Single()
        Get
            Return m_rollmasse
        End Get
        Set(ByVal Value As Single())
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            ' Exactly 6 Singles are required, indices 0 to 5.
            If ((m_rollmasse.Length <> Value.Length)) Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(Value, m_rollmasse, Value.Length)

        End Set
    End Property
    Public Property rollvermassung As Char
        Get
            Return m_rollvermassung
        End Get
        Set(ByVal Value As Char)
            ' Any Char is stored.
            m_rollvermassung = Value
        End Set
    End Property
    Public Property sKastenSystem As FixedString
        Get
            Return m_sKastenSystem
        End Get
        Set(ByVal Value As FixedString)
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            ' Rebuilt at 20, the width of m_sKastenSystem.
            m_sKastenSystem = New FixedString(m_sKastenSystem.Length, Value)
        End Set
    End Property
    Public Property sKasten As FixedString
        Get
            Return m_sKasten
        End Get
        Set(ByVal Value As FixedString)
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            ' Rebuilt at 20.
            m_sKasten = New FixedString(m_sKasten.Length, Value)
        End Set
    End Property
    Public Property sPanzerSystem As FixedString
        Get
            Return m_sPanzerSystem
        End Get
        Set(ByVal Value As FixedString)
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            ' Rebuilt at 20.
            m_sPanzerSystem = New FixedString(m_sPanzerSystem.Length, Value)
        End Set
    End Property
    Public Property sBediensystem As FixedString
        Get
            Return m_sBediensystem
        End Get
        Set(ByVal Value As FixedString)
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            ' Rebuilt at 20.
            m_sBediensystem = New FixedString(m_sBediensystem.Length, Value)
        End Set
    End Property
    Public Property iBedienSeite As Short
        Get
            Return m_iBedienSeite
        End Get
        Set(ByVal Value As Short)
            ' Any Short is stored.
            m_iBedienSeite = Value
        End Set
    End Property
    Public Property iRollAusfuehrung As Short()
        Get
            Return m_iRollAusfuehrung
        End Get
        Set(ByVal Value As Short())
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            ' Exactly 6 Shorts are required.
            If ((m_iRollAusfuehrung.Length <> Value.Length)) Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(Value, m_iRollAusfuehrung, Value.Length)

        End Set
    End Property
    Public Property sRollAusfuehrungtext As FixedStringCollection
        Get
            ' Returns the stored collection, which is the caller's instance once this property has
            ' been set.
            Return m_sRollAusfuehrungtext
        End Get
        Set(ByVal Value As FixedStringCollection)
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            ' Keeps the caller's instance. The FixedStringCollection(5, 25) from the declaration
            ' is replaced, and the new value's size is not checked.
            m_sRollAusfuehrungtext = Value
        End Set
    End Property
    Public Property iRollAusfuehrungStd As Short()
        Get
            Return m_iRollAusfuehrungStd
        End Get
        Set(ByVal Value As Short())
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            ' Exactly 14 Shorts are required, the same as tRollAusfFarben.
            If ((m_iRollAusfuehrungStd.Length <> Value.Length)) Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(Value, m_iRollAusfuehrungStd, Value.Length)

        End Set
    End Property
    Public Property tRollAusfFarben As TASfarbe()
        Get
            Return m_tRollAusfFarben
        End Get
        Set(ByVal Value As TASfarbe())
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            ' Exactly 14 elements are required.
            If ((m_tRollAusfFarben.Length <> Value.Length)) Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(Value, m_tRollAusfFarben, Value.Length)

        End Set
    End Property
    Public Property iPtrAnsOben As Short
        Get
            Return m_iPtrAnsOben
        End Get
        Set(ByVal Value As Short)
            ' Any Short is stored, without checks.
            m_iPtrAnsOben = Value
        End Set
    End Property
    Public Property iPtrAnsUnten As Short
        Get
            Return m_iPtrAnsUnten
        End Get
        Set(ByVal Value As Short)
            m_iPtrAnsUnten = Value
        End Set
    End Property
    Public Property iPtrRolladensystem As Short
        Get
            Return m_iPtrRolladensystem
        End Get
        Set(ByVal Value As Short)
            ' Any Short is stored, without checks.
            m_iPtrRolladensystem = Value
        End Set
    End Property
    Public Property sRolladenMassBasis As Char
        Get
            Return m_sRolladenMassBasis
        End Get
        Set(ByVal Value As Char)
            ' Any Char is stored.
            m_sRolladenMassBasis = Value
        End Set
    End Property
    Public Property eLichteRahmen As Single
        Get
            Return m_eLichteRahmen
        End Get
        Set(ByVal Value As Single)
            ' Any Single is stored.
            m_eLichteRahmen = Value
        End Set
    End Property
    Public Property bRolladenAenderung As Short
        Get
            Return m_bRolladenAenderung
        End Get
        Set(ByVal Value As Short)
            ' Any Short is stored, from -32768 to 32767, not only 0 and 1.
            m_bRolladenAenderung = Value
        End Set
    End Property

    Public Property sSystemJ As String
        Get
            Return m_sSystemJ
        End Get
        Set(ByVal Value As String)
            ' Only Nothing is refused. The same holds for the other plain string setters in this
            ' group.
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            m_sSystemJ = Value
        End Set
    End Property
    Public Property sSystemAusfJ As String
        Get
            Return m_sSystemAusfJ
        End Get
        Set(ByVal Value As String)
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            m_sSystemAusfJ = Value
        End Set
    End Property
    Public Property sBedienArtJ As String
        Get
            Return m_sBedienArtJ
        End Get
        Set(ByVal Value As String)
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            m_sBedienArtJ = Value
        End Set
    End Property
    Public Property sBedienArtAltJ As String
        Get
            Return m_sBedienArtAltJ
        End Get
        Set(ByVal Value As String)
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            m_sBedienArtAltJ = Value
        End Set
    End Property
    Public Property sLamellenFarbe As String
        Get
            Return m_sLamellenFarbe
        End Get
        Set(ByVal Value As String)
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            m_sLamellenFarbe = Value
        End Set
    End Property
    Public Property sSystemF As String
        Get
            Return m_sSystemF
        End Get
        Set(ByVal Value As String)
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            m_sSystemF = Value
        End Set
    End Property
    Public Property sSystemAusfF As String
        Get
            Return m_sSystemAusfF
        End Get
        Set(ByVal Value As String)
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            m_sSystemAusfF = Value
        End Set
    End Property
    Public Property sBedienArtF As String
        Get
            Return m_sBedienArtF
        End Get
        Set(ByVal Value As String)
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            m_sBedienArtF = Value
        End Set
    End Property
    Public Property sBedienArtAltF As String
        Get
            Return m_sBedienArtAltF
        End Get
        Set(ByVal Value As String)
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            m_sBedienArtAltF = Value
        End Set
    End Property
    Public Property sSchienenFarbe As String
        Get
            Return m_sSchienenFarbe
        End Get
        Set(ByVal Value As String)
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            m_sSchienenFarbe = Value
        End Set
    End Property
    Public Property sGewebeFarbe As String
        Get
            Return m_sGewebeFarbe
        End Get
        Set(ByVal Value As String)
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            ' The last of the eleven plain strings in this group. It is copied by reference in
            ' Clone, like the others.
            m_sGewebeFarbe = Value
        End Set
    End Property

    Public Property bldholz As FixedString
        Get
            Return m_bldholz
        End Get
        Set(ByVal Value As FixedString)
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            ' Built at 11 characters, the width of m_bldholz.
            m_bldholz = New FixedString(m_bldholz.Length, Value)
        End Set
    End Property
    Public Property flgholz As String()
        Get
            Return m_flgholz
        End Get
        Set(ByVal Value As String())
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            ' Exactly 3 strings are required.
            If ((m_flgholz.Length <> Value.Length)) Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(Value, m_flgholz, Value.Length)

        End Set
    End Property
    Public Property aprofil As String()
        Get
            Return m_aprofil
        End Get
        Set(ByVal Value As String())
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            ' Exactly 5 strings are required.
            If ((m_aprofil.Length <> Value.Length)) Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(Value, m_aprofil, Value.Length)

        End Set
    End Property
    Public Property evsholz As String()
        Get
            Return m_evsholz
        End Get
        Set(ByVal Value As String())
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            ' Exactly 3 strings are required.
            If ((m_evsholz.Length <> Value.Length)) Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(Value, m_evsholz, Value.Length)

        End Set
    End Property
    Public Property sprrahm As FixedString
        Get
            Return m_sprrahm
        End Get
        Set(ByVal Value As FixedString)
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            ' Rebuilt at 11, the width of m_sprrahm.
            m_sprrahm = New FixedString(m_sprrahm.Length, Value)
        End Set
    End Property
    Public Property sDichtSys As String
        Get
            Return m_sDichtSys
        End Get
        Set(ByVal Value As String)
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            ' Any non-Nothing string is kept, whatever its length.
            m_sDichtSys = Value
        End Set
    End Property
    Public Property sSerie As String
        Get
            Return m_sSerie
        End Get
        Set(ByVal Value As String)
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            m_sSerie = Value
        End Set
    End Property
    Public Property sVglVar As String
        Get
            Return m_sVglVar
        End Get
        Set(ByVal Value As String)
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            m_sVglVar = Value
        End Set
    End Property
    Public Property sVstVar As String
        Get
            Return m_sVstVar
        End Get
        Set(ByVal Value As String)
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            m_sVstVar = Value
        End Set
    End Property
    Public Property sVstVarGrd As String
        Get
            Return m_sVstVarGrd
        End Get
        Set(ByVal Value As String)
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            m_sVstVarGrd = Value
        End Set
    End Property
    Public Property iVstKatGrd As Short
        Get
            Return m_iVstKatGrd
        End Get
        Set(ByVal Value As Short)
            m_iVstKatGrd = Value
        End Set
    End Property
    Public Property bldkunst As String
        Get
            Return m_bldkunst
        End Get
        Set(ByVal Value As String)
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            ' Unlike bldholz, no width is applied, so the string keeps whatever length it has.
            m_bldkunst = Value
        End Set
    End Property
    Public Property flgkunst As String()
        Get
            Return m_flgkunst
        End Get
        Set(ByVal Value As String())
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            ' Exactly 3 strings are required.
            If ((m_flgkunst.Length <> Value.Length)) Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(Value, m_flgkunst, Value.Length)

        End Set
    End Property
    Public Property evskunst As String()
        Get
            Return m_evskunst
        End Get
        Set(ByVal Value As String())
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            ' Exactly 3 strings are required.
            If ((m_evskunst.Length <> Value.Length)) Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(Value, m_evskunst, Value.Length)

        End Set
    End Property
    Public Property sRschiene As String()
        Get
            Return m_sRschiene
        End Get
        Set(ByVal Value As String())
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            ' Exactly 4 strings are required, the same as iPtrRS.
            If ((m_sRschiene.Length <> Value.Length)) Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(Value, m_sRschiene, Value.Length)

        End Set
    End Property
    Public Property iPtrRS As Short()
        Get
            Return m_iPtrRS
        End Get
        Set(ByVal Value As Short())
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            ' Exactly 4 Shorts are required.
            If ((m_iPtrRS.Length <> Value.Length)) Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(Value, m_iPtrRS, Value.Length)

        End Set
    End Property
    Public Property sKlinksch As String(,)
        Get
            Return m_sKlinksch
        End Get
        Set(ByVal Value As String(,))
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            ' 12 strings, 4 × 3.
            If ((m_sKlinksch.Length <> Value.Length)) Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(Value, m_sKlinksch, Value.Length)

        End Set
    End Property
    Public Property klinkmass As Single(,)
        Get
            Return m_klinkmass
        End Get
        Set(ByVal Value As Single(,))
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            ' 9 Singles, 3 × 3.
            If ((m_klinkmass.Length <> Value.Length)) Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(Value, m_klinkmass, Value.Length)

        End Set
    End Property
    Public Property iPtrAbdeck As Short()
        Get
            Return m_iPtrAbdeck
        End Get
        Set(ByVal Value As Short())
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            ' Exactly 3 Shorts are required, the same as iAbdeckKenn and sAbdeckFormel.
            If ((m_iPtrAbdeck.Length <> Value.Length)) Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(Value, m_iPtrAbdeck, Value.Length)

        End Set
    End Property
    Public Property iAbdeckKenn As Short()
        Get
            Return m_iAbdeckKenn
        End Get
        Set(ByVal Value As Short())
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            ' Exactly 3 Shorts are required.
            If ((m_iAbdeckKenn.Length <> Value.Length)) Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(Value, m_iAbdeckKenn, Value.Length)

        End Set
    End Property
    Public Property sAbdeckFormel As String()
        Get
            Return m_sAbdeckFormel
        End Get
        Set(ByVal Value As String())
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            ' Exactly 3 strings are required.
            If ((m_sAbdeckFormel.Length <> Value.Length)) Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(Value, m_sAbdeckFormel, Value.Length)

        End Set
    End Property
    Public Property vgltab As FixedStringCollection
        Get
            ' Returns the stored collection, which is the caller's instance after a set.
            Return m_vgltab
        End Get
        Set(ByVal Value As FixedStringCollection)
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            ' Keeps the caller's instance, as sDuebEntw does.
            m_vgltab = Value
        End Set
    End Property
    Public Property textListe As FixedString
        Get
            Return m_textListe
        End Get
        Set(ByVal Value As FixedString)
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            ' Rebuilt at 5, the width of m_textListe.
            m_textListe = New FixedString(m_textListe.Length, Value)
        End Set
    End Property
    Public Property segment As Single()
        Get
            ' Both the constructor and this property's setter read m_segment through this getter.
            Return m_segment
        End Get
        Set(ByVal Value As Single())
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            If ((Me.segment.Length <> Value.Length)) Then Throw New ArgumentOutOfRangeException("value")
            ' The length is read through the segment property, which returns m_segment, so the
            ' check matches the other setters: exactly 6 elements.
            Array.Copy(Value, m_segment, Value.Length)
        End Set
    End Property
    Public Property iPtrSegmEnd As Short()
        Get
            Return m_iPtrSegmEnd
        End Get
        Set(ByVal Value As Short())
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            ' Exactly 2 Shorts are required.
            If ((m_iPtrSegmEnd.Length <> Value.Length)) Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(Value, m_iPtrSegmEnd, Value.Length)

        End Set
    End Property
    Public Property segmans As Short()
        Get
            Return m_segmans
        End Get
        Set(ByVal Value As Short())
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            ' Exactly 4 Shorts are required.
            If ((m_segmans.Length <> Value.Length)) Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(Value, m_segmans, Value.Length)

        End Set
    End Property
    Public Property iSegmGrzBr As Short()
        Get
            Return m_iSegmGrzBr
        End Get
        Set(ByVal Value As Short())
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            ' Exactly 3 Shorts are required.
            If ((m_iSegmGrzBr.Length <> Value.Length)) Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(Value, m_iSegmGrzBr, Value.Length)

        End Set
    End Property
    Public Property sYsprEnd As FixedString
        Get
            Return m_sYsprEnd
        End Get
        Set(ByVal Value As FixedString)
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            ' Rebuilt at 11, the width of m_sYsprEnd.
            m_sYsprEnd = New FixedString(m_sYsprEnd.Length, Value)
        End Set
    End Property
    Public Property sProfTeilenEnd As String()
        Get
            Return m_sProfTeilenEnd
        End Get
        Set(ByVal Value As String())
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            If ((m_sProfTeilenEnd.Length <> Value.Length)) Then Throw New ArgumentOutOfRangeException("value")
            ' Exactly 2 strings are required.
            Array.Copy(Value, m_sProfTeilenEnd, Value.Length)

        End Set
    End Property
    Public Property sAnkerpunktEnd As String()
        Get
            Return m_sAnkerpunktEnd
        End Get
        Set(ByVal Value As String())
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            If ((m_sAnkerpunktEnd.Length <> Value.Length)) Then Throw New ArgumentOutOfRangeException("value")
            ' Exactly 2 strings are required.
            Array.Copy(Value, m_sAnkerpunktEnd, Value.Length)

        End Set
    End Property
    Public Property sAeIrEnd As FixedString
        Get
            Return m_sAeIrEnd
        End Get
        Set(ByVal Value As FixedString)
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            ' Rebuilt at 11.
            m_sAeIrEnd = New FixedString(m_sAeIrEnd.Length, Value)
        End Set
    End Property
    Public Property sMehrfEnd As FixedString
        Get
            Return m_sMehrfEnd
        End Get
        Set(ByVal Value As FixedString)
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            ' Rebuilt at 11.
            m_sMehrfEnd = New FixedString(m_sMehrfEnd.Length, Value)
        End Set
    End Property
    Public Property grzwinksegm As Single
        Get
            Return m_grzwinksegm
        End Get
        Set(ByVal Value As Single)
            ' Any Single is stored.
            m_grzwinksegm = Value
        End Set
    End Property
    Public Property steuaufdH As Char
        Get
            Return m_steuaufdH
        End Get
        Set(ByVal Value As Char)
            m_steuaufdH = Value
        End Set
    End Property
    Public Property steuaufdK As Char
        Get
            Return m_steuaufdK
        End Get
        Set(ByVal Value As Char)
            m_steuaufdK = Value
        End Set
    End Property
    Public Property iUmV As Short()
        Get
            Return m_iUmV
        End Get
        Set(ByVal Value As Short())
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            ' Exactly 5 Shorts are required, the same as iEkV.
            If ((m_iUmV.Length <> Value.Length)) Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(Value, m_iUmV, Value.Length)

        End Set
    End Property
    Public Property iEkV As Short()
        Get
            Return m_iEkV
        End Get
        Set(ByVal Value As Short())
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            ' Exactly 5 Shorts are required.
            If ((m_iEkV.Length <> Value.Length)) Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(Value, m_iEkV, Value.Length)

        End Set
    End Property
    Public Property gstatus As Char
        Get
            Return m_gstatus
        End Get
        Set(ByVal Value As Char)
            ' Any Char is stored.
            m_gstatus = Value
        End Set
    End Property
    Public Property vstatus As Char
        Get
            Return m_vstatus
        End Get
        Set(ByVal Value As Char)
            m_vstatus = Value
        End Set
    End Property
    Public Property yBerPrf As Byte
        Get
            Return m_yBerPrf
        End Get
        Set(ByVal Value As Byte)
            ' The Byte parameter limits the value to 0 to 255.
            m_yBerPrf = Value
        End Set
    End Property
    Public Property bldr As Short
        Get
            Return m_bldr
        End Get
        Set(ByVal Value As Short)
            ' Any Short is stored.
            m_bldr = Value
        End Set
    End Property
    Public Property tw As Short
        Get
            Return m_tw
        End Get
        Set(ByVal Value As Short)
            m_tw = Value
        End Set
    End Property
    Public Property ts As Short
        Get
            Return m_ts
        End Get
        Set(ByVal Value As Short)
            m_ts = Value
        End Set
    End Property
    Public Property webene As Short
        Get
            Return m_webene
        End Get
        Set(ByVal Value As Short)
            m_webene = Value
        End Set
    End Property
    Public Property sebene As Short
        Get
            Return m_sebene
        End Get
        Set(ByVal Value As Short)
            m_sebene = Value
        End Set
    End Property
    Public Property aenderung As Char
        Get
            Return m_aenderung
        End Get
        Set(ByVal Value As Char)
            m_aenderung = Value
        End Set
    End Property
    Public Property merkmal As Char
        Get
            Return m_merkmal
        End Get
        Set(ByVal Value As Char)
            ' Any Char is stored, with no check against the other merkmal fields.
            m_merkmal = Value
        End Set
    End Property
    Public Property merkmal1 As Char
        Get
            Return m_merkmal1
        End Get
        Set(ByVal Value As Char)
            m_merkmal1 = Value
        End Set
    End Property
    Public Property merkmal2 As Char
        Get
            Return m_merkmal2
        End Get
        Set(ByVal Value As Char)
            m_merkmal2 = Value
        End Set
    End Property
    Public Property merkmal3 As Char
        Get
            Return m_merkmal3
        End Get
        Set(ByVal Value As Char)
            m_merkmal3 = Value
        End Set
    End Property
    Public Property merkmal4 As Char
        Get
            Return m_merkmal4
        End Get
        Set(ByVal Value As Char)
            m_merkmal4 = Value
        End Set
    End Property
    Public Property merkmal5 As Char
        Get
            Return m_merkmal5
        End Get
        Set(ByVal Value As Char)
            m_merkmal5 = Value
        End Set
    End Property
    Public Property merkmal6 As Char
        Get
            Return m_merkmal6
        End Get
        Set(ByVal Value As Char)
            m_merkmal6 = Value
        End Set
    End Property

    Public Property merkmal7 As Char
        Get
            Return m_merkmal7
        End Get
        Set(ByVal Value As Char)
            m_merkmal7 = Value
        End Set
    End Property

    Public Property merkmal8 As Char
        Get
            Return m_merkmal8
        End Get
        Set(ByVal Value As Char)
            m_merkmal8 = Value
        End Set
    End Property

    Public Property merkmal9 As Char
        Get
            Return m_merkmal9
        End Get
        Set(ByVal Value As Char)
            m_merkmal9 = Value
        End Set
    End Property

    Public Property merkmal10 As Char
        Get
            Return m_merkmal10
        End Get
        Set(ByVal Value As Char)
            m_merkmal10 = Value
        End Set
    End Property


    Public Property merkmal11 As Char
        Get
            Return m_merkmal11
        End Get
        Set(ByVal Value As Char)
            m_merkmal11 = Value
        End Set
    End Property


    Public Property aktion As Char
        Get
            Return m_aktion
        End Get
        Set(ByVal Value As Char)
            ' Any Char is stored, with no check against the other aktion fields.
            m_aktion = Value
        End Set
    End Property
    Public Property aktion1 As Char
        Get
            Return m_aktion1
        End Get
        Set(ByVal Value As Char)
            m_aktion1 = Value
        End Set
    End Property
    Public Property aktion2 As Char
        Get
            Return m_aktion2
        End Get
        Set(ByVal Value As Char)
            m_aktion2 = Value
        End Set
    End Property
    Public Property aktion3 As Char
        Get
            Return m_aktion3
        End Get
        Set(ByVal Value As Char)
            m_aktion3 = Value
        End Set
    End Property
    Public Property aktion4 As Char
        Get
            Return m_aktion4
        End Get
        Set(ByVal Value As Char)
            m_aktion4 = Value
        End Set
    End Property
    Public Property typinfo As Char
        Get
            Return m_typinfo
        End Get
        Set(ByVal Value As Char)
            m_typinfo = Value
        End Set
    End Property
    Public Property sPtkInfo As Char
        Get
            Return m_sPtkInfo
        End Get
        Set(ByVal Value As Char)
            m_sPtkInfo = Value
        End Set
    End Property
    Public Property breitetyp As Single
        Get
            Return m_breitetyp
        End Get
        Set(ByVal Value As Single)
            ' Any Single is stored, zero and negatives included.
            m_breitetyp = Value
        End Set
    End Property
    Public Property hoehetyp As Single
        Get
            Return m_hoehetyp
        End Get
        Set(ByVal Value As Single)
            m_hoehetyp = Value
        End Set
    End Property
    Public Property achsmass As Short
        Get
            Return m_achsmass
        End Get
        Set(ByVal Value As Short)
            ' Any Short is stored.
            m_achsmass = Value
        End Set
    End Property
    Public Property uniint As Short
        Get
            Return m_uniint
        End Get
        Set(ByVal Value As Short)
            m_uniint = Value
        End Set
    End Property
    Public Property bldstatus As FixedStringCollection
        Get
            ' Returns the stored collection, which is the caller's instance once bldstatus has
            ' been set.
            Return m_bldstatus
        End Get
        Set(ByVal Value As FixedStringCollection)
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            ' Keeps the caller's instance, as sDuebEntw does.
            m_bldstatus = Value
        End Set
    End Property
    Public Property flgstatus As Char
        Get
            Return m_flgstatus
        End Get
        Set(ByVal Value As Char)
            m_flgstatus = Value
        End Set
    End Property
    Public Property kalkberech As Char
        Get
            Return m_kalkberech
        End Get
        Set(ByVal Value As Char)
            m_kalkberech = Value
        End Set
    End Property

    Public Property bAluGlasDickeKorrektur As Boolean
        Get
            Return m_bAluGlasDickeKorrektur
        End Get
        Set(ByVal Value As Boolean)

            ' Any Boolean is stored.
            m_bAluGlasDickeKorrektur = Value
        End Set
    End Property

    Public Property bTabelleLaengsstossAuswerten As Boolean                 ' 20100203 Laengsstoßtabelle auswerten bei AL146 Glasfalz
        Get
            Return m_bTabelleLaengsstossAuswerten
        End Get
        Set(ByVal value As Boolean)

            ' The parameter is spelled value in lower case. Visual Basic identifiers ignore case,
            ' so this behaves like Value in the other setters.
            m_bTabelleLaengsstossAuswerten = value
        End Set
    End Property


    Public Property bRolladenStulpAufAchse As Boolean
        Get
            Return m_bRolladenStulpAufAchse
        End Get
        Set(ByVal Value As Boolean)

            m_bRolladenStulpAufAchse = Value
        End Set
    End Property

    Public Property bTeilbogenAuswertung As Boolean
        Get
            Return m_bTeilbogenAuswertung
        End Get
        Set(ByVal Value As Boolean)
            ' Stored without regard to bTeilbogenMaterial.
            m_bTeilbogenAuswertung = Value
        End Set
    End Property

    Public Property bTeilbogenMaterial As Boolean
        Get
            Return m_bTeilbogenMaterial
        End Get
        Set(ByVal Value As Boolean)
            ' Stored without regard to bTeilbogenAuswertung.
            m_bTeilbogenMaterial = Value
        End Set
    End Property

    Public Property bAbdeckSpr45 As Boolean
        Get
            Return m_bAbdeckSpr45
        End Get
        Set(ByVal Value As Boolean)
            m_bAbdeckSpr45 = Value
        End Set
    End Property

    'neuimix
    Public Property NachKomma As Short
        Get
            Return m_NachKomma
        End Get
        Set(ByVal Value As Short)
            ' Any Short is stored. Nothing checks it against rundungsformat or a range.
            m_NachKomma = Value
        End Set
    End Property

    Public Property rundungsformat As Short
        Get
            Return m_rundungsformat
        End Get
        Set(ByVal Value As Short)
            ' Any Short is stored.
            m_rundungsformat = Value
        End Set
    End Property

    Public Property eGrzLgGll As Single
        Get
            Return m_eGrzLgGll
        End Get
        Set(ByVal Value As Single)
            ' Any Single is stored.
            m_eGrzLgGll = Value
        End Set
    End Property

    Public Property eGrzQuetsch As Single
        Get
            Return m_eGrzQuetsch
        End Get
        Set(ByVal Value As Single)
            ' Any Single is stored.
            m_eGrzQuetsch = Value
        End Set
    End Property

    Public Property eQuetsch As Single
        Get
            Return m_eQuetsch
        End Get
        Set(ByVal Value As Single)
            ' Any Single is stored.
            m_eQuetsch = Value
        End Set
    End Property

    Public Property iKorrBogen As Short
        Get
            Return m_iKorrBogen
        End Get
        Set(ByVal Value As Short)
            ' Any Short is accepted here. Only 0 and 1 have a meaning given beside the field.
            m_iKorrBogen = Value
        End Set
    End Property

    Public Property iIPSChip As Short
        Get
            Return m_iIPSChip
        End Get
        Set(ByVal Value As Short)
            ' Any Short is accepted. The codes 0 to 2 listed alongside are not checked.
            m_iIPSChip = Value                      ' 0 - nicht bearbeitet, 1 - korrigiert ipsflg, 2 - Objektdatei wurde geändert
        End Set
    End Property

    Public Property sBasisprofilAlt As FixedString
        Get
            Return m_sBasisprofilAlt
        End Get
        Set(ByVal Value As FixedString)
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            ' Rebuilt at 11. sBasisprofilNeu is not touched.
            m_sBasisprofilAlt = New FixedString(m_sBasisprofilAlt.Length, Value)
        End Set
    End Property

    Public Property sBasisprofilNeu As FixedString
        Get
            Return m_sBasisprofilNeu
        End Get
        Set(ByVal Value As FixedString)
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            ' Rebuilt at 11. sBasisprofilAlt is not touched.
            m_sBasisprofilNeu = New FixedString(m_sBasisprofilNeu.Length, Value)
        End Set
    End Property

    Public Property eBasisprofilbreite As Single
        Get
            Return m_eBasisprofilbreite
        End Get
        Set(ByVal Value As Single)
            ' Any Single is stored.
            m_eBasisprofilbreite = Value
        End Set
    End Property

    Public Property sGrdSchema As String                           '20250103 PRW-6516
        Get
            Return m_sGrdSchema
        End Get
        Set(ByVal Value As String)
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            ' Only Nothing is refused.
            m_sGrdSchema = Value
        End Set
    End Property

    Public Property sGrdVariante As String()                      ' 20250921 PRW-28744
        Get
            Return m_sGrdVariante
        End Get

        Set(ByVal Value As String())
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            ' 5 elements, indices 0 to 4.
            If (m_sGrdVariante.Length <> Value.Length) Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(Value, m_sGrdVariante, Value.Length)
        End Set
    End Property

    Public Property sAluPlusVar As String()                      ' 20250609 Photovoltaik Steuerung
        Get
            Return m_sAluPlusVar
        End Get
        Set(ByVal Value As String())
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            ' Exactly 3 strings are required. New String(2) {} passes, and New String(3) {} is
            ' refused.
            If (m_sAluPlusVar.Length <> Value.Length) Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(Value, m_sAluPlusVar, Value.Length)
        End Set
    End Property

    Public Property sBearbSysteme As String()                      ' 20251104 PRW-16994
        Get
            Return m_sBearbSysteme
        End Get

        Set(ByVal Value As String())
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            ' 15 elements, indices 0 to 14, the same count that iPtrBearbSys requires.
            If (m_sBearbSysteme.Length <> Value.Length) Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(Value, m_sBearbSysteme, Value.Length)
        End Set
    End Property

    Public Property iPtrBearbSys As Short()
        Get
            Return m_iPtrBearbSys
        End Get
        Set(ByVal Value As Short())
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            If ((m_iPtrBearbSys.Length <> Value.Length)) Then Throw New ArgumentOutOfRangeException("value")
            ' Exactly 15 Shorts are required.
            Array.Copy(Value, m_iPtrBearbSys, Value.Length)

        End Set
    End Property

    Public Property iRGBKasten As Short() 'kurz RGB
        Get
            Return m_iRGBKasten
        End Get
        Set(ByVal Value As Short())
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            ' 4 elements, indices 0 to 3. iRGBKastenBlende requires the same count.
            If ((m_iRGBKasten.Length <> Value.Length)) Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(Value, m_iRGBKasten, Value.Length)

        End Set
    End Property

    Public Property iRGBKastenBlende As Short() 'kurz RGB
        Get
            Return m_iRGBKastenBlende
        End Get
        Set(ByVal Value As Short())
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            ' Exactly 4 Shorts are required.
            If ((m_iRGBKastenBlende.Length <> Value.Length)) Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(Value, m_iRGBKastenBlende, Value.Length)

        End Set
    End Property

    Public Property tRandverbundVorgabe As GrdRandverbundVorgabe
        Get
            ' Returns the stored instance, which is the caller's own object once the setter has
            ' been used.
            Return m_tRandverbundVorgabe
        End Get

        Set(ByVal Value As GrdRandverbundVorgabe)
            If Value Is Nothing Then Throw New ArgumentNullException("value")
            ' Keeps the caller's instance; nothing is copied.
            m_tRandverbundVorgabe = Value
        End Set
    End Property

    '*** METHODS   ***************************************************************
    Public Function Clone() As auftragsmerkmale Implements ISimpleCloneable(Of auftragsmerkmale).Clone

        ' The new record's constructor creates every array with the same bounds as this one. That
        ' is why each Array.Copy below can pass the source length without checking the target.
        Dim s As New auftragsmerkmale

        ' Wert-Typen
        s.sHerstellerKunst = Me.sHerstellerKunst
        ' .NET strings are immutable, so handing the same String reference to the copy is enough.
        ' A later assignment on either record does not affect the other.
        s.sHerstellerRollladen = Me.sHerstellerRollladen
        ' The clone then goes through the setter, which wraps it once more in a New FixedString at
        ' the target field's length. The copy therefore holds an instance of its own.
        s.bearbeiter = Me.bearbeiter.Clone
        ' Plain strings and value types go through the setters. The string setters throw only on
        ' Nothing, and the getters never return Nothing, so these assignments cannot throw.
        s.fertauftrnr = Me.fertauftrnr
        s.auftrnr = Me.auftrnr
        ' A Short, copied by value.
        s.auftrind = Me.auftrind
        s.datendung = Me.datendung
        s.posnr = Me.posnr
        ' Cloned first, then rebuilt by the setter at width 4.
        s.physpos = Me.physpos.Clone
        s.posken = Me.posken
        s.posind = Me.posind
        s.iPosfolgeIndex = Me.iPosfolgeIndex
        s.iNumPos = Me.iNumPos
        s.stck = Me.stck
        ' Each FixedString from here to liefnr is cloned, then rebuilt by its setter at the copy's
        ' own width.
        s.matpreis = Me.matpreis.Clone
        s.glas = Me.glas.Clone
        s.sGlasMapping = Me.sGlasMapping.Clone
        s.glaslief = Me.glaslief.Clone
        s.glasliefnr = Me.glasliefnr.Clone
        s.lief = Me.lief.Clone
        s.liefnr = Me.liefnr.Clone
        ' A Single, copied by value.
        s.kgpreiskalk = Me.kgpreiskalk

        ' The getters return the copy's own arrays, so these calls fill s in place through them.
        ' The setters' length checks play no part here.
        Utility.Clone(Me.stdglas, s.stdglas)
        ' Short, Boolean and Single elements are values, so Array.Copy already gives the copy
        ' independent data.
        Array.Copy(Me.iGlasMerkmale, s.iGlasMerkmale, Me.iGlasMerkmale.Length)
        ' Boolean arrays are copied by value through Array.Copy: 2 flags here and 3 on the next
        ' line.
        Array.Copy(Me.bGlasNehmeDatenFlg, s.bGlasNehmeDatenFlg, Me.bGlasNehmeDatenFlg.Length)
        Array.Copy(Me.bGlasTWOutOfDate, s.bGlasTWOutOfDate, Me.bGlasTWOutOfDate.Length)
        ' sGlasSF and the next three string arrays go through Utility.Clone, with the copy's own
        ' arrays as targets.
        Utility.Clone(Me.sGlasSF, s.sGlasSF)
        Utility.Clone(Me.sGlasProduktLieferant, s.sGlasProduktLieferant)
        Utility.Clone(Me.sGlasPermittedBy, s.sGlasPermittedBy)
        Utility.Clone(Me.sGlasPermittedAt, s.sGlasPermittedAt)
        ' 3 Shorts, copied by value.
        Array.Copy(Me.iGlasProduktChange, s.iGlasProduktChange, Me.iGlasProduktChange.Length)
        ' tGlas holds 12 elements (3 × 4), tSZR 9 (3 × 3), tRV and tTW 3 each, tSpr 2. Source and
        ' target always have identical bounds because both come from the same field declarations.
        Utility.Clone(Me.tGlas, s.tGlas)
        Utility.Clone(Me.tSZR, s.tSZR)
        Utility.Clone(Me.tRV, s.tRV)
        Utility.Clone(Me.tTW, s.tTW)
        Utility.Clone(Me.tSpr, s.tSpr)
        ' The 4 strings of sSoglas are cloned into the copy's own array.
        Utility.Clone(Me.sSoglas, s.sSoglas)

        s.iRandVbNr = Me.iRandVbNr
        s.iRandVbFarbNr = Me.iRandVbFarbNr
        ' Cloned, then rebuilt at width 6 by the setter.
        s.beschlag = Me.beschlag.Clone
        s.sProfGrpH = Me.sProfGrpH
        ' Same string reference. Strings are immutable, so this is enough.
        s.sProfGrpK = Me.sProfGrpK
        ' The result of Material.Clone is converted back to Material with CType before the setter
        ' stores it.
        s.material = CType(Me.material.Clone, Material)
        ' Byte values are copied by assignment.
        s.yVermUmr = Me.yVermUmr
        s.yVermPfRie = Me.yVermPfRie
        s.pgmversion = Me.pgmversion
        s.fenstertyp = Me.fenstertyp.Clone
        s.preistab = Me.preistab.Clone
        ' lichtzu holds 5 Singles and is copied by value.
        Array.Copy(Me.lichtzu, s.lichtzu, Me.lichtzu.Length)
        ' All 18 Shorts are copied.
        Array.Copy(Me.iLieferArt, s.iLieferArt, Me.iLieferArt.Length)
        Array.Copy(Me.iSprVar, s.iSprVar, Me.iSprVar.Length)
        Array.Copy(Me.iWienerNr, s.iWienerNr, Me.iWienerNr.Length)
        ' Array.Copy treats the 3 × 3 array as 9 elements in row-major order. Both sides have the
        ' same bounds, so each element keeps its index pair.
        Array.Copy(Me.iWienerFarbNr, s.iWienerFarbNr, Me.iWienerFarbNr.Length)
        ' 28 Shorts here, and 28 strings on the next line through Utility.Clone.
        Array.Copy(Me.iHolzArt, s.iHolzArt, Me.iHolzArt.Length)
        Utility.Clone(Me.sKantelAufbau, s.sKantelAufbau)
        Array.Copy(Me.iAnstrich, s.iAnstrich, Me.iAnstrich.Length)
        ' 12 Shorts copied flat. The bounds match on both sides, so every pair keeps its position.
        Array.Copy(Me.iAnstrichPalette, s.iAnstrichPalette, Me.iAnstrichPalette.Length)
        Array.Copy(Me.iAnstrichDptr, s.iAnstrichDptr, Me.iAnstrichDptr.Length)
        Array.Copy(Me.iAnstrichDanz, s.iAnstrichDanz, Me.iAnstrichDanz.Length)
        ' The 24 strings of sAnstrich go through Utility.Clone.
        Utility.Clone(Me.sAnstrich, s.sAnstrich)
        ' Without Me., sRalTonH still names this record's property, so the source is this record
        ' and the target the copy.
        Utility.Clone(sRalTonH, s.sRalTonH)
        ' 5 Shorts.
        Array.Copy(Me.iMawiHandH, s.iMawiHandH, Me.iMawiHandH.Length)
        Array.Copy(Me.iAlu, s.iAlu, Me.iAlu.Length)
        ' The 11 strings of sAluText go through Utility.Clone.
        Utility.Clone(Me.sAluText, s.sAluText)
        s.iDicht = Me.iDicht
        ' String reference. Immutable, so nothing is shared that can change.
        s.sDicht = Me.sDicht
        s.iVersieg = Me.iVersieg
        Utility.Clone(Me.sVersieg, s.sVersieg)
        ' The FixedStringCollection setters store the reference they receive, so the collection is
        ' cloned first. Assigning Me.sDuebEntw directly would leave both records sharing and
        ' changing one collection.
        s.sDuebEntw = Me.sDuebEntw.Clone
        ' The 3 strings of sDuebEntwText go into the copy's own array.
        Utility.Clone(Me.sDuebEntwText, s.sDuebEntwText)
        ' 12 Shorts.
        Array.Copy(Me.iAusf, s.iAusf, Me.iAusf.Length)
        ' Reads and writes the private fields of both records directly, which Visual Basic allows
        ' within one class. These are the same arrays the tAusfFarben property returns.
        Utility.Clone(Of TASfarbe)(Me.m_tAusfFarben, s.m_tAusfFarben)

        ' The 10 strings of sRalTonK go through Utility.Clone.
        Utility.Clone(Me.sRalTonK, s.sRalTonK)
        Array.Copy(Me.iAusfMawiHand, s.iAusfMawiHand, Me.iAusfMawiHand.Length)         '130405 MaWi-Anstrich handgemischt

        ' The three string arrays of the Gll group, 8 elements each, are cloned, and the Short
        ' array is copied by value.
        Utility.Clone(Me.sPalGll, s.sPalGll)
        Utility.Clone(Me.sAttrGll, s.sAttrGll)
        Utility.Clone(Me.sRalGll, s.sRalGll)
        Array.Copy(Me.iMawiHandGll, s.iMawiHandGll, Me.iMawiHandGll.Length)            '130405

        ' The 1farbig group works the same way with 12 elements per array.
        Utility.Clone(Me.sPal1farbig, s.sPal1farbig)
        Utility.Clone(Me.sAttr1farbig, s.sAttr1farbig)
        Utility.Clone(Me.sRal1farbig, s.sRal1farbig)
        Array.Copy(Me.iMawiHand1farbig, s.iMawiHand1farbig, Me.iMawiHand1farbig.Length) '130405

        ' iRGB holds 3 × 34 × 3 = 306 Shorts and bRGBda 3 × 34 = 102 Booleans, both copied flat in
        ' row-major order.
        Array.Copy(Me.iRGB, s.iRGB, Me.iRGB.Length)
        Array.Copy(Me.bRGBda, s.bRGBda, Me.bRGBda.Length)
        ' The 48 strings of sAusf go through Utility.Clone.
        Utility.Clone(Me.sAusf, s.sAusf)
        ' String reference, which is enough for an immutable string.
        s.sAusfTrennKz = Me.sAusfTrennKz
        Utility.Clone(Me.sAusfPalette, s.sAusfPalette)
        Utility.Clone(Me.sAusfDrucktextI, s.sAusfDrucktextI)
        ' These three lines omit Me., but sAusfDrucktextVarI, sAusfDrucktextA and
        ' sAusfDrucktextVarA still resolve to this record's properties, so the source is this
        ' record.
        Utility.Clone(sAusfDrucktextVarI, s.sAusfDrucktextVarI)
        Utility.Clone(sAusfDrucktextA, s.sAusfDrucktextA)
        Utility.Clone(sAusfDrucktextVarA, s.sAusfDrucktextVarA)
        ' Without Me., iAusfPaletteHand is this record's array, so the direction is the same as on
        ' the other lines: from this record into the copy.
        Array.Copy(iAusfPaletteHand, s.iAusfPaletteHand, Me.iAusfPaletteHand.Length)

        ' Cloned for the same reason as sDuebEntw: the setter would otherwise store a shared
        ' collection.
        s.sVbTausch = Me.sVbTausch.Clone

        ' rolladen, rollanoben and rollanunten each get their own cloned FixedString, which the
        ' setter rebuilds at width 20.
        s.rolladen = Me.rolladen.Clone
        s.rollanoben = Me.rollanoben.Clone
        s.rollanunten = Me.rollanunten.Clone
        s.rollfuehrseitl = Me.rollfuehrseitl
        ' 6 Singles.
        Array.Copy(Me.rollmasse, s.rollmasse, Me.rollmasse.Length)
        s.rollvermassung = Me.rollvermassung
        ' The four 20-wide FixedStrings of the Kasten, Panzer and Bedien group are cloned in turn.
        s.sKastenSystem = Me.sKastenSystem.Clone
        s.sKasten = Me.sKasten.Clone
        s.sPanzerSystem = Me.sPanzerSystem.Clone
        s.sBediensystem = Me.sBediensystem.Clone
        s.iBedienSeite = Me.iBedienSeite
        ' 6 Shorts.
        Array.Copy(Me.iRollAusfuehrung, s.iRollAusfuehrung, Me.iRollAusfuehrung.Length)
        ' sRollAusfuehrungtext is cloned for the same reason; its setter stores references.
        s.sRollAusfuehrungtext = Me.sRollAusfuehrungtext.Clone
        ' 14 Shorts.
        Array.Copy(Me.iRollAusfuehrungStd, s.iRollAusfuehrungStd, Me.iRollAusfuehrungStd.Length)
        ' tRollAusfFarben is reached through the properties here, whereas tAusfFarben above went
        ' through the private fields. Both routes give the same arrays.
        Utility.Clone(Of TASfarbe)(Me.tRollAusfFarben, s.tRollAusfFarben)
        ' Pointers and measures from here to eLichteRahmen are copied as plain values.
        s.iPtrAnsOben = Me.iPtrAnsOben
        s.iPtrAnsUnten = Me.iPtrAnsUnten
        s.iPtrRolladensystem = Me.iPtrRolladensystem
        s.sRolladenMassBasis = Me.sRolladenMassBasis
        s.eLichteRahmen = Me.eLichteRahmen
        ' Copied as a Short, so any stored value carries over, not only 0 and 1.
        s.bRolladenAenderung = Me.bRolladenAenderung
        'RfmKasten
        s.sSystemJ = Me.sSystemJ
        ' The eleven plain strings of this group are copied by reference, which is enough because
        ' strings are immutable.
        s.sSystemAusfJ = Me.sSystemAusfJ
        s.sBedienArtJ = Me.sBedienArtJ
        s.sBedienArtAltJ = Me.sBedienArtAltJ
        s.sLamellenFarbe = Me.sLamellenFarbe
        s.sSystemF = Me.sSystemF
        s.sSystemAusfF = Me.sSystemAusfF
        s.sBedienArtF = Me.sBedienArtF
        s.sBedienArtAltF = Me.sBedienArtAltF
        s.sSchienenFarbe = Me.sSchienenFarbe
        s.sGewebeFarbe = Me.sGewebeFarbe

        ' Cloned, then rebuilt at width 11 by the setter.
        s.bldholz = Me.bldholz.Clone
        Utility.Clone(Me.flgholz, s.flgholz)
        Utility.Clone(Me.aprofil, s.aprofil)
        Utility.Clone(Me.evsholz, s.evsholz)
        s.sprrahm = Me.sprrahm.Clone
        ' Plain strings from here to sVstVarGrd are copied by reference.
        s.sDichtSys = Me.sDichtSys
        s.sSerie = Me.sSerie
        s.sVglVar = Me.sVglVar
        s.sVstVar = Me.sVstVar
        s.sVstVarGrd = Me.sVstVarGrd
        s.iVstKatGrd = Me.iVstKatGrd
        ' bldkunst is a plain String, so it is assigned, whereas bldholz above is cloned.
        s.bldkunst = Me.bldkunst
        Utility.Clone(Me.flgkunst, s.flgkunst)
        Utility.Clone(Me.evskunst, s.evskunst)
        Utility.Clone(Me.sRschiene, s.sRschiene)
        ' 4 Shorts.
        Array.Copy(Me.iPtrRS, s.iPtrRS, Me.iPtrRS.Length)
        Utility.Clone(Me.sKlinksch, s.sKlinksch)
        ' 9 Singles, 3 × 3, with matching bounds on both sides.
        Array.Copy(Me.klinkmass, s.klinkmass, Me.klinkmass.Length)
        Array.Copy(Me.iPtrAbdeck, s.iPtrAbdeck, Me.iPtrAbdeck.Length)
        Array.Copy(Me.iAbdeckKenn, s.iAbdeckKenn, Me.iAbdeckKenn.Length)
        Utility.Clone(Me.sAbdeckFormel, s.sAbdeckFormel)
        ' vgltab goes through a setter that stores references, hence the Clone call.
        s.vgltab = Me.vgltab.Clone
        ' Cloned, then rebuilt at width 5.
        s.textListe = Me.textListe.Clone
        ' segment has 6 elements, indices 0 to 5.
        Array.Copy(Me.segment, s.segment, Me.segment.Length)
        ' The three Short arrays of 2, 4 and 3 elements are copied by value.
        Array.Copy(Me.iPtrSegmEnd, s.iPtrSegmEnd, Me.iPtrSegmEnd.Length)
        Array.Copy(Me.segmans, s.segmans, Me.segmans.Length)
        Array.Copy(Me.iSegmGrzBr, s.iSegmGrzBr, Me.iSegmGrzBr.Length)
        ' The three width-11 FixedStrings here and below are cloned, so the copy does not share
        ' them.
        s.sYsprEnd = Me.sYsprEnd.Clone
        Utility.Clone(Me.sProfTeilenEnd, s.sProfTeilenEnd)
        Utility.Clone(Me.sAnkerpunktEnd, s.sAnkerpunktEnd)
        s.sAeIrEnd = Me.sAeIrEnd.Clone
        s.sMehrfEnd = Me.sMehrfEnd.Clone
        ' A Single, copied by value.
        s.grzwinksegm = Me.grzwinksegm
        s.steuaufdH = Me.steuaufdH
        s.steuaufdK = Me.steuaufdK
        ' 5 Shorts each for iUmV and iEkV.
        Array.Copy(Me.iUmV, s.iUmV, Me.iUmV.Length)
        Array.Copy(Me.iEkV, s.iEkV, Me.iEkV.Length)
        ' The status Chars and the Byte and Short values through sebene are copied by assignment.
        s.gstatus = Me.gstatus
        s.vstatus = Me.vstatus
        s.yBerPrf = Me.yBerPrf
        s.bldr = Me.bldr
        s.tw = Me.tw
        s.ts = Me.ts
        s.webene = Me.webene
        s.sebene = Me.sebene
        s.aenderung = Me.aenderung
        ' All twelve merkmal Chars are copied one by one. A new merkmal field also needs its own
        ' line here.
        s.merkmal = Me.merkmal
        s.merkmal1 = Me.merkmal1
        s.merkmal2 = Me.merkmal2
        s.merkmal3 = Me.merkmal3
        s.merkmal4 = Me.merkmal4
        s.merkmal5 = Me.merkmal5
        s.merkmal6 = Me.merkmal6
        s.merkmal7 = Me.merkmal7
        s.merkmal8 = Me.merkmal8
        s.merkmal9 = Me.merkmal9
        s.merkmal10 = Me.merkmal10
        s.merkmal11 = Me.merkmal11
        ' The five aktion Chars, followed by typinfo and sPtkInfo.
        s.aktion = Me.aktion
        s.aktion1 = Me.aktion1
        s.aktion2 = Me.aktion2
        s.aktion3 = Me.aktion3
        s.aktion4 = Me.aktion4
        s.typinfo = Me.typinfo
        s.sPtkInfo = Me.sPtkInfo
        ' Singles, copied by value.
        s.breitetyp = Me.breitetyp
        s.hoehetyp = Me.hoehetyp
        s.achsmass = Me.achsmass
        s.uniint = Me.uniint
        ' bldstatus, too, is cloned because its setter keeps the instance it receives.
        s.bldstatus = Me.bldstatus.Clone
        ' Chars, copied by value.
        s.flgstatus = Me.flgstatus
        s.kalkberech = Me.kalkberech

        ' The Boolean flags through bAbdeckSpr45 are copied by value.
        s.bAluGlasDickeKorrektur = Me.bAluGlasDickeKorrektur
        s.bTabelleLaengsstossAuswerten = Me.bTabelleLaengsstossAuswerten                              ' 20100203
        s.bRolladenStulpAufAchse = Me.bRolladenStulpAufAchse
        s.bTeilbogenAuswertung = Me.bTeilbogenAuswertung
        s.bTeilbogenMaterial = Me.bTeilbogenMaterial
        s.bAbdeckSpr45 = Me.bAbdeckSpr45
        ' The Short and Single settings through iIPSChip are copied by assignment.
        s.NachKomma = Me.NachKomma
        s.rundungsformat = Me.rundungsformat
        s.eGrzLgGll = Me.eGrzLgGll
        s.eGrzQuetsch = Me.eGrzQuetsch
        s.eQuetsch = Me.eQuetsch
        s.iKorrBogen = Me.iKorrBogen
        s.iIPSChip = Me.iIPSChip
        ' Both Basisprofil FixedStrings are cloned, then rebuilt at width 11.
        s.sBasisprofilAlt = Me.sBasisprofilAlt.Clone
        s.sBasisprofilNeu = Me.sBasisprofilNeu.Clone
        s.eBasisprofilbreite = Me.eBasisprofilbreite
        ' String reference, which is enough because strings are immutable.
        s.sGrdSchema = Me.sGrdSchema
        ' sGrdVariante with 5 strings, sAluPlusVar with 3 and sBearbSysteme with 15 go through
        ' Utility.Clone into the copy's own arrays.
        Utility.Clone(Me.sGrdVariante, s.sGrdVariante)
        Utility.Clone(Me.sAluPlusVar, s.sAluPlusVar)
        Utility.Clone(Me.sBearbSysteme, s.sBearbSysteme)
        ' iPtrBearbSys and sBearbSysteme both hold 15 elements. The Short array is copied by
        ' value, while the string array goes through Utility.Clone.
        Array.Copy(iPtrBearbSys, s.iPtrBearbSys, Me.iPtrBearbSys.Length)
        ' 4 Shorts here and 4 on the next line, copied by value.
        Array.Copy(Me.iRGBKasten, s.iRGBKasten, Me.iRGBKasten.Length)
        Array.Copy(Me.iRGBKastenBlende, s.iRGBKastenBlende, Me.iRGBKastenBlende.Length)
        ' The setter keeps the GrdRandverbundVorgabe reference it is given. Only this Clone call
        ' keeps the two records from sharing one instance.
        s.tRandverbundVorgabe = Me.tRandverbundVorgabe.Clone

        ' Returns s, which by now holds its own arrays plus freshly cloned FixedString and
        ' collection instances.
        Return s
    End Function

End Class
End Namespace
