' Loads operating-system and box-system master data from the roller-shutter Btrieve file in slot
' 13 into the in-memory standard tables, and checks whether an end-bar combination exists for a
' shutter curtain. Each system is cached by its trimmed short name, so a second request for the
' same name reuses the table entry instead of adding a new one. The system readers search the
' cache first, open file 13 when needed, read the record by a key made of a two-letter prefix and
' the name, deserialize it and append an entry; helper routines then append the operations or
' boxes from the record's fixed slots. Every routine saves the global csFehlerzeile, sets its own
' marker and restores the saved value on exit.
Imports Telbetra.Construction.Types
Imports Telbetra.Construction.Text

Partial Public Module erf115

#Region "Konstanten"

    ''' <summary>
    ''' The error-line markers set by the routines below (6259002 to 6259010) lie in the block that
    ''' starts at klModulID.
    ''' </summary>
    Const klModul As Short = 6259
    Const klModulID As Integer = 6259000

    Const kiSetzen As Short = 1

    Const ksMassBezugKastenInnen As String = "2"

    Const kiJalousie As Short = 0
    Const kiFliegengitter As Short = 1

    Const kiServiceSystem As Short = 1
    Const kiServiceSystemAusf As Short = 2
    Const kiServiceBedienArt As Short = 3
    Const kiServiceFarbe As Short = 4

#End Region

#Region "Standard"

#Region "Bediensystem"

    ''' <summary>Bediensystem standardisieren</summary>
    ''' <param name="pbLeseRolSystem">System aus Rollladen lesen?</param>
    ''' <param name="psProfNr">Profilnummer</param>
    ''' <returns>Index | 0 = nicht vorhanden</returns>
    Public Function STDR_Bediensystem(ByVal pbLeseRolSystem As Boolean,
                                      ByVal psProfNr As String) As Short

        ' Saves the caller's error-line marker so that every exit path through ExitSub can restore
        ' it.
        Dim iModulZeile As Integer = csFehlerzeile
        csFehlerzeile = 6259002

        '---------------------------------------------------------------------------------------------------
        ' Variablen
        '---------------------------------------------------------------------------------------------------
        Dim sAbschnitt As String = String.Empty
        ' Returns the 1-based index of the operating system in SRSsysbedien, or 0 when the name is
        ' blank, the system is not cached and reading is not allowed, or the file read fails.
        Dim iSystem As Short
        Dim iLesen As Short
        Dim iHelp As Short
        Dim iLen As Integer
        Dim iLocate As Short

        Dim sSystem As String = String.Empty
        Dim sHelp As String = String.Empty
        Dim tPufferSys As New UmLesenBedienSystem
        Dim yKey As New Byte24

        '---------------------------------------------------------------------------------------------------
        ' Ausgabe
        '---------------------------------------------------------------------------------------------------
        STDR_Bediensystem = 0

        '---------------------------------------------------------------------------------------------------
        ' Lesen / Anzeige
        '---------------------------------------------------------------------------------------------------
        If psProfNr <= Space(Len(psProfNr)) Then GoTo ExitSub
        ' Cached names are compared trimmed, so " A1 " and "A1" refer to the same entry; the
        ' untrimmed psProfNr is still used for the file key and the error log.
        sSystem = Trim(psProfNr)

        '---------------------------------------------------------------------------------------------------
        ' Standard in Arbeit pruefen
        '---------------------------------------------------------------------------------------------------
        For iSystem = 1 To SRSz.iSysBedien
            ' A cache hit returns at once without touching the file, so the system and its
            ' operations are appended only once per name.
            If sSystem = Trim(SRSsysbedien(iSystem).sKbez) Then
                STDR_Bediensystem = iSystem

                GoTo ExitSub
            End If
        Next iSystem

        '---------------------------------------------------------------------------------------------------
        ' Standard neu lesen
        '---------------------------------------------------------------------------------------------------
        If Not pbLeseRolSystem Then
            ' When reading is not allowed, an unknown system only produces the error entry with
            ' code 104 and the result stays 0.
            ALLG_FEHL_aufnehmen(2, 1014, 18, psProfNr, 104, False)
            GoTo ExitSub
        End If

        ' File 13 is opened on demand; if it is still closed after STDR_OeffneROL the function
        ' gives up with result 0 and logs nothing.
        If Not TPoffen(13) Then

            STDR_OeffneROL(-1)
            If Not TPoffen(13) Then GoTo ExitSub
        End If

        ' Read flags passed on to BTRCALL; the same values are used by every file read in this
        ' module.
        iLesen = 0
        iLocate = 255

        iLen = tPufferSys.SizeOf()

        ' The search key is "BS" followed by the profile number as passed, and AufbauBtrKeyAllg
        ' writes it into the byte array of yKey.
        AufbauBtrKeyAllg("BS" & psProfNr, 0, False, 0, 0, False, 0, 0, False, String.Empty, 0, yKey.y)

        'Anpassung nach BTRV-Aufruf, da Bytearray nun immer 0-basiert sein muß!
        Dim yPuffer(iLen) As Byte

        ' Operation 5 is the Btrieve Get Equal call, which fills yPuffer with the record whose key
        ' equals yKey; status 0 means the record was found.
        iHelp = Dec60g.BTRCALL(5, gtTPblk(13).y, yPuffer, iLen, yKey.y, iLocate, iLesen)
        If iHelp = 0 Then
            tPufferSys.Deserialize(yPuffer)

            ' The new entry is appended at the end, so its index equals the new count;
            ' STDR_Bediensystem_Bedienung relies on this when it links operations to
            ' SRSz.iSysBedien.
            SRSz.iSysBedien = SRSz.iSysBedien + 1
            ReDim Preserve SRSsysbedien(SRSz.iSysBedien)
            ' Runs after the ReDim Preserve, so the element just added is prepared before its
            ' fields are filled.
            Utility.Initialize(SRSsysbedien)

            'Hauptdaten
            SRSsysbedien(SRSz.iSysBedien).sKbez = sSystem

            ALLG_ByteInString(sHelp, 0, 0, tPufferSys.sBez.y)
            SRSsysbedien(SRSz.iSysBedien).sBez = sHelp

            ALLG_ByteInString(sHelp, 0, 0, tPufferSys.sSkizze.y)
            SRSsysbedien(SRSz.iSysBedien).sSkizze = LTrim(sHelp)

            ALLG_ByteInString(sHelp, 0, 0, tPufferSys.sSkizzenbreite.y)
            ' Val yields 0 for an empty or non-numeric field, so missing sketch sizes become 0.
            SRSsysbedien(SRSz.iSysBedien).iSkizzeBreite = Val(sHelp)

            ALLG_ByteInString(sHelp, 0, 0, tPufferSys.sSkizzenhoehe.y)
            SRSsysbedien(SRSz.iSysBedien).iSkizzeHoehe = Val(sHelp)

            ALLG_ByteInString(sHelp, 0, 0, tPufferSys.sVerstaerkungskuerzung.y)
            SRSsysbedien(SRSz.iSysBedien).eVerstKurz = Val(sHelp)

            ALLG_ByteInString(sHelp, 0, 0, tPufferSys.sBeidseitigeKuerzung.y)
            ' The flag is only ever set to True here and otherwise keeps the value given by
            ' Utility.Initialize.
            If ALLG_angeXt(sHelp) Then SRSsysbedien(SRSz.iSysBedien).bBeidseitig = True

            '-----------------------------------------------------------------------------------------------
            ' Texte
            '-----------------------------------------------------------------------------------------------
            STDRU_Texte(3, 0, "BS", psProfNr, String.Empty, SRSsysbedien(SRSz.iSysBedien).sDruckText)

            '-----------------------------------------------------------------------------------------------
            ' Bedienungen
            '-----------------------------------------------------------------------------------------------
            STDR_Bediensystem_Bedienung(tPufferSys, SRSsysbedien(SRSz.iSysBedien).iStartBedien,
                                        SRSsysbedien(SRSz.iSysBedien).iAnzBedien)

            STDR_Bediensystem = SRSz.iSysBedien

        Else
            ' The Btrieve status is logged plus 100, keeping it apart from code 104 used for a
            ' system that may not be read; for example status 4 is logged as 104.
            ALLG_FEHL_aufnehmen(2, 1014, 18, psProfNr, iHelp + 100, False)
            ' A second entry of type 4 is logged only for program 1 while positions are being
            ' read.
            If xiProgramm = 1 And xbLesenPos = True Then _
                ALLG_FEHL_aufnehmen(4, 1014, 18, psProfNr, iHelp + 100, False)


        End If

' All early exits jump here so the error-line marker is restored on every path.
ExitSub:
        csFehlerzeile = iModulZeile

    End Function

    ''' <summary>Randdaten eines Bedienungssystems im Standard initialisieren bzw. fuellen</summary>
    ''' <param name="ptPufferBed">Bedienungssystem aus Rollladen</param>
    ''' <param name="piStartBedienung">Start-Index der Bedienungselemente</param>
    ''' <param name="piAnzBedien">Anzahl der Bedienungselemente</param>
    Public Sub STDR_Bediensystem_Bedienung(ByRef ptPufferBed As UmLesenBedienSystem,
                                           ByRef piStartBedienung As Short, ByRef piAnzBedien As Short)

        ' Appends up to 15 operations of one operating system to SRSbedienung and returns where
        ' they start and how many there are.
        Dim iModulZeile As Integer = csFehlerzeile
        csFehlerzeile = 6259004

        '---------------------------------------------------------------------------------------------------
        ' Variablen
        '---------------------------------------------------------------------------------------------------
        Dim iSystem As Short
        Dim iBedien As Short
        Dim sTemp As String = String.Empty

        '---------------------------------------------------------------------------------------------------
        ' Startdaten
        '---------------------------------------------------------------------------------------------------
        piStartBedienung = 0
        piAnzBedien = 0
        ' Remembers the table count before appending; the appended entries are contiguous, so the
        ' first one is always at this count plus 1.
        iSystem = SRSz.iBedienung

        '---------------------------------------------------------------------------------------------------
        ' Bedienung 1 bis 15
        '---------------------------------------------------------------------------------------------------
        For iBedien = 1 To 15

            ' The record holds the slots 0-based while the loop counts 1 to 15, hence the offset.
            ALLG_ByteInString(sTemp, 0, 0, ptPufferBed.tBedienung(iBedien - 1).sKbez.y)
            ' A slot counts only when its short name sorts above eleven spaces, so blank slots are
            ' skipped and the later slots are still examined.
            If sTemp > Space(11) Then

                piAnzBedien = piAnzBedien + 1
                SRSz.iBedienung = SRSz.iBedienung + 1
                ReDim Preserve SRSbedienung(SRSz.iBedienung)
                Utility.Initialize(SRSbedienung)

                '-----------------------------------------------------------------------------------------------
                ' Texte
                '-----------------------------------------------------------------------------------------------
                STDRU_Texte(3, 0, "BS", Trim(SRSsysbedien(SRSz.iSysBedien).sKbez), sTemp, _
                            SRSbedienung(SRSz.iBedienung).sDruckText)

                ' Links the operation to the last appended system, which is why this routine must
                ' run right after STDR_Bediensystem has appended that system.
                SRSbedienung(SRSz.iBedienung).iPtrSys = SRSz.iSysBedien
                SRSbedienung(SRSz.iBedienung).sKbez = LTrim(sTemp)

                ALLG_ByteInString(sTemp, 0, 0, ptPufferBed.tBedienung(iBedien - 1).sBez.y)
                SRSbedienung(SRSz.iBedienung).sBez = LTrim(sTemp)

                ALLG_ByteInString(sTemp, 0, 0, ptPufferBed.tBedienung(iBedien - 1).sZulBreite.y)
                SRSbedienung(SRSz.iBedienung).eBreiteBis = Val(sTemp)

                ALLG_ByteInString(sTemp, 0, 0, ptPufferBed.tBedienung(iBedien - 1).sZulHoehe.y)
                SRSbedienung(SRSz.iBedienung).eHoeheBis = Val(sTemp)

                ALLG_ByteInString(sTemp, 0, 0, ptPufferBed.tBedienung(iBedien - 1).sZulFlaeche.y)
                SRSbedienung(SRSz.iBedienung).eFlaecheBis = Val(sTemp)

                ALLG_ByteInString(sTemp, 0, 0, ptPufferBed.tBedienung(iBedien - 1).sZulGewicht.y)
                SRSbedienung(SRSz.iBedienung).eGewichtBis = Val(sTemp)

                ' The fields for operation code, calculation mode and article presence are written
                ' directly into the table entry, using the extra arguments of ALLG_ByteInString.
                ALLG_ByteInString( _
                          SRSbedienung(SRSz.iBedienung).sBedienKz, 0, 0, ptPufferBed.tBedienung(iBedien - 1).sBedienKz.y, 0, False)

                ALLG_ByteInString( _
                      SRSbedienung(SRSz.iBedienung).sBermodus, 0, 0, ptPufferBed.tBedienung(iBedien - 1).sBermodusAuswerten.y, 0, False)

                ALLG_ByteInString(SRSbedienung(SRSz.iBedienung).sArtikelDa, 0, 0, ptPufferBed.tBedienung(iBedien - 1).sArtikelDa.y, 0, False)
            End If
        Next iBedien

        '---------------------------------------------------------------------------------------------------
        ' Anzahl / Startwerte sichern
        '---------------------------------------------------------------------------------------------------
        If piAnzBedien > 0 Then piStartBedienung = iSystem + 1

        csFehlerzeile = iModulZeile

    End Sub

    ''' <summary>prüfen, ob dem Standardprofil ein Endstab zugeordnet ist</summary>
    ''' <param name="psPanzer">Panzer</param>
    ''' <returns>Endstab zugeordnet?</returns>
    Public Function STDR_EndstabVorhanden(ByVal psPanzer As String) As Boolean

        ' Returns True only when the profile-to-curtain record for the current curtain system and
        ' psPanzer exists and its profile entry at index 1 has a non-blank short name.
        Dim iModulZeile As Integer = csFehlerzeile
        csFehlerzeile = 6259006

        '---------------------------------------------------------------------------------------------------
        ' Variablen
        '---------------------------------------------------------------------------------------------------
        Dim iHelp As Short
        Dim iLen As Integer
        Dim iLesen As Short
        Dim iLocate As Short

        ' Starts as eleven spaces so that the system name written below always fills a fixed
        ' 11-character field in the key.
        Dim sSystem As String = Space(11)
        Dim sHelp As String = String.Empty
        Dim tPufferSys As New UmLesenProfileZumPanzer
        Dim yKey As New Byte24

        '---------------------------------------------------------------------------------------------------
        ' Initialisieren
        '---------------------------------------------------------------------------------------------------
        STDR_EndstabVorhanden = False

        '---------------------------------------------------------------------------------------------------
        ' Rollladen oeffnen
        '---------------------------------------------------------------------------------------------------
        If Not TPoffen(13) Then _
            STDR_OeffneROL(-1)

        '---------------------------------------------------------------------------------------------------
        ' Pruefen, ob es eine Endstab-Kombination gibt!
        '---------------------------------------------------------------------------------------------------
        If TPoffen(13) = False Then GoTo ExitSub

        iLesen = 0
        iLocate = 255

        iLen = tPufferSys.SizeOf()

        ' The Mid statement overwrites at most 11 characters and keeps the padding spaces, so a
        ' shorter name is padded and a longer one cut; the curtain system is the one selected in
        ' BSrollallg(1).
        Mid(sSystem, 1, 11) = SRSsyspanzer(BSrollallg(1).iPtrPanzerSystem).sKbez

        ' The key is "PE", then the padded 11-character system name, then the curtain as passed.
        AufbauBtrKeyAllg("PE" & sSystem & psPanzer, 0, False, 0, 0, False, 0, 0, False, "", 0, yKey.y)

        'Anpassung nach BTRV-Aufruf, da Bytearray nun immer 0-basiert sein muß!
        Dim yPuffer(iLen - 1) As Byte

        iHelp = Dec60g.BTRCALL(5, gtTPblk(13).y, yPuffer, iLen, yKey.Serialize(), iLocate, iLesen)
        ' A failed read is not logged here; the function just returns False.
        If iHelp = 0 Then
            tPufferSys.Deserialize(yPuffer)

            ALLG_ByteInString(True, False, sHelp, 0, 0, tPufferSys.tProfile(1).sKbez.y)

            If sHelp > Space(11) Then STDR_EndstabVorhanden = True

        End If

ExitSub:
        csFehlerzeile = iModulZeile

    End Function

#End Region

#Region "Kastensystem"

    ''' <summary>Kastensystem standardisieren</summary>
    ''' <param name="pbLeseRolSystem">System aus Rollladen lesen?</param>
    ''' <param name="psKastensystem">Kastensystem</param>
    ''' <param name="psStandard">Kennzeichen Standardsystem (Laden in Arbeit)</param>
    ''' <param name="pbAbbruch">Abbruchkennzeichen (Standardwert: True)</param>
    Public Sub STDR_Kastensystem(ByVal pbLeseRolSystem As Boolean,
                                 ByVal psKastensystem As String,
                                 ByVal psStandard As String, Optional pbAbbruch As Boolean = True)

        ' Caches a box system in SRSsyskasten and, when psStandard is "X", makes it the box system
        ' of the work data and rebuilds the box list.
        Dim iModulZeile As Integer = csFehlerzeile
        csFehlerzeile = 6259008

        '---------------------------------------------------------------------------------------------------
        ' Variablen
        '---------------------------------------------------------------------------------------------------
        Dim iSystem As Short
        ' Stays 0 until the system is found in the cache or appended, and is the index written
        ' into the work data.
        Dim iIndex As Short = 0
        Dim iLesen As Short
        Dim iHelp As Short
        Dim iLen As Integer
        Dim iLocate As Short

        Dim sSystem As String = String.Empty
        Dim sHelp As String = String.Empty
        Dim tPufferSys As New UmLesenKastenSystem
        Dim yKey As New Byte24

        '---------------------------------------------------------------------------------------------------
        ' Lesen / Anzeige
        '---------------------------------------------------------------------------------------------------
        If psKastensystem <= Space(Len(psKastensystem)) Then

            ' With a blank name and the "X" flag, the box system and box selection of the work
            ' data are cleared; without the flag nothing changes.
            If psStandard = "X" Then
                BSrollallg(1).iPtrKastenSystem = 0
                BSrollallg(1).iPtrKasten = 0
            End If

            GoTo ExitSub
        End If

        sSystem = Trim(psKastensystem)

        '---------------------------------------------------------------------------------------------------
        ' Standard in Arbeit pruefen
        '---------------------------------------------------------------------------------------------------
        For iSystem = 1 To SRSz.iSysKasten
            If sSystem = Trim(SRSsyskasten(iSystem).sKbez) Then
                iIndex = iSystem

                ' Unlike the operating-system search, a cache hit does not return, because the
                ' record is read again below to rebuild the box list.
                Exit For
            End If
        Next iSystem

        '---------------------------------------------------------------------------------------------------
        ' Neu aufnehmen?
        '---------------------------------------------------------------------------------------------------
        If iIndex = 0 And pbLeseRolSystem = False Then
            ' With pbAbbruch, error 1012 is logged and the work selection is cleared for "X";
            ' without it, error 1027 is logged and the current selection is kept.
            If pbAbbruch Then
                ALLG_FEHL_aufnehmen(2, 1012, 18, psKastensystem, 104, False)

                If psStandard = "X" Then
                    BSrollallg(1).iPtrKastenSystem = 0
                    BSrollallg(1).iPtrKasten = 0
                End If
            Else
                ALLG_FEHL_aufnehmen(2, 1027, 18, psKastensystem, 104, False)
            End If

            GoTo ExitSub
        End If

        '---------------------------------------------------------------------------------------------------
        ' Neu bzw. Kopf lesen
        '---------------------------------------------------------------------------------------------------
        If Not TPoffen(13) Then
            STDR_OeffneROL(-1)
            If Not TPoffen(13) Then GoTo ExitSub
        End If

        iLesen = 0
        iLocate = 255

        iLen = tPufferSys.SizeOf()

        ' The key is "KS" followed by the box system as passed, untrimmed.
        AufbauBtrKeyAllg("KS" & psKastensystem, 0, False, 0, 0, False, 0, 0, False, String.Empty, 0, yKey.y)

        'Anpassung nach BTRV-Aufruf, da Bytearray nun immer 0-basiert sein muß!
        Dim yPuffer(iLen) As Byte

        iHelp = Dec60g.BTRCALL(5, gtTPblk(13).y, yPuffer, iLen, yKey.y, iLocate, iLesen)
        If iHelp = 0 Then
            tPufferSys.Deserialize(yPuffer)

            '------------------------------------------------------------------------------------------------
            ' System
            '------------------------------------------------------------------------------------------------
            If iIndex = 0 Then
                SRSz.iSysKasten = SRSz.iSysKasten + 1
                ReDim Preserve SRSsyskasten(SRSz.iSysKasten)
                Utility.Initialize(SRSsyskasten)
                iIndex = SRSz.iSysKasten

                'Hauptdaten
                SRSsyskasten(iIndex).sKz = StringTools.GetChar(psStandard)

                ' Passes 3 and 11, so the short name comes from part of the stored key rather than
                ' from psKastensystem; the search key begins with the two characters "KS".
                ALLG_ByteInString(sHelp, 3, 11, tPufferSys.sSchluessel.y)
                SRSsyskasten(iIndex).sKbez = sHelp

                ALLG_ByteInString(sHelp, 0, 0, tPufferSys.sBez.y)
                SRSsyskasten(iIndex).sBez = sHelp

                ALLG_ByteInString(sHelp, 0, 0, tPufferSys.sSkizze.y)
                SRSsyskasten(iIndex).sSkizze = LTrim(sHelp)

                ALLG_ByteInString(sHelp, 0, 0, tPufferSys.sKastenlaengeBezug.y)
                ' Val turns empty or non-numeric fields into 0.
                SRSsyskasten(iIndex).iLaengebezug = Val(sHelp)

                ALLG_ByteInString(sHelp, 0, 0, tPufferSys.sKorrLgLiRe.y)
                SRSsyskasten(iIndex).eKorrLaenge = Val(sHelp)

                ALLG_ByteInString(sHelp, 0, 0, tPufferSys.sAbzugVerst.y)
                SRSsyskasten(iIndex).eAbzugVerst = Val(sHelp)

                ALLG_ByteInString(sHelp, 0, 0, tPufferSys.sGrenzmassBezug.y)
                SRSsyskasten(iIndex).iGrenzbezug = Val(sHelp)

                '-----------------------------------------------------------------------------------------------
                ' Texte
                '-----------------------------------------------------------------------------------------------
                STDRU_Texte(3, 0, "KS", sSystem, String.Empty, SRSsyskasten(iIndex).sDruckText)

            End If

            '------------------------------------------------------------------------------------------------
            ' Kasten in Arbeit?
            '------------------------------------------------------------------------------------------------
            If psStandard = "X" Then
                ' Only the "X" call changes the work data; other calls just cache the system.
                BSrollallg(1).iPtrKastenSystem = iIndex
                ' Both correction entries receive the same length correction of the system.
                BSrollallg(1).eKastenKorr(1) = SRSsyskasten(iIndex).eKorrLaenge
                BSrollallg(1).eKastenKorr(2) = SRSsyskasten(iIndex).eKorrLaenge

                ' Rebuilds the box list from the record just read, so the list always belongs to
                ' the last box system loaded with "X".
                STDR_Kastensystem_Kasten(iIndex, tPufferSys)
            End If

        Else
            ' The Btrieve status is logged plus 100, as in STDR_Bediensystem.
            ALLG_FEHL_aufnehmen(2, 1012, 18, psKastensystem, iHelp + 100, False)
            ' The extra type 4 entry is logged only for program 1 while positions are being read.
            If xiProgramm = 1 And xbLesenPos = True Then _
                ALLG_FEHL_aufnehmen(4, 1012, 18, psKastensystem, iHelp + 100, False)
        End If

ExitSub:
        csFehlerzeile = iModulZeile

    End Sub

    ''' <summary>Randdaten eines Kastensystems im Standard initialisieren bzw. fuellen</summary>
    ''' <param name="piIdx">Index des Kastensystems</param>
    ''' <param name="ptPufferKas">Kastensystem aus Rollladen</param>
    Public Sub STDR_Kastensystem_Kasten(ByRef piIdx As Short,
                                        ByRef ptPufferKas As UmLesenKastenSystem)

        ' Rebuilds SRSkasten from the up to 10 box slots of a box-system record and selects the
        ' first box in the work data.
        Dim iModulZeile As Integer = csFehlerzeile
        csFehlerzeile = 6259010

        '---------------------------------------------------------------------------------------------------
        ' Variablen
        '---------------------------------------------------------------------------------------------------
        Dim iIndex As Short
        Dim sTemp As String = String.Empty

        '---------------------------------------------------------------------------------------------------
        ' Initialisierungen fuer Kasten
        '---------------------------------------------------------------------------------------------------
        SRSz.iKasten = 0
        ' The box list and the curtain limit list are reset on every call, so boxes of a
        ' previously loaded system do not remain.
        ReDim SRSkasten(1)
        Utility.Initialize(SRSkasten)

        SRSz.iKastenGrzPanzer = 0
        ReDim SRSkastenGrzPanzer(0)
        Utility.Initialize(SRSkastenGrzPanzer)

        For iIndex = 1 To 10

            ' Slots are 0-based in the record while the loop counts 1 to 10.
            ALLG_ByteInString(sTemp, 0, 0, ptPufferKas.tKasten(iIndex - 1).sKbez.y)
            ' Only slots whose short name sorts above eleven spaces are taken; blank slots are
            ' skipped without ending the loop.
            If sTemp > Space(11) Then

                SRSz.iKasten = SRSz.iKasten + 1
                ReDim Preserve SRSkasten(SRSz.iKasten)
                Utility.Initialize(SRSkasten)

                '-----------------------------------------------------------------------------------------------
                ' Texte
                '-----------------------------------------------------------------------------------------------
                STDRU_Texte(3, 0, "KS", Trim(SRSsyskasten(piIdx).sKbez), sTemp, _
                            SRSkasten(SRSz.iKasten).sDruckText)

                SRSkasten(SRSz.iKasten).sKbez = LTrim(sTemp)
                ALLG_ByteInString(sTemp, 0, 0, ptPufferKas.tKasten(iIndex - 1).sBez.y)
                SRSkasten(SRSz.iKasten).sBez = LTrim(sTemp)

                ' Calculation mode and profile presence are written directly into the box entry,
                ' using the extra arguments of ALLG_ByteInString.
                ALLG_ByteInString( _
                      SRSkasten(SRSz.iKasten).sBermodus, 0, 0, ptPufferKas.tKasten(iIndex - 1).sBermodusAuswerten.y, 0, False)

                ALLG_ByteInString( _
                          SRSkasten(SRSz.iKasten).sProfDa, 0, 0, ptPufferKas.tKasten(iIndex - 1).sProfileDa.y, 0, False)

                ALLG_ByteInString(sTemp, 0, 0, ptPufferKas.tKasten(iIndex - 1).sHoehe.y)
                SRSkasten(SRSz.iKasten).eHoehe = Val(sTemp)

                ALLG_ByteInString(sTemp, 0, 0, ptPufferKas.tKasten(iIndex - 1).sTiefe.y)
                SRSkasten(SRSz.iKasten).eTiefe = Val(sTemp)

                ALLG_ByteInString(sTemp, 0, 0, ptPufferKas.tKasten(iIndex - 1).sEinstandKopplung.y)
                SRSkasten(SRSz.iKasten).eEinstandKasten = Val(sTemp)

                ALLG_ByteInString(sTemp, 0, 0, ptPufferKas.tKasten(iIndex - 1).sPanzerZugabe.y)
                SRSkasten(SRSz.iKasten).ePanzerZugabe = Val(sTemp)

                ' The upper outer profile is resolved only for wood or wood-aluminium material;
                ' otherwise iStdPtr keeps its initialized value.
                If CSaftmerk.material.IsWoodOrWoodAluminum Then
                    csanzeige = String.Empty

                    ALLG_ByteInString( _
                              sTemp, 0, 0, ptPufferKas.tKasten(iIndex - 1).sAussenprofilOben.y)
                    ' Stores the index that STDH_Laengsprofil returns for this profile, looked up
                    ' with the first argument 21.
                    SRSkasten(SRSz.iKasten).iStdPtr = STDH_Laengsprofil(21, sTemp)
                End If

            End If

        Next iIndex

        'ISA 63876
        If SRSz.iKasten > 0 Then
            ' With at least one box the first box becomes the selection; with none the selection
            ' is cleared to 0.
            BSrollallg(1).iPtrKasten = 1
        Else
            BSrollallg(1).iPtrKasten = 0
        End If

        csFehlerzeile = iModulZeile

    End Sub

#End Region

#End Region

End Module
