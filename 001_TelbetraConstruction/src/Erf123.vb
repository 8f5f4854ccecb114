' Reads bar variants, their web profiles and wood-aluminium bar entries from record blocks through
' BTRCALL into the shared intermediate storage SSHz and its growing 1-based arrays, and answers
' thickness and aluminium-variant queries from that storage. STDH_sprossenvariante is the entry
' point: it returns a cached index or reads the record and hands the raw bytes to
' STDH_sprossenvarianteauswerten. That parser appends an SSHsprvar entry and, depending on the
' type character, calls STDH_Querschnitt, STDH_holzalusprosse, STDH_SprosseSteg and STDH_typ456,
' storing their indexes as pointers. These lookups scan their cache before appending, except
' STDH_typ456, which appends on every call. Each routine saves csFehlerzeile, sets it to the
' module ID plus its own function number and restores it before returning.
Option Explicit On

Imports Telbetra.Construction.Text
Imports Telbetra.Construction.Types

Public Module Erf123
    Const klModul As Short = 6031
    ''' <summary>
    ''' Base of the error-line code: each routine adds its own klFnr, so STDH_holzalusprosse sets
    ''' csFehlerzeile to 6031002 and STDH_DickeSprosse to 6031014.
    ''' </summary>
    Const klModulID As Integer = 6031000 'ID der Klasse

    'Holz-Alu-Sprossen nicht im VP-Block abgelegt, Zwischenbereichsspeicher
    Public Function STDH_holzalusprosse(ByRef psProfNr As String, ByRef psGlasLuft As String, ByRef peEinstDicht As Single, _
            ByRef peEinstGlasfalz As Single, ByRef psVglTab As String) As Short
        ' Returns the 1-based SSHflgi index for the trimmed profile number, reusing an entry
        ' marked with Chr(254) in skizze or appending a new one; a blank profile number returns 0
        ' and leaves the store untouched.
        Const klFnr As Short = 2
        Dim llFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = klModulID + klFnr

        Dim liIZ As Short
        Dim lcProfnr As String

        lcProfnr = String.Empty

        STDH_holzalusprosse = 0
        ' A value that is empty or only spaces compares less than or equal to a string of spaces
        ' of the same length, so it skips both the search and the append.
        If psProfNr <= Space(Len(psProfNr)) Then GoTo STDH_holzalusprosse_Exit

        lcProfnr = Trim(psProfNr)
        'Zwischenbereichsspeicher absuchen
        With SSHz
            For liIZ = 1 To .flgi
                ' Only entries whose sketch field starts with the Chr(254) marker match, so other
                ' SSHflgi entries with the same profile number are not returned here.
                If Trim(SSHflgi(liIZ).profnr.ToString) = lcProfnr And Left(SSHflgi(liIZ).skizze.ToString, 1) = Chr(254) Then
                    STDH_holzalusprosse = liIZ
                    GoTo STDH_holzalusprosse_Exit
                End If
            Next liIZ
            ' The count is raised before ReDim Preserve so the new entry lands at index .flgi,
            ' which is also the value returned.
            .flgi += 1
            ReDim Preserve SSHflgi(.flgi)
            Initialize(SSHflgi)
            SSHflgi(.flgi).profnr = lcProfnr
            SSHflgi(.flgi).skizze = Chr(254)
            ' Val reads the leading number and the sign is flipped, e.g. "3.5" stores -3.5; a
            ' blank string gives 0 and is reported below.
            SSHflgi(.flgi).eGlas = -Val(psGlasLuft) ' Glasluft vorzeichenmäßig umdrehen
            If Trim(psGlasLuft) = String.Empty Then

                ' Missing glass air is logged, but the entry is still created and returned with
                ' eGlas 0; the second record is written only when xiProgramm is 1.
                ALLG_FEHL_aufnehmen(2, 6008, 11, psProfNr, 8311)
                If xiProgramm = 1 Then
                    ALLG_FEHL_aufnehmen(4, 6008, 11, psProfNr, 8311)
                End If
            End If
            SSHflgi(.flgi).eglasd = peEinstDicht
            SSHflgi(.flgi).eglasf = peEinstGlasfalz
            SSHflgi(.flgi).sVglTab = Trim(psVglTab)
            SSHflgi(.flgi).vptr = STDH_VglTab(psVglTab, 0, True)
            STDH_holzalusprosse = .flgi      'Rückgabewert: Zeiger auf aufgenommene Sprosse
        End With
STDH_holzalusprosse_Exit:
        csFehlerzeile = llFehlerzeileAlt
    End Function

    Public Function STDH_sprossenvariante(ByRef piVarNr As Short) As Short
        ' Returns the SSHsprvar index for a variant number, or 0 when the number is not positive,
        ' the bar block cannot be opened or the read fails.
        Const klFnr As Short = 4
        Dim llFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = klModulID + klFnr

        Dim liIZ As Short
        Dim llSatz As Short
        Dim liKeyNr As Short
        Dim liRetCode As Short
        Dim liDatLngBlk As Integer
        Dim lyDaten(1000) As Byte
        Dim lyBlkKey As Byte4S

        STDH_sprossenvariante = 0
        If piVarNr <= 0 Then GoTo Sprossenvariante_Exit
        ' csanzeige keeps the variant number for later messages; STDH_SprosseSteg prefixes its
        ' not-found error with it while this variant is being parsed.
        csanzeige = CStr(piVarNr)
        'variante im z-speicher suchen
        With SSHz
            For liIZ = 1 To .sprvar
                If piVarNr = SSHsprvar(liIZ).iVarNr Then
                    ' On a cache hit the mapped aluminium variant is resolved again through
                    ' STDK_Sprossenvariante before the index is returned.
                    If SSHsprvar(liIZ).iVarNrAlu > 0 Then SSHsprvar(liIZ).iSprVarAlu = STDK_Sprossenvariante(SSHsprvar(liIZ).iVarNrAlu)
                    STDH_sprossenvariante = liIZ
                    GoTo Sprossenvariante_Exit
                End If
            Next liIZ
            ' Block 4 is opened on first need; if STDH_OeffneSH4 leaves it closed the function
            ' returns 0 without a message.
            If TPoffen(4) = False Then  'sprossenblock öffnen
                Call STDH_OeffneSH4()
                If TPoffen(4) = False Then GoTo Sprossenvariante_Exit
            End If

            'Sprossenvariante lesen
            liKeyNr = 2
            llSatz = 255
            liDatLngBlk = UBound(lyDaten)
            'Schlüssel benutzerbereich aufbauen
            Call MkiInByte(130, 1, lyBlkKey.y)
            Call MkiInByte(piVarNr, 3, lyBlkKey.y)
            liRetCode = BTRCALL(BTR_GET_EQUAL, gtTPblk(4).y, lyDaten, liDatLngBlk, lyBlkKey.y, llSatz, liKeyNr)
            'Daten auswerten
            If liRetCode = 0 Then
                ' The returned index is .sprvar as it stands after parsing, i.e. the last
                ' SSHsprvar entry, and the print text is attached to that same entry.
                Call STDH_sprossenvarianteauswerten(lyDaten)
                STDH_sprossenvariante = .sprvar
                Call STDRU_Texte(1, 4, CStr(130), CStr(piVarNr), String.Empty, SSHsprvar(.sprvar).sDruckText)
            Else
                ' With bKeineMeldung set a failed read returns 0 silently; otherwise the return
                ' code plus 100 is logged, and a second record is added only for xiProgramm 1
                ' while xbLesenPos is set.
                If gtSchalter.bKeineMeldung Then
                    GoTo Sprossenvariante_Exit
                End If

                ALLG_FEHL_aufnehmen(2, 1003, 8, csanzeige, liRetCode + 100)

                If xiProgramm = 1 And xbLesenPos Then
                    ALLG_FEHL_aufnehmen(4, 1003, 8, csanzeige, liRetCode + 100)

                End If
            End If
        End With
Sprossenvariante_Exit:
        csFehlerzeile = llFehlerzeileAlt
    End Function

    Public Sub STDH_sprossenvarianteauswerten(ByRef pyDaten() As Byte)
        ' Appends one SSHsprvar entry from a raw variant record whose fields sit at fixed byte
        ' positions, then fills type-specific pointers into the cross-section, web, wood-aluminium
        ' and type-4/5/6 stores.
        Const klFnr As Short = 6
        Dim llFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = klModulID + klFnr

        Dim liPtr As Short
        Dim liPtrAlu As Short
        Dim liZaehl As Short
        Dim lbStandard As Boolean
        Dim leDicke1 As Single
        Dim leDicke2 As Single
        Dim lcBez As String = String.Empty
        Dim lcProfnr As String = String.Empty
        Dim lcGlasprl As String = String.Empty
        Dim lcDiffMass As String = String.Empty

        lbStandard = False
        'neuen satz aufnehmen
        With SSHz
            .sprvar += 1
            ReDim Preserve SSHsprvar(.sprvar)
            Initialize(SSHsprvar)
            ' The variant number from byte 47 is stored before any STDH_typ456 call, because that
            ' routine reports errors with SSHsprvar(SSHz.sprvar).iVarNr, which is this entry.
            liPtr = ALLG_ByteInInteger(47, pyDaten)
            SSHsprvar(.sprvar).iVarNr = liPtr 'identifier von Sprossenvariante
            ALLG_ByteInString(lcBez, 17, 30, pyDaten)
            SSHsprvar(.sprvar).sBez = lcBez '30
            ALLG_ByteInString(SSHsprvar(.sprvar).typ, 49, 1, pyDaten) ' 1
            ' Width is 5 characters from byte 50 converted with Val; eUrBreite keeps a copy of
            ' this first value.
            ALLG_ByteInString(False, False, lcDiffMass, 50, 5, pyDaten)
            SSHsprvar(.sprvar).breite = Val(lcDiffMass) '5
            SSHsprvar(.sprvar).eUrBreite = SSHsprvar(.sprvar).breite
            ' The one-character type from byte 49 selects the layout; for any type character other
            ' than 1 to 6 no case runs, though the series block below still may.
            Select Case SSHsprvar(.sprvar).typ
                Case "1"
                    ALLG_ByteInString(lcProfnr, 55, 11, pyDaten)
                    SSHsprvar(.sprvar).qptr1 = STDH_Querschnitt(112, lcProfnr)
                    ' For wood-aluminium the 11 characters at byte 98 hold the number of the
                    ' attached aluminium variant; only a positive number is resolved through
                    ' STDK_Sprossenvariante.
                    If CSaftmerk.material.IsWoodAluminum Then
                        ALLG_ByteInString(lcProfnr, 98, 11, pyDaten)
                        liPtrAlu = CShort(Val(lcProfnr))
                        SSHsprvar(.sprvar).iVarNrAlu = liPtrAlu
                        If liPtrAlu > 0 Then
                            SSHsprvar(.sprvar).iSprVarAlu = STDK_Sprossenvariante(liPtrAlu)
                        End If
                    End If
                Case "2"
                    ALLG_ByteInString(lcProfnr, 55, 11, pyDaten)
                    'Querschnitt u. Dick 1. Sp.
                    SSHsprvar(.sprvar).qptr1 = STDH_Querschnitt(111, lcProfnr, leDicke1, leDicke2)
                    If CSaftmerk.material.IsWoodAluminum Then ' holz-alu
                        ALLG_ByteInString(lcProfnr, 98, 11, pyDaten)
                        liPtrAlu = CShort(Val(lcProfnr))
                        SSHsprvar(.sprvar).iVarNrAlu = liPtrAlu
                        If liPtrAlu > 0 Then
                            SSHsprvar(.sprvar).iSprVarAlu = STDK_Sprossenvariante(liPtrAlu)
                        End If
                    End If
                    ' qptr1 can be 0, e.g. for a cartridge, so the wood-aluminium bar is
                    ' registered only when a cross-section was found; it gets the two thicknesses
                    ' returned by STDH_Querschnitt, the glass air from byte 93 and the comparison
                    ' table from byte 111.
                    If SSHsprvar(.sprvar).qptr1 > 0 Then 'Sprosse Querschnitte kann leer sein z.B.: Kartusche.
                        ALLG_ByteInString(lcProfnr, 55, 11, pyDaten)
                        ALLG_ByteInString(lcGlasprl, 93, 5, pyDaten)
                        ALLG_ByteInString(lcDiffMass, 111, 11, pyDaten)
                        SSHsprgq(SSHsprvar(.sprvar).qptr1).loptr = STDH_holzalusprosse(lcProfnr, lcGlasprl, leDicke1, leDicke2, lcDiffMass)
                        ' Both sides of the cross-section point to the same SSHflgi entry.
                        SSHsprgq(SSHsprvar(.sprvar).qptr1).ruptr = SSHsprgq(SSHsprvar(.sprvar).qptr1).loptr
                    End If
                    ALLG_ByteInString(lcProfnr, 66, 11, pyDaten)
                    'Querschnitt u. Dick 2. Sp.
                    SSHsprvar(.sprvar).qptr2 = STDH_Querschnitt(111, lcProfnr)
                    'Steg
                    ALLG_ByteInString(lcProfnr, 82, 11, pyDaten)
                    ' The web profile from byte 82 is resolved, reading block 7 if not cached; its
                    ' width is copied only when a web was found.
                    SSHsprvar(.sprvar).iSteg = STDH_SprosseSteg(lcProfnr) 'Steg
                    If SSHsprvar(.sprvar).iSteg > 0 Then SSHsprvar(.sprvar).stegbreite = SSHsteg(SSHsprvar(.sprvar).iSteg).eBreite
                    ALLG_ByteInString(lcGlasprl, 77, 5, pyDaten)
                    ALLG_ByteInString(lcProfnr, 82, 11, pyDaten)
                    ' For type 2 STDH_typ456 takes its else branch, so its entry stores the web
                    ' profile as steg and the byte-77 value as diffmass.
                    SSHsprvar(.sprvar).ptr = STDH_typ456(SSHsprvar(.sprvar).typ, lcGlasprl, lcProfnr, False) 'Glasprofil
                Case "3"
                    ALLG_ByteInString(lcProfnr, 55, 11, pyDaten)
                    'Querschnitt Alu
                    SSHsprvar(.sprvar).qptr1 = STDH_Querschnitt(113, lcProfnr)
                    'Steg
                    ALLG_ByteInString(lcProfnr, 66, 11, pyDaten)
                    'Einstechprofil
                    lcProfnr = Trim(lcProfnr)
                    ' Type 3 takes its second pointer from the insertion profile at byte 66 via
                    ' STDH_flgsystemlesen with "S", not from STDH_Querschnitt.
                    SSHsprvar(.sprvar).qptr2 = STDH_flgsystemlesen("S", lcProfnr)
                Case "6"
                    ALLG_ByteInString(lcGlasprl, 77, 5, pyDaten)
                    ' Two characters at byte 109 hold the standard ID; for glass products a
                    ' non-blank 20-character value at byte 334 replaces it, while a blank one sets
                    ' lbStandard so STDH_typ456 maps the numeric standard ID instead.
                    ALLG_ByteInString(lcProfnr, 109, 2, pyDaten)
                    If gbGlasProdukt Then
                        Dim servicelookup As String = String.Empty
                        ALLG_ByteInString(servicelookup, 334, 20, pyDaten)
                        If Trim(servicelookup) = "" Then
                            lbStandard = True
                        Else
                            lcProfnr = servicelookup
                        End If
                    End If
                    SSHsprvar(.sprvar).ptr = STDH_typ456("6", lcGlasprl, lcProfnr, lbStandard)
                ' Types 4 and 5 share one layout with two cross-sections from bytes 55 and 66;
                ' only type 5 goes through the glass-product lookup, so type 4 stores the standard
                ' ID as steg in STDH_typ456.
                Case "4", "5"
                    ALLG_ByteInString(lcProfnr, 55, 11, pyDaten)

                    'Querschnitt Alu 1. Sp.
                    SSHsprvar(.sprvar).qptr1 = STDH_Querschnitt(110, lcProfnr)

                    'Bei Alu-Holz auch Alu-Aufsatzvariante aus Holz-Alu Sprossenvarianten-Feld auslesen und Mapping herstellen
                    If CSaftmerk.material.IsWoodAluminum Then
                        ALLG_ByteInString(lcProfnr, 98, 11, pyDaten)
                        liPtrAlu = Val(lcProfnr)
                        SSHsprvar(.sprvar).iVarNrAlu = liPtrAlu
                        If liPtrAlu > 0 Then
                            SSHsprvar(.sprvar).iSprVarAlu = STDK_Sprossenvariante(liPtrAlu)
                        End If
                    End If

                    ALLG_ByteInString(lcProfnr, 66, 11, pyDaten)
                    'Querschnitt Alu 2. Sp.
                    SSHsprvar(.sprvar).qptr2 = STDH_Querschnitt(110, lcProfnr)

                    ALLG_ByteInString(lcGlasprl, 77, 5, pyDaten)
                    ALLG_ByteInString(lcProfnr, 109, 2, pyDaten) 'Standard ID
                    If gbGlasProdukt AndAlso SSHsprvar(.sprvar).typ = "5" Then
                        Dim Servicelookup As String = String.Empty
                        ALLG_ByteInString(Servicelookup, 334, 20, pyDaten)
                        If Trim(Servicelookup) = "" Then
                            lbStandard = True
                        Else
                            lcProfnr = Servicelookup
                        End If
                    End If
                    SSHsprvar(.sprvar).ptr = STDH_typ456(SSHsprvar(.sprvar).typ, lcGlasprl, lcProfnr, lbStandard)
            End Select

            ' Alu-Anteil Var-Breite nicht in Standarsprossenfeld!! 
            If SSHsprvar(.sprvar).typ <> "6" And CSaftmerk.material.IsWoodAluminumOrWood Then
                ' Types other than 6 on wood-aluminium or wood elements carry a series table: a
                ' two-character count at byte 122, then entries every 14 bytes with an
                ' 11-character series and a 3-character system, e.g. the second entry has its
                ' series at byte 138 and its system at byte 149.
                ALLG_ByteInString(lcProfnr, 122, 2, pyDaten)
                SSHsprvar(.sprvar).iAnzSerie = CShort(Val(lcProfnr))
                If SSHsprvar(.sprvar).iAnzSerie > 0 Then
                    ' The series entries are appended one after another to SSHservar and iSeriePtr
                    ' marks the first, so iSeriePtr to iSeriePtr + iAnzSerie - 1 is this variant's
                    ' slice as scanned by STDH_HoleAluVariante.
                    SSHsprvar(.sprvar).iSeriePtr = SSHz.iSerieVar + 1
                    For liZaehl = 1 To SSHsprvar(.sprvar).iAnzSerie
                        SSHz.iSerieVar += 1
                        ReDim Preserve SSHservar(SSHz.iSerieVar)
                        Initialize(SSHservar)
                        ALLG_ByteInString(lcProfnr, 124 + (liZaehl - 1) * 14, 11, pyDaten)
                        SSHservar(SSHz.iSerieVar).sSerie = Trim(lcProfnr)
                        ALLG_ByteInString(lcProfnr, 135 + (liZaehl - 1) * 14, 3, pyDaten)
                        SSHservar(SSHz.iSerieVar).sSystem = Trim(lcProfnr)
                    Next liZaehl
                End If
            End If

        End With
        csFehlerzeile = llFehlerzeileAlt
    End Sub

    Public Function STDH_SprosseSteg(ByRef psProfNr As String) As Short
        ' Returns the SSHsteg index of a web profile, reading it from block 7 on first use; 0
        ' means blank input, an unopened block or a failed read, and failures are not cached, so
        ' each later call reads again.
        Const klFnr As Short = 8
        Dim llFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = klModulID + klFnr

        Dim liIZ As Short
        Dim llSatz As Short
        Dim liKeyNr As Short
        Dim liRetCode As Short
        Dim liDatLngBlk As Integer
        Dim lyDaten(400) As Byte
        Dim lyBlkKey As Byte16
        Dim lcProfNr As String = String.Empty

        STDH_SprosseSteg = 0
        If psProfNr <= Space(Len(psProfNr)) Then GoTo SprosseSteg_Exit
        'Steg-blocke öffnen
        If TPoffen(7) = False Then
            Call STDH_OeffneXH0()
            If TPoffen(7) = False Then GoTo SprosseSteg_Exit
        End If
        'Steg im steg-z-speicher suchen
        With SSHz
            For liIZ = 1 To .iSteg
                ' Cached entries are compared against the trimmed profile number.
                If SSHsteg(liIZ).sProfNr = Trim(psProfNr) Then
                    'Steg bereits eingelesen
                    STDH_SprosseSteg = liIZ
                    GoTo SprosseSteg_Exit
                End If
            Next liIZ
            'Steg lesen
            liKeyNr = 0
            llSatz = 255
            liDatLngBlk = UBound(lyDaten)
            'Benutzerbereich als ES-Byte aufbauen
            Call AufbauBtrKeyAllg("  " & Trim(psProfNr), 0, True, 1, 218, False, 0, 0, False, String.Empty, 0, _
                             lyBlkKey.y)
            ' The key for key number 0 is built from two spaces plus the trimmed profile number
            ' with 218, then a zero is written at byte 14 of the key.
            Call MkiInByte(0, 14, lyBlkKey.y)
            liRetCode = BTRCALL(BTR_GET_EQUAL, gtTPblk(7).y, lyDaten, liDatLngBlk, lyBlkKey.y, llSatz, liKeyNr)
            'Daten auswerten
            If liRetCode = 0 Then
                .iSteg += 1
                ReDim Preserve SSHsteg(.iSteg)
                Initialize(SSHsteg)
                SSHsteg(.iSteg).sProfNr = psProfNr
                ' Reads 66 characters from byte 17: the description is the first 30 and the width
                ' the five characters from position 60 of that text.
                ALLG_ByteInString(True, False, lcProfNr, 17, 66, lyDaten)
                SSHsteg(.iSteg).sBez = Trim(Mid(lcProfNr, 1, 30))
                SSHsteg(.iSteg).eBreite = Val(Mid(lcProfNr, 60, 5))
                Call STDRU_Texte(1, 0, "218", psProfNr, "", SSHsteg(.iSteg).sDruckText)
                ' A blank width is logged as error 8316, but the web is still cached and returned,
                ' with eBreite 0 from Val.
                If Mid(lcProfNr, 60, 5) <= Space(5) Then
                    ALLG_FEHL_aufnehmen(2, 6008, 11, psProfNr, 8316)

                    If xiProgramm = 1 Then
                        ALLG_FEHL_aufnehmen(4, 6008, 11, psProfNr, 8316)
                    End If

                End If
                STDH_SprosseSteg = .iSteg
            Else
                'Steg nicht gefunden
                ALLG_FEHL_aufnehmen(2, 6008, 11, csanzeige & "/" & psProfNr, liRetCode + 100)

                ' The message names the variant from csanzeige and the profile, e.g. "12/ST1"; the
                ' second record needs xiProgramm 1 and either xbLesenPos or a non-empty csanzeige.
                If xiProgramm = 1 And (xbLesenPos Or csanzeige > String.Empty) Then
                    ALLG_FEHL_aufnehmen(4, 6008, 11, csanzeige & "/" & psProfNr, liRetCode + 100)
                End If
            End If
        End With
SprosseSteg_Exit:
        csFehlerzeile = llFehlerzeileAlt
    End Function

    Public Function STDH_typ456(ByVal psTyp As FixedString, ByRef psDiffmass As String, ByRef psGlprl As String, ByVal pbMapping As Boolean) As Short
        ' Converts the fixed-length type to a string and delegates to the String overload.
        Return STDH_typ456(psTyp.ToString, psDiffmass, psGlprl, pbMapping)
    End Function

    Public Function STDH_typ456(ByVal psTyp As String, ByRef psDiffmass As String, ByRef psGlprl As String, ByVal pbMapping As Boolean) As Short
        ' Appends one SSHspr456 entry on every call, without searching for an equal one, and
        ' returns its index; diffmass is the numeric value of psDiffmass.
        Const klFnr As Short = 10
        Dim llFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = klModulID + klFnr

        SSHz.spr456 += 1
        ReDim Preserve SSHspr456(SSHz.spr456)
        Initialize(SSHspr456)
        SSHspr456(SSHz.spr456).diffmass = Val(psDiffmass)
        ' Types 5 and 6 resolve a glazing bar: for glass products through the service mapping of
        ' the numeric ID when pbMapping is set, otherwise through the system bar lookup of the
        ' trimmed text, and outside glass products the number itself; its width then comes from
        ' FLLG_HoleBreiteWiener.
        If psTyp = "5" Or psTyp = "6" Then
            If gbGlasProdukt Then
                ' Empty or blank input logs error 8105 under the variant number of the last
                ' SSHsprvar entry, which is the one being parsed when called from
                ' STDH_sprossenvarianteauswerten; the lookup still runs.
                If Val(psGlprl) = 0 AndAlso Trim(psGlprl) <= " " Then
                    ALLG_FEHL_aufnehmen(2, 1003, 8, CStr(SSHsprvar(SSHz.sprvar).iVarNr), 8105)
                End If
                If pbMapping Then
                    SSHspr456(SSHz.spr456).wiener = FLLG_ServiceGlasSprossenMapping(CShort(Val(psGlprl)), 0)
                Else
                    SSHspr456(SSHz.spr456).wiener = FLLG_ServiceGlasGetSystemSprosse(Trim(psGlprl))
                End If
            Else
                SSHspr456(SSHz.spr456).wiener = Val(psGlprl)
            End If
            SSHspr456(SSHz.spr456).breite = FLLG_HoleBreiteWiener(SSHspr456(SSHz.spr456).wiener)

        Else
            ' All other types keep the text as steg, e.g. the web profile for type 2 or the
            ' standard ID for type 4.
            SSHspr456(SSHz.spr456).steg = psGlprl ' 30
        End If
        STDH_typ456 = SSHz.spr456
        csFehlerzeile = llFehlerzeileAlt
    End Function

    Public Function STDH_HoleAluVariante(ByVal piPtrVar As Short) As Short
        ' Returns the aluminium variant index: with a series table the entry whose series equals
        ' CSaftmerk.sSerie decides, and no match yields 0 even when iSprVarAlu is set; without a
        ' table iSprVarAlu is returned when positive.
        Const klFnr As Short = 12
        Dim llFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = klModulID + klFnr

        Dim liZI As Short

        STDH_HoleAluVariante = 0
        If SSHsprvar(piPtrVar).iAnzSerie > 0 Then
            'Serie suchen
            With SSHsprvar(piPtrVar)
                ' Example: iSeriePtr 7 and iAnzSerie 3 scan SSHservar 7 to 9; the first match wins
                ' and its system text is taken as the variant number.
                For liZI = .iSeriePtr To .iSeriePtr + .iAnzSerie - 1
                    If SSHservar(liZI).sSerie = CSaftmerk.sSerie Then
                        STDH_HoleAluVariante = STDK_Sprossenvariante(CShort(Val(SSHservar(liZI).sSystem)))
                        Exit For
                    End If
                Next liZI
            End With
        Else
            'Standardisierte Aluvariante
            If SSHsprvar(piPtrVar).iSprVarAlu > 0 Then
                STDH_HoleAluVariante = SSHsprvar(piPtrVar).iSprVarAlu
            End If
        End If
        csFehlerzeile = llFehlerzeileAlt
    End Function

    'Liefert die Dicke einer Sprosse (getrennt nach unten oder oben) von einer Sprossenvariante
    Public Function STDH_DickeSprosse(ByVal peDicke As Single, Optional ByVal piPtrVar As Short = 0, Optional ByVal piIdxSpr As Short = 0, _
                                      Optional ByVal piPtrBen As Short = 0, Optional ByVal piLageSpr As Short = 0, _
                                      Optional ByVal piLageBen As Short = 1) As Single
        ' Returns the bar thickness of a type-4 or type-5 variant from the thickness formula of
        ' its cross-section, and peDicke unchanged for other types or when no formula applies.
        Const klFnr As Short = 14
        Dim llFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = klModulID + klFnr

        Dim liPtrBen As Short, liPtrSpr As Short, liPtrVar As Short, liPtrFlg As Short, liPtrAlu As Short, liAlu As Short, liSpr As Short
        Dim llGsDikk As Single, lsFormel As String = String.Empty, lsZahl1 As String = String.Empty

        STDH_DickeSprosse = peDicke
        ' The variant comes from piPtrVar, else from bar index piIdxSpr via its user area (bit
        ' &H80 of kztyp picks variante 2, otherwise 1), else from user area piPtrBen at position
        ' piLageBen.
        If piPtrVar > 0 Then
            liPtrVar = piPtrVar
        ElseIf piIdxSpr > 0 Then
            liPtrBen = SPR_IndexBenutzerAusBSspr(piIdxSpr)
            If (Asc_C(BSspr(piIdxSpr).kztyp) And &H80) = &H80 Then liSpr = 2 Else liSpr = 1
            liPtrVar = BSsprbenutzer(liPtrBen).daten.variante(liSpr)
        Else ' Benutzerbereich wird übergeben
            liPtrBen = piPtrBen
            liPtrVar = BSsprbenutzer(piPtrBen).daten.variante(piLageBen)
        End If
        If InStr("45", SSHsprvar(liPtrVar).typ) > 0 Then
            ' piLageSpr 0 uses the first cross-section, any other value the second.
            If piLageSpr = 0 Then
                liPtrSpr = SSHsprvar(liPtrVar).qptr1
            Else
                liPtrSpr = SSHsprvar(liPtrVar).qptr2
            End If
            If InStr(SSHsprq(liPtrSpr).sFormelDicke(1), "GS") > 0 Then
                ' With only a variant index there is no field and so no pane, so -99 is returned
                ' instead of a thickness.
                If piPtrVar > 0 Then
                    llGsDikk = -99
                Else
                    lsFormel = SSHsprq(liPtrSpr).sFormelDicke(1)
                    ' The pane is found from the field number of the user area, with bit &H80 of
                    ' its kz passed as flag.
                    liPtrFlg = FLLG_SucheScheibeZumSprossenfeld(SPR_indexfeldnummer(BSsprbenutzer(liPtrBen).feld.Value, (Asc_C(BSsprbenutzer(liPtrBen).daten.kz) And &H80) > 0))
                    ' Dicke der Glasscheibe zunächst auslesen
                    llGsDikk = FLLG_HoleGlasDicke(BSglas(liPtrFlg).feldnr, BSglasupd(liPtrFlg).fuptr)

                    ' Bei Holz-Alu-Elementen die Glasdicken korrigieren, wenn bei verwendeten
                    ' Alusprossen für Glasfalze und Sprossen der Sprossenvariante verschiedene
                    ' Dicken angegeben worden sind
                    If CSaftmerk.material.IsWoodAluminum AndAlso _
                            CSaftmerk.bAluGlasDickeKorrektur Then
                        ' A side value above 5000 names an HSspr entry at that value minus 5000,
                        ' e.g. 5012 reads HSspr(12), whose &H80 bit chooses position 2; the
                        ' correction is subtracted from the glass thickness.
                        liPtrAlu = BSglas(liPtrFlg).aptr
                        liAlu = Math.Abs(BSglasseite(liPtrAlu).urseite)
                        If liAlu > 5000 Then
                            ' Lageinformation ermitteln
                            If (Asc_C(HSspr(liAlu - 5000).kz) And &H80) = &H80 Then liSpr = 2 Else liSpr = 1
                        End If
                        llGsDikk -= STDK_KorrekturGlasdickeBeiHolzAlu(BSglas(liPtrFlg).feldnr, liAlu, liSpr)
                    End If

                    ' The thickness is turned into text and replaces "GS" in the formula, e.g.
                    ' with glass 24 a formula "GS-4" becomes "24-4" before RechneFormel works on
                    ' it and Val reads the result.
                    lsZahl1 = ALLG_ZahlInString(False, 0, llGsDikk, False, False, False)
                    Call Austausch(lsFormel, "GS", lsZahl1)
                    'Scheibendicke der Sprossenvariante einsetzen 
                    Call RechneFormel(lsFormel)
                    llGsDikk = Val(lsFormel)
                End If
                STDH_DickeSprosse = llGsDikk
            ElseIf piLageSpr = 1 Then ' sonst gibts keine alternative auszuwertende Funktion!
                lsFormel = SSHsprq(liPtrSpr).sFormelDicke(1)
                Call RechneFormel(lsFormel)
                llGsDikk = Val(lsFormel)
                STDH_DickeSprosse = llGsDikk
            End If

        End If
        csFehlerzeile = llFehlerzeileAlt
    End Function

    Public Function STDH_VariableSprossenDicke(ByVal piPtrVar As Short) As Boolean
        ' True when the variant is type 4 or 5 and the first thickness formula of its first
        ' cross-section contains "GS", which is the case where STDH_DickeSprosse at position 0
        ' derives the thickness from the glass.
        Const klFnr As Short = 16
        Dim llFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = klModulID + klFnr
        'Bei Sprossenvariante vom Typ 4 oder 5 definierte Dicke 1 enthält den String 'GS'

        STDH_VariableSprossenDicke = False
        If InStr("45", SSHsprvar(piPtrVar).typ) > 0 Then
            If InStr(SSHsprq(SSHsprvar(piPtrVar).qptr1).sFormelDicke(1), "GS") > 0 Then _
                    STDH_VariableSprossenDicke = True
        End If
        csFehlerzeile = llFehlerzeileAlt
    End Function

End Module
