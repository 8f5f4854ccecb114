' Resolves profile and segment settings from keyed record files into module-level caches and the
' shared CSaftmerk state. STDH_Regenschiene, STDH_Stockabdeckung and STDH_Stulpleiste follow one
' pattern. Each searches its cache array by trimmed name and returns the 1-based index; on a miss
' it opens file slot 7 on demand, reads one record keyed by two blanks, the name and a record
' type, appends the parsed entry and returns the new index, with 0 meaning nothing found.
' STDH_Segmentdaten reads the SEGMENT record of file slot 3 into CSaftmerk, SSHblds and global
' flags, and may then load the Längsstoß table. STDH_UmsetzenNutFalz writes form values into the
' current SSHblda entry. Each routine saves csFehlerzeile, sets its own code and restores it on
' every exit.
Imports Telbetra.Construction.Types
Imports Telbetra.Construction.Text.StringTools
Imports Telbetra.Construction.Utility

Partial Public Module Erf122

    ''' <summary>
    ''' Returns the SSHrs index for psProfNr. It gives 0 for blank input, a failed read, or a record
    ''' whose width field at offset 47 is not positive. piNr = 2 reads record type 211 and any other
    ''' value reads 210, but the cache is searched by name only, so a name cached under one type is
    ''' also returned for the other.
    ''' </summary>
    Public Function STDH_Regenschiene(ByRef psProfNr As String, piNr As Short) As Short
        ' The caller's error location is kept here, so every exit path below must restore
        ' csFehlerzeile before leaving.
        Dim iFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6030026

        Dim iMen As Short
        Dim iSchl As Short
        Dim iAnz As Integer
        Dim iInd As Short

        Dim iSuch As Short
        Dim iGef As Short
        Dim sSatz As String = String.Empty
        Dim sProfil As String = String.Empty
        Dim ypuffblk(270) As Byte
        Dim bAllgBtr As New Types.Byte16

        STDH_Regenschiene = 0

        ' Empty or all-blank names compare no greater than a string of as many spaces, so they
        ' return 0 without touching the cache or the file.
        If psProfNr <= Space(Len(psProfNr)) Then
            csFehlerzeile = iFehlerzeile
            Exit Function
        End If

        sProfil = Trim(psProfNr)

        For iInd = 1 To SSHz.iRS
            If sProfil = SSHrs(iInd).sKbez Then
                STDH_Regenschiene = iInd
                csFehlerzeile = iFehlerzeile
                Exit Function
            End If
        Next

        ' If slot 7 is still closed after the open attempt, the function returns 0 and logs
        ' nothing.
        If Not TPoffen(7) Then
            Call STDH_OeffneXH0()
            If Not TPoffen(7) Then
                csFehlerzeile = iFehlerzeile
                Exit Function
            End If
        End If

        If piNr = 2 Then
            iSuch = 211
        Else
            iSuch = 210
        End If
        iMen = 255
        iSchl = 0
        iAnz = UBound(ypuffblk)
        ' The program number 0 is written into the key at offset 14 after the name and record type
        ' are built into it.
        Call AufbauBtrKeyAllg("  " & sProfil, 0, True, 1, iSuch, False, 0, 0, False, "", 0, bAllgBtr.y)
        Call MkiInByte(0, 14, bAllgBtr.y) 'Prognr =0(a40) setzen

        'Satz lesen 
        iGef = BTRCALL(5, gtTPblk(7).y, ypuffblk, iAnz, bAllgBtr.y, iMen, iSchl)
        ' Any status other than 0 leaves the result 0 and records no error here.
        Select Case iGef
            Case 0 '***************************************************************************************

                'Satz gefunden *************************************************************************

                'Wenn der Satz einen Namen hat, dann waren keine Felder gefüllt, sondern allgemeiner Btr-Teil abgelegt (KeyLaenge = 46)

                Call ALLG_ByteInString(False, False, sSatz, 47, 5, ypuffblk)        'Zeile1: StegBreite
                ' Val gives 0 for blank or non-numeric text, so such records are not cached and
                ' the next call with the same name reads the file again.
                If Val(sSatz) > 0 Then

                    SSHz.iRS = SSHz.iRS + 1
                    ' Growing with ReDim Preserve keeps indexes that earlier callers already hold
                    ' valid.
                    ReDim Preserve SSHrs(SSHz.iRS)
                    Initialize(SSHrs)
                    SSHrs(SSHz.iRS).sKbez = sProfil
                    Call ALLG_ByteInString(sSatz, 17, 30, ypuffblk)     'Zeile1: Bezeichnung
                    SSHrs(SSHz.iRS).sBez = Trim(sSatz)

                    STDH_Regenschiene = SSHz.iRS                            'Rückgabeparameter

                    ' The integer at offset 1 of the record is reused as the type passed to
                    ' STDRU_Texte, which fills the print text of the new entry.
                    iSuch = ALLG_ByteInInteger(1, ypuffblk)

                    'Texte aus Textkonserven lesen
                    Call STDRU_Texte(1, 0, iSuch, sProfil, "", SSHrs(SSHz.iRS).sDruckText)
                End If

            Case Else '**************************************************************************************
                'Fehler aufgetreten ********************************************************************

        End Select

        csFehlerzeile = iFehlerzeile
        Exit Function
    End Function

    Public Sub STDH_Segmentdaten(ByRef piDummy As Short)
        Dim iFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6030028

        Dim iSchl As Short
        Dim iAnz As Integer
        Dim iMen As Short
        Dim iInh As Short
        Dim iFehlAnz As Short
        Dim iGef As Short
        Dim sSatz As String = String.Empty
        Dim sProfil As String = String.Empty
        Dim ypuffblk(500) As Byte
        Dim bAllgBtr As New Types.Byte16

        If Not TPoffen(3) Then
            Call STDH_OeffneSH3()
            If Not TPoffen(3) Then
                csFehlerzeile = iFehlerzeile
                Exit Sub
            End If
        End If

        iMen = 255
        iSchl = 0
        iAnz = UBound(ypuffblk)
        csanzeige = "SEGMENT"
        ' This key stays in bAllgBtr for the table loop below, which only changes the number at
        ' offset 14.
        Call AufbauBtrKeyAllg("  SEGMENT" & Chr(1), 0, True, 1, 300, False, 0, 0, False, "", 0, bAllgBtr.y)
        Call MkiInByte(0, 14, bAllgBtr.y) 'Prognr =0(a40) setzen

        'Satz lesen 
        iGef = BTRCALL(5, gtTPblk(3).y, ypuffblk, iAnz, bAllgBtr.y, iMen, iSchl)
        Select Case iGef
            Case 0 '***************************************************************************************
                Call ALLG_ByteInString(False, False, sSatz, 104, 5, ypuffblk)           'Zeile 1: wWinkelSegmente
                CSaftmerk.grzwinksegm = Val(sSatz)
                'segmente 1 bis 2 vorm Bogen  (jeweils 5 Byte)
                For iInh = 1 To 2
                    Call ALLG_ByteInString(False, False, sSatz, 17 + ((iInh - 1) * 5), 5, ypuffblk) ' Segmentlänge vorm Bogen  (jeweils 5 Byte)
                    CSaftmerk.segment(iInh) = Val(sSatz)
                    Call ALLG_ByteInString(sSatz, 38 + ((iInh - 1) * 5), 5, ypuffblk)   ' Segmentbreite  vorm Bogen  (jeweils 5 Byte)
                    If iInh = 1 Then
                        ' The first width field also carries markers. A leading X sets bit 64 of
                        ' merkmal10, and a marked last character turns on Längsstoß table
                        ' evaluation. Val of a field that starts with X yields 0 for segment(4).
                        If UCase(Left(sSatz, 1)) = "X" Then   ' muss evtl. beachtet werden
                            ALLG_SetzeBit(CSaftmerk.merkmal10, 64, 1)
                        End If
                        If ALLG_angeXt(Right(sSatz, 1)) Then
                            CSaftmerk.bTabelleLaengsstossAuswerten = True
                        End If
                    End If
                    CSaftmerk.segment(3 + iInh) = Val(sSatz)
                Next
                Call ALLG_ByteInString(sSatz, 27, 11, ypuffblk)     'Zeile 1: Segmentkurzbezeichnung
                ' This short name is used for the STDH_DatenausGehrung lookup below before sProfil
                ' is overwritten from offset 165.
                sProfil = Trim(sSatz)

                Call ALLG_ByteInString(sSatz, 48, 1, ypuffblk)      'Zeile 1: Konverterflügelprofil
                If ALLG_angeXt(sSatz) Then
                    ALLG_SetzeBit(CSaftmerk.merkmal3, 8, 1)
                End If
                Call ALLG_ByteInString(sSatz, 122, 1, ypuffblk)        'Zeile 1: Sonderfall Kastenmontage (Au)
                If sSatz > " " Then
                    ALLG_SetzeBit(CSaftmerk.merkmal10, 2, 1)
                End If
                ' The error count is captured before the corner lookups, so any errors those
                ' lookups add are detected afterwards and reported once as error 4000.
                iFehlAnz = xiFehlanz
                'Ecken 1 bis 3, vorm Bogen  (jeweils 11 Byte)
                Call ALLG_ByteInString(sSatz, 49, 11, ypuffblk)
                ' Corner 1 comes from offset 49 via STDH_eckverbindung, and corners 2 and 3 come
                ' from offsets 60 and 71 via STDH_flgeckverbindung; each field is 11 bytes.
                CSaftmerk.segmans(1) = STDH_eckverbindung(sSatz, " ", "", "B")
                For iInh = 2 To 3
                    Call ALLG_ByteInString(sSatz, 49 + ((iInh - 1) * 11), 11, ypuffblk)
                    CSaftmerk.segmans(iInh) = STDH_flgeckverbindung(sSatz)
                Next
                '-------
                'Ecken 9 bis 10, hinter Bogen  (jeweils 11 Byte)
                For iInh = 9 To 10
                    Call ALLG_ByteInString(sSatz, 82 + ((iInh - 9) * 11), 11, ypuffblk)
                    ' Corners 9 and 10 go into the SSHblds entry selected by SSHz.iIdxRsys, not
                    ' into CSaftmerk.
                    SSHblds(SSHz.iIdxRsys).eckptr(iInh) = STDH_eckverbindung(sSatz, " ", "", "B")
                Next
                If xiFehlanz > iFehlAnz Then
                    Call ALLG_FEHL_aufnehmen(2, 4000, 0, "", 2000, False)
                End If
                ' With table evaluation on, the end-segment pointer is not looked up from the
                ' short name.
                If Not CSaftmerk.bTabelleLaengsstossAuswerten Then
                    CSaftmerk.iPtrSegmEnd(0) = STDH_DatenausGehrung(sProfil)
                End If
                '-------
                Call ALLG_ByteInString(sSatz, 109, 1, ypuffblk)        'Zeile 1: Niveau endseitig

                If ALLG_angeXt(sSatz) Then
                    ALLG_SetzeBit(CSaftmerk.merkmal6, 8, 1)        ' Niveauteilung endseitig   '
                End If
                Call ALLG_ByteInString(sSatz, 110, 11, ypuffblk)        'Zeile 1: Niveauteilung EndseitigStandard
                CSaftmerk.sProfTeilenEnd(0) = Trim(sSatz)

                Call ALLG_ByteInString(sSatz, 121, 1, ypuffblk)        'Zeile 1: Korrektur Bogen vorn
                If sSatz > " " Then
                    CSaftmerk.iKorrBogen = 2
                Else
                    CSaftmerk.iKorrBogen = 1
                End If

                Call ALLG_ByteInString(sSatz, 123, 11, ypuffblk)        'Zeile 1: Profil Innenteil endseitig
                ' These two profile fields are kept untrimmed, at their full 11 characters.
                CSaftmerk.sYsprEnd = sSatz

                Call ALLG_ByteInString(sSatz, 134, 11, ypuffblk)        'Zeile 1: Profil Anschluss endseitig
                CSaftmerk.sAeIrEnd = sSatz


                Call ALLG_ByteInString(True, False, sSatz, 145, 11, ypuffblk)   'Zeile 2: MehrfensterProfil-Konstr. endseitig
                CSaftmerk.sMehrfEnd = sSatz

                Call ALLG_ByteInString(True, False, sSatz, 165, 11, ypuffblk)   '  SEGMENT bei Tabellentyp Längsstoss  '
                sProfil = Trim(sSatz)
                ' A blank second name reuses pointer 0. A non-blank name with table evaluation on
                ' leaves iPtrSegmEnd(1) as it was.
                If sProfil = "" Then
                    CSaftmerk.iPtrSegmEnd(1) = CSaftmerk.iPtrSegmEnd(0)
                ElseIf Not CSaftmerk.bTabelleLaengsstossAuswerten Then
                    CSaftmerk.iPtrSegmEnd(1) = STDH_DatenausGehrung(sProfil)
                End If
                '-------
                Call ALLG_ByteInString(True, False, sSatz, 176, 11, ypuffblk)   'Niveauteilung endseitig Bogen '
                CSaftmerk.sProfTeilenEnd(1) = Trim(sSatz)
                If CSaftmerk.sProfTeilenEnd(1) = "" Then CSaftmerk.sProfTeilenEnd(1) = CSaftmerk.sProfTeilenEnd(0)
                '-------
                CSaftmerk.sAnkerpunktEnd(0) = SSHsegmEnd(CSaftmerk.iPtrSegmEnd(0)).sSegmEnd     'Ecke I/I obere Ecke am Bogen
                CSaftmerk.sAnkerpunktEnd(1) = SSHsegmEnd(CSaftmerk.iPtrSegmEnd(1)).sSegmEnd     'Ecke I/II obere Ecke am Bogen
                '-------
                'Zeile 2: Griffbreite in Segmenten, Stoß unten, Stoß oben
                For iInh = 0 To 2
                    ' The three 3-byte numbers at offsets 156, 159 and 162 go to iSegmGrzBr(0..2).
                    Call ALLG_ByteInString(True, False, sSatz, 156 + (iInh * 3), 3, ypuffblk)
                    CSaftmerk.iSegmGrzBr(iInh) = CShort(Val(sSatz))
                Next

                Call ALLG_ByteInString(True, False, sSatz, 187, 1, ypuffblk)        'Zeile 2: Glasdickenkorrektur 
                ' The flag at offset 187 only takes effect for wood-aluminium material.
                If ALLG_angeXt(sSatz) AndAlso CSaftmerk.material.IsWoodAluminum Then
                    CSaftmerk.bAluGlasDickeKorrektur = True
                End If
                Call ALLG_ByteInString(True, False, sSatz, 188, 5, ypuffblk)        'Zeile 2: GrizzlyprofilLänge
                CSaftmerk.eGrzLgGll = Val(sSatz)                                                    '

                Call ALLG_ByteInString(True, False, sSatz, 193, 1, ypuffblk)        'Zeile 2: Teilbogenauswertung
                If ALLG_angeXt(sSatz) Then
                    ' This flag and the ones below are only ever set to True here and are never
                    ' reset, so they keep values from earlier calls.
                    CSaftmerk.bTeilbogenAuswertung = True
                    CSaftmerk.bTeilbogenMaterial = True
                End If

                Call ALLG_ByteInString(True, False, sSatz, 194, 1, ypuffblk)        'Zeile 2: Dreieck
                If ALLG_angeXt(sSatz) Then
                    gbDreieckFluegelteil = True
                End If
                Call ALLG_ByteInString(True, False, sSatz, 195, 1, ypuffblk)        'Zeile 2: BogenSonderfallunten
                If ALLG_angeXt(sSatz) Then
                    gbSonderfallBogenGeradeUntenDurch = True                                       'Wenn ja, gerade Segmente durchgehend  (x)    Bögen sind entsprechende Kreissegmente   x
                End If
                Call ALLG_ByteInString(True, False, sSatz, 196, 1, ypuffblk)        'Zeile 2: BogenSonderfallunten
                If ALLG_angeXt(sSatz) Then
                    gbSonderfallBogenGeradeUntenZwischen = True
                End If

            Case Else '**************************************************************************************
                'Fehler aufgetreten ********************************************************************
                Call ALLG_FEHL_aufnehmen(2, 7009, 7, csanzeige, iGef + 100, False)
        End Select
        ' csanzeige holds "SEGMENT" only until here, so that the error above can quote it.
        csanzeige = ""

        'Tabelle Längsstoß (Tabelle 7) auswerten
        If CSaftmerk.bTabelleLaengsstossAuswerten Then
            ' The table is rebuilt on each call, starting from a count of 0 and a one-element
            ' array.
            SSHz.iTabLS = 0
            ReDim SSHtabLS(0)
            Initialize(SSHtabLS)
            ' Rows are read by key numbers 1, 2 and so on at offset 14. Btrieve status 4 (key not
            ' found) ends the scan, so at most 200 rows are loaded and a gap in the numbering
            ' stops the scan early.
            For iInh = 1 To 200
                ' The length is reset before each read, so every read starts with the full buffer
                ' length, whatever the previous read left in it.
                iAnz = UBound(ypuffblk)
                Call MkiInByte(iInh, 14, bAllgBtr.y) 'key nr setzen
                'Satz lesen 
                iGef = BTRCALL(5, gtTPblk(3).y, ypuffblk, iAnz, bAllgBtr.y, iMen, iSchl)
                Select Case iGef
                    Case 4
                        Exit For
                    Case 0
                        ' One 84-byte field holds the whole row: cross profile in characters 1-11,
                        ' type list in 12-61, usage in 62, and end profiles in 63-73 and 74-84.
                        Call ALLG_ByteInString(False, False, sSatz, 17, 84, ypuffblk)   'Zeile 1: QuerprofilNummer      '
                        SSHz.iTabLS = SSHz.iTabLS + 1
                        ReDim Preserve SSHtabLS(SSHz.iTabLS)
                        Initialize(SSHtabLS)
                        SSHtabLS(SSHz.iTabLS).sQuer = Trim(Left(sSatz, 11))

                        ' Wrapping the list in commas encloses every entry, the first and last
                        ' included; for example "A,B" becomes ",A,B,".
                        SSHtabLS(SSHz.iTabLS).sTypen = "," & Trim(Mid(sSatz, 12, 50)) & ","
                        SSHtabLS(SSHz.iTabLS).iVerw = Val(Mid(sSatz, 62, 1))
                        SSHtabLS(SSHz.iTabLS).sEndProfil(0) = Trim(Mid(sSatz, 63, 11))
                        SSHtabLS(SSHz.iTabLS).sEndProfil(1) = Trim(Mid(sSatz, 74, 11))

                    Case Else '**************************************************************************************
                        'Fehler aufgetreten ********************************************************************
                        Call ALLG_FEHL_aufnehmen(2, 7009, 7, csanzeige, iGef + 100, False)
                        csFehlerzeile = iFehlerzeile
                        Exit Sub
                End Select
            Next iInh
        End If
        csFehlerzeile = iFehlerzeile
    End Sub

    ''' <summary>
    ''' Returns the SSHstabd index for psProfNr, reading record type 212 from slot 7 on a miss, or 0
    ''' for blank names or a failed read. Any record found is cached without checking its fields.
    ''' </summary>
    Public Function STDH_Stockabdeckung(ByRef psProfNr As String) As Short
        Dim iFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6030030

        Dim iMen As Short
        Dim iSchl As Short
        Dim iAnz As Integer
        Dim iInd As Short

        Dim iGef As Short
        Dim sSatz As String = String.Empty
        Dim sProfil As String = String.Empty
        Dim ypuffblk(270) As Byte
        Dim bAllgBtr As New Types.Byte16

        STDH_Stockabdeckung = 0

        If psProfNr <= Space(Len(psProfNr)) Then
            csFehlerzeile = iFehlerzeile
            Exit Function
        End If

        sProfil = Trim(psProfNr)

        For iInd = 1 To SSHz.iST
            If sProfil = SSHstabd(iInd).sKbez Then
                STDH_Stockabdeckung = iInd
                csFehlerzeile = iFehlerzeile
                Exit Function
            End If
        Next

        If Not TPoffen(7) Then
            Call STDH_OeffneXH0()
            If Not TPoffen(7) Then
                csFehlerzeile = iFehlerzeile
                Exit Function
            End If
        End If

        iMen = 255
        iSchl = 0
        iAnz = UBound(ypuffblk)
        Call AufbauBtrKeyAllg("  " & sProfil, 0, True, 1, 212, False, 0, 0, False, "", 0, bAllgBtr.y)
        Call MkiInByte(0, 14, bAllgBtr.y) 'Prognr =0(a40) setzen

        'Satz lesen 
        iGef = BTRCALL(5, gtTPblk(7).y, ypuffblk, iAnz, bAllgBtr.y, iMen, iSchl)
        Select Case iGef
            Case 0 '***************************************************************************************
                'Satz gefunden *************************************************************************

                SSHz.iST = SSHz.iST + 1
                ReDim Preserve SSHstabd(SSHz.iST)
                Initialize(SSHstabd)

                ' The 45-byte field holds the description in characters 1-30, the width in 31-35,
                ' eEinstLp in 36-40 and the formula in 41-45.
                Call ALLG_ByteInString(sSatz, 17, 45, ypuffblk)     'Modellnummer drehseitig
                SSHstabd(SSHz.iST).sKbez = sProfil
                SSHstabd(SSHz.iST).sBez = Trim(Mid(sSatz, 1, 30))
                SSHstabd(SSHz.iST).eBreite = Val(Mid(sSatz, 31, 5))

                SSHstabd(SSHz.iST).eEinstLp = Val(Mid(sSatz, 36, 5))
                SSHstabd(SSHz.iST).sFormel = Trim(Mid(sSatz, 41, 5))

                ' The article number, waste and price depend on the aluminium colour chosen by
                ' CSaftmerk.iAlu(5) when the profile is first read; later calls return the cached
                ' values.
                Call STDH_AusfuehrungAluteile("SF", sProfil, SSHfarbealu(CSaftmerk.iAlu(5)).iAusfNr, _
                                              SSHstabd(SSHz.iST).sArtNr, SSHstabd(SSHz.iST).eArtVerschn, SSHstabd(SSHz.iST).eArtPreis)
                STDH_Stockabdeckung = SSHz.iST             'Rückgabeparameter

            Case Else '**************************************************************************************
                'Fehler aufgetreten ********************************************************************
                Call ALLG_FEHL_aufnehmen(2, 6005, 11, psProfNr, iGef + 100, False)        'Fehlernummer  Fehlerortnummer Texterg. iGef  Textconstkonst
                ' The failure is evaluated at once; its result is ignored and the function returns
                ' 0.
                Call ALLG_FEHL_auswerten(0)                                     'Rückgabewert ist egal
        End Select
        csFehlerzeile = iFehlerzeile
    End Function

    ''' <summary>
    ''' Returns the SSHstlp index for psProfNr, reading record type 202 from slot 7 on a miss. It
    ''' returns 0 for blank names, a failed read, or a record whose type integer at offset 1 differs
    ''' from 202.
    ''' </summary>
    Public Function STDH_Stulpleiste(ByVal psProfNr As String) As Short
        ' neu in Verbindung mit ax 64
        Dim iFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6030032

        Dim iSchl As Short
        Dim iAnz As Integer
        Dim iMen As Short
        Dim iGef As Short
        Dim iSuch As Short
        Dim sSatz As String = String.Empty
        Dim sProfil As String = String.Empty
        Dim yPuffBlk(1112) As Byte
        Dim bAllgBtr As New Types.Byte16

        STDH_Stulpleiste = 0

        If psProfNr <= Space(Len(psProfNr)) Then
            csFehlerzeile = iFehlerzeile
            Exit Function
        End If

        sProfil = Trim(psProfNr)   'Profilbezeichnung   '

        For iSuch = 1 To SSHz.stulp
            ' profnr is compared after ToString and Trim, while the name stored below is already
            ' trimmed.
            If sProfil = Trim(SSHstlp(iSuch).profnr.ToString) Then
                STDH_Stulpleiste = iSuch        'Vorhandener Index um Profil auzuwerten
                csFehlerzeile = iFehlerzeile
                Exit Function
            End If
        Next

        If Not TPoffen(7) Then              'btrieve-Datei XH0 öffnen     '
            Call STDH_OeffneXH0()
            If Not TPoffen(7) Then
                csFehlerzeile = iFehlerzeile
                Exit Function
            End If
        End If

        iSchl = 0
        iMen = 255
        iAnz = UBound(yPuffBlk)
        Call AufbauBtrKeyAllg("  " & sProfil, 0, True, 1, 202, False, 0, 0, False, "", 0, bAllgBtr.y)
        Call MkiInByte(0, 14, bAllgBtr.y) 'Prognr =0(a40) setzen

        'Satz lesen 
        iGef = BTRCALL(5, gtTPblk(7).y, yPuffBlk, iAnz, bAllgBtr.y, iMen, iSchl)
        Select Case iGef
            Case 0 '***************************************************************************************
                'Satz gefunden *************************************************************************

                If ALLG_ByteInInteger(1, yPuffBlk) = 202 Then
                    SSHz.stulp = SSHz.stulp + 1
                    ReDim Preserve SSHstlp(SSHz.stulp)
                    Initialize(SSHstlp)

                    SSHstlp(SSHz.stulp).profnr = sProfil

                    Call ALLG_ByteInString(sSatz, 17, 30, yPuffBlk)     'Modellnummer drehseitig
                    ' The description is stored untrimmed.
                    SSHstlp(SSHz.stulp).sBez = sSatz
                    Call ALLG_ByteInString(False, False, sSatz, 65, 5, yPuffBlk)        'Schnittmaßeck 2 in z-Richtung  
                    SSHstlp(SSHz.stulp).eLageAuf2 = Val(sSatz)                          'Korr.Anschlussstege ob kein Kasten
                    Call ALLG_ByteInString(False, False, sSatz, 70, 5, yPuffBlk)        'Schnittmaßeck 2 in z-Richtung  
                    SSHstlp(SSHz.stulp).breite = Val(sSatz)                          'Korr.Anschlussstege ob kein Kasten

                    STDH_Stulpleiste = SSHz.stulp             'Rückgabeparameter

                    ' The print texts are requested with the untrimmed psProfNr.
                    Call STDRU_Texte(1, 0, 202, psProfNr, "", SSHstlp(SSHz.stulp).sDruckText)   'Texte aus Textkonserven lesen                  
                End If

            Case Else '**************************************************************************************
                'Fehler aufgetreten ********************************************************************

                Call ALLG_FEHL_aufnehmen(2, 5010, 11, psProfNr, iGef + 100, False)        'Fehlernummer  Fehlerortnummer Texterg. iGef  Textconstkonst
                ' When xiProgramm is 1 and xbLesenPos is set, the same error is recorded a second
                ' time with kind 4.
                If (xiProgramm = 1) And xbLesenPos Then
                    Call ALLG_FEHL_aufnehmen(4, 5010, 11, psProfNr, iGef + 100, False)
                End If
        End Select
        csFehlerzeile = iFehlerzeile
    End Function

    ''' <summary>
    ''' Converts form values peFbWerte(1..5) into at most two groove/rebate entries of the SSHblda
    ''' entry at SSHz.blda and stores their count in iAnzNF. For example, the values 0, 0, 0, 2, 5
    ''' give a single entry at index 1 with yLage 2, eMass 2 and 5, and yArt 2, so iAnzNF is 1.
    ''' </summary>
    Public Sub STDH_UmsetzenNutFalz(ByRef peFbWerte() As Single)
        'Formularbearbeitung '
        Dim iFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6030034

        Dim iInd As Short
        Dim iAnz As Short

        If peFbWerte(1) > 0.0# Or peFbWerte(2) > 0.0# Or peFbWerte(3) > 0.0# Then
            iAnz = 1
            SSHblda(SSHz.blda).tNutFalz(iAnz).yLage = 1                                             'Nut-/Falzrelation  1: crz, 2:alu
            For iInd = 1 To 3
                SSHblda(SSHz.blda).tNutFalz(iAnz).eMass(iInd) = peFbWerte(iInd)                                    'Lage und Abmessungen  1: Abstand von me 2: Nutbreite/Falzbreite 3: Nuttiefe/Falzhöhe'
            Next

            ' For example, first-entry values of 10, 4 and 3 give yArt 1 because 3 < 10, while 10,
            ' 4, 12 or a third value of 0 give yArt 2.
            If peFbWerte(3) > 0.0# And peFbWerte(3) < peFbWerte(1) Then
                SSHblda(SSHz.blda).tNutFalz(iAnz).yArt = 1                                          'Art des Merkmals 1: meldeseitig 2: für glasseitig '
            Else
                SSHblda(SSHz.blda).tNutFalz(iAnz).yArt = 2                                          'Art des Merkmals 1: meldeseitig 2: für glasseitig '
            End If
        End If
        If peFbWerte(4) > 0.0# Or peFbWerte(5) > 0.0# Then
            ' iAnz is 0 or 1 here, so this entry lands at index 2 only when the first entry was
            ' written.
            iAnz = iAnz + 1
            SSHblda(SSHz.blda).tNutFalz(iAnz).yLage = 2                                             'Nut-/Falzrelation  1: crz, 2:alu
            For iInd = 1 To 2
                SSHblda(SSHz.blda).tNutFalz(iAnz).eMass(iInd) = peFbWerte(3 + iInd)                                    'Lage und Abmessungen  1: Abstand von me 2: DickeNutbreite 3: Nuttiefe/Falzhöhe'
            Next
            SSHblda(SSHz.blda).tNutFalz(iAnz).yArt = 2                                              'Art des Merkmals 1: meldeseitig 2: für glasseitig '
        End If
        ' If all five values are zero, nothing is written and iAnzNF becomes 0.
        SSHblda(SSHz.blda).iAnzNF = iAnz
        csFehlerzeile = iFehlerzeile
    End Sub

End Module
