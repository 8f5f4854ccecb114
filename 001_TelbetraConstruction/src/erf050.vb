' Runs permission checks of parts and systems against each other through STDK_ZulOk and records
' failures in numbered error classes. Each check fills two shared work lists, SSKzultestWas and
' SSKzultestWo, whose counts are in SSKz.iZultestWas and SSKz.iZultestWo. It fills them through
' PLSB_ZulSTDK_WasHinzu and PLSB_ZulSTDK_WoHinzu, calls STDK_ZulOk, then walks the SSKzul results
' for disallowed pairs to build texts for ALLG_FEHL_aufnehmen. Each routine clears its own error
' class first, so a rerun replaces earlier messages, and each saves csFehlerzeile, sets its own
' code and restores the saved value on every exit. The choice of reinforcement variant and a width
' check for change parts also live here.
Imports Telbetra.Construction.Text
Imports Telbetra.Framework.DateAndTime
Imports Telbetra.Construction.Types
Imports Telbetra.Construction.XPS
Imports Telbetra.Construction.Framework
Imports Telbetra.Construction.Enumerations

Partial Public Module erf050


#Region "*** Raumsystem ***"


#Region "*** STDK Einzelteilzulässigkeit prüfen ***"

    ''' <summary>
    ''' For each field, checks the field's frame system for pass piDurchlauf against the room system
    ''' of the blade the field belongs to, and reports each disallowed pair under code 5102.
    ''' piDurchlauf selects the entry of the per-field fsys and bldueb arrays that is used.
    ''' </summary>
    Public Sub PLSB_ZulSTDK_FlgInBld(ByVal piDurchlauf As Short, ByRef BS0bldueb() As Tbldueberblick)

        Dim iFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6015071

        Dim i, j As Short
        Dim sTmp As String = String.Empty
        Dim iKlassNr, iIdxRsys As Short
        Dim iFld As Short
        Dim iId As Short

        '--- Fehlerklasse 2316 feldueb außerh Pruefausdehn ---------------------------------------

        iKlassNr = ALLG_FEHL_KlassNr(23, 16)
        ALLG_FEHL_loeschen(5, iKlassNr, iKlassNr, 0, 5102)

        '--- Zulässigkeitsprüfung außerh Pruefausdehn -------------------------------------------------

        For i = 1 To BSz.feldueb
            ' The Was list is cleared per field, so each check sees only the frame system of this
            ' field against the room system of its blade.
            SSKz.iZultestWas = 0
            ReDim SSKzultestWas(1)
            Initialize(SSKzultestWas)
            ' The field's blade is held as a character; Asc_C turns it into the index into
            ' BS0bldueb.
            iFld = erfz25.Asc_C(BSfeldueb(i).bldueb(piDurchlauf))
            ' Sets the Wo list to this blade's room system, so the Was entry below is checked only
            ' against it.
            PLSB_ZulSTDK_Bld_WoBelegen(BS0bldueb(iFld).iPtrSys)
            If CSaftmerk.material.IsAluPlus Then
#If Not Config = "Electronic" Then
                ' With AluPlus material the Was entry points at the frame system variant, and its
                ' text joins the general and variant short names with Chr(2). This is the same
                ' form PLSB_ZulSTDK_Bld_WoBelegen uses for the room system.
                PLSB_ZulSTDK_WasHinzu(9, BSfeldueb(i).fsys(piDurchlauf), SSKfsysa(SSKfsysv(BSfeldueb(i).fsys(piDurchlauf)).iPtrAllg).sKbez & Chr(2) & SSKfsysv(BSfeldueb(i).fsys(piDurchlauf)).sKbez)
#End If
            Else
#If Not Config = "Electronic" Then
                ' Otherwise the entry points at the general frame system and carries only its
                ' short name.
                PLSB_ZulSTDK_WasHinzu(9, SSKfsysv(BSfeldueb(i).fsys(piDurchlauf)).iPtrAllg, SSKfsysa(SSKfsysv(BSfeldueb(i).fsys(piDurchlauf)).iPtrAllg).sKbez)
#End If
            End If
            ' This is the current room system index from SSKz, passed to STDK_ZulOk; it need not
            ' equal the blade system set in the Wo list.
            iIdxRsys = SSKz.iIdxRsys

#If Not Config = "Electronic" Then
            ' With Config = "Electronic" neither the Was entry nor this check is compiled, so the
            ' loop only resets the lists and reports nothing.
            If Not STDK_ZulOk(105, False, iId, iIdxRsys) Then
                For j = 1 To SSKz.iZul
                    ' Only results pairing a frame system (Was type 9) with a room system (Wo type
                    ' 1) belong to this check.
                    If SSKzul(j).yWas = 9 And SSKzul(j).yWo = 1 Then
                        If Not SSKzul(j).bZulaessig Then
                            If CSaftmerk.material.IsAluPlus Then
                                ' In AluPlus mode iPtrWas and iPtrWo are variant indexes, so the
                                ' general names are reached through iPtrAllg to build "general /
                                ' variant | general / variant".
                                sTmp = SSKfsysa(SSKfsysv(SSKzul(j).iPtrWas).iPtrAllg).sKbez & " / " & SSKfsysv(SSKzul(j).iPtrWas).sKbez & " | " & SSKrsysa(SSKrsysv(SSKzul(j).iPtrWo).iPtrAllg).sKbez & " / " & SSKrsysv(SSKzul(j).iPtrWo).sKbez
                            Else
                                sTmp = SSKfsysa(SSKzul(j).iPtrWas).sKbez & " | " & SSKrsysa(SSKzul(j).iPtrWo).sKbez
                            End If
                            ' Passes 0 where the spoke checks pass a field number k.
                            ALLG_FEHL_aufnehmen(1, iKlassNr, 0, sTmp, 5102, False)
                        End If
                    End If
                Next j
            End If
#End If
        Next i

        csFehlerzeile = iFehlerzeile

    End Sub

    ''' <summary>
    ''' Replaces the Wo list with exactly one room-system entry of type 1. A positive piPtrSys
    ''' selects that system: by variant pointer and joined name in AluPlus mode, otherwise by its
    ''' general entry. With the default 0, the general entry of SSKz.iIdxRsys is used whatever the
    ''' material.
    ''' </summary>
    Public Sub PLSB_ZulSTDK_Bld_WoBelegen(Optional ByVal piPtrSys As Short = 0)

        Dim iFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6015072

        ' Count and array are reset together so the single entry replaces whatever an earlier
        ' check left.
        SSKz.iZultestWo = 1
        ReDim SSKzultestWo(1)
        Initialize(SSKzultestWo)
        SSKzultestWo(1).yWo = 1
        If piPtrSys > 0 Then
            If CSaftmerk.material.IsAluPlus Then
                SSKzultestWo(1).iPtrWo = piPtrSys
                SSKzultestWo(1).sPruef = SSKrsysa(SSKrsysv(piPtrSys).iPtrAllg).sKbez & Chr(2) & SSKrsysv(piPtrSys).sKbez
            Else
                SSKzultestWo(1).iPtrWo = SSKrsysv(piPtrSys).iPtrAllg
                SSKzultestWo(1).sPruef = SSKrsysa(SSKrsysv(piPtrSys).iPtrAllg).sKbez
            End If
        Else
            SSKzultestWo(1).iPtrWo = SSKrsysv(SSKz.iIdxRsys).iPtrAllg
            SSKzultestWo(1).sPruef = SSKrsysa(SSKrsysv(SSKz.iIdxRsys).iPtrAllg).sKbez
        End If

        csFehlerzeile = iFehlerzeile

    End Sub

#End Region

#Region "*** STDK Besonderer Sprosse ***"

    ''' <summary>
    ''' Checks special spoke parts against the frame systems they are used in. Fittings per field
    ''' are checked first (Was type 7, code 5103), then spoke variants from the spoke user chain
    ''' (Was type 8, code 5104). Parts found in the same set of frame systems are grouped so one
    ''' STDK_ZulOk call covers them. With psPruef = "B?" only the fitting part runs.
    ''' </summary>
    Public Sub PLSB_ZulSTDK_Flg_BesSpr(ByRef psPruef As String)

        Dim iFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6015074

        Dim i, j, k As Short
        Dim sTmp As String = String.Empty
        Dim iAnz As Short
        Dim iKlassNr As Short
        Dim iTeil As Short
        Dim iId As Short
        Dim ptBesSpr() As ZulBesSpr
        Dim pbBesSpr() As Boolean
        Dim ipsprben As Short ' Variable für Sprosse im csprben In YPS

        '--- Management aktiv? ---

        iKlassNr = ALLG_FEHL_KlassNr(35, 18)
        ALLG_FEHL_loeschen(1, iKlassNr, iKlassNr, 0, 0)
        ' Without frame systems no pattern string can be built, so the routine ends right after
        ' clearing the class.
        If SSKz.iFsys = 0 Then
            csFehlerzeile = iFehlerzeile
            Exit Sub
        End If

        '=== Prüfung im Beschlag-Block ============================================================

        iAnz = 0
        ReDim ptBesSpr(1)
        Initialize(ptBesSpr)
        ' Kept at size 0 until the number of collected parts is known.
        ReDim pbBesSpr(0)

        For i = 1 To BSz.feldueb
            If BSfeldupd(i).bptr > 0 Then
                ' Collects one entry per fitting id; the field's general frame system from pass 1
                ' marks a position in that entry's pattern string.
                PLSB_ZulSTDK_Flg_BesSpr_Hinzu(BSfeldupd(i).bptr, SSKfsysv(BSfeldueb(i).fsys(1)).iPtrAllg, iAnz, ptBesSpr)
            End If
        Next i

        '--- Aufbereitung für die Zulpruefungen ---

        If iAnz > 0 Then
            ' ReDim without Preserve leaves every flag False, so each entry starts unprocessed.
            ReDim pbBesSpr(iAnz)
            For i = 1 To iAnz
                ' Entries merged into an earlier group are skipped, since they were checked with
                ' that group.
                If Not pbBesSpr(i) Then
                    '--- Was ---

                    SSKz.iZultestWo = 0
                    ReDim SSKzultestWo(1)
                    Initialize(SSKzultestWo)
                    SSKz.iZultestWas = 0
                    ReDim SSKzultestWas(1)
                    Initialize(SSKzultestWas)
                    ' The group's Was list starts with this fitting; later fittings that match are
                    ' added in the k loop.
                    PLSB_ZulSTDK_WasHinzu(7, ptBesSpr(i).iId, BSbeschlag(ptBesSpr(i).iId).kbez.ToString)

                    '--- Wo ---

                    For j = 1 To SSKz.iFsys
                        ' A '1' at position j means the part occurs in frame system j; for
                        ' example, pattern "1 1" yields Wo entries for systems 1 and 3.
                        If Mid(ptBesSpr(i).sMuster, j, 1) = "1" Then
                            PLSB_ZulSTDK_WoHinzu(2, j, SSKfsysa(j).sKbez)
                        End If
                    Next j

                    '--- Teilsymmetrieen + HP ---

                    For k = i + 1 To iAnz
                        '-- anderer ptBesSpr und anderer BS kommt in Frage ---

                        If ptBesSpr(i).sMuster = ptBesSpr(k).sMuster Then
                            '-- Einheitsblock bestimmen ---

                            If RTrim(BSbeschlag(ptBesSpr(i).iId).sBesTyp.ToString) = RTrim(BSbeschlag(ptBesSpr(k).iId).sBesTyp.ToString) Then
                                ' A fitting with the same pattern and the same right-trimmed
                                ' fitting type joins this group and is flagged so the outer loop
                                ' skips it.
                                PLSB_ZulSTDK_WasHinzu(7, ptBesSpr(k).iId, BSbeschlag(ptBesSpr(k).iId).kbez.ToString)
                                pbBesSpr(k) = True
                            End If
                        End If
                    Next k

                    '--- STDK ---

                    If Not STDK_ZulOk(100, False, iId, ptBesSpr(i).iId) Then
                        ' Only disallowed fitting/frame system pairs (Was type 7, Wo type 2) are
                        ' reported.
                        For j = 1 To SSKz.iZul
                            If SSKzul(j).yWas = 7 And SSKzul(j).yWo = 2 Then
                                If Not SSKzul(j).bZulaessig Then
                                    For k = 1 To BSz.feldupd
                                        ' Reports the pair once for each field that holds this
                                        ' fitting in this general frame system, with the field
                                        ' number k in the message.
                                        If BSfeldupd(k).bptr = SSKzul(j).iPtrWas And SSKfsysv(BSfeldueb(k).fsys(1)).iPtrAllg = SSKzul(j).iPtrWo Then
                                            sTmp = RTrim(BSbeschlag(SSKzul(j).iPtrWas).kbez.ToString) & " | " & SSKfsysa(SSKzul(j).iPtrWo).sKbez
                                            ALLG_FEHL_aufnehmen(1, iKlassNr, k, sTmp, 5103, False)
                                        End If
                                    Next k
                                End If
                            End If
                        Next j
                    End If
                End If
            Next i
        End If

        '=== Prüfung im Sprossenbenutzer-Bock ===

        If psPruef = "B?" Then
            ' With "B?" the spoke variant check is skipped.
            csFehlerzeile = iFehlerzeile
            Exit Sub
        End If
        iAnz = 0
        ' Collection restarts for spoke variants; pbBesSpr is rebuilt below once the new count is
        ' known.
        ReDim ptBesSpr(1)
        Initialize(ptBesSpr)

        ipsprben = 0
        For i = 1 To BSz.sprben
            ' The chain head is the first spoke user whose zptr is -1; with none, nothing is
            ' collected.
            If BSsprbenutzer(i).zptr = -1 Then
                ipsprben = i
                Exit For
            End If
        Next i

        If ipsprben > 0 Then
            i = ipsprben
            Do
                ' Asc_C of the first character of feld gives the field index into BSfeldueb.
                iTeil = erfz25.Asc_C(Left(BSsprbenutzer(i).feld.ToString, 1))
                For j = 1 To 2
                    ' Each spoke user has two variant slots; 0 marks an empty slot.
                    If BSsprbenutzer(i).daten.variante(j) > 0 Then
                        PLSB_ZulSTDK_Flg_BesSpr_Hinzu(BSsprbenutzer(i).daten.variante(j), SSKfsysv(BSfeldueb(iTeil).fsys(1)).iPtrAllg, iAnz, ptBesSpr)
                    End If
                Next j
                ' Follows wptr to the next spoke user; the chain must end in -1 for the loop to
                ' stop.
                i = BSsprbenutzer(i).wptr
            Loop Until i = -1
        End If

        '--- Aufbereitung für die Zulpruefungen ---

        If iAnz > 0 Then
            ReDim pbBesSpr(iAnz)
            For i = 1 To iAnz
                If Not pbBesSpr(i) Then
                    '--- Was ---

                    SSKz.iZultestWo = 0
                    ReDim SSKzultestWo(1)
                    Initialize(SSKzultestWo)
                    SSKz.iZultestWas = 0
                    ReDim SSKzultestWas(1)
                    Initialize(SSKzultestWas)
                    ' Variant entries use Was type 8 with the variant number as text.
                    PLSB_ZulSTDK_WasHinzu(8, ptBesSpr(i).iId, CStr(SSKsprvar(ptBesSpr(i).iId).iVarNr))

                    '--- Wo ---

                    For j = 1 To SSKz.iFsys
                        If Mid(ptBesSpr(i).sMuster, j, 1) = "1" Then
                            PLSB_ZulSTDK_WoHinzu(2, j, SSKfsysa(j).sKbez)
                        End If
                    Next j

                    '--- Teilsymmetrieen + HP ---

                    For k = i + 1 To iAnz
                        '-- Einheitsblock bestimmen ---

                        If ptBesSpr(i).sMuster = ptBesSpr(k).sMuster Then
                            ' Unlike fittings, variants are grouped on the same pattern alone,
                            ' with no type comparison.
                            PLSB_ZulSTDK_WasHinzu(8, ptBesSpr(k).iId, CStr(SSKsprvar(ptBesSpr(k).iId).iVarNr))
                            pbBesSpr(k) = True
                        End If
                    Next k

                    '--- STDK ---

                    If Not STDK_ZulOk(101, False, iId, 0) Then
                        ' The STDK_ZulOk call for variants passes 0 as its last argument, where
                        ' the fitting check passes the fitting id.
                        For j = 1 To SSKz.iZul
                            If SSKzul(j).yWas = 8 And SSKzul(j).yWo = 2 Then
                                If Not SSKzul(j).bZulaessig Then
                                    For k = 1 To BSz.feldupd
                                        If SSKfsysv(BSfeldueb(k).fsys(1)).iPtrAllg = SSKzul(j).iPtrWo Then
                                            ' A frame system match alone is not enough, since a
                                            ' variant may be used in only some fields of that
                                            ' system; PLSB_ZulSTDK_SprVarKommtVor confirms it is
                                            ' in field k.
                                            If PLSB_ZulSTDK_SprVarKommtVor(SSKzul(j).iPtrWas, k) Then
                                                ' Str puts a leading space before non-negative
                                                ' numbers, which LTrim removes.
                                                sTmp = LTrim(Str(SSKsprvar(SSKzul(j).iPtrWas).iVarNr)) & " | " & SSKfsysa(SSKzul(j).iPtrWo).sKbez
                                                ALLG_FEHL_aufnehmen(1, iKlassNr, k, sTmp, 5104, False)
                                            End If
                                        End If
                                    Next k
                                End If
                            End If
                        Next j
                    End If
                End If
            Next i
        End If

        csFehlerzeile = iFehlerzeile

    End Sub

    ''' <summary>
    ''' Records that part piId is used in frame system piIdxStd by setting a '1' at that position of
    ''' its pattern, and appends an entry when the id is new. piAnz is the caller's count and grows
    ''' by one on append. Example with SSKz.iFsys = 4: id 12 with index 3 gives "  1 ", and a later
    ''' call for id 12 with index 1 turns it into "1 1 ".
    ''' </summary>
    Public Sub PLSB_ZulSTDK_Flg_BesSpr_Hinzu(ByRef piId As Short, ByRef piIdxStd As Short, ByRef piAnz As Short, ByRef ptBesSpr() As ZulBesSpr)

        Dim iFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6015076

        Dim i As Short
        Dim bGefunden As Boolean

        '--- Falls ein nicht zum Raum- oder Bund-System gehöriger Sprossenteil-Beschlag im Feld muss Suche abgebrochen werden ---

        If piIdxStd = 0 Then
            csFehlerzeile = iFehlerzeile
            Exit Sub
        End If

        bGefunden = False
        For i = 1 To piAnz
            If ptBesSpr(i).iId = piId Then
                Mid(ptBesSpr(i).sMuster, piIdxStd, 1) = "1"
                bGefunden = True
                Exit For
            End If
        Next i
        If Not bGefunden Then
            piAnz = piAnz + 1
            ' ReDim Preserve keeps the entries already collected; the loops use indexes from 1 up.
            ReDim Preserve ptBesSpr(piAnz)
            Initialize(ptBesSpr)
            ptBesSpr(piAnz).iId = piId
            ' The pattern has one position per frame system, matching the 1 to SSKz.iFsys loops
            ' that read it.
            ptBesSpr(piAnz).sMuster = Space(SSKz.iFsys)
            Mid(ptBesSpr(piAnz).sMuster, piIdxStd, 1) = "1"
        End If

        csFehlerzeile = iFehlerzeile

    End Sub

#End Region

#Region "*** STDK Dichtung vergleichen ***"

    ''' <summary>
    ''' Checks the frame systems of all fields for the given pass against two targets: first the
    ''' first sealing system (Wo type 5, code 5105), then the comparison variant CSaftmerk.sVglVar
    ''' (Wo type 6, code 5106). The Was list is built once and serves both STDK_ZulOk calls; only
    ''' the Wo list is replaced between them.
    ''' </summary>
    Public Sub PLSB_ZulSTDK_Flg_DichtVergl(ByRef piDurchlauf As Short)

        Dim iFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6015078

        Dim i As Short
        Dim iKlassNr As Short
        Dim iId As Short

        '--- Fehlerklasse ---

        iKlassNr = ALLG_FEHL_KlassNr(23, 17)
        ALLG_FEHL_loeschen(1, iKlassNr, iKlassNr, 0, 0)

        '--- Prüfung ---

        '--- Was ---

        SSKz.iZultestWas = 0
        ReDim SSKzultestWas(1)
        Initialize(SSKzultestWas)
        For i = 1 To BSz.feldueb
            ' Fields sharing a general frame system collapse to one entry, because
            ' PLSB_ZulSTDK_WasHinzu skips duplicates.
            PLSB_ZulSTDK_WasHinzu(9, SSKfsysv(BSfeldueb(i).fsys(piDurchlauf)).iPtrAllg, SSKfsysa(SSKfsysv(BSfeldueb(i).fsys(piDurchlauf)).iPtrAllg).sKbez)
        Next i
        '--- Wo ---

        SSKz.iZultestWo = 0
        ReDim SSKzultestWo(1)
        Initialize(SSKzultestWo)
        PLSB_ZulSTDK_WoHinzu(5, 1, SSKdichtsys(1).sKbez)
        If Not STDK_ZulOk(106, False, iId, 0) Then
            ' The message has no text and no field, since the check covers all fields together.
            ALLG_FEHL_aufnehmen(1, iKlassNr, 0, String.Empty, 5105, False)
        End If

        '--- Prüfung Variation Kennung "H" ---

        SSKz.iZultestWo = 0
        ' Only the Wo list is reset, so the second check uses the same frame systems.
        ReDim SSKzultestWo(1)
        Initialize(SSKzultestWo)
        PLSB_ZulSTDK_WoHinzu(6, 0, CSaftmerk.sVglVar)
        If Not STDK_ZulOk(107, False, iId, 0) Then
            ALLG_FEHL_aufnehmen(1, iKlassNr, 0, String.Empty, 5106, False)
        End If

        csFehlerzeile = iFehlerzeile

    End Sub

#End Region


#End Region

#Region "*** STDK Was eintragen ***"

    ''' <summary>
    ''' Appends a Was entry unless one with the same type, pointer and right-trimmed text exists, so
    ''' repeated calls for one part add it once. The list is used from index 1, with its count in
    ''' SSKz.iZultestWas; callers reset both before building a new list.
    ''' </summary>
    Public Sub PLSB_ZulSTDK_WasHinzu(ByVal pyWas As Byte, ByVal piPtrWas As Short, ByVal psWas As String)

        Dim iFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6015080

        Dim i As Short
        Dim bGefunden As Boolean

        '--- Einfügen oder nur Sichtung auf bereits vorhanden ---

        bGefunden = False
        For i = 1 To SSKz.iZultestWas
            ' Text is compared and stored right-trimmed, so padded names match their trimmed
            ' forms.
            If SSKzultestWas(i).yWas = pyWas And SSKzultestWas(i).iPtrWas = piPtrWas And SSKzultestWas(i).sPruef = RTrim(psWas) Then
                bGefunden = True
                Exit For
            End If
        Next i
        If Not bGefunden Then
            SSKz.iZultestWas = SSKz.iZultestWas + 1
            ReDim Preserve SSKzultestWas(SSKz.iZultestWas)
            Initialize(SSKzultestWas)
            SSKzultestWas(SSKz.iZultestWas).yWas = pyWas
            SSKzultestWas(SSKz.iZultestWas).iPtrWas = piPtrWas
            SSKzultestWas(SSKz.iZultestWas).sPruef = RTrim(psWas)
        End If

        csFehlerzeile = iFehlerzeile

    End Sub

    ''' <summary>
    ''' Same insert-if-absent logic for the Wo list, counted in SSKz.iZultestWo.
    ''' </summary>
    Public Sub PLSB_ZulSTDK_WoHinzu(ByRef pyWo As Byte, ByRef piPtrWo As Short, ByRef psWo As String)

        Dim iFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6015082

        Dim i As Short
        Dim bGefunden As Boolean

        '--- Einfügen oder nur Sichtung auf bereits vorhanden ---

        bGefunden = False
        For i = 1 To SSKz.iZultestWo
            If SSKzultestWo(i).yWo = pyWo And SSKzultestWo(i).iPtrWo = piPtrWo And SSKzultestWo(i).sPruef = RTrim(psWo) Then
                bGefunden = True
                Exit For
            End If
        Next i
        If Not bGefunden Then
            SSKz.iZultestWo = SSKz.iZultestWo + 1
            ReDim Preserve SSKzultestWo(SSKz.iZultestWo)
            Initialize(SSKzultestWo)
            SSKzultestWo(SSKz.iZultestWo).yWo = pyWo
            SSKzultestWo(SSKz.iZultestWo).iPtrWo = piPtrWo
            SSKzultestWo(SSKz.iZultestWo).sPruef = RTrim(psWo)
        End If

        csFehlerzeile = iFehlerzeile

    End Sub

    ''' <summary>
    ''' Walks the spoke user chain from its head, the first entry with zptr -1, along wptr. Returns
    ''' True as soon as a user in field piFeldNr holds piVarPtr in either variant slot, and False if
    ''' none does or no head exists.
    ''' </summary>
    Public Function PLSB_ZulSTDK_SprVarKommtVor(ByRef piVarPtr As Short, ByRef piFeldNr As Short) As Boolean

        Dim iFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6015084

        Dim i, j As Short
        Dim ipsprben As Short
        Dim iRet As Short

        PLSB_ZulSTDK_SprVarKommtVor = False

        ipsprben = 0
        For i = 1 To BSz.sprben
            If BSsprbenutzer(i).zptr = -1 Then
                ipsprben = i
                Exit For
            End If
        Next i

        If ipsprben > 0 Then
            i = ipsprben
            Do
                iRet = erfz25.Asc_C(Left(BSsprbenutzer(i).feld.ToString, 1))
                If piFeldNr = iRet Then
                    For j = 1 To 2
                        If BSsprbenutzer(i).daten.variante(j) = piVarPtr Then
                            PLSB_ZulSTDK_SprVarKommtVor = True
                            ' csFehlerzeile is restored on the early return as well.
                            csFehlerzeile = iFehlerzeile
                            Exit Function
                        End If
                    Next j
                End If
                i = BSsprbenutzer(i).wptr
            Loop Until i = -1
        End If

        csFehlerzeile = iFehlerzeile

    End Function

    ''' <summary>
    ''' Sets CSaftmerk.sVstVar from the reinforcement category when the base category is below 5;
    ''' otherwise sVstVar is left unchanged. If STDK_VerstVarOk gives no variant, the base variant
    ''' is kept and an error is recorded. When xiProgramm is 1 it goes to error class 11/2;
    ''' otherwise it is recorded as type 2 in class 410 and evaluated at once.
    ''' </summary>
    Public Sub PLSB_VstVar()

        Dim iFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6015085

        Dim sFest As String = String.Empty
        Dim sPruef As String = String.Empty
        Dim iKlasseNr As Short
        Dim iVstKat As Short

        ' The class is cleared only when xiProgramm is 1, matching the one branch below that
        ' records into it.
        If xiProgramm = 1 Then
            '--- aktive Fehlerklassen auf false stellen ---
            iKlasseNr = ALLG_FEHL_KlassNr(11, 2)
            ALLG_FEHL_loeschen(1, iKlasseNr, iKlasseNr, 0, 0)
        End If

        '--- Verstärkungsvariante nur ermitteln für ALU-Material und wenn verst.Kat. < 5 ---

        If CSaftmerk.iVstKatGrd < 5 Then
            ' Example: base category 2 and special setting 3 give 3, which is then used for the
            ' lookup and the message.
            If gtSpezDat.iVstKat > CSaftmerk.iVstKatGrd Then iVstKat = gtSpezDat.iVstKat Else iVstKat = CSaftmerk.iVstKatGrd 'ggf. höhere aus Spez.-Einstellung
            If STDK_VerstVarOk(iVstKat, sFest) Then
                CSaftmerk.sVstVar = sFest
            Else
                '--- ZulLib liefert keine Verstärkungsvariante ---
                CSaftmerk.sVstVar = CSaftmerk.sVstVarGrd
                sFest = CSaftmerk.sVstVarGrd & "/" & gsVerstKatBeschlag(iVstKat)
                ' The message text is the base variant, a slash and the category number, e.g.
                ' category 3 ends in "/3".
                sPruef = CSaftmerk.sVstVarGrd & "/" & CStr(iVstKat)
                If xiProgramm = 1 Then
                    '--- in der Fehlerklasse nur melden ohne Anwahl ---
                    ALLG_FEHL_aufnehmen(1, iKlasseNr, 0, sPruef, 8050, False)
                Else
                    '--- Fehlerauswertung mit Anwahl der Fenster ---
                    ALLG_FEHL_aufnehmen(2, 410, 0, sPruef, 8003, False)
                    '--- Fehlerauswertung ---
                    Dim i As Short = 0
                    ' Outside program 1 the recorded error is evaluated right after it is
                    ' recorded.
                    ALLG_FEHL_auswerten(i)
                End If
            End If
        End If

        csFehlerzeile = iFehlerzeile

    End Sub


#Region "*** Wechselteile Prüfung ***"

    ''' <summary>
    ''' Checks that change parts share one width. It first tests whether any blade qualifies; then,
    ''' for each marked blade and each marked profile, every part from STDK_Wechselteile must match
    ''' the width of the first. The first mismatch records code 5120 with the blade or profile index
    ''' and ends the routine, so a run gives at most one message.
    ''' </summary>
    Public Sub PLSB_WechselteilePruefen()

        Dim iFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6015086

        Dim i As Short                        ' Bauteilzähler
        Dim j As Short                        ' variabler Zähler
        Dim iKlassNr As Short                 ' Fehlerklassennummer
        Dim iAnzEigeTeil As Short             ' Anzahl der Einzelteile für Cahngeover
        Dim bWechselteile As Boolean          ' Wechselteile weden angezeigt
        Dim fbreite As Single
        Dim piTeil() As Short


        iKlassNr = ALLG_FEHL_KlassNr(11, 3)
        ALLG_FEHL_loeschen(1, iKlassNr, iKlassNr, 0, 0)

        '=== Prüfung ===============================================================================

        '--- Prüfen ob überhaupt Wechselteile vorhaneden sind ---------------------------------------
        bWechselteile = False
        For i = 1 To BS1z.bld
            ' Blades with fz = "F" are left out; bit 1 of the character code of jz marks a blade
            ' with change parts.
            If BS1bld(i).fz <> "F" AndAlso (Asc_C(BS1bld(i).jz) And 1) > 0 Then
                ' typ and kurs are joined and looked up in the list, so combinations such as l1 or
                ' l3 do not count here; the width loop below does not apply this exclusion.
                If InStr("l1,l3,l5,l7", BS1bld(i).typ.ToString & BS1bld(i).kurs.ToString) = 0 Then
                    bWechselteile = True : Exit For
                End If
            End If
        Next i

        '--- Wechselteile vorandenn - Breiten prüfen -------------------------------------------------
        ReDim piTeil(1)

        ' Profiles are checked only when this pre-check found a qualifying blade.
        If bWechselteile Then
            For i = 1 To BS1z.bld
                If BS1bld(i).fz <> "F" AndAlso (Asc_C(BS1bld(i).jz) And 1) > 0 Then

                    iAnzEigeTeil = 0
                    ' Fills piTeil(1 .. iAnzEigeTeil) with the indexes into BSblaustlg whose
                    ' widths are compared below.
                    STDK_Wechselteile(i, iAnzEigeTeil, piTeil, BSstpz(1).iAnzTbl, BSteiltbl)

                    '--- Prüfung auf Breite ----

                    fbreite = BSblaustlg(piTeil(1)).breite
                    ' With fewer than two parts the loop does not run and nothing is reported.
                    For j = 2 To iAnzEigeTeil
                        If fbreite <> BSblaustlg(piTeil(j)).breite Then
                            ' --- nur Fehlermeldung Binär ---
                            ' --- Fehler in der Tabelle 1201,5120, Fehlertext: Breite der Wechselteile passt nicht ---
                            ALLG_FEHL_aufnehmen(1, iKlassNr, i, String.Empty, 5120, False)
                            csFehlerzeile = iFehlerzeile
                            Exit Sub
                        End If
                    Next j

                End If
            Next i

            '--- jetzt nur noch über die Profilbauteile laufen ---------------------------------------
            For i = 1 To BS1z.PRS
                ' Profiles use bit 2 of jz instead of bit 1, and the fz check does not apply.
                If (Asc_C(BS1prs(i).jz) And 2) > 0 Then
                    iAnzEigeTeil = 0
                    ' piTeil is reset before each profile so that piTeil(1) exists for the width
                    ' read below.
                    ReDim piTeil(1)

                    STDK_Wechselteile(i, iAnzEigeTeil, piTeil, BSstpz(1).iAnzTpf, BSteiltpf)

                    '--- Prüfung auf Breite ----

                    fbreite = BSpfaustlg(piTeil(1)).breite
                    For j = 2 To iAnzEigeTeil
                        If fbreite <> BSpfaustlg(piTeil(j)).breite Then
                            ' --- nur Fehlermeldung Binär ---
                            ' --- Fehler in der Tabelle 1201,5120, Fehlertext: Breite der Wechselteile passt nicht ---
                            ALLG_FEHL_aufnehmen(1, iKlassNr, i, String.Empty, 5120, False)
                            csFehlerzeile = iFehlerzeile
                            Exit Sub
                        End If
                    Next j

                End If
            Next i

        End If

        csFehlerzeile = iFehlerzeile

    End Sub

#End Region


#End Region

End Module
