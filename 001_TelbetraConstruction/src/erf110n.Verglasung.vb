' Reads tagged records from the shared input stream (Input_C and EOF_C, each line split into tag
' and value by STDK_HoleDaten) and fills the global tables for sash-bar variant add-on profiles,
' glazing tables with their thicknesses, and reinforcements. Each routine saves csFehlerzeile,
' sets its own code and restores the saved value on every exit path. The table readers first look
' for an existing entry by name. When one is found they either return at once (service mode) or
' skim the stream to the closing tag; otherwise they append a new slot, raise the counter in SSKz
' and fill that slot tag by tag. Tag order matters, because designations are buffered first and
' resolved to pointers only when a later tag arrives.
Imports Telbetra.Construction.ITMTools.MessageTagServerConnection
Imports Telbetra.Construction.Types
Imports Telbetra.Construction.Text

Partial Module erf110n

    '****************************************************************
    '* Name                 : STDK_StulpVariante_StulpZuszeile      *
    '****************************************************************
    '* Parameter            : keine                                 *
    '* Aufruf von           : Input_C                               *
    '* Aufruf aus           : StulpVariante                         *
    '* Wird aufgerufen      : keine                                 *
    '* Was wird bearbeitet  : Stulpvarianten einlesen               *
    '****************************************************************
    Public Sub STDK_StulpVariante_StulpZuszeile()
        ' Counts HauptprofilFormel tags. It starts at 0, so the first such tag uses sFormel(1),
        ' the LU90 value, the second uses sFormel(2), and so on.
        Dim iFarben As Int16
        Dim slbExisttest As String
        Dim sKbez As String
        Dim sParameter As String
        Dim siStZusPtr As String
        Dim siVariante As String
        ' Slots 1 to 4 keep the values of LU90, RO90, LUnicht90 and ROnicht90 in that order; slot
        ' 0 is not used.
        Dim sFormel(4) As String
        Dim alterFehlerzeile As Int32

        alterFehlerzeile = csFehlerzeile
        csFehlerzeile = 6023228
        slbExisttest = String.Empty
        sParameter = String.Empty
        sKbez = String.Empty
        siStZusPtr = String.Empty
        siVariante = String.Empty
        Initialize(sFormel, String.Empty)

        ' Reads until the stream ends or the closing "/StulpZuszeile" tag appears, whichever comes
        ' first; tags not listed below are ignored.
        While EOF_C() = False
            sParameter = Input_C()

            STDK_HoleDaten(sParameter, slbExisttest, sKbez)

            Select Case slbExisttest
                Case "Profil"
                    ' Profile and variant are only buffered here. They must arrive before the
                    ' "HauptProfil" tag, which consumes both.
                    siStZusPtr = sKbez
                Case "Profilvariante"
                    siVariante = sKbez
                Case "HauptProfil"
                    ' Resolves the buffered profile and variant to a main-profile index for the
                    ' current variant SSKz.iStVar, then passes that index to
                    ' STDK_AutoZulInSystem_Hinzu with kind 1.
                    SSKstvar(SSKz.iStVar).iStZusPtr = STDK_Hauptprofil(siStZusPtr, False, siVariante)
                    STDK_AutoZulInSystem_Hinzu(1, SSKstvar(SSKz.iStVar).iStZusPtr)
                Case "Lage"
                    SSKstvar(SSKz.iStVar).yStZusLage = CByte(StringTools.Val(sKbez))
                Case "LU90"
                    ' Corner joints are resolved only once a main-profile pointer exists. The
                    ' first index of yStZusEckPtr is 1 for the 90 tags and 2 for the nicht90 tags,
                    ' and the second index is 1 for LU and 2 for RO. The value gets the suffix
                    ' "/--" before lookup, so "E12" is looked up as "E12/--".
                    If SSKstvar(SSKz.iStVar).iStZusPtr > 0 Then
                        SSKstvar(SSKz.iStVar).yStZusEckPtr(1, 1) = STDK_Eckverb(False, sKbez & "/--")
                    End If
                    ' The raw value is kept even without a main profile, so a later
                    ' HauptprofilFormel tag can still use it.
                    sFormel(1) = sKbez
                Case "RO90"
                    If SSKstvar(SSKz.iStVar).iStZusPtr > 0 Then
                        SSKstvar(SSKz.iStVar).yStZusEckPtr(1, 2) = STDK_Eckverb(False, sKbez & "/--")
                    End If
                    sFormel(2) = sKbez
                Case "LUnicht90"
                    If SSKstvar(SSKz.iStVar).iStZusPtr > 0 Then
                        SSKstvar(SSKz.iStVar).yStZusEckPtr(2, 1) = STDK_Eckverb(False, sKbez & "/--")
                    End If
                    sFormel(3) = sKbez
                Case "ROnicht90"
                    If SSKstvar(SSKz.iStVar).iStZusPtr > 0 Then
                        SSKstvar(SSKz.iStVar).yStZusEckPtr(2, 2) = STDK_Eckverb(False, sKbez & "/--")
                    End If
                    sFormel(4) = sKbez
                Case "HauptprofilFormel"
                    iFarben += 1
                    ' Follows the chain from the variant through SSKhpv to SSKhp to reach the
                    ' formula slot of the main profile. It passes the corner value that matches
                    ' the running count.
                    STDK_HauptprofilFormel(SSKhp(SSKhpv(SSKstvar(SSKz.iStVar).iStZusPtr).iPtrHP).iPtrFormel, sFormel(iFarben), False, "", 0, 0, 0, 0, 0, 0, 0, "")
                Case "/StulpZuszeile"
                    Exit While
            End Select
        End While

        csFehlerzeile = alterFehlerzeile
    End Sub

    '****************************************************************
    '* Name                 : STDK_Verglasung                        *
    '****************************************************************
    '* Parameter            : psVglTab                              *
    '* Aufruf von           : Input_C                               *
    '* Aufruf aus           : Verglasung                            *
    '* Wird aufgerufen      : keine                                 *
    '* Was wird bearbeitet  : Verglasungstabelle einlesen           *
    '****************************************************************
    Public Function STDK_Verglasung(ByRef psVglTab As String, Optional ByRef pbServiceAufruf As Boolean = False) As Int16
        Dim iIndex As Int16
        Dim iParIdx As Int16
        Dim bDatensatz_ok As Boolean
        Dim iAnzDi As Int16
        Dim sExisttest As String
        Dim sParameter As String
        Dim sOnline As String
        Dim alterFehlerzeile As Int32
        Dim sDicke() As String
        Dim err As Int16
        Dim sSatzID As String

        alterFehlerzeile = csFehlerzeile
        csFehlerzeile = 6023230
        sSatzID = String.Empty
        sExisttest = String.Empty
        sParameter = String.Empty
        sOnline = String.Empty

        ' Stays 0 when no table is found or created, including a failed service open and a record
        ' marked as not existing.
        STDK_Verglasung = 0

        ' Searches the loaded tables 1 to SSKz.iVgl, ignoring case. In service mode a hit returns
        ' at once; otherwise it sets bDatensatz_ok so the loop below only skips this record's
        ' tags.
        For iIndex = 1 To SSKz.iVgl
            If UCase(SSKvg(iIndex).sVgltab) = UCase(psVglTab) Then
                STDK_Verglasung = iIndex
                If pbServiceAufruf Then
                    csFehlerzeile = alterFehlerzeile
                    Exit Function
                Else
                    bDatensatz_ok = True
                    Exit For
                End If
            End If
        Next iIndex

        ' Reaching here in service mode means the table is not loaded yet, so it is requested by
        ' name with service 7/8. On error, the code is recorded and 0 is returned.
        If pbServiceAufruf Then
            Dim sParams(1) As String
            Initialize(sParams, String.Empty)
            STDK_ParameterHinzu(psVglTab, iParIdx, sParams)
            STDK_Service_Open(7, 8, String.Empty, iParIdx, sParams, sSatzID, err, 0, "", "")
            If err Then
                ALLG_FEHL_aufnehmen(2, 7004, 12, String.Empty, err, False)
                csFehlerzeile = alterFehlerzeile
                Exit Function
            End If
        End If

        ' A blank name creates nothing; the stream is only consumed up to the closing tag.
        If Trim$(psVglTab) = "" Then
            bDatensatz_ok = True
        End If

        iAnzDi = 0

        While EOF_C() = False
            sParameter = Input_C()
            STDK_HoleDaten(sParameter, sExisttest, sOnline)

            ' Skip mode discards everything up to "/Verglasungstabelle", so the stream stays
            ' aligned for the next reader.
            If bDatensatz_ok = True Then
                If sExisttest = "/Verglasungstabelle" Then
                    Exit While
                End If
            Else
                Select Case sExisttest
                    Case "Exist"
                        ' "0" marks the table as not existing. Error 104 is recorded with the
                        ' table name. A second entry with first argument 4 follows when xiProgramm
                        ' is 1 and either xbLesenPos is set or csanzeige is not empty. The rest of
                        ' the record is then skipped.
                        If (sOnline = "0") Then
                            Call ALLG_FEHL_aufnehmen(2, 7004, 12, psVglTab, 104, False)
                            If ((xiProgramm = 1) And (xbLesenPos Or (csanzeige > String.Empty))) Then
                                Call ALLG_FEHL_aufnehmen(4, 7004, 12, psVglTab, 104, False)
                            End If
                            bDatensatz_ok = True
                        Else
                            ' Appends a new slot at SSKz.iVgl and makes its index the result; the
                            ' following tags write into this last slot.
                            SSKz.iVgl = SSKz.iVgl + 1
                            ReDim Preserve SSKvg(SSKz.iVgl)
                            Initialize(SSKvg)
                            STDK_Verglasung = SSKz.iVgl
                        End If
                    Case "Kbez"
                        SSKvg(SSKz.iVgl).sVgltab = sOnline
                    Case "Online"
                        SSKvg(SSKz.iVgl).sOnline = sOnline
                    Case "Bismm"
                        ' "Error" flags the table and sets iAnzDi to -1, so the closing tag stores
                        ' zero thicknesses.
                        If sOnline = "Error" Then
                            SSKvg(SSKz.iVgl).bFehlerVerglVar = True
                            iAnzDi = -1 : Exit Select
                        End If
                        ' Val only accepts a period as the decimal separator, so commas are
                        ' converted first. For example, "24/28,5" splits into "24" and "28.5".
                        ' Each part is appended to SSKvgdicke rounded to one decimal, and iAnzDi
                        ' becomes UBound, which is 1.
                        sOnline = Replace$(sOnline, ",", ".")
                        sDicke = Split(sOnline, "/")
                        iAnzDi = UBound(sDicke)
                        For iIndex = 0 To iAnzDi
                            SSKz.iVglDicke = SSKz.iVglDicke + 1
                            ReDim Preserve SSKvgdicke(SSKz.iVglDicke)
                            Initialize(SSKvgdicke)
                            SSKvgdicke(SSKz.iVglDicke).eDicke = ALLG_Runden(CSng(Val(sDicke(iIndex))), 1)

                            ' Only the first thickness index is stored. The table's thicknesses
                            ' therefore lie side by side in SSKvgdicke, starting at iPtrVg.
                            If iIndex = 0 Then
                                SSKvg(SSKz.iVgl).iPtrVg = SSKz.iVglDicke
                            End If
                        Next iIndex
                    Case "/Verglasungstabelle"
                        ' UBound plus one is the number of thicknesses: 2 for "24/28,5" and 0
                        ' after "Error".
                        SSKvg(SSKz.iVgl).iAnzDi = iAnzDi + 1
                        Exit While
                End Select
            End If
        End While

        ' The early service-mode exits above return before this point, so this close runs only
        ' after a successful open.
        If pbServiceAufruf Then STDK_Service_Close(sSatzID)

        csFehlerzeile = alterFehlerzeile
    End Function

    '****************************************************************
    '* Name                 : STDK_VerglasungDicke                  *
    '****************************************************************
    '* Parameter            : Verglasungstabelle, Index             *
    '* Aufruf von           : Input_C                               *
    '* Aufruf aus           : Verglasung                            *
    '* Wird aufgerufen      : keine                                 *
    '* Was wird bearbeitet  : Verglasungsdicke einlesen             *
    '****************************************************************
    Public Sub STDK_VerglasungDicke(ByRef psVglTab As String, ByRef piIdx As Int16)
        Dim alterFehlerzeile As Int32
        Dim iArt As Int32
        Dim siart As Int16
        Dim iParIdx As Int16
        Dim sSatzID As String
        Dim err As Int16
        Dim sKbez As String
        Dim sExisttest As String
        Dim sParameter As String
        Dim sMessage As String
        Dim sDicke As String

        alterFehlerzeile = csFehlerzeile
        csFehlerzeile = 6023232
        sKbez = String.Empty
        sDicke = String.Empty
        sSatzID = String.Empty
        sExisttest = String.Empty
        sParameter = String.Empty
        sMessage = String.Empty

        ' ToString follows the current culture, so a German setting gives "28,5". The comma is
        ' replaced to send "28.5" as the service parameter.
        sDicke = SSKvgdicke(piIdx).eDicke.ToString()
        sDicke = Replace$(sDicke, ",", ".")

        ' The entry is marked as read before the service is opened, so the flag is set even when
        ' the open fails.
        SSKvgdicke(piIdx).bGelesen = True

        ' The material flag in CSaftmerk chooses the service kind: 8 when IsAluPlus is true, 72
        ' otherwise.
        If CSaftmerk.material.IsAluPlus Then
            iArt = 8
        Else
            iArt = 72
        End If

        Dim sParams(1) As String
        Initialize(sParams, String.Empty)
        STDK_ParameterHinzu(psVglTab, iParIdx, sParams)
        STDK_ParameterHinzu(sDicke, iParIdx, sParams)
        ' Opens service 29 with the table name and thickness as parameters. On error the error is
        ' recorded and no pointers are set.
        STDK_Service_Open(29, iArt, String.Empty, iParIdx, sParams, sSatzID, err, 0, "", "")
        If err <> 0 Then
            ALLG_FEHL_aufnehmen(2, 7004, 12, String.Empty, err, False)
            csFehlerzeile = alterFehlerzeile
            Exit Sub
        End If

        ' No closing tag is checked here; the loop reads until EOF_C reports the end of the opened
        ' record.
        While EOF_C() = False
            sParameter = Input_C()
            STDK_HoleDaten(sParameter, sExisttest, sMessage)

            Select Case sExisttest
                ' Designation tags buffer their value in sKbez and choose the slot: 1 for the
                ' inner tags, 2 for the outer tags, 3 for the rebate tags. The next Glasleiste or
                ' DichtProfil tag writes into that slot.
                Case "GllInnen"
                    sKbez = sMessage
                    siart = 1
                Case "DichtInnen"
                    sKbez = sMessage
                    siart = 1
                Case "GllAussen"
                    sKbez = sMessage
                    siart = 2
                Case "DichtAussen"
                    sKbez = sMessage
                    siart = 2
                Case "GlasfalzInnen"
                    sKbez = sMessage
                    siart = 3
                Case "Glasfalzdaemmung"
                    sKbez = sMessage
                    siart = 3
                Case "Glasleiste"
                    ' For example, "GllAussen" followed by "Glasleiste" resolves the buffered
                    ' value through STDK_GlasLeiste into iPtrGlasl(2).
                    SSKvgdicke(piIdx).iPtrGlasl(siart) = STDK_GlasLeiste(sKbez, False, 0)
                Case "DichtProfil"
                    SSKvgdicke(piIdx).iPtrDicht(siart) = STDK_Dichtprofil(sKbez, False)
                Case "Verglasungskennung"
                    ' Val reads the leading number and gives 0 for text that does not start with a
                    ' digit; CShort then narrows the result to Int16.
                    SSKvgdicke(piIdx).iVerglasungskennung = CShort(Val(sMessage))
            End Select
        End While

        STDK_Service_Close(sSatzID)

        csFehlerzeile = alterFehlerzeile
    End Sub

    '****************************************************************
    '* Name                 : STDK_Verstaerkung                     *
    '****************************************************************
    '* Parameter            : Verstärkung                           *
    '* Aufruf von           : Input_C                               *
    '* Aufruf aus           : STDK_Verstaerkung_Hinzu               *
    '* Wird aufgerufen      : keine                                 *
    '* Was wird bearbeitet  : Verstärkungstabelle einlesen          *
    '****************************************************************
    Public Function STDK_Verstaerkung(ByRef psProf As String, Optional ByRef pbServiceAufruf As Boolean = False) As Int16
        Dim iIndex As Int16
        Dim iParIdx As Int16
        Dim bDatensatz_ok As Boolean
        Dim sExisttest As String
        Dim siIdx As Int16
        Dim sParameter As String
        Dim iAnzTyp As Int16
        Dim alterFehlerzeile As Int32
        Dim sSatzID As String
        Dim sParameter2 As String
        Dim siAutoIdx As Int16

        alterFehlerzeile = csFehlerzeile
        csFehlerzeile = 6023234
        sSatzID = String.Empty
        sExisttest = String.Empty
        sParameter = String.Empty
        sParameter2 = String.Empty
        STDK_Verstaerkung = 0


        ' Uses the same lookup scheme as STDK_Verglasung, here over SSKvs by sKbez while ignoring
        ' case.
        For iIndex = 1 To SSKz.iVs
            If UCase(SSKvs(iIndex).sKbez) = UCase(psProf) Then
                STDK_Verstaerkung = iIndex
                If pbServiceAufruf Then
                    csFehlerzeile = alterFehlerzeile
                    Exit Function
                Else
                    bDatensatz_ok = True
                    Exit For
                End If
            End If
        Next iIndex


        ' Service 14/2 returns its error code in siAutoIdx. A nonzero value is recorded under
        ' group 7005, and 0 is returned.
        If pbServiceAufruf = True Then
            Dim sParameterero(1) As String
            Initialize(sParameterero, String.Empty)
            STDK_ParameterHinzu(psProf, iParIdx, sParameterero)
            STDK_Service_Open(14, 2, String.Empty, iParIdx, sParameterero, sSatzID, siAutoIdx, 0, "", "")
            If siAutoIdx <> 0 Then
                ALLG_FEHL_aufnehmen(2, 7005, 12, String.Empty, siAutoIdx, False)
                csFehlerzeile = alterFehlerzeile
                Exit Function
            End If
        End If

        While EOF_C() = False
            sParameter = Input_C()

            STDK_HoleDaten(sParameter, sExisttest, sParameter2)

            If bDatensatz_ok = True Then
                If sExisttest = "/Verstaerkung" Then
                    Exit While
                End If
            Else

                Select Case sExisttest
                    Case "Exist"
                        ' Handles the not-existing case in the same way as for glazing tables, but
                        ' under group 7005.
                        If sParameter2 = "0" Then
                            ALLG_FEHL_aufnehmen(2, 7005, 12, psProf, 104, False)
                            If ((xiProgramm = 1) And (xbLesenPos Or (csanzeige > String.Empty))) Then
                                ALLG_FEHL_aufnehmen(4, 7005, 12, psProf, 104, False)
                            End If
                            bDatensatz_ok = True
                        Else
                            ' siIdx keeps the index of the new slot for the later "ListeAktiv"
                            ' tag.
                            SSKz.iVs = SSKz.iVs + 1
                            ReDim Preserve SSKvs(SSKz.iVs)
                            Initialize(SSKvs)
                            STDK_Verstaerkung = SSKz.iVs
                            siIdx = SSKz.iVs
                        End If
                    Case "Allg"
                        ' STDK_Verstaerkung_Allg fills the general data of the newest slot. If its
                        ' designation already belongs to an earlier entry, that index becomes the
                        ' result, psProf takes the stored name so the caller sees it, and the rest
                        ' of the record is skipped. Otherwise psProf takes the new entry's
                        ' designation.
                        STDK_Verstaerkung_Allg(iAnzTyp)
                        If iAnzTyp > 0 Then
                            bDatensatz_ok = True
                            psProf = SSKvs(iAnzTyp).sKbez
                            STDK_Verstaerkung = iAnzTyp
                        Else
                            psProf = SSKvs(SSKz.iVs).sKbez
                        End If
                    Case "Verwendung"
                        ' The usage and dimension blocks are read from the same stream by their
                        ' own routines.
                        STDK_Verstaerkung_Verwendung()
                    Case "Masse"
                        STDK_Verstaerkung_Masse()
                    Case "Zeiten"
                        ' STDK_Zeiten fills the time pointer and count of the newest slot.
                        Call STDK_Zeiten(SSKvs(SSKz.iVs).iTptr, SSKvs(SSKz.iVs).iTanz)
                    Case "ListeAktiv"
                        ' Uses kind 5 and the slot index captured at the "Exist" tag.
                        STDK_ListeAktiv(5, siIdx, False, True, 0)
                    Case "/Verstaerkung"
                        Exit While
                End Select
            End If
        End While

        If pbServiceAufruf Then
            STDK_Service_Close(sSatzID)
        End If

        csFehlerzeile = alterFehlerzeile
    End Function

    '****************************************************************
    '* Name                 : STDK_Verstaerkung_Allg                *
    '****************************************************************
    '* Parameter            : keiner                                *
    '* Aufruf von           : Input_C                               *
    '* Aufruf aus           : STDK_Verstaerkung_Hinzu               *
    '* Wird aufgerufen      : keine                                 *
    '* Was wird bearbeitet  : Allgemeine Daten der Verstärkung      *
    '****************************************************************
    Public Sub STDK_Verstaerkung_Allg(ByRef piIdx As Int16)
        Dim alterFehlerzeile As Int32
        Dim i As Int16
        Dim sExisttest As String
        Dim sParameter As String
        Dim sKbez As String

        alterFehlerzeile = csFehlerzeile
        csFehlerzeile = 6023236
        sExisttest = String.Empty
        sParameter = String.Empty
        sKbez = String.Empty
        ' 0 tells STDK_Verstaerkung that no duplicate designation was found.
        piIdx = 0

        ' All tags write into SSKvs(SSKz.iVs), the slot the caller has just appended. Reading
        ' stops at "/Allg" or at the end of the stream.
        While EOF_C() = False
            sParameter = Input_C()
            STDK_HoleDaten(sParameter, sExisttest, sKbez)
            Select Case sExisttest
                Case "Aktiv"
                    If sKbez = "0" Then
                        If (xiProgramm = 1 And (Asc_C(CSaftmerk.gstatus) And &H1) = 0) Then
                            Exit Select
                        End If
                    End If
                Case "Kbez"
                    With SSKz
                        ' Compares exactly, with case, against all older entries and leaves out
                        ' the newest slot. On a match, SSKz.iVs is lowered by one, giving up the
                        ' appended slot while the array keeps its size. The routine then returns
                        ' without reading to "/Allg", and the caller's skip loop consumes the
                        ' remaining tags.
                        For i = 1 To .iVs - 1
                            If SSKvs(i).sKbez = sKbez Then
                                .iVs = .iVs - 1
                                piIdx = i
                                csFehlerzeile = alterFehlerzeile
                                Exit Sub
                            End If
                        Next i
                    End With
                    SSKvs(SSKz.iVs).sKbez = sKbez
                Case "Bez"
                    SSKvs(SSKz.iVs).sBez = sKbez
                Case "Online"
                    SSKvs(SSKz.iVs).sOnline = sKbez
                Case "Kennung"
                    SSKvs(SSKz.iVs).sKennung = sKbez
                Case "TypNr"
                    ' Val takes the leading number, so "12 " gives 12 and non-numeric text gives
                    ' 0.
                    SSKvs(SSKz.iVs).iTypNr = CShort(Val(sKbez))
                Case "BestKode"
                    SSKvs(SSKz.iVs).sBestellkode = sKbez
                Case "EanKode"
                    SSKvs(SSKz.iVs).sEankode = sKbez
                Case "SkizzenNr"
                    SSKvs(SSKz.iVs).sSkizze = sKbez
                Case "/Allg"
                    Exit While
            End Select
        End While

        csFehlerzeile = alterFehlerzeile
    End Sub

End Module
