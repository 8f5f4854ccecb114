' Checks that the profile thicknesses in a construction are consistent at its connections, and
' records an error wherever they are not. PLSB_ProfilDickenKontrolle walks each element group in
' turn: AUFD entries, coupling parts, BLD rings, PRS entries, inlays, field sides and bars. For
' each element and each of its two connection sides, a PRDK_DickeAn… function finds the
' neighbouring profile's thickness, its short name and the connection code, and returns -1 when
' there is nothing to compare. The element's own main-profile formula then selects a check rule in
' SSKhpf. PLSB_ProfilDickenKontrolle_NichtOk compares the two thicknesses against that rule. Each
' routine saves csFehlerzeile, sets its own marker, and restores the saved value before leaving.
Partial Public Module erf050


    ''' <summary>
    ''' lsVerb, lsProf, bVerbPruefen and bGleicheVerb are outputs of the PRDK_ calls and are shared
    ''' by every section, so a flag can keep its value from an earlier loop. piDurchlauf selects the
    ''' error class and, in the field section, which side lists are checked.
    ''' </summary>
    Public Sub PLSB_ProfilDickenKontrolle( _
        ByRef piDurchlauf As Short, _
        ByRef BS0z As Types.Tzaehler, _
        ByRef BS0bldueb() As Types.Tbldueberblick, _
        ByRef BS0zwbld() As Types.Tzwblendrahmen, _
        ByRef BS0aufdf() As Short, _
        ByRef BS0aufd() As Types.Taufdopplung, _
        ByRef BS0bld() As Types.Tblendrahmen, _
        ByRef BS0zwnb() As Types.Tzwbldnachbld, _
        ByRef BS0prs() As Types.Tprs, _
        ByRef BS0fz As Types.Tfzaehler, _
        ByRef BS0bldfelds() As Types.Tbldfeldseite, _
        ByRef BS0felds() As Types.Tfeldseite, _
        ByRef BS0einlf() As Short, _
        ByRef BS0einl() As Types.Teinleger, _
        ByRef BS0einlgehr() As Types.TzuordnungGehrung, _
        ByRef BS0averb() As Types.Taverbindung, _
        ByRef BS0akverb() As Types.Takverbindung, _
        ByRef BS0zverb() As Types.Tzverbindung, _
        ByRef BS0iverb() As Types.Tiverbindung, _
        ByRef BS0zkverb() As Types.Tzkverbindung, _
        ByRef BS0pfueb() As Types.Tkopplungueberblick, _
        ByRef BS0pfteil() As Types.Tkopplungteil, _
        ByRef BS0kz As Types.Tkpzaehler, _
        ByRef BS0koppueb() As Types.Tkopplungueberblick, _
        ByRef BS0koppteil() As Types.Tkopplungteil, _
        ByRef BS0koppkoord() As Types.Tkopplungkoordinaten, _
        ByRef BS0koppkopie() As Types.Tkopplungkopie)

        ' The caller's marker is kept here and written back as the routine's last step, so nested
        ' routines leave csFehlerzeile as they found it.
        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6015096
        Dim lsVerb As String = String.Empty
        Dim lsProf As String = String.Empty
        Dim i As Short
        Dim k As Short
        Dim kv As Short
        Dim iKopierBreite As Short
        ' Nothing gives 0 for a Short, so iFehlerNr stays 0 unless the xiProgramm = 1 branch below
        ' assigns it.
        Dim iFehlerNr As Short = Nothing
        Dim iLief As Short
        Dim iTeil As Short
        Dim iBld As Short
        Dim iFeld As Short
        Dim iBldnrf As Short
        Dim iFlg As Short
        Dim iVerbPos As Short
        Dim iVerbPruef As Short
        Dim bVerbPruefen As Boolean
        Dim bGleicheVerb As Boolean
        Dim eDicke As Single
        Dim iPrsOrg As Short
        Dim iBldPtr As Short
        Dim iFeldPtr As Short
        Dim iFeldNr As Short
        Dim iSprStdPtr As Short
        Dim bInProduktion As Boolean

        ' The class number is 10 plus the width: pass 1 gives class 11, and any other pass gives
        ' class 12.
        Select Case piDurchlauf
            Case 1
                iKopierBreite = 1
            Case Else
                iKopierBreite = 2
        End Select
        ' Existing errors of this number are cleared before the checks add new ones, so a rerun
        ' does not pile up duplicates. This happens only for xiProgramm = 1.
        If xiProgramm = 1 Then
            iFehlerNr = ALLG_FEHL_KlassNr(CShort(10 + iKopierBreite), 1)
            Call ALLG_FEHL_loeschen(1, iFehlerNr, iFehlerNr, 0, 0)
        End If

        'AUFD
        For iLief = 1 To BS0z.aufdf
            ' BS0aufdf maps list positions to BS0aufd indices. A zero entry is skipped.
            i = BS0aufdf(iLief)
            If i > 0 Then
                ' Entries whose kz character code has bit 8 set are not checked.
                If (Asc_C(BS0aufd(i).kz) And 8) = 0 Then
                    ' kv is passed as piLage and selects which of the two connection sides is
                    ' examined.
                    For kv = 1 To 2
                        eDicke = PRDK_DickeAnAufd( _
                            bVerbPruefen, _
                            bGleicheVerb, _
                            lsVerb, _
                            lsProf, _
                            i, _
                            kv, _
                            BS0z, _
                            BS0zwbld, _
                            BS0aufd, _
                            BS0bld, _
                            BS0zwnb, _
                            BS0prs, _
                            BS0iverb, _
                            BS0zkverb, _
                            BS0pfueb, _
                            BS0pfteil _
                        )
                        ' A negative result (-1) means no neighbouring standard profile was found,
                        ' so there is nothing to compare.
                        If eDicke >= 0 Then
                            With SSKhp(SSKhpv(BS0aufd(i).stdptr).iPtrHP)
                                ' Evaluating the own main profile's formula with the connection
                                ' code yields iVerbPruef, an index into SSKhpf. A value of 0 or
                                ' less means no check rule applies.
                                STDK_HauptprofilFormel(.iPtrFormel, lsVerb, True, .sKbez, iVerbPruef, 0, 0, 0, 0, 0, 0, "")
                                If iVerbPruef > 0 Then
                                    If SSKhpf(iVerbPruef).bDickePruefen Then
                                        ' A rule without bNurGleicheVerb always applies. A rule
                                        ' with it applies only when the PRDK call set both flags,
                                        ' which PRDK_DickeAnAufd does only for GS/GK connections.
                                        If (bVerbPruefen And bGleicheVerb And SSKhpf(iVerbPruef).bNurGleicheVerb) _
                                        Or Not SSKhpf(iVerbPruef).bNurGleicheVerb Then
                                            If PLSB_ProfilDickenKontrolle_NichtOk(BS0aufd(i).stdptr, iVerbPruef, eDicke, lsVerb) Then
                                                With SSKhpv(BS0aufd(i).stdptr)
                                                    ' The error record carries the own profile name and
                                                    ' thickness, the neighbour's name and thickness, the
                                                    ' connection and the rule. Field number 0 is used
                                                    ' because AUFD entries are not tied to a field.
                                                    PRDK_FehlerAufnehmen(iFehlerNr, .sKbez, SSKhp(.iPtrHP).eDicke, lsProf, eDicke, lsVerb, iVerbPruef, 0)
                                                End With
                                            End If
                                        End If
                                    End If
                                End If
                            End With
                        End If
                    Next kv
                End If
            End If
        Next iLief

        'PFUEB
        For iLief = 1 To BS0kz.kpu
            ' Only couplings with more than two parts are checked. The range starts one after tptr
            ' and ends at tptr + anzt - 2; for example, tptr = 10 and anzt = 4 visits parts 11 and
            ' 12.
            If BS0koppueb(iLief).anzt > 2 Then
                For iTeil = BS0koppueb(iLief).tptr + 1 To BS0koppueb(iLief).tptr + BS0koppueb(iLief).anzt - 2
                    For kv = 1 To 2
                        eDicke = PRDK_DickeAnKopp( _
                            lsVerb, _
                            lsProf, _
                            iTeil, _
                            kv, _
                            BS0prs, _
                            BS0kz, _
                            BS0koppueb, _
                            BS0koppteil, _
                            BS0koppkoord, _
                            BS0koppkopie _
                        )
                        If eDicke >= 0 Then
                            With SSKhp(SSKhpv(BS0koppteil(iTeil).stdptr).iPtrHP)
                                STDK_HauptprofilFormel(.iPtrFormel, lsVerb, True, .sKbez, iVerbPruef, 0, 0, 0, 0, 0, 0, "")
                                If iVerbPruef > 0 Then
                                    ' Unlike the other sections, bNurGleicheVerb is not consulted
                                    ' here, because PRDK_DickeAnKopp returns no connection flags.
                                    If SSKhpf(iVerbPruef).bDickePruefen Then
                                        If PLSB_ProfilDickenKontrolle_NichtOk(BS0koppteil(iTeil).stdptr, iVerbPruef, eDicke, lsVerb) Then
                                            With SSKhpv(BS0koppteil(iTeil).stdptr)
                                                PRDK_FehlerAufnehmen(iFehlerNr, .sKbez, SSKhp(.iPtrHP).eDicke, lsProf, eDicke, lsVerb, iVerbPruef, 0)
                                            End With
                                        End If
                                    End If
                                End If
                            End With
                        End If
                    Next kv
                Next iTeil
            End If
        Next iLief

        'BLD
        For iFlg = 1 To BS0z.bldueb
            ' Each BLD overview entry points to one piece of a ring of frame pieces linked through
            ' Nachfolgerbld.
            iBldPtr = BS0bldueb(iFlg).ptr
            iBldnrf = iBldPtr

            ' When the start piece has bit 1 set, the walk starts at its successor. That successor
            ' also becomes the stop marker for the Loop Until below.
            If (Asc_C(BS0bld(iBldnrf).kz) And 1) = 1 Then
                iBldnrf = Nachfolgerbld(iBldnrf, 1, BS0bld)
                iBldPtr = iBldnrf
            End If

            Do
                If BS0bldueb(iFlg).anz = 1 Then Exit Do 'Dreh ->nur ein Profil generieren
                ' Pieces with bit 64 set or with zero width are not checked, but the walk still
                ' advances past them.
                If ((Asc_C(BS0bld(iBldnrf).kz) And 64) = 0) And BS0bld(iBldnrf).breite > 0 Then
                    For kv = 1 To 2
                        eDicke = PRDK_DickeAnBld( _
                            bGleicheVerb, _
                            lsVerb, _
                            lsProf, _
                            iBldnrf, _
                            kv, _
                            BS0z, _
                            BS0bld, _
                            BS0prs, _
                            BS0pfueb, _
                            BS0pfteil, _
                            BS0averb, _
                            BS0akverb, _
                            BS0zverb _
                        )
                        If eDicke >= 0 Then
                            With SSKhp(SSKhpv(BS0bld(iBldnrf).stdptr).iPtrHP)
                                STDK_HauptprofilFormel(.iPtrFormel, lsVerb, True, .sKbez, iVerbPruef, 0, 0, 0, 0, 0, 0, "")
                                If iVerbPruef > 0 Then
                                    If SSKhpf(iVerbPruef).bDickePruefen Then
                                        ' Only bGleicheVerb gates same-connection rules here,
                                        ' because PRDK_DickeAnBld does not report bVerbPruefen.
                                        If (bGleicheVerb And SSKhpf(iVerbPruef).bNurGleicheVerb) _
                                        Or Not SSKhpf(iVerbPruef).bNurGleicheVerb Then
                                            If PLSB_ProfilDickenKontrolle_NichtOk(BS0bld(iBldnrf).stdptr, iVerbPruef, eDicke, lsVerb) Then
                                                With SSKhpv(BS0bld(iBldnrf).stdptr)
                                                    PRDK_FehlerAufnehmen(iFehlerNr, .sKbez, SSKhp(.iPtrHP).eDicke, lsProf, eDicke, lsVerb, iVerbPruef, 0)
                                                End With
                                            End If
                                        End If
                                    End If
                                End If
                            End With
                        End If
                    Next kv
                End If
                ' The walk ends when the successor chain returns to the start piece, so every
                ' piece of the ring is visited once.
                iBldnrf = Nachfolgerbld(iBldnrf, 1, BS0bld)
            Loop Until iBldnrf = iBldPtr
        Next iFlg

        'PRS
        For iPrsOrg = 1 To BS0z.PRS
            ' Mask 37 covers bits 1, 4 and 32; if any of them is set, the entry is skipped.
            ' Entries with zero width or a stdptr of 5000 or more are skipped as well.
            If ((Asc_C(BS0prs(iPrsOrg).kz) And 37) = 0) _
            And BS0prs(iPrsOrg).breite > 0 _
            And BS0prs(iPrsOrg).stdptr < 5000 Then
                For kv = 1 To 2
                    eDicke = PRDK_DickeAnPR( _
                        bVerbPruefen, _
                        bGleicheVerb, _
                        lsVerb, _
                        lsProf, _
                        iPrsOrg, _
                        kv, _
                        BS0z, _
                        BS0bldueb, _
                        BS0bld, _
                        BS0prs, _
                        BS0pfueb, _
                        BS0pfteil, _
                        BS0averb, _
                        BS0akverb, _
                        BS0iverb _
                    )
                    If eDicke >= 0 Then
                        With SSKhp(SSKhpv(BS0prs(iPrsOrg).stdptr).iPtrHP)
                            STDK_HauptprofilFormel(.iPtrFormel, lsVerb, True, .sKbez, iVerbPruef, 0, 0, 0, 0, 0, 0, "")
                            If iVerbPruef > 0 Then
                                If SSKhpf(iVerbPruef).bDickePruefen Then
                                    If (bVerbPruefen And bGleicheVerb And SSKhpf(iVerbPruef).bNurGleicheVerb) _
                                    Or Not SSKhpf(iVerbPruef).bNurGleicheVerb Then
                                        If PLSB_ProfilDickenKontrolle_NichtOk(BS0prs(iPrsOrg).stdptr, iVerbPruef, eDicke, lsVerb) Then
                                            With SSKhpv(BS0prs(iPrsOrg).stdptr)
                                                PRDK_FehlerAufnehmen(iFehlerNr, .sKbez, SSKhp(.iPtrHP).eDicke, lsProf, eDicke, lsVerb, iVerbPruef, 0)
                                            End With
                                        End If
                                    End If
                                End If
                            End If
                        End With
                    End If
                Next kv
            End If
        Next iPrsOrg

        'EINL
        For iLief = 1 To BS0fz.einlf
            ' This loop handles inlays with bit 1 set and bit 8 clear. The second inlay loop
            ' further down takes those with both bits clear, so kz values with bit 8 set are
            ' checked by neither.
            i = BS0einlf(iLief)
            If i > 0 Then
                If (Asc_C(BS0einl(i).kz) And 9) = 1 Then
                    For kv = 1 To 2
                        ' For each side, a side is skipped when bit 2 of iChange is set and the
                        ' side's own bit is clear: bit 4 for side 1, bit 8 for side 2. For
                        ' example, iChange = 6 checks side 1 (6 And 6 = 6) but skips side 2 (6 And
                        ' 10 = 2).
                        bInProduktion = True
                        If kv = 1 Then
                            If (BS0einl(i).iChange And 6) = 2 Then
                                bInProduktion = False
                            End If
                        Else
                            If (BS0einl(i).iChange And 10) = 2 Then
                                bInProduktion = False
                            End If
                        End If
                        If bInProduktion Then
                            ' This call takes the list position iLief rather than the resolved
                            ' BS0einl index i.
                            eDicke = PRDK_DickeAnBldEinl( _
                                bVerbPruefen, _
                                bGleicheVerb, _
                                lsVerb, _
                                lsProf, _
                                iLief, _
                                kv, _
                                BS0z, _
                                BS0fz, _
                                BS0einlf, _
                                BS0einl, _
                                BS0felds, _
                                BS0bldfelds, _
                                BS0bld, _
                                BS0prs, _
                                BS0iverb, _
                                BS0pfueb, _
                                BS0pfteil _
                            )
                            If eDicke >= 0 Then
                                With SSKhp(SSKhpv(BS0einl(i).stdptr).iPtrHP)
                                    STDK_HauptprofilFormel(.iPtrFormel, lsVerb, True, .sKbez, iVerbPruef, 0, 0, 0, 0, 0, 0, "")
                                    If iVerbPruef > 0 Then
                                        If SSKhpf(iVerbPruef).bDickePruefen Then
                                            If (bGleicheVerb And bVerbPruefen And SSKhpf(iVerbPruef).bNurGleicheVerb) _
                                            Or Not SSKhpf(iVerbPruef).bNurGleicheVerb Then
                                                If PLSB_ProfilDickenKontrolle_NichtOk(BS0einl(i).stdptr, iVerbPruef, eDicke, lsVerb) Then
                                                    With SSKhpv(BS0einl(i).stdptr)
                                                        PRDK_FehlerAufnehmen(iFehlerNr, .sKbez, SSKhp(.iPtrHP).eDicke, lsProf, eDicke, lsVerb, iVerbPruef, 0)
                                                    End With
                                                End If
                                            End If
                                        End If
                                    End If
                                End With
                            End If
                        End If
                    Next kv
                End If
            End If
        Next iLief

        'FELD
        For iFeld = 1 To BSz.feldueb
            ' This section reads the global field overview BSz/BSfeldueb rather than a BS0
            ' parameter. It skips fields with bit 64 of hz set and fields with only one entry.
            If ((Asc_C(BSfeldueb(iFeld).hz) And 64) = 0) _
            And (BSfeldueb(iFeld).anz > 1) Then

                ' The loop range over the side lists is k to kv. Pass 2 checks only list 2. Other
                ' passes check list 1, plus list 2 when the character code of kz is above 90.
                If piDurchlauf = 2 Then
                    k = 2
                    kv = 2
                Else
                    k = 1
                    If Asc_C(BSfeldueb(iFeld).kz) > 90 Then
                        kv = 2
                    Else
                        kv = 1
                    End If
                End If

                For i = k To kv
                    iFeldPtr = BSfeldueb(iFeld).fptr(i)
                    iFlg = iFeldPtr
                    ' As in the BLD section, a start side with bit 2 set is replaced by its
                    ' successor, and that successor becomes the stop marker of the ring walk.
                    If (Asc_C(BS0felds(iFlg).kz) And 2) = 2 Then
                        iFlg = Nachfolgerflg(iFlg, 2, BS0felds, False)
                        iFeldPtr = iFlg
                    End If
                    Do
                        ' iVerbPos 1 and 2 select the two connection ends of each field side.
                        For iVerbPos = 1 To 2
                            eDicke = PRDK_DickeAnFlg( _
                                bGleicheVerb, _
                                lsVerb, _
                                lsProf, _
                                iFlg, _
                                iVerbPos, _
                                BS0felds, _
                                BS0averb, _
                                BS0akverb _
                            )
                            If eDicke >= 0 Then
                                With SSKhp(SSKhpv(BS0felds(iFlg).stdptr).iPtrHP)
                                    STDK_HauptprofilFormel(.iPtrFormel, lsVerb, True, .sKbez, iVerbPruef, 0, 0, 0, 0, 0, 0, "")
                                    If iVerbPruef > 0 Then
                                        ' The rule must allow thickness checks.
                                        ' Same-connection-only rules also need bGleicheVerb, which
                                        ' PRDK_DickeAnFlg sets.
                                        If SSKhpf(iVerbPruef).bDickePruefen _
                                        And ((bGleicheVerb And SSKhpf(iVerbPruef).bNurGleicheVerb) _
                                        Or Not SSKhpf(iVerbPruef).bNurGleicheVerb) Then
                                            If PLSB_ProfilDickenKontrolle_NichtOk(BS0felds(iFlg).stdptr, iVerbPruef, eDicke, lsVerb) Then
                                                With SSKhpv(BS0felds(iFlg).stdptr)
                                                    ' The field index iFeld is passed so the error can
                                                    ' be assigned to this field.
                                                    PRDK_FehlerAufnehmen(iFehlerNr, .sKbez, SSKhp(.iPtrHP).eDicke, lsProf, eDicke, lsVerb, iVerbPruef, iFeld)
                                                End With
                                            End If
                                        End If
                                    End If
                                End With
                            End If
                        Next iVerbPos
                        iFlg = Nachfolgerflg(iFlg, 2, BS0felds, False)
                    Loop Until iFlg = iFeldPtr
                Next i
            End If
        Next iFeld


        ' This is the inlay loop for entries with bits 1 and 8 both clear. Their neighbour
        ' thickness is looked up from field sides rather than from the frame.
        For iLief = 1 To BS0fz.einlf
            i = BS0einlf(iLief)
            If i > 0 Then
                If (Asc_C(BS0einl(i).kz) And 9) = 0 Then
                    ' The field number is derived from the inlay's level and rank. It is passed
                    ' only into the error record.
                    iFeldNr = ALLG_FeldAusEbeneRang(CStr(BS0einl(i).ebene), CStr(BS0einl(i).rang))
                    For kv = 1 To 2
                        ' The first argument reports whether bit 128 of the inlay's kz is set.
                        eDicke = PRDK_DickeAnFlgEinl( _
                            ((Asc_C(BS0einl(i).kz) And 128) = 128), _
                            bVerbPruefen, _
                            bGleicheVerb, _
                            lsVerb, _
                            lsProf, _
                            iLief, _
                            kv, _
                            BS0z, _
                            BS0fz, _
                            BS0einlf, _
                            BS0einl, _
                            BS0einlgehr, _
                            BS0felds, _
                            BS0bld, _
                            BS0prs, _
                            BS0iverb, _
                            BS0pfueb, _
                            BS0pfteil _
                        )
                        If eDicke >= 0 Then
                            With SSKhp(SSKhpv(BS0einl(i).stdptr).iPtrHP)
                                STDK_HauptprofilFormel(.iPtrFormel, lsVerb, True, .sKbez, iVerbPruef, 0, 0, 0, 0, 0, 0, "")
                                If iVerbPruef > 0 Then
                                    If SSKhpf(iVerbPruef).bDickePruefen Then
                                        If (bVerbPruefen And bGleicheVerb And SSKhpf(iVerbPruef).bNurGleicheVerb) _
                                        Or Not SSKhpf(iVerbPruef).bNurGleicheVerb Then
                                            If PLSB_ProfilDickenKontrolle_NichtOk(BS0einl(i).stdptr, iVerbPruef, eDicke, lsVerb) Then
                                                With SSKhpv(BS0einl(i).stdptr)
                                                    PRDK_FehlerAufnehmen(iFehlerNr, .sKbez, SSKhp(.iPtrHP).eDicke, lsProf, eDicke, lsVerb, iVerbPruef, iFeldNr)
                                                End With
                                            End If
                                        End If
                                    End If
                                End If
                            End With
                        End If
                    Next kv
                End If
            End If
        Next iLief

        'Sprossen
        bVerbPruefen = False
        bGleicheVerb = False
        For iBld = 1 To BSz.sprosse
            ' Bars with kz "F" and bar types of 6 or more are not checked.
            If BSspr(iBld).kz <> "F" Then
                i = ALLG_SprossenTyp(iBld)
                If i < 6 Then
                    ' The field number used in error records is the character code of the first
                    ' character of feldnr.
                    iFeldNr = Asc_C(Left$(BSspr(iBld).feldnr.Value, 1))
                    For kv = 1 To 2
                        ' iSprStdPtr is passed by reference and is used below as the bar's
                        ' standard-profile pointer, because bars are not looked up through a
                        ' stdptr of their own.
                        eDicke = PRDK_DickeAnSpr( _
                            piDurchlauf, _
                            iSprStdPtr, _
                            lsVerb, _
                            lsProf, _
                            i, _
                            iBld, _
                            kv, _
                            BS0z, _
                            BS0bld, _
                            BS0prs, _
                            BS0pfueb, _
                            BS0pfteil, _
                            BS0fz, _
                            BS0felds, _
                            BS0einlf, _
                            BS0einl _
                        )
                        If eDicke >= 0 Then
                            With SSKhp(SSKhpv(iSprStdPtr).iPtrHP)
                                STDK_HauptprofilFormel(.iPtrFormel, lsVerb, True, .sKbez, iVerbPruef, 0, 0, 0, 0, 0, 0, "")
                                If iVerbPruef > 0 Then
                                    If SSKhpf(iVerbPruef).bDickePruefen Then
                                        If (bVerbPruefen And bGleicheVerb And SSKhpf(iVerbPruef).bNurGleicheVerb) _
                                        Or Not SSKhpf(iVerbPruef).bNurGleicheVerb Then
                                            If PLSB_ProfilDickenKontrolle_NichtOk(iSprStdPtr, iVerbPruef, eDicke, lsVerb) Then
                                                With SSKhpv(iSprStdPtr)
                                                    PRDK_FehlerAufnehmen(iFehlerNr, .sKbez, SSKhp(.iPtrHP).eDicke, lsProf, eDicke, lsVerb, iVerbPruef, iFeldNr)
                                                End With
                                            End If
                                        End If
                                    End If
                                End If
                            End With
                        End If
                    Next kv
                End If
            End If
        Next iBld
        csFehlerzeile = iFehlerzeileAlt
    End Sub


    ''' <summary>
    ''' Returns True when the neighbour thickness differs from the element's own main-profile
    ''' thickness by more than the rule's eMaxDiff. For the listed connections, only the one-sided
    ''' difference counts.
    ''' </summary>
    Public Function PLSB_ProfilDickenKontrolle_NichtOk( _
        ByVal piStdPtr As Short, _
        ByVal piIdxf As Short, _
        ByVal peDicke As Single, _
        ByVal psVerb As String _
    ) As Boolean

        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6015097
        PLSB_ProfilDickenKontrolle_NichtOk = False
        With SSKhpf(piIdxf)
            ' InStr matches psVerb anywhere in the list, so codes such as "SL" or "S5" select the
            ' one-sided test.
            If InStr("SZ,SL,S1,S2,S3,S4,S5,S6,S7,S8,S9", psVerb) > 0 Then
                ' One-sided test: only an own profile thicker than the neighbour fails. With own
                ' 70, neighbour 60 and eMaxDiff 5, 10 > 5 fails; with own 60 and neighbour 70, -10
                ' passes.
                If SSKhp(SSKhpv(piStdPtr).iPtrHP).eDicke - peDicke > .eMaxDiff Then
                    PLSB_ProfilDickenKontrolle_NichtOk = True
                End If
            Else
                ' Absolute test: the own 60 against neighbour 70 case fails here, since |70 - 60|
                ' = 10 > 5.
                If Math.Abs(peDicke - SSKhp(SSKhpv(piStdPtr).iPtrHP).eDicke) > .eMaxDiff Then
                    PLSB_ProfilDickenKontrolle_NichtOk = True
                End If
            End If
        End With
        csFehlerzeile = iFehlerzeileAlt
    End Function


    ''' <summary>
    ''' Finds the standard profile on the other side of AUFD entry piIdx at side piLage and returns
    ''' its thickness, or -1. It also sets psVerb, psProf and both flags for the caller's rule
    ''' gating.
    ''' </summary>
    Public Function PRDK_DickeAnAufd( _
        ByRef pbVerbPruefen As Boolean, _
        ByRef pbGleicheVerbindung As Boolean, _
        ByRef psVerb As String, _
        ByRef psProf As String, _
        ByRef piIdx As Short, _
        ByRef piLage As Short, _
        ByRef BS0z As Types.Tzaehler, _
        ByRef BS0zwbld() As Types.Tzwblendrahmen, _
        ByRef BS0aufd() As Types.Taufdopplung, _
        ByRef BS0bld() As Types.Tblendrahmen, _
        ByRef BS0zwnb() As Types.Tzwbldnachbld, _
        ByRef BS0prs() As Types.Tprs, _
        ByRef BS0iverb() As Types.Tiverbindung, _
        ByRef BS0zkverb() As Types.Tzkverbindung, _
        ByRef BS0pfueb() As Types.Tkopplungueberblick, _
        ByRef BS0pfteil() As Types.Tkopplungteil _
    ) As Single

        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6015098
        Dim i As Short
        Dim iVerbTyp As Short
        Dim iVerbPtr As Short
        Dim iPrsOrg As Short
        Dim iBldStd As Short
        Dim iBldTeil As Short
        Dim aLetzteVerb(2) As Short
        Dim aSystemPR(2) As Short
        Dim iBlendStd As Short
        Dim eDicke As Single


        ' -1 is returned unless a standard-profile pointer is resolved below.
        eDicke = -1
        'Letzte Verbindung aus Aufdop-Eintrag:
        aLetzteVerb(1) = 1
        aLetzteVerb(2) = 128
        ' The mask selects bit 1 for side 1 and bit 128 for side 2, so iVerbTyp is either 0 or
        ' that mask. A zero selects the BS0iverb table, and a set bit selects BS0zkverb; for
        ' example, piLage = 2 with code 129 gives 128.
        iVerbTyp = Asc_C(BS0aufd(piIdx).kz) And aLetzteVerb(piLage)
        iVerbPtr = BS0aufd(piIdx).vbptr(piLage)
        Select Case iVerbTyp
            Case 0
                ' tnr(1) names the partner. A positive value indexes another BS0aufd entry, and a
                ' negative value is a negated BS0zwbld index.
                iBldTeil = BS0iverb(iVerbPtr).tnr(1)
                psVerb = STDK_Eckverb_Get(BS0iverb(iVerbPtr).ptr, 1)
            Case 1, 128
                iBldTeil = BS0zkverb(iVerbPtr).tnr(1)
                psVerb = STDK_Eckverb_Get(BS0zkverb(iVerbPtr).ptr, 1)
        End Select
        pbVerbPruefen = False
        pbGleicheVerbindung = False
        If psVerb = "GS" Or psVerb = "GK" Then
            ' The flags are cleared above and set to True only for these connections.
            pbVerbPruefen = True
            pbGleicheVerbindung = True
            ' piLage * 2 tests bit 2 for side 1 and bit 4 for side 2. When the bit is set, "GS"
            ' becomes "GSF", which changes the code given to the formula and to the thickness
            ' test.
            If (Asc_C(BS0aufd(piIdx).kz) And piLage * 2) > 0 Then
                psVerb = psVerb & "F"
            End If
        End If

        If iBldTeil > 0 Then
            iBldStd = BS0aufd(iBldTeil).stdptr
        Else
            ' The sign is removed so the value can index BS0zwbld.
            iBldTeil = (-iBldTeil)
            'Standardprofil bei Blendrahmen ermitteln:
            If (Asc_C(BS0zwbld(iBldTeil).kz) And 16) = 16 Then
                'PRS angelegt
                iBlendStd = 0
                ' The PRS entry is searched in BSidbp by frame number, and the first match wins.
                ' Without a match, iPrsOrg stays 0.
                For i = 1 To BSiz.idbp
                    If BSidbp(i).bldnr = iBldTeil Then
                        iPrsOrg = BSidbp(i).pnr
                        Exit For
                    End If
                Next i
                If (Asc_C(BS0prs(iPrsOrg).kz) And 4) = 4 Then 'ALU-Verbrauch
                    ' Bit 8 adds 2000, otherwise 1000 is added; for example, PRS 3 gives 2003 or
                    ' 1003. The result is matched against BS0zwnb.zwnr below.
                    If (Asc_C(BS0prs(iPrsOrg).kz) And 8) = 8 Then
                        iBlendStd = iPrsOrg + 2000
                    Else
                        iBlendStd = iPrsOrg + 1000
                    End If
                Else
                    ' A stdptr above 5000 resolves through the system pointers for the two sides,
                    ' and bit 8 chooses element 1 over 2. A stdptr of exactly 5000 takes the
                    ' direct branch.
                    If BS0prs(iPrsOrg).stdptr > 5000 Then
                        ALLG_PRS_KUNST_SystemStdPtrLR( _
                            iPrsOrg, _
                            BS0z, _
                            BS0pfueb, _
                            BS0pfteil, _
                            aSystemPR, 0, 0, 0 _
                        )
                        If (Asc_C(BS0prs(iPrsOrg).kz) And 8) = 8 Then
                            iBldStd = aSystemPR(1)
                        Else
                            iBldStd = aSystemPR(2)
                        End If
                    Else
                        iBldStd = BS0prs(iPrsOrg).stdptr
                    End If
                End If
            ElseIf BS0zwbld(iBldTeil).bOfwGr180(3 - piLage) Then
                iBlendStd = iBldTeil
            End If
            ' The first BS0zwnb entry with a matching zwnr supplies the BS0bld piece whose stdptr
            ' is used. With no match, iBldStd stays 0.
            If iBlendStd > 0 Then
                For i = 1 To BS0z.zwnb
                    If BS0zwnb(i).zwnr = iBlendStd Then
                        iBldStd = BS0bld(BS0zwnb(i).bnr).stdptr
                        Exit For
                    End If
                Next i
            End If
        End If
        ' When no pointer was found, psProf keeps whatever value the caller passed in.
        If iBldStd > 0 Then
            psProf = SSKhpv(iBldStd).sKbez
            eDicke = SSKhp(SSKhpv(iBldStd).iPtrHP).eDicke
        End If
        ' The caller's csFehlerzeile is put back before returning, as in the other routines.
        csFehlerzeile = iFehlerzeileAlt
        Return eDicke
    End Function

End Module
