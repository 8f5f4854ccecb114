' Assigns corner-connection pointers to the frame elements of each system outline.
' REV_BldausSystem walks every outline as a ring of successor elements and passes each element
' with its successor to REV_bldteilausSystem. That routine classifies the corner and lets
' REV_holen pick a default connection. It applies any frame-change record through
' REV_AenderungEckverbindung and stores the result with REV_updatebld. Outside the wood first
' pass, REV_BldausSystem then round-trips the connection pointers of each profile through
' Rahmenaenderungensuchen. Every routine saves csFehlerzeile, sets it to klModulID plus its own
' even offset, and restores it on exit, so the global marker names the routine that is running.
Imports Telbetra.Construction.Types
Imports Telbetra.Construction.Text


Public Module erf333

#Const conDEBUG = True


    'Modulnummer für Fehlermeldungen
    Private Const klModul As Short = 6112
    ''' <summary>
    ''' Base for the csFehlerzeile values below: each routine adds its own offset (2, 4, … 14).
    ''' </summary>
    Private Const klModulID As Integer = 6112000

    ''' <summary>
    ''' Returns True only for a non-pbHolz, non-"S" corner whose connection is a plain or angled
    ''' connection. In that case it sets pbKsenkrecht from bit 128 of that connection's kz. If the
    ''' result is False, pbKsenkrecht is left untouched.
    ''' </summary>
    Public Function REV_AAKverbindungKunst(ByRef pbHolz As Boolean, ByRef psElage As String, ByRef piK As Short, ByRef piN As Short, ByRef pbKsenkrecht As Boolean, ByRef BS0bld() As Tblendrahmen, ByRef BS0averb() As Taverbindung, ByRef BS0akverb() As Takverbindung) As Boolean
        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = klModulID + 2

        REV_AAKverbindungKunst = False
        ' For "A" the connection hangs on the successor's start (vbptr(1), kz bits 2/4); for "E"
        ' it hangs on the current element's end (vbptr(2), kz bits 8/16).
        If pbHolz = False And psElage <> "S" Then
            Dim iVbVorgaenger As Short
            Dim iLageWertA As Short
            If psElage = "A" Then
                iVbVorgaenger = BS0bld(piN).vbptr(1)
                iLageWertA = Asc_C(BS0bld(piN).kz) And 6
            Else
                iVbVorgaenger = BS0bld(piK).vbptr(2)
                iLageWertA = Asc_C(BS0bld(piK).kz) And 24
            End If
            If iVbVorgaenger > 0 Then
                ' A masked value of 0 selects BS0averb and a single bit (4 or 16) selects
                ' BS0akverb. Both bits set (6 or 24) matches no case, so the function stays False.
                Select Case iLageWertA
                    Case 0
                        REV_AAKverbindungKunst = True
                        ' The masked Short is 128 or 0, which converts to True or False.
                        pbKsenkrecht = Asc_C(BS0averb(iVbVorgaenger).kz) And 128
                    Case 4, 16
                        REV_AAKverbindungKunst = True
                        pbKsenkrecht = Asc_C(BS0akverb(iVbVorgaenger).kz) And 128
                End Select
            End If
        End If

        csFehlerzeile = iFehlerzeileAlt
    End Function

    ''' <summary>
    ''' Returns piEckVbPtr unchanged unless a matching frame-change record supplies a replacement
    ''' pointer for the chosen corner side.
    ''' </summary>
    Public Function REV_AenderungEckverbindung(ByRef piEckVbPtr As Short,
                                               ByRef piLage As Short,
                                               ByRef piBnr As Short,
                                               ByRef BS0bld() As Tblendrahmen,
                                               ByRef BS0zrahmupd As Short,
                                               ByRef BS0bldupd() As Trahmenupdate,
                                               ByRef pbChanged As Boolean) As Short
        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = klModulID + 4

        REV_AenderungEckverbindung = piEckVbPtr
        Dim rahmupd As New Datenausbldupdate
        Dim vbAttribut As Short
        Dim lage As Short

        ' Side 1 uses attribute &H8 and update slot 3; any other value uses &H10 and slot 4. These
        ' are the same 8/16 masks that REV_BldausSystem builds for profiles.
        If piLage = 1 Then
            vbAttribut = &H8
            lage = 3
        Else
            vbAttribut = &H10
            lage = 4
        End If
        ' -1 marks the slot as unset, so a value above -1 afterwards can only come from
        ' Rahmenaenderungensuchen.
        rahmupd.ptr(lage) = -1
        ' Looks up records of kind "B" by the element number from REV_zwbldnr and by its start and
        ' end corners as text.
        Call Rahmenaenderungensuchen(rahmupd, 7, vbAttribut, -1, "B", REV_zwbldnr(BS0bld(piBnr)), BS0bld(piBnr).anfecke.ToString, BS0bld(piBnr).endecke.ToString, 0, BS0zrahmupd, BS0bldupd, pbChanged, False)
        If rahmupd.ptr(lage) > -1 Then
            REV_AenderungEckverbindung = rahmupd.ptr(lage)
        End If

        csFehlerzeile = iFehlerzeileAlt
    End Function

    ''' <summary>
    ''' Ring walk per outline, followed by a write-back of profile connection pointers. piDurchlauf
    ''' only matters for wood or wood-aluminium material, where pass 1 takes the eckenprf route.
    ''' </summary>
    Public Sub REV_BldausSystem(ByRef piDurchlauf As Short,
                                ByRef BS0z As Tzaehler,
                                ByRef BS0bldueb() As Tbldueberblick,
                                ByRef BS0bld() As Tblendrahmen,
                                ByRef BS0prs() As Tprs,
                                ByRef BS0averb() As Taverbindung,
                                ByRef BS0akverb() As Takverbindung,
                                ByRef BS0zverb() As Tzverbindung,
                                ByRef BS0zwnb() As Tzwbldnachbld,
                                ByRef BS0bldupd() As Trahmenupdate)

        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = klModulID + 6

        Dim s As Short
        Dim bh As Short
        Dim bv As Short
        Dim lage() As Short = New Short(2) {}
        Dim attrib() As Short = New Short(2) {}
        '**** Mit Bezug auf Eckverbindung alle Elementenden durchgehen ***'
        Dim eckenprf As Boolean
        Dim bUeberspringen As Boolean
        ' eckenprf is passed as pbHolz to REV_bldteilausSystem, so the wood tables are used only
        ' on the first pass for wood material.
        If CSaftmerk.material.IsWoodOrWoodAluminum And piDurchlauf = 1 Then
            eckenprf = True
        Else
            eckenprf = False
        End If
        ' The loop needs BS0z.bldueb entries, each with a start pointer, an element count and a
        ' system index.
        For k As Short = 1 To BS0z.bldueb
            ' REV_holen reads the system tables through the global giIdxRsys, so it must be set
            ' before any corner of this outline is processed.
            giIdxRsys = BS0bldueb(k).iPtrSys
            Dim Estart As Short = BS0bldueb(k).ptr
            bh = Estart
            'Ausgehend von einer Ecke wird max. eine Richtung abgegangen
            If (Asc_C(BS0bld(bh).kz) And 1) = 1 Then
                bh = Nachfolgerbld(bh, 1, BS0bld)
                Estart = bh
            End If
            '************* Solange Ecken mit Element anhängen ******************'
            Do While BS0bldueb(k).anz <> 1
                bv = Nachfolgerbld(bh, 1, BS0bld)
                bUeberspringen = False
                ' Both end bits (24) mean the end connection is in BS0zverb. A negative snr there
                ' makes this corner skip processing.
                If (Asc_C(BS0bld(bh).kz) And 24) = 24 Then
                    If BS0zverb(BS0bld(bh).vbptr(2)).snr < 0 Then
                        bUeberspringen = True
                    End If
                End If
                ' Elements with kz bit 32 are also passed over, but the walk still advances
                ' through them.
                If (Asc_C(BS0bld(bh).kz) And 32) = 0 And bUeberspringen = False Then
                    Call REV_bldteilausSystem(eckenprf, bh, bv, BS0bld, BS0averb, BS0akverb, BS0zverb, BS0z.zwnb, BS0zwnb, BS0z.rahmupd, BS0bldupd)
                End If
                bh = bv
                If bh = Estart Then Exit Do
            Loop
        Next k

        '***** Updates in die Tabelle SSHrprofil zurückführen *****'
        If eckenprf = False Then
            ' Runs only when eckenprf is False, that is, for non-wood material or any later pass.
            For p As Short = 1 To BS0z.PRS
                Dim rahmupd As New Datenausbldupdate
                s = 0
                lage(1) = 3 : attrib(1) = 1
                lage(2) = 12 : attrib(2) = 4
                For v As Short = 1 To 2
                    ' Side v is handled only if hz bit &H40 (v=1) or &H80 (v=2) is clear and it
                    ' has a connection bit in mask 3 or 12.
                    If (Asc_C(BS0prs(p).hz) And &H40 * v) = 0 Then
                        If (Asc_C(BS0prs(p).hz) And lage(v)) > 0 Then
                            ' s collects 8 for side 1 and 16 for side 2. For example, hz = 5 gives
                            ' 3 And 5 = 1 and 12 And 5 = 4, so s = 24 and both sides read from
                            ' BS0averb.
                            s = s + 8 * v
                            ' The current pointer is preloaded into slot v+2 so that a change
                            ' lookup without a hit keeps it. A masked value equal to attrib(v)
                            ' means BS0averb; otherwise BS0akverb.
                            If BS0prs(p).vbptr(v) > 0 Then
                                If (Asc_C(BS0prs(p).hz) And lage(v)) = attrib(v) Then
                                    rahmupd.ptr(v + 2) = BS0averb(BS0prs(p).vbptr(v)).ptr
                                Else
                                    rahmupd.ptr(v + 2) = BS0akverb(BS0prs(p).vbptr(v)).ptr
                                End If
                            End If
                        End If
                    End If
                Next v
                If s > 0 Then
                    ' Change records of kind "P" for profile p, filtered by the side mask s, may
                    ' overwrite slots 3 and 4.
                    Call Rahmenaenderungensuchen(rahmupd, 1, s, -1, "P", p, " ", " ", 0, BS0z.rahmupd, BS0bldupd, False, False)

                    ' Same conditions as the preload, so each pointer read above is written back
                    ' to the same table entry.
                    For v As Short = 1 To 2
                        If (Asc_C(BS0prs(p).hz) And &H40 * v) = 0 Then
                            If (Asc_C(BS0prs(p).hz) And lage(v)) > 0 Then
                                If BS0prs(p).vbptr(v) > 0 Then
                                    If (Asc_C(BS0prs(p).hz) And lage(v)) = attrib(v) Then
                                        BS0averb(BS0prs(p).vbptr(v)).ptr = rahmupd.ptr(v + 2)
                                    Else
                                        BS0akverb(BS0prs(p).vbptr(v)).ptr = rahmupd.ptr(v + 2)
                                    End If
                                End If
                            End If
                        End If
                    Next v
                End If
            Next p
        End If

        csFehlerzeile = iFehlerzeileAlt
    End Sub

    ''' <summary>
    ''' Handles the corner between element piK and its successor piN. It derives a position code
    ''' iLage and gets a default pointer from REV_holen. It then adjusts that pointer through change
    ''' records and stores it in the connection table the kz bits select.
    ''' </summary>
    Public Sub REV_bldteilausSystem(ByRef pbHolz As Boolean, ByRef piK As Short, ByRef piN As Short, ByRef BS0bld() As Tblendrahmen, ByRef BS0averb() As Taverbindung, ByRef BS0akverb() As Takverbindung, ByRef BS0zverb() As Tzverbindung, ByRef BS0zzwnb As Short, ByRef BS0zwnb() As Tzwbldnachbld, ByRef BS0zrahmupd As Short, ByRef BS0bldupd() As Trahmenupdate)
        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = klModulID + 8

        Dim sLageWertE As String = String.Empty
        Dim sKrichtungK As String = String.Empty
        Dim sKrichtungN As String = String.Empty
        Dim sNeueKrichtung As String = String.Empty
        Dim sZerlegung As String = String.Empty
        Dim iLage As Short
        Dim bLagePerGeo As Boolean
        Dim bVbKsenkrecht As Boolean
        Dim pfr As Boolean
        Dim x As Short
        Dim EckVbPtr As Short
        Dim KorrVbPtr As Short
        Dim KorrVbPtr2 As Short
        Dim zVbBldNr As Short
        Dim aVbBldNr As Short
        Dim korrlage As Short
        Dim fN As Single
        Dim neigK As Single
        Dim neigN As Single

        pfr = False
        ' pfr becomes True when at least one element is not of type "l" and merkmal7 has bit 64
        ' set.
        If CStr(BS0bld(piK).typ) <> "l" Or CStr(BS0bld(piN).typ) <> "l" Then
            If (Asc_C(CSaftmerk.merkmal7) And 64) > 0 Then
                pfr = True
            End If
        End If
        sKrichtungK = Richtung(BS0bld(piK).aussen.ax, BS0bld(piK).aussen.ay, BS0bld(piK).aussen.ex, BS0bld(piK).aussen.ey, 0)
        sKrichtungN = Richtung(BS0bld(piN).aussen.ax, BS0bld(piN).aussen.ay, BS0bld(piN).aussen.ex, BS0bld(piN).aussen.ey, 0)

        ' Lage "S" (iLage -1) applies when piK has fz bit 4 or piN has fz bit 2. Only this case
        ' sets both element ends in the else branch below.
        If (Asc_C(BS0bld(piK).fz) And 4) = 4 Or (Asc_C(BS0bld(piN).fz) And 2) = 2 Then
            sLageWertE = "S"
            iLage = -1
        ElseIf ((Asc_C(BS0bld(piK).kz) And &H40) = &H40 Or BS0bld(piK).breite = 0) And (Asc_C(BS0bld(piN).kz) And 6) = 6 Then
            sLageWertE = "A"
            iLage = -2
            zVbBldNr = piK
            sZerlegung = sKrichtungK
        ElseIf ((Asc_C(BS0bld(piN).kz) And &H40) = &H40 Or BS0bld(piN).breite = 0) And (Asc_C(BS0bld(piK).kz) And 24) = 24 Then
            sLageWertE = "E"
            iLage = -3
            zVbBldNr = piN
            sZerlegung = sKrichtungN
        Else
            sLageWertE = "E"
            If (Asc_C(BS0bld(piK).kz) And &H40) = &H40 Then sLageWertE = "A"
            ' Odd directions map straight to codes. For piK, 1→1, 3→2, 5→3 and 7→0 through the Mod
            ' 4.
            If InStr("1357", sKrichtungK) > 0 Then
                iLage = ((StringTools.Val(sKrichtungK) - 1) \ 2 + 1) Mod 4
            ElseIf InStr("1357", sKrichtungN) > 0 Then
                ' For piN with an odd direction, 1→0, 3→1, 5→2 and 7→3.
                iLage = (StringTools.Val(sKrichtungN) - 1) \ 2
            Else
                ' When neither direction is odd, the steeper element decides. fN > 0 means piK is
                ' steeper in absolute slope.
                neigK = (BS0bld(piK).aussen.ay - BS0bld(piK).aussen.ey) / (BS0bld(piK).aussen.ax - BS0bld(piK).aussen.ex)
                neigN = (BS0bld(piN).aussen.ay - BS0bld(piN).aussen.ey) / (BS0bld(piN).aussen.ax - BS0bld(piN).aussen.ex)
                fN = System.Math.Abs(neigK) - System.Math.Abs(neigN)
                If fN > 0 Then
                    If InStr("02", sKrichtungK) > 0 Then
                        iLage = 1
                    Else
                        iLage = 3
                    End If
                ElseIf fN = 0 Then
                    ' Equal steepness uses piK's direction halved with integer division, so "2"
                    ' gives 1 and "6" gives 3.
                    iLage = CShort(StringTools.Val(sKrichtungK) \ 2)
                ElseIf fN < 0 Then
                    If InStr("06", sKrichtungK) > 0 Then
                        iLage = 0
                    Else
                        iLage = 2
                    End If
                End If
            End If
        End If
        ' Only the -2 and -3 cases land here and become 10 or 11. For example, a slope that rounds
        ' to 0.5 gives 11 and one that rounds to 2 gives 10.
        If iLage < -1 Then
            If InStr("15", sZerlegung) > 0 Then
                iLage = 10
            ElseIf InStr("37", sZerlegung) > 0 Then
                iLage = 11
            Else
                If System.Math.Abs(ALLG_Runden((BS0bld(zVbBldNr).aussen.ay - BS0bld(zVbBldNr).aussen.ey) / (BS0bld(zVbBldNr).aussen.ax - BS0bld(zVbBldNr).aussen.ex), 3)) < 1 Then
                    iLage = 11
                Else
                    iLage = 10
                End If
            End If
        End If

        ' With the ConstructionSafety licence and non-pbHolz, a preset pointer overrides the code.
        ' When both elements are not type "l", the code is 13 (yEckPtr(7)). When exactly one is
        ' not type "l", it is 12 (yEckPtr(6)).
        If pbHolz = False And LicenseData.Instance.ConstructionSafety Then
            If CStr(BS0bld(piK).typ) <> "l" And CStr(BS0bld(piN).typ) <> "l" Then
                If SSKvorbeleg(1).yEckPtr(7) > 0 Then
                    iLage = 13
                End If
            ElseIf CStr(BS0bld(piK).typ) <> "l" Or CStr(BS0bld(piN).typ) <> "l" Then
                If SSKvorbeleg(1).yEckPtr(6) > 0 Then
                    iLage = 12
                End If
            End If
        End If

        ' EckVbPtr is still 0 here. In pbHolz mode, codes that REV_holen does not map leave it 0.
        Call REV_holen(pbHolz, iLage, EckVbPtr)
        ' For a plain or angled connection, the corner designation is built from two-character
        ' pieces. It is then turned back into a pointer through STDK_Eckverb.
        If REV_AAKverbindungKunst(pbHolz, sLageWertE, piK, piN, bVbKsenkrecht, BS0bld, BS0averb, BS0akverb) = True Then
            If EckVbPtr > 0 Then
                sNeueKrichtung = SSKeckvb(EckVbPtr).sKbez
            End If
            x = 1
            ' An override on piN's side 1 replaces one pair of characters. If the connection has
            ' bit 128, that is positions 4-5; otherwise it is positions 1-2.
            KorrVbPtr = REV_AenderungEckverbindung(EckVbPtr, x, piN, BS0bld, BS0zrahmupd, BS0bldupd, False)
            If KorrVbPtr > 0 Then
                sKrichtungK = SSKeckvb(KorrVbPtr).sKbez
                ' bVbKsenkrecht swaps which pair each side overrides. The two sides always write
                ' opposite pairs, so the halves do not collide.
                If bVbKsenkrecht Then
                    Mid(sNeueKrichtung, 4, 2) = Mid(sKrichtungK, 4, 2)
                Else
                    Mid(sNeueKrichtung, 1, 2) = Mid(sKrichtungK, 1, 2)
                End If
            End If
            x = 2
            KorrVbPtr2 = REV_AenderungEckverbindung(EckVbPtr, x, piK, BS0bld, BS0zrahmupd, BS0bldupd, False)
            If KorrVbPtr2 > 0 Then
                sKrichtungN = SSKeckvb(KorrVbPtr2).sKbez
                If bVbKsenkrecht Then
                    Mid(sNeueKrichtung, 1, 2) = Mid(sKrichtungN, 1, 2)
                Else
                    Mid(sNeueKrichtung, 4, 2) = Mid(sKrichtungN, 4, 2)
                End If
            End If
            ' The pointer is rebuilt from the composed designation even when no override was
            ' found.
            EckVbPtr = STDK_Eckverb(False, sNeueKrichtung)

            ' The target entry matches the one REV_AAKverbindungKunst checked: piN's start for
            ' "A", piK's end otherwise.
            If sLageWertE = "A" Then
                aVbBldNr = BS0bld(piN).vbptr(1)
                korrlage = Asc_C(BS0bld(piN).kz) And 6
                Call REV_updatebld(pfr, pbHolz, bLagePerGeo, aVbBldNr, korrlage, EckVbPtr, BS0averb, BS0akverb, BS0zverb)
            Else
                aVbBldNr = BS0bld(piK).vbptr(2)
                korrlage = Asc_C(BS0bld(piK).kz) And 24
                Call REV_updatebld(pfr, pbHolz, bLagePerGeo, aVbBldNr, korrlage, EckVbPtr, BS0averb, BS0akverb, BS0zverb)
            End If

        Else
            '*** Wenn Verbindung an 1. und 2.-Nachbarseite erlaubt ist, wird ein EckVbPtr "verlorengehen"! ***
            If InStr("AS", sLageWertE) > 0 Then
                ' Handles the start of piN for "A" and "S".
                x = 1
                EckVbPtr = REV_AenderungEckverbindung(EckVbPtr, x, piN, BS0bld, BS0zrahmupd, BS0bldupd, bLagePerGeo)
                aVbBldNr = BS0bld(piN).vbptr(1)
                korrlage = Asc_C(BS0bld(piN).kz) And 6
                Call REV_updatebld(pfr, pbHolz, bLagePerGeo, aVbBldNr, korrlage, EckVbPtr, BS0averb, BS0akverb, BS0zverb)
            End If
            If InStr("ES", sLageWertE) > 0 Then
                x = 2
                ' For "S", this call starts from the pointer the side-1 call returned, not from
                ' REV_holen's value.
                EckVbPtr = REV_AenderungEckverbindung(EckVbPtr, x, piK, BS0bld, BS0zrahmupd, BS0bldupd, bLagePerGeo)
                aVbBldNr = BS0bld(piK).vbptr(2)
                korrlage = Asc_C(BS0bld(piK).kz) And 24
                Call REV_updatebld(pfr, pbHolz, bLagePerGeo, aVbBldNr, korrlage, EckVbPtr, BS0averb, BS0akverb, BS0zverb)
            End If
        End If

        csFehlerzeile = iFehlerzeileAlt
    End Sub

    ''' <summary>
    ''' Maps a position code to a default corner pointer. With pbHolz it reads the system row
    ''' SSHblds(giIdxRsys). Otherwise it searches the profiles of system giIdxRsys. Codes not listed
    ''' leave piEckVbPtr unchanged in pbHolz mode.
    ''' </summary>
    Public Sub REV_holen(ByRef pbHolz As Boolean, ByRef piLage As Short, ByRef piEckVbPtr As Short)
        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = klModulID + 10

        Dim seckseitig As Short
        Dim attrib As Byte

        If pbHolz = True Then
            Select Case piLage
                Case 1, 2, 3
                    seckseitig = piLage
                Case 0
                    seckseitig = 4
                Case 5, 6, 8
                    seckseitig = 5
                Case 7, 9
                    seckseitig = 7
                Case 10, 11
                    seckseitig = piLage - 1
            End Select
            ' The pbHolz column index is 4 for code 0, 5 for codes 5/6/8, 7 for codes 7/9 and
            ' code-1 for codes 10/11.
            If seckseitig > 0 Then
                piEckVbPtr = SSHblds(giIdxRsys).eckptr(seckseitig)
            End If
        Else
            ' The default is 1. It stays 1 for codes such as -1 or 4, and also when the profile
            ' search finds no match.
            piEckVbPtr = 1
            ' Codes 0/1 look for yLage 3 and codes 2/3 for yLage 4, using column 1 or 2. For
            ' example, code 3 gives attrib 4 and column 2.
            Select Case piLage
                Case 0, 1
                    attrib = 3
                    seckseitig = piLage + 1
                Case 2, 3
                    attrib = 4
                    seckseitig = piLage - 1
                Case 5, 6, 8
                    piEckVbPtr = 9
                    attrib = 6
                    seckseitig = 1

                    If piLage = 5 Then seckseitig = 2
                Case 7, 9
                    piEckVbPtr = 9
                    attrib = 5
                    seckseitig = 1
                ' Codes 10/11 take preset columns 1 and 2, and codes 12/13 take columns 6 and 7,
                ' with no profile search.
                Case 10, 11
                    piEckVbPtr = SSKvorbeleg(1).yEckPtr(piLage - 9)
                Case 12, 13
                    piEckVbPtr = SSKvorbeleg(1).yEckPtr(piLage - 6)
            End Select
            ' Only the first profile in the system range with the wanted yLage and yWas = 0 is
            ' used.
            If seckseitig > 0 Then
                For k As Short = SSKrsysv(giIdxRsys).iProfV To SSKrsysv(giIdxRsys).iProfB
                    If SSKrsysp(k).yLage = attrib AndAlso SSKrsysp(k).yWas = 0 Then
                        If seckseitig = 1 Then
                            piEckVbPtr = SSKrsysp(k).yEckPtr(1)
                        Else
                            piEckVbPtr = SSKrsysp(k).yEckPtr(2)
                        End If
                        Exit For
                    End If
                Next k
            End If
        End If

        csFehlerzeile = iFehlerzeileAlt
    End Sub

    ''' <summary>
    ''' Stores piEckVbPtr into the connection that piBitwert selects: 6/24 → BS0zverb, 0 → BS0averb,
    ''' 4/16 → BS0akverb. Any other value changes nothing.
    ''' </summary>
    Public Sub REV_updatebld(ByRef pbPruefeVerbSegment As Boolean,
                             ByRef pbHolz As Boolean,
                             ByRef pbChanged As Boolean,
                             ByRef piVbptr As Short,
                             ByRef piBitwert As Short,
                             ByRef piEckVbPtr As Short,
                             ByRef BS0averb() As Taverbindung,
                             ByRef BS0akverb() As Takverbindung,
                             ByRef BS0zverb() As Tzverbindung)
        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = klModulID + 12

        Dim eckseitig As Short

        ' A zero pointer clears the selected entry and returns before any type check.
        If piEckVbPtr = 0 Then
            Select Case piBitwert
                Case 6, 24
                    BS0zverb(piVbptr).ptr = 0
                Case 0
                    BS0averb(piVbptr).ptr = 0
                Case 4, 16
                    BS0akverb(piVbptr).ptr = 0
            End Select
            csFehlerzeile = iFehlerzeileAlt
            Exit Sub
        End If

        '*** Prüfen ob Profilierungstypidentische Segwerte zur Verfügung stehen ***'
        If pbHolz = True Then
            ' The connection's type number gives the bit 2^(type-1) that is tested against
            ' erlaubt. For example, type 3 tests mask 4.
            eckseitig = StringTools.Val(CStr(SSHeckvb(piEckVbPtr).typ))
        Else
            eckseitig = StringTools.Val(CStr(SSKeckvb(piEckVbPtr).sTyp))
        End If
        Select Case piBitwert
            Case 6, 24
                BS0zverb(piVbptr).ptr = piEckVbPtr
            Case 0
                ' In pbHolz mode, a type not allowed falls back to CSaftmerk.segmans(1), but only
                ' if that connection's type is allowed. Otherwise the old pointer stays.
                If (BS0averb(piVbptr).erlaubt And CLng(2 ^ (eckseitig - 1))) = 0 And pbHolz = True Then
                    If CSaftmerk.segmans(1) > 0 Then
                        eckseitig = StringTools.Val(CStr(SSHeckvb(CSaftmerk.segmans(1)).typ))
                        If (BS0averb(piVbptr).erlaubt And CLng(2 ^ (eckseitig - 1))) > 0 Then
                            BS0averb(piVbptr).ptr = CSaftmerk.segmans(1)
                        End If
                    End If
                Else
                    BS0averb(piVbptr).ptr = piEckVbPtr
                End If
            Case 4, 16
                ' An erlaubt value of exactly 18 accepts any pointer in pbHolz mode, without the
                ' bit test.
                If BS0akverb(piVbptr).erlaubt = 18 And pbHolz = True Then
                    BS0akverb(piVbptr).ptr = piEckVbPtr
                ElseIf (BS0akverb(piVbptr).erlaubt And CLng(2 ^ (eckseitig - 1))) = 0 And pbHolz = True Then
                    If CSaftmerk.segmans(1) > 0 Then
                        eckseitig = StringTools.Val(CStr(SSHeckvb(CSaftmerk.segmans(1)).typ))
                        If (BS0akverb(piVbptr).erlaubt And CLng(2 ^ (eckseitig - 1))) > 0 Then
                            BS0akverb(piVbptr).ptr = CSaftmerk.segmans(1)
                        End If
                    End If
                Else
                    BS0akverb(piVbptr).ptr = piEckVbPtr
                End If
        End Select

        csFehlerzeile = iFehlerzeileAlt
    End Sub

    ''' <summary>
    ''' Returns snr, or snr + 1000 when snr exceeds 1000 and kurs is 1 to 4. For example, 1005 with
    ''' kurs 2 gives 2005. This number is the key for the "B" change lookup.
    ''' </summary>
    Public Function REV_zwbldnr(ByRef BS0bld As Tblendrahmen) As Short

        'Zwischenblendrahmennummer (REH/RUS erhalten)'
        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = klModulID + 14

        REV_zwbldnr = BS0bld.snr
        If BS0bld.snr > 1000 And InStr("1234", BS0bld.kurs.ToString) > 0 Then
            REV_zwbldnr = BS0bld.snr + 1000
        End If

        csFehlerzeile = iFehlerzeileAlt
    End Function

End Module
