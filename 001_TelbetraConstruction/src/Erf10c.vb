' Converts fixed-length binary records from a shared byte buffer into the global tables BSfeldupd
' and BSsprbenutzer, and resolves the keys they carry into table indices. KDIP_fuelleFeldupd and
' KDIP_fuelleSprosse each loop ptDkopf.anzahl times. On each pass they copy ptVkopf.lgtyp bytes
' starting at ptPkopf.zeiger, deserialize the copy, append one entry and advance zeiger. The
' pointer functions KDIP_zeigerFlgsystem, KDIP_zeigerProfil and KDIP_zeigerVerbindung turn key
' strings into indices. They choose between the STDH_/SSH tables and the STDK_/SSK tables by
' material and pass number. Every routine saves csFehlerzeile, sets its own klModulID-based ID and
' restores the saved value when it finishes. The routines also share xsAllgVerw, which is set to
' "OM" around some KDIP_zeigerFlgsystem calls, and the module field aa, which carries an index
' from one record to a later one.
Imports Telbetra.Construction.Types
Imports Telbetra.Construction.Text.StringTools

Public Module Erf10c
    Const klModul As Short = 6251
    ''' <summary>
    ''' Each routine derives its ID from this base plus its own offset. For example, 6251000 + 2 =
    ''' 6251002 for KDIP_fuelleFeldupd and 6251000 + 10 = 6251010 for KDIP_zeigerVerbindung.
    ''' </summary>
    Const klModulID As Integer = 6251000

    ''' <summary>
    ''' Module-level, so it keeps its value between calls of KDIP_fuelleSprosse. It is set to the
    ''' BSsprbenutzer index of a record whose typeingabe is 701. It is cleared back to 0 as soon as
    ''' a later record resolves a positive variant and copies that variant's type into the
    ''' remembered record's mitfeld.
    ''' </summary>
    Dim aa As Short


    ''' <summary>
    ''' Appends one BSfeldupd entry per record. Bit 4 of piWas decides two things: whether fuptr
    ''' values are taken from the record or fixed to 1/2/3, and whether matched replacement rules
    ''' mark the entry by setting bit 128 of kzstulp. ptPkopf is ByRef, so on return the caller's
    ''' zeiger points just past the last record read.
    ''' </summary>
    Public Sub KDIP_fuelleFeldupd(ByVal piWas As Short, _
                                  ByRef pyPuffer() As Byte, _
                                  ByRef ptDkopf As datenheader, _
                                  ByRef ptVkopf As variablenheader, _
                                  ByRef ptPkopf As pufferheader)

        ' The caller's error-line ID is kept here and written back at the end of the sub. An
        ' exception leaves this routine's ID in csFehlerzeile.
        Dim iReturnID As Integer = csFehlerzeile
        Dim impos As Short
        Dim im2 As Short
        Dim iNrER As Short
        Dim ln As Integer
        Dim bSprossenLeisteHolz As Boolean
        Dim bMerkeStulp As Boolean
        Dim bPreisSeitenstulp As Boolean
        Dim avon1 As String = String.Empty
        Dim avon2 As String = String.Empty
        Dim anach As String = String.Empty
        Dim skey As String = String.Empty

        Const klFunktion As String = "KDIP_fuelleFeldupd"
        Const klFunktionID As Integer = klModulID + 002

        csFehlerzeile = klFunktionID

        ' A one-element array is used because Utility.Initialize and ReDim work on arrays. Element
        ' 0 is the only record buffer.
        Dim tUMfeldupd(0) As UMfeldupdate

        Utility.Initialize(tUMfeldupd)

        bSprossenLeisteHolz = False
        ' The result is passed as pbHolz to every KDIP_zeigerFlgsystem call below. It selects the
        ' STDH_flgsystemlesen lookup, so the index returned refers to SSHflgs.
        If CSaftmerk.material.IsWoodOrWoodAluminum Then
            bSprossenLeisteHolz = True
        End If

        ' yByteArray is declared with upper bound ln, so it has ln + 1 bytes. BlockCopy throws
        ' unless lgtyp fits in it and the source holds lgtyp bytes from zeiger onward.
        ln = tUMfeldupd(0).SizeOf
        For impos = 1 To ptDkopf.anzahl

            ' Each record starts from a freshly initialized structure before its bytes are
            ' deserialized into it.
            ReDim tUMfeldupd(0)
            Utility.Initialize(tUMfeldupd)

            Dim yByteArray(ln) As Byte
            System.Buffer.BlockCopy(pyPuffer, ptPkopf.zeiger, yByteArray, 0, ptVkopf.lgtyp)
            tUMfeldupd(0).Deserialize(yByteArray)

            ' BSz.feldupd is both the count and the index of the newest entry. Entries are used
            ' from index 1, so the first record lands at 1 when the table starts empty.
            BSz.feldupd = BSz.feldupd + 1
            ReDim Preserve BSfeldupd(BSz.feldupd)
            Utility.Initialize(BSfeldupd)

            ' Only the bytes for 'E' and 'Z' are recoded, to 1 and 2. Any other byte passes
            ' through unchanged before Chr stores it as a character. For example, byte 69 ('E') is
            ' stored as Chr(1) and byte 65 stays "A".
            Select Case Chr(tUMfeldupd(0).kzstulp)
                Case "E"
                    tUMfeldupd(0).kzstulp = 1
                Case "Z"
                    tUMfeldupd(0).kzstulp = 2
            End Select
            BSfeldupd(BSz.feldupd).kzstulp = Chr(tUMfeldupd(0).kzstulp)
            BSfeldupd(BSz.feldupd).ebene = Chr(tUMfeldupd(0).ebene)
            BSfeldupd(BSz.feldupd).rang = Chr(tUMfeldupd(0).rang)
            BSfeldupd(BSz.feldupd).webvon = Chr(tUMfeldupd(0).webvon)
            BSfeldupd(BSz.feldupd).webbis = Chr(tUMfeldupd(0).webbis)
            BSfeldupd(BSz.feldupd).sebvon = Chr(tUMfeldupd(0).sebvon)
            BSfeldupd(BSz.feldupd).sebbis = Chr(tUMfeldupd(0).sebbis)
            ' The record arrays are zero-based and the BSfeldupd arrays are used from 1, hence the
            ' im2 - 1 offset.
            For im2 = 1 To 4
                BSfeldupd(BSz.feldupd).sIdNr(im2) = tUMfeldupd(0).sIdNr(im2 - 1)
                BSfeldupd(BSz.feldupd).sIdWo(im2) = tUMfeldupd(0).sIdWo(im2 - 1)
            Next im2
            For im2 = 1 To 2
                BSfeldupd(BSz.feldupd).anzsch(im2) = ByteBuffer.ToInt16(tUMfeldupd(0).anzsch(im2 - 1).y)
                ' When bit 4 of piWas is set, the record's fuptr is ignored: slot 1 gets 3 if
                ' bMerkeStulp is True and 1 otherwise, and slot 2 gets 2. bMerkeStulp is only
                ' assigned further down by the KDIP_zeigerFlgsystem calls. Here it therefore holds
                ' the value left by the previous record, or False for the first record.
                If (piWas And 4) > 0 Then
                    If im2 = 1 Then
                        If bMerkeStulp Then
                            BSfeldupd(BSz.feldupd).fuptr(im2) = 3
                        Else
                            BSfeldupd(BSz.feldupd).fuptr(im2) = 1
                        End If
                    Else
                        BSfeldupd(BSz.feldupd).fuptr(im2) = 2
                    End If
                Else
                    BSfeldupd(BSz.feldupd).fuptr(im2) = ByteBuffer.ToInt16(tUMfeldupd(0).fuptr(im2 - 1).y)
                End If
                ' May add 2 to values above 3 for glass products. The fixed values 1 to 3 above
                ' are never changed by it.
                KDIP_Fuptr_Anpassen(BSfeldupd(BSz.feldupd).fuptr(im2))
            Next im2 'anzsch und fptr

            For im2 = 1 To 4
                BSfeldupd(BSz.feldupd).iStVar(im2) = ByteBuffer.ToInt16(tUMfeldupd(0).iStVar(im2 - 1).y)
            Next im2
            ' The trimmed beschlag text becomes the key for MBBS_LesenBeschlag. avon1 is reused as
            ' scratch for the next fields.
            Call ALLG_ByteInString(avon1, 0, 0, tUMfeldupd(0).beschlag.y)
            skey = Trim(avon1)

            ALLG_ByteInString(True, False, avon1, 0, 0, tUMfeldupd(0).sBesHersteller.y)
            anach = Trim(avon1)
            ' bPreisSeitenstulp is True only when the record names a manufacturer and the trimmed
            ' CSaftmerk.beschlag differs from gtVerglGrdDat.sBeschlag. A blank manufacturer always
            ' gives False.
            If anach <> "" And Trim(CSaftmerk.beschlag.ToString) <> gtVerglGrdDat.sBeschlag Then
                'Hersteller nur beachten wenn ausplant
                bPreisSeitenstulp = True
            Else
                bPreisSeitenstulp = False
            End If
            ' The first argument is passed as an empty string. The index found is stored as the
            ' entry's bptr.
            BSfeldupd(BSz.feldupd).bptr = MBBS_LesenBeschlag(String.Empty, anach, skey, bPreisSeitenstulp, True)

            ' avon1 now holds the trimmed flgsystem key that the rules below may replace. avon2 is
            ' declared outside the loop and is read only for AluPlus. For other materials it keeps
            ' what the previous record left, which is empty at the start or an sNach value set by
            ' a rule.
            Call ALLG_ByteInString(avon1, 0, 0, tUMfeldupd(0).flgsystem(0).y)
            avon1 = Trim(avon1)
            If CSaftmerk.material.IsAluPlus Then
                ALLG_ByteInString(True, False, avon2, 0, 0, tUMfeldupd(0).sSystemVariante.y)
            End If

            ' ALLG_SetzeBit takes the character through s1. The With blocks copy kzstulp out, set
            ' the bit and write it back.
            Dim s1 As Char 'wird gebraucht von : ALLG_SetzeBit
            Dim bSeiteBeachten As Boolean
            Dim bNachbehandelt As Boolean
            ' Rules 2 and 26 apply only when the system resolves with bMerkeStulp False. The call
            ' here serves only to set bMerkeStulp; its return value is discarded and xsAllgVerw is
            ' "OM" just for this call. For each rule, bit 32 of iFlag applies it unconditionally,
            ' while bit 8 applies it only when the current key equals sVon. An applied rule
            ' replaces the key with sNach and, when bit 4 of piWas is clear, sets bit 128 of
            ' kzstulp.
            If gtDiAa(0).bErsetze(2) Or gtDiAa(0).bErsetze(26) Then
                bSeiteBeachten = False
                bNachbehandelt = False
                xsAllgVerw = "OM"
                KDIP_zeigerFlgsystem(bSprossenLeisteHolz, avon1, bMerkeStulp, avon2)
                xsAllgVerw = ""
                If bMerkeStulp = False Then
                    If gtDiAa(0).bErsetze(2) = True Then
                        ' Bit 32 is tested before bit 8, so when both are set the sVon comparison
                        ' is skipped. Example: iFlag(2) = 40 (32 + 8) applies the rule even when
                        ' avon1 differs from sVon(2).
                        If (gtDiAa(0).iFlag(2) And 32) > 0 Then
                            bSeiteBeachten = True
                        ElseIf (gtDiAa(0).iFlag(2) And 8) > 0 Then
                            If avon1 = gtDiAa(0).sVon(2) Then
                                bSeiteBeachten = True
                            End If
                        End If
                        If bSeiteBeachten Then
                            If (piWas And 4) = 0 Then
                                With BSfeldupd(BSz.feldupd)
                                    s1 = .kzstulp
                                    Call ALLG_SetzeBit(s1, 128, 1)
                                    .kzstulp = s1
                                End With
                            End If
                            avon1 = gtDiAa(0).sNach(2)
                        End If
                    End If
                    If gtDiAa(0).bErsetze(26) = True Then
                        If (gtDiAa(0).iFlag(26) And 32) > 0 Then
                            bNachbehandelt = True
                        ElseIf (gtDiAa(0).iFlag(26) And 8) > 0 Then
                            If avon2 = gtDiAa(0).sVon(26) Then
                                bNachbehandelt = True
                            End If
                        End If
                        If bNachbehandelt Then
                            If (piWas And 4) = 0 Then
                                With BSfeldupd(BSz.feldupd)
                                    s1 = .kzstulp
                                    Call ALLG_SetzeBit(s1, 128, 1)
                                    .kzstulp = s1
                                End With
                            End If
                            avon2 = gtDiAa(0).sNach(26)
                        End If
                    End If
                End If
            End If
            ' Rules 3 and 27 apply only when bMerkeStulp is True. bMerkeStulp is recomputed from
            ' avon1 and avon2, which the first block may already have replaced. The two flags are
            ' reset here, so after this block they describe only rules 3 and 27.
            If gtDiAa(0).bErsetze(3) Or gtDiAa(0).bErsetze(27) Then
                bSeiteBeachten = False
                bNachbehandelt = False
                xsAllgVerw = "OM"
                KDIP_zeigerFlgsystem(bSprossenLeisteHolz, avon1, bMerkeStulp, avon2)
                xsAllgVerw = ""
                If bMerkeStulp = True Then
                    If gtDiAa(0).bErsetze(3) = True Then
                        If (gtDiAa(0).iFlag(3) And 32) > 0 Then
                            bSeiteBeachten = True
                        ElseIf (gtDiAa(0).iFlag(3) And 8) > 0 Then
                            If avon1 = gtDiAa(0).sVon(3) Then
                                bSeiteBeachten = True
                            End If
                        End If
                        If bSeiteBeachten Then
                            If (piWas And 4) = 0 Then
                                With BSfeldupd(BSz.feldupd)
                                    s1 = .kzstulp
                                    Call ALLG_SetzeBit(s1, 128, 1)
                                    .kzstulp = s1
                                End With
                            End If
                            avon1 = gtDiAa(0).sNach(3)
                        End If
                    End If
                    If gtDiAa(0).bErsetze(27) = True Then
                        If (gtDiAa(0).iFlag(27) And 32) > 0 Then
                            bNachbehandelt = True
                        ElseIf (gtDiAa(0).iFlag(27) And 8) > 0 Then
                            If avon2 = gtDiAa(0).sVon(27) Then
                                bNachbehandelt = True
                            End If
                        End If
                        If bNachbehandelt Then
                            If (piWas And 4) = 0 Then
                                With BSfeldupd(BSz.feldupd)
                                    s1 = .kzstulp
                                    Call ALLG_SetzeBit(s1, 128, 1)
                                    .kzstulp = s1
                                End With
                            End If
                            avon2 = gtDiAa(0).sNach(27)
                        End If
                    End If
                End If
            End If
            ' When any of the four rules is enabled but neither flag ended up True, the final
            ' lookup runs with xsAllgVerw "OM". Otherwise it runs with xsAllgVerw empty, because
            ' each probe cleared it. Example: rule 2 enabled with flag 8 and avon1 different from
            ' sVon(2) leaves both flags False, so "OM" is used.
            If gtDiAa(0).bErsetze(2) Or gtDiAa(0).bErsetze(26) Or gtDiAa(0).bErsetze(3) Or gtDiAa(0).bErsetze(27) Then
                If (Not bSeiteBeachten) And (Not bNachbehandelt) Then
                    xsAllgVerw = "OM"
                End If
            End If
            ' The final, possibly replaced keys give the entry's system index. It is 0 when avon1
            ' is blank or nothing matches.
            BSfeldupd(BSz.feldupd).sysptr(1) = KDIP_zeigerFlgsystem(bSprossenLeisteHolz, avon1, bMerkeStulp, avon2)
            xsAllgVerw = ""
            ' For wood-aluminium, pbHolz was True, so sysptr(1) indexes SSHflgs. Its sysalu value
            ' becomes sysptr(2), but only when the lookup found something.
            If CSaftmerk.material.IsWoodAluminum Then
                If BSfeldupd(BSz.feldupd).sysptr(1) > 0 Then
                    BSfeldupd(BSz.feldupd).sysptr(2) = SSHflgs(BSfeldupd(BSz.feldupd).sysptr(1)).sysalu
                End If
            End If

            BSfeldupd(BSz.feldupd).iLaufSpur = ByteBuffer.ToInt16(tUMfeldupd(0).iLaufSpur.y)

            ' The read position moves on as soon as the record has been copied. All later fields
            ' come from tUMfeldupd, not from the buffer.
            ptPkopf.zeiger = ptPkopf.zeiger + ptVkopf.lgtyp

            'Fluegeltyp
            Call ALLG_ByteInString(avon1, 0, 0, tUMfeldupd(0).flgtyp.y)

            ' The first character of flgtyp decides which ALLG_ByteInString parameters are used to
            ' read the field again. The first read serves only for this test.
            If Left$(avon1, 1) = Chr(24) Then
                Call ALLG_ByteInString(False, False, avon1, 0, 0, tUMfeldupd(0).flgtyp.y, -1, False)
            Else
                Call ALLG_ByteInString(avon1, 0, 0, tUMfeldupd(0).flgtyp.y)
            End If
            Call ALLG_ByteInString(True, True, avon1, 0, 0, tUMfeldupd(0).sFlgtypErg.y)
            ' etptr is resolved only when the extension read leaves avon1 non-blank and either
            ' pgmversion is "4" or xiProgramm is 2. The price table and profile container are
            ' resolved inside that, and only for xiProgramm 1. Taken together, they are read only
            ' when pgmversion is "4" and xiProgramm is 1.
            If Trim$(avon1) <> String.Empty And (CSaftmerk.pgmversion = "4" Or xiProgramm = 2) Then
                BSfeldupd(BSz.feldupd).etptr = EZT_ZeigerFluegelTyp(avon1)
                If xiProgramm = 1 Then
                    Call ALLG_ByteInString(avon1, 0, 0, tUMfeldupd(0).preistab.y)
                    Call ALLG_ByteInString(True, True, avon1, 0, 0, tUMfeldupd(0).sPreistabErg.y)
                    If Trim$(avon1) <> String.Empty Then
                        BSfeldupd(BSz.feldupd).ptptr = EZT_ZeigerPreistab(avon1)
                    End If
                    Call ALLG_ByteInString(True, False, avon1, 0, 0, tUMfeldupd(0).sPrfcontainer.y)
                    If Trim(avon1) <> "" Then
                        BSfeldupd(BSz.feldupd).iPrfCon = EZT_ZeigerPrfContainer(avon1)
                    End If
                End If
            End If


            ' The surcharge mode and text are copied without trimming.
            BSfeldupd(BSz.feldupd).sModusAuf = Chr(tUMfeldupd(0).sModusAuf)
            Call ALLG_ByteInString(avon1, 0, 0, tUMfeldupd(0).sAufschlag.y)
            BSfeldupd(BSz.feldupd).sAufschlag = avon1

            ' gtDaten67.bSingleGriffsitz chooses the record layout. When it is set, the Single
            ' eGriffsitz and the sGriff text are read. Otherwise the Int16 iGriffsitz and the
            ' sGriffsitz text are read, and the Int16 is widened into the Single field.
            If gtDaten67.bSingleGriffsitz Then
                BSfeldupd(BSz.feldupd).eGriffsitz = ByteBuffer.ToSingle(tUMfeldupd(0).eGriffsitz.y)
                ALLG_ByteInString(True, False, avon1, 0, 0, tUMfeldupd(0).sGriff.y)
                BSfeldupd(BSz.feldupd).sGriffsitz = avon1
            Else
                BSfeldupd(BSz.feldupd).eGriffsitz = ByteBuffer.ToInt16(tUMfeldupd(0).iGriffsitz.y)
                ALLG_ByteInString(True, False, avon1, 0, 0, tUMfeldupd(0).sGriffsitz.y)
                BSfeldupd(BSz.feldupd).sGriffsitz = avon1
            End If
            ' When bit &H20 of kzstulp is set and sGriffsitz is exactly six spaces, the numeric
            ' handle position is overwritten with -1.0.
            If (Asc_C(BSfeldupd(BSz.feldupd).kzstulp) And &H20) = &H20 Then
                If BSfeldupd(BSz.feldupd).sGriffsitz = Space(6) Then BSfeldupd(BSz.feldupd).eGriffsitz = -1.0

            End If

            ' Copied without trimming.
            ALLG_ByteInString(True, False, avon1, 0, 0, tUMfeldupd(0).sPivotmass.y)
            BSfeldupd(BSz.feldupd).sPivotmass = avon1

            'Einleger
            iNrER = ByteBuffer.ToInt16(tUMfeldupd(0).iNrER.y)
            ' Records with iNrER of 0 or less add nothing here. When iWoEckigRund is 2 the number
            ' indexes BSflgER; any other value indexes BSeinlER. The target array is grown to
            ' iNrER when the number exceeds its upper bound, and the matching BSz counter is set
            ' to that number.
            If iNrER > 0 Then
                If CByte(ByteBuffer.ToInt16(tUMfeldupd(0).iWoEckigRund.y)) = 2 Then
                    If iNrER > UBound(BSflgER) Then
                        BSz.iFlgER = iNrER
                        ReDim Preserve BSflgER(BSz.iFlgER)
                        Utility.Initialize(BSflgER)
                    End If
                    ' sFeld accumulates the GetString text of every BSfeldupd index that carries
                    ' the same number, in record order. For example, entries 3 and 5 both with
                    ' iNrER 2 give GetString(3) & GetString(5). The later fields simply keep the
                    ' last record's values.
                    BSflgER(iNrER).sFeld = BSflgER(iNrER).sFeld & GetString(BSz.feldupd)
                    BSflgER(iNrER).yModusEckigRund = CByte(ByteBuffer.ToInt16(tUMfeldupd(0).iModusEckigRund.y))
                    Call ALLG_ByteInString(avon1, 0, 0, tUMfeldupd(0).sStichEckigRund.y)
                    BSflgER(iNrER).sStich = Trim$(avon1)
                    ' Val parses the leading numeric part of the trimmed text and gives 0 for text
                    ' that does not start with a number. For example, "12.5mm" gives 12.5 and
                    ' "abc" gives 0.
                    BSflgER(iNrER).eStich = Val(BSflgER(iNrER).sStich)

                Else
                    If iNrER > UBound(BSeinlER) Then
                        BSz.iEinlER = iNrER
                        ReDim Preserve BSeinlER(BSz.iEinlER)
                        Utility.Initialize(BSeinlER)
                    End If
                    BSeinlER(iNrER).sFeld = BSeinlER(iNrER).sFeld & GetString(BSz.feldupd)
                    BSeinlER(iNrER).yModusEckigRund = CByte(ByteBuffer.ToInt16(tUMfeldupd(0).iModusEckigRund.y))
                    Call ALLG_ByteInString(avon1, 0, 0, tUMfeldupd(0).sStichEckigRund.y)
                    BSeinlER(iNrER).sStich = Trim$(avon1)
                    BSeinlER(iNrER).eStich = Val(BSeinlER(iNrER).sStich)

                End If
            End If


        Next impos
        ' Restores the caller's ID on normal completion.
        csFehlerzeile = iReturnID
    End Sub

    ''' <summary>
    ''' Appends one BSsprbenutzer entry per record whose typeingabe is 0 or more. Negative records
    ''' only advance zeiger. Each entry gets its positions, colours, variants, widths, thicknesses
    ''' and corner connections, and is linked to the entry before it through zptr/wptr. ptPkopf is
    ''' ByRef, so the caller sees the advanced read position.
    ''' </summary>
    Public Sub KDIP_fuelleSprosse(ByRef pyPuffer() As Byte, _
                                  ByRef ptDkopf As datenheader, _
                                  ByRef ptVkopf As variablenheader, _
                                  ByRef ptPkopf As pufferheader)

        Dim iReturnID As Integer = csFehlerzeile
        Dim i As Short
        Dim im1 As Short
        Dim im2 As Short
        Dim im3 As Short
        Dim impos As Short
        Dim ln As Integer
        Dim bRadius As Boolean
        Dim avon1 As String = String.Empty
        Dim avon2 As String = String.Empty
        Dim avon3 As String = String.Empty
        Dim snr As String = String.Empty
        Dim iVar As Short
        Dim iSpt As Short 'Sprossentyp
        Dim iPtr As Short
        Dim i1, i3 As Short
        Dim eReturn As Single
        Dim eBreite As Single
        Dim eDicke As Single
        Dim bKurveneckig As Boolean

        Const klFunktion As String = "KDIP_fuelleSprosse"
        Const klFunktionID As Integer = klModulID + 004

        csFehlerzeile = klFunktionID

        Dim tUMsprosse(0) As UMsprosse

        Utility.Initialize(tUMsprosse)

        ' Selects the STDH_/SSH variant and profile tables when True and the STDK_/SSK tables
        ' otherwise, for every record of this call.
        bKurveneckig = CSaftmerk.material.IsWoodOrWoodAluminum

        ' The buffer sizing rules described for KDIP_fuelleFeldupd apply the same way here: the
        ' copy holds ln + 1 bytes and must fit lgtyp.
        ln = tUMsprosse(0).SizeOf
        For impos = 1 To ptDkopf.anzahl

            ReDim tUMsprosse(0)
            Utility.Initialize(tUMsprosse)

            Dim yByteArray(ln) As Byte
            System.Buffer.BlockCopy(pyPuffer, ptPkopf.zeiger, yByteArray, 0, ptVkopf.lgtyp)
            tUMsprosse(0).Deserialize(yByteArray)

            iSpt = ByteBuffer.ToInt16(tUMsprosse(0).typeingabe.y)
            ' Records with a negative type are skipped completely. They create no entry and leave
            ' aa untouched.
            If iSpt >= 0 Then 'SDII-Sprosse
                BSz.sprben = BSz.sprben + 1
                ReDim Preserve BSsprbenutzer(BSz.sprben)
                Utility.Initialize(BSsprbenutzer)

                If iSpt = 701 Then 'SDii-Sprosse festgestellt -> Merke Ptr
                    aa = BSz.sprben
                End If
                BSsprbenutzer(BSz.sprben).daten.kz = Chr(tUMsprosse(0).kz)
                BSsprbenutzer(BSz.sprben).daten.jz = Chr(tUMsprosse(0).jz)
                ' Large type values carry an extra flag. Above 20000, 20000 is subtracted and
                ' bUeberlappend is set; above 10000, 10000 is subtracted and bit 1 of jz is set.
                ' For example, 20705 becomes 705 with bUeberlappend, and 10702 becomes 702 with
                ' the jz bit. Every later type test uses the reduced value.
                If iSpt > 20000 Then
                    iSpt = iSpt - 20000
                    BSsprbenutzer(BSz.sprben).daten.bUeberlappend = True
                ElseIf iSpt > 10000 Then
                    iSpt = iSpt - 10000
                    Dim s1 As Char
                    With BSsprbenutzer(BSz.sprben).daten
                        s1 = .jz
                        Call ALLG_SetzeBit(s1, 1, 1)
                        .jz = s1
                    End With
                End If
                BSsprbenutzer(BSz.sprben).daten.typeingabe = iSpt
                ' mitfeld is read with a different parameter set from the other texts. It may
                ' later be overwritten through aa when a following record resolves a variant.
                Call ALLG_ByteInString(False, False, avon2, 0, 0, tUMsprosse(0).mitfeld.y, -1, False)
                BSsprbenutzer(BSz.sprben).daten.mitfeld = avon2
                BSsprbenutzer(BSz.sprben).daten.ezlage.bezug = Chr(tUMsprosse(0).ezlage.bezug)
                BSsprbenutzer(BSz.sprben).daten.ezlage.schnittbogen = Chr(tUMsprosse(0).ezlage.schnittbogen)
                BSsprbenutzer(BSz.sprben).daten.ezlage.ecke1 = ByteBuffer.ToInt16(tUMsprosse(0).ezlage.ecke1.y)
                BSsprbenutzer(BSz.sprben).daten.ezlage.ecke2 = ByteBuffer.ToInt16(tUMsprosse(0).ezlage.ecke2.y)
                BSsprbenutzer(BSz.sprben).daten.ezlage.seite1 = ByteBuffer.ToInt16(tUMsprosse(0).ezlage.seite1.y)
                BSsprbenutzer(BSz.sprben).daten.ezlage.seite2 = ByteBuffer.ToInt16(tUMsprosse(0).ezlage.seite2.y)
                BSsprbenutzer(BSz.sprben).daten.ezlage.vonseite = ByteBuffer.ToInt16(tUMsprosse(0).ezlage.vonseite.y)
                BSsprbenutzer(BSz.sprben).daten.ezlage.lage1 = Chr(tUMsprosse(0).ezlage.lage1)
                BSsprbenutzer(BSz.sprben).daten.ezlage.lage2 = Chr(tUMsprosse(0).ezlage.lage2)
                BSsprbenutzer(BSz.sprben).daten.ezlage.stich = Chr(tUMsprosse(0).ezlage.stich)

                ' The three measurement texts are stored untrimmed in mass(1) to mass(3).
                For im2 = 1 To 3
                    Call ALLG_ByteInString(avon2, 0, 0, tUMsprosse(0).mass(im2 - 1).y)
                    BSsprbenutzer(BSz.sprben).daten.mass(im2) = avon2
                Next im2

                ' For both position slots, each number that is 0 in the record is stored as
                ' Chr(1), so Chr(0) is never stored. Other values become the character with that
                ' code. For example, iWasNr 0 gives Chr(1) and 3 gives Chr(3).
                For im2 = 1 To 2
                    BSsprbenutzer(BSz.sprben).tPos(im2).iWas = ByteBuffer.ToInt16(tUMsprosse(0).tPos(im2 - 1).iWas.y)
                    i1 = ByteBuffer.ToInt16(tUMsprosse(0).tPos(im2 - 1).iWasNr.y)
                    If i1 = 0 Then i1 = 1
                    BSsprbenutzer(BSz.sprben).tPos(im2).sWasNr = Chr(i1)
                    BSsprbenutzer(BSz.sprben).tPos(im2).iWasBer = ByteBuffer.ToInt16(tUMsprosse(0).tPos(im2 - 1).iWasBer.y)
                    i1 = ByteBuffer.ToInt16(tUMsprosse(0).tPos(im2 - 1).iWasBerNr.y)
                    If i1 = 0 Then i1 = 1
                    BSsprbenutzer(BSz.sprben).tPos(im2).sWasBerNr = Chr(i1)
                    BSsprbenutzer(BSz.sprben).tPos(im2).iSnr = ByteBuffer.ToInt16(tUMsprosse(0).tPos(im2 - 1).iSnr.y)
                    i1 = ByteBuffer.ToInt16(tUMsprosse(0).tPos(im2 - 1).iSnrNr.y)
                    If i1 = 0 Then i1 = 1
                    BSsprbenutzer(BSz.sprben).tPos(im2).sSnrNr = Chr(i1)
                    BSsprbenutzer(BSz.sprben).tPos(im2).eRelAbst = ByteBuffer.ToSingle(tUMsprosse(0).tPos(im2 - 1).eRelAbst.y)
                    BSsprbenutzer(BSz.sprben).iSitz(im2) = ByteBuffer.ToInt16(tUMsprosse(0).iSitz(im2 - 1).y)
                    BSsprbenutzer(BSz.sprben).iFarbNr(im2) = ByteBuffer.ToInt16(tUMsprosse(0).iFarbNr(im2 - 1).y)

                Next im2
                Call ALLG_ByteInString(avon2, 0, 0, tUMsprosse(0).segmanz.y)
                BSsprbenutzer(BSz.sprben).daten.segmanz = avon2
                Call ALLG_ByteInString(avon2, 0, 0, tUMsprosse(0).segmbreite.y)
                BSsprbenutzer(BSz.sprben).daten.segmbreite = avon2
                ' A count of 0 is raised to 1 for every type except 500, so only type 500 can keep
                ' anzahl(1) = 0 and skip the first variant below.
                BSsprbenutzer(BSz.sprben).daten.anzahl(1) = ByteBuffer.ToInt16(tUMsprosse(0).anzahl(0).y)
                If (Not BSsprbenutzer(BSz.sprben).daten.typeingabe = 500) And BSsprbenutzer(BSz.sprben).daten.anzahl(1) = 0 Then
                    BSsprbenutzer(BSz.sprben).daten.anzahl(1) = 1
                End If
                ' The second count slot of the record means different things by type. For 702 to
                ' 704 it only sets bTeilVerbinden when it reads 1. For 700 it becomes qptr(1). For
                ' all other types it becomes anzahl(2). For 700 and 702 to 704, anzahl(2) is
                ' therefore not taken from the record.
                If iSpt >= 702 And iSpt <= 704 Then
                    If ALLG_ByteInInteger(1, tUMsprosse(0).anzahl(1).y) = 1 Then BSsprbenutzer(BSz.sprben).daten.bTeilVerbinden = True
                ElseIf iSpt = 700 Then
                    BSsprbenutzer(BSz.sprben).daten.qptr(1) = ByteBuffer.ToInt16(tUMsprosse(0).anzahl(1).y)
                Else
                    BSsprbenutzer(BSz.sprben).daten.anzahl(2) = ByteBuffer.ToInt16(tUMsprosse(0).anzahl(1).y)
                End If
                Call ALLG_ByteInString(False, False, avon2, 0, 0, tUMsprosse(0).feld.y, -1, False)
                BSsprbenutzer(BSz.sprben).feld = avon2
                Call ALLG_ByteInString(False, False, avon2, 0, 0, tUMsprosse(0).flgid.y, -1, False)
                BSsprbenutzer(BSz.sprben).flgid = avon2

                ' The side, corner and from-side numbers follow the same rule as the position
                ' numbers: 0 is stored as Chr(1).
                i1 = ByteBuffer.ToInt16(tUMsprosse(0).iSeite1Nr.y)
                If i1 = 0 Then i1 = 1
                BSsprbenutzer(BSz.sprben).daten.sSeite1Nr = Chr(i1)
                i1 = ByteBuffer.ToInt16(tUMsprosse(0).iSeite2Nr.y)
                If i1 = 0 Then i1 = 1
                BSsprbenutzer(BSz.sprben).daten.sSeite2Nr = Chr(i1)
                i1 = ByteBuffer.ToInt16(tUMsprosse(0).iEcke1Nr.y)
                If i1 = 0 Then i1 = 1
                BSsprbenutzer(BSz.sprben).daten.sEcke1Nr = Chr(i1)
                i1 = ByteBuffer.ToInt16(tUMsprosse(0).iEcke2Nr.y)
                If i1 = 0 Then i1 = 1
                BSsprbenutzer(BSz.sprben).daten.sEcke2Nr = Chr(i1)
                i1 = ByteBuffer.ToInt16(tUMsprosse(0).iVonseiteNr.y)
                If i1 = 0 Then i1 = 1
                BSsprbenutzer(BSz.sprben).daten.sVonseiteNr = Chr(i1)


                ' Fills the two tWiener slots with their change flag, RGB triples and RAL text for
                ' both sides, and their trimmed keys. The two entries of sSprosseFarbKeyIA become
                ' the inner and outer colour keys.
                For im2 = 1 To 2
                    BSsprbenutzer(BSz.sprben).tWiener(im2).iChanged = ByteBuffer.ToInt16(tUMsprosse(0).tWiener(im2 - 1).iChanged.y)
                    For im3 = 0 To 1 ' Laufvariable für alle Sprossenquerschnittsseiten
                        For im1 = 0 To 2
                            'Übergebene Farben / RGB-Werte der Sprosse
                            BSsprbenutzer(BSz.sprben).tWiener(im2).iRGB(im3, im1) = ByteBuffer.ToInt16(tUMsprosse(0).tWiener(im2 - 1).iRGB(im3, im1).y)
                        Next im1
                        ALLG_ByteInString(True, False, avon2, 0, 0, tUMsprosse(0).tWiener(im2 - 1).sRal(im3).y)
                        BSsprbenutzer(BSz.sprben).tWiener(im2).sRal(im3) = Trim$(avon2)
                    Next im3
                    Call ALLG_ByteInString(avon2, 0, 0, tUMsprosse(0).tWiener(im2 - 1).sBem.y)
                    BSsprbenutzer(BSz.sprben).tWiener(im2).sBem = Trim(avon2)
                    Call ALLG_ByteInString(avon2, 0, 0, tUMsprosse(0).tWiener(im2 - 1).sFarbeBez.y)
                    BSsprbenutzer(BSz.sprben).tWiener(im2).sFarbeBez = Trim(avon2)
                    Call ALLG_ByteInString(avon2, 0, 0, tUMsprosse(0).tWiener(im2 - 1).sSystemKey.y)
                    BSsprbenutzer(BSz.sprben).tWiener(im2).sSystemKey = Trim(avon2)
                    Call ALLG_ByteInString(avon2, 0, 0, tUMsprosse(0).tWiener(im2 - 1).sSystemFarbeKey.y)
                    BSsprbenutzer(BSz.sprben).tWiener(im2).sSystemFarbeKey = Trim(avon2)
                    Call ALLG_ByteInString(avon2, 0, 0, tUMsprosse(0).tWiener(im2 - 1).sSystemLageKey.y)
                    BSsprbenutzer(BSz.sprben).tWiener(im2).sSystemLageKey = Trim(avon2)
                    Call ALLG_ByteInString(avon2, 0, 0, tUMsprosse(0).sSprosseFarbKeyIA(im2 - 1, 0).y)
                    BSsprbenutzer(BSz.sprben).tWiener(im2).sSystemFarbeInnenKey = Trim(avon2)
                    Call ALLG_ByteInString(avon2, 0, 0, tUMsprosse(0).sSprosseFarbKeyIA(im2 - 1, 1).y)
                    BSsprbenutzer(BSz.sprben).tWiener(im2).sSystemFarbeAussenKey = Trim(avon2)

                    ' Runs after this slot's keys are filled, so rule 28 can replace the colour
                    ' keys just read. The glass-product step further down sees the replaced
                    ' values.
                    KDIP_DiAa_ProduktSprosse(im2)
                Next im2


                'Ankerpositionen
                For im2 = 1 To 2
                    ' Positions are read as Single values from the zero-based record arrays into
                    ' one-based slots.
                    BSsprbenutzer(BSz.sprben).eAnkerPos(im2) = ByteBuffer.ToSingle(tUMsprosse(0).eAnkerPos(im2 - 1).y)
                Next im2
                For im2 = 1 To 3
                    BSsprbenutzer(BSz.sprben).eLzAktPosX(im2) = ByteBuffer.ToSingle(tUMsprosse(0).eLzAktPosX(im2 - 1).y)
                    BSsprbenutzer(BSz.sprben).eLzAktPosY(im2) = ByteBuffer.ToSingle(tUMsprosse(0).eLzAktPosY(im2 - 1).y)
                Next im2

                ' Types 700 and 701 get no variants, widths, thicknesses or corner connections.
                If iSpt <> 700 And iSpt <> 701 Then
                    For im2 = 1 To 2
                        ' A slot with count 0 gets iVar = -1. Otherwise bit 64 of merkmal7 chooses
                        ' how the variant is read: as a binary Int16, or as text parsed with Val.
                        ' For example, text "12" gives 12 and blank text gives 0.
                        If BSsprbenutzer(BSz.sprben).daten.anzahl(im2) > 0 Then
                            If (Asc_C(CSaftmerk.merkmal7) And 64) > 0 Then
                                iVar = ByteBuffer.ToInt16(tUMsprosse(0).variante(im2 - 1).y)
                            Else
                                Call ALLG_ByteInString(False, False, avon2, 0, 0, tUMsprosse(0).variante(im2 - 1).y)
                                iVar = CShort(Val(avon2))
                            End If
                        Else
                            iVar = -1
                        End If
                        ' Called before the variant index is resolved. bRadius, which controls the
                        ' system-key handling below, is assigned nowhere else in this method.
                        KDIP_DiAa_SprossenVariante(bKurveneckig, BSz.sprben, iVar, im2, iSpt, bRadius)
                        ' Wood path: the variant index comes from STDH_sprossenvariante. If aa
                        ' still points at an earlier entry, the first positive variant copies its
                        ' SSHsprvar type into that entry's mitfeld and clears aa, so only one
                        ' entry is updated. VARH_SetzeStandard_SprBenutzer then runs for the
                        ' current entry.
                        If bKurveneckig Then
                            BSsprbenutzer(BSz.sprben).daten.variante(im2) = STDH_sprossenvariante(iVar)
                            If aa > 0 AndAlso BSsprbenutzer(BSz.sprben).daten.variante(im2) > 0 Then 'Überlappende Sprosse
                                BSsprbenutzer(aa).daten.mitfeld = SSHsprvar(BSsprbenutzer(BSz.sprben).daten.variante(im2)).typ
                                aa = 0
                            End If
                            Call VARH_SetzeStandard_SprBenutzer(BSz.sprben)  'Stdvariante für Sprossenbenutzer festlegen, falls vorher = 0
                        Else
                            ' Non-wood path: the same aa handling uses SSKsprvar.sTyp. eReturn
                            ' takes the variant's eMass and is used below as the fallback width
                            ' for type "6".
                            BSsprbenutzer(BSz.sprben).daten.variante(im2) = STDK_Sprossenvariante(iVar)
                            If aa > 0 AndAlso BSsprbenutzer(BSz.sprben).daten.variante(im2) > 0 Then 'Überlappende Sprosse
                                BSsprbenutzer(aa).daten.mitfeld = SSKsprvar(BSsprbenutzer(BSz.sprben).daten.variante(im2)).sTyp
                                aa = 0
                            End If
                            eReturn = SSKsprvar(BSsprbenutzer(BSz.sprben).daten.variante(im2)).eMass
                        End If
                        ' i3 is the resolved variant index. Widths, thicknesses, corner
                        ' connections and the glass-product step run only when it is positive.
                        i3 = BSsprbenutzer(BSz.sprben).daten.variante(im2)
                        If i3 > 0 Then
                            ' eBreite comes from the record and avon2 holds the profile number.
                            ' For AluPlus, sProfilErw is read into avon2 with the extension flags
                            ' and the profile variant into avon3. avon3 is declared outside the
                            ' loop, so for other materials it keeps its last value.
                            eBreite = ByteBuffer.ToSingle(tUMsprosse(0).breite(im2 - 1).y)
                            Call ALLG_ByteInString(avon2, 0, 0, tUMsprosse(0).profnr(im2 - 1).y)
                            If CSaftmerk.material.IsAluPlus Then
                                Call ALLG_ByteInString(True, True, avon2, 0, 0, tUMsprosse(0).sProfilErw(im2 - 1).y)
                                Call ALLG_ByteInString(True, False, avon3, 0, 0, tUMsprosse(0).sProfilVariante(im2 - 1).y)
                            End If
                            ' Wood path: qptr is the numeric value of the profile text, and eDicke
                            ' is the thickness from the record.
                            If bKurveneckig Then
                                eDicke = ByteBuffer.ToSingle(tUMsprosse(0).eDicke(im2 - 1).y)
                                BSsprbenutzer(BSz.sprben).daten.qptr(im2) = CShort(Val(avon2))
                                ' A negative record width means the width must be derived. For
                                ' glass products with type "6" it comes from
                                ' FLLG_HoleBreiteWiener. For other products with type "6" it comes
                                ' from gtSpr6 by qptr when qptr lies in 1..giAnz6, otherwise
                                ' through the variant's wiener pointer. For any other type it is
                                ' SSHsprvar.breite. A width of 0 or more is used as given.
                                If eBreite < 0 Then
                                    If SSHsprvar(i3).typ = "6" Then
                                        If gbGlasProdukt Then
                                            BSsprbenutzer(BSz.sprben).daten.breite(im2) = FLLG_HoleBreiteWiener(SSHspr456(SSHsprvar(i3).ptr).wiener, snr)
                                            If bRadius AndAlso snr <> "" Then 'Bem.: Bez. aus Flexdaten wird vorerst nicht verwendet
                                                BSsprbenutzer(BSz.sprben).tWiener(im2).sSystemKey = snr
                                            End If
                                        Else
                                            If BSsprbenutzer(BSz.sprben).daten.qptr(im2) > 0 And BSsprbenutzer(BSz.sprben).daten.qptr(im2) <= giAnz6 Then
                                                BSsprbenutzer(BSz.sprben).daten.breite(im2) = gtSpr6(BSsprbenutzer(BSz.sprben).daten.qptr(im2)).iBreite
                                            Else
                                                If SSHspr456(SSHsprvar(i3).ptr).wiener > 0 Then BSsprbenutzer(BSz.sprben).daten.breite(im2) = gtSpr6(SSHspr456(SSHsprvar(i3).ptr).wiener).iBreite
                                            End If
                                        End If
                                    Else
                                        BSsprbenutzer(BSz.sprben).daten.breite(im2) = SSHsprvar(i3).breite
                                    End If
                                Else
                                    ' With a given width, the FLLG_HoleBreiteWiener call for type
                                    ' "5" with bRadius is made only to obtain snr as the system
                                    ' key. The width it returns in eReturn is not stored.
                                    If gbGlasProdukt Then
                                        If bRadius Then
                                            If SSHsprvar(i3).typ = "5" Then
                                                'Bem.: eReturn = Sprossenbreite, snr = Bez. aus Flexdaten
                                                eReturn = FLLG_HoleBreiteWiener(SSHspr456(SSHsprvar(i3).ptr).wiener, snr)
                                                BSsprbenutzer(BSz.sprben).tWiener(im2).sSystemKey = snr
                                            End If
                                        End If
                                    End If
                                    BSsprbenutzer(BSz.sprben).daten.breite(im2) = eBreite
                                End If
                                ' A thickness of 0 or less falls back by variant type. Types "1"
                                ' and "2" take eDicke(1) of SSHsprgq and type "6" gets 0. Every
                                ' other type takes eDicke(1) of SSHsprq, in both cases through
                                ' qptr1.
                                If eDicke <= 0 Then
                                    Select Case SSHsprvar(i3).typ
                                        Case "1"c, "2"c
                                            BSsprbenutzer(BSz.sprben).daten.eDicke(im2) = SSHsprgq(SSHsprvar(i3).qptr1).eDicke(1)
                                        Case "6"c
                                            BSsprbenutzer(BSz.sprben).daten.eDicke(im2) = 0.0
                                        Case Else
                                            BSsprbenutzer(BSz.sprben).daten.eDicke(im2) = SSHsprq(SSHsprvar(i3).qptr1).eDicke(1)
                                    End Select
                                Else 'Sprosse mit spez. Dicke
                                    BSsprbenutzer(BSz.sprben).daten.eDicke(im2) = eDicke
                                End If
                            Else
                                ' Non-wood type "6": qptr is the numeric profile text. Glass
                                ' products take eReturn, the variant's eMass, as width and, with
                                ' bRadius, the gtSysSpr key. Other products take the gtSpr6 width
                                ' when qptr lies in 1..giAnz6, and eMass otherwise.
                                If SSKsprvar(i3).sTyp = "6" Then
                                    BSsprbenutzer(BSz.sprben).daten.qptr(im2) = CShort(Val(avon2))
                                    If gbGlasProdukt Then 'Holt die Breite der Sprosse auf Basis der Flex für die Variante der Sprosse (i.d.R. nur Profilbreite - !!!Erweiterung notwendig)
                                        BSsprbenutzer(BSz.sprben).daten.breite(im2) = eReturn
                                        If bRadius Then
                                            If SSKsprvar(i3).iWiener > 0 AndAlso gtSysSpr(SSKsprvar(i3).iWiener).sKey <> "" Then
                                                BSsprbenutzer(BSz.sprben).tWiener(im2).sSystemKey = gtSysSpr(SSKsprvar(i3).iWiener).sKey
                                            End If
                                        End If
                                    Else
                                        If BSsprbenutzer(BSz.sprben).daten.qptr(im2) > 0 And BSsprbenutzer(BSz.sprben).daten.qptr(im2) <= giAnz6 Then
                                            BSsprbenutzer(BSz.sprben).daten.breite(im2) = gtSpr6(BSsprbenutzer(BSz.sprben).daten.qptr(im2)).iBreite
                                        Else
                                            BSsprbenutzer(BSz.sprben).daten.breite(im2) = eReturn
                                        End If
                                    End If
                                Else
                                    ' Nur bei Glasprodukte wird an die Systemkey geschickt
                                    If gbGlasProdukt Then
                                        If bRadius Then
                                            If SSKsprvar(i3).sTyp = "5" AndAlso SSKsprvar(i3).iWiener > 0 Then
                                                BSsprbenutzer(BSz.sprben).tWiener(im2).sSystemKey = gtSysSpr(SSKsprvar(i3).iWiener).sKey
                                            End If
                                        End If
                                    End If
                                    ' A blank profile text (empty or only spaces) takes the
                                    ' variant's standard pointer iStdPtr(1). Any other text is
                                    ' resolved by STDK_Hauptprofil with the profile variant in
                                    ' avon3.
                                    If avon2 <= Space(Len(avon2)) Then
                                        BSsprbenutzer(BSz.sprben).daten.qptr(im2) = SSKsprvar(i3).iStdPtr(1)
                                    Else
                                        ' Same rule as in KDIP_zeigerProfil: with
                                        ' bEigenschaftenChange on AluPlus the profile variant is
                                        ' cleared, so STDK_Hauptprofil receives no variant.
                                        If gtDaten67.bEigenschaftenChange AndAlso CSaftmerk.material.IsAluPlus Then
                                            avon3 = ""
                                        End If
                                        BSsprbenutzer(BSz.sprben).daten.qptr(im2) = STDK_Hauptprofil(Trim(avon2), True, avon3)
                                    End If
                                    ' The width comes from the main profile that SSKhpv points to,
                                    ' and is set only when a profile pointer was found.
                                    If BSsprbenutzer(BSz.sprben).daten.qptr(im2) > 0 Then BSsprbenutzer(BSz.sprben).daten.breite(im2) = SSKhp(SSKhpv(BSsprbenutzer(BSz.sprben).daten.qptr(im2)).iPtrHP).eBreite
                                End If
                                ' In this mode each of the two ends has a bitmask in eckvb and
                                ' three connection texts. A blank text takes the variant's default
                                ' through STDK_Eckverb_Get. Otherwise the text is used and gets
                                ' "V" appended when bit (im3 - 1) of the mask is set. For example,
                                ' mask 5 (bits 0 and 1·4) marks positions 1 and 3.
                                If (Asc_C(CSaftmerk.merkmal7) And &H40) > 0 Then 'Eckverbindung
                                    For im1 = 1 To 2
                                        Call ALLG_ByteInString(avon2, 0, 0, tUMsprosse(0).eckvb(im2 - 1, im1 - 1).y)
                                        iPtr = CShort(Val(avon2))
                                        For im3 = 1 To 3
                                            Call ALLG_ByteInString(avon2, 0, 0, tUMsprosse(0).sEckvb(im2 - 1, im1 - 1, im3 - 1).y)
                                            ' When the text is blank and the default pointer is 0,
                                            ' avon1 keeps whatever it held before, and that value
                                            ' is resolved again.
                                            If avon2 <= Space(Len(avon2)) Then
                                                i = SSKsprvar(i3).yEckPtr(1, im1, 1, im3)
                                                If i > 0 Then
                                                    avon1 = STDK_Eckverb_Get(i, 1)
                                                End If
                                            Else
                                                avon1 = avon2
                                                If (iPtr And CShort(2 ^ (im3 - 1))) > 0 Then avon1 = avon1 & "V"
                                            End If
                                            ' The key gets "/--" appended before lookup. CByte
                                            ' throws unless the returned index lies in 0..255.
                                            BSsprbenutzer(BSz.sprben).daten.yEckPtr(im2, im1, im3) = CByte(STDK_Eckverb(False, avon1 & "/--"))


                                        Next im3
                                    Next im1
                                Else
                                    ' In this mode only one text per end is read, and "/-" also
                                    ' counts as blank. The first text fills position 1 of both
                                    ' ends. The second fills positions 2 and 3 of both ends. For
                                    ' example, texts "A" and "B" give yEckPtr(im2, 1..2, 1) =
                                    ' index of "A/--" and positions 2 and 3 = index of "B/--".
                                    For im1 = 1 To 2
                                        Call ALLG_ByteInString(avon2, 0, 0, tUMsprosse(0).eckvb(im2 - 1, im1 - 1).y)
                                        If avon2 <= Space(Len(avon2)) Or avon2 = "/-" Then
                                            i = SSKsprvar(i3).yEckPtr(1, 1, 1, im1)
                                            If i > 0 Then
                                                avon1 = STDK_Eckverb_Get(i, 1)
                                            End If
                                        Else
                                            avon1 = avon2
                                        End If
                                        i = STDK_Eckverb(False, avon1 & "/--")
                                        If im1 = 1 Then
                                            BSsprbenutzer(BSz.sprben).daten.yEckPtr(im2, 1, 1) = CByte(i)
                                            BSsprbenutzer(BSz.sprben).daten.yEckPtr(im2, 2, 1) = CByte(i)
                                        Else
                                            For im3 = 2 To 3
                                                BSsprbenutzer(BSz.sprben).daten.yEckPtr(im2, 1, im3) = CByte(i)
                                                BSsprbenutzer(BSz.sprben).daten.yEckPtr(im2, 2, im3) = CByte(i)
                                            Next im3
                                        End If
                                    Next im1
                                End If
                            End If
                            ' sEckVbG is stored per entry, not per slot, so the second slot's read
                            ' overwrites the first.
                            Call ALLG_ByteInString(True, False, avon2, 0, 0, tUMsprosse(0).sEckVbG.y)
                            BSsprbenutzer(BSz.sprben).sEckVbG = avon2
                            ' Glass products then fill any empty system and colour keys for this
                            ' slot from saved values or mappings.
                            If gbGlasProdukt Then KDIP_fuelle_Sprosse_GlasProdukt(bKurveneckig, im2, i3)
                        End If
                    Next im2
                End If

                'Winkelverzeichnis Nr.1
                BSsprbenutzer(BSz.sprben).wptr = -1

                'Vorgaenger
                If BSz.sprben = 1 Then
                    ' Entries form a chain through their indices: zptr points to the previous
                    ' entry (-1 for entry 1) and wptr to the next (-1 for the newest). Because
                    ' BSz.sprben is not reset here, the chain continues across calls.
                    BSsprbenutzer(BSz.sprben).zptr = -1
                Else
                    BSsprbenutzer(BSz.sprben).zptr = BSz.sprben - 1
                    BSsprbenutzer(BSz.sprben - 1).wptr = BSz.sprben
                End If
            End If

            'enthält Sprossen bzw. Sockel
            ptPkopf.zeiger = ptPkopf.zeiger + ptVkopf.lgtyp
        Next impos

        ' Restores the caller's ID on normal completion.
        csFehlerzeile = iReturnID
    End Sub

    ''' <summary>
    ''' Returns the wing-system index for psFlgSystem, or 0 when the key is blank or nothing is
    ''' found. pbFib reports a special kind, and callers use it as bMerkeStulp. With pbHolz, the
    ''' lookup goes through STDH_flgsystemlesen and pbFib is True when the SSHflgs entry has kz "F".
    ''' Otherwise, for non-wood-aluminium materials, STDK_Fluegelsystem uses the trimmed key and
    ''' psSystemvar, and pbFib is True when the SSKfsysa yWas is 3. With pbHolz False on
    ''' wood-aluminium, the result is 0.
    ''' </summary>
    Function KDIP_zeigerFlgsystem(ByRef pbHolz As Boolean, _
                                  ByRef psFlgSystem As String, _
                                  Optional ByRef pbFib As Boolean = False, _
                                  Optional ByVal psSystemvar As String = "") As Short

        Dim iReturnID As Integer = csFehlerzeile
        Dim sKz As String
        Dim bSpt As Boolean
        Dim im1 As Short

        Const klFunktion As String = "KDIP_zeigerFlgsystem"
        Const klFunktionID As Integer = klModulID + 006

        csFehlerzeile = klFunktionID

        KDIP_zeigerFlgsystem = 0
        ' pbFib is reset on every call, so a blank key returns both 0 and False.
        pbFib = False

        ' Empty text or text of only spaces counts as blank and stops here.
        If psFlgSystem <= Space$(Len(psFlgSystem)) Then
            csFehlerzeile = iReturnID
            Exit Function
        End If

        If pbHolz Then
            sKz = "F"
            im1 = STDH_flgsystemlesen(sKz, psFlgSystem, bSpt, 0)

            'Glasfalz 'True', falls Glasfalz ändern
            If im1 > 0 Then
                If SSHflgs(im1).kz = "F" Then
                    pbFib = True
                End If
            End If
        Else
            If Not CSaftmerk.material.IsWoodAluminum Then
                sKz = Trim$(psFlgSystem)
                im1 = STDK_Fluegelsystem(sKz, bSpt, psSystemvar)

                'Sonderbeschlag 'True', falls Gitter ändern
                If im1 > 0 Then
                    If SSKfsysa(SSKfsysv(im1).iPtrAllg).yWas = 3 Then
                        pbFib = True
                    End If
                End If
            End If
        End If
        KDIP_zeigerFlgsystem = im1
        csFehlerzeile = iReturnID
    End Function

    ''' <summary>
    ''' Maps a profile type code and number to a profile index; unknown type codes give 0. Only wood
    ''' materials on pass 1 use the STDH_ lookups, passing the untrimmed number with a per-type
    ''' selector. Every other case trims the number and uses STDK_Hauptprofil with psProfvar.
    ''' pbKeinStulp is only ever set to True here, never reset.
    ''' </summary>
    Function KDIP_zeigerProfil(ByRef piDurchlauf As Short, _
                               ByRef psTyp As String, _
                               ByVal psProfNr As String, _
                               ByRef psKzProf As String, _
                               Optional ByRef pbKeinStulp As Boolean = False, _
                               Optional ByVal psProfvar As String = "") As Short

        ' pbKeinStulp=True, wenn Klaeseprofil in KDI bemaßt wird, welches im Profilstamm als 
        ' Klaese-Stulp hinterlegt ist.
        Dim iReturnID As Integer = csFehlerzeile
        Dim i As Short
        Dim sProfNr As String = String.Empty
        Dim bQuerschnitt As Boolean

        Const klFunktion As String = "KDIP_zeigerProfil"
        Const klFunktionID As Integer = klModulID + 008

        csFehlerzeile = klFunktionID
        ' With bEigenschaftenChange on AluPlus, the variant is ignored for every lookup below.
        If gtDaten67.bEigenschaftenChange AndAlso CSaftmerk.material.IsAluPlus Then
            psProfvar = ""
        End If
        If CSaftmerk.material.IsWoodOrWoodAluminum And piDurchlauf = 1 Then   'Holzprofil
            bQuerschnitt = True
        Else 'Aluprofil
            bQuerschnitt = False
            sProfNr = Trim$(psProfNr)
        End If

        Select Case psTyp
            ' These types carry the index itself as a number. For example, "17" gives 17 and
            ' non-numeric text gives 0.
            Case "G", "L", "M"
                i = CShort(Val(psProfNr))
            Case "D" ' Stock
                If bQuerschnitt = True Then
                    i = STDH_Querschnitt(11, psProfNr, 0, 0)
                Else
                    i = STDK_Hauptprofil(sProfNr, True, psProfvar)
                End If
            Case "B" ' Stulp
                If bQuerschnitt = True Then
                    If psKzProf = "W" Then
                        i = STDH_Winkelschiene(psProfNr)
                    Else
                        i = STDH_Querschnitt(20, psProfNr, 0, 0)
                    End If
                Else
                    i = STDK_Hauptprofil(sProfNr, True, psProfvar)
                End If
            Case "E" 'Sockel
                If bQuerschnitt = True Then
                    If psKzProf = "B" Then  'Sockelblech
                        i = STDH_Querschnitt(52, psProfNr, 0, 0)
                    Else
                        i = STDH_Querschnitt(50, psProfNr, 0, 0)
                    End If
                Else
                    i = STDK_Hauptprofil(sProfNr, True, psProfvar)
                End If
            Case "F", "V"
                If bQuerschnitt = True Then
                    If psTyp = "F" Then   'FitschenProf.
                        i = STDH_Querschnitt(60, psProfNr, 0, 0)
                    Else 'Verstärkung
                        i = STDH_Querschnitt(61, psProfNr, 0, 0)
                    End If
                Else
                    i = STDK_Hauptprofil(sProfNr, True, psProfvar)
                End If


            Case "K" 'Kämpfer
                If bQuerschnitt = True Then
                    i = STDH_Querschnitt(80, psProfNr, 0, 0)
                Else
                    i = STDK_Hauptprofil(sProfNr, True, psProfvar)
                End If


            ' With psKzProf "S", the system index is offset by 5000 so it stays apart from profile
            ' indices. For example, 12 becomes 5012, and 0 stays 0. Otherwise wood tries selector
            ' 90 first and falls back to 100 when that gives 0.
            Case "P", "A", "C"
                If psKzProf = "S" Then
                    If bQuerschnitt = True Then
                        i = STDH_EvSystemlesen(Trim$(psProfNr))
                        If i > 0 Then i = i + 5000
                    Else
                        i = STDK_EvSystem(Trim$(psProfNr))
                        If i > 0 Then i = 5000 + i
                    End If
                Else
                    If bQuerschnitt = True Then
                        i = STDH_Querschnitt(90, psProfNr, 0, 0)
                        If i = 0 Then
                            i = STDH_Querschnitt(100, psProfNr, 0, 0)
                        End If
                    Else
                        i = STDK_Hauptprofil(sProfNr, True, psProfvar)
                    End If
                End If

            ' Non-wood with a blank number gives 0 without a lookup. When xiProgramm is 1 and the
            ' result is 0, pbKeinStulp is set.
            Case "Q"
                If bQuerschnitt = True Then
                    i = STDH_Stulpleiste(psProfNr)
                Else
                    If sProfNr = String.Empty Then
                        i = 0
                    Else
                        i = STDK_Hauptprofil(sProfNr, True, psProfvar)
                    End If
                    If xiProgramm = 1 And i = 0 Then pbKeinStulp = True
                End If
            ' Always uses the STDH_ lookup, for every material and pass.
            Case "Y"
                i = STDH_Laengsprofil(22, psProfNr)   'Ringstulp
            Case "T", "W"
                If bQuerschnitt = True Then
                    If psKzProf = "B" Then
                        i = STDH_Querschnitt(20, psProfNr, 0, 0)   'Stulpblech
                    Else
                        i = STDH_Querschnitt(80, psProfNr, 0, 0)   'Stulpkasten
                    End If
                Else
                    i = STDK_Hauptprofil(sProfNr, True, psProfvar)
                End If
        End Select
        KDIP_zeigerProfil = i
        csFehlerzeile = iReturnID
    End Function

    ''' <summary>
    ''' Returns the corner-connection index for psEckVb. Wood on pass 1 first searches the cached
    ''' SSHeckvb (for B/P) or SSHfeckvb (for F/V) by trimmed name. On a miss it reads the record
    ''' from file 1 by key, checks its class number and appends a new cache entry, so later calls
    ''' hit the cache. Other psKz values return 0 at once. All other materials use STDK_Eckverb.
    ''' </summary>
    Function KDIP_zeigerVerbindung(ByRef piDurchlauf As Short, _
                                   ByRef psKz As String, _
                                   ByRef psKzEck As String, _
                                   ByRef psEckVb As String) As Short

        Dim iReturnID As Integer = csFehlerzeile
        Dim i, im1, im2 As Short
        Dim ilen As Integer
        ' The record buffer has 535 bytes (upper bound 534). UBound is passed as the buffer length
        ' below.
        Dim cesatz(534) As Byte

        Dim bProDatei As Boolean
        Dim sTyp As String = String.Empty
        Dim sText As String = String.Empty
        Dim sHorn As String = String.Empty
        Dim loklnr As Short

        Const klFunktion As String = "KDIP_zeigerVerbindung"
        Const klFunktionID As Integer = klModulID + 010
        Dim feldx As New Byte14

        csFehlerzeile = klFunktionID

        bProDatei = False
        If CSaftmerk.material.IsWoodOrWoodAluminum And piDurchlauf = 1 Then
            bProDatei = True
        End If
        If bProDatei Then
            Select Case psKz
                Case "B", "P"
                    ' A linear search over the cache. The first entry whose trimmed kbez matches
                    ' wins, so duplicates after it are never returned.
                    For im1 = 1 To SSHz.eckvb
                        If Trim$(SSHeckvb(im1).kbez.Value) = Trim$(psEckVb) Then
                            KDIP_zeigerVerbindung = im1
                            csFehlerzeile = iReturnID
                            Exit Function
                        End If
                    Next im1
                Case "F", "V"
                    For im1 = 1 To SSHz.feckvb
                        If Trim$(SSHfeckvb(im1).kbez.Value) = Trim$(psEckVb) Then
                            KDIP_zeigerVerbindung = im1
                            csFehlerzeile = iReturnID
                            Exit Function
                        End If
                    Next im1

                Case Else
                    csFehlerzeile = iReturnID
                    Exit Function
            End Select

            ' The default result for every path below that does not append an entry.
            KDIP_zeigerVerbindung = 0

            ' File 1 is opened on demand. If it still is not open afterwards, the function returns
            ' 0 without logging.
            If Not TPoffen(1) Then
                im1 = -1
                STDH_OeffneSH1(im1)
                If Not TPoffen(1) Then
                    csFehlerzeile = iReturnID
                    Exit Function
                End If
            End If
            im2 = 1
            ilen = UBound(cesatz)

            Call AufbauBtrKeyAllg(psEckVb, 0, True, 12, 0, False, 0, 0, False, "", 0, feldx.y)  'Btrieve 9

            ' A status of 0 means the record was read. Its first integer is the class number
            ' checked below.
            im1 = BTRCALL(5, gtTPblk(1).y, cesatz, ilen, feldx.y, 255, im2)

            If im1 = 0 Then
                i = ALLG_ByteInInteger(1, cesatz)

                Select Case psKz
                    Case "B", "P"
                        ' A record is rejected, returning 0, when psKz "B" has a class other than
                        ' 20, or when psKzEck "P" has a class other than 91 or 92, or when psKzEck
                        ' "R" has a class other than 101 or 102. Otherwise the type comes from the
                        ' record byte when psKz is "B" or the class is 20 with psKzEck "B", in
                        ' which case psKzEck is set to "B". Otherwise it is "6" for class 91 or
                        ' 101 and "7" for any other class. For example, "P" with "P" and class 92
                        ' gives "7".
                        If (psKz = "B" And i <> 20) Or (psKzEck = "P" And i <> 91 And i <> 92) Or (psKzEck = "R" And i <> 101 And i <> 102) Then
                            'SDi-Eckverbindung
                            KDIP_zeigerVerbindung = 0
                            Exit Select
                        ElseIf psKz = "B" Or (i = 20 And psKzEck = "B") Then
                            ALLG_ByteInString(sTyp, 47, 1, cesatz)
                            ' psKzEck is ByRef, so the caller sees this change.
                            psKzEck = "B"
                        ElseIf i = 91 Or i = 101 Then
                            sTyp = "6"
                        Else
                            sTyp = "7"
                        End If
                        SSHz.eckvb = SSHz.eckvb + 1
                        ReDim Preserve SSHeckvb(SSHz.eckvb)
                        Utility.Initialize(SSHeckvb)
                        SSHeckvb(SSHz.eckvb).kbez = psEckVb
                        SSHeckvb(SSHz.eckvb).typ = GetChar(sTyp)
                        SSHeckvb(SSHz.eckvb).kz = GetChar(psKzEck)
                        KDIP_zeigerVerbindung = SSHz.eckvb
                    Case "F", "V"
                        ' Only class 30 is accepted for F/V. The type, long name and horn length
                        ' are read from fixed offsets. A horn length above 0 also resolves the
                        ' sketch key, through STDH_HornSkizze for xiProgramm 2 and HornSkizze
                        ' otherwise.
                        If i = 30 Then
                            ALLG_ByteInString(sTyp, 47, 1, cesatz)
                            SSHz.feckvb = SSHz.feckvb + 1
                            ReDim Preserve SSHfeckvb(SSHz.feckvb)
                            Utility.Initialize(SSHfeckvb)
                            SSHfeckvb(SSHz.feckvb).kbez = psEckVb
                            SSHfeckvb(SSHz.feckvb).typ = GetChar(sTyp)
                            ALLG_ByteInString(True, False, sText, 17, 30, cesatz)
                            SSHfeckvb(SSHz.feckvb).sLangbez = sText
                            ALLG_ByteInString(True, False, sHorn, 48, 5, cesatz)
                            ' Val gives 0 for blank or non-numeric text, which skips the sketch
                            ' lookup.
                            SSHfeckvb(SSHz.feckvb).eHornLg = Val(sHorn)
                            If SSHfeckvb(SSHz.feckvb).eHornLg > 0 Then
                                ALLG_ByteInString(True, False, sHorn, 53, 8, cesatz)
                                If xiProgramm = 2 Then
                                    SSHfeckvb(SSHz.feckvb).iHornSkizze = STDH_HornSkizze(SSHz.feckvb, Trim$(sHorn))
                                Else
                                    SSHfeckvb(SSHz.feckvb).iHornSkizze = HornSkizze(SSHz.feckvb, Trim$(sHorn))
                                End If
                            End If
                            KDIP_zeigerVerbindung = SSHz.feckvb
                        Else
                            KDIP_zeigerVerbindung = 0
                        End If
                End Select
            Else
                ' On a read failure the error is logged with a code chosen by psKz and the status
                ' plus 100. For example, "F" with status 4 logs 4002 and 104. Status 4 with
                ' xbLesenPos logs a second entry with first argument 4. The function then returns
                ' 0.
                Select Case psKz
                    Case "B"
                        loklnr = 4001
                    Case "P"
                        loklnr = 4004
                    Case "F"
                        loklnr = 4002
                    Case "V"
                        loklnr = 4003
                    Case Else
                        loklnr = 4000
                End Select
                Call ALLG_FEHL_aufnehmen(2, loklnr, 5, psEckVb, im1 + 100, False)
                If im1 = 4 And xbLesenPos Then
                    Call ALLG_FEHL_aufnehmen(4, loklnr, 5, psEckVb, im1 + 100, False)
                End If
            End If
        Else 'Alusystem
            ' Only "P" passes True as the first STDK_Eckverb argument. In this branch a new index
            ' is not cached here.
            If psKz = "P" Then
                bProDatei = True
            Else
                bProDatei = False
            End If
            KDIP_zeigerVerbindung = STDK_Eckverb(bProDatei, psEckVb)
        End If
        csFehlerzeile = iReturnID
    End Function


    ''' <summary>
    ''' Only for glass products with bit 1 of merkmal3 clear are values above 3 raised by 2. For
    ''' example, 4 becomes 6 and 3 stays 3. In every other case the value is unchanged.
    ''' </summary>
    Sub KDIP_Fuptr_Anpassen(ByRef piFuPtr As Short)

        Dim iReturnID As Integer = csFehlerzeile

        Const klFunktion As String = "KDIP_Fuptr_Anpassen"
        Const klFunktionID As Integer = klModulID + 012

        csFehlerzeile = klFunktionID

        If gbGlasProdukt And (Asc_C(CSaftmerk.merkmal3) And 1) = 0 Then
            If piFuPtr > 3 Then
                piFuPtr = piFuPtr + 2
            End If
        End If
        csFehlerzeile = iReturnID
    End Sub


    ''' <summary>
    ''' Fills the system and colour keys of tWiener slot piLage of the newest BSsprbenutzer entry,
    ''' and only those that are still empty. Only variant types "5" and "6" are handled; others
    ''' return at once. The fallback sources are the CSaftmerk saved keys, then the mapping
    ''' (negative wiener, indexed by its absolute value) or the system table (positive wiener). A
    ''' final mapping service call may override the colour key, and with a profile pointer also the
    ''' key and width.
    ''' </summary>
    Public Sub KDIP_fuelle_Sprosse_GlasProdukt(ByVal pbHolz As Boolean, _
                                               ByVal piLage As Short, _
                                               ByVal piVarPtr As Short)


        '*********************
        '*** Glasprodukte ****
        '-Seiten 1 und 2 einer Sprossenquerschnitt-Seite unterscheiden sich durch Farbe
        ' Dann Lage 1 bzw. Lage 2 aufrufen

        Dim iReturnID As Integer = csFehlerzeile
        Dim piWiener As Short
        Dim piQPtr As Short
        Dim piFarbNr As Short
        Dim sProduktTyp As String = String.Empty

        Const klFunktion As String = "KDIP_fuelle_Sprosse_GlasProdukt"
        Const klFunktionID As Integer = klModulID + 014

        csFehlerzeile = klFunktionID

        ' pbHolz selects the SSH or SSK variant table that piVarPtr indexes, so it must match the
        ' table that resolved piVarPtr.
        If pbHolz Then
            sProduktTyp = SSHsprvar(piVarPtr).typ
            piWiener = SSHspr456(SSHsprvar(piVarPtr).ptr).wiener
        Else
            sProduktTyp = SSKsprvar(piVarPtr).sTyp
            piWiener = SSKsprvar(piVarPtr).iWiener
        End If
        ' InStr is nonzero when the type is "5" or "6".
        If InStr("56", sProduktTyp) = 0 Then
            csFehlerzeile = iReturnID
            Exit Sub
        End If

        ' Type "5" takes the key from tSpr(0) when that entry is marked bNehmeProfil and has a
        ' saved key. Otherwise it takes the key from the mapping for a negative wiener or from
        ' gtSysSpr for a positive one. A wiener of 0 leaves the key empty.
        If Trim$(BSsprbenutzer(BSz.sprben).tWiener(piLage).sSystemKey) = "" Then
            'Wert vom abgelegten Tabellen-Record bzw. aus Sprossenbelegung übernehmen
            If sProduktTyp = "5" Then
                If CSaftmerk.tSpr(0).bNehmeProfil And CSaftmerk.tSpr(0).tSave.sSystemKey <> "" Then
                    BSsprbenutzer(BSz.sprben).tWiener(piLage).sSystemKey = CSaftmerk.tSpr(0).tSave.sSystemKey
                Else
                    If piWiener < 0 Then   'MAPPING
                        BSsprbenutzer(BSz.sprben).tWiener(piLage).sSystemKey = gtMapSpr(-piWiener).sSystemSprKey
                    ElseIf piWiener > 0 Then   'Systemsprosse wurde in FLEX601 angelegt
                        BSsprbenutzer(BSz.sprben).tWiener(piLage).sSystemKey = gtSysSpr(piWiener).sKey
                    End If
                End If
            Else
                ' Type "6" fills the key only when the entry has no profile pointer. The sources
                ' are the tSpr(1) saved key first, then the mapping or system entry, and those two
                ' also set the width. piQPtr stays 0 for type "5" and whenever the key was already
                ' set.
                piQPtr = BSsprbenutzer(BSz.sprben).daten.qptr(piLage)   'Die 6er Sprosen System + Farbe verschieben
                If piQPtr = 0 Then
                    If CSaftmerk.tSpr(1).bNehmeProfil And CSaftmerk.tSpr(1).tSave.sSystemKey <> "" Then
                        BSsprbenutzer(BSz.sprben).tWiener(piLage).sSystemKey = CSaftmerk.tSpr(1).tSave.sSystemKey
                    ElseIf piWiener < 0 Then   'Mapping
                        BSsprbenutzer(BSz.sprben).tWiener(piLage).sSystemKey = gtMapSpr(-piWiener).sSystemSprKey
                        BSsprbenutzer(BSz.sprben).daten.breite(piLage) = gtMapSpr(-piWiener).eBreite
                    ElseIf piWiener > 0 Then
                        BSsprbenutzer(BSz.sprben).tWiener(piLage).sSystemKey = gtSysSpr(piWiener).sKey
                        BSsprbenutzer(BSz.sprben).daten.breite(piLage) = gtSysSpr(piWiener).eBreite
                    End If
                End If
            End If
        End If
        If Trim$(BSsprbenutzer(BSz.sprben).tWiener(piLage).sSystemFarbeKey) = "" Then
            ' An empty colour key with colour number 0 takes the tSpr(1) saved colour key.
            ' piFarbNr stays 0 whenever the colour key was already set.
            piFarbNr = BSsprbenutzer(BSz.sprben).iFarbNr(piLage)   'Die 6er Sprosen System + Farbe verschieben
            If piFarbNr = 0 Then
                BSsprbenutzer(BSz.sprben).tWiener(piLage).sSystemFarbeKey = CSaftmerk.tSpr(1).tSave.sSystemFarbeKey
            End If
        End If
        ' The mapping service runs only when one of the numbers above was picked up as nonzero.
        ' Only a negative result whose mapping entry has no bFehler is applied. It replaces the
        ' colour key, and when piQPtr is positive also the system key and width. For example, type
        ' "6" with an empty key, qptr 7, and an empty colour key with colour number 0 calls the
        ' service with (7, 0).
        If piQPtr > 0 Or piFarbNr > 0 Then
            piWiener = FLLG_ServiceGlasSprossenMapping(piQPtr, piFarbNr)
            If piWiener < 0 Then
                If Not gtMapSpr(-piWiener).bFehler Then
                    BSsprbenutzer(BSz.sprben).tWiener(piLage).sSystemFarbeKey = gtMapSpr(-piWiener).sSystemSprFarbeKey
                    If piQPtr > 0 Then
                        BSsprbenutzer(BSz.sprben).tWiener(piLage).sSystemKey = gtMapSpr(-piWiener).sSystemSprKey
                        BSsprbenutzer(BSz.sprben).daten.breite(piLage) = gtMapSpr(-piWiener).eBreite
                    End If
                End If
            End If
        End If
        csFehlerzeile = iReturnID
    End Sub


    ''' <summary>
    ''' Applies replacement rule 28 to the colour keys of slot piLage of the newest BSsprbenutzer
    ''' entry. Bit 32 of iFlag applies the rule unconditionally; bit 8 applies it only when
    ''' sSystemFarbeKey equals sVon. sNach is split at Chr(1): the first part becomes
    ''' sSystemFarbeKey, the second sSystemFarbeAussenKey and the third sSystemFarbeInnenKey. Keys
    ''' without a part are left unchanged. For example, "A" &amp; Chr(1) &amp; "B" sets the colour
    ''' key to "A" and the outer key to "B", and keeps the inner key.
    ''' </summary>
    Public Sub KDIP_DiAa_ProduktSprosse(ByVal piLage As Short)
        Dim iReturnID As Integer = csFehlerzeile

        Const klFunktion As String = "KDIP_DiAa_ProduktSprosse"
        Const klFunktionID As Integer = klModulID + 016

        csFehlerzeile = klFunktionID

        Dim bSeiteBeachten As Boolean
        If gtDiAa(0).bErsetze(28) Then
            bSeiteBeachten = False
            If (gtDiAa(0).iFlag(28) And 32) > 0 Then
                bSeiteBeachten = True
            ElseIf (gtDiAa(0).iFlag(28) And 8) > 0 Then
                If BSsprbenutzer(BSz.sprben).tWiener(piLage).sSystemFarbeKey = gtDiAa(0).sVon(28) Then
                    bSeiteBeachten = True
                End If
            End If
            If bSeiteBeachten Then
                Dim varr() As String = Split(gtDiAa(0).sNach(28), Chr(1))
                BSsprbenutzer(BSz.sprben).tWiener(piLage).sSystemFarbeKey = Trim$(varr(0))
                If UBound(varr) > 0 Then
                    BSsprbenutzer(BSz.sprben).tWiener(piLage).sSystemFarbeAussenKey = Trim$(varr(1))
                    If UBound(varr) > 1 Then BSsprbenutzer(BSz.sprben).tWiener(piLage).sSystemFarbeInnenKey = Trim$(varr(2))
                End If
            End If
        End If

        csFehlerzeile = iReturnID

    End Sub
End Module
