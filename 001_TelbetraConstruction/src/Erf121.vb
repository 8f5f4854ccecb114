' Reads timber standard-table records for corner joints, sash systems, add-on frames,
' roller-shutter strips, additional profiles, horn sketches and ventilations, and keeps each in a
' global cache array that only grows, with its count held in SSHz, SRSz, SSzvent or
' gtZaehlerErfHC. The lookup functions first scan their cache by key and return the 1-based index
' of a match. On a miss they open the table if needed, read one record by key through
' Dec60g.BTRCALL, append a new entry and return its index, with 0 meaning nothing was found or
' read. Reading a sash system triggers further lookups for corners, cross-sections, longitudinal
' profiles, sash strips and horn sketches, so one call can add entries to several caches. Each
' routine saves csFehlerzeile, sets it to klModul * 1000 plus its own number and restores it
' before returning, so errors recorded in between carry the marker of the routine that is running.
Imports Telbetra.Construction.Types
Imports Telbetra.Construction.Text
Imports Telbetra.Construction.Gateways

Module Erf121

    'Aktuelles Modul Id; = klModulID (6029000)
    Private Const klModul As Short = 6029
    Private Const klModulID As Integer = 6029000


    '*****************************************************************************************************************
    'Inhalt:
    '
    'Alle Routinen für den Zugriff auf die Standardtabellen Holz XML
    '*****************************************************************************************************************

    Private Const kiVerbundfluegelSystem As Short = 41

    '**********************************************************************************************************************
    'Function STDH_flgeckverbindung liefert den LfdNr. zu vorhandener Eckverbindung
    '          Eingabe:         psEckVb         Text des Suchbegriffes (Eckverbindung)
    '          Funktionswert:   LfdNr. zu Eckverbindung
    '
    'letzte Änderung am: 24.10.97
    '**********************************************************************************************************************
    Public Function STDH_flgeckverbindung(ByVal psEckVb As String) As Short
        '"%%6029002
        Dim iData As Short
        Dim lngFehlstAlt As Integer
        Dim iStatus As Short
        Dim sEckVb As String = String.Empty

        ' The caller's marker is saved so it can be put back on both the cache-hit return and the
        ' normal return.
        lngFehlstAlt = csFehlerzeile
        csFehlerzeile = klModul * 1000 + 2

        ' The trimmed name is compared with the trimmed kbez of entries 1 to SSHz.feckvb. On a
        ' miss, STDH_flgeckverbindunglesen reads the table and appends an entry only when the read
        ' succeeds. In that case the new count is also the new entry's index.
        sEckVb = Trim(psEckVb)
        For iData = 1 To SSHz.feckvb
            '   gefunden ?
            If Trim(SSHfeckvb(iData).kbez.ToString) = sEckVb Then
                ' A cache hit returns at once, without reading the table again.
                STDH_flgeckverbindung = iData
                '   Funktion verlassen
                csFehlerzeile = lngFehlstAlt
                Exit Function
            End If
        Next iData

        '   Standardtabelle einlesen
        STDH_flgeckverbindunglesen(sEckVb, iStatus)
        '   Fehler beim einlesen
        If iStatus = 0 Then
            ' iStatus is 0 only when an entry was appended, so SSHz.feckvb is that entry's index.
            ' With any other status, including -1 for an unopened table, the function keeps its
            ' default result of 0.
            STDH_flgeckverbindung = SSHz.feckvb
        End If

        csFehlerzeile = lngFehlstAlt
        Exit Function
    End Function

    '******************************************************************************************************************************
    'Sub STDH_flgeckverbindunglesen liest die Eckverbindung in die Speicherstruktur
    '          Eingabe:         psEckVb         Sucheingabe für Standardtabellen
    '          Ausgabe:         piStatus    Endestatus
    '
    'letzte Änderung am:  26.01.98
    '******************************************************************************************************************************
    Public Sub STDH_flgeckverbindunglesen(ByRef psEckVb As String, ByRef piStatus As Short)
        '"%%6029004
        Dim iStatus As Short
        Dim iAnzLeseLen As Integer
        Dim iObjLen As Short
        Dim iKeyNum As Short
        Dim sFeld As String = String.Empty
        Dim pyDaten(534) As Byte
        Dim Key As New Byte14
        Dim lngFehlstAlt As Integer
        Dim iOffen As Short

        lngFehlstAlt = csFehlerzeile
        csFehlerzeile = klModul * 1000 + 4

        '   Datei offen ?
        If TPoffen(1) = False Then
            ' Table slot 1 is opened on demand. If it is still closed after STDH_OeffneSH1,
            ' piStatus becomes -1 and the routine returns without reading or recording an error.
            iOffen = -1
            STDH_OeffneSH1(iOffen)
            If TPoffen(1) = False Then
                piStatus = -1
                csFehlerzeile = lngFehlstAlt
                Exit Sub
            End If
        End If

        '   Standardtabelle lesen
        iObjLen = 255
        iKeyNum = 1
        ' The read length passed in is UBound(pyDaten), which is 534, one less than the 535 bytes
        ' the buffer holds.
        iAnzLeseLen = UBound(pyDaten)

        ' psEckVb is wrapped in parentheses, so AufbauBtrKeyAllg gets a copy and cannot change the
        ' caller's ByRef string. The key is built into Key.y.
        AufbauBtrKeyAllg((psEckVb), 0, True, 12, 0, False, 0, 0, False, "", 0, Key.y)

        ' The record is read with operation 5, using the key and the block of table slot 1. The
        ' status is handed back through piStatus whether or not the read succeeded.
        iStatus = CShort(Dec60g.BTRCALL(5, gtTPblk(1).y, pyDaten, iAnzLeseLen, Key.y, iObjLen, iKeyNum))
        piStatus = iStatus

        '   Einlesen i.O.
        If iStatus = 0 Then
            ' Grows the corner cache by one. The fields come from fixed record offsets: the type
            ' char at 47, a 30-byte long name at 17 and a 5-byte horn length at 48.
            SSHz.feckvb += 1
            ReDim Preserve SSHfeckvb(SSHz.feckvb)
            Utility.Initialize(SSHfeckvb)
            SSHfeckvb(SSHz.feckvb).kbez = psEckVb
            ALLG_ByteInString(sFeld, 47, 1, pyDaten)
            SSHfeckvb(SSHz.feckvb).typ = CChar(sFeld)
            ALLG_ByteInString(sFeld, 17, 30, pyDaten)
            SSHfeckvb(SSHz.feckvb).sLangbez = Trim(sFeld)
            ALLG_ByteInString(True, False, sFeld, 48, 5, pyDaten)
            SSHfeckvb(SSHz.feckvb).eHornLg = CSng(VAL(sFeld))
            ' An 8-byte horn sketch key at offset 53 is read only for a positive horn length. With
            ' xiProgramm 2, STDH_HornSkizze only registers the key. Otherwise HornSkizze also
            ' parses the sketch, and it is given the index of this new corner entry so it can name
            ' the corner in its error message.
            If SSHfeckvb(SSHz.feckvb).eHornLg > 0 Then
                ALLG_ByteInString(True, False, sFeld, 53, 8, pyDaten)
                '   StdSketch
                If (xiProgramm = 2) Then
                    SSHfeckvb(SSHz.feckvb).iHornSkizze = STDH_HornSkizze(SSHz.feckvb, Trim(sFeld))
                Else
                    'HORN_Skizze aufrufen
                    SSHfeckvb(SSHz.feckvb).iHornSkizze = HornSkizze(SSHz.feckvb, Trim(sFeld))
                End If
            End If

        Else
            ' The error detail is the status plus 100, so status 4 is stored as 104. A second
            ' record of kind 4 is added only when xiProgramm is 1 and either xbLesenPos is True or
            ' csanzeige is non-empty.
            ALLG_FEHL_aufnehmen(2, 4002, 5, csanzeige & "/" & psEckVb, iStatus + 100, False)
            If (xiProgramm = 1) And ((xbLesenPos = True) Or (csanzeige > "")) Then
                ALLG_FEHL_aufnehmen(4, 4002, 5, csanzeige & "/" & psEckVb, iStatus + 100, False)
            End If
        End If

        csFehlerzeile = lngFehlstAlt
        Exit Sub
    End Sub

    '********************************************************************************************
    'Sub STDH_flgsystemauswerten wertet den Flügelsystem Satz aus
    '          Eingabe:         psFlgSystem         Sucheingabe für Standardtabelle
    '                           piKenn              Kennzeichen
    '                           pyDaten             Satz in Byte
    '          Ausgabe:         piIdxSys            IndexNr. zur Struktur
    '
    'letzte Änderung am: 28.09.2000
    '******************************************************************************************
    Public Sub STDH_flgsystemauswerten(ByRef psFlgSystem As String, ByRef piKenn As Short, _
    ByRef pyDaten() As Byte, ByRef piIdxSys As Short)
        '"%%6029006
        Dim iCount As Short
        Dim lngFehlstAlt As Integer
        Dim iAnfSer As Short
        Dim iEndSer As Short
        Dim iSerie As Short
        Dim iMax As Short
        Dim iPosQueranf As Short
        Dim iPosBreite As Short
        Dim iPosStulp As Short
        Dim iPosEck As Short
        Dim iPosAnzei As Short
        Dim iPosBlaenge As Short
        Dim iPosLaenge As Short
        Dim iPosQuerstalu As Short
        Dim iPosBreiteA As Short
        Dim iPosIsoquer As Short
        Dim sFeld As String = String.Empty
        Dim sSerie As String = String.Empty
        Dim sSpeicher As String = String.Empty

        lngFehlstAlt = csFehlerzeile
        csFehlerzeile = klModul * 1000 + 6

        'initialisieren der Positionen
        Select Case piKenn
            ' Each record type selects its own field offsets, and an offset left at 0 turns the
            ' matching block below off. Types 30 and 41 share offsets, but only type 30 sets the
            ' plastic-system field (199) and the series list (552). Type 122 sets only the
            ' cross-section, width and corner offsets. Any other type leaves every offset at 0, so
            ' only the series mark, name and long name are stored.
            Case 30, kiVerbundfluegelSystem
                iPosQueranf = 48
                iPosBreite = 92
                iPosEck = 112
                iPosStulp = 156
                iPosAnzei = 167
                iPosBlaenge = 210
                If piKenn = 30 Then
                    iPosQuerstalu = 199
                    iPosBreiteA = 552
                End If
                ' iPosIsoquer and iMax are not record offsets. iPosIsoquer is the first argument
                ' to STDH_Querschnitt for the cross-section and sash-strip lookups. iMax (50 or
                ' 52) is the first argument for the insert lookups.
                iPosIsoquer = 60
                iMax = 50
            Case 25
                iPosLaenge = 47
                iPosQuerstalu = 91
                iPosBlaenge = 102
                iPosBreiteA = 444
                iMax = 52
            Case 40
                iPosQueranf = 47
                iPosEck = 91
                iPosAnzei = 135
                iPosBlaenge = 167
                iPosIsoquer = 61
                iMax = 50
            Case 122
                iPosQueranf = 47
                iPosBreite = 91
                iPosEck = 111
                iPosIsoquer = 122
        End Select

        '   Sonderzeichen 30: hkz(2,6)='V' ist Verbundsystem Fenster mit Flügel
        sSerie = " "
        ' The series mark stored in kz is "V" for type 41, "F" for type 25 and a blank for every
        ' other type.
        If piKenn = kiVerbundfluegelSystem Then
            sSerie = "V"
        ElseIf piKenn = 25 Then
            '   Fensteranschlag
            sSerie = "F"
        End If

        '   Anzahl Standardsystem anheben
        SSHz.fsys += 1
        ' Appends one sash-system entry. Every write below addresses it through SSHz.fsys, the
        ' count that was just raised.
        ReDim Preserve SSHflgs(SSHz.fsys)
        Utility.Initialize(SSHflgs)

        '   in die Struktur einsetzen
        SSHflgs(SSHz.fsys).kz = StringTools.GetChar(sSerie)
        ' The name is stored as passed in. STDH_flgsystemlesen later matches its trimmed form
        ' against the trimmed search term.
        SSHflgs(SSHz.fsys).bez = psFlgSystem

        '   allgemeine Bezeichnung
        ALLG_ByteInString(sSpeicher, 17, 30, pyDaten)
        ' The 30-byte long name at offset 17 is common to all record types.
        SSHflgs(SSHz.fsys).sLangbez = sSpeicher

        'Reserviert für den Rahmenabzug oben, unten und seitlich der Blendrahmenschiene
        If piKenn = 30 Or piKenn = kiVerbundfluegelSystem Then
            ' Only types 30 and 41 store the single byte at offset 47 in rschiene.
            ALLG_ByteInString(SSHflgs(SSHz.fsys).rschiene, 47, 1, pyDaten, 0, False)
        End If

        '   Breite
        If iPosBreite > 0 Then
            ' Four 5-byte widths follow each other. For type 30 (offset 92) they are at 92, 97,
            ' 102 and 107. A field that compares at or below five blanks still stores VAL's
            ' result, but it also records error 1002 for this system.
            For iCount = 1 To 4
                ALLG_ByteInString(False, False, sSpeicher, iPosBreite + (iCount - 1) * 5, 5, pyDaten)
                SSHflgs(SSHz.fsys).breite(iCount) = CSng(VAL(sSpeicher))
                '       Felder testen
                If sSpeicher <= Space(5) Then
                    'Fehler 1002
                    ALLG_FEHL_aufnehmen(2, 1002, 8, psFlgSystem, 8316, False)
                End If
            Next iCount
        End If

        '   Ecke
        If iPosEck > 0 Then
            ' Four 11-byte corner names are resolved through STDH_flgeckverbindung. For type 30
            ' they sit at 112, 123, 134 and 145. A name not yet cached is read and appended to the
            ' corner cache during this loop.
            For iCount = 1 To 4
                ALLG_ByteInString(sSpeicher, iPosEck + (iCount - 1) * 11, 11, pyDaten)
                SSHflgs(SSHz.fsys).eckptr(iCount) = STDH_flgeckverbindung(sSpeicher)
            Next iCount
        End If

        '   Querprofil
        If iPosQueranf > 0 Then
            ' Four 11-byte cross-section names use the same stride. For type 30 they sit at 48,
            ' 59, 70 and 81, and each is resolved with iPosIsoquer as the first argument.
            For iCount = 1 To 4
                ALLG_ByteInString(sSpeicher, iPosQueranf + (iCount - 1) * 11, 11, pyDaten)
                SSHflgs(SSHz.fsys).qptr(iCount) = STDH_Querschnitt(iPosIsoquer, sSpeicher, 0.0!, 0.0!)
            Next iCount
        End If

        '   Längsprofil
        If iPosLaenge > 0 Then
            ' Only type 25 sets iPosLaenge, so only that type fills bptr. Each of its four names,
            ' at 47, 58, 69 and 80, is resolved with 22 as the first argument.
            For iCount = 1 To 4
                ALLG_ByteInString(sSpeicher, iPosLaenge + (iCount - 1) * 11, 11, pyDaten)
                SSHflgs(SSHz.fsys).bptr(iCount) = STDH_Laengsprofil(22, sSpeicher)
            Next iCount
        End If

        '   Stulpleiste
        If iPosStulp > 0 Then
            ' The sash strip is kept both as trimmed text and as a cache index.
            ' STDH_flgsystemlesen uses that text to look the strip up again when the system is
            ' served from the cache.
            ALLG_ByteInString(sSpeicher, iPosStulp, 11, pyDaten)
            SSHflgs(SSHz.fsys).sStulpLeiste = Trim(sSpeicher)
            SSHflgs(SSHz.fsys).stlpptr = STDH_Stulpleiste(sSpeicher)
        End If

        '   Querprofil Stulpleiste
        If iPosAnzei > 0 Then
            ' The two sash-strip groups are 16 bytes each: an 11-byte name followed by a 5-byte
            ' width. With iPosAnzei 167, the names are at 167 and 183 and the widths at 178 and
            ' 194.
            For iCount = 1 To 2
                ALLG_ByteInString(sSpeicher, iPosAnzei + (iCount - 1) * 16, 11, pyDaten)
                SSHflgs(SSHz.fsys).qstlp(iCount) = STDH_Querschnitt(iPosIsoquer, sSpeicher, 0.0!, 0.0!)
                ALLG_ByteInString(False, False, sSpeicher, iPosAnzei + 11 + (iCount - 1) * 16, 5, pyDaten)
                SSHflgs(SSHz.fsys).breitestlp(iCount) = CSng(VAL(sSpeicher))
            Next iCount
        End If

        '   Iso-Querprofil
        If iPosBlaenge > 0 Then
            ' A 2-byte count at iPosBlaenge gives the number of inserts, and each insert is a
            ' 17-byte group after it. For type 30 (210), the first insert has its position byte at
            ' 212, its name at 213 and its width at 224, and the second follows 17 bytes later.
            ALLG_ByteInString(False, False, sSpeicher, iPosBlaenge, 2, pyDaten)
            SSHflgs(SSHz.fsys).anz = CShort(VAL(sSpeicher))
            If SSHflgs(SSHz.fsys).anz > 0 Then
                ' eptr marks the first insert appended for this system. The inserts are added one
                ' after another, so they run from eptr to eptr + anz - 1.
                SSHflgs(SSHz.fsys).eptr = SSHz.feins + 1

                For iCount = 1 To SSHflgs(SSHz.fsys).anz
                    SSHz.feins += 1
                    ReDim Preserve SSHeinls(SSHz.feins)
                    Utility.Initialize(SSHeinls)
                    ALLG_ByteInString(SSHeinls(SSHz.feins).lage, iPosBlaenge + 2 + (iCount - 1) * 17, 1, pyDaten, 0, False)
                    ALLG_ByteInString(False, False, sSpeicher, iPosBlaenge + 14 + (iCount - 1) * 17, 5, pyDaten)
                    SSHeinls(SSHz.feins).breite = CSng(VAL(sSpeicher))
                    ALLG_ByteInString(sSpeicher, iPosBlaenge + 3 + (iCount - 1) * 17, 11, pyDaten)
                    ' The insert cross-section is resolved with iMax as the first argument, not
                    ' iPosIsoquer.
                    SSHeinls(SSHz.feins).qptr = STDH_Querschnitt(iMax, sSpeicher, 0.0!, 0.0!)
                Next iCount
            End If
        End If

        '   Serie ALU Anzahl und Anzahl Serien Systeme
        If iPosBreiteA > 0 Then
            ' The series list has a 2-byte count at iPosBreiteA, followed by 22-byte groups of an
            ' 11-byte series and an 11-byte system name. For type 30 (552), the first group's
            ' series is at 554 and its system at 565.
            ALLG_ByteInString(True, False, sSpeicher, iPosBreiteA, 2, pyDaten)
            SSHflgs(SSHz.fsys).iAnzSerie = CShort(VAL(sSpeicher))
            If SSHflgs(SSHz.fsys).iAnzSerie > 0 Then
                ' iSeriePtr marks the first SSHserflg entry appended here. STDH_flgsystemlesen
                ' later scans iSeriePtr to iSeriePtr + iAnzSerie - 1 for this system.
                SSHflgs(SSHz.fsys).iSeriePtr = SSHz.iSerie + 1
                For iCount = 1 To SSHflgs(SSHz.fsys).iAnzSerie
                    SSHz.iSerie += 1
                    ReDim Preserve SSHserflg(SSHz.iSerie)
                    Utility.Initialize(SSHserflg)
                    ALLG_ByteInString(True, False, sSpeicher, iPosBreiteA + 2 + (iCount - 1) * 22, 11, pyDaten)
                    SSHserflg(SSHz.iSerie).sSerie = Trim(sSpeicher)
                    ALLG_ByteInString(True, False, sSpeicher, iPosBreiteA + 13 + (iCount - 1) * 22, 11, pyDaten)
                    SSHserflg(SSHz.iSerie).sSystem = Trim(sSpeicher)
                Next iCount

                '       Serie System gewählt

                If CSaftmerk.material.IsWoodAluminum Then
                    iAnfSer = CShort(SSHflgs(SSHz.fsys).iSeriePtr)
                    iEndSer = CShort((SSHflgs(SSHz.fsys).iSeriePtr + SSHflgs(SSHz.fsys).iAnzSerie) - 1)

                    For iSerie = iAnfSer To iEndSer
                        If SSHserflg(iSerie).sSerie = CSaftmerk.sSerie Then

                            '   Alu System in Cache
                            If (gtDaten67.bLeseStandard = True) Then
                                ' While standards are being read, the chosen system name is also
                                ' written to CSaftmerk.flgkunst at slot piIdxSys.
                                CSaftmerk.flgkunst(piIdxSys) = SSHserflg(iSerie).sSystem
                            End If

                            '   in die Struktur schreiben
                            SSHflgs(SSHz.fsys).sAluSys = SSHserflg(iSerie).sSystem

                            ' STDK_Fluegelsystem turns the system name into an index stored in
                            ' sysalu. A non-zero sysalu stops the plastic-system block below from
                            ' running.
                            SSHflgs(SSHz.fsys).sysalu = STDK_Fluegelsystem(SSHserflg(iSerie).sSystem, False, "")
                            If (gtDaten67.bLeseStandard = True) Then
                                gtDaten67.iStdFlgSysK(piIdxSys) = SSHflgs(SSHz.fsys).sysalu
                            End If
                        End If
                    Next iSerie
                End If
            End If
        End If

        '   Kunststoffsystem  nur W oder K
        '   wird nur gelesen, wenn noch kein Alusystem gefunden wurde
        If iPosQuerstalu > 0 AndAlso SSHflgs(SSHz.fsys).sysalu = 0 Then

            ' This block runs only for types 25 and 30 (the ones that set iPosQuerstalu) and only
            ' when no series match has set sysalu. The 11-byte name is always stored in sAluSys.
            ALLG_ByteInString(sFeld, iPosQuerstalu, 11, pyDaten)
            sFeld = Trim(sFeld)
            If (gtDaten67.bLeseStandard = True) Then
                ' CSaftmerk.flgkunst(piIdxSys) is filled only while it is blank. A name set
                ' earlier, for example by a series match, is kept.
                If CSaftmerk.flgkunst(piIdxSys) <= Space(Len(CSaftmerk.flgkunst(piIdxSys))) Then
                    CSaftmerk.flgkunst(piIdxSys) = sFeld
                End If
            End If
            SSHflgs(SSHz.fsys).sAluSys = Trim(sFeld)

            ' The name is resolved to sysalu only for wood-aluminium material. Otherwise sysalu
            ' stays as it is and only the name is kept.
            If CSaftmerk.material.IsWoodAluminum Then

                SSHflgs(SSHz.fsys).sysalu = STDK_Fluegelsystem(sFeld, False, "")
                If (gtDaten67.bLeseStandard = True) Then
                    gtDaten67.iStdFlgSysK(piIdxSys) = SSHflgs(SSHz.fsys).sysalu
                End If

            End If
        End If

        csFehlerzeile = lngFehlstAlt
        Exit Sub
    End Sub

    '**********************************************************************************************************************
    'Function STDH_flgsystemlesen liefert den lfd. Nummer zu einem Flügelsystem; Standardtabelle wird ggf. eingelesen
    '          Eingabe:         psWas               Flügelsatz Kennz.  "F"
    '                           psFlgSystem         Text des Suchbegriffes (Flügelsystem)
    '                           pbSystemUmsetzenBeiSpiegelPostion - True - Systeme der Vorsatzrahmen werden umgesetzt
    '          Ausgabe:   lfd.Nummer
    '
    'letzte Änderung am: 04.03.06
    '**********************************************************************************************************************
    Public Function STDH_flgsystemlesen(ByRef psWas As String, ByRef psFlgSystem As String, _
                                Optional ByRef pbSystemUmsetzenBeiSpiegelPostion As Boolean = False, _
                                Optional ByRef piIdxSys As Short = 0) As Short
        '"%%6029008
        Dim iData As Short
        Dim iCount As Short
        Dim iStatus As Short
        Dim iAnzLeseLen As Integer
        Dim iKeyNum As Short
        Dim iSysKennz As Short
        Dim iObjLen As Short
        Dim lngFehlstAlt As Integer
        Dim sSysName As String = String.Empty
        Dim pyDaten(2000) As Byte
        Dim Key As New Byte14
        Dim iOffen As Short

        lngFehlstAlt = csFehlerzeile
        csFehlerzeile = klModul * 1000 + 8

        '   Initialisiern
        STDH_flgsystemlesen = 0

        '   Suchbegriff = Leerzeichen
        If psFlgSystem <= Space(Len(psFlgSystem)) Then
            ' A blank or empty search term returns 0 at once. No cache is touched and no table is
            ' opened.
            csFehlerzeile = lngFehlstAlt
            Exit Function
        End If

        ' The trimmed term is looked up in SSHflgs when psWas is "F", and in SSHvssys otherwise.
        ' On a miss, the record type read from the table decides which cache gets the new entry,
        ' not psWas.
        sSysName = Trim(psFlgSystem)

        '   SatzArt = "F"
        If psWas = "F" Then
            'Sysnamen aus Cache holen
            For iData = 1 To SSHz.fsys
                If Trim(SSHflgs(iData).bez.ToString) = sSysName Then
                    'Fluegelsystem im Cache gefunden

                    If (CSaftmerk.material.IsWoodAluminum) Then
                        ' On a cache hit for wood-aluminium material, the aluminium system is
                        ' resolved again from the current CSaftmerk.sSerie. sAluSys is the
                        ' default, and a matching series in the entry's block overrides it.
                        sSysName = SSHflgs(iData).sAluSys
                        ' The range is iSeriePtr to iSeriePtr + iAnzSerie - 1. For example, with
                        ' pointer 5 and count 3 it covers 5, 6 and 7. A count of 0 gives an empty
                        ' range, so sAluSys is used.
                        For iCount = CShort(SSHflgs(iData).iSeriePtr) To CShort((SSHflgs(iData).iSeriePtr + SSHflgs(iData).iAnzSerie) - 1)
                            If (SSHserflg(iCount).sSerie = CSaftmerk.sSerie) Then
                                sSysName = SSHserflg(iCount).sSystem
                                Exit For
                            End If
                        Next iCount
                        ' The resolved index replaces sysalu in the cached entry. It is also
                        ' stored at slot piIdxSys of gtDaten67.iStdFlgSysK while standards are
                        ' being read.
                        SSHflgs(iData).sysalu = STDK_Fluegelsystem(sSysName, False, "")

                        If (gtDaten67.bLeseStandard = True) Then
                            gtDaten67.iStdFlgSysK(piIdxSys) = SSHflgs(iData).sysalu
                        End If
                    End If

                    ' An entry that has a sash strip is looked up again by its stored text, which
                    ' refreshes stlpptr. Entries with stlpptr 0 are left alone.
                    If SSHflgs(iData).stlpptr > 0 Then
                        SSHflgs(iData).stlpptr = STDH_Stulpleiste(SSHflgs(iData).sStulpLeiste)
                    End If

                    STDH_flgsystemlesen = iData
                    '   Funktion verlassen
                    csFehlerzeile = lngFehlstAlt
                    Exit Function
                End If
            Next iData
        Else
            'Sysnamen aus Cache holen
            For iData = 1 To SSHz.vssys
                ' Add-on frame entries are matched by name only. A hit returns without any further
                ' lookups.
                If Trim(SSHvssys(iData).bez.ToString) = sSysName Then

                    STDH_flgsystemlesen = iData
                    '   Funktion verlassen
                    csFehlerzeile = lngFehlstAlt
                    Exit Function
                End If
            Next iData

        End If

        '   Datei offen ?
        If TPoffen(4) = False Then
            ' Table slot 4 is opened on demand. If it stays closed, the function returns 0 and
            ' records no error.
            iOffen = -1
            STDH_OeffneSH4(iOffen)
            If TPoffen(4) = False Then
                csFehlerzeile = lngFehlstAlt
                Exit Function
            End If
        End If

        'Keyanfang = Flügelsystem Bez auf 12 Stellen auffüllen
        iKeyNum = 1
        iObjLen = 255
        iAnzLeseLen = UBound(pyDaten)

        ' csanzeige carries the system name into error messages recorded during the read, both
        ' here and in nested calls. It is cleared again after the read.
        csanzeige = sSysName

        ' The key is the trimmed system name. Key number 1 is used, as in the other slot-4 reads.
        AufbauBtrKeyAllg((sSysName), 0, True, 12, 0, False, 0, 0, False, "", 0, Key.y)
        iStatus = CShort(Dec60g.BTRCALL(5, gtTPblk(4).y, pyDaten, iAnzLeseLen, Key.y, iObjLen, iKeyNum))

        '   Einlesen i.O.
        If iStatus = 0 Then
            ' The integer at the start of the record is its type. Type 122 is stored by
            ' STDH_sprvorsatzrahmen and returns SSHz.vssys. Any other type goes through
            ' STDH_flgsystemauswerten and returns SSHz.fsys.
            iSysKennz = ALLG_ByteInInteger(1, pyDaten)
            If iSysKennz = 122 Then
                'es handelt sich um Vorsatzrahmen
                STDH_sprvorsatzrahmen(sSysName, pyDaten)
                STDH_flgsystemlesen = SSHz.vssys
            Else

                'auswerten der Standardtabelle BTR31
                STDH_flgsystemauswerten(sSysName, iSysKennz, pyDaten, piIdxSys)
                ' The result is fixed to the first appended entry before the print text is
                ' fetched. The print text is fetched with the type as text, for example "30".
                STDH_flgsystemlesen = SSHz.fsys

                '   Druckliste
                STDRU_Texte(1, 4, CStr(iSysKennz), sSysName, "", SSHflgs(SSHz.fsys).sDruckText)

                'Verbundfluegelsystem Fenster nochmals einlesen
                If iSysKennz = kiVerbundfluegelSystem Then
                    ' Type 41 has a second record whose key carries "V" at key position 14. That
                    ' record is evaluated into another SSHflgs entry, but the function still
                    ' returns the index of the first entry.
                    iKeyNum = 1
                    iObjLen = 255
                    iAnzLeseLen = UBound(pyDaten)

                    ' The key is rebuilt from the same system name with the "V" marker added, and
                    ' the length and object size are reset before the read.
                    AufbauBtrKeyAllg((sSysName), 0, True, 12, 0, False, 0, 0, True, ("V"), 14, Key.y)

                    iStatus = CShort(Dec60g.BTRCALL(5, gtTPblk(4).y, pyDaten, iAnzLeseLen, Key.y, iObjLen, iKeyNum))

                    '   Einlesen i.O.
                    If iStatus = 0 Then
                        iSysKennz = ALLG_ByteInInteger(1, pyDaten)
                        '       auswerten der Standardtabelle BTR31
                        STDH_flgsystemauswerten(sSysName, iSysKennz, pyDaten, piIdxSys)
                    Else
                        ' A failed second read records error 1002, unless xsAllgVerw is "OM".
                        If xsAllgVerw.Value <> "OM" Then
                            ALLG_FEHL_aufnehmen(2, 1002, 8, sSysName, iStatus + 100, False)
                        End If
                    End If
                End If
            End If
        Else
            ' A failed main read records nothing for "OM". For "VS" it records 1004, and for other
            ' values 1002, which is skipped in program 2 while standards are being read. Kind 4
            ' duplicates are added only in program 1 with xbLesenPos set.
            If xsAllgVerw.Value <> "OM" Then
                If xsAllgVerw.Value = "VS" Then
                    ALLG_FEHL_aufnehmen(2, 1004, 8, csanzeige, iStatus + 100, False)
                    If xiProgramm = 1 And xbLesenPos = True Then
                        ALLG_FEHL_aufnehmen(4, 1004, 8, csanzeige, iStatus + 100, False)
                    End If
                Else
                    If (gtDaten67.bLeseStandard = False Or xiProgramm <> 2) Then
                        ALLG_FEHL_aufnehmen(2, 1002, 8, csanzeige, iStatus + 100, False)
                        If (xiProgramm = 1) And (xbLesenPos = True) Then
                            ALLG_FEHL_aufnehmen(4, 1002, 8, csanzeige, iStatus + 100, False)
                        End If
                    End If
                End If
            End If

        End If

        ' csanzeige is cleared on both the success path and the failure path.
        csanzeige = String.Empty

        'Systeme beim Umsetzen aller Fenster und Türen

        If pbSystemUmsetzenBeiSpiegelPostion Then
            ' When requested, the mirror-position conversion runs after the lookup, even after a
            ' failed read. The early returns for a blank term, a cache hit or an unopened table
            ' skip it.
            Dim bUmsetzen As Boolean = False
            STD_UmsetzenSystemeBeiSpiegelPosition(bUmsetzen)
        End If

        '   zurücksetzen
        csFehlerzeile = lngFehlstAlt
    End Function

    '**********************************************************************************************************************
    'Function STDH_Rolladenleiste liefert den lfd. Nummer zur Rolladenleiste; Standardtabelle wird ggf. eingelesen
    '          Eingabe:         psKz         Kennzeichen
    '                           psProfNr     Suchbegriff
    '          Ausgabe:         0            wenn nicht vorhanden
    '
    'letzte Änderung am: 17.08.00
    '**********************************************************************************************************************
    Public Function STDH_Rolladenleiste(ByRef psKz As String, ByRef psProfNr As String) As Short
        '"%%6029010
        Dim iCount As Short
        Dim iStatus As Short
        Dim iObjLen As Short
        Dim iKeyNum As Short
        Dim iLenBuff As Integer
        Dim iOffen As Short
        Dim lngFehlstAlt As Integer
        Dim sSystem As String = String.Empty
        Dim sNeuBez As String = String.Empty
        Dim pyDaten(300) As Byte
        Dim Key As New Byte16

        lngFehlstAlt = csFehlerzeile
        csFehlerzeile = klModul * 1000 + 10

        '   Initialisiern
        STDH_Rolladenleiste = 0

        '   Suchbegriff = Leerzeichen
        If psProfNr <= Space(Len(psProfNr)) Then
            ' A blank or empty profile number returns 0 without touching the cache or the table.
            csFehlerzeile = lngFehlstAlt
            Exit Function
        End If

        ' Cache entries are matched on the trimmed name only. psKz is stored with a new entry but
        ' never compared, so the same name asked for with another psKz returns the existing entry.
        sSystem = Trim(psProfNr)
        '   Sysnamen aus Cache holen
        For iCount = 1 To SRSz.iLeisteH
            If sSystem = Trim(SRSleisteH(iCount).sKbez) Then
                STDH_Rolladenleiste = iCount

                '   zurücksetzen und Verlassen bei Fund
                csFehlerzeile = lngFehlstAlt
                Exit Function
            End If
        Next iCount

        '   Datei offen ?
        If TPoffen(7) = False Then
            ' Table slot 7 is opened on demand. If it stays closed, the function returns 0.
            iOffen = -1
            STDH_OeffneXH0(iOffen)
            If TPoffen(7) = False Then
                '       Fehler wurden nicht aufgenommen, deshalb zurücksprung mit Wert 0
                '       Funktion verlassen
                csFehlerzeile = lngFehlstAlt
                Exit Function
            End If
        End If

        ' Slot-7 reads use key number 0, unlike the slot-4 reads, which use key 1.
        iKeyNum = 0
        iObjLen = 255
        ' The key is two blanks plus the profile number with record type 203, and MkiInByte writes
        ' 0 at key position 14. After a successful read, the record's first integer must also be
        ' 203, or no entry is made.
        iLenBuff = UBound(pyDaten)

        '    BTR' 5: ALLG_SchluesselAufbauWerte (AW$, AN1%, AS1%, AW%(), AN2%, AS2%, AW2$, AN2$, AS3%, AN3$, EW$, AD%(), KL1%, AO1%, AD2%, KL2%, AW1&, AO2%)
        AufbauBtrKeyAllg((("  " & psProfNr)), 0, True, 1, 203, False, 0, 0, False, "", 0, Key.y)

        '   BTR' 5: ALLG_SchluesselAufbauWertNum (Int0_14%, Int15_28%, Long15_28&)
        MkiInByte(0, 14, Key.y)

        '   Standardtabelle lesen
        iStatus = CShort(Dec60g.BTRCALL(5, gtTPblk(7).y, pyDaten, iLenBuff, Key.y, iObjLen, iKeyNum))

        '   Einlesen i.O.
        If iStatus = 0 Then
            '       Saetze auswerten
            If ALLG_ByteInInteger(1, pyDaten) = 203 Then
                ' A record of another type returns 0 without recording an error. Fields come from
                ' fixed offsets: long name at 17 (30 bytes), sketch at 47 (8), and groove width,
                ' depth and nipple at 55, 60 and 65. The three widths are at 70, 75 and 80, the
                ' three thicknesses at 85, 90 and 95, the accessory at 100 (20), waste at 120,
                ' price at 125 (9) and the aluminium values at 134, 139 and 144.
                SRSz.iLeisteH += 1
                ReDim Preserve SRSleisteH(SRSz.iLeisteH)
                Utility.Initialize(SRSleisteH)
                SRSleisteH(SRSz.iLeisteH).sKz = StringTools.GetChar(psKz)
                SRSleisteH(SRSz.iLeisteH).sKbez = sSystem
                'Langbezeichnung
                ALLG_ByteInString(sNeuBez, 17, 30, pyDaten)
                SRSleisteH(SRSz.iLeisteH).sBez = sNeuBez
                'Skizzennummer
                ALLG_ByteInString(sNeuBez, 47, 8, pyDaten)
                SRSleisteH(SRSz.iLeisteH).sSkizze = sNeuBez
                'reserviert = Vorlochung der Rolladenleiste
                ALLG_ByteInString(False, False, sNeuBez, 55, 5, pyDaten)
                SRSleisteH(SRSz.iLeisteH).eNutbreite = CSng(VAL(sNeuBez))
                ALLG_ByteInString(False, False, sNeuBez, 60, 5, pyDaten)
                SRSleisteH(SRSz.iLeisteH).eNuttiefe = CSng(VAL(sNeuBez))
                ALLG_ByteInString(False, False, sNeuBez, 65, 5, pyDaten)
                SRSleisteH(SRSz.iLeisteH).eNippel = CSng(VAL(sNeuBez))
                'Breite der Rolladenleiste 1-3
                For iCount = 1 To 3
                    'Feld Breite
                    ALLG_ByteInString(False, False, sNeuBez, 70 + (iCount - 1) * 5, 5, pyDaten)
                    SRSleisteH(SRSz.iLeisteH).eBreite(iCount) = CSng(VAL(sNeuBez))
                    'Feld Dicke
                    ALLG_ByteInString(False, False, sNeuBez, 85 + (iCount - 1) * 5, 5, pyDaten)
                    SRSleisteH(SRSz.iLeisteH).eDicke(iCount) = CSng(VAL(sNeuBez))
                Next iCount
                'Zubehör
                ALLG_ByteInString(sNeuBez, 100, 20, pyDaten)
                ' The 20-byte accessory name is stored only as the index that
                ' STDR_Rolladenzubehoer returns for it.
                SRSleisteH(SRSz.iLeisteH).iPtrZub = STDR_Rolladenzubehoer(sNeuBez)
                'Verschnitt
                ALLG_ByteInString(False, False, sNeuBez, 120, 5, pyDaten)
                SRSleisteH(SRSz.iLeisteH).eVerschnitt = CSng(VAL(sNeuBez))
                'Preis
                ALLG_ByteInString(False, False, sNeuBez, 125, 9, pyDaten)
                SRSleisteH(SRSz.iLeisteH).ePreis = CSng(VAL(sNeuBez))
                'Nutbreite Alu
                ALLG_ByteInString(False, False, sNeuBez, 134, 5, pyDaten)
                SRSleisteH(SRSz.iLeisteH).eNutbreiteAlu = CSng(VAL(sNeuBez))
                'Nuttiefe Alu
                ALLG_ByteInString(False, False, sNeuBez, 139, 5, pyDaten)
                SRSleisteH(SRSz.iLeisteH).eNuttiefeAlu = CSng(VAL(sNeuBez))
                'Differenz Kasten/Alu
                ALLG_ByteInString(False, False, sNeuBez, 144, 5, pyDaten)
                SRSleisteH(SRSz.iLeisteH).eDiffAlu = CSng(VAL(sNeuBez))
                ' The result is the new entry's index. Its print text is fetched with record type
                ' "203" and the untrimmed profile number.
                STDH_Rolladenleiste = SRSz.iLeisteH
                STDRU_Texte(1, 0, "203", psProfNr, "", SRSleisteH(SRSz.iLeisteH).sDruckText)
            End If
        Else
            '      bei Holzzusatzleiste keine Fehlermeldung , und Blank - ATUHC
            If (Asc_C(CSaftmerk.merkmal1) And 32) = 0 Then
                ' No error is recorded when bit value 32 is set in Asc_C(CSaftmerk.merkmal1).
                ' Otherwise the code is 5000 + VAL(psKz), so psKz "3" gives 5003, and the detail
                ' is the status plus 100.
                ALLG_FEHL_aufnehmen(2, CInt(5000 + VAL(psKz)), 11, psProfNr, iStatus + 100, False)
                If (xiProgramm = 1) And (xbLesenPos = True) Then
                    ALLG_FEHL_aufnehmen(4, CInt(5000 + VAL(psKz)), 11, psProfNr, iStatus + 100, False)
                End If
            End If
        End If

        '   zurücksetzen
        csFehlerzeile = lngFehlstAlt
    End Function

    '****************************************************************************************
    'Sub STDH_sprvorsatzrahmen wertet den Vorsatzrahmen Satz aus
    '          Eingabe:         psFlgSystem         Sucheingabe für Standardtabelle
    '                           pyDaten             Satz in Byte
    '
    'letzte Änderung am: 06.06.2000
    '********************************************************************************************
    Public Sub STDH_sprvorsatzrahmen(ByRef psFlgSystem As String, ByRef pyDaten() As Byte)
        '"%%6029012
        Dim iSpeicher As Short
        Dim lngFehlstAlt As Integer
        Dim sSpeicher As String = String.Empty

        lngFehlstAlt = csFehlerzeile
        csFehlerzeile = klModul * 1000 + 12

        '   Anzahl Standardsystem anheben
        SSHz.vssys += 1
        ' Appends one add-on frame entry from a type-122 record, using a fixed layout. Four
        ' 11-byte cross-sections start at 47 (47, 58, 69, 80), four 5-byte widths at 91 (91, 96,
        ' 101, 106) and four 11-byte corners at 111 (111, 122, 133, 144).
        ReDim Preserve SSHvssys(SSHz.vssys)
        Utility.Initialize(SSHvssys)

        '   in die Struktur einsetzen
        SSHvssys(SSHz.vssys).bez = psFlgSystem

        'Korrekturmaße
        For iSpeicher = 1 To 4
            ALLG_ByteInString(sSpeicher, 47 + (iSpeicher - 1) * 11, 11, pyDaten)
            ' 122 is passed as the first argument, the same value that type 122 gives iPosIsoquer
            ' in STDH_flgsystemauswerten.
            SSHvssys(SSHz.vssys).qptr(iSpeicher) = STDH_Querschnitt(122, sSpeicher, 0.0!, 0.0!)
        Next iSpeicher

        '   Breite
        For iSpeicher = 1 To 4
            ALLG_ByteInString(False, False, sSpeicher, 91 + (iSpeicher - 1) * 5, 5, pyDaten)
            SSHvssys(SSHz.vssys).breite(iSpeicher) = CSng(VAL(sSpeicher))
        Next iSpeicher

        '   Ecke
        For iSpeicher = 1 To 4
            ALLG_ByteInString(sSpeicher, 111 + (iSpeicher - 1) * 11, 11, pyDaten)
            ' Corner names are resolved through STDH_flgeckverbindung, which may read and cache
            ' new corner joints while this entry is being filled.
            SSHvssys(SSHz.vssys).eckptr(iSpeicher) = STDH_flgeckverbindung(sSpeicher)
        Next iSpeicher
        csFehlerzeile = lngFehlstAlt
    End Sub

    '**********************************************************************************************************************
    'Function STDH_zusatzprofil liefert die lfd. Nummer zu einem Zusatzprofil; Standardtabelle wird ggf. eingelesen
    '          Eingabe:         psZusatzArt         Zusatzprofil Kennz.   1-5
    '                           psKurzbez         Text des Suchbegriffes (Rahmen System)
    '
    'letzte Änderung am: 06.06.00
    '**********************************************************************************************************************
    Public Function STDH_zusatzprofil(
        ByRef psZusatzArt As String, ByRef psKurzbez As String,
        Optional piAusfNr As Short = 0) As Short
        '"%%6029014
        Dim iCount As Short
        Dim iZusatzArtRes As Short
        Dim iStatus As Short
        Dim iObjLen As Short
        Dim iKeyNum As Short
        Dim iAnzLeseLen As Integer
        Dim iAusfNr As Short
        Dim iOffen As Short
        Dim lngFehlstAlt As Integer
        Dim sKurz As String = String.Empty
        Dim sNeuBez As String = String.Empty
        Dim pyDaten(1112) As Byte
        Dim Key As New Byte16
        Dim bZusatzGefunden As Boolean  'Flag für Zusatzprofil gefunden


        lngFehlstAlt = csFehlerzeile
        csFehlerzeile = klModul * 1000 + 14

        '   Initialisiern
        STDH_zusatzprofil = 0

        '   Suchbegriff = Leerzeichen
        If psKurzbez <= Space$(Len(psKurzbez)) Then
            ' A blank or empty name returns 0 at once.
            csFehlerzeile = lngFehlstAlt
            Exit Function
        End If

        '   Sucheingaben aufbereiten
        If psZusatzArt = "1" Then
            ' Types "1" and "5" depend on a finish number. "1" takes it from the SSHfarbealu entry
            ' at CSaftmerk.iAlu(6). "5" uses piAusfNr when it is positive, and otherwise the entry
            ' at CSaftmerk.iAlu(9). All other types keep iAusfNr at 0.
            iAusfNr = SSHfarbealu(CSaftmerk.iAlu(6)).iAusfNr
        ElseIf psZusatzArt = "5" Then
            If piAusfNr > 0 Then
                iAusfNr = piAusfNr
            Else
                iAusfNr = SSHfarbealu(CSaftmerk.iAlu(9)).iAusfNr
            End If
        End If

        sKurz = Trim(psKurzbez)

        '   im Cache suchen
        For iCount = 1 To SSHz.zprof
            ' A cache hit needs the type and the trimmed name to match, and for "1" and "5" the
            ' finish number as well. So one profile can have several entries that differ only in
            ' iAusfNr.
            If psZusatzArt = SSHzprof(iCount).sArt AndAlso sKurz = Trim(SSHzprof(iCount).sKurzBez) Then
                bZusatzGefunden = True
                If psZusatzArt = "1" OrElse psZusatzArt = "5" Then
                    If SSHzprof(iCount).iAusfNr <> iAusfNr Then
                        bZusatzGefunden = False
                    End If
                End If
                If bZusatzGefunden Then
                    STDH_zusatzprofil = iCount
                    '           Funktion verlassen
                    csFehlerzeile = lngFehlstAlt
                    Exit Function
                End If
            End If
        Next iCount

        '   zu suchende Art ist (1-4: UE-Abdeckprofil, Abdeckprofil, Säüleabdeckprofil, Flügelverstärkung)
        Select Case psZusatzArt
            ' The types map to record types: "1" to 217, "2" to 204, "3" to 150 and "5" to 219.
            ' Any other type except "4" leaves iZusatzArtRes at 0 and is still read with record
            ' type 0.
            Case "1"
                iZusatzArtRes = 217
            Case "2"
                iZusatzArtRes = 204
            Case "3"
                iZusatzArtRes = 150
            ' Type "4" is never read from the table. It gets an entry holding only its type and
            ' name, and that entry's index is returned.
            Case "4"
                '       Leerzeichen nach Art
                SSHz.zprof += 1
                ReDim Preserve SSHzprof(SSHz.zprof)
                Utility.Initialize(SSHzprof)
                SSHzprof(SSHz.zprof).sArt = CStr(StringTools.GetChar(psZusatzArt))
                SSHzprof(SSHz.zprof).sKurzBez = sKurz

                '       Funktionswert  setzen
                STDH_zusatzprofil = SSHz.zprof
                '       Funktion verlassen
                csFehlerzeile = lngFehlstAlt
                Exit Function
            Case "5"
                iZusatzArtRes = 219
        End Select

        '   Datei offen ?
        If TPoffen(7) = False Then
            ' Table slot 7 is opened on demand. If it stays closed, 0 is returned without a cache
            ' entry.
            iOffen = -1
            STDH_OeffneXH0(iOffen)
            If TPoffen(7) = False Then
                '      Fehler wurden nicht aufgenommen, deshalb zurücksprung mit Wert 0
                '      Funktion verlassen
                csFehlerzeile = lngFehlstAlt
                Exit Function
            End If
        End If


        'Keyanfang = Bez auf 12 Stellen auffüllen

        iObjLen = 255
        iKeyNum = 0
        ' The first key holds two blanks plus the untrimmed name, the record type, and finish
        ' number 0 at key position 14.
        iAnzLeseLen = UBound(pyDaten)

        '    BTR' 5: ALLG_SchluesselAufbauWerte (AW$, AN1%, AS1%, AW%(), AN2%, AS2%, AW2$, AN2$, AS3%, AN3$, EW$, AD%(), KL1%, AO1%, AD2%, KL2%, AW1&, AO2%)
        AufbauBtrKeyAllg(("  " & psKurzbez), 0, True, 1, iZusatzArtRes, False, 0, 0, False, "", 0, Key.y)
        '   BTR' 5: ALLG_SchluesselAufbauWertNum (Int0_14%, Int15_28%, Long15_28&)
        MkiInByte(0, 14, Key.y)

        ' The entry is created only if this first read succeeds. Types 217 and 219 then read a
        ' second, finish-specific record into the same buffer.
        iStatus = CShort(Dec60g.BTRCALL(5, gtTPblk(7).y, pyDaten, iAnzLeseLen, Key.y, iObjLen, iKeyNum))

        '   Einlesen i.O.
        If iStatus = 0 Then
            '  Anzahl Zusatzprofil anheben
            SSHz.zprof += 1
            ' The entry is appended before the type-specific fields are read. A failed second read
            ' for 217 or 219 therefore still leaves the entry in place, and its index is returned.
            ReDim Preserve SSHzprof(SSHz.zprof)
            Utility.Initialize(SSHzprof)
            SSHzprof(SSHz.zprof).sArt = CStr(StringTools.GetChar(psZusatzArt))
            SSHzprof(SSHz.zprof).sKurzBez = sKurz

            '    Langbezeichnung
            ALLG_ByteInString(sNeuBez, 17, 30, pyDaten)
            ' The long name is always the 30 bytes at 17 of the first record, whatever the type.
            SSHzprof(SSHz.zprof).sLangBez = sNeuBez

            'Werte je nach Satzart
            Select Case iZusatzArtRes

                Case 217
                    'Schluessel f. Fluegeladapter-Ueberschlag/Abdeckprofil
                    iAnzLeseLen = UBound(pyDaten)

                    AufbauBtrKeyAllg(("  " & psKurzbez), 0, True, 1, iZusatzArtRes, False, 0, 0, False, "", 0, Key.y)
                    ' The second key repeats the first one but carries the actual finish number at
                    ' key position 14.
                    MkiInByte(iAusfNr, 14, Key.y)

                    iStatus = CShort(Dec60g.BTRCALL(5, gtTPblk(7).y, pyDaten, iAnzLeseLen, Key.y, iObjLen, iKeyNum))

                    ' Status 0 or 22 is accepted. The 34 bytes at 17 then split into the sketch or
                    ' article number (characters 1 to 20), waste (21 to 25) and price (26 to 34).
                    If iStatus = 0 OrElse iStatus = 22 Then
                        ALLG_ByteInString(sNeuBez, 17, 34, pyDaten)
                        SSHzprof(SSHz.zprof).iAusfNr = iAusfNr
                        SSHzprof(SSHz.zprof).sSkizzeArtNr = Trim(Mid(sNeuBez, 1, 20))
                        SSHzprof(SSHz.zprof).eZuVerschnitt = CSng(VAL(Mid$(sNeuBez, 21, 5)))
                        SSHzprof(SSHz.zprof).dPreis = CSng(VAL(Mid$(sNeuBez, 26, 9)))
                    Else
                        ' On failure, error 7007 is recorded with the name and a finish number,
                        ' and ALLG_FEHL_auswerten(0) is called right away. iAusfNr, sketch and
                        ' price are then not set from a record.
                        ALLG_FEHL_aufnehmen(2, 7007, 11, psKurzbez & "/" & CStr(SSHfarbealu(CSaftmerk.iAlu(6)).iAusfNr), iStatus + 100, False)
                        ALLG_FEHL_auswerten(0)
                    End If

                Case 204
                    '   Skizze Art_Nr.
                    ALLG_ByteInString(sNeuBez, 47, 43, pyDaten)
                    ' Type 204 reads a 43-byte block from offset 47. The sketch is characters 1 to
                    ' 8, the widths are at 9, 14 and 19, the thicknesses at 24, 29 and 34, and
                    ' waste is at 39.
                    SSHzprof(SSHz.zprof).sSkizzeArtNr = Trim(Mid(sNeuBez, 1, 8))
                    'Breite 1-3 und Dicke 1-3
                    For iCount = 1 To 3
                        ' Widths and thicknesses go to array indices 0 to 2, so iCount 1 lands in
                        ' index 0, unlike the 1-based arrays used for the roller-shutter strips.
                        SSHzprof(SSHz.zprof).eBreite(iCount - 1) = CSng(VAL(Mid$(sNeuBez, 9 + (iCount - 1) * 5, 5)))
                    Next iCount
                    For iCount = 1 To 3
                        SSHzprof(SSHz.zprof).eDicke(iCount - 1) = CSng(VAL(Mid$(sNeuBez, 24 + (iCount - 1) * 5, 5)))
                    Next iCount
                    'Zuschnitt und PZ
                    SSHzprof(SSHz.zprof).eZuVerschnitt = CSng(VAL(Mid$(sNeuBez, 39, 5)))

                Case 150
                    '   Skizze Art_Nr
                    ALLG_ByteInString(sNeuBez, 47, 34, pyDaten)
                    ' Type 150 takes the sketch (20 characters), waste and price from the 34 bytes
                    ' at 47 of the first record, with no second read.
                    SSHzprof(SSHz.zprof).sSkizzeArtNr = Trim(Mid(sNeuBez, 1, 20))
                    'Zuschnitt und PZ
                    SSHzprof(SSHz.zprof).eZuVerschnitt = CSng(VAL(Mid$(sNeuBez, 21, 5)))
                    SSHzprof(SSHz.zprof).dPreis = VAL(Mid$(sNeuBez, 26, 9))

                Case 219
                    '   Felder
                    ALLG_ByteInString(sNeuBez, 47, 49, pyDaten)
                    ' Type 219 first takes from the 49-byte block at 47 the deduction (characters
                    ' 11 to 15), length rule (16 to 20), end cap (21 to 40) and cap price (41 to
                    ' 49). It then reads the finish-specific record for sketch, waste and price,
                    ' as type 217 does.
                    SSHzprof(SSHz.zprof).eAbzugsmass = CSng(VAL(Mid$(sNeuBez, 11, 5)))
                    SSHzprof(SSHz.zprof).iLgBer = CShort(VAL(Mid$(sNeuBez, 16, 5)))
                    SSHzprof(SSHz.zprof).sEndkappe = Trim(Mid(sNeuBez, 21, 20))
                    SSHzprof(SSHz.zprof).dPreisKappe = CSng(VAL(Mid$(sNeuBez, 41, 9)))

                    iAnzLeseLen = UBound(pyDaten)

                    AufbauBtrKeyAllg(("  " & psKurzbez), 0, True, 1, iZusatzArtRes, False, 0, 0, False, "", 0, Key.y)
                    MkiInByte(iAusfNr, 14, Key.y)

                    iStatus = CShort(Dec60g.BTRCALL(5, gtTPblk(7).y, pyDaten, iAnzLeseLen, Key.y, iObjLen, iKeyNum))

                    ' As for type 217, status 22 is accepted as well as 0. The fields are parsed
                    ' from the same places in the second record.
                    If iStatus = 0 OrElse iStatus = 22 Then
                        ALLG_ByteInString(sNeuBez, 17, 34, pyDaten)
                        SSHzprof(SSHz.zprof).iAusfNr = iAusfNr
                        SSHzprof(SSHz.zprof).sSkizzeArtNr = Trim(Mid(sNeuBez, 1, 20))
                        SSHzprof(SSHz.zprof).eZuVerschnitt = CSng(VAL(Mid$(sNeuBez, 21, 5)))
                        SSHzprof(SSHz.zprof).dPreis = CSng(VAL(Mid$(sNeuBez, 26, 9)))
                    Else
                        ALLG_FEHL_aufnehmen(2, 7007, 11, psKurzbez & "/" & CStr(iAusfNr), iStatus + 100, False)
                        ALLG_FEHL_auswerten(0)
                    End If
            End Select


            '   Funktionswert = Cache Pos.
            STDH_zusatzprofil = SSHz.zprof
        Else
            '   Fehler
            If xiProgramm = 1 And xbLesenPos = True Then
                ' A failed first read returns 0 and adds no entry. Error 7001 is recorded only in
                ' program 1 with xbLesenPos set.
                ALLG_FEHL_aufnehmen(4, 7001, 11, psKurzbez, iStatus + 100, False)
            End If
        End If


        '   zurücksetzen
        csFehlerzeile = lngFehlstAlt
    End Function

    '********************************************************************************************************************
    'Sub STDH_ZusatzprofileSystem liest alle Zusatzprofile eines Systems und gibt zurück - Anzahl und Strukturtyp
    '          Eingabe:         psSystem       - Fenstersystem
    '                           pbZusatzFluegel - True  ==> Zusatzprofil Abdeckprofil zusätzlich ins SSHzprof(iAbd)
    '                           (ohne Flügel, Kastensysteme )                                       false ==> Zusatzprofil Abdeckprofil nur in SSHflgs(iAbd)
    '          Ausgabe:         piAnzZusatz    - Anzahl Zusatprofile
    '                           ptZusatz       - Strukturtype für Zusatzprofile
    '
    'letzte Änderung am: 06.07.2006
    '*******************************************************************************************************************************

    Public Sub STDH_ZusatzprofileSystem(
    ByVal psSystem As String, ByRef piAnzZusatz As Short,
    ByRef ptZusatz() As Zusatzprofile, Optional ByVal pbZusatzFluegel As Boolean = True)
        '"6029016

        Dim iCount As Short
        Dim iZusProf As Short
        Dim iStatus As Short
        Dim iAnzLeseLen As Integer
        Dim iKeyNum As Short
        Dim iRSatzart As Short
        Dim iObjLen As Short
        Dim iAnzFluegel As Short
        Dim iStdPtr As Short
        Dim iZusSystem As Short
        Dim iOffen As Short
        Dim lngFehlstAlt As Integer
        Dim sZusArt As String = String.Empty
        Dim sZusProfil As String = String.Empty
        Dim sZusKz(2) As String
        Utility.Initialize(sZusKz, String.Empty)
        Dim pyDaten(1000) As Byte
        Dim Key As New Byte14

        lngFehlstAlt = csFehlerzeile
        csFehlerzeile = klModul * 1000 + 16

        '   Initialisiern
        piAnzZusatz = 0

        'Prüfen, ob Zusatzsystem schon im Hauptcache steht

        iZusSystem = STDH_SucheZusatzSystem(Trim(psSystem))
        ' A system already in gtZusSystemHC is served from its block of gtZusProfHC entries, iPtr
        ' to iPtr + iAnz - 1. For example, iPtr 7 with iAnz 3 covers 7, 8 and 9. Each profile is
        ' looked up again through STDH_zusatzprofil.
        If iZusSystem > 0 Then
            'ablesen aus Hauptcache
            For iCount = 1 To gtZusSystemHC(iZusSystem).iAnz
                ' xbDirektfehler is cleared before each lookup, so a flag raised during that
                ' lookup applies to this profile only. A flagged profile is left out of ptZusatz.
                xbDirektfehler = False
                iZusProf = CShort((gtZusSystemHC(iZusSystem).iPtr + iCount) - 1)
                sZusArt = gtZusProfHC(iZusProf).sZusArt
                sZusProfil = gtZusProfHC(iZusProf).sZusProfil

                iStdPtr = STDH_zusatzprofil(sZusArt, sZusProfil, 0)

                If Not xbDirektfehler Then
                    piAnzZusatz += 1
                    ReDim Preserve ptZusatz(piAnzZusatz)
                    Utility.Initialize(ptZusatz)
                    ' On this path the formula comes from the cache, where it was stored trimmed.
                    ptZusatz(piAnzZusatz).sKz = CChar(gtZusProfHC(iZusProf).sKz)
                    ptZusatz(piAnzZusatz).iStdPtr = iStdPtr
                    ptZusatz(piAnzZusatz).sFormel = gtZusProfHC(iZusProf).sFormel
                End If

            Next iCount
            '   zurücksetzen
            csFehlerzeile = lngFehlstAlt
            Exit Sub
        End If

        '   Datei offen ?
        If TPoffen(4) = False Then
            ' Table slot 4 is opened on demand. If it stays closed, the routine returns with
            ' piAnzZusatz still 0.
            iOffen = -1
            STDH_OeffneSH4(iOffen)
            If TPoffen(4) = False Then
                '      zurücksetzen
                csFehlerzeile = lngFehlstAlt
                Exit Sub
            End If
        End If

        'Keyanfang = Flügelsystem Bez auf 12 Stellen auffüllen
        iKeyNum = 1
        iObjLen = 255
        ' csanzeige holds the system name for error messages until the scan ends.
        csanzeige = psSystem
        iAnzFluegel = 1
        iAnzLeseLen = UBound(pyDaten)


        ' The first read only confirms that the system exists and fetches its type.
        AufbauBtrKeyAllg(((psSystem)), 0, True, 12, 0, False, 0, 0, False, "", 0, Key.y)

        iStatus = CShort(Dec60g.BTRCALL(5, gtTPblk(4).y, pyDaten, iAnzLeseLen, Key.y, iObjLen, iKeyNum))
        ' Status 0 and 22 continue. Status 4 returns quietly with no profiles. Any other status
        ' records error 1008 and returns.
        Select Case iStatus
            Case 0, 22
                '   nichts tun
            Case 4
                '      zurücksetzen
                csFehlerzeile = lngFehlstAlt
                Exit Sub
            Case Else
                '      Fehlermeldung
                '      Fehler 1008
                ALLG_FEHL_aufnehmen(2, 1008, 8, csanzeige, iStatus + 100, False)
                If xiProgramm = 1 Then
                    ALLG_FEHL_aufnehmen(4, 1008, 8, csanzeige, iStatus + 100, False)
                End If
                '      zurücksetzen
                csFehlerzeile = lngFehlstAlt
                Exit Sub
        End Select

        ' A type-41 system is scanned twice, once for each sash marker.
        If (ALLG_ByteInInteger(1, pyDaten) = kiVerbundfluegelSystem) Then
            iAnzFluegel = 2
        End If

        'Zaehler erhöhen und Satz für Zusatzsystem in MBD.ZUSYSTEM speichern
        gtZaehlerErfHC(0).iZusSystem += 1
        ' The system is registered before its profiles are read, so it is cached even if no
        ' profile qualifies. iPtr points to the next free gtZusProfHC slot, where this scan
        ' appends its profiles.
        ReDim Preserve gtZusSystemHC(gtZaehlerErfHC(0).iZusSystem)
        Utility.Initialize(gtZusSystemHC)
        gtZusSystemHC(gtZaehlerErfHC(0).iZusSystem).sSystem = Trim(psSystem)
        gtZusSystemHC(gtZaehlerErfHC(0).iZusSystem).iAnz = 0
        gtZusSystemHC(gtZaehlerErfHC(0).iZusSystem).iPtr = CShort(gtZaehlerErfHC(0).iZusProfil + 1)


        'Zusatzkz
        sZusKz(1) = " "
        ' Marker index 1 is the blank first sash and index 2 the "V" second sash. Index 0 is not
        ' used.
        sZusKz(2) = "V"

        For iCount = 1 To iAnzFluegel

            ' The key is rebuilt for each sash with its marker at key position 14. iRSatzart,
            ' written at key position 12, starts at 0 and is set to the number at offset 14 of
            ' each record read, so the next read with operation 8 continues from there.
            iRSatzart = 0

            'Key aufsetzen
            AufbauBtrKeyAllg(
                psSystem, 0, False,
                0, 0, False,
                0, 0, True, sZusKz(iCount),
                14, Key.y)

            Do 'ResidentSaetze durchlaufen
                ' ReDim without Preserve gives a zeroed 1001-byte buffer each pass, and the length
                ' and object size are reset before every read.
                ReDim pyDaten(1000)
                iObjLen = 255
                iAnzLeseLen = UBound(pyDaten)

                MkiInByte(iRSatzart, 12, Key.y)

                ' Each pass reads with operation 8, starting from the key that holds the current
                ' iRSatzart.
                iStatus = CShort(Dec60g.BTRCALL(8, gtTPblk(4).y, pyDaten, iAnzLeseLen, Key.y, iObjLen, iKeyNum))

                ' Status 9 ends the scan of this sash. Status 0 is a record to evaluate. Status 22
                ' only moves on. Any other status stops this sash, and records 1008 in program 1.
                Select Case iStatus
                    Case 9
                        '   Dateiende
                        Exit Do
                    Case 0
                        '   Satz auswerten, wenn es noch vorhandene Zusätze sind
                        ALLG_ByteInString(sZusProfil, 3, 11, pyDaten)
                        '   Ist das die richtige Reihe
                        If (Trim(sZusProfil) = Trim(psSystem)) Then
                            ' The scan stops at the first record whose 11-byte system at offset 3
                            ' differs from psSystem. The 2 bytes at 16 hold the sash marker and
                            ' then the profile type.
                            ALLG_ByteInString(sZusProfil, 16, 2, pyDaten)
                            '    Ist das die richtige Fluegel Kennznr
                            If (Left(sZusProfil, 1) = sZusKz(iCount)) Then
                                ' Records of the other sash are skipped, but they still advance
                                ' iRSatzart. The 11-byte profile name is at offset 18.
                                sZusArt = Right(sZusProfil, 1)
                                ALLG_ByteInString(sZusProfil, 18, 11, pyDaten)
                                '  RenumberZusArt
                                If (pbZusatzFluegel = True) Then
                                    ' With pbZusatzFluegel, the table's types map to
                                    ' STDH_zusatzprofil types: 1 to 2, 2 to 1 and 3 to 3. Type 4
                                    ' becomes 5 when STDH_IstAbdeckprofil finds a type-219 record
                                    ' for the name, and 3 otherwise. Any other type passes through
                                    ' unchanged.
                                    Select Case sZusArt
                                        Case "1"
                                            sZusArt = "2"
                                        Case "2"
                                            sZusArt = "1"
                                        Case "3"
                                            sZusArt = "3"
                                        Case "4"
                                            If STDH_IstAbdeckprofil(sZusProfil) Then
                                                sZusArt = "5"
                                            Else
                                                sZusArt = "3"
                                            End If
                                    End Select
                                Else
                                    '        Umsetzen der Zusatzprofilart
                                    If sZusArt = "1" Then
                                        ' Without pbZusatzFluegel, only types 1 and 2 swap, so
                                        ' type 4 reaches STDH_zusatzprofil as "4" and is cached
                                        ' without a table read.
                                        sZusArt = "2"
                                    ElseIf sZusArt = "2" Then
                                        sZusArt = "1"
                                    End If
                                End If

                                '    STDH Aufruf
                                xbDirektfehler = False
                                iStdPtr = STDH_zusatzprofil(sZusArt, sZusProfil, 0)
                                ' Only profiles found without a direct error and with a non-zero
                                ' index are recorded, both in the shared gtZusProfHC cache and in
                                ' the caller's ptZusatz.
                                If (xbDirektfehler = False) AndAlso (iStdPtr > 0) Then
                                    'ins Cache aufnehmen
                                    gtZusSystemHC(gtZaehlerErfHC(0).iZusSystem).iAnz = gtZusSystemHC(gtZaehlerErfHC(0).iZusSystem).iAnz + 1
                                    ' Each accepted profile raises the system's iAnz and the
                                    ' global profile count together, which keeps the system's
                                    ' block from iPtr consistent.
                                    gtZaehlerErfHC(0).iZusProfil += 1
                                    ReDim Preserve gtZusProfHC(gtZaehlerErfHC(0).iZusProfil)
                                    Utility.Initialize(gtZusProfHC)
                                    gtZusProfHC(gtZaehlerErfHC(0).iZusProfil).sZusProfil = Trim(sZusProfil)
                                    gtZusProfHC(gtZaehlerErfHC(0).iZusProfil).sZusArt = sZusArt
                                    gtZusProfHC(gtZaehlerErfHC(0).iZusProfil).sKz = sZusKz(iCount)

                                    piAnzZusatz = piAnzZusatz + 1
                                    ReDim Preserve ptZusatz(piAnzZusatz)
                                    Utility.Initialize(ptZusatz)
                                    ptZusatz(piAnzZusatz).sKz = StringTools.GetChar(sZusKz(iCount))
                                    ptZusatz(piAnzZusatz).iStdPtr = iStdPtr
                                    'Formel ins Cache und in den Baustein kopieren
                                    ALLG_ByteInString(sZusProfil, 44, 100, pyDaten)
                                    ptZusatz(piAnzZusatz).sFormel = sZusProfil
                                    gtZusProfHC(gtZaehlerErfHC(0).iZusProfil).sFormel = Trim(sZusProfil)

                                End If
                            End If
                        Else
                            Exit Do
                        End If

                        'Residentsatznummer in iRSatzart speichern und
                        'Suchschleife wiederholen
                        iRSatzart = ALLG_ByteInInteger(14, pyDaten)

                    Case 22
                        '   nichts tun, und gleich nochmal durchloopen

                        ' Satz auswerten, wenn es noch vorhandene Zusätze sind
                        ALLG_ByteInString(sZusProfil, 3, 11, pyDaten)
                        '   Ist das die richtige Reihe
                        If (Trim(sZusProfil) <> Trim(psSystem)) Then
                            Exit Do
                        End If
                        ' Status 22 evaluates nothing but still checks the system name and
                        ' advances iRSatzart, so the scan moves on.
                        iRSatzart = ALLG_ByteInInteger(14, pyDaten)
                    Case Else
                        '   Fehlermeldung für diesen Residentsatz
                        If xiProgramm = 1 Then
                            ' A failed read is recorded only in program 1, and only for this sash.
                            ' The other sash is still scanned.
                            ALLG_FEHL_aufnehmen(4, 1008, 8, csanzeige, iStatus + 100, False)
                        End If
                        Exit Do
                End Select

            Loop
        Next iCount 'Flügel 1 & 2

        '   zurücksetzen
        csanzeige = String.Empty
        ' csanzeige is cleared before the routine returns, but the early returns above leave it
        ' set.
        csFehlerzeile = lngFehlstAlt
        Exit Sub

    End Sub




    '***********************************************************************************************************************
    'Function STDH_HornSkizze liefert den Pointer zu einem vorhandenen STD Sketch oder CAD Sketch; Standardtabelle wird ggf. eingelesen
    '          Eingabe:         piIdx          Sucheingabe für Standardtabellen (Eckverbindung)
    '                           psSkizze        Skizze
    '          Funktionswert: - Pointer zur Sketch im Cache oder lesen aus Tabelle
    '
    '
    'letzte Änderung am: 12.01.2009
    '***********************************************************************************************************************
    Public Function STDH_HornSkizze(ByVal piIdx As Integer, ByVal psSkizze As String) As Short
        '%%6029018
        Dim iCount As Short
        Dim lngFehlstAlt As Integer

        lngFehlstAlt = csFehlerzeile
        csFehlerzeile = klModul * 1000 + 18

        '   Initialisiern
        STDH_HornSkizze = 0

        '   im Cache suchen
        For iCount = 1 To SSHz.iHorn
            ' The sketch key is compared exactly, without trimming. A miss appends an entry
            ' holding only the key, with no action list, and returns its index. This is the
            ' lighter variant used for xiProgramm 2.
            If SSHhorn(iCount).sHornSkz = psSkizze Then
                STDH_HornSkizze = iCount
                '       Funktion verlassen
                csFehlerzeile = lngFehlstAlt
                Exit Function
            End If
        Next iCount

        'neuer Eintrag in den Horncache
        SSHz.iHorn += 1
        ReDim Preserve SSHhorn(SSHz.iHorn)
        Utility.Initialize(SSHhorn)

        'aktuellen Startwert setzen
        SSHhorn(SSHz.iHorn).sHornSkz = psSkizze
        ' The index of the new entry is returned. SSHz.iHornAkt and SSHhornakt are not changed
        ' here.
        STDH_HornSkizze = SSHz.iHorn

        csFehlerzeile = lngFehlstAlt

    End Function

    '****************************************************************************************************************************************
    'Function HornSkizze liefert den Pointer zu einem Sketch die zweite Routine liest die Skizze ein; Standardtabelle wird ggf. eingelesen
    '          Eingabe:         piIdx            Sucheinabe für Eckverbindung
    '                           psSkizze         Standardsketch Schlüssel
    '
    '          bei Normale STD / STDH
    '          Ausgabe:         STDH_HornSkizze liefert  Funktionswert (aktuellen Startwert STDH.iHorn im Horncache)
    '          bei CAD/CAP etc. ATVN
    '          Ausgabe:         variabler Global ATVNergeb3
    '
    '          13.01.09 doppeltes Überschreiben der alten HornSkizze, nur letzte HornSkizze kommt ins Angebot
    '******************************************************************************************************************************************
    Public Function HornSkizze(ByVal piIdx As Short, ByVal psSkizze As String) As Short
        '%%6029020
        Dim iCount As Short
        Dim iStartSkizze As Short
        Dim iPoints As Short
        Dim iAnz As Short
        Dim iAnzLinien As Short
        Dim iEndSkizze As Short
        Dim iKey As Short
        Dim iEcke1 As Short
        Dim iEcke2 As Short
        Dim iEcke3 As Short
        Dim bFehler As Boolean
        Dim bKette As Boolean
        Dim eMittelX As Single
        Dim eMittelY As Single  'Mittelpunkte der Eckverbindung
        Dim eEndMittelX As Single
        Dim eEndMittelY As Single
        Dim tEckverb As echtkoord = New echtkoord
        Dim mySketch As Technic3D.Cad.SketchOut = Nothing
        Dim lngFehlstAlt As Integer
        Dim tAktionen(1) As THShornaktion
        Dim tLinien() As THShornaktion
        Dim tabGef() As Boolean

        lngFehlstAlt = csFehlerzeile
        csFehlerzeile = klModul * 1000 + 20

        'Initialisiern
        Utility.Initialize(tAktionen)
        ' Starts at 0, but every path that gets past the cache search returns the index of a new
        ' entry, even when the sketch is faulty.
        HornSkizze = 0

        '   im Cache suchen
        For iCount = 1 To SSHz.iHorn
            ' The cache search works as in STDH_HornSkizze. A new entry is filled with parsed line
            ' actions appended to SSHhornakt.
            If SSHhorn(iCount).sHornSkz = psSkizze Then
                HornSkizze = iCount
                '       Funktion verlassen
                csFehlerzeile = lngFehlstAlt
                Exit Function
            End If
        Next iCount

        'neuer Eintrag in den Horncache
        SSHz.iHorn += 1
        ReDim Preserve SSHhorn(SSHz.iHorn)
        Utility.Initialize(SSHhorn)

        'aktuellen Startwert setzen
        SSHhorn(SSHz.iHorn).sHornSkz = psSkizze
        ' The actions of this sketch start right after the ones already stored. For example, with
        ' SSHz.iHornAkt 12 they start at 13.
        SSHhorn(SSHz.iHorn).iStartSkizze = SSHz.iHornAkt + 1

        '   Skizze nicht vorhanden
        If psSkizze = "" Then
            '   Pruefung auf Leerzeichen = leere Skizze
            bFehler = True
        Else
            'Aus Performance-Gründen in diese Routine ausgelagert:
            mySketch = SketchProvider.T(psSkizze)
            ' No sketch object is treated like an empty key, and the entry gets the fallback shape
            ' below.
            If mySketch Is Nothing Then
                'vorher gab es einen Laufzeitfehler
                bFehler = True
            End If
        End If

        Dim data As Byte() = Nothing
        If Not bFehler Then
            ' Sketch data that is missing also leads to the fallback shape.
            data = mySketch.GetData()

            If data Is Nothing Then
                bFehler = True
            End If
        End If

        ' The sketch data is a 144-byte header followed by 14-byte entries. Each entry holds seven
        ' 16-bit values: kind, start x/y, end x/y and middle x/y. The point count is (Length -
        ' 144) \ 14, so 186 bytes give 3 entries, and trailing bytes that don't fill an entry are
        ' ignored. With fewer than 144 bytes the count is 0, no line is collected, and the
        ' corner test below fails.
        If bFehler = False Then
            '   Anzahl Punkte
            iPoints = CShort(Math.Max(0, (data.Length - 144) \ 14))
            '   Maximalmaße
            tEckverb.ax = 100000.0!
            ' The bounds start inverted at plus and minus 100000, so the first point sets all
            ' four. HornSkizze_Minmax then widens them.
            tEckverb.ay = 100000.0!
            tEckverb.ex = -100000.0!
            tEckverb.ey = -100000.0!

            '   Tabelle mit Koordinaten füllen
            ReDim tLinien(1)
            Utility.Initialize(tLinien)

            ' iStartSkizze is reused as byte offset 145, the first byte after the header. Value k
            ' of entry n is read at 145 + ((n - 1) * 7 + k) * 2, so entry 2's start x (k = 1) is
            ' at 161.
            iStartSkizze = 145
            ' Row 0 of Postab is never filled. Entries use rows 1 to iPoints.
            Dim Postab(iPoints, 6) As Short '0 =was, 1=Px, 2=Py, 3=Pxe, 4=Pye, 5=Pxm, 6=Pym

            For iAnz = 1 To iPoints
                '      für nur Linien erstmal
                For iCount = 0 To 6
                    Postab(iAnz, iCount) = ALLG_ByteInInteger(iStartSkizze + (((iAnz - 1) * 7) + iCount) * 2, data, True)
                Next iCount
                ' Only kinds 1 and 9 are accepted. Any other kind marks the sketch as faulty and
                ' stops reading.
                If Postab(iAnz, 0) = 1 Or Postab(iAnz, 0) = 9 Then '1=Linie 9=Uline
                    '     Wobei wenn start ungleich End oder je nur x oder y verschieden -  Muss in die Tabelle eingetragen werden
                    If Postab(iAnz, 1) <> Postab(iAnz, 3) Or Postab(iAnz, 2) <> Postab(iAnz, 4) Then
                        ' Entries whose start equals their end are dropped and do not count as
                        ' lines.
                        iAnzLinien += 1
                        ReDim Preserve tLinien(iAnzLinien)
                        Utility.Initialize(tLinien)

                        '         in die neue Tabelle eintragen
                        tLinien(iAnzLinien).ePx(0) = Postab(iAnz, 1)
                        tLinien(iAnzLinien).ePy(0) = Postab(iAnz, 2)
                        tLinien(iAnzLinien).ePx(1) = Postab(iAnz, 3)
                        tLinien(iAnzLinien).ePy(1) = Postab(iAnz, 4)

                        '         Wenn unten muss ggf umgestülpt werden
                        If tLinien(iAnzLinien).ePx(0) = tLinien(iAnzLinien).ePx(1) Then
                            If tLinien(iAnzLinien).ePy(0) > tLinien(iAnzLinien).ePy(1) Then
                                Swap(tLinien(iAnzLinien).ePy(0), tLinien(iAnzLinien).ePy(1))
                            End If
                        ElseIf tLinien(iAnzLinien).ePx(1) < tLinien(iAnzLinien).ePx(0) Then
                            Swap(tLinien(iAnzLinien).ePx(0), tLinien(iAnzLinien).ePx(1))
                            Swap(tLinien(iAnzLinien).ePy(0), tLinien(iAnzLinien).ePy(1))
                        End If

                        '         max Koordinaten
                        Call HornSkizze_Minmax(tLinien(iAnzLinien).ePx(0), tLinien(iAnzLinien).ePy(0), tEckverb)
                        ' Both end points widen the bounding box. The middle point of a kind 9
                        ' entry does not.
                        Call HornSkizze_Minmax(tLinien(iAnzLinien).ePx(1), tLinien(iAnzLinien).ePy(1), tEckverb)

                        '         Linie oder Linie Zurück
                        If Postab(iAnz, 0) = 1 Then   '1=Linie 9=Uline
                            '             echte Linie
                            tLinien(iAnzLinien).iWas = 1
                        Else
                            '             Uline
                            tLinien(iAnzLinien).iWas = 2
                            ' Kind 9 stores its middle point in the third slot and gets iWas 2.
                            ' Only iWas 1 lines can act as corner lines below.
                            tLinien(iAnzLinien).ePx(2) = Postab(iAnz, 5)
                            tLinien(iAnzLinien).ePy(2) = Postab(iAnz, 6)
                        End If
                    End If
                Else
                    'Fehler
                    bFehler = True
                    Exit For
                End If
            Next iAnz

            ' Corner lines are checked against the bounding box. iEcke1 is the edge from (ax,ay)
            ' to (ex,ay), iEcke2 the edge from (ax,ay) to (ax,ey), and iEcke3 the edge from
            ' (ex,ay) to (ex,ey).
            iEcke1 = 0
            iEcke2 = 0
            iEcke3 = 0
            '   Ermittlung von Eckpunkt und Startaktion
            For iCount = 1 To iAnzLinien
                If tLinien(iCount).iWas = 1 Then
                    'Start Punkt oben links oder unten rechts
                    If tLinien(iCount).ePx(0) = tEckverb.ax And tLinien(iCount).ePy(0) = tEckverb.ay And tLinien(iCount).ePx(1) = tEckverb.ex And tLinien(iCount).ePy(1) = tEckverb.ay Then
                        iEcke1 = iCount
                    End If
                    If tLinien(iCount).ePx(0) = tEckverb.ax And tLinien(iCount).ePy(0) = tEckverb.ay And tLinien(iCount).ePx(1) = tEckverb.ax And tLinien(iCount).ePy(1) = tEckverb.ey Then
                        iEcke2 = iCount
                    End If
                    If tLinien(iCount).ePx(0) = tEckverb.ex And tLinien(iCount).ePy(0) = tEckverb.ay And tLinien(iCount).ePx(1) = tEckverb.ex And tLinien(iCount).ePy(1) = tEckverb.ey Then
                        iEcke3 = iCount
                    End If
                End If
            Next iCount


            ' The sketch is faulty without the ay edge, without either side edge, or with both
            ' side edges.
            If iEcke1 = 0 Or (iEcke2 = 0 And iEcke3 = 0) Or (iEcke2 > 0 And iEcke3 > 0) Then
                '       Fehler, Start oder Endpunkt fehlt, oder beide oder so gar nicht
                bFehler = True
            Else
                '   Tabelle leeren
                ReDim tabGef(iAnzLinien)
                ' The corner lines are marked as used so the chain search never picks them. The
                ' search then runs from the free end of the ay edge to the opposite corner on y =
                ' ey.
                tabGef(iEcke1) = True
                eMittelY = tEckverb.ay    'Ecke oben links gefunden
                eEndMittelY = tEckverb.ey  'Zielkooardinaten
                ' With iEcke2, the search starts at (ex, ay), targets (ax, ey) and sets iLage 1.
                ' With iEcke3, it starts at (ax, ay), targets (ex, ey) and sets iLage 2.
                If iEcke2 > 0 Then
                    tabGef(iEcke2) = True
                    iKey = 1
                    '             Start rechts oben
                    eMittelX = tEckverb.ex  'Setzen der Suchkooardinaten
                    eEndMittelX = tEckverb.ax   'Zielkooardinaten
                Else
                    tabGef(iEcke3) = True
                    iKey = 2
                    '             Start rechts unten
                    eMittelX = tEckverb.ax  'Setzen der Suchkooardinaten
                    eEndMittelX = tEckverb.ex   'Zielkooardinaten
                End If
                '         Linie
                iEndSkizze = 0
                ' Each pass takes the first unused line that starts at the current point, or ends
                ' there and is flipped, appends it and moves to its other end. For a 0..80 by
                ' 0..100 box with iEcke2, lines (80,0)-(80,60) and (80,60)-(0,100) reach (0,100)
                ' in two steps.
                Do
                    bKette = False
                    For iCount = 1 To iAnzLinien
                        '            Wenn nicht gefunden
                        If Not tabGef(iCount) Then
                            '               Prüfung auf Linien, aber nicht (7) Uline und Linien
                            '               Kettlinien
                            If tLinien(iCount).ePx(0) = eMittelX And tLinien(iCount).ePy(0) = eMittelY Then
                                '                  Linie von oben links nach unten rechts
                                bKette = True
                                '                  Ecke gefunden
                            ElseIf tLinien(iCount).ePx(1) = eMittelX And tLinien(iCount).ePy(1) = eMittelY Then
                                '                  Linie von oben rechts nach unten links umstülpen und setzen
                                bKette = True
                                Swap(tLinien(iCount).ePx(0), tLinien(iCount).ePx(1))
                                Swap(tLinien(iCount).ePy(0), tLinien(iCount).ePy(1))
                                '                  Ecke gefunden
                            End If
                            '               Kette gefunden
                            If bKette Then
                                iEndSkizze = iEndSkizze + 1
                                ReDim Preserve tAktionen(iEndSkizze)
                                Utility.Initialize(tAktionen)
                                ' A copy of the line is stored, so later swaps on tLinien do not
                                ' change the chained action.
                                tAktionen(iEndSkizze) = tLinien(iCount).Clone
                                '                  Feld nicht wieder addressieren
                                tabGef(iCount) = True
                                '                  Suchkoordinaten ändern
                                eMittelX = tLinien(iCount).ePx(1)
                                eMittelY = tLinien(iCount).ePy(1)
                                Exit For
                            End If
                        End If
                    Next iCount
                    ' The loop ends when the target is reached. If no unused line continues the
                    ' chain before that, the sketch is faulty.
                    If eEndMittelX <> eMittelX Or eEndMittelY <> eMittelY Then
                        If bKette Then
                            Continue Do
                        End If
                        '                  Fehler 125, der Punkt konnte nicht gefunden werden
                        bFehler = True
                    End If
                    Exit Do
                Loop

                ' A chain of more than five actions is also treated as faulty.
                If iEndSkizze > 5 Then   'ATHN.aditional dise ausendungen dürfen nicht mehr als 4
                    bFehler = True
                End If
            End If
        End If

        If bFehler = True Then
            ' A fault records error 410 with the corner joint's name, taken from the SSHfeckvb
            ' entry at piIdx, and the sketch key, and the errors are evaluated at once.
            Call ALLG_FEHL_aufnehmen(2, 410, 0, SSHfeckvb(piIdx).kbez.Value & "/" & psSkizze, 8030, False)
            'Fehlerauswertung
            iAnz = 0
            Call ALLG_FEHL_auswerten(iAnz)
            '   alte Skizze in einen normalen Satz verwandeln und mit neuer Skizze überschreiben
            SSHhorn(SSHz.iHorn).iLage = 1
            ' The fallback is an 80 by 100 shape of two lines, (80,0)-(80,100) and
            ' (80,100)-(0,100), with iLage 1.
            SSHhorn(SSHz.iHorn).iAnzAktion = 2
            SSHhorn(SSHz.iHorn).iBrSkizze = 80
            SSHhorn(SSHz.iHorn).iHoSkizze = 100
            ' Raising SSHz.iHornAkt by 2 reserves the two fallback slots. The first of them is the
            ' iStartSkizze set earlier.
            SSHz.iHornAkt = SSHz.iHornAkt + 2
            ReDim Preserve SSHhornakt(SSHz.iHornAkt)
            Utility.Initialize(SSHhornakt)
            SSHhornakt(SSHz.iHornAkt - 1).iWas = 1
            '     Block oben links
            SSHhornakt(SSHz.iHornAkt - 1).ePx(0) = 80.0!
            SSHhornakt(SSHz.iHornAkt - 1).ePy(0) = 0.0!
            SSHhornakt(SSHz.iHornAkt - 1).ePx(1) = 80.0!
            SSHhornakt(SSHz.iHornAkt - 1).ePy(1) = 100.0!

            SSHhornakt(SSHz.iHornAkt).iWas = 1
            '     Block links unten
            SSHhornakt(SSHz.iHornAkt).ePx(0) = 80.0!
            SSHhornakt(SSHz.iHornAkt).ePy(0) = 100.0!
            SSHhornakt(SSHz.iHornAkt).ePx(1) = 0.0!
            SSHhornakt(SSHz.iHornAkt).ePy(1) = 100.0!

        Else
            '   Schreiben der Skizzenmaße in die Struktur
            SSHhorn(SSHz.iHorn).iLage = iKey
            ' Width and height come from the bounding box. For example, ax 0 and ex 80 give
            ' iBrSkizze 80.
            SSHhorn(SSHz.iHorn).iAnzAktion = iEndSkizze
            SSHhorn(SSHz.iHorn).iBrSkizze = CShort(tEckverb.ex - tEckverb.ax)
            SSHhorn(SSHz.iHorn).iHoSkizze = CShort(tEckverb.ey - tEckverb.ay)
            SSHz.iHornAkt = SSHz.iHornAkt + iEndSkizze
            ReDim Preserve SSHhornakt(SSHz.iHornAkt)
            Utility.Initialize(SSHhornakt)

            '   Umkopieren in die Structure
            For iCount = 1 To iEndSkizze
                ' The chained actions are copied in order into the slots from SSHz.iHornAkt -
                ' iEndSkizze + 1, which equals iStartSkizze.
                SSHhornakt(SSHz.iHornAkt - iEndSkizze + iCount) = tAktionen(iCount).Clone
            Next iCount
        End If

        ' Both the fault path and the success path return the new entry's index.
        HornSkizze = SSHz.iHorn

        csFehlerzeile = lngFehlstAlt
    End Function

    '***********************************************************************************************************************
    'Function  HornSkizze_Minmax dient der Ermittlung der Min Max Koordinaten und der Skizzenbreite u. Höhe
    '
    '          Eingabe:         peY - Y-Koordinate , peX - X-Koordinate, ptMinMax echtkoord
    '          Ausgabe:         ptMinmax
    '
    '
    'letzte Änderung am: 12.01.2009
    '***********************************************************************************************************************
    Public Sub HornSkizze_Minmax(ByVal peX As Single, ByVal peY As Single, ByRef ptMinmax As echtkoord)
        '%%6029022
        Dim lngFehlstAlt As Integer
        lngFehlstAlt = csFehlerzeile
        csFehlerzeile = klModul * 1000 + 22

        ' Each axis is widened separately, so the x and y extremes may come from different points.
        If peX < ptMinmax.ax Then ptMinmax.ax = peX
        If peX > ptMinmax.ex Then ptMinmax.ex = peX
        If peY < ptMinmax.ay Then ptMinmax.ay = peY
        If peY > ptMinmax.ey Then ptMinmax.ey = peY

        csFehlerzeile = lngFehlstAlt
    End Sub

    '************************************************************************************************************************************
    'Fuction STD_Vent liest die Ventilation ein, falls sie noch nicht im Cache vorhanden ist
    '          Eingabe:         psVent          - der Name der Ventilation
    '          Funktionswert:   Index im Ventilationscache
    '************************************************************************************************************************************
    Public Function STD_Vent(ByVal psVent As String) As Short
        '%%6029024
        Dim iCount As Short
        Dim lngFehlstAlt As Integer
        Dim sDateiSatz As String = String.Empty
        Dim sText As String = String.Empty
        Dim sDatei As String = String.Empty
        Dim sPackt As String() 'Text Werte  (Art/Und, Wert)
        Dim enc_1252 As System.Text.Encoding = System.Text.Encoding.GetEncoding(1252)

        lngFehlstAlt = csFehlerzeile
        csFehlerzeile = klModul * 1000 + 24

        '   wenn in den Positionsdaten nur Dateiname
        STD_Vent = 0

        '   Namen aus Cache holen
        For iCount = 1 To SSzvent
            ' The name is compared exactly as given, without trimming. A hit returns at once.
            If SSvent(iCount).sName = psVent Then
                STD_Vent = iCount
                '       zurücksetzen und Verlassen bei Fund
                csFehlerzeile = lngFehlstAlt
                Exit Function
            End If
        Next iCount

        ' The file is the name plus ".vents" in SystemSettings.Instance.StdPath. If ALLG_DIR
        ' reports it missing, 0 is returned and nothing is cached.
        sDatei = psVent & ".vents"

        'Datei vorhanden
        If ALLG_DIR(System.IO.Path.Combine(SystemSettings.Instance.StdPath, sDatei)) Then
            Try
                ' The file is read as code page 1252 text, one entry per line.
                Dim lines() As String = System.IO.File.ReadAllLines(System.IO.Path.Combine(SystemSettings.Instance.StdPath, sDatei), enc_1252)
                ' The entry is appended before parsing. An exception in the loop removes it again
                ' and 0 is returned.
                SSzvent += 1
                ' The entry is appended with its name before any line is parsed. Fields not found
                ' in the file keep the values left by Utility.Initialize.
                ReDim Preserve SSvent(SSzvent)
                Utility.Initialize(SSvent)
                SSvent(SSzvent).sName = psVent

                For Each line As String In lines
                    'ergibt Text / TextWert
                    MBBS_KBE_HoleDaten(line, sDateiSatz, sText)

                    ' MBBS_KBE_HoleDaten splits each line into a keyword and a value. Unknown
                    ' keywords are ignored, and a repeated keyword overwrites the earlier value.
                    Select Case sDateiSatz
                        Case "sketch"
                            SSvent(SSzvent).sSkizze = sText
                        Case "rgb-sketchcolor"
                            '   neue Parameter Skizzenfarbe einbauen
                            If InStr(sText, "-") > 0 Then
                                ' A colour needs exactly three "-"-separated parts. For example,
                                ' "255-128-0" gives 255, 128 and 0 and sets bSkzRGBda, while
                                ' "255-128" leaves the flag unset.
                                sPackt = Split(sText, "-")
                                If UBound(sPackt) = 2 Then
                                    For iCount = 0 To 2
                                        SSvent(SSzvent).iSkzRGB(iCount) = CShort(VAL(sPackt(iCount)))
                                    Next iCount
                                    SSvent(SSzvent).bSkzRGBda = True
                                End If
                            End If
                        Case "width"
                            SSvent(SSzvent).eBreite = CSng(VAL(sText))
                        Case "height"
                            SSvent(SSzvent).eHoehe = CSng(VAL(sText))
                        Case "distance-light"
                            SSvent(SSzvent).eAbstLicht = CSng(VAL(sText))
                        Case "rgb-fillcolor"
                            '   Farbe in die Ventilation einbauen
                            If InStr(sText, "-") > 0 Then
                                sPackt = Split(sText, "-")
                                ' The fill colour follows the same three-part rule and sets
                                ' bFillRGBda only when all three parts are present.
                                If UBound(sPackt) = 2 Then
                                    For iCount = 0 To 2
                                        SSvent(SSzvent).iFillRGB(iCount) = CShort(VAL(sPackt(iCount)))
                                    Next iCount
                                    SSvent(SSzvent).bFillRGBda = True
                                End If
                            End If
                        Case "itemnumber"
                            SSvent(SSzvent).sArtikel = sText
                    End Select
                Next
                ' The index is returned only when every line was handled without an exception.
                STD_Vent = SSzvent
            Catch
                ' The entry is removed only if the last slot still carries this name. In that case
                ' the function returns 0.
                If SSzvent > 0 AndAlso SSvent(SSzvent).sName = psVent Then
                    SSzvent -= 1
                    ReDim Preserve SSvent(SSzvent)
                End If
            End Try
        End If

        '   zurücksetzen
        csFehlerzeile = lngFehlstAlt
    End Function

    '********************************************************************************************************************
    ' Fuction STDH_SucheZusatzSystem durchsucht den Zusatzsystemcache ob das aktuelle System vorhanden ist
    '          Eingabe:         psSystem -  Fenstersystem
    '          Ausgabe:         0, wenn nicht vorhanden, Cachepos wenn vorhanden
    '
    ' letzte Änderung am: 06.07.2006
    '*******************************************************************************************************************************

    Public Function STDH_SucheZusatzSystem(ByVal psSystem As String) As Short
        '"%%6029022
        Dim iCount As Short

        Dim lngFehlstAlt As Integer
        lngFehlstAlt = csFehlerzeile
        csFehlerzeile = klModul * 1000 + 22
        STDH_SucheZusatzSystem = 0

        'Prüfen, ob Zusatzsystem schon im Hauptcache steht

        For iCount = 1 To gtZaehlerErfHC(0).iZusSystem
            ' The stored system is trimmed when registered. The first exact match wins, and the
            ' hit is logged.
            If gtZusSystemHC(iCount).sSystem = psSystem Then
                STDH_SucheZusatzSystem = iCount
                Loggen("Cache ZusatzSystem")
                Exit For
            End If
        Next iCount

        csFehlerzeile = lngFehlstAlt
        Exit Function

    End Function

    '*********************************************************************************************************************************
    'Function STDH_IstAbdeckprofil prüft auf Abdeckprofil
    'Eingabe: psKurbez - Kurzbezeichnung des Zusatzprofils
    'Ausgabe: True - Abdeckprofil vorhanden;  False - Kein Abdeckprofil vorhanden
    '*********************************************************************************************************************************
    Public Function STDH_IstAbdeckprofil(ByRef psKurzbez As String) As Boolean
        '%%6029024

        Dim iStatus As Short
        Dim iKeyNum As Short
        Dim iAnzLeseLen As Integer
        Dim iObjLen As Short
        Dim iZusatzArtRes As Short
        Dim iOstatus As Short
        Dim lngFehlstAlt As Integer
        Dim Key As New Byte16
        Dim abtyByte(1112) As Byte

        lngFehlstAlt = csFehlerzeile
        csFehlerzeile = klModul * 1000 + 24
        STDH_IstAbdeckprofil = False
        ' A blank or empty name gives False without any table access.
        If psKurzbez <= Space(Len(psKurzbez)) Then
            'Leerzeichen
            csFehlerzeile = lngFehlstAlt
            Exit Function
        End If

        '   Suchschleife starten
        iZusatzArtRes = 219

        ' If table slot 7 cannot be opened, the result stays False and no error is recorded.
        If TPoffen(7) = False Then
            iOstatus = -1
            STDH_OeffneXH0(iOstatus)
            If TPoffen(7) = False Then
                csFehlerzeile = lngFehlstAlt
                Exit Function
            End If
        End If

        iObjLen = 255
        iKeyNum = 0
        iAnzLeseLen = UBound(abtyByte)

        ' Looks for a type-219 record, the record type that STDH_zusatzprofil uses for type "5".
        ' The key is two blanks plus the name, with finish number 0 at key position 14.
        AufbauBtrKeyAllg(("  " & psKurzbez), 0, True, 1, iZusatzArtRes, False, 0, 0, False, "", 0, Key.y)
        MkiInByte(0, 14, Key.y)

        iStatus = CShort(Dec60g.BTRCALL(5, gtTPblk(7).y, abtyByte, iAnzLeseLen, Key.y, iObjLen, iKeyNum))

        ' Only status 0 counts as found. Nothing is cached or recorded either way.
        If iStatus = 0 Then
            STDH_IstAbdeckprofil = True
        End If
        csFehlerzeile = lngFehlstAlt
    End Function

End Module
