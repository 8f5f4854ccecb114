' Unpacks fixed-length binary records from a shared byte buffer into the module's order
' structures: the CSaftmerk flag and measurement data, paint actions, the corner table, inserts,
' and drainage and dowel systems. Each routine copies ptVkopf.lgtyp bytes at ptPkopf.zeiger into a
' scratch array, deserializes them into a transfer structure and converts the fields with
' ByteBuffer and StringTools. It then advances zeiger by lgtyp, so the routines must be called in
' the order their records lie in the buffer. List routines repeat this ptDkopf.anzahl times and
' append to growing 1-based arrays. Their counters are passed in or held at module level.
Imports Telbetra.Construction.Text
Imports Telbetra.Construction.Types

Public Partial Module Erf102X
    ''-------------------------------------------------------------
    ''  Fenster- und Verkaufsdaten (CSaftmerk) fuellen
    ''-------------------------------------------------------------
    Public Sub KDIPX_fuelleCSaftmerk(ByRef pyPuffer() As Byte, ByRef ptDkopf As datenheader, ByRef ptVkopf As variablenheader, ByRef ptPkopf As pufferheader, ByRef pbGespiegelt As Boolean)

        Dim sFehlerzeile As Integer                          ' Merker Fehlerzeile
        Dim i As Short, k As Short
        Dim h As String = String.Empty
        ' Keeps the caller's marker so it can be restored on exit; the routine's own marker is in
        ' effect only while its body runs.
        sFehlerzeile = csFehlerzeile                            ' Sub-Eintrittsmarke
        csFehlerzeile = 6033012

        ' VB bounds make this array SizeOf()+1 bytes long, but only lgtyp bytes are copied into
        ' it, so any bytes beyond lgtyp stay zero when Deserialize reads them.
        Dim pbData(mtUmaftmerk.SizeOf()) As Byte
        Buffer.BlockCopy(pyPuffer, ptPkopf.zeiger, pbData, 0, ptVkopf.lgtyp)
        mtUmaftmerk.Deserialize(pbData)

        ' gstatus bit 32 is tested twice, here for merkmal2 bit 8 and further down for vstatus bit
        ' 31; the second test must follow the vstatus assignment or that assignment would
        ' overwrite it.
        CSaftmerk.gstatus = StringTools.Chr(mtUmaftmerk.gstatus)
        ' Handelsauftrag ==> BS, Sonderauftrag ==> SO
        If (Asc_C(CSaftmerk.gstatus) And 32) = 32 Then ALLG_SetzeBit(CSaftmerk.merkmal2, 8, 1)

        CSaftmerk.vstatus = StringTools.Chr(mtUmaftmerk.vstatus)

        ' Vermassung geaendert (ehemals Sicherheitsverglasungspruefung...)
        If (mtUmaftmerk.estatus And 1) = 0 Then ALLG_SetzeBit(CSaftmerk.merkmal7, 64, 0)

        ' Fenster nicht ueberpruefen
        If (mtUmaftmerk.estatus And 2) = 0 Then gtDaten67.b3StandardGlasarten = False

        ' Aufdopplung geaendert wurde
        If (mtUmaftmerk.estatus And 128) > 0 Then ALLG_SetzeBit(CSaftmerk.merkmal8, 64, 1)

        ' Aufdopplung geaendert wurde
        gtDaten67.bAufdChangeH = (mtUmaftmerk.estatus And 4) > 0
        ' Together with the line above, estatus bits 4, 8, 32 and 64 go straight into global
        ' switches, each True exactly when its bit is set; estatus 12 makes both Aufdopplung flags
        ' True and the other two False.
        gtDaten67.bAufdChangeK = (mtUmaftmerk.estatus And 8) > 0
        gtSchalter.bETypFaehigBenutzer = (mtUmaftmerk.estatus And 32) > 0
        gbFlgSysAusTyp = (mtUmaftmerk.estatus And 64) > 0


        ' Handelsauftrag ==> BS, Sonderauftrag ==> SO
        If (Asc_C(CSaftmerk.gstatus) And 32) = 32 Then ALLG_SetzeBit(CSaftmerk.vstatus, 31, 1)

        CSaftmerk.bldr = ByteBuffer.ToInt16(mtUmaftmerk.bldr.y)
        ' Tests aktion3 as already held in CSaftmerk, not a value from the record; when its bit 32
        ' is set, the bit is cleared and the bldr just read is replaced by yVermUmr, so the
        ' override applies once.
        If (Asc_C(CSaftmerk.aktion3) And 32) > 0 Then            ' YMP-Schwarze Bloecke geloescht?
            ALLG_SetzeBit(CSaftmerk.aktion3, 32, 0)
            CSaftmerk.bldr = CSaftmerk.yVermUmr
        End If

        ' The target arrays are 1-based and the transfer arrays 0-based, hence the i - 1 offset.
        For i = 1 To 4
            CSaftmerk.iUmV(i) = ByteBuffer.ToInt16(mtUmaftmerk.iUmV(i - 1).y)
            CSaftmerk.iEkV(i) = ByteBuffer.ToInt16(mtUmaftmerk.iEkV(i - 1).y)
        Next

        CSaftmerk.tw = ByteBuffer.ToInt16(mtUmaftmerk.tw.y)
        CSaftmerk.ts = ByteBuffer.ToInt16(mtUmaftmerk.ts.y)
        CSaftmerk.webene = ByteBuffer.ToInt16(mtUmaftmerk.webene.y)
        CSaftmerk.sebene = ByteBuffer.ToInt16(mtUmaftmerk.sebene.y)

        ' Ausbruch ?
        If (Asc_C(CSaftmerk.aktion) And 8) > 0 Then
            ' Only bit 8 of the previous aktion survives: a code of 12 becomes 8 and a code of 4
            ' becomes 0, so every other action bit is reset here.
            CSaftmerk.aktion = StringTools.Chr(8)
        Else
            CSaftmerk.aktion = StringTools.Chr(0)
        End If

        ' Ecken der infragestehenden Flaeche (offen ?)
        If StringTools.Chr(mtUmaftmerk.rechteck) = "K" Then ALLG_SetzeBit(CSaftmerk.merkmal, 1, 1)
        If StringTools.Chr(mtUmaftmerk.falzecke) = "K" Then ALLG_SetzeBit(CSaftmerk.merkmal, 2, 1)

        ' Eckenzuordnung geaendert (2001 neu)
        ' (loeschen)
        ALLG_SetzeBit(CSaftmerk.merkmal6, 64, 0)
        ' merkmal6 bit 64 was cleared first so it reflects only this record. The literal "K" (code
        ' 75 = 64+8+2+1) is tested before the bit flags because, read as flags, it would also set
        ' merkmal6 bit 64 and the mirrored flag. With "K" only merkmal bit 4 is set.
        If StringTools.Chr(mtUmaftmerk.vorrangbogen) = "K" Then
            ALLG_SetzeBit(CSaftmerk.merkmal, 4, 1)
        Else
            ' Flags combine freely; vorrangbogen 6 sets merkmal6 bit 64 and merkmal8 bit 128 and
            ' nothing else, and bit 8 is not tested.
            If (mtUmaftmerk.vorrangbogen And 1) = 1 Then ALLG_SetzeBit(CSaftmerk.merkmal, 4, 1)         ' (doch) vorrangiger Bogen
            If (mtUmaftmerk.vorrangbogen And 2) = 2 Then ALLG_SetzeBit(CSaftmerk.merkmal6, 64, 1)        ' (doch) Bodenabschluss
            If (mtUmaftmerk.vorrangbogen And 4) = 4 Then ALLG_SetzeBit(CSaftmerk.merkmal8, 128, 1)       ' (doch) Waermeschutzglas
            If (mtUmaftmerk.vorrangbogen And 128) = 128 Then ALLG_SetzeBit(CSaftmerk.merkmal9, 16, 1)
            If (mtUmaftmerk.vorrangbogen And 16) = 16 Then ALLG_SetzeBit(CSaftmerk.merkmal1, 128, 1)     ' (doch) rechteckige Basis
            If (mtUmaftmerk.vorrangbogen And 32) = 32 Then ALLG_SetzeBit(CSaftmerk.merkmal7, 32, 1)      ' (doch) Alu.-Abschaeumung geaendert

            ' pbGespiegelt is only ever set to True here, never cleared, so the caller's prior
            ' value stands when bit 64 is off.
            If (mtUmaftmerk.vorrangbogen And 64) = 64 Then pbGespiegelt = True                            ' gespiegelte Vorbereitung
        End If

        ' YMP-Steueraufdopplung war/ist beigestellt ?
        If CSaftmerk.material.IsWoodAluminum Then
            ' For wood-aluminium, H and K are guarded separately: H needs merkmal6 bit 1 clear and
            ' K needs merkmal6 bit 2 clear, and both need merkmal8 bit 1 clear. A set guard bit
            ' keeps the value already in CSaftmerk.
            If (Asc_C(CSaftmerk.merkmal6) And 1) = 0 And (Asc_C(CSaftmerk.merkmal8) And 1) = 0 Then
                CSaftmerk.steuaufdH = StringTools.Chr(mtUmaftmerk.steuaufdH)
            End If

            If (Asc_C(CSaftmerk.merkmal6) And 2) = 0 And (Asc_C(CSaftmerk.merkmal8) And 1) = 0 Then
                CSaftmerk.steuaufdK = StringTools.Chr(mtUmaftmerk.steuaufdK)
            End If
        ElseIf (Asc_C(CSaftmerk.merkmal6) And 1) = 0 And (Asc_C(CSaftmerk.merkmal8) And 1) = 0 Then
            ' Other materials take H and K together, guarded only by merkmal6 bit 1 and merkmal8
            ' bit 1.
            CSaftmerk.steuaufdH = StringTools.Chr(mtUmaftmerk.steuaufdH)
            CSaftmerk.steuaufdK = StringTools.Chr(mtUmaftmerk.steuaufdK)
        End If

        ' Bildschirm-Schwarze-Ansicht
        ' Aussenansicht-Offsets geloescht ?
        CSaftmerk.merkmal5 = StringTools.Chr(mtUmaftmerk.merkmal5)
        ' merkmal5 is replaced wholesale from the record; its bit 32 becomes the
        ' bAussenansichtSpeichern switch and is then cleared, so CSaftmerk does not carry it on.
        If (Asc_C(CSaftmerk.merkmal5) And 32) > 0 Then
            gtSchalter.bAussenansichtSpeichern = True
            ALLG_SetzeBit(CSaftmerk.merkmal5, 32, 0)
        End If
        ' The old-state copy takes the switch even if it was already True before this call,
        ' because the switch is only set here, never reset.
        gtSchalter.bAussenansichtAlt = gtSchalter.bAussenansichtSpeichern

        ' Rollaeden
        CSaftmerk.bRolladenAenderung = ByteBuffer.ToInt16(mtUmaftmerk.bRolladenAenderung.y)

        ' Eckig / Rund
        gtAeIr.yModusEckigRund = ByteBuffer.ToInt16(mtUmaftmerk.iModusEckigRund.y)
        ' The Eckig/Rund values are read for every record, whatever the shutter test below
        ' decides; the OEM-coded text is converted and trimmed.
        gtAeIr.yWoEckigRund = ByteBuffer.ToInt16(mtUmaftmerk.iWoEckigRund.y)
        h = StringTools.OemToWideChar(mtUmaftmerk.sStichEckigRund.y)
        gtAeIr.sStichEckigRund = Trim(h)

        ' Shutter data is taken only when the record reports a change and merkmal9 bit 32 is
        ' clear; the merkmal9 bit 16 set from vorrangbogen does not affect this test.
        If CSaftmerk.bRolladenAenderung <> 0 And (Asc_C(CSaftmerk.merkmal9) And 32) = 0 Then
            CSaftmerk.sRolladenMassBasis = StringTools.Chr(mtUmaftmerk.sRolladenMassBasis)
            CSaftmerk.eLichteRahmen = ByteBuffer.ToSingle(mtUmaftmerk.eLichteRahmen.y)

            h = StringTools.OemToWideChar(mtUmaftmerk.sRolladensystem.y)

            ' A positive result is stored as the system pointer and marked in aktion3 bit 16; zero
            ' or a negative result leaves the previous pointer untouched.
            k = STDRV_Rolladensystem(2, h)
            If k > 0 Then
                CSaftmerk.iPtrRolladensystem = k
                ALLG_SetzeBit(CSaftmerk.aktion3, 16, 1) 'auf neuen Standard gesetzt 
            End If
        End If
        ' Advancing by lgtyp rather than SizeOf keeps the position in step with the record length
        ' from the header, so the next routine starts at its own record.
        ptPkopf.zeiger = ptPkopf.zeiger + ptVkopf.lgtyp
        ' The copy to gtCSaftmerk comes last, after all bit changes above, so it holds the final
        ' state.
        gtCSaftmerk = CSaftmerk

        csFehlerzeile = sFehlerzeile                                ' Marke zurueck
    End Sub
    ''-------------------------------------------------------------
    ''  Malaktionen fuellen
    ''-------------------------------------------------------------
    Public Sub KDIPX_fuelleMal(ByRef piAnz As Short, ByRef ptMal() As malaktion, ByRef pyPuffer() As Byte, ByRef ptDkopf As datenheader, ByRef ptVkopf As variablenheader, ByRef ptPkopf As pufferheader)

        Dim sFehlerzeile As Integer                          ' Merker Fehlerzeile
        Dim i As Short, k As Short
        Dim lLaengeDesBereichs As Integer
        sFehlerzeile = csFehlerzeile                            ' Sub-Eintrittsmarke
        csFehlerzeile = 6033014

        Dim etUmmal(0) As UMmalaktionX
        Utility.Initialize(etUmmal)
        ' The transfer structure's size fixes the scratch buffer length for every record in the
        ' loop.
        lLaengeDesBereichs = etUmmal(0).SizeOf

        ' With anzahl 0 the loop is skipped and zeiger does not move.
        For i = 1 To ptDkopf.anzahl                      ' Alle Malaktionen umspeichern

            ReDim etUmmal(0)
            Utility.Initialize(etUmmal)

            Dim data(lLaengeDesBereichs) As Byte
            Buffer.BlockCopy(pyPuffer, ptPkopf.zeiger, data, 0, ptVkopf.lgtyp)
            etUmmal(0).Deserialize(data)

            ' Appends after the caller's count: with piAnz 3 and anzahl 2, entries 4 and 5 are
            ' filled, piAnz ends at 5 and zeiger moves by 2 × lgtyp.
            piAnz = piAnz + 1
            ReDim Preserve ptMal(piAnz)
            Utility.Initialize(ptMal)

            ptMal(piAnz).aktion = ByteBuffer.ToInt16(etUmmal(0).aktion.y)
            ' koord takes six values and raster four, each 1-based from the 0-based transfer
            ' arrays.
            For k = 1 To 6
                ptMal(piAnz).koord(k) = ByteBuffer.ToSingle(etUmmal(0).koord(k - 1).y)
            Next
            ptMal(piAnz).mpx = ByteBuffer.ToInt16(etUmmal(0).mpx.y)
            ptMal(piAnz).mpy = ByteBuffer.ToInt16(etUmmal(0).mpy.y)
            ptMal(piAnz).radius = ByteBuffer.ToInt16(etUmmal(0).radius.y)
            For k = 1 To 4
                ptMal(piAnz).raster(k) = ByteBuffer.ToInt16(etUmmal(0).raster(k - 1).y)
            Next
            ptMal(piAnz).startwinkel = ByteBuffer.ToInt16(etUmmal(0).startwinkel.y)
            ptMal(piAnz).endwinkel = ByteBuffer.ToInt16(etUmmal(0).endwinkel.y)

            ptPkopf.zeiger = ptPkopf.zeiger + ptVkopf.lgtyp
        Next i

        csFehlerzeile = sFehlerzeile                                ' Marke zurueck
    End Sub
    ''-------------------------------------------------------------
    ''  Ecken-Tabelle fuellen
    ''-------------------------------------------------------------
    Public Sub KDIPX_fuelleEckentab(ByRef pyPuffer() As Byte, ByRef ptDkopf As datenheader, ByRef ptVkopf As variablenheader, ByRef ptPkopf As pufferheader)

        Dim sFehlerzeile As Integer                          ' Merker Fehlerzeile
        Dim i As Short, k As Short
        Dim lLaengeDesBereichs As Integer
        sFehlerzeile = csFehlerzeile                            ' Sub-Eintrittsmarke
        csFehlerzeile = 6033016

        Dim etUmEckSatz(0) As UMecksatzX
        Utility.Initialize(etUmEckSatz)
        lLaengeDesBereichs = etUmEckSatz(0).SizeOf

        For i = 1 To ptDkopf.anzahl                      ' Alle Ecksaetze umspeichern
            ReDim etUmEckSatz(0)
            Utility.Initialize(etUmEckSatz)

            Dim data(lLaengeDesBereichs) As Byte
            Buffer.BlockCopy(pyPuffer, ptPkopf.zeiger, data, 0, ptVkopf.lgtyp)
            etUmEckSatz(0).Deserialize(data)

            ' anzeck and eckentab are module-level, so each record is appended after the corner
            ' entries already present.
            anzeck = anzeck + 1

            ReDim Preserve eckentab(anzeck)
            Utility.Initialize(eckentab)

            eckentab(anzeck).ax = ByteBuffer.ToInt16(etUmEckSatz(0).ax.y)
            eckentab(anzeck).ay = ByteBuffer.ToInt16(etUmEckSatz(0).ay.y)
            eckentab(anzeck).anz = ByteBuffer.ToInt16(etUmEckSatz(0).anz.y)
            ' Every corner record carries eight assignment slots, each made of four
            ' single-character codes and the number nr.
            For k = 1 To 8
                eckentab(anzeck).zutr(k).kenn = StringTools.Chr(etUmEckSatz(0).zutr(k - 1).kenn)
                eckentab(anzeck).zutr(k).nr = ByteBuffer.ToInt16(etUmEckSatz(0).zutr(k - 1).nr.y)
                eckentab(anzeck).zutr(k).vb = StringTools.Chr(etUmEckSatz(0).zutr(k - 1).vb)
                eckentab(anzeck).zutr(k).zwischen = StringTools.Chr(etUmEckSatz(0).zutr(k - 1).zwischen)
                eckentab(anzeck).zutr(k).sitz = StringTools.Chr(etUmEckSatz(0).zutr(k - 1).sitz)
            Next k

            ptPkopf.zeiger = ptPkopf.zeiger + ptVkopf.lgtyp

        Next i

        csFehlerzeile = sFehlerzeile                                ' Marke zurueck
    End Sub
    ''-------------------------------------------------------------
    ''  Einleger fuellen
    ''-------------------------------------------------------------
    Public Sub KDIPX_fuelleEinl(ByRef piDurchlauf As Short, ByRef pyPuffer() As Byte, ByRef ptDkopf As datenheader, ByRef ptVkopf As variablenheader, ByRef ptPkopf As pufferheader, ByRef BS0fzeinlf As Short, ByRef BS0einlf() As Short, ByRef BS0fzeinl As Short, ByRef BS0einl() As Teinleger)

        Dim sFehlerzeile As Integer                          ' Merker Fehlerzeile
        Dim i As Short
        Dim lLaengeDesBereichs As Integer
        Dim h As String = String.Empty
        Dim sMeldung As String = String.Empty
        Dim bLoeschKzEinleger As Boolean
        sFehlerzeile = csFehlerzeile                            ' Sub-Eintrittsmarke
        csFehlerzeile = 6033018

        Dim etUmEinl(0) As UMeinlegerX
        Utility.Initialize(etUmEinl)
        bLoeschKzEinleger = False
        ' Pass 1 on wood or wood-aluminium material turns on reset mode, in which standard inserts
        ' are cleared and given the standard profile, and the corner connections in the record are
        ' ignored.
        If CSaftmerk.material.IsWoodOrWoodAluminum And piDurchlauf = 1 Then
            bLoeschKzEinleger = True
        End If
        lLaengeDesBereichs = etUmEinl(0).SizeOf


        For i = 1 To ptDkopf.anzahl                      ' Alle Einleger umspeichern

            ReDim etUmEinl(0)
            Utility.Initialize(etUmEinl)
            Dim data(lLaengeDesBereichs) As Byte
            Buffer.BlockCopy(pyPuffer, ptPkopf.zeiger, data, 0, ptVkopf.lgtyp)
            etUmEinl(0).Deserialize(data)


            ' Each record is appended both to BS0einl and to the index list BS0einlf, whose new
            ' entry holds the position in BS0einl; counts 2 and 5 on entry give BS0einlf(3) = 6.
            BS0fzeinlf = BS0fzeinlf + 1
            ReDim Preserve BS0einlf(BS0fzeinlf)

            BS0fzeinl = BS0fzeinl + 1
            ReDim Preserve BS0einl(BS0fzeinl)
            Utility.Initialize(BS0einl)

            BS0einlf(BS0fzeinlf) = BS0fzeinl
            BS0einl(BS0fzeinl).kz = StringTools.Chr(etUmEinl(0).kz)
            BS0einl(BS0fzeinl).ebene = StringTools.Chr(etUmEinl(0).ebene)
            BS0einl(BS0fzeinl).rang = StringTools.Chr(etUmEinl(0).rang)
            BS0einl(BS0fzeinl).zwnr = ByteBuffer.ToInt16(etUmEinl(0).zwnr.y)
            BS0einl(BS0fzeinl).anfecke = StringTools.Chr(etUmEinl(0).anfecke)
            BS0einl(BS0fzeinl).endecke = StringTools.Chr(etUmEinl(0).endecke)
            BS0einl(BS0fzeinl).breite = ByteBuffer.ToSingle(etUmEinl(0).breite.y)

            ' Einleger geloescht? 
            If (Asc_C(BS0einl(BS0fzeinl).kz) And 8) = 8 Then
                ' A deleted insert (kz bit 8) only has kz bit 1 cleared; its profile, corner
                ' connections and text pointer are not resolved.
                ALLG_SetzeBit(BS0einl(BS0fzeinl).kz, 1, 0)
            Else
                ' The message code for the profile lookup is "F" by default and "B" when kz bit 1
                ' is set. This test runs before the reset call, so it sees kz as read from the
                ' record.
                sMeldung = "F"
                ' Einleger verwendet bei Blendensteuerung
                If (Asc_C(BS0einl(BS0fzeinl).kz) And 1) = 1 Then
                    ' The flag bit depends on the pass: pass 1 sets aktion bit 32 and pass 2 sets
                    ' bit 64.
                    ALLG_SetzeBit(CSaftmerk.aktion, 32 * piDurchlauf, 1)
                    sMeldung = "B"
                End If

                ' Einleger Standardeinsaetze = KZ_FIX_LOESCHEN loeschen
                If bLoeschKzEinleger Then KDIP_fuelleEinl_loescheKzBldeinleger(BS0fzeinl, BS0einl)

                h = StringTools.OemToWideChar(etUmEinl(0).profnr.y)
                ' The profile number is resolved for every insert that is not deleted, in reset
                ' mode too, where the standard routine runs afterwards.
                BS0einl(BS0fzeinl).stdptr = KDIP_zeigerProfil(piDurchlauf, "E", h, sMeldung, False, "")

                If bLoeschKzEinleger Then
                    ' ---> 1. Profil einsetzen 
                    VARH_SetzeStandard_Einl(BS0fzeinl, BS0einl)
                Else
                    ' Eckverbindung
                    h = StringTools.OemToWideChar(etUmEinl(0).eckvbA.y)
                    ' Outside reset mode, the start and end connections are looked up from the
                    ' record's codes with "/--" appended.
                    BS0einl(BS0fzeinl).eck(1) = StringTools.Chr(KDIP_zeigerVerbindung(piDurchlauf, "E", " ", h & "/--"))
                End If

                If Not bLoeschKzEinleger Then
                    h = StringTools.OemToWideChar(etUmEinl(0).eckvbE.y)
                    BS0einl(BS0fzeinl).eck(2) = StringTools.Chr(KDIP_zeigerVerbindung(piDurchlauf, "E", " ", h & "/--"))
                End If
                h = StringTools.OemToWideChar(etUmEinl(0).text.y)
                BS0einl(BS0fzeinl).tptr = KDIP_zeigerBemerkung(h)

            End If

            ' Advances to the next record whether or not the insert was deleted.
            ptPkopf.zeiger = ptPkopf.zeiger + ptVkopf.lgtyp
        Next i

        csFehlerzeile = sFehlerzeile                                ' Marke zurueck
    End Sub
    ''-------------------------------------------------------------
    ''  Entwaesserungs- und Duebelsystem fuellen
    ''-------------------------------------------------------------
    Public Sub KDIPX_fuelleEwDbsystem(ByRef pyPuffer() As Byte, ByRef ptDkopf As datenheader, ByRef ptVkopf As variablenheader, ByRef ptPkopf As pufferheader)

        Dim sFehlerzeile As Integer                          ' Merker Fehlerzeile
        Dim i As Short, k As Short
        Dim lLaengeDesBereichs As Integer
        Dim h As String = String.Empty
        sFehlerzeile = csFehlerzeile                            ' Sub-Eintrittsmarke
        csFehlerzeile = 6033022

        Dim etUmEwdbsys(0) As UMewdbsystemX
        Utility.Initialize(etUmEwdbsys)
        lLaengeDesBereichs = etUmEwdbsys(0).SizeOf

        For i = 1 To ptDkopf.anzahl                      ' Alle Saetze umspeichern

            ReDim etUmEwdbsys(0)
            Utility.Initialize(etUmEwdbsys)

            Dim data(lLaengeDesBereichs) As Byte
            Buffer.BlockCopy(pyPuffer, ptPkopf.zeiger, data, 0, ptVkopf.lgtyp)
            etUmEwdbsys(0).Deserialize(data)

            ' BSzewdb and BSewdbsys are module-level, so each record is appended after the entries
            ' already there.
            BSzewdb = BSzewdb + 1
            ReDim Preserve BSewdbsys(BSzewdb)
            Utility.Initialize(BSewdbsys)

            ' Both system strings are stored decoded but untrimmed, and the two remark texts are
            ' kept only as pointers from KDIP_zeigerBemerkung in iPtr(1) and iPtr(2).
            h = StringTools.OemToWideChar(etUmEwdbsys(0).sEntwaesserung.y)
            BSewdbsys(BSzewdb).sEntwaesserung = h
            h = StringTools.OemToWideChar(etUmEwdbsys(0).sDuebel.y)
            BSewdbsys(BSzewdb).sDuebel = h

            For k = 1 To 2
                h = StringTools.OemToWideChar(etUmEwdbsys(0).sText(k - 1).y)
                BSewdbsys(BSzewdb).iPtr(k) = KDIP_zeigerBemerkung(h)
            Next

            ptPkopf.zeiger = ptPkopf.zeiger + ptVkopf.lgtyp
        Next i

        csFehlerzeile = sFehlerzeile                                ' Marke zurueck
    End Sub
End Module
