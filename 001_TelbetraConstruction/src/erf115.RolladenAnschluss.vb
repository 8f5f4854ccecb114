' Looks up roller-shutter master data by key in the file opened from the standard path with the
' name ROLLADEN.DAT_U, using BtrOpen and BTRCALL on the shared handle gtTPblk(13). TPoffen(13)
' records whether that file is open, and each reader calls STDR_OeffneROL first when it is not.
' Looked-up entries are cached in the 1-based arrays SRSoben, SRSunten, SRSsyspanzer and
' SRSpanzer, with their counts kept in SRSz. The lookups search the cache, then read the record
' and append it. Every routine saves csFehlerzeile on entry, sets its own value and restores the
' old one on each exit path.
Imports System.Text
Imports Telbetra.Construction.Text
Imports Telbetra.Construction.Types
Imports StringTools = Telbetra.Construction.Text.StringTools

Partial Public Module erf115

    ''' <summary>
    ''' Reads the "KG" record for the current box system and box, then returns the permitted width
    ''' and area. When the file cannot be opened, the routine returns without setting any output.
    ''' With pbNurMasse set, it returns right after the two limits, leaving piAnzTab at 0 and
    ''' piStatus as passed in. Otherwise it also fills the check tables, and piStatus gets the read
    ''' status.
    ''' </summary>
    Public Sub STDR_LesePruefdatenKastenPanzer(ByRef pbNurMasse As Boolean,
                                               ByRef peZulBreiteKasten As Single,
                                               ByRef peZulFlaecheKasten As Single,
                                               ByRef piAnzTab As Short,
                                               ByRef psPruefTabPanzer() As String,
                                               ByRef pePruefTabHoehe() As Single,
                                               ByRef piStatus As Short)

        'Parameterbeschreibung----------------------------------------------
        'pbNurMasse
        'peZulBreiteKasten
        'peZulFlaecheKasten
        'piAnzTab
        'psPruefTabPanzer()
        'pePruefTabHoehe
        'piStatus
        'Parameterbeschreibungende------------------------------------------

        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6259012
        Dim siErg As Short
        Dim iI As Short
        Dim iLaenge As Integer
        Dim INrP As Short
        Dim iStatus As Short
        Dim iKeyP As Short
        Dim sPanzerSystem As String = String.Empty
        ' sWert starts as 11 spaces and Mid overwrites only the leading characters, so the
        ' box-system name enters the key as a fixed 11-character field. For example, "AB" becomes
        ' "AB" followed by nine spaces, and a longer name is cut to 11 characters.
        Dim sWert As String = Space(11)
        Dim HWert As String = String.Empty
        Dim TDatenKast As UmLesenKastenGrenzmasse = New UmLesenKastenGrenzmasse
        Dim BTRKey As Byte24 = New Byte24

        'rollladendat öffnen
        If Not TPoffen(13) Then
            siErg = -1
            STDR_OeffneROL(siErg)
            If Not TPoffen(13) Then
                csFehlerzeile = iFehlerzeileAlt
                Return
            End If
        End If

        'satz lesen Grenzmasse vom kasten
        Mid(sWert, 1, 11) = SRSsyskasten(BSrollallg(1).iPtrKastenSystem).sKbez

        ' The count is reset before the read so that a failed read or a pbNurMasse exit reports an
        ' empty table.
        piAnzTab = 0
        iKeyP = 0
        INrP = 255
        iLaenge = TDatenKast.SizeOf()
        Call AufbauBtrKeyAllg("KG" & sWert & SRSkasten(BSrollallg(1).iPtrKasten).sKbez, 0, False, 0, 0, False, 0, 0, False, String.Empty, 0, BTRKey.y)
        ' A VB array bound is the upper index, so the buffer holds iLaenge + 1 bytes.
        Dim pbtData(iLaenge) As Byte
        iStatus = BTRCALL(5, gtTPblk(13).y, pbtData, iLaenge, BTRKey.y, INrP, iKeyP)
        If iStatus = 0 Then         'Ok
            TDatenKast.Deserialize(pbtData)
            Call ALLG_ByteInString(HWert, 0, 0, TDatenKast.sZulBreite.y)
            ' An all-blank field yields -1 rather than the result of Val, so callers can tell a
            ' missing limit from a stored zero.
            If HWert = Space(Len(HWert)) Then
                peZulBreiteKasten = -1
            Else
                peZulBreiteKasten = StringTools.Val(HWert)
            End If
            Call ALLG_ByteInString(HWert, 0, 0, TDatenKast.sZulFlaeche.y)
            If HWert = Space(Len(HWert)) Then
                peZulFlaecheKasten = -1
            Else
                peZulFlaecheKasten = StringTools.Val(HWert)
            End If

            If pbNurMasse Then
                csFehlerzeile = iFehlerzeileAlt
                Return
            End If

            'Systemkurzbezeichnung vom systemtext
            sPanzerSystem = RTrim(SRSsyspanzer(BSrollallg(1).iPtrPanzerSystem).sKbez)
            ' Scans all 30 slots of the record. Each slot whose trimmed panel-system text equals
            ' the current panel system's short name adds one row. The tables are 1-based and index
            ' 0 stays unused. If slots 3 and 17 match, piAnzTab ends at 2, row 1 comes from slot 3
            ' and row 2 from slot 17.
            For iI = 1 To 30
                Call ALLG_ByteInString(HWert, 0, 0, TDatenKast.sPanzerSystem(iI - 1).y)
                If Trim(HWert) = sPanzerSystem Then
                    piAnzTab = piAnzTab + 1

                    ' Both arrays are grown together so that row n of the panel names matches row
                    ' n of the permitted heights.
                    ReDim Preserve psPruefTabPanzer(0 To piAnzTab)
                    Utility.Initialize(psPruefTabPanzer, String.Empty)
                    ReDim Preserve pePruefTabHoehe(0 To piAnzTab)

                    Call ALLG_ByteInString(HWert, 0, 0, TDatenKast.sPanzer(iI - 1).y)
                    psPruefTabPanzer(piAnzTab) = Trim(HWert)

                    Call ALLG_ByteInString(HWert, 0, 0, TDatenKast.sZulHoehe(iI - 1).y)
                    pePruefTabHoehe(piAnzTab) = StringTools.Val(HWert)
                End If
            Next iI

        End If

        piStatus = iStatus
        csFehlerzeile = iFehlerzeileAlt

    End Sub

    ''' <summary>
    ''' Opens the roller-shutter file and reports the result only through TPoffen(13); piDummy is
    ''' not used. Callers therefore test TPoffen(13) again after calling this.
    ''' </summary>
    Public Sub STDR_OeffneROL(ByRef piDummy As Short)
        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6259014
        Dim iStatus As Short
        Dim sDateiname As String
        ' Fourteen characters cover the appended "ROLLADEN.DAT" (12) plus "_U" (2).
        Const BUILDER_LENGTH As Integer = 14
        Dim sb As StringBuilder = New StringBuilder(SystemSettings.Instance.StdPath.Length + BUILDER_LENGTH)
        sb.Append(SystemSettings.Instance.StdPath)
        sb.Append("ROLLADEN.DAT")
        sb.Append("_U")
        sDateiname = sb.ToString

        'Sub-Dateien eroeffnen
        iStatus = BtrOpen(gtTPblk(13).y, sDateiname)

        If iStatus = 0 Then           'Ok
            TPoffen(13) = True
        Else           'Fehler
            ' The error is recorded with the bare file name and the open status plus 100, and is
            ' then evaluated at once.
            Call ALLG_FEHL_aufnehmen(2, 101, 18, System.IO.Path.GetFileName(sDateiname), iStatus + 100, False)
            Dim siErg As Short = 0
            ALLG_FEHL_auswerten(siErg)
        End If

        csFehlerzeile = iFehlerzeileAlt
    End Sub

    ''' <summary>
    ''' Resolves a panel-system short name to its index in SRSsyspanzer. With psStandard "X", the
    ''' system becomes the current one in BSrollallg(1) and its panels are loaded into SRSpanzer. A
    ''' name that is not cached is read from the file only when pbLeseRolSystem is set; otherwise
    ''' error 104 is recorded.
    ''' </summary>
    Public Sub STDR_Panzersystem(ByVal pbLeseRolSystem As Boolean, ByVal psPanzersystem As String, ByVal psStandard As String)
        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6259016
        Dim siErg As Short
        Dim piIdx As Short
        Dim iI As Short
        Dim iLaenge As Integer
        Dim iStatus As Short
        Dim iKeyP As Short
        Dim INrP As Short
        Dim sSchlA As String = String.Empty
        Dim HWert As String = String.Empty
        Dim TDatenPanSys As UmLesenPanzerSystem = New UmLesenPanzerSystem
        Dim BTRKey As Byte24 = New Byte24

        ' Empty or all-blank input counts as "not given"; with "X" this clears the current
        ' panel-system pointer to 0.
        If psPanzersystem <= Space(Len(psPanzersystem)) Then       'Panzer-System nicht angegeben
            If psStandard = "X" Then
                BSrollallg(1).iPtrPanzerSystem = 0
            End If
            csFehlerzeile = iFehlerzeileAlt
            Return
        End If

        sSchlA = Trim(psPanzersystem)
        piIdx = 0
        For iI = 1 To SRSz.iSysPanzer
            If sSchlA = Trim(SRSsyspanzer(iI).sKbez) Then
                piIdx = iI
                Exit For
            End If
        Next
        ' piIdx stays 0 when no cached short name matches the trimmed input.
        If piIdx = 0 And Not pbLeseRolSystem Then
            Call ALLG_FEHL_aufnehmen(2, 1013, 18, psPanzersystem, 104, False)
            If psStandard = "X" Then
                BSrollallg(1).iPtrPanzerSystem = 0
            End If
            csFehlerzeile = iFehlerzeileAlt
            Return
        End If

        'Datei oeffnen
        If Not TPoffen(13) Then
            siErg = -1
            STDR_OeffneROL(siErg)

            If Not TPoffen(13) Then
                csFehlerzeile = iFehlerzeileAlt
                Return
            End If
        End If

        iKeyP = 0
        INrP = 255
        iLaenge = TDatenPanSys.SizeOf()
        ' The key is built from the untrimmed input, while the cache search above compares trimmed
        ' text.
        Call AufbauBtrKeyAllg("PS" & psPanzersystem, 0, False, 0, 0, False, 0, 0, False, String.Empty, 0, BTRKey.y)
        Dim pbtData(iLaenge) As Byte
        iStatus = BTRCALL(5, gtTPblk(13).y, pbtData, iLaenge, BTRKey.y, INrP, iKeyP)
        If iStatus = 0 Then
            TDatenPanSys.Deserialize(pbtData)

            ' A cached system is not appended again, but its record is still read, because the
            ' panel list for "X" is rebuilt from this buffer.
            If piIdx = 0 Then       'Panzer-System noch nicht eingetragen
                SRSz.iSysPanzer = SRSz.iSysPanzer + 1

                ' The counter is raised before the ReDim, so the new entry sits at index
                ' SRSz.iSysPanzer.
                ReDim Preserve SRSsyspanzer(SRSz.iSysPanzer)
                Utility.Initialize(SRSsyspanzer)

                piIdx = SRSz.iSysPanzer
                ' The first character of psStandard is stored as the entry's marker.
                SRSsyspanzer(piIdx).sKz = StringTools.GetChar(psStandard)

                Call ALLG_ByteInString(HWert, 3, 11, TDatenPanSys.sSchluessel.y)
                SRSsyspanzer(piIdx).sKbez = HWert

                Call ALLG_ByteInString(HWert, 0, 0, TDatenPanSys.sBez.y)
                SRSsyspanzer(piIdx).sBez = HWert

                'Standardtexte lesen Panzer System Klartext
                Call STDRU_Texte(3, 0, "PS", sSchlA, String.Empty, SRSsyspanzer(piIdx).sDruckText)
            End If

            If psStandard = "X" Then
                BSrollallg(1).iPtrPanzerSystem = piIdx
                Call STDR_Panzersystem_Panzer(piIdx, TDatenPanSys)
            End If
        Else
            ' A failed read records error 1013 with the status plus 100. When xiProgramm is 1 and
            ' xbLesenPos is set, the same error is recorded again with first argument 4.
            Call ALLG_FEHL_aufnehmen(2, 1013, 18, psPanzersystem, iStatus + 100, False)
            If xiProgramm = 1 And xbLesenPos = True Then
                Call ALLG_FEHL_aufnehmen(4, 1013, 18, psPanzersystem, iStatus + 100, False)
            End If
        End If

        csFehlerzeile = iFehlerzeileAlt

    End Sub

    ''' <summary>
    ''' Rebuilds SRSpanzer from scratch out of the 10 panel slots of an already read panel-system
    ''' record. The array starts as (0 To 1) with a count of 0, so it exists even when no slot is
    ''' filled.
    ''' </summary>
    Public Sub STDR_Panzersystem_Panzer(ByRef piIdx As Short, ByRef ptPufferPan As UmLesenPanzerSystem)
        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6259018
        Dim piLauf As Short
        Dim sSchlA As String = String.Empty

        SRSz.iPanzer = 0
        ReDim SRSpanzer(0 To 1)
        Utility.Initialize(SRSpanzer)

        For piLauf = 1 To 10
            'satz gefunden vorhanden

            Call ALLG_ByteInString(sSchlA, 0, 0, ptPufferPan.tPanzer(piLauf - 1).sKbez.y)

            ' Slots whose short name is empty or only spaces are skipped, so the count equals the
            ' number of filled slots.
            If sSchlA > Space(11) Then
                SRSz.iPanzer = SRSz.iPanzer + 1
                ReDim Preserve SRSpanzer(SRSz.iPanzer)
                Utility.Initialize(SRSpanzer)

                ' This must run before sSchlA is reused. At this point sSchlA still holds the
                ' panel short name, which keys the print text together with the system's short
                ' name.
                Call STDRU_Texte(3, 0, "PS", Trim(SRSsyspanzer(piIdx).sKbez), sSchlA, SRSpanzer(SRSz.iPanzer).sDruckText)
                SRSpanzer(SRSz.iPanzer).sKbez = LTrim(sSchlA)

                Call ALLG_ByteInString(sSchlA, 0, 0, ptPufferPan.tPanzer(piLauf - 1).sBez.y)
                SRSpanzer(SRSz.iPanzer).sBez = LTrim(sSchlA)

                ' Mode and profile flags are written straight into the entry instead of passing
                ' through sSchlA.
                Call ALLG_ByteInString(SRSpanzer(SRSz.iPanzer).sBermodus, 0, 0, ptPufferPan.tPanzer(piLauf - 1).sBermodusAuswerten.y, 0, False)
                Call ALLG_ByteInString(SRSpanzer(SRSz.iPanzer).sProfDa, 0, 0, ptPufferPan.tPanzer(piLauf - 1).sProfileDa.y, 0, False)

                Call ALLG_ByteInString(sSchlA, 0, 0, ptPufferPan.tPanzer(piLauf - 1).sZulBreite.y)
                ' The permitted width, height and area become upper bounds, and the weight per
                ' square metre becomes eGewicht, each converted with Val.
                SRSpanzer(SRSz.iPanzer).eBreiteBis = StringTools.Val(sSchlA)

                Call ALLG_ByteInString(sSchlA, 0, 0, ptPufferPan.tPanzer(piLauf - 1).sZulHoehe.y)
                SRSpanzer(SRSz.iPanzer).eHoeheBis = StringTools.Val(sSchlA)

                Call ALLG_ByteInString(sSchlA, 0, 0, ptPufferPan.tPanzer(piLauf - 1).sZulFlaeche.y)
                SRSpanzer(SRSz.iPanzer).eFlaecheBis = StringTools.Val(sSchlA)

                Call ALLG_ByteInString(sSchlA, 0, 0, ptPufferPan.tPanzer(piLauf - 1).sZulKgQm.y)
                SRSpanzer(SRSz.iPanzer).eGewicht = StringTools.Val(sSchlA)
            End If
        Next piLauf

        csFehlerzeile = iFehlerzeileAlt

    End Sub

    ''' <summary>
    ''' Converts the FixedString to String and defers to the String overload.
    ''' </summary>
    Public Function STDR_RolladenAnschlussOben(ByVal psAnschluss As FixedString, Optional ByRef pbMeldung As Boolean = True) As Short
        Return STDR_RolladenAnschlussOben(psAnschluss.ToString, pbMeldung)
    End Function

    ''' <summary>
    ''' Returns the 1-based index of the top connection in SRSoben. The result is 0 when the name is
    ''' blank, the file cannot be opened or no record exists. Passing pbMeldung as False suppresses
    ''' the error records for a missing record, so callers can probe for a name without causing
    ''' errors.
    ''' </summary>
    Public Function STDR_RolladenAnschlussOben(ByVal psAnschluss As String, Optional ByRef pbMeldung As Boolean = True) As Short
        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6259020
        Dim siErg As Short
        Dim iLauf As Short
        Dim iKeyP As Short
        Dim iStatus As Short
        Dim iI As Integer
        Dim INrP As Short
        Const sSystem As String = "RO"
        Dim sSchluessel As String = String.Empty
        Dim sWert As String = String.Empty
        Dim tI As UmLesenAnschlussOben = New UmLesenAnschlussOben
        Dim BTRKey As Byte24 = New Byte24

        STDR_RolladenAnschlussOben = 0

        If psAnschluss <= Space(Len(psAnschluss)) Then       'Anschlussbezeichnung nicht angegeben
            csFehlerzeile = iFehlerzeileAlt
            Return STDR_RolladenAnschlussOben
        End If

        sSchluessel = Trim(psAnschluss)
        ' A cached entry is returned without any file access.
        For iLauf = 1 To SRSz.iAnsO
            If sSchluessel = Trim(SRSoben(iLauf).sKbez) Then
                STDR_RolladenAnschlussOben = iLauf
                csFehlerzeile = iFehlerzeileAlt
                Return STDR_RolladenAnschlussOben
            End If
        Next iLauf

        If Not TPoffen(13) Then
            siErg = -1
            STDR_OeffneROL(siErg)
            If Not TPoffen(13) Then
                csFehlerzeile = iFehlerzeileAlt
                Return STDR_RolladenAnschlussOben
            End If
        End If

        iKeyP = 0
        INrP = 255
        iI = tI.SizeOf()
        ' The key is "RO" plus the short name of SRSsys(1), with the trimmed connection name added
        ' as a further key part.
        Call AufbauBtrKeyAllg(sSystem & SRSsys(1).sKbez, 0, False, 0, 0, False, 0, 0, True, sSchluessel, 14, BTRKey.y)
        Dim pbtData(iI) As Byte
        iStatus = BTRCALL(5, gtTPblk(13).y, pbtData, iI, BTRKey.y, INrP, iKeyP)
        If iStatus = 0 Then         'Ok
            tI.Deserialize(pbtData)
            ' Only a successful read appends an entry. The counter is raised first, so the new
            ' slot index equals the new count.
            SRSz.iAnsO = SRSz.iAnsO + 1
            ReDim Preserve SRSoben(SRSz.iAnsO)
            Utility.Initialize(SRSoben)

            SRSoben(SRSz.iAnsO).sKbez = sSchluessel
            Call ALLG_ByteInString(SRSoben(SRSz.iAnsO).sMaterialArt, 0, 0, tI.sMaterialArt.y, 0, False)

            ' The three mode fields are stored as single characters, and each matching measure is
            ' converted with Val.
            SRSoben(SRSz.iAnsO).sFuehrMass = StringTools.GetChar(tI.sFuehrungModus.y, True)

            Call ALLG_ByteInString(sWert, 0, 0, tI.sFuehrungMass.y)
            SRSoben(SRSz.iAnsO).eFuehrMass = StringTools.Val(sWert)

            SRSoben(SRSz.iAnsO).sAbrollMass = StringTools.GetChar(tI.sAbrollModus.y, True)

            Call ALLG_ByteInString(sWert, 0, 0, tI.sAbrollMass.y)
            SRSoben(SRSz.iAnsO).eAbrollMass = StringTools.Val(sWert)

            SRSoben(SRSz.iAnsO).sFlatterMass = StringTools.GetChar(tI.sFlatterModus.y, True)

            Call ALLG_ByteInString(sWert, 0, 0, tI.sFlatterMass.y)
            SRSoben(SRSz.iAnsO).eFlatterMass = StringTools.Val(sWert)

            Call ALLG_ByteInString(sWert, 0, 0, tI.sAbsetzMass.y)
            SRSoben(SRSz.iAnsO).eFlatterAbs = StringTools.Val(sWert)

            ' The strip lookup writes into SRSoben(SRSz.iAnsO), so it depends on the new entry
            ' already being counted and last.
            Call STDR_RolladenAnschlussOben_Leisten(tI)

            STDR_RolladenAnschlussOben = SRSz.iAnsO

        Else
            If pbMeldung = True Then
                ' The error text combines the system short name and the connection name, for
                ' example "SYS/NAME", with the status plus 100.
                Call ALLG_FEHL_aufnehmen(2, 1010, 18, SRSsys(1).sKbez & "/" & sSchluessel, iStatus + 100, False)
                If xiProgramm = 1 And xbLesenPos = True Then
                    Call ALLG_FEHL_aufnehmen(4, 1010, 18, SRSsys(1).sKbez & "/" & sSchluessel, iStatus + 100, False)
                End If
            End If
        End If

        csFehlerzeile = iFehlerzeileAlt

    End Function

    ''' <summary>
    ''' Resolves the roll-off and flapper strips of the top connection just appended. Material type
    ''' "1" uses STDH_Rolladenleiste, and any other value uses STDR_Rolladenleiste. In both cases
    ''' type "4" is used for the roll-off profile and "5" for the flapper strip. The returned
    ''' pointers are stored on the last SRSoben entry.
    ''' </summary>
    Public Sub STDR_RolladenAnschlussOben_Leisten(ByRef ptPufferAnO As UmLesenAnschlussOben)
        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6259022
        Dim sRabRof As String = String.Empty

        Call ALLG_ByteInString(sRabRof, 0, 0, ptPufferAnO.sMaterialArt.y)
        If sRabRof = "1" Then
            Call ALLG_ByteInString(sRabRof, 0, 0, ptPufferAnO.sAbrollprofil.y)
            SRSoben(SRSz.iAnsO).iPtrAbroll = STDH_Rolladenleiste("4", sRabRof)
            Call ALLG_ByteInString(sRabRof, 0, 0, ptPufferAnO.sFlatterleiste.y)
            SRSoben(SRSz.iAnsO).iPtrFlatter = STDH_Rolladenleiste("5", sRabRof)
        Else
            Call ALLG_ByteInString(sRabRof, 0, 0, ptPufferAnO.sAbrollprofil.y)
            SRSoben(SRSz.iAnsO).iPtrAbroll = STDR_Rolladenleiste("4", sRabRof)
            Call ALLG_ByteInString(sRabRof, 0, 0, ptPufferAnO.sFlatterleiste.y)
            SRSoben(SRSz.iAnsO).iPtrFlatter = STDR_Rolladenleiste("5", sRabRof)
        End If

        csFehlerzeile = iFehlerzeileAlt
    End Sub

    ''' <summary>
    ''' Converts the FixedString to String and defers to the String overload.
    ''' </summary>
    Public Function STDR_RolladenAnschlussUnten(ByRef psAnschluss As FixedString, Optional ByRef pbMeldung As Boolean = True) As Short
        Return STDR_RolladenAnschlussUnten(psAnschluss.ToString, pbMeldung)
    End Function

    ''' <summary>
    ''' Works the same way as the top-connection lookup, but with key prefix "RU", cache SRSunten
    ''' and error 1011. It stores the guide mode, guide measure and cut angle. The parameter is
    ''' ByRef, but its value is only read.
    ''' </summary>
    Public Function STDR_RolladenAnschlussUnten(ByRef psAnschluss As String, Optional ByRef pbMeldung As Boolean = True) As Short
        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6259024
        Dim iLauf As Short
        Dim siErg As Short
        Dim iKeyP As Short
        Dim iStatus As Short
        Dim iI As Integer
        Dim INrP As Short
        Const sSystem As String = "RU"
        Dim sSchluessel As String = String.Empty
        Dim sWert As String = String.Empty
        Dim tI As UmLesenAnschlussUnten = New UmLesenAnschlussUnten
        Dim BTRKey As Byte24 = New Byte24

        STDR_RolladenAnschlussUnten = 0

        If psAnschluss <= Space(Len(psAnschluss)) Then       'Anschlussbezeichnung nicht angegeben
            csFehlerzeile = iFehlerzeileAlt
            Return STDR_RolladenAnschlussUnten
        End If

        sSchluessel = Trim(psAnschluss)
        ' A cached entry is returned without any file access.
        For iLauf = 1 To SRSz.iAnsU
            If sSchluessel = Trim(SRSunten(iLauf).sKbez) Then
                STDR_RolladenAnschlussUnten = iLauf
                csFehlerzeile = iFehlerzeileAlt
                Return STDR_RolladenAnschlussUnten
            End If
        Next iLauf

        If Not TPoffen(13) Then
            siErg = -1
            STDR_OeffneROL(siErg)
            If Not TPoffen(13) Then
                csFehlerzeile = iFehlerzeileAlt
                Return STDR_RolladenAnschlussUnten
            End If
        End If

        iKeyP = 0
        INrP = 255
        iI = tI.SizeOf()

        Call AufbauBtrKeyAllg(sSystem & SRSsys(1).sKbez, 0, False, 0, 0, False, 0, 0, True, sSchluessel, 14, BTRKey.y)
        Dim pbtData(iI) As Byte
        iStatus = BTRCALL(5, gtTPblk(13).y, pbtData, iI, BTRKey.y, INrP, iKeyP)
        If iStatus = 0 Then         'Ok
            tI.Deserialize(pbtData)
            ' Only a successful read appends an entry. The counter is raised before the ReDim, so
            ' the returned index is the new count.
            SRSz.iAnsU = SRSz.iAnsU + 1
            ReDim Preserve SRSunten(SRSz.iAnsU)
            Utility.Initialize(SRSunten)

            SRSunten(SRSz.iAnsU).sKbez = sSchluessel

            SRSunten(SRSz.iAnsU).sFuehrMass = StringTools.GetChar(tI.sFuehrungModus.y, True)

            Call ALLG_ByteInString(sWert, 0, 0, tI.sFuehrungMass.y)
            SRSunten(SRSz.iAnsU).eFuehrMass = StringTools.Val(sWert)

            Call ALLG_ByteInString(sWert, 0, 0, tI.sSchnittwinkel.y)
            SRSunten(SRSz.iAnsU).eSchnittwinkel = StringTools.Val(sWert)

            STDR_RolladenAnschlussUnten = SRSz.iAnsU
        Else
            If pbMeldung = True Then
                ' Error records are written only when pbMeldung is True. The second record with
                ' first argument 4 is added only when xiProgramm is 1 and xbLesenPos is set.
                Call ALLG_FEHL_aufnehmen(2, 1011, 18, SRSsys(1).sKbez & "/" & sSchluessel, iStatus + 100, False)
                If xiProgramm = 1 And xbLesenPos = True Then
                    Call ALLG_FEHL_aufnehmen(4, 1011, 18, SRSsys(1).sKbez & "/" & sSchluessel, iStatus + 100, False)
                End If
            End If
        End If

        csFehlerzeile = iFehlerzeileAlt

    End Function

End Module
