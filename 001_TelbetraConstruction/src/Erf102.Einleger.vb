' Reads fixed-length binary records from the input buffer and appends them, after conversion, to
' growing tables: inserts with their index list, EWDB system entries, F-mode and F-item entries,
' and additional joint profiles. Each reader takes the record count from the data header, the
' record length from the variable header and the read offset from the buffer header. It
' deserializes one record per step into a freshly initialized structure and advances the offset by
' the record length. Profile, connection and remark codes become table pointers through the
' KDIP_zeiger and STD helpers, and the material in CSaftmerk and the pass number decide which
' fields are read. Each reader saves csFehlerzeile, sets its own code and restores the old value
' at the end.
Imports Telbetra.Construction.Types
Imports Telbetra.Construction.Text.StringTools

Partial Public Module Erf102

    '' <summary>
    '' Check input file: lesen Einleger
    '' </summary>
    Public Sub KDIP_fuelleEinl(ByRef piDurchlauf As Short, ByRef pyPuffer() As Byte, ByRef ptDkopf As datenheader, ByRef ptVkopf As variablenheader, ByRef ptPkopf As pufferheader, ByRef BS0fzeinlf As Short, ByRef BS0einlf() As Short, ByRef BS0fzeinl As Short, ByRef BS0einl() As Teinleger)
        ' The previous error-line code is kept here and put back after the loop, so the caller's
        ' code is valid again once this reader returns.
        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6017018

        Dim i As Short, llgptp As Integer
        Dim bFuerFussboden As Boolean
        Dim ssteck1, sSteckEinl14, sGlasaufbau As String

        ssteck1 = String.Empty
        sSteckEinl14 = String.Empty
        sGlasaufbau = String.Empty

        ' The one-element array lets Initialize and SizeOf be applied; this first instance only
        ' serves to get the record size llgptp.
        Dim utEinl() As UMeinleger = New UMeinleger(0) {}
        Initialize(utEinl)

        bFuerFussboden = False
        ' Floor mode holds only in pass 1 with wood or wood-aluminium material; it chooses
        ' thickness and standard values instead of corner connections below.
        If CSaftmerk.material.IsWoodOrWoodAluminum And piDurchlauf = 1 Then bFuerFussboden = True

        llgptp = utEinl(0).SizeOf()

        For i = 1 To ptDkopf.anzahl
            utEinl = New UMeinleger(0) {}
            Initialize(utEinl)

            ' byData holds llgptp + 1 bytes (0 To llgptp), and the record length lgtyp must fit
            ' into it; bytes past lgtyp stay zero for Deserialize. Example: SizeOf 200 and lgtyp
            ' 180 copy 180 bytes and leave 21 zero bytes.
            Dim byData(0 To llgptp) As Byte
            Buffer.BlockCopy(pyPuffer, ptPkopf.zeiger, byData, 0, ptVkopf.lgtyp)
            utEinl(0).Deserialize(byData)


            ' Each record appends one slot to both tables at the incremented counters, so entries
            ' start after whatever the tables already hold; element 0 is not filled here.
            BS0fzeinlf = BS0fzeinlf + 1
            ReDim Preserve BS0einlf(0 To BS0fzeinlf)
            BS0fzeinl = BS0fzeinl + 1
            ReDim Preserve BS0einl(0 To BS0fzeinl)
            Initialize(BS0einl)

            ' The index entry points at the new insert; e.g. with BS0fzeinlf 2 and BS0fzeinl 5 on
            ' entry, the first record sets BS0einlf(3) = 6.
            BS0einlf(BS0fzeinlf) = BS0fzeinl

            ' Single-byte codes become characters with Chr, and numeric fields are decoded from
            ' their byte arrays with ByteBuffer.
            BS0einl(BS0fzeinl).kz = Chr(utEinl(0).kz)
            BS0einl(BS0fzeinl).ebene = Chr(utEinl(0).ebene)
            BS0einl(BS0fzeinl).rang = Chr(utEinl(0).rang)
            BS0einl(BS0fzeinl).sEbeneBis = Chr(utEinl(0).sEbeneBis)
            BS0einl(BS0fzeinl).sRangBis = Chr(utEinl(0).sRangBis)
            BS0einl(BS0fzeinl).zwnr = ByteBuffer.ToInt16(utEinl(0).zwnr.y)
            BS0einl(BS0fzeinl).anfecke = Chr(utEinl(0).anfecke)
            BS0einl(BS0fzeinl).endecke = Chr(utEinl(0).endecke)
            BS0einl(BS0fzeinl).breite = ByteBuffer.ToSingle(utEinl(0).breite.y)

            ' alle Grundflaechen mit Breite = 0 als "Nachsortierung" kennzeichnen
            If (Asc_C(BS0einl(BS0fzeinl).kz) And 8) = 8 Then
                ' Records with the value-8 bit get only this kz change; they receive no profile,
                ' connection or remark pointer.
                ALLG_SetzeBit(BS0einl(BS0fzeinl).kz, 1, 0)
            Else
                ' Einleger
                sGlasaufbau = "F"
                ' Bit 1 of kz switches the glass build code from F to B and sets the
                ' pass-dependent flag in CSaftmerk.aktion with 32 * pass, i.e. 32 in pass 1 and 64
                ' in pass 2.
                If (Asc_C(BS0einl(BS0fzeinl).kz) And 1) = 1 Then
                    ALLG_SetzeBit(CSaftmerk.aktion, 32 * piDurchlauf, 1)
                    sGlasaufbau = "B"
                End If

                If bFuerFussboden Then
                    ' Works on the record just appended, before its profile pointer is looked up.
                    KDIP_fuelleEinl_loescheKzBldeinleger(BS0fzeinl, BS0einl)
                End If

                '           74zeigerEinleger
                ALLG_ByteInString(ssteck1, 0, 0, utEinl(0).profnr.y)
                ' The lookup key for the standard profile is profnr followed by the extension
                ' bytes in sProfilErw.
                ALLG_ByteInString(True, True, ssteck1, 0, 0, utEinl(0).sProfilErw.y)

                If CSaftmerk.material.IsAluPlus Then
                    ' The profile variant is read only for AluPlus material; otherwise nothing is
                    ' read into sSteckEinl14, which starts empty.
                    ALLG_ByteInString(True, False, sSteckEinl14, 0, 0, utEinl(0).sProfilVariante.y)
                End If
                BS0einl(BS0fzeinl).stdptr = KDIP_zeigerProfil(piDurchlauf, "E", ssteck1, sGlasaufbau, False, sSteckEinl14)

                BS0einl(BS0fzeinl).iChange = ByteBuffer.ToInt16(utEinl(0).iChange.y)        '[03.072007]
                '[01.08.2007]
                If piDurchlauf = 2 AndAlso (BS0einl(BS0fzeinl).iChange And 16) > 0 Then
                    ' eSoAlu is taken from the record only in pass 2 and only when iChange has bit
                    ' 16; otherwise it is not set here.
                    BS0einl(BS0fzeinl).eSoAlu = ByteBuffer.ToSingle(utEinl(0).eSoAlu.y)     '[03.072007]
                End If

                If bFuerFussboden Then
                    ' iChange bit 1 marks a thickness given in the record; without it the
                    ' thickness is element 1 of the standard profile at stdptr.
                    If (BS0einl(BS0fzeinl).iChange And 1) > 0 Then
                        BS0einl(BS0fzeinl).eDicke = ByteBuffer.ToSingle(utEinl(0).eDicke.y)    '[03.072007]
                    Else
                        BS0einl(BS0fzeinl).eDicke = SSHflgq(BS0einl(BS0fzeinl).stdptr).eDicke(1)
                    End If
                    VARH_SetzeStandard_Einl(BS0fzeinl, BS0einl)

                Else
                    ' Outside floor mode both corner connections are resolved. The code from the
                    ' record gets the suffix /--, and the returned index is stored as a character
                    ' in eck(1) and eck(2).
                    ALLG_ByteInString(ssteck1, 0, 0, utEinl(0).eckvbA.y)
                    BS0einl(BS0fzeinl).eck(1) = Chr(KDIP_zeigerVerbindung(piDurchlauf, "E", " ", ssteck1 + "/--"))
                End If
                If Not bFuerFussboden Then
                    ALLG_ByteInString(ssteck1, 0, 0, utEinl(0).eckvbE.y)
                    BS0einl(BS0fzeinl).eck(2) = Chr(KDIP_zeigerVerbindung(piDurchlauf, "E", " ", ssteck1 + "/--"))
                End If
                ALLG_ByteInString(ssteck1, 0, 0, utEinl(0).text.y)
                ' The remark text becomes a remark-table pointer; ssteck1 serves as scratch for
                ' each string of the record.
                BS0einl(BS0fzeinl).tptr = KDIP_zeigerBemerkung(ssteck1)
            End If

            ' ptPkopf is ByRef, so the caller sees the offset after the last record. Example:
            ' lgtyp 120 and three records from zeiger 1000 are read at 1000, 1120 and 1240,
            ' leaving zeiger at 1360.
            ptPkopf.zeiger = ptPkopf.zeiger + ptVkopf.lgtyp
        Next i

        csFehlerzeile = iFehlerzeileAlt

    End Sub


    '' <summary>
    '' erstzulegende Grundflaechen muessen existieren
    '' </summary>
    Public Sub KDIP_fuelleEinl_loescheKzBldeinleger(ByRef piIdx As Short, ByRef BS0einl() As Teinleger)
        ' Called from KDIP_fuelleEinl on the floor path for the insert just appended.
        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6017020

        Dim i As Short

        ' Only kz with bit 1 set and bit 8 clear passes: code 1 or 3 gives 1 for And 9, while code
        ' 9 gives 9 and is skipped.
        If (Asc_C(BS0einl(piIdx).kz) And 9) = 1 Then
            ' The search stops at the first field-update entry with the same ebene and rang,
            ' whether or not that entry leads to a change.
            For i = 1 To BSz.feldupd
                If (BSfeldupd(i).ebene = BS0einl(piIdx).ebene) And (BSfeldupd(i).rang = BS0einl(piIdx).rang) Then
                    ' AndAlso keeps SSHflgs from being indexed with a zero or negative pointer;
                    ' only a system whose kz is F triggers the bit change.
                    If (BSfeldupd(i).sysptr(1) > 0) AndAlso (SSHflgs(BSfeldupd(i).sysptr(1)).kz = "F") Then
                        ALLG_SetzeBit(BS0einl(piIdx).kz, 1, 0)
                    End If
                    Exit For
                End If
            Next i
        End If

        csFehlerzeile = iFehlerzeileAlt

    End Sub


    '' <summary>
    '' Check input file: lesen EWDBsystem
    '' </summary>
    Public Sub KDIP_fuelleEwDbsystem(ByRef pyPuffer() As Byte, ByRef ptDkopf As datenheader, ByRef ptVkopf As variablenheader, ByRef ptPkopf As pufferheader)
        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6017022

        Dim j, k As Short, llgptp As Integer
        Dim ssteck1 As String

        ssteck1 = String.Empty

        ' This reader appends to the module-level table BSewdbsys and its counter BSzewdb rather
        ' than to arrays passed in.
        Dim utEwdbsystem() As UMewdbsystem = New UMewdbsystem(0) {}
        Initialize(utEwdbsystem)
        llgptp = utEwdbsystem(0).SizeOf()

        For k = 1 To ptDkopf.anzahl
            utEwdbsystem = New UMewdbsystem(0) {}
            Initialize(utEwdbsystem)

            Dim byData(0 To llgptp) As Byte
            Buffer.BlockCopy(pyPuffer, ptPkopf.zeiger, byData, 0, ptVkopf.lgtyp)
            utEwdbsystem(0).Deserialize(byData)

            BSzewdb = BSzewdb + 1
            ReDim Preserve BSewdbsys(0 To BSzewdb)
            Initialize(BSewdbsys)

            ALLG_ByteInString(ssteck1, 0, 0, utEwdbsystem(0).sEntwaesserung.y)
            BSewdbsys(BSzewdb).sEntwaesserung = ssteck1
            ALLG_ByteInString(ssteck1, 0, 0, utEwdbsystem(0).sDuebel.y)
            BSewdbsys(BSzewdb).sDuebel = ssteck1

            ' The two text slots are 0-based in the record but stored at iPtr(1) and iPtr(2); each
            ' slot joins its base text with its extension before it becomes a remark pointer.
            For j = 1 To 2
                ALLG_ByteInString(ssteck1, 0, 0, utEwdbsystem(0).sText(j - 1).y)
                ALLG_ByteInString(True, True, ssteck1, 0, 0, utEwdbsystem(0).sTextErw(j - 1).y)

                BSewdbsys(BSzewdb).iPtr(j) = KDIP_zeigerBemerkung(ssteck1)
            Next j

            ptPkopf.zeiger = ptPkopf.zeiger + ptVkopf.lgtyp
        Next k

        csFehlerzeile = iFehlerzeileAlt

    End Sub

    ''' <summary>
    ''' Check Input/File: lesen FModus
    ''' </summary>
    Public Sub KDIP_fuelleFModus(ByVal pyPuffer() As Byte, ByVal ptDkopf As datenheader, ByVal ptVkopf As variablenheader, ByVal ptPkopf As pufferheader)
        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6017023

        Dim i As Short, llgptp As Integer

        ' Each record appends one entry to BSfmodusein, counted in BSkbz.iModusEin and starting
        ' after the current count.
        Dim utFModus() As UMFModus = New UMFModus(0) {}
        Initialize(utFModus)
        llgptp = utFModus(0).SizeOf()

        For i = 1 To ptDkopf.anzahl
            utFModus = New UMFModus(0) {}
            Initialize(utFModus)

            Dim byData(0 To llgptp) As Byte
            Buffer.BlockCopy(pyPuffer, ptPkopf.zeiger, byData, 0, ptVkopf.lgtyp)
            utFModus(0).Deserialize(byData)

            BSkbz.iModusEin = BSkbz.iModusEin + 1
            ReDim Preserve BSfmodusein(0 To BSkbz.iModusEin)
            Initialize(BSfmodusein)

            ' All five integers pass through ALLG_ByteInInteger with the same leading argument 1.
            BSfmodusein(BSkbz.iModusEin).iNr = ALLG_ByteInInteger(1, utFModus(0).iNr.y)
            BSfmodusein(BSkbz.iModusEin).iBezugsArt = ALLG_ByteInInteger(1, utFModus(0).iBezugsArt.y)
            BSfmodusein(BSkbz.iModusEin).iDefault = ALLG_ByteInInteger(1, utFModus(0).iDefault.y)
            BSfmodusein(BSkbz.iModusEin).iAuswahl = ALLG_ByteInInteger(1, utFModus(0).iAuswahl.y)
            BSfmodusein(BSkbz.iModusEin).iAnzI = ALLG_ByteInInteger(1, utFModus(0).iAnzI.y)

            ptPkopf.zeiger = ptPkopf.zeiger + ptVkopf.lgtyp
        Next i

        csFehlerzeile = iFehlerzeileAlt

    End Sub

    ''' <summary>
    ''' Check Input/File: lesen FItem
    ''' </summary>
    Public Sub KDIP_fuelleFItem(ByVal pyPuffer() As Byte, ByVal ptDkopf As datenheader, ByVal ptVkopf As variablenheader, ByVal ptPkopf As pufferheader)
        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6017024

        Dim i, j As Short, llgptp As Integer

        Dim utFItem() As UMFItem = New UMFItem(0) {}
        Initialize(utFItem)
        llgptp = utFItem(0).SizeOf()

        For i = 1 To ptDkopf.anzahl
            utFItem = New UMFItem(0) {}
            Initialize(utFItem)

            Dim byData(0 To llgptp) As Byte
            Buffer.BlockCopy(pyPuffer, ptPkopf.zeiger, byData, 0, ptVkopf.lgtyp)
            utFItem(0).Deserialize(byData)

            BSkbz.iItemEin = BSkbz.iItemEin + 1
            ReDim Preserve BSfitemein(0 To BSkbz.iItemEin)
            Initialize(BSfitemein)

            BSfitemein(BSkbz.iItemEin).iWas = ALLG_ByteInInteger(1, utFItem(0).iWas.y)
            ' The six ids are copied index for index from 0 to 5, unlike the 1-based text slots of
            ' the EWDB reader.
            For j = 0 To 5
                BSfitemein(BSkbz.iItemEin).iId(j) = ALLG_ByteInInteger(1, utFItem(0).iId(j).y)
            Next j
            BSfitemein(BSkbz.iItemEin).iLage = ALLG_ByteInInteger(1, utFItem(0).iLage.y)

            ptPkopf.zeiger = ptPkopf.zeiger + ptVkopf.lgtyp
        Next i

        csFehlerzeile = iFehlerzeileAlt

    End Sub

    '' <summary>
    '' Check input file: lesen Fugenzusatzprofil
    '' </summary>
    Public Sub KDIP_fuelleFzprof(ByRef piDurchlauf As Short, ByRef pyPuffer() As Byte, ByRef ptDkopf As datenheader, ByRef ptVkopf As variablenheader, ByRef ptPkopf As pufferheader, ByRef BS0fzfzprof As Short, ByRef BS0fzprof() As Tflgzusatzprofil)
        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6017025

        Dim i As Short, llgptp As Integer
        Dim bFuerFussboden As Boolean
        Dim sFormel As String

        Dim sfzubprf As String

        Dim sProfilVariante As String

        sfzubprf = String.Empty
        sProfilVariante = String.Empty

        sFormel = String.Empty

        Dim utFZprof() As UMflgzusatzprofil = New UMflgzusatzprofil(0) {}
        Initialize(utFZprof)

        bFuerFussboden = False
        ' The floor rule is the same as for inserts: wood or wood-aluminium material in pass 1
        ' only.
        If CSaftmerk.material.IsWoodOrWoodAluminum And piDurchlauf = 1 Then bFuerFussboden = True

        llgptp = utFZprof(0).SizeOf()

        For i = 1 To ptDkopf.anzahl
            utFZprof = New UMflgzusatzprofil(0) {}
            Initialize(utFZprof)

            Dim byData(0 To llgptp) As Byte
            Buffer.BlockCopy(pyPuffer, ptPkopf.zeiger, byData, 0, ptVkopf.lgtyp)
            utFZprof(0).Deserialize(byData)

            BS0fzfzprof = BS0fzfzprof + 1
            ReDim Preserve BS0fzprof(0 To BS0fzfzprof)
            Initialize(BS0fzprof)


            BS0fzprof(BS0fzfzprof).ebene = Chr(utFZprof(0).ebene)
            BS0fzprof(BS0fzfzprof).rang = Chr(utFZprof(0).rang)
            BS0fzprof(BS0fzfzprof).sKz = Chr(utFZprof(0).sKz)

            ALLG_ByteInString(sFormel, 0, 0, utFZprof(0).formel.y)
            ' The formula is the base field followed by its extension; it is stored before sFormel
            ' is reused as scratch for the AluPlus key and value.
            ALLG_ByteInString(True, True, sFormel, 0, 0, utFZprof(0).sFormelErw.y)

            BS0fzprof(BS0fzfzprof).sFormel = sFormel

            BS0fzprof(BS0fzfzprof).sProfArt = Chr(utFZprof(0).profart)

            ALLG_ByteInString(sfzubprf, 0, 0, utFZprof(0).profnr.y)
            ALLG_ByteInString(True, True, sfzubprf, 0, 0, utFZprof(0).sProfilErw.y)

            If CSaftmerk.material.IsAluPlus Then
                ' The variant is reset for each record and read only for profile type H, so other
                ' types pass an empty variant to the profile selection.
                sProfilVariante = String.Empty
                If BS0fzprof(BS0fzfzprof).sProfArt = "H" Then
                    ALLG_ByteInString(True, False, sProfilVariante, 0, 0, utFZprof(0).sProfilVariante.y)
                End If
                BS0fzprof(BS0fzfzprof).iOperator = ALLG_ByteInInteger(1, utFZprof(0).iOperator.y)
                ' Key and value pass through sFormel as scratch and are stored trimmed; the
                ' record's formula was saved earlier.
                ALLG_ByteInString(True, False, sFormel, 0, 0, utFZprof(0).sEigenKey.y)
                BS0fzprof(BS0fzfzprof).sEigenKey = Trim(sFormel)
                ALLG_ByteInString(True, False, sFormel, 0, 0, utFZprof(0).sEigenWert.y)
                BS0fzprof(BS0fzfzprof).sEigenWert = Trim(sFormel)
            End If

            If bFuerFussboden Then
                ' On the floor path the standard pointer comes from STDH_zusatzprofil with the
                ' untrimmed profile number.
                BS0fzprof(BS0fzfzprof).iStdPtr = STDH_zusatzprofil(Chr(utFZprof(0).profart), sfzubprf, 0)
                If BS0fzprof(BS0fzfzprof).sProfArt = "2" Then
                    BS0fzprof(BS0fzfzprof).eBreite = ByteBuffer.ToSingle(utFZprof(0).eBreite.y)
                    ' For type 2, a width of 0 in the record falls back to element 0 of the
                    ' standard widths. E.g. reading 0 with a standard width of 12 gives 12, while
                    ' a read width of 15 is kept.
                    If BS0fzprof(BS0fzfzprof).eBreite = 0 Then BS0fzprof(BS0fzfzprof).eBreite = SSHzprof(BS0fzprof(BS0fzfzprof).iStdPtr).eBreite(0)
                End If
            Else
                sfzubprf = Trim(sfzubprf)
                ' A blank number after Trim skips the selection and leaves iStdPtr unset here;
                ' angle and position are copied as raw bytes.
                If sfzubprf <> "" Then BS0fzprof(BS0fzfzprof).iStdPtr = STDK_AuswahlZusatzprofil(BS0fzprof(BS0fzfzprof).sProfArt, sfzubprf, "", False, 0, 0, 0, 0, 0, sProfilVariante)
                BS0fzprof(BS0fzfzprof).yWinkel = utFZprof(0).yWinkel
                BS0fzprof(BS0fzfzprof).yLage = utFZprof(0).yLage
            End If

            '.Lieferart xoptimieren bei ErsetzeSigelliste
            If gtDaten67.bErsetzeLieferArt(2) Then
                ' When delivery-type replacement is on for slot 2, the value from CSaftmerk
                ' overrides the one in the record.
                BS0fzprof(BS0fzfzprof).iLieferArt = CSaftmerk.iLieferArt(2)
            Else
                BS0fzprof(BS0fzfzprof).iLieferArt = ALLG_ByteInInteger(1, utFZprof(0).iLieferArt.y)
            End If

            ' Advances the caller's offset by one record length, as in the insert reader.
            ptPkopf.zeiger = ptPkopf.zeiger + ptVkopf.lgtyp
        Next i

        csFehlerzeile = iFehlerzeileAlt

    End Sub

End Module
