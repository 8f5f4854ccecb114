' Reads roller-shutter slat and roller-shutter system records from the record file kept open as
' handle 13 and copies them into the module-wide tables SRSleisteK and SRSsys, whose counts live
' in SRSz. Each public reader saves csFehlerzeile, sets its own marker and restores the saved
' value before every exit. The slat reader works as a cache: it returns the index of an entry
' already loaded, and otherwise reads the "RP" record and appends a new entry. The system reader
' reads the "RS" record and then calls Init, Daten, Leisten and, depending on licensing, Systeme
' in that order. Init must run first because Daten writes into SRSsys(SRSz.iSys), which only Init
' sizes and points at slot 1.
Imports Telbetra.Construction.Types
Imports Telbetra.Framework
Imports StringTools = Telbetra.Construction.Text.StringTools

Partial Module erf115

    ''' <summary>
    '''     Leisten_Rolladen-Lesen
    ''' </summary>
    Public Function STDR_Rolladenleiste(ByRef psKz As String, ByRef psProfNr As String) As Short

        Dim ist As Short
        Dim w_csFehlerzeile As Integer
        Dim sx As String
        Dim sART As String
        Dim siLenDat As Integer
        Dim uiStatus As Short
        Dim siPos As Short
        Dim sx5 As String = String.Empty
        Dim s_sParentAdress As New UmLesenRolladenLeiste
        Dim s_partialKey As New Byte24

        ' The caller's marker is kept here and written back on each return path, so a caller that
        ' reads csFehlerzeile afterwards sees its own value again.
        w_csFehlerzeile = csFehlerzeile
        csFehlerzeile = 6259026

        sx = String.Empty
        sART = String.Empty

        'Index des aktuellen Eintrags für Leisten
        STDR_Rolladenleiste = 0

        'Wenn psProfNr leer ist
        '----------------------------

        If psProfNr <= Space(Len(psProfNr)) Then
            ' A number made only of spaces compares less than or equal to the same count of
            ' spaces, so "   " ends here with result 0 and no read.
            csFehlerzeile = w_csFehlerzeile
            Exit Function
        End If

        ' Cache lookup over entries 1 to iLeisteK; both sides are trimmed, so " 12" and "12 " find
        ' the same entry, and with a count of 0 the loop does not run.
        sx5 = Trim(psProfNr)
        For ist = 1 To SRSz.iLeisteK
            If sx5 = Trim(SRSleisteK(ist).sKbez) Then
                STDR_Rolladenleiste = ist
                csFehlerzeile = w_csFehlerzeile
                Exit Function
            End If
        Next

        ' One attempt is made to open the file; if it is still closed the function returns 0 and
        ' records no error.
        If Not TPoffen(13) Then
            Call STDR_OeffneROL(-1)
            If Not TPoffen(13) Then
                csFehlerzeile = w_csFehlerzeile
                Exit Function
            End If
        End If

        uiStatus = 0
        siPos = 255
        ' The receive buffer is sized from the record layout so that Deserialize later finds every
        ' field.
        siLenDat = s_sParentAdress.SizeOf
        ' The key uses the untrimmed number behind "RP", while the cache compares trimmed values.
        AufbauBtrKeyAllg("RP" & psProfNr, 0, False, 0, 0, False, 0, 0, False, String.Empty, 0, s_partialKey.y)

        Dim s_sendBuffer() As Byte

        If csanzeige > String.Empty Then
            sx = csanzeige & "/" & psProfNr
        End If

        'Daten aus der Datenbank lesen
        '------------------------------------
        ReDim s_sendBuffer(siLenDat)
        ' The returned status replaces uiStatus; only 0 counts as a record read into s_sendBuffer.
        uiStatus = BTRCALL(5, gtTPblk(13).y, s_sendBuffer, siLenDat, s_partialKey.y, siPos, uiStatus)

        'Rolladenleistendaten auswerten
        '------------------------------------
        If uiStatus = 0 Then

            s_sParentAdress.Deserialize(s_sendBuffer)

            ' Append: the count grows first and the array is resized to that count, so the new
            ' entry sits at index iLeisteK and slot 0 stays unused.
            SRSz.iLeisteK = SRSz.iLeisteK + 1
            ReDim Preserve SRSleisteK(SRSz.iLeisteK)
            Utility.Initialize(SRSleisteK)
            SRSleisteK(SRSz.iLeisteK).sKz = StringTools.GetChar(psKz)
            ' The trimmed number is stored, which is exactly what the cache loop compares against
            ' on later calls.
            SRSleisteK(SRSz.iLeisteK).sKbez = sx5

            ALLG_ByteInString(sART, 0, 0, s_sParentAdress.sBez.y)
            SRSleisteK(SRSz.iLeisteK).sBez = sART

            ALLG_ByteInString(sART, 0, 0, s_sParentAdress.sSkizzenbereich.y)
            SRSleisteK(SRSz.iLeisteK).sSkizzeBereich = sART

            ALLG_ByteInString(sART, 0, 0, s_sParentAdress.sSkizze.y)
            ' Only leading blanks are removed from the sketch name; the other text fields are
            ' stored as read.
            SRSleisteK(SRSz.iLeisteK).sSkizze = LTrim(sART)

            ALLG_ByteInString(sART, 0, 0, s_sParentAdress.sBreite.y)
            SRSleisteK(SRSz.iLeisteK).eBreite = StringTools.Val(sART)
            ALLG_ByteInString(sART, 0, 0, s_sParentAdress.sStaerke.y)
            SRSleisteK(SRSz.iLeisteK).eDicke = StringTools.Val(sART)

            ALLG_ByteInString(sART, 0, 0, s_sParentAdress.sMechAbw.y)
            SRSleisteK(SRSz.iLeisteK).eMechAbw = StringTools.Val(sART)
            ALLG_ByteInString(sART, 0, 0, s_sParentAdress.sTechAbw.y)
            SRSleisteK(SRSz.iLeisteK).eTechAbw = StringTools.Val(sART)

            ALLG_ByteInString(sART, 0, 0, s_sParentAdress.sKgLfm.y)
            SRSleisteK(SRSz.iLeisteK).eKgLfm = StringTools.Val(sART)

            ALLG_ByteInString(sART, 0, 0, s_sParentAdress.sNutbreite.y)
            SRSleisteK(SRSz.iLeisteK).eNutbreite = StringTools.Val(sART)
            ALLG_ByteInString(sART, 0, 0, s_sParentAdress.sNuttiefe.y)
            SRSleisteK(SRSz.iLeisteK).eNuttiefe = StringTools.Val(sART)
            ALLG_ByteInString(sART, 0, 0, s_sParentAdress.sNippel.y)
            SRSleisteK(SRSz.iLeisteK).eNippel = StringTools.Val(sART)

            ' The result is the index of the new entry, the same value a later cached lookup would
            ' return.
            STDR_Rolladenleiste = SRSz.iLeisteK

            STDRU_Texte(3, 0, "RP", psProfNr, String.Empty, SRSleisteK(SRSz.iLeisteK).sDruckText)

        ElseIf (Asc_C(CSaftmerk.merkmal1) And 32) = 0 Then
            ' The error is only recorded when bit 32 of merkmal1 is clear. Its code is 5000 plus
            ' the numeric value of psKz, so psKz "3" gives 5003, and the status is shifted by 100,
            ' so status 4 is stored as 104. A second entry of kind 4 follows only when xiProgramm
            ' is 1 and xbLesenPos is set.
            ALLG_FEHL_aufnehmen(2, CInt(5000 + StringTools.Val(psKz)), 18, psProfNr, uiStatus + 100, False)
            If xiProgramm = 1 And xbLesenPos Then
                ALLG_FEHL_aufnehmen(4, CInt(5000 + StringTools.Val(psKz)), 18, psProfNr, uiStatus + 100, False)
            End If
        End If

        csFehlerzeile = w_csFehlerzeile

    End Function

    ''' <summary>
    '''     Rolladen-Systeme lesen </summary>
    Public Function STDR_Rolladensystem(ByVal piWas As Integer, ByVal psProfNr As String) As Short

        Dim w_csFehlerzeile As Integer
        Dim sx5 As String
        Dim uiStatus As Short
        Dim siPos As Short
        Dim siLenDat As Integer
        Dim suiLen As Short
        Dim s_sParentAdress As New UmLesenRolladenSystem
        Dim s_partialKey As New Byte24

        w_csFehlerzeile = csFehlerzeile
        csFehlerzeile = 6259028

        sx5 = String.Empty

        STDR_Rolladensystem = 0

        ' Wenn Profilnummer leer ist
        If psProfNr <= Space(psProfNr.Length) Then
            csFehlerzeile = w_csFehlerzeile
            Exit Function
        End If

        sx5 = Trim(psProfNr)

        If Not TPoffen(13) Then
            Call STDR_OeffneROL(-1)
            If Not TPoffen(13) Then
                csFehlerzeile = w_csFehlerzeile
                Exit Function
            End If
        End If

        uiStatus = 0
        siPos = 255
        siLenDat = s_sParentAdress.SizeOf
        ' The same key layout as for slats, but with the prefix "RS".
        AufbauBtrKeyAllg("RS" & psProfNr, 0, False, 0, 0, False, 0, 0, False, String.Empty, 0, s_partialKey.y)

        'Daten aus der Datenbank lesen
        '------------------------------------
        Dim s_sendBuffer() As Byte
        ReDim s_sendBuffer(siLenDat)
        ' Despite its name, suiLen receives the call status; uiStatus is only passed in as 0.
        suiLen = BTRCALL(5, gtTPblk(13).y, s_sendBuffer, siLenDat, s_partialKey.y, siPos, uiStatus)

        'Rolladensystemdaten auswerten
        '------------------------------------
        If suiLen = 0 Then
            ' The system tables are rebuilt from scratch on every successful read, so only one
            ' system is held at a time.
            s_sParentAdress.Deserialize(s_sendBuffer)
            STDR_Rolladensystem_Init(piWas)
            STDR_Rolladensystem_Daten(s_sParentAdress)
            STDR_Rolladensystem_Leisten(s_sParentAdress)
            ' Sub-system data is loaded only when at least one of the two roller-shutter licence
            ' flags is set.
            If SingletonBase(Of LicenseData, Lazy(Of LicenseData)).Instance.RollerShutterDetailProfile Or SingletonBase(Of LicenseData, Lazy(Of LicenseData)).Instance.RollerShutter Then
                STDR_Rolladensystem_Systeme(s_sParentAdress)
            End If
            ' The result is the current system index, which Init sets to 1.
            STDR_Rolladensystem = SRSz.iSys
            STDRU_Texte(3, 0, "RS", psProfNr, String.Empty, SRSsys(SRSz.iSys).sDruckText)
        Else
            ' Unlike the slat reader, this error is always recorded, with the fixed code 1009 and
            ' the status plus 100.
            ALLG_FEHL_aufnehmen(2, 1009, 18, psProfNr, suiLen + 100, False)
            If xiProgramm = 1 And xbLesenPos Then
                ALLG_FEHL_aufnehmen(4, 1009, 18, psProfNr, suiLen + 100, False)
            End If
        End If

        csFehlerzeile = w_csFehlerzeile

    End Function

    ''' <summary>
    ''' Copies the text fields of a deserialized system record into SRSsys(SRSz.iSys) and turns
    ''' yes/no options into bits of sInfo and sDarstellung; SRSsys must already be sized with
    ''' SRSz.iSys pointing into it.
    ''' </summary>
    Public Sub STDR_Rolladensystem_Daten(ByRef ptPufferDat As UmLesenRolladenSystem)

        Dim w_csFehlerzeile As Integer
        Dim sx As String = String.Empty
        Dim siLoopcounter As Short

        w_csFehlerzeile = csFehlerzeile
        csFehlerzeile = 6259030

        ' Here the key is read with position arguments 3 and 11 rather than 0 and 0, so only part
        ' of the key field becomes sKbez.
        ALLG_ByteInString(sx, 3, 11, ptPufferDat.sSchluessel.y)
        SRSsys(SRSz.iSys).sKbez = sx
        ALLG_ByteInString(sx, 0, 0, ptPufferDat.sBez.y)
        SRSsys(SRSz.iSys).sBez = sx
        ALLG_ByteInString(sx, 0, 0, ptPufferDat.sPreistabellenArt.y)
        SRSsys(SRSz.iSys).sPreistabellenArt = sx
        ALLG_ByteInString(sx, 0, 0, ptPufferDat.sPreistabellenNr.y)
        SRSsys(SRSz.iSys).sPreistabellenNr = sx
        ALLG_ByteInString(sx, 0, 0, ptPufferDat.sPreisfindungsNr.y)
        SRSsys(SRSz.iSys).sPreisfindungsNr = sx
        ALLG_ByteInString(SRSsys(SRSz.iSys).sPreistabellenBezug, 0, 0, ptPufferDat.sPreistabellenBezug.y, 0, False)
        ALLG_ByteInString(sx, 0, 0, ptPufferDat.sMinLichte.y)
        SRSsys(SRSz.iSys).eMinLichte = StringTools.Val(sx)
        ALLG_ByteInString(sx, 0, 0, ptPufferDat.sMinSichtbreite.y)
        SRSsys(SRSz.iSys).eMinSichtBr = StringTools.Val(sx)
        ' The minimum visible width also becomes rollfuehrseitl unless the measurement basis is
        ' "1".
        If CSaftmerk.sRolladenMassBasis <> "1"c Then
            CSaftmerk.rollfuehrseitl = SRSsys(SRSz.iSys).eMinSichtBr
        End If
        ALLG_ByteInString(sx, 0, 0, ptPufferDat.sPanzerLuft.y)
        SRSsys(SRSz.iSys).eLuftPanzer = StringTools.Val(sx)
        ALLG_ByteInString(sx, 0, 0, ptPufferDat.sPanzerZugabe.y)
        SRSsys(SRSz.iSys).ePanzerZugabe = StringTools.Val(sx)
        ALLG_ByteInString(sx, 0, 0, ptPufferDat.sVerstaerkungskuerzung.y)
        SRSsys(SRSz.iSys).eVerstKurz = StringTools.Val(sx)
        ALLG_ByteInString(sx, 0, 0, ptPufferDat.sProfilObenVerstaerkenAb.y)
        SRSsys(SRSz.iSys).eVerstAb = StringTools.Val(sx)

        ' sInfo starts as a single zero character, and the bit values 1, 2, 4, 8 and 16 are set on
        ' it below.
        SRSsys(SRSz.iSys).sInfo = StringTools.Chr(0)
        ALLG_ByteInString(sx, 0, 0, ptPufferDat.sBermodusFuehr.y)
        ' Bit 16 is set either when the field holds "X" or when neither licence flag is set, so
        ' without a licence it is always on.
        If sx = "X" Then
            ALLG_SetzeBit(SRSsys(SRSz.iSys).sInfo, 16, 1)
        ElseIf Not SingletonBase(Of LicenseData, Lazy(Of LicenseData)).Instance.RollerShutterDetailProfile And Not SingletonBase(Of LicenseData, Lazy(Of LicenseData)).Instance.RollerShutter Then
            ALLG_SetzeBit(SRSsys(SRSz.iSys).sInfo, 16, 1)
        End If

        ' The box reference defaults to "A" and becomes "I", together with bit 1, only when the
        ' field holds "2".
        BSrollallg(1).sKastenBezug = "A"c
        ALLG_ByteInString(sx, 0, 0, ptPufferDat.sMassbezugKasten.y)
        If sx = "2" Then
            ALLG_SetzeBit(SRSsys(SRSz.iSys).sInfo, 1, 1)
            BSrollallg(1).sKastenBezug = "I"c
        End If
        ' Wert für Berechnung der Kastentiefe eingeben
        ALLG_ByteInString(sx, 0, 0, ptPufferDat.sKastenPanzerTeilungKp.y)
        ' InStr finds "2" and "3" in "23"; for an empty field InStr returns 1, so an empty field
        ' also sets bit 4.
        If InStr("23", sx) > 0 Then
            ALLG_SetzeBit(SRSsys(SRSz.iSys).sInfo, 4, 1)
        End If
        ' The same field is read again, so the value "3" sets both bit 4 and bit 2, while "2" sets
        ' only bit 4.
        ALLG_ByteInString(sx, 0, 0, ptPufferDat.sKastenPanzerTeilungKp.y)
        If sx = "3" Then
            ALLG_SetzeBit(SRSsys(SRSz.iSys).sInfo, 2, 1)
        End If

        ALLG_ByteInString(sx, 0, 0, ptPufferDat.sMaterialArtLeiste.y)
        If sx = "1" Then
            ALLG_SetzeBit(SRSsys(SRSz.iSys).sInfo, 8, 1)
        End If

        ' The loop runs twice over arrays indexed 0 and 1 and doubles each weight, giving bits 1/2
        ' for the box sketch, 4/8 for the curtain, 16/32 for the operation box and 64/128 for the
        ' operation frame.
        SRSsys(SRSz.iSys).sDarstellung = StringTools.Chr(0)
        For siLoopcounter = 1 To 2
            ALLG_ByteInString(sx, 0, 0, ptPufferDat.sSkizzeKasten(siLoopcounter - 1).y)
            If sx = "X" Then
                ALLG_SetzeBit(SRSsys(SRSz.iSys).sDarstellung, 1 * siLoopcounter, 1)
            End If
            ALLG_ByteInString(sx, 0, 0, ptPufferDat.sSkizzePanzer(siLoopcounter - 1).y)
            If sx = "X" Then
                ALLG_SetzeBit(SRSsys(SRSz.iSys).sDarstellung, 4 * siLoopcounter, 1)
            End If
            ALLG_ByteInString(sx, 0, 0, ptPufferDat.sSkizzeBedienKasten(siLoopcounter - 1).y)
            If sx = "X" Then
                ALLG_SetzeBit(SRSsys(SRSz.iSys).sDarstellung, 16 * siLoopcounter, 1)
            End If
            ALLG_ByteInString(sx, 0, 0, ptPufferDat.sSkizzeBedienRahmen(siLoopcounter - 1).y)
            If sx = "X" Then
                ALLG_SetzeBit(SRSsys(SRSz.iSys).sDarstellung, 64 * siLoopcounter, 1)
            End If
        Next

        csFehlerzeile = w_csFehlerzeile

    End Sub

    ''' <summary>
    ''' Resets every roller-shutter table so that a freshly read system starts from empty lists.
    ''' </summary>
    Public Sub STDR_Rolladensystem_Init(ByVal piWas As Integer)

        Dim w_csFehlerzeile As Integer
        w_csFehlerzeile = csFehlerzeile
        csFehlerzeile = 6259032

        ' SRSsys gets slots 0 and 1 with iSys at 1, the single slot that Daten then fills.
        SRSz.iSys = 1
        ReDim SRSsys(SRSz.iSys)
        Utility.Initialize(SRSsys)

        ' Only when piWas is 1 are the top and bottom connection tables and their pointers
        ' cleared; for other values they keep their content.
        If piWas = 1 Then
            SRSz.iAnsO = 0
            ReDim SRSoben(0)
            Utility.Initialize(SRSoben)
            CSaftmerk.iPtrAnsOben = 0
            SRSz.iAnsU = 0
            ReDim SRSunten(0)
            Utility.Initialize(SRSunten)
            CSaftmerk.iPtrAnsUnten = 0
        End If

        ' Every other table is cut back to slot 0 with a count of 0, so later appends start again
        ' at index 1.
        SRSz.iSysKasten = 0
        ReDim SRSsyskasten(0)
        Utility.Initialize(SRSsyskasten)

        SRSz.iKasten = 0
        ReDim SRSkasten(0)
        Utility.Initialize(SRSkasten)

        SRSz.iKastenGrzPanzer = 0
        ReDim SRSkastenGrzPanzer(0)
        Utility.Initialize(SRSkastenGrzPanzer)

        SRSz.iSysPanzer = 0
        ReDim SRSsyspanzer(0)
        Utility.Initialize(SRSsyspanzer)

        SRSz.iPanzer = 0
        ReDim SRSpanzer(0)
        Utility.Initialize(SRSpanzer)

        SRSz.iSysBedien = 0
        ReDim SRSsysbedien(0)
        Utility.Initialize(SRSsysbedien)

        SRSz.iBedienung = 0
        ReDim SRSbedienung(0)
        Utility.Initialize(SRSbedienung)

        SRSz.iArtikelBed = 0
        ReDim SRSartikelBed(0)
        Utility.Initialize(SRSartikelBed)

        ' The miscellaneous list is sized to slots 0 and 1, but its count is set to 0.
        BSrollz(1).iAnzSonst = 0
        ReDim BSrollsonst(1)
        Utility.Initialize(BSrollsonst)

        csFehlerzeile = w_csFehlerzeile

    End Sub

End Module
