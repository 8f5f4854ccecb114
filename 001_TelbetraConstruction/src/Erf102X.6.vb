Imports Telbetra.Construction.Text
Imports Telbetra.Construction.Types

''' <summary>
''' Die Blöcke der Nicht-Unicode-Belege (X-Typen, Texte im OEM-Zeichensatz) in die Tabellen
''' füllen, wie KDIP_fuelle* es für die Unicode-Belege tut.
''' </summary>
Partial Public Module Erf102X

    Public Sub KDIPX_fuelleBldraster(ByRef piAnz As Short, ByRef ptBldraster() As rasterseite, _
                                    ByRef pyPuffer() As Byte, ByRef ptDkopf As datenheader, _
                                    ByRef ptVkopf As variablenheader, ByRef ptPkopf As pufferheader)
        ' Reads grid side records and appends them to ptBldraster. piAnz is the caller's counter
        ' and grows by one per record, so earlier entries are kept.
        Dim iFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6017060

        Dim i As Short
        Dim rasterseitesize As Integer
        Dim sText As String = String.Empty
        Dim _rasterseite(0) As UMrasterseiteX
        Utility.Initialize(_rasterseite)
        rasterseitesize = _rasterseite(0).SizeOf()
        For i = 1 To ptDkopf.anzahl
            ReDim _rasterseite(0)
            Utility.Initialize(_rasterseite)

            Dim bytearray(rasterseitesize) As Byte
            Buffer.BlockCopy(pyPuffer, ptPkopf.zeiger, bytearray, 0, ptVkopf.lgtyp)
            _rasterseite(0).Deserialize(bytearray)
            piAnz = piAnz + 1
            ReDim Preserve ptBldraster(piAnz)
            Utility.Initialize(ptBldraster)

            ptBldraster(piAnz).ax = ByteBuffer.ToInt16(_rasterseite(0).ax.y)
            ptBldraster(piAnz).ay = ByteBuffer.ToInt16(_rasterseite(0).ay.y)
            ptBldraster(piAnz).ex = ByteBuffer.ToInt16(_rasterseite(0).ex.y)
            ptBldraster(piAnz).ey = ByteBuffer.ToInt16(_rasterseite(0).ey.y)
            ' ken keeps its null characters, unlike the other text fields.
            sText = StringTools.OemToWideChar(_rasterseite(0).ken.y, False)
            ptBldraster(piAnz).ken = sText
            ptBldraster(piAnz).mpx = ByteBuffer.ToInt16(_rasterseite(0).mpx.y)
            ptBldraster(piAnz).mpy = ByteBuffer.ToInt16(_rasterseite(0).mpy.y)
            ptBldraster(piAnz).radius = ByteBuffer.ToInt16(_rasterseite(0).radius.y)
            ptBldraster(piAnz).startwinkel = ByteBuffer.ToInt16(_rasterseite(0).startwinkel.y)
            ptBldraster(piAnz).endwinkel = ByteBuffer.ToInt16(_rasterseite(0).endwinkel.y)
            ptBldraster(piAnz).vorrang = StringTools.Chr(_rasterseite(0).vorrang)
            ptPkopf.zeiger = CShort(ptPkopf.zeiger + ptVkopf.lgtyp)
        Next
        csFehlerzeile = iFehlerzeile
    End Sub


    Public Sub KDIPX_fuelleBogentab(ByRef piAnz As Short, ByRef ptBogentab() As bogeneingabe, _
                                   ByRef pyPuffer() As Byte, ByRef ptDkopf As datenheader, _
                                   ByRef ptVkopf As variablenheader, ByRef ptPkopf As pufferheader)
        ' Reads arc entries into ptBogentab, appending after piAnz existing entries. stich and the
        ' two k3p values are kept as text, and radius is kept as bytes.
        Dim iFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6017072

        Dim i As Short
        Dim j As Short
        Dim bogeneingabesize As Integer
        Dim sText As String = String.Empty
        Dim _bogeneingabe(0) As UMbogeneingabeX
        Utility.Initialize(_bogeneingabe)
        bogeneingabesize = _bogeneingabe(0).SizeOf()
        For i = 1 To ptDkopf.anzahl
            ReDim _bogeneingabe(0)
            Utility.Initialize(_bogeneingabe)

            Dim bytearray(bogeneingabesize) As Byte
            Buffer.BlockCopy(pyPuffer, ptPkopf.zeiger, bytearray, 0, ptVkopf.lgtyp)
            _bogeneingabe(0).Deserialize(bytearray)

            piAnz = piAnz + 1
            ReDim Preserve ptBogentab(piAnz)
            Utility.Initialize(ptBogentab)

            ptBogentab(piAnz).bldrnr = ByteBuffer.ToInt16(_bogeneingabe(0).bldrnr.y)
            ptBogentab(piAnz).eax = ByteBuffer.ToInt16(_bogeneingabe(0).eax.y)
            ptBogentab(piAnz).eay = ByteBuffer.ToInt16(_bogeneingabe(0).eay.y)
            ' The radius is kept as bytes; the OEM text becomes the two-byte characters of the table.
            ALLG_ByteInByte(1, 0, System.Text.Encoding.Unicode.GetBytes(StringTools.OemToWideChar(_bogeneingabe(0).radius.y, False)), ptBogentab(piAnz).radius.y)
            sText = StringTools.OemToWideChar(_bogeneingabe(0).stich.y)
            ptBogentab(piAnz).stich = sText
            ' k3p is 1-based in the table and 0-based in the record.
            For j = 1 To 2
                sText = StringTools.OemToWideChar(_bogeneingabe(0).k3p(j - 1).y)
                ptBogentab(piAnz).k3p(j) = sText
            Next
            ptBogentab(piAnz).bax = ByteBuffer.ToInt16(_bogeneingabe(0).bax.y)
            ptBogentab(piAnz).bay = ByteBuffer.ToInt16(_bogeneingabe(0).bay.y)
            ptBogentab(piAnz).bex = ByteBuffer.ToInt16(_bogeneingabe(0).bex.y)
            ptBogentab(piAnz).bey = ByteBuffer.ToInt16(_bogeneingabe(0).bey.y)
            ptPkopf.zeiger = CShort(ptPkopf.zeiger + ptVkopf.lgtyp)
        Next
        csFehlerzeile = iFehlerzeile
    End Sub


    Public Sub KDIPX_fuelleFeldupd(ByVal piWas As Short, _
                                  ByRef pyPuffer() As Byte, _
                                  ByRef ptDkopf As datenheader, _
                                  ByRef ptVkopf As variablenheader, _
                                  ByRef ptPkopf As pufferheader)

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

        ' csFehlerzeile carries the ID of the running routine, and the caller's value kept in
        ' iReturnID is put back on every exit. Each ID is klModulID plus the routine's own number,
        ' e.g. 6251002 here.
        csFehlerzeile = klFunktionID

        Dim tUMfeldupd(0) As UMfeldupdateX

        Utility.Initialize(tUMfeldupd)

        bSprossenLeisteHolz = False
        If CSaftmerk.material.IsWoodOrWoodAluminum Then
            bSprossenLeisteHolz = True
        End If

        ln = tUMfeldupd(0).SizeOf
        For impos = 1 To ptDkopf.anzahl

            ReDim tUMfeldupd(0)
            Utility.Initialize(tUMfeldupd)

            ' A new array is zero-filled for each record, so when lgtyp is shorter than the
            ' structure the trailing fields deserialize as zeros. lgtyp must not exceed ln + 1,
            ' the size of this array, or BlockCopy throws.
            Dim yByteArray(ln) As Byte
            System.Buffer.BlockCopy(pyPuffer, ptPkopf.zeiger, yByteArray, 0, ptVkopf.lgtyp)
            tUMfeldupd(0).Deserialize(yByteArray)

            BSz.feldupd = BSz.feldupd + 1
            ' Entries are one-based; index 0 of BSfeldupd stays unused.
            ReDim Preserve BSfeldupd(BSz.feldupd)
            Utility.Initialize(BSfeldupd)

            ' Stored "E" and "Z" become codes 1 and 2; any other byte is kept as it is.
            Select Case StringTools.Chr(tUMfeldupd(0).kzstulp)
                Case "E"
                    tUMfeldupd(0).kzstulp = 1
                Case "Z"
                    tUMfeldupd(0).kzstulp = 2
            End Select
            BSfeldupd(BSz.feldupd).kzstulp = StringTools.Chr(tUMfeldupd(0).kzstulp)
            BSfeldupd(BSz.feldupd).ebene = StringTools.Chr(tUMfeldupd(0).ebene)
            BSfeldupd(BSz.feldupd).rang = StringTools.Chr(tUMfeldupd(0).rang)
            BSfeldupd(BSz.feldupd).webvon = StringTools.Chr(tUMfeldupd(0).webvon)
            BSfeldupd(BSz.feldupd).webbis = StringTools.Chr(tUMfeldupd(0).webbis)
            BSfeldupd(BSz.feldupd).sebvon = StringTools.Chr(tUMfeldupd(0).sebvon)
            BSfeldupd(BSz.feldupd).sebbis = StringTools.Chr(tUMfeldupd(0).sebbis)
            ' Record arrays are zero-based, the target arrays one-based.
            For im2 = 1 To 4
                BSfeldupd(BSz.feldupd).sIdNr(im2) = tUMfeldupd(0).sIdNr(im2 - 1)
                BSfeldupd(BSz.feldupd).sIdWo(im2) = tUMfeldupd(0).sIdWo(im2 - 1)
            Next im2
            For im2 = 1 To 2
                BSfeldupd(BSz.feldupd).anzsch(im2) = ByteBuffer.ToInt16(tUMfeldupd(0).anzsch(im2 - 1).y)
                ' With bit 4 of piWas the stored fuptr values are ignored. Slot 1 becomes 3 or 1
                ' depending on bMerkeStulp, and slot 2 becomes 2. bMerkeStulp is only set further
                ' down by the sash system lookup, so here it still holds the previous record's
                ' result, and False for the first record.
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
                KDIP_Fuptr_Anpassen(BSfeldupd(BSz.feldupd).fuptr(im2))
            Next im2 'anzsch und fptr

            For im2 = 1 To 4
                BSfeldupd(BSz.feldupd).iStVar(im2) = ByteBuffer.ToInt16(tUMfeldupd(0).iStVar(im2 - 1).y)
            Next im2
            avon1 = StringTools.OemToWideChar(tUMfeldupd(0).beschlag.y)
            skey = Trim(avon1)

            ' The non-Unicode record carries no fitting manufacturer.
            anach = String.Empty
            If anach <> "" And Trim(CSaftmerk.beschlag.ToString) <> gtVerglGrdDat.sBeschlag Then
                'Hersteller nur beachten wenn ausplant
                bPreisSeitenstulp = True
            Else
                bPreisSeitenstulp = False
            End If
            BSfeldupd(BSz.feldupd).bptr = MBBS_LesenBeschlag(String.Empty, anach, skey, bPreisSeitenstulp, True)

            avon1 = StringTools.OemToWideChar(tUMfeldupd(0).flgsystem(0).y)
            avon1 = Trim(avon1)
            ' The non-Unicode record carries no system variant.

            Dim s1 As Char 'wird gebraucht von : ALLG_SetzeBit
            Dim bSeiteBeachten As Boolean
            Dim bNachbehandelt As Boolean
            ' Rule 2 rewrites the system name in avon1 and rule 26 the variant in avon2, but only
            ' when the probe lookup reports bMerkeStulp False. Rules 3 and 27 below apply only
            ' when it is True. The probe runs with xsAllgVerw set to "OM", which is cleared right
            ' after.
            If gtDiAa(0).bErsetze(2) Or gtDiAa(0).bErsetze(26) Then
                bSeiteBeachten = False
                bNachbehandelt = False
                xsAllgVerw = "OM"
                KDIP_zeigerFlgsystem(bSprossenLeisteHolz, avon1, bMerkeStulp, avon2)
                xsAllgVerw = ""
                If bMerkeStulp = False Then
                    If gtDiAa(0).bErsetze(2) = True Then
                        ' Flag bit 32 replaces every value, and bit 8 only a value equal to sVon.
                        ' With neither bit set nothing is replaced. A replacement sets bit 128 of
                        ' kzstulp unless bit 4 of piWas is set.
                        If (gtDiAa(0).iFlag(2) And 32) > 0 Then
                            bSeiteBeachten = True
                        ElseIf (gtDiAa(0).iFlag(2) And 8) > 0 Then
                            If avon1 = gtDiAa(0).sVon(2) Then
                                bSeiteBeachten = True
                            End If
                        End If
                        If bSeiteBeachten Then
                            ' With piWas bit 4 set the value is still replaced; only the marker
                            ' bit is left out.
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
            ' This second probe runs on avon1 as possibly replaced above, so a system swapped in
            ' by rule 2 is checked again and can fall under rules 3 and 27. Both flags are reset
            ' here, so after this block they reflect only rules 3 and 27.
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
            ' bSeiteBeachten and bNachbehandelt hold the result of the last block that ran. The
            ' final lookup gets xsAllgVerw "OM" only when neither of them replaced anything.
            If gtDiAa(0).bErsetze(2) Or gtDiAa(0).bErsetze(26) Or gtDiAa(0).bErsetze(3) Or gtDiAa(0).bErsetze(27) Then
                If (Not bSeiteBeachten) And (Not bNachbehandelt) Then
                    xsAllgVerw = "OM"
                End If
            End If
            BSfeldupd(BSz.feldupd).sysptr(1) = KDIP_zeigerFlgsystem(bSprossenLeisteHolz, avon1, bMerkeStulp, avon2)
            xsAllgVerw = ""
            If CSaftmerk.material.IsWoodAluminum Then
                ' sysptr(1) is checked first because 0 means not found and must not index SSHflgs.
                If BSfeldupd(BSz.feldupd).sysptr(1) > 0 Then
                    BSfeldupd(BSz.feldupd).sysptr(2) = SSHflgs(BSfeldupd(BSz.feldupd).sysptr(1)).sysalu
                End If
            End If

            ' The pointer can move on here because all remaining fields come from the copied
            ' record, not from pyPuffer.
            ptPkopf.zeiger = ptPkopf.zeiger + ptVkopf.lgtyp

            'Fluegeltyp
            avon1 = StringTools.OemToWideChar(tUMfeldupd(0).flgtyp.y)

            If Left$(avon1, 1) = StringTools.Chr(24) Then
                avon1 = StringTools.OemToWideChar(tUMfeldupd(0).flgtyp.y, False)
            Else
                avon1 = StringTools.OemToWideChar(tUMfeldupd(0).flgtyp.y)
            End If
            avon1 = avon1 & StringTools.OemToWideChar(tUMfeldupd(0).sFlgtypErg.y, True)
            ' The sash type is resolved only for pgmversion "4" or xiProgramm 2. Price table and
            ' profile container also need xiProgramm 1, so for that program they depend on
            ' pgmversion "4".
            If Trim$(avon1) <> String.Empty And (CSaftmerk.pgmversion = "4" Or xiProgramm = 2) Then
                BSfeldupd(BSz.feldupd).etptr = EZT_ZeigerFluegelTyp(avon1)
                If xiProgramm = 1 Then
                    avon1 = StringTools.OemToWideChar(tUMfeldupd(0).preistab.y)
                    avon1 = avon1 & StringTools.OemToWideChar(tUMfeldupd(0).sPreistabErg.y, True)
                    If Trim$(avon1) <> String.Empty Then
                        BSfeldupd(BSz.feldupd).ptptr = EZT_ZeigerPreistab(avon1)
                    End If
                End If
            End If


            BSfeldupd(BSz.feldupd).sModusAuf = StringTools.Chr(tUMfeldupd(0).sModusAuf)
            avon1 = StringTools.OemToWideChar(tUMfeldupd(0).sAufschlag.y)
            BSfeldupd(BSz.feldupd).sAufschlag = avon1

            ' The non-Unicode record holds the handle position as Int16 only.
            BSfeldupd(BSz.feldupd).eGriffsitz = ByteBuffer.ToInt16(tUMfeldupd(0).iGriffsitz.y)
            avon1 = StringTools.OemToWideChar(tUMfeldupd(0).sGriffsitz.y, True)
            BSfeldupd(BSz.feldupd).sGriffsitz = avon1
            ' With bit &H20 of kzstulp set, a handle position of six blanks is stored as -1. This
            ' test is unaffected by the 128 marker that may have been set above.
            If (Asc_C(BSfeldupd(BSz.feldupd).kzstulp) And &H20) = &H20 Then
                If BSfeldupd(BSz.feldupd).sGriffsitz = Space(6) Then BSfeldupd(BSz.feldupd).eGriffsitz = -1.0

            End If

            'Einleger
            iNrER = ByteBuffer.ToInt16(tUMfeldupd(0).iNrER.y)
            ' A field with iNrER above 0 belongs to group iNrER. iWoEckigRund 2 puts it into
            ' BSflgER, and any other value into BSeinlER. The array grows to iNrER when needed,
            ' and the field index is appended to sFeld, so one group collects all its fields.
            If iNrER > 0 Then
                If CByte(ByteBuffer.ToInt16(tUMfeldupd(0).iWoEckigRund.y)) = 2 Then
                    If iNrER > UBound(BSflgER) Then
                        BSz.iFlgER = iNrER
                        ReDim Preserve BSflgER(BSz.iFlgER)
                        Utility.Initialize(BSflgER)
                    End If
                    BSflgER(iNrER).sFeld = BSflgER(iNrER).sFeld & GetString(BSz.feldupd)
                    BSflgER(iNrER).yModusEckigRund = CByte(ByteBuffer.ToInt16(tUMfeldupd(0).iModusEckigRund.y))
                    avon1 = StringTools.OemToWideChar(tUMfeldupd(0).sStichEckigRund.y)
                    BSflgER(iNrER).sStich = Trim$(avon1)
                    ' Val reads the leading number with a period as decimal point regardless of
                    ' culture, e.g. "12.5" gives 12.5. Non-numeric text gives 0.
                    BSflgER(iNrER).eStich = Val(BSflgER(iNrER).sStich)

                Else
                    If iNrER > UBound(BSeinlER) Then
                        BSz.iEinlER = iNrER
                        ReDim Preserve BSeinlER(BSz.iEinlER)
                        Utility.Initialize(BSeinlER)
                    End If
                    BSeinlER(iNrER).sFeld = BSeinlER(iNrER).sFeld & GetString(BSz.feldupd)
                    BSeinlER(iNrER).yModusEckigRund = CByte(ByteBuffer.ToInt16(tUMfeldupd(0).iModusEckigRund.y))
                    avon1 = StringTools.OemToWideChar(tUMfeldupd(0).sStichEckigRund.y)
                    BSeinlER(iNrER).sStich = Trim$(avon1)
                    BSeinlER(iNrER).eStich = Val(BSeinlER(iNrER).sStich)

                End If
            End If


        Next impos
        csFehlerzeile = iReturnID
    End Sub


	Public Sub KDIPX_fuelleKantetab(ByRef piAnz As Short, ByRef ptKantetab() As kanteneingabe, _
			ByRef pyPuffer As Byte(), ByRef ptDkopf As datenheader, ByRef ptVkopf As variablenheader, _
			ByRef ptPkopf As pufferheader)

		Dim i As Short
		Dim iLen As Integer
		Dim sTmp As String

		Dim iFehlerzeile As Integer = csFehlerzeile
		csFehlerzeile = 6017078

		sTmp = ""

		Dim tKante(0) As Types.UMkanteneingabeX
		Utility.Initialize(tKante)
		iLen = tKante(0).SizeOf()

		With ptDkopf
			For i = 1 To .anzahl
				ReDim tKante(0)
				Utility.Initialize(tKante)

				Dim pyTemp As Byte() = New Byte(iLen) {}

				Array.Copy(pyPuffer, ptPkopf.zeiger, pyTemp, 0, ptVkopf.lgtyp)

				tKante(0).Deserialize(pyTemp)

				piAnz = piAnz + 1

				ReDim Preserve ptKantetab(piAnz)

				Utility.Initialize(ptKantetab)

				ptKantetab(piAnz).iBldrNr = ByteBuffer.ToInt16(tKante(0).iBldrNr.y)
				ptKantetab(piAnz).iEax = ByteBuffer.ToInt16(tKante(0).iEax.y)
				ptKantetab(piAnz).iEay = ByteBuffer.ToInt16(tKante(0).iEay.y)
				sTmp = StringTools.OemToWideChar(tKante(0).sEingabe.y)
				ptKantetab(piAnz).sEingabe = sTmp
				ptKantetab(piAnz).eWert = ByteBuffer.ToSingle(tKante(0).eWert.y)
				ptPkopf.zeiger = ptPkopf.zeiger + ptVkopf.lgtyp
			Next i
		End With

		csFehlerzeile = iFehlerzeile

	End Sub


	Public Sub KDIPX_fuellePfSuchKrit(ByRef piAnz As Short, ByRef ptBS0pfupd() As Tpfostensuchkriterien, _
			ByRef pyPuffer As Byte(), ByRef ptDkopf As datenheader, ByRef ptVkopf As variablenheader, _
			ByRef ptPkopf As pufferheader)
		Dim i, j As Short
		Dim sTmp As String
		Dim iLen As Integer

		Dim iFehlerzeile As Integer = csFehlerzeile
		csFehlerzeile = 6017076

		sTmp = ""

		Dim tPfSuch(0) As Types.UMTpfostensuchkriterienX
		Utility.Initialize(tPfSuch)
		iLen = tPfSuch(0).SizeOf()

		With ptDkopf
			For i = 1 To .anzahl
				ReDim tPfSuch(0)
				Utility.Initialize(tPfSuch)

				' The temp buffer holds iLen + 1 bytes. Array.Copy throws if lgtyp is larger than
				' that or runs past the end of pyPuffer.
				Dim pyTemp As Byte() = New Byte(iLen) {}

				' zeiger is used here as a 0-based offset.
				Array.Copy(pyPuffer, ptPkopf.zeiger, pyTemp, 0, ptVkopf.lgtyp)

				tPfSuch(0).Deserialize(pyTemp)

				' Appends after the caller's current count. Entries start at index 1, and index 0
				' is left unused.
				piAnz = piAnz + 1

				ReDim Preserve ptBS0pfupd(piAnz)

				Utility.Initialize(ptBS0pfupd)

				ptBS0pfupd(piAnz).kz = StringTools.Chr(tPfSuch(0).kz)
				ptBS0pfupd(piAnz).pnr = ByteBuffer.ToInt16(tPfSuch(0).pnr.y)

				' The target such() is 1-based and the raw record is 0-based, so slot j is read
				' from such(j - 1).
				For j = 1 To 4
					ptBS0pfupd(piAnz).such(j).snr = ByteBuffer.ToInt16(tPfSuch(0).such(j - 1).snr.y)
					ptBS0pfupd(piAnz).such(j).lgrz = StringTools.Chr(tPfSuch(0).such(j - 1).lgrz)
					ptBS0pfupd(piAnz).such(j).rgrz = StringTools.Chr(tPfSuch(0).such(j - 1).rgrz)
				Next j

				ptPkopf.zeiger = ptPkopf.zeiger + ptVkopf.lgtyp
			Next i
		End With

		csFehlerzeile = iFehlerzeile

	End Sub


	Public Sub KDIPX_fuellePmff(ByRef piAnz As Short, ByRef ptBS0pmff() As TprsmachtbldFolge, _
			ByRef pyPuffer As Byte(), ByRef ptDkopf As datenheader, ByRef ptVkopf As variablenheader, _
			ByRef ptPkopf As pufferheader)
		Dim i As Short
		Dim iLen As Integer
		Dim sTmp As String

		Dim iFehlerzeile As Integer = csFehlerzeile
		csFehlerzeile = 6017080

		sTmp = ""

		Dim tFolge(0) As Types.UMTprsmachtbldFolgeX
		Utility.Initialize(tFolge)
		iLen = tFolge(0).SizeOf()

		With ptDkopf
			For i = 1 To .anzahl
				ReDim tFolge(0)
				Utility.Initialize(tFolge)

				Dim pyTemp As Byte() = New Byte(iLen) {}

				Array.Copy(pyPuffer, ptPkopf.zeiger, pyTemp, 0, ptVkopf.lgtyp)

				tFolge(0).Deserialize(pyTemp)

				piAnz = piAnz + 1

				ReDim Preserve ptBS0pmff(piAnz)

				Utility.Initialize(ptBS0pmff)

				ptBS0pmff(piAnz).iPnr = ByteBuffer.ToInt16(tFolge(0).iPnr.y)
				ptBS0pmff(piAnz).sLage = StringTools.Chr(tFolge(0).sLage)
				ptPkopf.zeiger = ptPkopf.zeiger + ptVkopf.lgtyp
			Next i
		End With

		csFehlerzeile = iFehlerzeile

	End Sub


    Public Sub KDIPX_fuellePrstab(ByRef pyPuffer() As Byte, ByRef ptDkopf As datenheader, _
                                 ByRef ptVkopf As variablenheader, ByRef ptPkopf As pufferheader)
        ' Reads ptDkopf.anzahl profile records starting at ptPkopf.zeiger and appends them to the
        ' module table prstab. anzprs is the shared counter for that table. The offset is passed
        ' ByRef, so the caller continues after the last record read.
        Dim iFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6017058

        Dim i As Short
        Dim j As Short
        Dim prssatzsize As Integer
        Dim sText As String = String.Empty

        Dim _prssatz(0) As UMprssatzX
        Utility.Initialize(_prssatz)
        prssatzsize = _prssatz(0).SizeOf()
        ' A count of zero or less runs no iteration and leaves the offset unchanged.
        For i = 1 To ptDkopf.anzahl
            ReDim _prssatz(0)
            Utility.Initialize(_prssatz)

            ' The array holds SizeOf()+1 bytes because a VB bound is an upper index, but only
            ' lgtyp bytes are copied into it. If lgtyp exceeds the array or runs past the end of
            ' pyPuffer, BlockCopy throws ArgumentException before the record is appended. Records
            ' appended earlier in the loop stay in the table.
            Dim bytearray(prssatzsize) As Byte
            Buffer.BlockCopy(pyPuffer, ptPkopf.zeiger, bytearray, 0, ptVkopf.lgtyp)
            _prssatz(0).Deserialize(bytearray)

            ' The counter is raised before the ReDim, so table entries start at index 1 and new
            ' records follow the existing ones.
            anzprs = anzprs + 1
            ReDim Preserve prstab(anzprs)
            Utility.Initialize(prstab)

            prstab(anzprs).kode = ByteBuffer.ToInt16(_prssatz(0).kode.y)
            prstab(anzprs).ax = ByteBuffer.ToInt16(_prssatz(0).ax.y)
            prstab(anzprs).ay = ByteBuffer.ToInt16(_prssatz(0).ay.y)
            prstab(anzprs).ex = ByteBuffer.ToInt16(_prssatz(0).ex.y)
            prstab(anzprs).ey = ByteBuffer.ToInt16(_prssatz(0).ey.y)
            prstab(anzprs).nr1 = ByteBuffer.ToInt16(_prssatz(0).nr1.y)
            prstab(anzprs).nr2 = ByteBuffer.ToInt16(_prssatz(0).nr2.y)
            ' koppl and kpsys are 1-based in the table and 0-based in the record, hence j - 1.
            For j = 1 To 2
                prstab(anzprs).koppl(j) = StringTools.Chr(_prssatz(0).koppl(j - 1))
            Next
            prstab(anzprs).ident = StringTools.Chr(_prssatz(0).ident)
            For j = 1 To 2
                ' sText is reused for every string field, so each field takes its value at the
                ' moment of assignment.
                sText = StringTools.OemToWideChar((_prssatz(0).kpsys(j - 1)).y)
                prstab(anzprs).kpsys(j) = sText
            Next
            ' The next record is read at this offset, so every record in the buffer must be
            ' exactly lgtyp bytes long. CShort throws OverflowException once the offset passes
            ' 32767.
            ptPkopf.zeiger = CShort(ptPkopf.zeiger + ptVkopf.lgtyp)
        Next
        csFehlerzeile = iFehlerzeile
    End Sub


	Sub KDIPX_fuelleUmrissBerechnet(ByRef pyPuffer As Byte(), ByRef ptDkopf As datenheader, ByRef ptVkopf As variablenheader, ByRef ptPkopf As pufferheader)
		Dim i As Short
		Dim iLen As Integer
		Dim sTmp As String

		Dim iFehlerzeile As Integer = csFehlerzeile
		csFehlerzeile = 6017082

		sTmp = ""
		Dim tMasse(0) As Types.UMBerechneteMasseX
		Utility.Initialize(tMasse)
		iLen = tMasse(0).SizeOf()
		With ptDkopf
			For i = 1 To .anzahl
				ReDim tMasse(0)
				Utility.Initialize(tMasse)

				Dim pyTemp As Byte() = New Byte(iLen) {}

				Array.Copy(pyPuffer, ptPkopf.zeiger, pyTemp, 0, ptVkopf.lgtyp)

				tMasse(0).Deserialize(pyTemp)

				giAnzBerMass = giAnzBerMass + 1

				ReDim Preserve gtBerMass(giAnzBerMass)

				Utility.Initialize(gtBerMass)

				gtBerMass(giAnzBerMass).sWas = StringTools.Chr(tMasse(0).sWas)

				gtBerMass(giAnzBerMass).iIdx = ByteBuffer.ToInt16(tMasse(0).iIdx.y)
				gtBerMass(giAnzBerMass).iBedingNr = ByteBuffer.ToInt16(tMasse(0).iBedingNr.y)
				sTmp = StringTools.OemToWideChar(tMasse(0).sBerechnetAus.y)

				' The star test runs before RTrim, so a star followed by blanks is not recognised.
				' For example, "AB*" sets bAusF3 and stores "AB".
				If Right(sTmp, 1) = "*" Then
					gtBerMass(giAnzBerMass).bAusF3 = True
					sTmp = Left(sTmp, Len(sTmp) - 1)
				End If

				gtBerMass(giAnzBerMass).sBerechnetAus = RTrim(sTmp)

				ptPkopf.zeiger = ptPkopf.zeiger + ptVkopf.lgtyp
			Next i
		End With
		csFehlerzeile = iFehlerzeile
	End Sub


    Public Sub KDIPX_fuelleVbldrutab(ByRef piAnz As Short, ByRef ptVbldrutab() As utlg, _
                                    ByRef pyPuffer() As Byte, ByRef ptDkopf As datenheader, _
                                    ByRef ptVkopf As variablenheader, ByRef ptPkopf As pufferheader)
        ' Reads division records into ptVbldrutab, appending after piAnz existing entries. The
        ' offset advances by lgtyp per record.
        Dim iFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6017062

        Dim i As Short
        Dim j As Short
        Dim utlgsize As Integer
        Dim sText As String = String.Empty
        Dim _utlg(0) As UMutlgX
        Utility.Initialize(_utlg)
        utlgsize = _utlg(0).SizeOf()
        For i = 1 To ptDkopf.anzahl
            ReDim _utlg(0)
            Utility.Initialize(_utlg)

            Dim bytearray(utlgsize) As Byte
            Buffer.BlockCopy(pyPuffer, ptPkopf.zeiger, bytearray, 0, ptVkopf.lgtyp)
            _utlg(0).Deserialize(bytearray)

            piAnz = piAnz + 1
            ReDim Preserve ptVbldrutab(piAnz)
            Utility.Initialize(ptVbldrutab)

            ptVbldrutab(piAnz).kennung = StringTools.Chr(_utlg(0).kennung)
            ' bldrnr holds five entries at indices 1 to 5, read from record slots 0 to 4.
            For j = 1 To 5
                ptVbldrutab(piAnz).bldrnr(j) = ByteBuffer.ToInt16(_utlg(0).bldrnr(j - 1).y)
            Next
            ptVbldrutab(piAnz).eax = ByteBuffer.ToInt16(_utlg(0).eax.y)
            ptVbldrutab(piAnz).eay = ByteBuffer.ToInt16(_utlg(0).eay.y)
            ptVbldrutab(piAnz).sperre = StringTools.Chr(_utlg(0).sperre)
            sText = StringTools.OemToWideChar(_utlg(0).eingabe.y)
            ptVbldrutab(piAnz).eingabe = sText
            ptVbldrutab(piAnz).wert = ByteBuffer.ToSingle(_utlg(0).wert.y)
            ptVbldrutab(piAnz).koord1 = ByteBuffer.ToInt16(_utlg(0).koord1.y)
            ptVbldrutab(piAnz).koord2 = ByteBuffer.ToInt16(_utlg(0).koord2.y)
            ' m_x is only set for the identifiers "O" and "U". For any other identifier this
            ' routine leaves m_x as it is.
            Select Case ptVbldrutab(piAnz).kennung
                Case "O"c, "U"c
                    ' The midpoint is computed in Double and CShort rounds halves to even. For
                    ' example, koord1 = 100 and koord2 = 205 give 152.5, which is stored as 152,
                    ' while koord2 = 207 gives 153.5, which is stored as 154.
                    ptVbldrutab(piAnz).m_x = CShort(ptVbldrutab(piAnz).koord1 + (ptVbldrutab(piAnz).koord2 - ptVbldrutab(piAnz).koord1) / 2)
                Case Else

            End Select
            ptPkopf.zeiger = CShort(ptPkopf.zeiger + ptVkopf.lgtyp)
        Next
        csFehlerzeile = iFehlerzeile
    End Sub


    Public Sub KDIPX_fuelleVlutab(ByRef piAnz As Short, ByRef ptVlutab() As lufteingabe, _
                                 ByRef pyPuffer() As Byte, ByRef ptDkopf As datenheader, _
                                 ByRef ptVkopf As variablenheader, ByRef ptPkopf As pufferheader)
        ' Reads air gap entries into ptVlutab: the entry point and the input text only.
        Dim iFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6017064

        Dim i As Short
        Dim lufteingabesize As Integer
        Dim sText As String = String.Empty
        Dim _lufteingabe(0) As UMlufteingabeX
        Utility.Initialize(_lufteingabe)
        lufteingabesize = _lufteingabe(0).SizeOf()
        For i = 1 To ptDkopf.anzahl
            ReDim _lufteingabe(0)
            Utility.Initialize(_lufteingabe)

            Dim bytearray(lufteingabesize) As Byte
            Buffer.BlockCopy(pyPuffer, ptPkopf.zeiger, bytearray, 0, ptVkopf.lgtyp)
            _lufteingabe(0).Deserialize(bytearray)

            piAnz = piAnz + 1
            ReDim Preserve ptVlutab(piAnz)
            Utility.Initialize(ptVlutab)

            ptVlutab(piAnz).eax = ByteBuffer.ToInt16(_lufteingabe(0).eax.y)
            ptVlutab(piAnz).eay = ByteBuffer.ToInt16(_lufteingabe(0).eay.y)
            sText = StringTools.OemToWideChar(_lufteingabe(0).eingabe.y)
            ptVlutab(piAnz).eingabe = sText
            ptPkopf.zeiger = CShort(ptPkopf.zeiger + ptVkopf.lgtyp)
        Next
        csFehlerzeile = iFehlerzeile
    End Sub


    Public Sub KDIPX_fuelleVprutab(ByRef piAnz As Short, ByRef ptTab() As prsutlg, _
                                  ByRef pyPuffer() As Byte, ByRef ptDkopf As datenheader, _
                                  ByRef ptVkopf As variablenheader, ByRef ptPkopf As pufferheader)
        ' Reads profile division records into ptTab. Each record carries two ends (koord, typ,
        ' merkmal, ken, nr), one division flag and one input value.
        Dim iFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6017066

        Dim i As Short
        Dim prsutlgsize As Integer
        Dim sText As String = String.Empty
        Dim _prsutlg(0) As UMprsutlgX
        Utility.Initialize(_prsutlg)
        prsutlgsize = _prsutlg(0).SizeOf()
        For i = 1 To ptDkopf.anzahl
            ReDim _prsutlg(0)
            Utility.Initialize(_prsutlg)

            Dim bytearray(prsutlgsize) As Byte
            Buffer.BlockCopy(pyPuffer, ptPkopf.zeiger, bytearray, 0, ptVkopf.lgtyp)
            _prsutlg(0).Deserialize(bytearray)

            piAnz = piAnz + 1
            ReDim Preserve ptTab(piAnz)
            Utility.Initialize(ptTab)

            ptTab(piAnz).koord1 = ByteBuffer.ToInt16(_prsutlg(0).koord1.y)
            ptTab(piAnz).typ1 = StringTools.Chr(_prsutlg(0).typ1)
            ptTab(piAnz).merkmal1 = StringTools.Chr(_prsutlg(0).merkmal1)
            ptTab(piAnz).ken1 = StringTools.Chr(_prsutlg(0).ken1)
            ptTab(piAnz).nr1 = ByteBuffer.ToInt16(_prsutlg(0).nr1.y)
            ptTab(piAnz).koord2 = ByteBuffer.ToInt16(_prsutlg(0).koord2.y)
            ptTab(piAnz).typ2 = StringTools.Chr(_prsutlg(0).typ2)
            ptTab(piAnz).merkmal2 = StringTools.Chr(_prsutlg(0).merkmal2)
            ptTab(piAnz).ken2 = StringTools.Chr(_prsutlg(0).ken2)
            ptTab(piAnz).nr2 = ByteBuffer.ToInt16(_prsutlg(0).nr2.y)
            ptTab(piAnz).teilung = StringTools.Chr(_prsutlg(0).teilung)
            ptTab(piAnz).eax = ByteBuffer.ToInt16(_prsutlg(0).eax.y)
            ptTab(piAnz).eay = ByteBuffer.ToInt16(_prsutlg(0).eay.y)
            sText = StringTools.OemToWideChar(_prsutlg(0).eingabe.y)
            ptTab(piAnz).eingabe = sText
            ptTab(piAnz).sperre = StringTools.Chr(_prsutlg(0).sperre)
            ' wert is read as Single, not Int16 like the coordinates.
            ptTab(piAnz).wert = ByteBuffer.ToSingle(_prsutlg(0).wert.y)
            ptPkopf.zeiger = CShort(ptPkopf.zeiger + ptVkopf.lgtyp)
        Next
        csFehlerzeile = iFehlerzeile
    End Sub


    Public Sub KDIPX_fuelleVsutab(ByRef pyPuffer() As Byte, ByRef ptDkopf As datenheader, _
                                 ByRef ptVkopf As variablenheader, ByRef ptPkopf As pufferheader)
        ' Reads corner detail records into the module table vsutab. CSanzschr is the shared
        ' counter, not a parameter, so repeated calls keep appending to the same table.
        Dim iFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6017068

        Dim x As Short
        Dim i As Short
        Dim j As Short
        Dim schrutlgsize As Integer
        Dim sText As String = String.Empty

        Dim _schrutlg(0) As UMschrutlgX
        Utility.Initialize(_schrutlg)
        schrutlgsize = _schrutlg(0).SizeOf()
        For i = 1 To ptDkopf.anzahl
            ReDim _schrutlg(0)
            Utility.Initialize(_schrutlg)

            Dim bytearray(schrutlgsize) As Byte
            Buffer.BlockCopy(pyPuffer, ptPkopf.zeiger, bytearray, 0, ptVkopf.lgtyp)
            _schrutlg(0).Deserialize(bytearray)

            ' The counter is raised before the ReDim, so vsutab entries start at index 1.
            CSanzschr = CSanzschr + 1
            ReDim Preserve vsutab(CSanzschr)
            Utility.Initialize(vsutab)

            vsutab(CSanzschr).snr = ByteBuffer.ToInt16(_schrutlg(0).snr.y)
            ' ecke is indexed 0 to 1 both in the record and in the table. Its inner arrays smit,
            ' mass and para are 1-based in the table.
            For j = 0 To 1
                vsutab(CSanzschr).ecke(j).enr = ByteBuffer.ToInt16(_schrutlg(0).ecke(j).enr.y)
                vsutab(CSanzschr).ecke(j).eckax = ByteBuffer.ToInt16(_schrutlg(0).ecke(j).eckax.y)
                vsutab(CSanzschr).ecke(j).eckay = ByteBuffer.ToInt16(_schrutlg(0).ecke(j).eckay.y)
                ' erftyp keeps its null characters, the mass strings do not.
                sText = StringTools.OemToWideChar(_schrutlg(0).ecke(j).erftyp.y, False)
                vsutab(CSanzschr).ecke(j).erftyp = sText
                vsutab(CSanzschr).ecke(j).anzein = ByteBuffer.ToInt16(_schrutlg(0).ecke(j).anzein.y)
                For x = 1 To 2
                    vsutab(CSanzschr).ecke(j).smit(x) = ByteBuffer.ToInt16(_schrutlg(0).ecke(j).smit(x - 1).y)
                Next
                For x = 1 To 3
                    sText = StringTools.OemToWideChar(_schrutlg(0).ecke(j).mass(x - 1).y)
                    vsutab(CSanzschr).ecke(j).mass(x) = sText
                Next
                vsutab(CSanzschr).ecke(j).weax = ByteBuffer.ToInt16(_schrutlg(0).ecke(j).weax.y)
                vsutab(CSanzschr).ecke(j).weay = ByteBuffer.ToInt16(_schrutlg(0).ecke(j).weay.y)
                vsutab(CSanzschr).ecke(j).wsw = ByteBuffer.ToInt16(_schrutlg(0).ecke(j).wsw.y)
                vsutab(CSanzschr).ecke(j).wew = ByteBuffer.ToInt16(_schrutlg(0).ecke(j).wew.y)
                vsutab(CSanzschr).ecke(j).bznr = ByteBuffer.ToInt16(_schrutlg(0).ecke(j).bznr.y)
                vsutab(CSanzschr).ecke(j).berechnung = ByteBuffer.ToInt16(_schrutlg(0).ecke(j).berechnung.y)
                vsutab(CSanzschr).ecke(j).bezug = ByteBuffer.ToInt16(_schrutlg(0).ecke(j).bezug.y)
                vsutab(CSanzschr).ecke(j).offset = ByteBuffer.ToInt16(_schrutlg(0).ecke(j).offset.y)
                vsutab(CSanzschr).ecke(j).richtungAX = ByteBuffer.ToInt16(_schrutlg(0).ecke(j).richtungAX.y)
                vsutab(CSanzschr).ecke(j).richtungY = ByteBuffer.ToInt16(_schrutlg(0).ecke(j).richtungY.y)
                vsutab(CSanzschr).ecke(j).anzpara = ByteBuffer.ToInt16(_schrutlg(0).ecke(j).anzpara.y)
                ' All five para slots are copied whatever anzpara holds.
                For x = 1 To 5
                    vsutab(CSanzschr).ecke(j).para(x) = ByteBuffer.ToInt16(_schrutlg(0).ecke(j).para(x - 1).y)
                Next
                vsutab(CSanzschr).ecke(j).pausw = ByteBuffer.ToInt16(_schrutlg(0).ecke(j).pausw.y)
            Next
            ptPkopf.zeiger = CShort(ptPkopf.zeiger + ptVkopf.lgtyp)
        Next
        csFehlerzeile = iFehlerzeile
    End Sub


    Public Sub KDIPX_fuelleWinktab(ByRef piAnz As Short, ByRef ptWinktab() As winkeleingabe, _
                                  ByRef pyPuffer() As Byte, ByRef ptDkopf As datenheader, _
                                  ByRef ptVkopf As variablenheader, ByRef ptPkopf As pufferheader)
        ' Reads angle entries into ptWinktab, appending after piAnz existing entries. plwink is
        ' read as Single and the other numbers as Int16.
        Dim iFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6017070

        Dim i As Short
        Dim winkeleingabesize As Integer
        Dim sText As String = String.Empty
        Dim _winkeleingabe(0) As UMwinkeleingabeX
        Utility.Initialize(_winkeleingabe)
        winkeleingabesize = _winkeleingabe(0).SizeOf()
        For i = 1 To ptDkopf.anzahl
            ReDim _winkeleingabe(0)
            Utility.Initialize(_winkeleingabe)

            Dim bytearray(winkeleingabesize) As Byte
            Buffer.BlockCopy(pyPuffer, ptPkopf.zeiger, bytearray, 0, ptVkopf.lgtyp)
            _winkeleingabe(0).Deserialize(bytearray)

            piAnz = piAnz + 1
            ReDim Preserve ptWinktab(piAnz)
            Utility.Initialize(ptWinktab)

            ptWinktab(piAnz).bldrnr = ByteBuffer.ToInt16(_winkeleingabe(0).bldrnr.y)
            ptWinktab(piAnz).berechtyp = StringTools.Chr(_winkeleingabe(0).berechtyp)
            ptWinktab(piAnz).eax = ByteBuffer.ToInt16(_winkeleingabe(0).eax.y)
            ptWinktab(piAnz).eay = ByteBuffer.ToInt16(_winkeleingabe(0).eay.y)
            sText = StringTools.OemToWideChar(_winkeleingabe(0).eingabe.y)
            ptWinktab(piAnz).eingabe = sText
            ptWinktab(piAnz).sperre = StringTools.Chr(_winkeleingabe(0).sperre)
            ptWinktab(piAnz).plwink = ByteBuffer.ToSingle(_winkeleingabe(0).plwink.y)
            ptWinktab(piAnz).mpx = ByteBuffer.ToInt16(_winkeleingabe(0).mpx.y)
            ptWinktab(piAnz).mpy = ByteBuffer.ToInt16(_winkeleingabe(0).mpy.y)
            ptWinktab(piAnz).awi = ByteBuffer.ToInt16(_winkeleingabe(0).awi.y)
            ptWinktab(piAnz).ewi = ByteBuffer.ToInt16(_winkeleingabe(0).ewi.y)
            ptPkopf.zeiger = CShort(ptPkopf.zeiger + ptVkopf.lgtyp)
        Next
        csFehlerzeile = iFehlerzeile
    End Sub

End Module
