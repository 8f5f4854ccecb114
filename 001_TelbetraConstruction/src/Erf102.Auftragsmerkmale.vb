Imports Telbetra.Construction.ByteBuffer
Imports Telbetra.Construction.Text.StringTools
Imports Telbetra.Construction.Types
Imports Telbetra.Construction.Utility

Partial Public Module Erf102

    ''' <summary>
    ''' Unpacks fixed-length records from a byte buffer filled from the order file into the
    ''' in-memory order data. Each routine copies ptVkopf.lgtyp bytes from offset ptPkopf.zeiger
    ''' into a scratch array, deserializes them into a UM structure, converts the fields into
    ''' CSaftmerk, BS0bzprof, ptMal or eckentab, and then advances ptPkopf.zeiger by lgtyp. Because
    ''' that cursor is passed ByRef, calls made one after another consume consecutive blocks of the
    ''' same buffer. The list routines read ptDkopf.anzahl records, grow a counter by one per record
    ''' and keep element 0 unused. Each routine saves csFehlerzeile on entry, sets its own code and
    ''' restores the saved value on exit.
    ''' </summary>
    Public Sub KDIP_fuelleBzprof(ByRef piDurchlauf As Short,
                                 ByRef pyPuffer() As Byte,
                                 ByRef ptDkopf As datenheader,
                                 ByRef ptVkopf As variablenheader,
                                 ByRef ptPkopf As pufferheader,
                                 ByRef BS0zbzprof As Short,
                                 ByRef BS0bzprof() As Tbldzusatzprofil)

        ' Keep the caller's error-line marker so it can be restored at the end; this routine's own
        ' code applies only while it runs.
        Dim ustmerk As Integer = csFehlerzeile

        csFehlerzeile = 6017010

        Dim zlauf As Short
        Dim lgumbldzusprof As Integer
        Dim sFormel As String = String.Empty
        Dim sProfNr As String = String.Empty
        Dim sProfilVariante As String = String.Empty
        ' One-element scratch record, reset before each record so values from the previous record
        ' cannot carry over.
        Dim zbzprof As UMbldzusatzprofil() = New UMbldzusatzprofil(0) {}

        Initialize(zbzprof)

        'Bei Holz-Alu: Wenn Waermfeste Ergaenzung und Raffstore
        Dim bHolzAluRFE_Rol As Boolean = False
        ' The flag is true only for wood or wood-aluminium material on pass 1. It selects the
        ' STDH_zusatzprofil lookup with width handling instead of the STDK_AuswahlZusatzprofil
        ' lookup with angle and position.
        If CSaftmerk.material.IsWoodOrWoodAluminum And
           piDurchlauf = 1 Then

            bHolzAluRFE_Rol = True

        End If

        ' The scratch buffer below gets lgumbldzusprof + 1 bytes (VB upper bound), but only lgtyp
        ' bytes are copied. lgtyp must not exceed that length, otherwise Buffer.BlockCopy throws.
        lgumbldzusprof = zbzprof(0).SizeOf

        ' With anzahl 0 or less the loop body never runs, so nothing is added and the cursor stays
        ' where it is.
        For zlauf = 1 To ptDkopf.anzahl

            ReDim zbzprof(0)
            ' The variant is only filled for AluPlus profiles of type "H", so it is cleared per
            ' record before being passed to STDK_AuswahlZusatzprofil.
            sProfilVariante = String.Empty

            Initialize(zbzprof)

            Dim buffer(lgumbldzusprof) As Byte

            System.Buffer.BlockCopy(pyPuffer, ptPkopf.zeiger, buffer, 0, ptVkopf.lgtyp)

            zbzprof(0).Deserialize(buffer)

            ' The counter is raised before the array is grown, so the new record lands at the new
            ' upper bound. For example, a count of 2 becomes 3 and the array is redimensioned to
            ' 0..3.
            BS0zbzprof = BS0zbzprof + 1

            ReDim Preserve BS0bzprof(BS0zbzprof)

            Initialize(BS0bzprof)

            ' Single-byte fields of the record become characters via Chr.
            BS0bzprof(BS0zbzprof).sWebVon = Chr(zbzprof(0).sWebVon)
            BS0bzprof(BS0zbzprof).sWebBis = Chr(zbzprof(0).sWebBis)
            BS0bzprof(BS0zbzprof).sSebVon = Chr(zbzprof(0).sSebVon)
            BS0bzprof(BS0zbzprof).sSebBis = Chr(zbzprof(0).sSebBis)
            BS0bzprof(BS0zbzprof).sKz = Chr(zbzprof(0).sKz)

            ALLG_ByteInString(sFormel, 0, 0, zbzprof(0).formel.y)

            'ASDK-16391
            ALLG_ByteInString(True, True, sFormel, 0, 0, zbzprof(0).sFormelErw.y)

            BS0bzprof(BS0zbzprof).sFormel = sFormel
            BS0bzprof(BS0zbzprof).sProfArt = Chr(zbzprof(0).profart)

            ALLG_ByteInString(sProfNr, 0, 0, zbzprof(0).profnr.y)

            'ASDK-16391
            ALLG_ByteInString(True, True, sProfNr, 0, 0, zbzprof(0).sProfilErw.y)

            'Salamander
            'neben BS0bzprof(BS0zbzprof).sEigenKey und 2 kommt noch iOperator
            If CSaftmerk.material.IsAluPlus Then
                ' Only profile type "H" has a variant read; all other types keep the empty string
                ' set at the loop start.
                If CStr(BS0bzprof(BS0zbzprof).sProfArt) = "H" Then
                    ALLG_ByteInString(True, False, sProfilVariante, 0, 0, zbzprof(0).sProfilVariante.y)
                End If
                BS0bzprof(BS0zbzprof).iOperator = ALLG_ByteInInteger(1, zbzprof(0).iOperator.y)
                ' sFormel is reused as scratch here. The formula was already stored at the
                ' assignment above, so overwriting it does not change that record.
                ALLG_ByteInString(True, False, sFormel, 0, 0, zbzprof(0).sEigenKey.y)
                BS0bzprof(BS0zbzprof).sEigenKey = Trim$(sFormel)
                ALLG_ByteInString(True, False, sFormel, 0, 0, zbzprof(0).sEigenWert.y)
                BS0bzprof(BS0zbzprof).sEigenWert = Trim$(sFormel)
            End If
            If bHolzAluRFE_Rol Then
                ' The pointer into the additional-profile master data is needed below for the
                ' default width.
                BS0bzprof(BS0zbzprof).iStdPtr = STDH_zusatzprofil(CStr(Chr(zbzprof(0).profart)), sProfNr, 0)
                If CStr(BS0bzprof(BS0zbzprof).sProfArt) = "2" Then
                    'Nur bei Raffstore interessiert die Breite
                    BS0bzprof(BS0zbzprof).eBreite = ToSingle(zbzprof(0).eBreite.y)
                    ' A stored width of 0 means no width was entered, so eBreite(0) of the master
                    ' record at iStdPtr is used instead.
                    If BS0bzprof(BS0zbzprof).eBreite = 0 Then
                        'Nehme den Defaultwert
                        BS0bzprof(BS0zbzprof).eBreite = SSHzprof(CInt(BS0bzprof(BS0zbzprof).iStdPtr)).eBreite(0)
                    End If
                End If
            Else
                sProfNr = Trim$(sProfNr)
                ' An empty profile number skips the lookup, and iStdPtr keeps the value it had
                ' after Initialize.
                If sProfNr <> "" Then
                    BS0bzprof(BS0zbzprof).iStdPtr = STDK_AuswahlZusatzprofil(CStr(BS0bzprof(BS0zbzprof).sProfArt), sProfNr, "", False, 0, 0, 0, 0, 0, sProfilVariante)
                End If
                ' Angle and position are taken over only in this branch; in the wood branch they
                ' stay as initialized.
                BS0bzprof(BS0zbzprof).yWinkel = zbzprof(0).yWinkel
                BS0bzprof(BS0zbzprof).yLage = zbzprof(0).yLage
            End If

            ' When the order-wide override flag 2 is set, every profile gets the order's delivery
            ' type, ignoring the value stored in the record.
            If gtDaten67.bErsetzeLieferArt(2) Then
                BS0bzprof(BS0zbzprof).iLieferArt = CSaftmerk.iLieferArt(2)
            Else
                BS0bzprof(BS0zbzprof).iLieferArt = ALLG_ByteInInteger(1, zbzprof(0).iLieferArt.y)
            End If

            ' Step past this record; the caller's pufferheader ends up after the last record read.
            ptPkopf.zeiger = ptPkopf.zeiger + ptVkopf.lgtyp

        Next zlauf

        csFehlerzeile = ustmerk

    End Sub


    Public Sub KDIP_fuelleCSaftmerk(ByRef pyPuffer() As Byte,
                                    ByRef ptDkopf As datenheader,
                                    ByRef ptVkopf As variablenheader,
                                    ByRef ptPkopf As pufferheader,
                                    ByRef pbGespiegelt As Boolean)

        Dim ustmerk As Integer = csFehlerzeile

        csFehlerzeile = 6017012

        Dim zind As Short
        Dim sString As String = String.Empty

        ' A single record with no loop; umaftmerk is not declared here, and the decoded values are
        ' read from it below.
        Dim buffer(umaftmerk.SizeOf) As Byte

        System.Buffer.BlockCopy(pyPuffer, ptPkopf.zeiger, buffer, 0, ptVkopf.lgtyp)

        umaftmerk.Deserialize(buffer)

        ' globale CStruktur fuellen
        '----------------------------------
        CSaftmerk.gstatus = Chr(umaftmerk.gstatus)
        'xyxy For Informationen vom letzenten Angebot nach Auftragsanlage bei vers
        ' xyxy Angebotsbearbeiter und Zeit/Datum gleich auch nicht mehr ausgeben - nur noch bei lesen
        If (Asc_C(CSaftmerk.gstatus) And 32) = 32 Then
            ' ALLG_SetzeBit is called with 1 to set and 0 to clear the given bit. Here gstatus bit
            ' 32 sets bit 8 of merkmal2.
            ALLG_SetzeBit(CSaftmerk.merkmal2, 8, 1)
        End If
        CSaftmerk.vstatus = Chr(umaftmerk.vstatus)

        ' estatus bit 1 clear clears merkmal7 bit 64. Bit 2 clear only ever resets
        ' b3StandardGlasarten to False and never sets it True here.
        If (umaftmerk.estatus And 1) = 0 Then
            ' Bei Neuanlage Auftrag darf der User zuvor kein Glas eingegeben haben
            ALLG_SetzeBit(CSaftmerk.merkmal7, 64, 0)
        End If
        If (umaftmerk.estatus And 2) = 0 Then gtDaten67.b3StandardGlasarten = False
        If (umaftmerk.estatus And 128) > 0 Then ALLG_SetzeBit(CSaftmerk.merkmal8, 64, 1)

        ' CBool turns any nonzero masked value into True. For example, estatus 12 makes both Aufd
        ' flags True.
        gtDaten67.bAufdChangeH = CBool(umaftmerk.estatus And 4)
        gtDaten67.bAufdChangeK = CBool(umaftmerk.estatus And 8)
        gtSchalter.bETypFaehigBenutzer = CBool(umaftmerk.estatus And 32)
        gbFlgSysAusTyp = CBool(umaftmerk.estatus And 64)

        If (Asc_C(CSaftmerk.gstatus) And 32) = 32 Then
            ALLG_SetzeBit(CSaftmerk.vstatus, 31, 1)
        End If

        CSaftmerk.bldr = ToInt16(umaftmerk.bldr.y)

        'Bei ElementType und VerschiedeneUmrisse sind 1000 dazu gezaehlt worden
        If CSaftmerk.bldr > 1000 Then
            CSaftmerk.bldr = CSaftmerk.bldr - 1000
            ALLG_SetzeBit(CSaftmerk.merkmal3, 1, 1)
        End If
        ' This one-shot flag is consumed (cleared), and its replacement value for bldr overrides
        ' the result of the step above.
        If (Asc_C(CSaftmerk.aktion3) And 32) > 0 Then
            ALLG_SetzeBit(CSaftmerk.aktion3, 32, 0)
            CSaftmerk.bldr = CSaftmerk.yVermUmr
        End If

        'luftmasse '----------
        For zind = 1 To 4
            ' The record arrays are 0-based and the CSaftmerk arrays 1-based, so record entry 0
            ' goes to index 1, and so on up to 4.
            CSaftmerk.iUmV(zind) = ToInt16(umaftmerk.iUmV(zind - 1).y)
            CSaftmerk.iEkV(zind) = ToInt16(umaftmerk.iEkV(zind - 1).y)
        Next zind

        If CSaftmerk.iEkV(1) = 1 Then
            gtSchalter.bLuftAusGrdSpiegeln = True
        Else
            gtSchalter.bLuftAusGrdSpiegeln = False
        End If

        'ansichtsaussen von innen oder aussen erfasst   '----------------------
        If giViewAsFromOutsideGlobal = -1 Then
            Dim bNewPosition As Boolean
            bNewPosition = False
            If CSaftmerk.iEkV(3) = 1 Then
                gtSchalter.bAnsichtAlsVonAussenErfasst = True
                bNewPosition = True
            ElseIf CSaftmerk.iEkV(3) = 2 Then
                gtSchalter.bAnsichtAlsVonAussenErfasst = False
                bNewPosition = True
            End If

            ' If the view cannot be chosen, the user's default always wins, even over a value
            ' stored in the position.
            If Not gbAllowViewAsFromOutside Then
                'ViewAsFromOutside nicht einstellbar; immer Benutzervoreinstellung zuordnen
                gtSchalter.bAnsichtAlsVonAussenErfasst = gtBenutzer.bAnsichtAlsVonAussenErfasst
            Else
                ' For old positions only, a value other than -1 forces True (value 1) or False
                ' (any other value).
                If giViewAsFromOutsideGlobalForOldPositions <> -1 And
                   Not bNewPosition Then
                    'Spez.Belegung fuer alte positionen per Variable definiert
                    If giViewAsFromOutsideGlobalForOldPositions = 1 Then
                        gtSchalter.bAnsichtAlsVonAussenErfasst = True
                    Else
                        gtSchalter.bAnsichtAlsVonAussenErfasst = False
                    End If
                End If
            End If
        Else
            'Global vorgegeben
            If giViewAsFromOutsideGlobal = 1 Then
                gtSchalter.bAnsichtAlsVonAussenErfasst = True
            Else
                gtSchalter.bAnsichtAlsVonAussenErfasst = False
            End If
        End If

        ' This only ever sets the flag True and never resets it.
        If CSaftmerk.iEkV(4) = 1 Then
            gbStandardAufdEinlAufSchraeg = True
        End If

        CSaftmerk.tw = ToInt16(umaftmerk.tw.y)
        CSaftmerk.ts = ToInt16(umaftmerk.ts.y)
        CSaftmerk.webene = ToInt16(umaftmerk.webene.y)
        CSaftmerk.sebene = ToInt16(umaftmerk.sebene.y)

        'abschaltung muma oberflaechenbehandlung
        If (Asc_C(CSaftmerk.aktion) And 8) > 0 Then
            ' Of aktion only bit 8 survives; all other bits are dropped.
            CSaftmerk.aktion = Chr(8)
        Else
            CSaftmerk.aktion = Chr(0)
        End If
        '   ..Rechteckffm
        If CStr(Chr(umaftmerk.rechteck)) = "K" Then
            ALLG_SetzeBit(CSaftmerk.merkmal, 1, 1)
        End If

        ' ..Falzecke
        If CStr(Chr(umaftmerk.falzecke)) = "K" Then
            ALLG_SetzeBit(CSaftmerk.merkmal, 2, 1)
        End If
        'Muss die Fenstermerkbits, die im Buffer rechts liegen auch loeschen:
        ALLG_SetzeBit(CSaftmerk.merkmal6, 64, 0)

        ' ..Sprossenvorrang Bogen
        If CStr(Chr(umaftmerk.vorrangbogen)) = "K" Then
            ALLG_SetzeBit(CSaftmerk.merkmal, 4, 1)
        Else
            If (umaftmerk.vorrangbogen And 1) = 1 Then
                ALLG_SetzeBit(CSaftmerk.merkmal, 4, 1)
            End If
            If (umaftmerk.vorrangbogen And 2) = 2 Then
                ALLG_SetzeBit(CSaftmerk.merkmal6, 64, 1)
            End If
            If (umaftmerk.vorrangbogen And 4) = 4 Then
                ALLG_SetzeBit(CSaftmerk.merkmal8, 128, 1)
            End If
            If (umaftmerk.vorrangbogen And &H80) = &H80 Then
                ALLG_SetzeBit(CSaftmerk.merkmal9, 16, 1)
            End If
            If (umaftmerk.vorrangbogen And 16) = 16 Then
                ALLG_SetzeBit(CSaftmerk.merkmal1, 128, 1)
            End If
            If (umaftmerk.vorrangbogen And 32) = 32 Then
                ALLG_SetzeBit(CSaftmerk.merkmal7, 32, 1)
            End If
            If (umaftmerk.vorrangbogen And 64) = 64 Then  '//CWP-173//
                ' This sets pbGespiegelt only to True; otherwise the caller's value is kept.
                pbGespiegelt = True
            End If
        End If

        'auftragsinterne steuervariable fuer aufdopp holz/holzalu
        If CSaftmerk.material.IsWoodAluminum Then
            ' For wood-aluminium, H and K are guarded separately by merkmal6 bits 1 and 2, plus
            ' merkmal8 bit 1. For other materials both are taken together under merkmal6 bit 1 and
            ' merkmal8 bit 1.
            If ((Asc_C(CSaftmerk.merkmal6) And 1) = 0 And (Asc_C(CSaftmerk.merkmal8) And 1) = 0) Then CSaftmerk.steuaufdH = Chr(umaftmerk.steuaufdH)
            If ((Asc_C(CSaftmerk.merkmal6) And 2) = 0 And (Asc_C(CSaftmerk.merkmal8) And 1) = 0) Then CSaftmerk.steuaufdK = Chr(umaftmerk.steuaufdK)
        Else
            If ((Asc_C(CSaftmerk.merkmal6) And 1) = 0 And (Asc_C(CSaftmerk.merkmal8) And 1) = 0) Then
                CSaftmerk.steuaufdH = Chr(umaftmerk.steuaufdH)
                CSaftmerk.steuaufdK = Chr(umaftmerk.steuaufdK)
            End If
        End If

        'Aussenansicht-Zeichenroutinen
        CSaftmerk.merkmal5 = Chr(umaftmerk.merkmal5)
        ' Bit 32 is moved into the switch and cleared from merkmal5. If the bit is not set, the
        ' switch keeps its earlier value, and bAussenansichtAlt copies whatever it holds.
        If (Asc_C(CSaftmerk.merkmal5) And 32) > 0 Then
            gtSchalter.bAussenansichtSpeichern = True
            ALLG_SetzeBit(CSaftmerk.merkmal5, 32, 0)
        End If
        gtSchalter.bAussenansichtAlt = gtSchalter.bAussenansichtSpeichern

        'Rolladenaenderung
        CSaftmerk.bRolladenAenderung = ToInt16(umaftmerk.bRolladenAenderung.y)

        'iModusEckigRund
        gtAeIr.yModusEckigRund = ToInt16(umaftmerk.iModusEckigRund.y)

        'iWoEckigRund
        gtAeIr.yWoEckigRund = ToInt16(umaftmerk.iWoEckigRund.y)

        'sStichEckigRund
        ALLG_ByteInString(sString, 0, 0, umaftmerk.sStichEckigRund.y)
        gtAeIr.sStichEckigRund = Trim$(sString)

        'auf fremdrolladen setzen
        If Not gtFremdRol.bAktiv AndAlso Not gtFremdRol.bLoeschen Then
            zind = ToInt16(umaftmerk.iFremdRol.y)
            If (zind And &H1) > 0 Then
                gtFremdRol.bAktiv = True
                If (zind And &H2) > 0 Then gtFremdRol.bAufsatz = True
                If (zind And &H4) > 0 Then gtFremdRol.bVermassungInnerhalb = True
                If (zind And &H8) > 0 Then gtFremdRol.bTeilungAufPfosten = True
                gtFremdRol.eKastenHoehe = ToSingle(umaftmerk.eFremdHoehe.y)
                gtFremdRol.eZugabeLinks = ToSingle(umaftmerk.eFremdZuL.y)
                gtFremdRol.eZugabeRechts = ToSingle(umaftmerk.eFremdZuR.y)
                gtFremdRol.eKorrOben = ToSingle(umaftmerk.eFremdKorrO.y)
                gtFremdRol.eKorrUnten = ToSingle(umaftmerk.eFremdKorrU.y)
                ALLG_ByteInString(sString, 0, 0, umaftmerk.sFremdTypNr.y)
                gtFremdRol.sTypNr = Trim$(sString)
            End If
        End If


        'wenn Systembedingtes Rollobreite beim Haendler bei
        'Aenderung Variante gespeichert wurde und nun ein anderer
        'Haendler diese Variante aendert, wurde als Breite fix auf
        'Systembrdingt geszt,  obwohl Fixmass Rollobreite haette
        'bleiben sollen.
        If CSaftmerk.bRolladenAenderung <> 0 And (Asc_C(CSaftmerk.merkmal9) And 32) = 0 Then
            CSaftmerk.sRolladenMassBasis = Chr(umaftmerk.sRolladenMassBasis)
            CSaftmerk.eLichteRahmen = ToSingle(umaftmerk.eLichteRahmen.y)
            ALLG_ByteInString(sString, 0, 0, umaftmerk.sRolladensystem.y)
            'ASDK-16391
            ALLG_ByteInString(True, True, sString, 0, 0, umaftmerk.sRolladensystemErw.y)
            ' Only a positive result replaces the system pointer and sets aktion3 bit 16;
            ' otherwise the pointer stays as it was.
            zind = STDRV_Rolladensystem(2, sString)
            If zind > 0 Then
                CSaftmerk.iPtrRolladensystem = zind
                ALLG_SetzeBit(CSaftmerk.aktion3, 16, 1)
            End If
        End If

        'Oeffnungsnormierung Variante
        If ToInt16(umaftmerk.bAenderungNormierungBockGekoppelt.y) = 1 Then
            ALLG_SetzeBit(CSaftmerk.merkmal8, 2, 1)
        End If

        ' Advance past the single record.
        ptPkopf.zeiger = ptPkopf.zeiger + ptVkopf.lgtyp

        ' Assigned last, so gtCSaftmerk receives the state after all adjustments above.
        gtCSaftmerk = CSaftmerk

        csFehlerzeile = ustmerk

    End Sub


    ''' <summary>
    ''' Appends ptDkopf.anzahl drawing actions behind the piAnz entries already present, because
    ''' piAnz is a ByRef counter.
    ''' </summary>
    Public Sub KDIP_fuelleMal(ByRef piAnz As Short,
                              ByRef ptMal() As malaktion,
                              ByRef pyPuffer() As Byte,
                              ByRef ptDkopf As datenheader,
                              ByRef ptVkopf As variablenheader,
                              ByRef ptPkopf As pufferheader)

        Dim ustmerk As Integer = csFehlerzeile

        csFehlerzeile = 6017014

        Dim zlauf As Short
        Dim zind As Short
        Dim lgmalaktion As Integer

        Dim zbmal As UMmalaktion() = New UMmalaktion(0) {}

        Initialize(zbmal)

        lgmalaktion = zbmal(0).SizeOf

        For zlauf = 1 To ptDkopf.anzahl

            ReDim zbmal(0)
            Initialize(zbmal)

            ' Scratch buffer of SizeOf + 1 bytes; only lgtyp bytes are copied into it.
            Dim buffer(lgmalaktion) As Byte

            System.Buffer.BlockCopy(pyPuffer, ptPkopf.zeiger, buffer, 0, ptVkopf.lgtyp)

            zbmal(0).Deserialize(buffer)

            piAnz = piAnz + 1
            ' The array grows to the new count, and element 0 stays unused.
            ReDim Preserve ptMal(piAnz)
            Initialize(ptMal)
            ptMal(piAnz).aktion = ToInt16(zbmal(0).aktion.y)
            ' The six coordinates and four raster values come from 0-based record arrays into
            ' 1-based target arrays.
            For zind = 1 To 6
                ptMal(piAnz).koord(zind) = ToSingle(zbmal(0).koord(zind - 1).y)
            Next zind
            ptMal(piAnz).mpx = ToInt16(zbmal(0).mpx.y)
            ptMal(piAnz).mpy = ToInt16(zbmal(0).mpy.y)
            ptMal(piAnz).radius = ToInt16(zbmal(0).radius.y)
            For zind = 1 To 4
                ptMal(piAnz).raster(zind) = ToInt16(zbmal(0).raster(zind - 1).y)
            Next zind
            ptMal(piAnz).startwinkel = ToInt16(zbmal(0).startwinkel.y)
            ptMal(piAnz).endwinkel = ToInt16(zbmal(0).endwinkel.y)

            ' Step the shared cursor to the next record.
            ptPkopf.zeiger = ptPkopf.zeiger + ptVkopf.lgtyp

        Next zlauf

        csFehlerzeile = ustmerk

    End Sub


    ''' <summary>
    ''' Appends corner records to the module arrays eckentab and anzeck, which are not passed as
    ''' parameters; existing entries are kept.
    ''' </summary>
    Public Sub KDIP_fuelleEckentab(ByRef pyPuffer() As Byte,
                                   ByRef ptDkopf As datenheader,
                                   ByRef ptVkopf As variablenheader,
                                   ByRef ptPkopf As pufferheader)

        Dim ustmerk As Integer = csFehlerzeile

        csFehlerzeile = 6017016

        Dim zlauf As Short
        Dim zutrlauf As Short
        Dim lguecksatz As Integer

        Dim ueckszbeck As UMecksatz() = New UMecksatz(0) {}

        Initialize(ueckszbeck)

        lguecksatz = ueckszbeck(0).SizeOf

        For zlauf = 1 To ptDkopf.anzahl

            ReDim ueckszbeck(0)
            Initialize(ueckszbeck)

            Dim buffer(lguecksatz) As Byte

            System.Buffer.BlockCopy(pyPuffer, ptPkopf.zeiger, buffer, 0, ptVkopf.lgtyp)

            ueckszbeck(0).Deserialize(buffer)

            ' The count is raised before the grow, so each new corner sits at the new upper bound
            ' and index 0 stays unused.
            anzeck = anzeck + 1
            ReDim Preserve eckentab(anzeck)
            Initialize(eckentab)

            eckentab(anzeck).ax = ToInt16(ueckszbeck(0).ax.y)
            eckentab(anzeck).ay = ToInt16(ueckszbeck(0).ay.y)
            eckentab(anzeck).anz = ToInt16(ueckszbeck(0).anz.y)
            ' Each corner holds exactly 8 assignment entries, mapped from record index 0..7 to
            ' 1..8.
            For zutrlauf = 1 To 8
                eckentab(anzeck).zutr(zutrlauf).kenn = Chr(ueckszbeck(0).zutr(zutrlauf - 1).kenn)
                eckentab(anzeck).zutr(zutrlauf).nr = ToInt16(ueckszbeck(0).zutr(zutrlauf - 1).nr.y)
                eckentab(anzeck).zutr(zutrlauf).vb = Chr(ueckszbeck(0).zutr(zutrlauf - 1).vb)
                eckentab(anzeck).zutr(zutrlauf).zwischen = Chr(ueckszbeck(0).zutr(zutrlauf - 1).zwischen)
                eckentab(anzeck).zutr(zutrlauf).sitz = Chr(ueckszbeck(0).zutr(zutrlauf - 1).sitz)
            Next zutrlauf

            ' Step the shared cursor to the next record.
            ptPkopf.zeiger = ptPkopf.zeiger + ptVkopf.lgtyp

        Next zlauf

        csFehlerzeile = ustmerk

    End Sub

End Module
