' Keeps module-level registries of glazing items (Versiegelung, Vergl, Vorlege, Winkelschiene
' entries) and works out inset values for sash and Stulp elements. Each STDH_ lookup trims the
' profile number and scans its table; a hit returns the existing 1-based index. On a miss, most of
' them read the item through BTRCALL on an open temp file block, grow the table by one with ReDim
' Preserve and return the new index, or log an error and return 0. STDH_VglTab drives a chain: it
' hands a matching glazing record to STDH_VglTab_VergleicheGlasdicke, which registers the per-side
' items through the other lookups. Table counts live in gtZaeAuswTab(1) and SSHz, and every
' routine saves csFehlerzeile on entry, sets its own code and restores the caller's value on each
' exit.
Imports System.Windows.Forms
Imports Telbetra.Construction.Types
Imports Telbetra.Construction.Text.StringTools
Partial Public Module Erf122

    ''' <summary>
    ''' Returns the 1-based gtVersieg index for psProfNr, adding an entry only when the record read
    ''' succeeds; a failed read logs an error, shows it at once and returns 0 without growing the
    ''' table.
    ''' </summary>
    Public Function STDH_Versiegelung(ByRef psProfNr As String) As Short
        '   ------------------------------------------------------------------------
        '   Funktion: Prüft, ob die angegebene Versiegelung bereits in gtVersieg
        '             aufgenommen wurde, wenn nicht wird diese aufgenommen.
        '
        '	Eingabe:	-
        '					psProfNr		const String & (by Ref)	Profilnummer des gesuchten SH
        '			
        '	Ausgabe:	-	
        '
        '   Rückgabe:	Lfdnr gefunden bzw. aufgenommen Index in gtVersieg
        '               0 nicht gefunden bzw. Fehler
        '   ------------------------------------------------------------------------

        Dim iHerefg As Integer
        Dim iHeztgstatus As Short
        Dim iRecLen As Integer
        Dim iError As Short
        Dim iSave As Short, iKeyNr As Short
        Dim byBuffer() As Byte
        Dim iDx As Short
        Dim sObjektKey As String
        Dim iGefunden As Short
        Dim sTemp As String
        Dim tWork As New Byte16

        Const CiRecLen = 360 'alter byBuffer(240) ! DT 20.04.2000

        ' Keep the caller's error-line code so it can be put back on every exit path below.
        iHerefg = csFehlerzeile
        csFehlerzeile = 6030036

        ReDim byBuffer(CiRecLen)
        sObjektKey = String.Empty
        sTemp = String.Empty

        STDH_Versiegelung = 0


        ' An empty or all-space number compares equal to Space(Len(...)), e.g. "   " against "
        ' ", so it returns 0 without a search or a read.
        If psProfNr <= Space(Len(psProfNr)) Then
            csFehlerzeile = iHerefg
            Exit Function
        End If

        sObjektKey = Trim$(psProfNr)

        '   Liegt sie schon in gtVersieg ?
        For iGefunden = 1 To gtZaeAuswTab(1).iVersieg
            ' The comparison trims both sides, so " V12 " and "V12" hit the same entry, while the
            ' untrimmed psProfNr is what gets stored on insert.
            If Trim$(gtVersieg(iGefunden).sProfNr.ToString) = sObjektKey Then
                STDH_Versiegelung = iGefunden
                csFehlerzeile = iHerefg
                Exit Function
            End If
        Next iGefunden

        '   Temp-Puffer belegen
        If Not TPoffen(7) Then
            STDH_OeffneXH0(0)
            If Not TPoffen(7) Then
                csFehlerzeile = iHerefg
                Exit Function
            End If
        End If


        iKeyNr = 255
        iSave = 0
        ' The record length handed to BTRCALL is the upper bound of byBuffer, i.e. CiRecLen, not
        ' the element count.
        iRecLen = UBound(byBuffer)

        ' The key is the trimmed number with two leading spaces, built into tWork.y; MkiInByte
        ' then writes into the same key bytes before the read.
        AufbauBtrKeyAllg("  " & sObjektKey, 0, True, 1, 156, False, 0, 0, False, "", 0, tWork.y) ' Variable-Key

        MkiInByte(0, 14, tWork.y)

        iHeztgstatus = BTRCALL(5, gtTPblk(7).y, byBuffer, iRecLen, tWork.y, iKeyNr, iSave)

        If iHeztgstatus = 0 Then
            '       Aufnehmen in gtVersieg
            gtZaeAuswTab(1).iVersieg = gtZaeAuswTab(1).iVersieg + 1
            ' The count is raised first and the array resized to it, so the new item sits at index
            ' = count, matching the 1-based search loop.
            ReDim Preserve gtVersieg(gtZaeAuswTab(1).iVersieg)
            Initialize(gtVersieg)
            gtVersieg(gtZaeAuswTab(1).iVersieg).sProfNr = psProfNr

            ALLG_ByteInString(sTemp, 17, 30, byBuffer)
            gtVersieg(gtZaeAuswTab(1).iVersieg).sBez = sTemp

            STDH_Versiegelung = gtZaeAuswTab(1).iVersieg
        Else
            ' The status is logged plus 100 together with the number and csAnzeigeWoher, and
            ' ALLG_FEHL_auswerten(0) handles it right away.
            ALLG_FEHL_aufnehmen(2, 7003, 11, psProfNr & csAnzeigeWoher, iHeztgstatus + 100, False)
            ALLG_FEHL_auswerten(0)
        End If

        csFehlerzeile = iHerefg

    End Function

    ''' <summary>
    ''' Returns the gtVergl index of the "H" entry for psProfNr and, for a new entry or a matching
    ''' existing one, reads the glazing records and lets STDH_VglTab_VergleicheGlasdicke add a
    ''' gtVerglDaten row for peDickeGlas. The index is set before any read, so a failed read still
    ''' returns it; only a blank number or an unopenable temp block before insertion gives 0.
    ''' </summary>
    Public Function STDH_VglTab(ByVal psProfNr As String, ByRef peDickeGlas As Single, Optional ByVal pbFehlerDirektAnzeigen As Boolean = True) As Short
        '   ------------------------------------------------------------------------
        '   Funktion: Prüft, ob die angegebene Verglasung bereits in gtVergl aufgenommen
        '			wurde, wenn nicht wird diese aufgenommen.
        '
        '
        '	Eingabe:	-
        '					psProfNr		String	Profilnummer der gesuchten Verglasung 
        '					pbFehlerDirektAnzeigen             Optionaler Paramter false wenn 
        '                                                    Fehler nicht direkt angezeigt werden sollen
        '			
        '	Ausgabe:	-	
        '
        '   Rückgabe:	Lfdnr gefunden bzw. aufgenommen Index in gtVergl
        '               0 nicht gefunden bzw. Fehler
        '   ------------------------------------------------------------------------
        Dim iHerefg As Integer
        Dim iVglZae As Short
        Dim iLfd As Short
        Dim iPosi As Short
        Dim iHeztgstatus As Short
        Dim iRecLen As Integer
        Dim iError As Short
        Dim [iF] As Short
        Dim iOeffneStatus As Short
        Dim sObjektKey As String
        Dim sProfNr As String
        Dim sTemp As String
        Dim tWork As New Byte14
        Dim tPuffer As New UMTBtrVglTabSeite
        Dim byBuffer() As Byte
        Dim iKeyNr As Short
        Dim iDatenAngepasst As Short
        Dim bGefunden As Boolean
        Dim cHilfe As Char

        Const CiRecLen = 400 'alt : byBuffer(360)

        ReDim byBuffer(CiRecLen)

        sObjektKey = String.Empty
        sProfNr = String.Empty
        sTemp = String.Empty

        iHerefg = csFehlerzeile
        csFehlerzeile = 6030038
        STDH_VglTab = 0


        If psProfNr <= Space(Len(psProfNr)) Then
            csFehlerzeile = iHerefg
            Exit Function
        Else
            sProfNr = Trim(psProfNr)
        End If


        '   Liegt er schon in gtVergl ?
        iVglZae = 0
        For iLfd = 1 To gtZaeAuswTab(1).iVglTab
            ' Only entries with sMatArt "H" match, so the same number under another material kind
            ' is not reused here.
            If Trim(gtVergl(iLfd).sProfNr.ToString) = sProfNr And gtVergl(iLfd).sMatArt = "H" Then
                iVglZae = iLfd
                STDH_VglTab = iLfd
                [iF] = 0
                iError = 0
                ' A zero result from STD_GLAS_PtrAusVergl leaves the loop with iVglZae set and
                ' goes on to read the record data; any other result returns iLfd at once.
                If STD_GLAS_PtrAusVergl([iF], iError, iLfd, peDickeGlas, 0) = 0 Then
                    Exit For
                End If
                csFehlerzeile = iHerefg
                Exit Function
            End If
        Next iLfd

        '   Temp-Puffer belegen
        If Not TPoffen(5) Then
            STDH_OeffneSH5(-1)
            If Not TPoffen(5) Then
                csFehlerzeile = iHerefg
                Exit Function
            End If
        End If

        ' Holz nicht in gtVergl lesen, sondern jetzt erst aufnehmen
        If iVglZae = 0 Then
            gtZaeAuswTab(1).iVglTab = gtZaeAuswTab(1).iVglTab + 1
            ReDim Preserve gtVergl(gtZaeAuswTab(1).iVglTab)
            Initialize(gtVergl)
            STDH_VglTab = gtZaeAuswTab(1).iVglTab
            gtVergl(gtZaeAuswTab(1).iVglTab).sProfNr = psProfNr
            gtVergl(gtZaeAuswTab(1).iVglTab).sMatArt = "H"
            iVglZae = gtZaeAuswTab(1).iVglTab
        End If


        iKeyNr = 255
        iPosi = 1
        AufbauBtrKeyAllg(sProfNr, 0, True, 12, 0, False, 0, 0, False, "", 0, tWork.y) ' Variable-Key


        iRecLen = UBound(byBuffer)

        ' The first read uses the fixed 400-byte buffer only to test the one-character flag at 47;
        ' if it is marked, bGlashalteUmlaufend is set, and nothing else from this record is kept.
        iHeztgstatus = BTRCALL(5, gtTPblk(5).y, byBuffer, iRecLen, tWork.y, iKeyNr, iPosi)

        If iHeztgstatus = 0 Then
            ALLG_ByteInString(sTemp, 47, 1, byBuffer)

            If ALLG_angeXt(sTemp) Then gtVergl(iVglZae).bGlashalteUmlaufend = True
        End If

        iKeyNr = 255
        iPosi = 1
        AufbauBtrKeyAllg(sProfNr, 0, True, 12, 0, False, 0, 0, False, "", 0, tWork.y) ' Variable-Key


        ' The buffer is resized to the UMTBtrVglTabSeite size because later records are
        ' deserialized into tPuffer.
        iRecLen = tPuffer.SizeOf()
        ReDim byBuffer(iRecLen)

        ' Operation 8 places the file on the key; records for this number are then checked one
        ' after another until a thickness fits.
        iHeztgstatus = BTRCALL(8, gtTPblk(5).y, byBuffer, iRecLen, tWork.y, iKeyNr, iPosi)

        If iHeztgstatus = 0 Then
            tPuffer.Deserialize(byBuffer)
            bGefunden = False

            ALLG_ByteInString(sTemp, 1, 11, tPuffer.sKurzBez.y)

            ' sKurzBez holds the profile number of the record; only a matching record is checked
            ' for thickness.
            If Trim$(sTemp) = sProfNr Then
                STDH_VglTab_VergleicheGlasdicke(bGefunden, peDickeGlas, iVglZae, tPuffer)
            End If

            If Not bGefunden Then

                ' The loop ends on any non-zero status or once a record passed the thickness test.
                Do
                    iRecLen = tPuffer.SizeOf()
                    ReDim byBuffer(iRecLen)
                    iHeztgstatus = BTRCALL(6, gtTPblk(5).y, byBuffer, iRecLen, tWork.y, iKeyNr, iPosi)

                    Select Case iHeztgstatus
                        Case 0
                            tPuffer.Deserialize(byBuffer)
                            ALLG_ByteInString(sTemp, 1, 11, tPuffer.sKurzBez.y)
                            ' While records still carry the same number, each one gets a thickness
                            ' check.
                            If Trim$(sTemp) = sProfNr Then
                                STDH_VglTab_VergleicheGlasdicke(bGefunden, peDickeGlas, iVglZae, tPuffer)

                            Else
                                ' Reaching a different number means no record for this profile had
                                ' a large enough thickness; a message is logged only if
                                ' STDH_VglTab_MeldungAufnehmen returns True, with the number and
                                ' thickness joined by "/".
                                If STDH_VglTab_MeldungAufnehmen(sProfNr, peDickeGlas) Then
                                    ALLG_FEHL_aufnehmen(2, 7004, 11, psProfNr & "/" & peDickeGlas, 8120, False)
                                    If pbFehlerDirektAnzeigen Then
                                        iDatenAngepasst = 0
                                        ALLG_FEHL_auswerten(iDatenAngepasst)
                                    End If
                                End If
                                Exit Do
                            End If

                        ' Status 9 ends the loop through the Until test, since it is non-zero.
                        Case 9
                            ' nichts => END-OF-FILE
                            If STDH_VglTab_MeldungAufnehmen(sProfNr, peDickeGlas) Then
                                ALLG_FEHL_aufnehmen(2, 7004, 11, psProfNr & "/" & peDickeGlas, 8120, False)
                                If pbFehlerDirektAnzeigen Then
                                    iDatenAngepasst = 0
                                    ALLG_FEHL_auswerten(iDatenAngepasst)
                                End If
                            End If

                        Case Else
                            ' Other read errors pass -1 instead of the thickness to
                            ' STDH_VglTab_MeldungAufnehmen and log status+100.
                            If STDH_VglTab_MeldungAufnehmen(sProfNr, -1) Then
                                ALLG_FEHL_aufnehmen(2, 7004, 11, psProfNr, iHeztgstatus + 100, False)
                                If pbFehlerDirektAnzeigen Then
                                    iDatenAngepasst = 0
                                    ALLG_FEHL_auswerten(iDatenAngepasst)
                                End If
                            End If
                    End Select


                Loop Until iHeztgstatus <> 0 Or bGefunden

            End If

        Else
            If STDH_VglTab_MeldungAufnehmen(psProfNr, -1) Then
                ALLG_FEHL_aufnehmen(2, 7004, 11, psProfNr, iHeztgstatus + 100, False)
                If pbFehlerDirektAnzeigen Then
                    iDatenAngepasst = 0
                    ALLG_FEHL_auswerten(iDatenAngepasst)
                End If
            End If
        End If

        csFehlerzeile = iHerefg

    End Function

    ''' <summary>
    ''' Accepts ptPuffer when its glass thickness is at least peDickeGlas rounded to one decimal,
    ''' then sets pbGefunden and appends a gtVerglDaten row linked to piPtrVglTab. A rejected record
    ''' leaves pbGefunden and all tables unchanged.
    ''' </summary>
    Public Sub STDH_VglTab_VergleicheGlasdicke(ByRef pbGefunden As Boolean, ByRef peDickeGlas As Single, ByRef piPtrVglTab As Short, ByRef ptPuffer As UMTBtrVglTabSeite)

        Dim iHerefg As Integer
        Dim eNeueVglDicke As Single
        Dim sTemp As String
        Dim sKz As String
        Dim iGl As Short

        iHerefg = csFehlerzeile
        csFehlerzeile = 6030039

        sTemp = String.Empty
        sKz = String.Empty

        ' Example: a target of 23.96 rounds to 24.0, so a record thickness of "24,0" is accepted
        ' and 24.0 is stored as eDicke, not the record's own value.
        eNeueVglDicke = ALLG_Runden(peDickeGlas, 1)

        ALLG_ByteInString(sTemp, 1, 5, ptPuffer.sGlasdicke.y)
        ' Val only reads a point as decimal separator, so "5,5" would give 5; after the replace it
        ' gives 5.5.
        sTemp = Replace(sTemp, ",", ".")
        If ALLG_Runden(Val(sTemp), 1) >= eNeueVglDicke Then
            pbGefunden = True

            gtZaeAuswTab(1).iVglDat = gtZaeAuswTab(1).iVglDat + 1
            ReDim Preserve gtVerglDaten(gtZaeAuswTab(1).iVglDat)
            Initialize(gtVerglDaten)

            gtVerglDaten(gtZaeAuswTab(1).iVglDat).iPtrVgltab = piPtrVglTab
            gtVerglDaten(gtZaeAuswTab(1).iVglDat).eDicke = eNeueVglDicke

            ALLG_ByteInString(sTemp, 1, 5, ptPuffer.sFalzTiefe.y)
            sTemp = Replace(sTemp, ",", ".")
            gtVerglDaten(gtZaeAuswTab(1).iVglDat).eFalzTiefe = Val(sTemp)

            iGl = 1

            ' Two passes, one per glazing side: the record arrays are 0-based (iGl-1) while the
            ' iPtr arrays are filled at 1 and 2.
            Do
                ALLG_ByteInString(sTemp, 1, 11, ptPuffer.sGlasleiste(iGl - 1).y)

                ALLG_ByteInString(sKz, 0, 0, ptPuffer.sKzGlash(iGl - 1).y)

                If sKz = "1" Then
                    ' *** Glashalteprofil !
                    gtVerglDaten(gtZaeAuswTab(1).iVglDat).iPtrGlasl(iGl) = STDH_Glashalteprofil(sTemp)
                    ' A positive Glashalteprofil index is stored plus 10000, e.g. 3 becomes 10003,
                    ' while Glasleiste indices go in unchanged in the same iPtrGlasl slot.
                    If gtVerglDaten(gtZaeAuswTab(1).iVglDat).iPtrGlasl(iGl) > 0 Then gtVerglDaten(gtZaeAuswTab(1).iVglDat).iPtrGlasl(iGl) = gtVerglDaten(gtZaeAuswTab(1).iVglDat).iPtrGlasl(iGl) + 10000
                Else
                    ' *** Glasleiste
                    gtVerglDaten(gtZaeAuswTab(1).iVglDat).iPtrGlasl(iGl) = STDH_Glasleiste(sTemp)
                End If

                ALLG_ByteInString(sTemp, 1, 11, ptPuffer.sDichtung(iGl - 1).y)
                gtVerglDaten(gtZaeAuswTab(1).iVglDat).iPtrDicht(iGl) = STDH_Dichtung(sTemp)

                ALLG_ByteInString(sTemp, 1, 20, ptPuffer.sVorlege(iGl - 1).y)
                gtVerglDaten(gtZaeAuswTab(1).iVglDat).iPtrVorlege(iGl) = STDH_Vorlegeband(sTemp)

                ALLG_ByteInString(sTemp, 1, 11, ptPuffer.sVersieg(iGl - 1).y)
                gtVerglDaten(gtZaeAuswTab(1).iVglDat).iPtrVersieg(iGl) = STDH_Versiegelung(sTemp)

                iGl = iGl + 1
            Loop While iGl <= 2
        End If

        csFehlerzeile = iHerefg
    End Sub

    ''' <summary>
    ''' Unlike the other lookups, this one reads no record: an unknown non-blank number is always
    ''' appended to gtVorlege, so the only 0 result is a blank number.
    ''' </summary>
    Public Function STDH_Vorlegeband(ByRef psProfNr As String) As Short
        '   ------------------------------------------------------------------------
        '   Funktion: Prüft, ob die angegebene Vorlege bereits in gtVorlege
        '             aufgenommen wurde, wenn nicht wird diese aufgenommen.
        '
        '	Eingabe:	-
        '					psProfNr		const String & (by Ref)	Profilnummer des gesuchten SH
        '			
        '	Ausgabe:	-	
        '
        '   Rückgabe:	Lfdnr gefunden bzw. aufgenommen Index in gtVorlege
        '               0 nicht gefunden bzw. Fehler
        '   ------------------------------------------------------------------------
        Dim iHerefg As Integer
        Dim iNeueVorl As Short
        Dim sObjektKey As String

        iHerefg = csFehlerzeile
        csFehlerzeile = 6030040

        sObjektKey = String.Empty

        STDH_Vorlegeband = 0

        If psProfNr <= Space(Len(psProfNr)) Then
            csFehlerzeile = iHerefg
            Exit Function
        End If

        sObjektKey = Trim(psProfNr)

        '   Liegt sie schon in gtVorlege ?
        For iNeueVorl = 1 To gtZaeAuswTab(1).iVorlege
            If Trim(gtVorlege(iNeueVorl).sArtNr.ToString) = sObjektKey Then
                STDH_Vorlegeband = iNeueVorl
                csFehlerzeile = iHerefg
                Exit Function
            End If
        Next iNeueVorl

        '   Aufnehmen in gtVorlege
        gtZaeAuswTab(1).iVorlege = gtZaeAuswTab(1).iVorlege + 1
        ReDim Preserve gtVorlege(gtZaeAuswTab(1).iVorlege)
        Initialize(gtVorlege)
        gtVorlege(gtZaeAuswTab(1).iVorlege).sArtNr = psProfNr

        STDH_Vorlegeband = gtZaeAuswTab(1).iVorlege

        csFehlerzeile = iHerefg

    End Function

    ''' <summary>
    ''' Returns 1000 plus the SSHwisch index, both for a found entry and for a newly read one, e.g.
    ''' the third entry gives 1003; 0 means blank number or failure.
    ''' </summary>
    Public Function STDH_Winkelschiene(ByVal psProfNr As String) As Short
        '   ------------------------------------------------------------------------
        '   Funktion: Prüft, ob die angegebene Winkelschiene bereits in
        '                                                   gtSSHz.wisch
        '             aufgenommen wurde.
        '             Wenn nicht, dann wird sie aufgenommen.
        '
        '             Zurückgegeben wird Pointer+1000.
        '
        '	Eingabe:	psProfNr		String
        '	Ausgabe:	-	
        '	Rückgabe:	Lfdnr: gefunden TYP1
        '               0:   nicht gefunden bzw. Fehler
        '   ------------------------------------------------------------------------
        Dim iHerefg As Integer
        Dim iHeztgstatus As Short
        Dim iRecLen As Integer
        Dim iError As Short
        Dim iNeueWisch As Short
        Dim iKeyNr As Short
        Dim iOeffneStatus As Short
        Dim iSave As Short
        Dim sObjektKey As String
        Dim sTemp As String

        Const cSgrLen = 270  'alt : byBuffer(240)
        Dim byBuffer(cSgrLen) As Byte
        Dim tWork As New Byte16

        iHerefg = csFehlerzeile
        csFehlerzeile = 6030042

        sObjektKey = String.Empty
        sTemp = String.Empty

        STDH_Winkelschiene = 0


        If psProfNr <= Space(Len(psProfNr)) Then
            csFehlerzeile = iHerefg
            Exit Function
        End If

        sObjektKey = Trim$(psProfNr)

        '   Liegt sie schon in gtSSHz.wisch ?
        For iNeueWisch = 1 To SSHz.wisch
            ' Searches SSHwisch up to SSHz.wisch; the shown code keeps SSHwisch and SSHz.wisch in
            ' step on insert.
            If sObjektKey = Trim$(SSHwisch(iNeueWisch).profnr.ToString) Then
                STDH_Winkelschiene = 1000 + iNeueWisch
                csFehlerzeile = iHerefg
                Exit Function
            End If
        Next iNeueWisch

        '   Temp-Puffer belegen
        If Not TPoffen(7) Then
            STDH_OeffneXH0(-1)
            If Not TPoffen(7) Then
                csFehlerzeile = iHerefg
                Exit Function
            End If
        End If

        iSave = 0
        iKeyNr = 255
        iRecLen = UBound(byBuffer)

        AufbauBtrKeyAllg("  " & sObjektKey, 0, True, 1, 215, False, 0, 0, False, "", 0, tWork.y) ' Variable-Key

        '   KennzeichendesInhaltesFuerVariableKey
        '   sO. 1774 im Auswahlbuch
        '
        MkiInByte(0, 14, tWork.y)

        iHeztgstatus = BTRCALL(5, gtTPblk(7).y, byBuffer, iRecLen, tWork.y, iKeyNr, iSave)

        If iHeztgstatus = 0 Then
            '   Aufnehmen in gtSSHz.wisch
            SSHz.wisch = SSHz.wisch + 1
            ReDim Preserve SSHwisch(SSHz.wisch)
            Initialize(SSHwisch)
            SSHwisch(SSHz.wisch).profnr = psProfNr

            ALLG_ByteInString(sTemp, 17, 30, byBuffer)
            SSHwisch(SSHz.wisch).sBez = sTemp

            ' The width field at 47 and the field at 52 are both 5 characters; a blank field still
            ' stores Val of it and logs 8316 or 8313, with a second entry with first argument 4
            ' when xiProgramm is 1.
            ALLG_ByteInString(False, False, sTemp, 47, 5, byBuffer)
            SSHwisch(SSHz.wisch).breite = Val(sTemp)
            If sTemp <= Space(5) Then
                ALLG_FEHL_aufnehmen(2, 6001, 11, psProfNr, 8316, False)
                If xiProgramm = 1 Then
                    ALLG_FEHL_aufnehmen(4, 6001, 11, psProfNr, 8316, False)
                End If
            End If

            ALLG_ByteInString(False, False, sTemp, 52, 5, byBuffer)
            SSHwisch(SSHz.wisch).ebld = Val(sTemp)

            If sTemp <= Space(5) Then
                ALLG_FEHL_aufnehmen(2, 6001, 11, psProfNr, 8313, False)
                If xiProgramm = 1 Then
                    ALLG_FEHL_aufnehmen(4, 6001, 11, psProfNr, 8313, False)
                End If
            End If

            ALLG_ByteInString(sTemp, 57, 20, byBuffer)
            SSHwisch(SSHz.wisch).sArtNrEndkappe = sTemp
            '                                              Wirklich für die ES ? oder der Endhalter
            ALLG_ByteInString(False, False, sTemp, 77, 9, byBuffer)
            SSHwisch(SSHz.wisch).ePreisEndkappe = Val(sTemp)

            ALLG_ByteInString(sTemp, 86, 20, byBuffer)
            SSHwisch(SSHz.wisch).sArtNrEndhalter = sTemp
            '                                              Wirklich für die ES ? oder der Endhalter
            ALLG_ByteInString(False, False, sTemp, 106, 9, byBuffer)
            SSHwisch(SSHz.wisch).ePreisEndhalter = Val(sTemp)

            For iNeueWisch = 1 To 2
                ' The two masskorr values lie side by side, at 115 and 120 (115 + (2-1)*5) for the
                ' second.
                ALLG_ByteInString(False, False, sTemp, 115 + (iNeueWisch - 1) * 5, 5, byBuffer)
                SSHwisch(SSHz.wisch).masskorr(iNeueWisch) = Val(sTemp)
            Next iNeueWisch

            ALLG_ByteInString(sTemp, 125, 5, byBuffer)
            SSHwisch(SSHz.wisch).masskorrPf = sTemp

            ALLG_ByteInString(sTemp, 130, 6, byBuffer)
            ' Of the six characters read at 130, characters 1 to 3 go to sAktivEndkappe(1..3) and
            ' characters 4 to 6 to sAktivEndhalter(1..3).
            For iNeueWisch = 1 To 3
                SSHwisch(SSHz.wisch).sAktivEndkappe(iNeueWisch) = Mid(sTemp, iNeueWisch, 1)
                SSHwisch(SSHz.wisch).sAktivEndhalter(iNeueWisch) = Mid(sTemp, iNeueWisch + 3, 1)
            Next iNeueWisch

            '   Typtext druecken
            STDRU_Texte(1, 0, 215, psProfNr, String.Empty, SSHwisch(SSHz.wisch).sDruckText)

            STDH_Winkelschiene = 1000 + SSHz.wisch

        Else
            ' With bKeinFehlerBeiStatus4 set, status 4 returns 0 without logging; any other
            ' failure logs status+100, and a second entry only when xiProgramm is 1 and xbLesenPos
            ' is set.
            If gtSchalter.bKeinFehlerBeiStatus4 And iHeztgstatus = 4 Then
                csFehlerzeile = iHerefg
                Exit Function
            End If
            ALLG_FEHL_aufnehmen(2, 6001, 11, psProfNr, iHeztgstatus + 100, False)
            If xiProgramm = 1 And xbLesenPos Then
                ALLG_FEHL_aufnehmen(4, 6001, 11, psProfNr, iHeztgstatus + 100, False)
            End If
        End If

        csFehlerzeile = iHerefg
    End Function


    ''' <summary>
    ''' Gets the inset for field piIdx from EinstandFluegelGeaendert, or falls back to the stored
    ''' ebld of the field's SSHflga entry when that call returns False.
    ''' </summary>
    Function STDH_EinstandFluegel(ByVal piIdx As Integer) As Single
        '-----------------------------------------------------------------------------------------------
        'Bestimmung der Einstandsmaße der festen und beweglichen Fenster- und Türelemente
        '-----------------------------------------------------------------------------------------------
        Dim iHerefg As Integer
        Dim iSnr As Short
        Dim eEinstand As Single
        Dim sEcke As String
        Dim sEcke2 As String

        iHerefg = csFehlerzeile
        csFehlerzeile = 6030044

        '   Das ist systemabhängig
        If BSurfelds(BS1felds(piIdx).snr).snr > 1000 Then
            iSnr = BSurfelds(BS1felds(piIdx).snr).snr ' NEU
        Else
            iSnr = BS1bld(BSurfelds(BS1felds(piIdx).snr).snr).snr
        End If


        ' When the call returns True, the result is whatever it left in eEinstand.
        If Not EinstandFluegelGeaendert(7, "E", iSnr, BS1felds(piIdx).anfecke.ToString, BS1felds(piIdx).endecke.ToString, eEinstand, BS1fz.feldsupd, BS1feldsupd) Then
            'wenn sich nichts geändert hat, dann gebe alten Wert zurück 
            eEinstand = SSHflga(BS1felds(piIdx).iStdA).ebld
        End If


        STDH_EinstandFluegel = eEinstand

        csFehlerzeile = iHerefg


    End Function

    ''' <summary>
    ''' Same selection as STDH_EinstandFluegel, but the fallback is the estulp value of the SSHflga
    ''' entry.
    ''' </summary>
    Function STDH_EinstandStulp(ByVal piIdx As Short) As Single
        '-----------------------------------------------------------------------------------------------
        'Bestimmung der Einstandsmaße der Stulpe
        '-----------------------------------------------------------------------------------------------
        Dim iHerefg As Integer
        Dim iSnr As Short
        Dim eEinstand As Single
        Dim sEcke As String
        Dim sEcke2 As String

        iHerefg = csFehlerzeile
        csFehlerzeile = 6030046

        '   Das ist systemabhängig
        If BSurfelds(BS1felds(piIdx).snr).snr > 1000 Then
            iSnr = BSurfelds(BS1felds(piIdx).snr).snr ' NEU
        Else
            iSnr = BS1bld(BSurfelds(BS1felds(piIdx).snr).snr).snr
        End If


        ' Returning True keeps the eEinstand value from the call; False falls back to
        ' SSHflga(iStdA).estulp.
        If Not EinstandFluegelGeaendert(7, "E", iSnr, BS1felds(piIdx).anfecke.ToString, BS1felds(piIdx).endecke.ToString, eEinstand, BS1fz.feldsupd, BS1feldsupd) Then
            'wenn sich nichts geändert hat, dann gebe alten Wert zurück 
            eEinstand = SSHflga(BS1felds(piIdx).iStdA).estulp
        End If


        STDH_EinstandStulp = eEinstand

        csFehlerzeile = iHerefg

    End Function

End Module
