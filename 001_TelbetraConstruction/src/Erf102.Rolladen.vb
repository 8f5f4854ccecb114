' Reads fixed-length records from a shared byte buffer and turns them into glazing-update and
' roller-shutter data. Each Sub starts at offset ptPkopf.zeiger, copies ptVkopf.lgtyp bytes per
' record into a scratch array, deserializes that into a UM* structure and writes its fields into
' global BS* tables. After each record it moves zeiger forward by lgtyp, so the next reader
' continues where this one stopped. The glazing and connection readers loop over ptDkopf.anzahl
' records and append to their tables, while the general shutter reader handles one record into
' BSrollallg(1). Flag bits in piWas, iRolladenKz and gtDiAa(0).iFlag(17), plus override switches
' in gtDaten67.bErsetzeLieferArt, decide whether a value comes from the record, from CSaftmerk or
' from a reference table.
Imports Telbetra.Construction.Types
Imports Telbetra.Construction.Text
Partial Module Erf102


    ' Teil Erfassung
    '

    ' Daten lesen (Glasupdate) und auswerten 'MR 13.06.2006
    '-------------------------------------------------------
    Public Sub KDIP_fuelleGlasupd(ByVal piWas As Int16, ByRef pyPuffer() As Byte, ByRef ptDkopf As datenheader, _
                                  ByRef ptVkopf As variablenheader, ByRef ptPkopf As pufferheader)
        'MR 13.06.2006

        Const PROC_ID As Integer = 6017026 'MR 25.9.2006

        ' The caller's error marker is saved here and restored at the end, so while this Sub runs
        ' csFehlerzeile identifies it by PROC_ID.
        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = PROC_ID

        Dim j As Int16
        ' i is used first as the counter for the field-update search and later again to hold the
        ' decoded door-filling byte. The second use comes only after the search loop has finished.
        Dim i As Int16 ' Zaehler DiAaglasupd     '
        Dim DiAaGSize As Integer

        Dim bHatTuerFuellung As Boolean

        ' This is a one-element scratch array that holds the record currently being decoded. It is
        ' re-dimensioned and re-initialized for every record, so no field carries over from the
        ' previous one.
        Dim UMglasupd(0) As UMglasupdate ' Datensatzaufbau /Datenaustausch mit Uebermittlung       'MR 05.03.2007

        ' Chooses between the two door-filling tests further down. Wood and wood-aluminium check
        ' the frame flag kz, while all other materials check yWas of the general system entry.
        Dim bMaterialHolzAlu As Boolean

        ' Glasupdate
        '-----------
        Utility.Initialize(UMglasupd)

        ' MR 17.10.2007
        bMaterialHolzAlu = CSaftmerk.material.IsWoodOrWoodAluminum

        ' =========================================================================================================

        DiAaGSize = UMglasupd(0).SizeOf()                       'MR 05.03.2007

        '   =========================================================================================================

        For j = 1 To ptDkopf.anzahl
            ' MR 19.01.2007

            ReDim UMglasupd(0)
            ' Resets the scratch record before deserializing, so bytes beyond lgtyp start from
            ' their initialized state.
            Utility.Initialize(UMglasupd) ' MR 18.09.2007

            ' A VB array declared with upper bound DiAaGSize has DiAaGSize+1 bytes. If lgtyp is
            ' larger than that, Buffer.BlockCopy throws an ArgumentException. If lgtyp is smaller,
            ' the remaining bytes stay zero.
            Dim abBytes(DiAaGSize) As Byte                                  'MR 23.01.2007
            ' Copies exactly one record, starting at the current read offset, to index 0 of the
            ' scratch array.
            Buffer.BlockCopy(pyPuffer, ptPkopf.zeiger, abBytes, 0, ptVkopf.lgtyp) 'MR 11.09.2007 abBytes -> 0
            ' The extra parentheses make VB pass the array as an expression, so even a ByRef
            ' parameter cannot replace abBytes.
            UMglasupd(0).Deserialize((abBytes))                             'MR 05.03.2007
            ' BSz.glas is never reset here, so every call appends after the entries that already
            ' exist. With 3 entries and anzahl = 2, the new records land at indices 4 and 5.
            BSz.glas = BSz.glas + 1

            ' ReDim Preserve keeps the existing entries. BSglasupd, BSglas and BSglasK3Tec are
            ' grown together so that they share the same index BSz.glas.
            ReDim Preserve BSglasupd(BSz.glas)
            Utility.Initialize(BSglasupd)

            ReDim Preserve BSglas(BSz.glas)
            Utility.Initialize(BSglas)

            ReDim Preserve BSglasK3Tec(BSz.glas)
            Utility.Initialize(BSglasK3Tec)

            'neues Feldupdate anstossen ' MR 18.09.2007
            '-------------------------------------------
            BSglas(BSz.glas).kz = "F"c

            ' ebene and rang are the key used to match this glazing update against the field
            ' updates in BSfeldupd.
            BSglasupd(BSz.glas).ebene = StringTools.Chr(UMglasupd(0).ebene)
            BSglasupd(BSz.glas).rang = StringTools.Chr(UMglasupd(0).rang)

            ' =================================================================================================

            ' Verbreitern/E-Ausbreiterung (2) ' MR 17.10.2007
            ' Bemerkung: Pruefung auf relevante Feldupdates 
            '-----------------------------------------------------------------------------------------------

            'MR 19.09.2007
            bHatTuerFuellung = False


            ' Bei Holz und Holz-Aluminium: Feldtypwechsel (F-->E) 
            '-----------------------------------------------------------------------------------------------

            For i = 1 To BSz.feldupd
                ' Only the first BSfeldupd entry whose ebene and rang both match decides the
                ' result. Every path inside this If leaves the loop, whether or not door filling
                ' is detected.
                If (BSglasupd(BSz.glas).ebene = BSfeldupd(i).ebene And _
                    BSglasupd(BSz.glas).rang = BSfeldupd(i).rang) Then

                    ' A system pointer of 0 or less means there is nothing to look up, so
                    ' bHatTuerFuellung stays False.
                    If BSfeldupd(i).sysptr(1) <= 0 Then Exit For

                    ' Worked example: with wood material and SSHflgs(sysptr(1)).kz = "F", the
                    ' record is marked as door filling. With kz = "E", the loop exits and the flag
                    ' stays False.
                    If bMaterialHolzAlu Then
                        If SSHflgs(BSfeldupd(i).sysptr(1)).kz <> "F" Then Exit For
                        bHatTuerFuellung = True                 'Bei Woodaluminum/Holz wird aufgrund der Holz- und Alurahmen das Feld F nicht ber&uumlck
                        Exit For
                    Else
                        ' For other materials the check goes two levels deep. The field system
                        ' entry SSKfsysv gives iPtrAllg, which selects the general entry SSKfsysa.
                        ' Only yWas = 3 counts as door filling.
                        If SSKfsysa(SSKfsysv(BSfeldupd(i).sysptr(1)).iPtrAllg).yWas <> 3 Then Exit For
                        bHatTuerFuellung = True
                        Exit For
                    End If

                End If
            Next

            ' Daten Feldupdate (Set)
            BSglasupd(BSz.glas).gnr = ByteBuffer.ToInt16(UMglasupd(0).gnr.y)                                'MR 05.03.2007

            ' kz is set to a single NUL character, which is not read from the record.
            BSglasupd(BSz.glas).kz = StringTools.Chr(0)

            ' Pruefung Feldtyp (Name) 
            ' -------------------------------------------------------------------------------------------------        
            If (piWas And 4) > 0 Then
                ' When bit 4 of piWas is set, the type pointer is derived locally instead of read.
                ' Door filling gives 3, otherwise a glass number above 10000 gives 2, and anything
                ' else gives 1. For example, gnr = 10500 without door filling gives fuptr = 2,
                ' while gnr = 10000 gives 1.
                If bHatTuerFuellung Then
                    BSglasupd(BSz.glas).fuptr = 3
                ElseIf BSglasupd(BSz.glas).gnr > 10000 Then
                    BSglasupd(BSz.glas).fuptr = 2
                Else
                    BSglasupd(BSz.glas).fuptr = 1
                End If
                ' In this branch the sketch count and the stored door-filling flag are both reset.
                ' The local bHatTuerFuellung is still used below to choose the delivery-type
                ' indices.
                BSglasupd(BSz.glas).iSkizzen = 0
                BSglasupd(BSz.glas).bHatTuerFuellung = False
            Else
                ' Without bit 4 of piWas, the pointer is taken from the record and then passed to
                ' KDIP_Fuptr_Anpassen.
                BSglasupd(BSz.glas).fuptr = ByteBuffer.ToInt16(UMglasupd(0).fuptr.y)                        'MR 05.03.2007
                Call KDIP_Fuptr_Anpassen(BSglasupd(BSz.glas).fuptr)                                         'KP 25.10.2016
                i = ALLG_ByteInInteger(1, UMglasupd(0).bHatTuerFuellung.y) 'MR 09.12.2006 Umbenannt von bHatFeldupdate
                ' Only a decoded value of exactly 1 counts as True. Every other byte value,
                ' including 0, gives False.
                If i = 1 Then
                    BSglasupd(BSz.glas).bHatTuerFuellung = True
                Else
                    BSglasupd(BSz.glas).bHatTuerFuellung = False
                End If
                BSglasupd(BSz.glas).iSkizzen = ByteBuffer.ToInt16(UMglasupd(0).iSkizzen.y)                  'MR 05.03.2007& MR 06.02.2007
            End If

            ' Pruefung LieferartTuerfuellung / LieferartGlas
            ' -------------------------------------------------------------------------------------------------        
            '
            If bHatTuerFuellung Then

                '---
                If gtDaten67.bErsetzeLieferArt(12) Then
                    ' The delivery-type slot is chosen by the locally detected door filling. Door
                    ' filling uses slots 12 (pane) and 13 (Gll); otherwise slots 3 and 4 are used.
                    ' Each slot takes CSaftmerk.iLieferArt when its bErsetzeLieferArt switch is
                    ' set, and the record's byte otherwise.
                    BSglasupd(BSz.glas).iLieferArt = CSaftmerk.iLieferArt(12)
                Else
                    BSglasupd(BSz.glas).iLieferArt = ALLG_ByteInInteger(1, UMglasupd(0).iLieferArt.y)             'MR 05.03.2007
                End If

                If gtDaten67.bErsetzeLieferArt(13) Then
                    BSglasupd(BSz.glas).iLieferArtGll = CSaftmerk.iLieferArt(13)
                Else
                    BSglasupd(BSz.glas).iLieferArtGll = ALLG_ByteInInteger(1, UMglasupd(0).iLieferArtGll.y)       'MR 05.03.2007
                End If

            Else

                If gtDaten67.bErsetzeLieferArt(3) Then
                    BSglasupd(BSz.glas).iLieferArt = CSaftmerk.iLieferArt(3)
                Else
                    BSglasupd(BSz.glas).iLieferArt = ALLG_ByteInInteger(1, UMglasupd(0).iLieferArt.y) 'MR 05.03.2007
                End If

                If gtDaten67.bErsetzeLieferArt(4) Then
                    BSglasupd(BSz.glas).iLieferArtGll = CSaftmerk.iLieferArt(4)
                Else
                    BSglasupd(BSz.glas).iLieferArtGll = ALLG_ByteInInteger(1, UMglasupd(0).iLieferArtGll.y)       'MR 05.03.2007
                End If

            End If


            ' =================================================================================================        
            ptPkopf.zeiger = ptPkopf.zeiger + ptVkopf.lgtyp
        Next

        ' Restores the marker saved on entry. This runs only after all records have been read and
        ' zeiger has been advanced past them.
        csFehlerzeile = iFehlerzeileAlt
    End Sub


    ' Daten lesen (Rolladen Allgemein) und auswerten 'AH 06.11.2003
    '---------------------------------------------------------------
    Public Sub KDIP_fuelleRolladenAllgemein(ByRef pyPuffer() As Byte, ByRef ptDkopf As datenheader, _
                                            ByRef ptVkopf As variablenheader, ByRef ptPkopf As pufferheader)
        'MR 13.06.2006

        Const PROC_ID As Integer = 6017028 'MR 25.9.2006

        ' Same error-marker pattern as above, with this Sub's own PROC_ID.
        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = PROC_ID

        Dim uDIAaMerkmale(0) As UMrolladenallgemein

        Dim bPruefKast As Boolean
        Dim i As Int16
        Dim eGurthoehe As Single
        Dim sKastenBez As String = String.Empty
        Dim swerk1 As String = String.Empty

        Utility.Initialize(uDIAaMerkmale)

        'neue Umbauten 'MR 23.05.2006
        '--------------------------------
        Dim abBytes(uDIAaMerkmale(0).SizeOf) As Byte            'MR 23.01.2007
        ' This Sub reads a single record, not ptDkopf.anzahl records. zeiger is advanced once, at
        ' the end.
        Buffer.BlockCopy(pyPuffer, ptPkopf.zeiger, abBytes, 0, ptVkopf.lgtyp) 'MR 11.09.2007 abBytes -> 0
        uDIAaMerkmale(0).Deserialize((abBytes))                 'MR 05.03.2007

        'Rolladen Kennzeichen
        BSrollallg(1).iRolladenKz = ByteBuffer.ToInt16(uDIAaMerkmale(0).iRolladenKz.y)          'MR 05.03.2007
        '------------------------
        'Rolladensystem'AH 11.11.2003 pr&uuml;fung auf rechtc HGL
        ALLG_ByteInString(swerk1, 0, 0, umaftmerk.sRolladensystem.y) 'allbucc ersetzt durch ALLG_ByteInString AH 17.01.2006
        ' The system name is taken from umaftmerk, not from the record just deserialized. The Erw
        ' field is then applied to the same swerk1.
        ALLG_ByteInString(True, True, swerk1, 0, 0, umaftmerk.sRolladensystemErw.y)      ''MR 05.03.2007
        ' bPruefKast is tested right after this call. It is reused for the box and armour checks,
        ' and each of those tests follows its own KDIP_DiAa_* call.
        Call KDIP_DiAa_RolladenSystem(swerk1, bPruefKast) 'c+c mr

        ' iRolladenKz is a bit set. The bits used here are 1 (system), 2 (box system), 4 (box), 8
        ' (armour), 128 (measure basis), 256 (Lichte Rahmen), 2048 (Einstandskasten) and 16384
        ' (box reference). For example, 2053 = 2048 + 4 + 1.
        If (BSrollallg(1).iRolladenKz And 1) > 0 And bPruefKast Then
            'MR 10.03.2009 Vor Standardausstattung BohrbildClip und RolladensystemVariante
            CSaftmerk.iPtrRolladensystem = STDRV_Rolladensystem(1, swerk1)
            ' The top and bottom connection pointers are resolved only when the system lookup
            ' succeeded, and bit 1 of iVorhAnbaute is set in the same case.
            If CSaftmerk.iPtrRolladensystem > 0 Then
                gtDaten67.iVorhAnbaute = gtDaten67.iVorhAnbaute Or 1
                'MR 29.01.2009
                CSaftmerk.iPtrAnsOben = STDRV_RolladenAnschlussOben(CSaftmerk.rollanoben.Value, False)
                CSaftmerk.iPtrAnsUnten = STDRV_RolladenAnschlussUnten(CSaftmerk.rollanunten.Value, False)

            End If
        End If

        'Rolladenkasten 'AH 11.11.2003 pr&uuml;fung auf rechtc HGL
        ALLG_ByteInString(swerk1, 0, 0, uDIAaMerkmale(0).sKastenSystem.y) 'allbucc ersetzt durch ALLG_ByteInString AH 17.01.2006
        ALLG_ByteInString(True, True, swerk1, 0, 0, uDIAaMerkmale(0).sKastenSystemErw.y) 'allbucc ersetzt durch ALLG_ByteInString AH 17.01.2006
        ' bPruefKast now reflects the box-system check, no longer the system check.
        Call KDIP_DiAa_KastenSystem(swerk1, bPruefKast) 'c+c mr

        ' Either bit 2 or a positive box-system check is enough to enter this block.
        If ((BSrollallg(1).iRolladenKz And 2) > 0 Or bPruefKast) Then 'durch den Saft k&oumlnnen auch Varianten ohne Kasten vorgegeben sein 'MR 06.11.2007
            ' An empty or all-space name, or an unresolved shutter system, clears both box
            ' pointers and the box count. CSaftmerk.iPtrRolladensystem therefore has to be
            ' resolved before this point.
            If swerk1 <= Space(Len(swerk1)) Or CSaftmerk.iPtrRolladensystem = 0 Then
                BSrollallg(1).iPtrKastenSystem = 0
                BSrollallg(1).iPtrKasten = 0
                SRSz.iKasten = 0
            Else
                Call STDRV_Kastensystem(False, swerk1, "X", True, False, True, False, 0)
            End If
        End If

        'BSrollallg(1).iLieferArtKasten 'BL 23.12.2007
        ' Saft &uumlberschreibt die Parameterdatei
        If gtDaten67.bErsetzeLieferArt(8) Then
            ' The record's box delivery type is used only when no override is set for slot 8 and
            ' bit 4 is set. In every other case the value comes from CSaftmerk.iLieferArt(8).
            BSrollallg(1).iLieferArtKasten = CSaftmerk.iLieferArt(8)
        Else
            If (BSrollallg(1).iRolladenKz And 4) = 0 Then
                BSrollallg(1).iLieferArtKasten = CSaftmerk.iLieferArt(8)
            Else
                BSrollallg(1).iLieferArtKasten = ALLG_ByteInInteger(1, uDIAaMerkmale(0).iLieferArtKasten.y) 'MR 05.03.2007
            End If
        End If

        ' With bit 16384 already set by the caller's data, the box reference is copied from the
        ' record here. It may be copied again below when no roller shutter is ordered.
        If (BSrollallg(1).iRolladenKz And 16384) > 0 Then BSrollallg(1).sKastenBezug = StringTools.Chr(uDIAaMerkmale(0).sKastenBezug)

        If (BSrollallg(1).iRolladenKz And 4) > 0 Then
            ' ---
            ALLG_ByteInString(swerk1, 0, 0, uDIAaMerkmale(0).sKasten.y)      'MR 05.03.2007 'allbucc ersetzt durch ALLG_ByteInString AH 17.01.2006
            ALLG_ByteInString(True, True, swerk1, 0, 0, uDIAaMerkmale(0).sKastenErw.y)   'MR 05.03.2007
            sKastenBez = RTrim(swerk1)
            ' The name is right-trimmed first. A name that is empty after trimming, or a missing
            ' shutter system, means no box.
            If sKastenBez <= Space(Len(sKastenBez)) Or CSaftmerk.iPtrRolladensystem = 0 Then
                BSrollallg(1).iPtrKasten = 0
            Else

                ' This is a linear search over the box reference table, comparing right-trimmed
                ' names, and the first match wins. If nothing matches, iPtrKasten keeps its
                ' earlier value.
                For i = 1 To SRSz.iKasten
                    If RTrim(SRSkasten(i).sKbez) = sKastenBez Then
                        BSrollallg(1).iPtrKasten = i
                        Exit For
                    End If
                Next
                ' The error is recorded only when iPtrKasten is still 0 after the search. If it
                ' was already set by an earlier step, no error is recorded.
                If BSrollallg(1).iPtrKasten = 0 Then
                    'hh-20040122-FG-Pruefung Referenzdateien
                    Call ALLG_FEHL_aufnehmen(2, 1026, 18, sKastenBez, 104, False) 'AH 13.09.2013
                    ' In addition to the level-2 entry, a level-4 entry is recorded when
                    ' xiProgramm is 1 and position reading is active.
                    If xiProgramm = 1 And xbLesenPos = True Then
                        ' Fehler aufnehmen
                        Call ALLG_FEHL_aufnehmen(4, 1026, 18, sKastenBez, 104, False) 'AH 13.09.2013
                        '   --> viele Rolladenkästen
                    End If
                End If
            End If
            ' The record's correction array is zero-based, while BSrollallg's array is one-based.
            ' Record index 0 goes to slot 1 and index 1 goes to slot 2.
            BSrollallg(1).eKastenKorr(1) = ByteBuffer.ToSingle(uDIAaMerkmale(0).eKastenKorr(0).y)                 'MR 05.03.2007
            BSrollallg(1).eKastenKorr(2) = ByteBuffer.ToSingle(uDIAaMerkmale(0).eKastenKorr(1).y)                 'MR 05.03.2007
            ' MR 04.03.2004 Kastenabbldg. aus alter RO. vom Saft wenn RO nicht bestellt
            If CSaftmerk.iEkV(2) = 0 Then
                BSrollallg(1).sKastenBezug = StringTools.Chr(uDIAaMerkmale(0).sKastenBezug)
                ' Setting bit 16384 here marks the box reference as active for later readers of
                ' iRolladenKz.
                BSrollallg(1).iRolladenKz = BSrollallg(1).iRolladenKz Or 16384 'BL 07.03.2008 KastenBezug aktivieren   
            End If
        End If

        'Panzerrahmen
        ALLG_ByteInString(swerk1, 0, 0, uDIAaMerkmale(0).sPanzerSystem.y)  'MR 05.03.2007 'allbucc ersetzt durch ALLG_ByteInString AH 17.01.2006
        ALLG_ByteInString(True, True, swerk1, 0, 0, uDIAaMerkmale(0).sPanzerSystemErw.y)  'MR 05.03.2007 'allbucc ersetzt durch ALLG_ByteInString AH 17.01.2006
        Call KDIP_DiAa_PanzerSystem(swerk1, bPruefKast) 'c+c mr

        ' Same pattern as the box system: bit 8 or a positive armour check enters the block.
        If ((BSrollallg(1).iRolladenKz And 8) > 0) Or bPruefKast Then  'durch den Saft k&oumlnnen auch Varianten ohne Panzer sein 'MR 06.11.2007
            ' An empty name or a missing shutter system clears the armour pointer. Otherwise
            ' STDRV_Panzersystem resolves it.
            If swerk1 <= Space(Len(swerk1)) Or CSaftmerk.iPtrRolladensystem = 0 Then
                BSrollallg(1).iPtrPanzerSystem = 0
            Else
                Call STDRV_Panzersystem(False, swerk1, "X", False, True, False, 0)
            End If
        End If

        'Einstandskasten
        ' MR 29.12.2003 siehe auch at701(KASTEN)
        If (BSrollallg(1).iRolladenKz And 2048) > 0 Then

            ' ---
            ALLG_ByteInString(swerk1, 0, 0, uDIAaMerkmale(0).sEinstKasten.y) 'allbucc ersetzt durch ALLG_ByteInString AH 17.01.2006
            ALLG_ByteInString(True, True, swerk1, 0, 0, uDIAaMerkmale(0).sEinstKastenErw.y) 'allbucc ersetzt durch ALLG_ByteInString AH 17.01.2006
            sKastenBez = RTrim(swerk1)

            ' A missing name or system removes bit 2048 again with And Not, and zeroes the
            ' Einstand pointer and size. For example, 2053 becomes 5.
            If sKastenBez <= Space(Len(sKastenBez)) Or CSaftmerk.iPtrRolladensystem = 0 Then
                BSrollallg(1).iRolladenKz = BSrollallg(1).iRolladenKz And Not 2048
                BSrollallg(1).iEinstPtrKasten = 0
                BSrollallg(1).eEinstandKasten = 0
            Else

                ' Pointer and size are set together, and only on a name match. If nothing matches,
                ' both keep their earlier values and no error is recorded.
                For i = 1 To SRSz.iKasten
                    If RTrim(SRSkasten(i).sKbez) = sKastenBez Then
                        BSrollallg(1).iEinstPtrKasten = i
                        BSrollallg(1).eEinstandKasten = ByteBuffer.ToSingle(uDIAaMerkmale(0).eEinstandKasten.y) 'MR 05.03.2007
                        Exit For
                    End If
                Next

            End If

        End If

        ' The operating system is re-resolved only when a roller-shutter change is flagged and a
        ' shutter system exists.
        If CSaftmerk.bRolladenAenderung <> 0 And CSaftmerk.iPtrRolladensystem > 0 Then
            ALLG_ByteInString(swerk1, 0, 0, uDIAaMerkmale(0).sBediensystem.y) 'allbucc ersetzt durch ALLG_ByteInString AH 17.01.2006
            ALLG_ByteInString(True, True, swerk1, 0, 0, uDIAaMerkmale(0).sBediensystemErw.y)
            BSrollallg(1).iPtrBedienSystem = STDRV_Bediensystem(False, swerk1, False, True, False) 'c+c mr
        End If

        Dim iBedienSeite As Int16 'c+c mr
        iBedienSeite = ByteBuffer.ToInt16(uDIAaMerkmale(0).iBedienSeite.y) 'MR 05.03.2007
        ' A record value of 0 or less leaves the current operating side unchanged, even when a
        ' change is flagged.
        If CSaftmerk.bRolladenAenderung <> 0 And iBedienSeite > 0 Then
            BSrollallg(1).iBedienSeite = iBedienSeite
        End If

        'Gurth&oumlhe
        eGurthoehe = ByteBuffer.ToSingle(uDIAaMerkmale(0).eGurthoehe.y) 'MR 05.03.2007
        ' The same rule applies to the strap height: only a positive value with a flagged change
        ' overwrites it.
        If CSaftmerk.bRolladenAenderung <> 0 And eGurthoehe > 0 Then
            BSrollallg(1).eGurthoehe = eGurthoehe
        End If

        If (BSrollallg(1).iRolladenKz And 128) > 0 Then
            ' The measure basis and Lichte Rahmen values come from umaftmerk, not from this
            ' record. Bits 128 and 256 only decide whether they are copied.
            CSaftmerk.sRolladenMassBasis = StringTools.Chr(umaftmerk.sRolladenMassBasis)
        End If

        If (BSrollallg(1).iRolladenKz And 256) > 0 Then
            CSaftmerk.eLichteRahmen = ByteBuffer.ToSingle(umaftmerk.eLichteRahmen.y) 'MR 05.03.2007
        End If
        ' Advances the shared read offset by one record length, so the next reader starts at the
        ' following record.
        ptPkopf.zeiger = ptPkopf.zeiger + ptVkopf.lgtyp
        '====================================================================

        csFehlerzeile = iFehlerzeileAlt
    End Sub


    ' Daten lesen (Rolladen Anschluss Oben) und auswerten 'AH 06.11.2003
    '-------------------------------------------------------------------
    Public Sub KDIP_fuelleRolladenAnsOben(ByRef pyPuffer() As Byte, ByRef ptDkopf As datenheader, _
                                          ByRef ptVkopf As variablenheader, ByRef ptPkopf As pufferheader)
        'MR 13.06.2006

        Const PROC_ID As Integer = 6017030 'MR 25.9.2006

        ' Same error-marker pattern as above, with this Sub's own PROC_ID.
        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = PROC_ID

        Dim j As Int16
        Dim bPruefKast As Boolean
        Dim DiAaaoSize As Integer
        Dim swerk1 As String = String.Empty

        Dim uDIAaAnschlussO(0) As UMrolladenansoben

        Utility.Initialize(uDIAaAnschlussO)
        DiAaaoSize = uDIAaAnschlussO(0).SizeOf

        '***************************************************************************

        For j = 1 To ptDkopf.anzahl
            '----------------------------------------
            ReDim uDIAaAnschlussO(0)
            Utility.Initialize(uDIAaAnschlussO)
            Dim abBytes(DiAaaoSize) As Byte                         'MR 23.01.2007
            Buffer.BlockCopy(pyPuffer, ptPkopf.zeiger, abBytes, 0, ptVkopf.lgtyp) 'MR 11.09.2007
            uDIAaAnschlussO(0).Deserialize((abBytes))               'MR 05.03.2007

            ' iAnzAnsO is not reset here. Each call appends after the top connections already
            ' stored, and ReDim Preserve keeps those entries.
            BSrollz(1).iAnzAnsO = BSrollz(1).iAnzAnsO + 1
            ReDim Preserve BSrollansO(BSrollz(1).iAnzAnsO)
            Call Utility.Initialize(BSrollansO)

            'Ranschluss (Oben)
            ALLG_ByteInString(swerk1, 0, 0, uDIAaAnschlussO(0).sAnsOben.y)  'MR 05.03.2007 AH 17.01.2006 allbucc ersetzt durch ALLG_ByteInString
            ALLG_ByteInString(True, True, swerk1, 0, 0, uDIAaAnschlussO(0).sAnsObenErw.y)  'MR 05.03.2007 AH 17.01.2006 allbucc ersetzt durch ALLG_ByteInString
            ' bPruefKast is filled by this call but does not affect the pointer lookup below.
            Call KDIP_DiAa_AnsOben(swerk1, bPruefKast) 'c+c mr

            'MR 09.12.2008 Vorhandene Anschlussart -> Umstellung auf Standardausstattung
            BSrollansO(BSrollz(1).iAnzAnsO).iPtrAnsOben = STDRV_RolladenAnschlussOben(swerk1, True)

            'Zwischengr&ouml&szlig 'BL 16.05.2006
            BSrollansO(BSrollz(1).iAnzAnsO).iZwNr = ByteBuffer.ToInt16(uDIAaAnschlussO(0).iZwNr.y) 'MR 05.03.2007

            'Formeln F&uuml&rkantholzAnschl&usseKasten
            If (gtDiAa(0).iFlag(17) And 128) > 0 Then                           'Formeln (DiAa) aus Parameter AH 11.02.2005
                ' Bit 128 of iFlag(17) takes the guide, flutter and roll-off formulas and
                ' corrections from the SRSoben reference entry at the resolved pointer. Otherwise
                ' all six values are read from the record.
                BSrollansO(BSrollz(1).iAnzAnsO).sFormel = SRSoben(BSrollansO(BSrollz(1).iAnzAnsO).iPtrAnsOben).sFuehrMass
                BSrollansO(BSrollz(1).iAnzAnsO).eKorrektur = SRSoben(BSrollansO(BSrollz(1).iAnzAnsO).iPtrAnsOben).eFuehrMass
                BSrollansO(BSrollz(1).iAnzAnsO).sFormelFl = SRSoben(BSrollansO(BSrollz(1).iAnzAnsO).iPtrAnsOben).sFlatterMass
                BSrollansO(BSrollz(1).iAnzAnsO).eKorrFl = SRSoben(BSrollansO(BSrollz(1).iAnzAnsO).iPtrAnsOben).eFlatterMass
                BSrollansO(BSrollz(1).iAnzAnsO).sFormelAb = SRSoben(BSrollansO(BSrollz(1).iAnzAnsO).iPtrAnsOben).sAbrollMass
                BSrollansO(BSrollz(1).iAnzAnsO).eKorrAb = SRSoben(BSrollansO(BSrollz(1).iAnzAnsO).iPtrAnsOben).eAbrollMass
            Else
                BSrollansO(BSrollz(1).iAnzAnsO).sFormel = StringTools.Chr(uDIAaAnschlussO(0).sFormel)
                BSrollansO(BSrollz(1).iAnzAnsO).eKorrektur = ByteBuffer.ToSingle(uDIAaAnschlussO(0).eKorrektur.y) 'MR 05.03.2007
                BSrollansO(BSrollz(1).iAnzAnsO).sFormelFl = StringTools.Chr(uDIAaAnschlussO(0).sFormelFl)
                BSrollansO(BSrollz(1).iAnzAnsO).eKorrFl = ByteBuffer.ToSingle(uDIAaAnschlussO(0).eKorrFl.y) 'MR 05.03.2007
                BSrollansO(BSrollz(1).iAnzAnsO).sFormelAb = StringTools.Chr(uDIAaAnschlussO(0).sFormelAb)
                BSrollansO(BSrollz(1).iAnzAnsO).eKorrAb = ByteBuffer.ToSingle(uDIAaAnschlussO(0).eKorrAb.y) 'MR 05.03.2007
            End If
            ' The offset advances by lgtyp per record, so after the loop it sits anzahl × lgtyp
            ' bytes further on.
            ptPkopf.zeiger = ptPkopf.zeiger + ptVkopf.lgtyp
        Next

        csFehlerzeile = iFehlerzeileAlt
    End Sub


    ' Daten lesen (Rolladen Anschluss Unten) und auswerten 'AH 06.11.2003
    '---------------------------------------------------------------------
    Public Sub KDIP_fuelleRolladenAnsUnten(ByRef pyPuffer() As Byte, ByRef ptDkopf As datenheader, _
                                           ByRef ptVkopf As variablenheader, ByRef ptPkopf As pufferheader)
        'MR 13.06.2006

        Const PROC_ID As Integer = 6017032 'MR 25.9.2006

        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = PROC_ID

        Dim j As Int16
        Dim bPruefKast As Boolean
        Dim DiAaauSize As Integer
        Dim swerk1 As String = String.Empty

        Dim uDIAaAnschlussU(0) As UMrolladenansunten

        Utility.Initialize(uDIAaAnschlussU)
        DiAaauSize = uDIAaAnschlussU(0).SizeOf

        '***************************************************************************

        For j = 1 To ptDkopf.anzahl
            '----------------------------------------
            ReDim uDIAaAnschlussU(0)
            Utility.Initialize(uDIAaAnschlussU) 'MR 18.09.2007 

            Dim abBytes(DiAaauSize) As Byte                         'MR 23.01.2007
            Buffer.BlockCopy(pyPuffer, ptPkopf.zeiger, abBytes, 0, ptVkopf.lgtyp) 'MR 11.09.2007
            uDIAaAnschlussU(0).Deserialize((abBytes))               'MR 05.03.2007

            ' Like the top connections, the bottom connections accumulate across calls in
            ' BSrollansU, with iAnzAnsU as the count.
            BSrollz(1).iAnzAnsU = BSrollz(1).iAnzAnsU + 1
            ReDim Preserve BSrollansU(BSrollz(1).iAnzAnsU)
            Call Utility.Initialize(BSrollansU)

            ' Ranschluss (Unten)
            ALLG_ByteInString(swerk1, 0, 0, uDIAaAnschlussU(0).sAnsUnten.y) 'MR 05.03.2007 AH 17.01.2006 allbucc ersetzt durch ALLG_ByteInString
            ALLG_ByteInString(True, True, swerk1, 0, 0, uDIAaAnschlussU(0).sAnsUntenErw.y) 'MR 05.03.2007 AH 17.01.2006 allbucc ersetzt durch ALLG_ByteInString
            Call KDIP_DiAa_AnsUnten(swerk1, bPruefKast) 'c+c mr
            ' The bottom connection pointer is resolved from the combined name using the same flag
            ' value True as the top connections.
            BSrollansU(BSrollz(1).iAnzAnsU).iPtrAnsUnten = STDRV_RolladenAnschlussUnten(swerk1, True)

            'Zwischengr&ouml&szlig 'BLy 18.05.2006
            BSrollansU(BSrollz(1).iAnzAnsU).iZwNr = ByteBuffer.ToInt16(uDIAaAnschlussU(0).iZwNr.y) 'MR 05.03.2007

            ' Formeln F&uuml&rkantholzAnschl&usseGurt
            If (gtDiAa(0).iFlag(17) And 256) > 0 Then                           'Formeln (DiAa) aus Parameter AH 11.02.2005
                ' Bit 256 of iFlag(17) takes the formula, correction and cutting angle from the
                ' SRSunten reference entry. Otherwise all three are read from the record.
                BSrollansU(BSrollz(1).iAnzAnsU).sFormel = SRSunten(BSrollansU(BSrollz(1).iAnzAnsU).iPtrAnsUnten).sFuehrMass
                BSrollansU(BSrollz(1).iAnzAnsU).eKorrektur = SRSunten(BSrollansU(BSrollz(1).iAnzAnsU).iPtrAnsUnten).eFuehrMass
                BSrollansU(BSrollz(1).iAnzAnsU).eSchnittwink = SRSunten(BSrollansU(BSrollz(1).iAnzAnsU).iPtrAnsUnten).eSchnittwinkel

            Else
                BSrollansU(BSrollz(1).iAnzAnsU).sFormel = StringTools.Chr(uDIAaAnschlussU(0).sFormel)
                BSrollansU(BSrollz(1).iAnzAnsU).eKorrektur = ByteBuffer.ToSingle(uDIAaAnschlussU(0).eKorrektur.y) 'MR 05.03.2007
                BSrollansU(BSrollz(1).iAnzAnsU).eSchnittwink = ByteBuffer.ToSingle(uDIAaAnschlussU(0).eSchnittwink.y) 'MR 05.03.2007
            End If
            ' Moves the shared offset past this record before the next iteration deserializes the
            ' following one.
            ptPkopf.zeiger = ptPkopf.zeiger + ptVkopf.lgtyp
        Next

        csFehlerzeile = iFehlerzeileAlt
    End Sub

End Module
