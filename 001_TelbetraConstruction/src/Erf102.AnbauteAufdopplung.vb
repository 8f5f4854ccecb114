' Decodes fixed-length binary records from a shared byte buffer into the module's working arrays:
' fitting records for an F and a J variant, and Aufdopplung records. Each routine reads
' ptDkopf.anzahl records starting at ptPkopf.zeiger, deserializes each into a structure, appends a
' new array element and maps fields through lookup functions, with overrides taken from CSaftmerk
' and gtDaten67. Because ptPkopf is passed ByRef and advanced by ptVkopf.lgtyp per record, the
' caller's read position ends just past this block, ready for the next one. Every routine saves
' csFehlerzeile, sets its own code and puts the old value back at the end.
Imports Telbetra.Construction.Types

Partial Public Module Erf102

#Region "Fill section"

    ''' <summary>
    ''' Appends one BSeinF entry per record and counts them in BSallgF(0).iEin, so new entries
    ''' follow any already present; e.g. iEin 2 and anzahl 3 give entries 3 to 5.
    ''' </summary>
    Public Sub KDIP_fuelleAnbauteF(ByRef pyPuffer() As Byte, ByRef ptDkopf As datenheader, ByRef ptVkopf As variablenheader, ByRef ptPkopf As pufferheader)

        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6017006

        Dim BSanb As Int16, iFeIndex As Int16, lgtyp As Int32
        Dim help As String = String.Empty
        Dim uManF() As UManbauteJF

        ReDim uManF(0)
        Utility.Initialize(uManF)
        ' The structure size only sizes the scratch buffer; the amount copied and the step to the
        ' next record both come from ptVkopf.lgtyp.
        lgtyp = uManF(0).SizeOf

        For BSanb = 1 To ptDkopf.anzahl

            ReDim uManF(0)
            Utility.Initialize(uManF)

            ' VB array bounds are inclusive, so buff holds lgtyp + 1 bytes; a fresh buffer per
            ' record keeps no bytes from the previous one.
            Dim buff(lgtyp) As Byte
            Buffer.BlockCopy(pyPuffer, ptPkopf.zeiger, buff, 0, ptVkopf.lgtyp)
            uManF(0).Deserialize(buff)

            ' The counter is raised first and the array then grown to that index, so index 0 stays
            ' unused and the new entry sits at iEin.
            BSallgF(0).iEin += 1S

            ReDim Preserve BSeinF(BSallgF(0).iEin)
            Utility.Initialize(BSeinF)

            BSeinF(BSallgF(0).iEin).iVermBasis = ALLG_ByteInInteger(1, uManF(0).iMassBasis.y)
            For iFeIndex = 0 To 3
                BSeinF(BSallgF(0).iEin).iIdNr(iFeIndex) = ALLG_ByteInInteger(1, uManF(0).iIdNr(iFeIndex).y)
            Next

            ' A global LieferArt override in slot 11 takes precedence over the value stored in the
            ' record.
            If gtDaten67.bErsetzeLieferArt(11) Then
                BSeinF(BSallgF(0).iEin).iLieferArt = CSaftmerk.iLieferArt(11)
            Else
                BSeinF(BSallgF(0).iEin).iLieferArt = ALLG_ByteInInteger(1, uManF(0).iLieferArt.y)
            End If

            ' Bit 64 of CSaftmerk.aktion1 makes the entry inherit the side already set in
            ' BSallgF(0) instead of the record's value.
            If ((Asc_C(CSaftmerk.aktion1) And 64) > 0) Then
                BSeinF(BSallgF(0).iEin).iBedSeite = BSallgF(0).iBedSeite
            Else
                BSeinF(BSallgF(0).iEin).iBedSeite = ALLG_ByteInInteger(1, uManF(0).iBedSeite.y)
            End If

            For iFeIndex = 0 To 1
                BSeinF(BSallgF(0).iEin).eKorrBrHo(iFeIndex) = ALLG_ByteInSingle(1, uManF(0).eKorrBrHo(iFeIndex).y)
            Next

            ' System and BedArt fields are decoded only when bit 4 of gtDaten67.iVorhAnbaute is
            ' set; otherwise they keep what Utility.Initialize gave them.
            If (gtDaten67.iVorhAnbaute And 4) > 0 Then

                Call ALLG_ByteInString(True, False, help, 0, 0, uManF(0).sSysAusf.y)
                BSeinF(BSallgF(0).iEin).iSysAusf = STDF_SystemAusf(Trim(help))

                Call ALLG_ByteInString(True, False, help, 0, 0, uManF(0).sBedArt.y)
                ' The BedArt name is replaced only when bit 32 of aktion1 is set and the record's
                ' trimmed name equals sBedienArtAltF; then sBedienArtF is looked up instead.
                If ((Asc_C(CSaftmerk.aktion1) And 32) > 0) AndAlso (CSaftmerk.sBedienArtAltF = Trim(help)) Then
                    help = CSaftmerk.sBedienArtF
                End If
                BSeinF(BSallgF(0).iEin).iBedArt = STDF_BedienArt(Trim(help))

                BSeinF(BSallgF(0).iEin).iDefault = ALLG_ByteInInteger(1, uManF(0).iDefault.y)

            End If

            ' Advances the shared read position by the header's record length, so 3 records of
            ' length L move the caller's pointer by 3L.
            ptPkopf.zeiger += ptVkopf.lgtyp

        Next

        csFehlerzeile = iFehlerzeileAlt

    End Sub

    ''' <summary>
    ''' Mirrors KDIP_fuelleAnbauteF for the J arrays, with different selectors: LieferArt slot 10,
    ''' aktion1 bit 4 for the side and bit 2 for the BedArt swap, iVorhAnbaute bit 2, and the STDJ
    ''' lookups.
    ''' </summary>
    Public Sub KDIP_fuelleAnbauteJ(ByRef pyPuffer() As Byte, ByRef ptDkopf As datenheader, ByRef ptVkopf As variablenheader, ByRef ptPkopf As pufferheader)

        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6017007

        Dim BSanb As Int16, iFeIndex As Int16, lgtyp As Int32
        Dim help As String = String.Empty
        Dim uManJ() As UManbauteJF

        ReDim uManJ(0)
        Utility.Initialize(uManJ)
        lgtyp = uManJ(0).SizeOf

        For BSanb = 1 To ptDkopf.anzahl

            ReDim uManJ(0)
            Utility.Initialize(uManJ)

            Dim buff(lgtyp) As Byte
            Buffer.BlockCopy(pyPuffer, ptPkopf.zeiger, buff, 0, ptVkopf.lgtyp)
            uManJ(0).Deserialize(buff)

            BSallgJ(0).iEin += 1S

            ReDim Preserve BSeinJ(BSallgJ(0).iEin)
            Utility.Initialize(BSeinJ)

            BSeinJ(BSallgJ(0).iEin).iVermBasis = ALLG_ByteInInteger(1, uManJ(0).iMassBasis.y)
            For iFeIndex = 0 To 3
                BSeinJ(BSallgJ(0).iEin).iIdNr(iFeIndex) = ALLG_ByteInInteger(1, uManJ(0).iIdNr(iFeIndex).y)
            Next

            If gtDaten67.bErsetzeLieferArt(10) Then
                BSeinJ(BSallgJ(0).iEin).iLieferArt = CSaftmerk.iLieferArt(10)
            Else
                BSeinJ(BSallgJ(0).iEin).iLieferArt = ALLG_ByteInInteger(1, uManJ(0).iLieferArt.y)
            End If

            If ((Asc_C(CSaftmerk.aktion1) And 4) > 0) Then
                BSeinJ(BSallgJ(0).iEin).iBedSeite = BSallgJ(0).iBedSeite
            Else
                BSeinJ(BSallgJ(0).iEin).iBedSeite = ALLG_ByteInInteger(1, uManJ(0).iBedSeite.y)
            End If

            For iFeIndex = 0 To 1
                BSeinJ(BSallgJ(0).iEin).eKorrBrHo(iFeIndex) = ALLG_ByteInSingle(1, uManJ(0).eKorrBrHo(iFeIndex).y)
            Next

            If (gtDaten67.iVorhAnbaute And 2) > 0 Then

                Call ALLG_ByteInString(True, False, help, 0, 0, uManJ(0).sSysAusf.y)
                BSeinJ(BSallgJ(0).iEin).iSysAusf = STDJ_SystemAusf(Trim(help))

                Call ALLG_ByteInString(True, False, help, 0, 0, uManJ(0).sBedArt.y)
                If ((Asc_C(CSaftmerk.aktion1) And 2) > 0) AndAlso (CSaftmerk.sBedienArtAltJ = Trim(help)) Then
                    help = CSaftmerk.sBedienArtJ
                End If
                BSeinJ(BSallgJ(0).iEin).iBedArt = STDJ_BedienArt(Trim(help))

                BSeinJ(BSallgJ(0).iEin).iDefault = ALLG_ByteInInteger(1, uManJ(0).iDefault.y)

            End If

            ptPkopf.zeiger += ptVkopf.lgtyp

        Next

        csFehlerzeile = iFehlerzeileAlt

    End Sub

    ''' <summary>
    ''' Appends entries to the caller's BS0aufd list and stores each new index in BS0aufdf, so both
    ''' counters rise together; piDurchlauf, with the material, sets bSFaktor, which selects the
    ''' fields filled.
    ''' </summary>
    Public Sub KDIP_fuelleAufdp(ByRef piDurchlauf As Int16, ByRef pyPuffer() As Byte, _
                                ByRef ptDkopf As datenheader, ByRef ptVkopf As variablenheader, _
                                ByRef ptPkopf As pufferheader, _
                                ByRef BS0zaufdf As Int16, ByRef BS0aufdf() As Int16, _
                                ByRef BS0zaufd As Int16, ByRef BS0aufd() As Taufdopplung)

        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6017008

        Dim iFDIndex As Int16, lfd_G1 As Int16, BSau As Int16, lgtyp As Int32, zb As Byte, x As Single
        Dim bSFaktor As Boolean, bProfileAenderung As Boolean
        Dim kleinw(5) As Single, sProfNr As String = String.Empty, sProfNr0 As String = String.Empty, vnf As String = String.Empty, sProfilVar As String = String.Empty
        Dim uMaufd() As UMaufdopplung

        ReDim uMaufd(0)
        Utility.Initialize(uMaufd)

        bSFaktor = False
        ' bSFaktor is set only for wood or wood-aluminium material on pass 1; it enables
        ' thickness, Laengsprofil and NutFalz data and disables the base-profile swap and corner
        ' connections.
        If CSaftmerk.material.IsWoodOrWoodAluminum And piDurchlauf = 1 Then bSFaktor = True

        lgtyp = uMaufd(0).SizeOf

        For BSau = 1 To ptDkopf.anzahl

            ' When bit 1 of merkmal8 is set the record is skipped entirely, but the pointer still
            ' advances at the end of the loop, so later records stay aligned.
            If ((Asc_C(CSaftmerk.merkmal8) And 1) = False) Then

                ReDim uMaufd(0)
                Utility.Initialize(uMaufd)

                Dim buff(lgtyp) As Byte
                Buffer.BlockCopy(pyPuffer, ptPkopf.zeiger, buff, 0, ptVkopf.lgtyp)
                uMaufd(0).Deserialize(buff)

                BS0zaufdf = BS0zaufdf + 1
                ReDim Preserve BS0aufdf(BS0zaufdf)
                BS0zaufd = BS0zaufd + 1
                ReDim Preserve BS0aufd(BS0zaufd)

                Utility.Initialize(BS0aufd)

                ' Links the new BS0aufdf slot to the BS0aufd index just created.
                BS0aufdf(BS0zaufdf) = BS0zaufd

                BS0aufd(BS0zaufd).kz = Text.StringTools.Chr(uMaufd(0).kz)
                BS0aufd(BS0zaufd).hz = Text.StringTools.Chr(uMaufd(0).hz)

                zb = uMaufd(0).yLage
                BS0aufd(BS0zaufd).snr = ByteBuffer.ToInt16(uMaufd(0).snr.y)

                ALLG_ByteInString(sProfNr, 0, 0, uMaufd(0).profnr.y)
                ALLG_ByteInString(True, True, sProfNr, 0, 0, uMaufd(0).sProfilErw.y)

                ' sProfilVar is read only for AluPlus material; for other material it keeps its
                ' initial value for every record.
                If CSaftmerk.material.IsAluPlus Then
                    ALLG_ByteInString(True, False, sProfilVar, 0, 0, uMaufd(0).sProfilVariante.y)
                End If

                x = ByteBuffer.ToSingle(uMaufd(0).breite.y)

                ' Base-profile swap needs no bSFaktor, hz bit 128, merkmal8 bit 16 and a trimmed
                ' profile number equal to sBasisprofilAlt; then both the number and the width x
                ' are replaced.
                If Not bSFaktor And (Asc_C(BS0aufd(BS0zaufd).hz) And 128) = 128 And (Asc_C(CSaftmerk.merkmal8) And 16) = 16 AndAlso Trim(sProfNr) = Trim(CSaftmerk.sBasisprofilAlt.ToString) Then
                    sProfNr = Trim(CSaftmerk.sBasisprofilNeu.ToString)
                    x = CSaftmerk.eBasisprofilbreite
                End If

                BS0aufd(BS0zaufd).breite = x

                ' Records with kz bit 8 set get no profile pointer, thickness, NutFalz data or
                ' corner connections.
                If (Asc_C(BS0aufd(BS0zaufd).kz) And 8) = False Then

                    BS0aufd(BS0zaufd).stdptr = KDIP_zeigerProfil(piDurchlauf, "D", sProfNr, " ", , sProfilVar)

                    If bSFaktor Then
                        BS0aufd(BS0zaufd).iChange = ByteBuffer.ToInt16(uMaufd(0).iChange.y)
                        ' iChange bit 1 means the record carries its own thickness; otherwise the
                        ' first thickness of the referenced SSHaufd profile is used.
                        If (BS0aufd(BS0zaufd).iChange And 1) > 0 Then
                            BS0aufd(BS0zaufd).eDicke = ByteBuffer.ToSingle(uMaufd(0).eDicke.y)
                        Else
                            BS0aufd(BS0zaufd).eDicke = SSHaufd(BS0aufd(BS0zaufd).stdptr).eDicke(1)
                        End If
                    End If

                End If
                If bSFaktor AndAlso (Asc_C(BS0aufd(BS0zaufd).kz) And 8) = False Then
                    ALLG_ByteInString(sProfNr0, 0, 0, uMaufd(0).aprofnr.y)

                    ' zb, the record's yLage, selects replacement slot 3 + zb in gtDiAa(0); e.g.
                    ' zb 2 uses slot 5, and zb 0 skips the replacement.
                    If (zb > 0) Then
                        bProfileAenderung = False
                        If (gtDiAa(0).bErsetze(3 + zb)) Then
                            ' A flag with bit 4 or bit 32 (36 = 4 + 32) replaces any profile;
                            ' without them only a profile equal to sVon is replaced.
                            If (gtDiAa(0).iFlag(3 + zb) And 36) > 0 Then
                                bProfileAenderung = True
                            ElseIf (Trim(sProfNr0) = gtDiAa(0).sVon(3 + zb)) Then
                                bProfileAenderung = True
                            End If
                            If bProfileAenderung Then
                                sProfNr0 = gtDiAa(0).sNach(3 + zb)
                                ' Resetting kzfb to "0" suppresses the NutFalz entry below; with
                                ' NutFalz handling active, bNutFalzAustausch(zb) makes that
                                ' decision instead.
                                If Not gtSonder.bNutFalzAktiv Then uMaufd(0).kzfb = Asc_C("0")
                            End If
                        End If
                    End If

                    BS0aufd(BS0zaufd).aptr = STDH_Laengsprofil(21, sProfNr0)

                    If gtSonder.bNutFalzAktiv And zb > 0 Then
                        If gtVarAllg.bNutFalzAustausch(zb) Then uMaufd(0).kzfb = Asc_C("0")
                    End If

                    ' kzfb "1" appends a BSfbank entry, whose index ends up in fbptr.
                    If Text.StringTools.Chr(uMaufd(0).kzfb) = "1" Then
                        BSzfbank += 1S
                        ReDim Preserve BSfbank(BSzfbank)
                        Utility.Initialize(BSfbank)

                        ' The five record values go both into the entry and into kleinw, from
                        ' which KDIP_fuelleSeite_UmsetzenNutFalz may build the NutFalz list below.
                        For lfd_G1 = 1 To 5
                            BSfbank(BSzfbank).werte(lfd_G1) = ByteBuffer.ToSingle(uMaufd(0).fbwerte(lfd_G1 - 1).y)
                            kleinw(lfd_G1) = BSfbank(BSzfbank).werte(lfd_G1)
                        Next

                        ALLG_ByteInString(vnf, 0, 0, uMaufd(0).sVarNF.y)
                        BSfbank(BSzfbank).iPtrNF = STDH_Variantendaten_NutFalz(Trim(vnf))

                        ' With no matching variant (pointer 0) the record's explicit NutFalz list
                        ' is used; if it has no entries, the list is derived from kleinw instead.
                        If BSfbank(BSzfbank).iPtrNF = 0 Then

                            BSfbank(BSzfbank).iAnzNF = ByteBuffer.ToInt16(uMaufd(0).iAnzNF.y)

                            If BSfbank(BSzfbank).iAnzNF > 0 Then
                                ' Record entries are zero-based, while tNutFalz and eMass are
                                ' filled from index 1.
                                For lfd_G1 = 1 To BSfbank(BSzfbank).iAnzNF
                                    BSfbank(BSzfbank).tNutFalz(lfd_G1).yLage = uMaufd(0).tNF(lfd_G1 - 1).yLage
                                    BSfbank(BSzfbank).tNutFalz(lfd_G1).yArt = uMaufd(0).tNF(lfd_G1 - 1).yArt
                                    For iFDIndex = 1 To 3
                                        BSfbank(BSzfbank).tNutFalz(lfd_G1).eMass(iFDIndex) = ByteBuffer.ToSingle(uMaufd(0).tNF(lfd_G1 - 1).eMass(iFDIndex - 1).y)
                                    Next

                                    ALLG_ByteInString(vnf, 0, 0, uMaufd(0).tNF(lfd_G1 - 1).sText.y)
                                    BSfbank(BSzfbank).tNutFalz(lfd_G1).sText = RTrim(vnf)
                                Next
                            Else
                                KDIP_fuelleSeite_UmsetzenNutFalz(kleinw)
                            End If

                        End If

                        BS0aufd(BS0zaufd).fbptr = BSzfbank

                    End If
                End If

                If Not bSFaktor AndAlso (Asc_C(BS0aufd(BS0zaufd).kz) And 8) = False Then
                    ALLG_ByteInString(vnf, 0, 0, uMaufd(0).eckvbA.y)
                    ' The returned connection pointer is stored as a character, in eck(1) for
                    ' eckvbA and in eck(2) for eckvbE.
                    BS0aufd(BS0zaufd).eck(1) = Text.StringTools.Chr(KDIP_zeigerVerbindung(piDurchlauf, "A", " ", vnf + "/--"))

                    ALLG_ByteInString(vnf, 0, 0, uMaufd(0).eckvbE.y)
                    BS0aufd(BS0zaufd).eck(2) = Text.StringTools.Chr(KDIP_zeigerVerbindung(piDurchlauf, "A", " ", vnf + "/--"))
                End If

                ALLG_ByteInString(vnf, 0, 0, uMaufd(0).text.y)
                BS0aufd(BS0zaufd).tptr = KDIP_zeigerBemerkung(vnf)

                ' LieferArt override slot 0 applies to these entries.
                If gtDaten67.bErsetzeLieferArt(0) Then
                    BS0aufd(BS0zaufd).iLieferArt = CSaftmerk.iLieferArt(0)
                Else
                    BS0aufd(BS0zaufd).iLieferArt = ALLG_ByteInInteger(1, uMaufd(0).iLieferArt.y)
                End If

            End If

            ' Advances even for skipped records, so the position always follows the header's
            ' record count.
            ptPkopf.zeiger += ptVkopf.lgtyp

        Next

        csFehlerzeile = iFehlerzeileAlt

    End Sub

#End Region

End Module
