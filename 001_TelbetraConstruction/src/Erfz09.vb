' Resets global working arrays and counters by group and reads standard frame add-on profiles into
' a block's add-on profile list. Variableninit is the dispatcher: each flag character in its
' argument selects one group to clear, and some groups hand on to VariableninitStammdaten,
' Variableninit_Raster or VariableninitStatus. The usual reset step is to zero a counter,
' redimension its array to a minimal bound and pass it to Initialize.
' LESE_StandardRahmenZusatzprofile asks LESE_StandardRahmenZusatzprofile_Aufnehmen, element by
' element, whether profiles are needed and where they come from, then appends them. Each routine
' saves csFehlerzeile, sets its own code and puts the saved value back before it returns.
Imports Telbetra.Construction.Text
Imports Telbetra.Construction.Types

Public Module Erfz09
    Private Const klModul As Short = 6199
    Private Const klModulID As Integer = 6199000

''' <summary>
''' Appends the standard add-on profiles of each frame overview entry 0 to BS0z.bldueb onto
''' BS0bzprof and raises BS0z.bzprof by the number added. The same routine serves either block,
''' because the counter and both arrays are passed in by reference.
''' </summary>
Public Sub LESE_StandardRahmenZusatzprofile(ByRef piDurchlauf As Short, ByRef BS0z As Tzaehler, _
                                            ByRef BS0bzprof() As Tbldzusatzprofil, _
                                            ByRef BS0bldueb() As Tbldueberblick)
    ' Keeps the caller's error-line code so it can be put back at the end, and marks this routine
    ' as the active one meanwhile.
    Dim a As Integer = csFehlerzeile
    csFehlerzeile = 6199002
    Dim i, j, i0 As Short, bZpProf As Boolean, stemp As String = ""
    Dim iWinkelPtr As Short, iAnz As Short
    Dim ZProf() As Zusatzprofile

    bZpProf = True
    ' bZpProf chooses the source. True takes the wood path, which looks profiles up by system
    ' name. Aluminium, plastics or alu-plus material, or a second pass (piDurchlauf = 2), switches
    ' to the pointer-based path.
    If CSaftmerk.material.IsAluminumOrPlasticsOrAluPlus OrElse piDurchlauf = 2 Then
        bZpProf = False
    End If
    ' Index 0 is included. The helper treats element 0 differently from the others: it reads the
    ' current system from the global system index, not from the overview entry.
    For i = 0 To BS0z.bldueb
        ' The helper writes only one of its outputs: stemp on the wood path, iWinkelPtr otherwise.
        ' The other keeps whatever it held from an earlier iteration.
        If LESE_StandardRahmenZusatzprofile_Aufnehmen(bZpProf, i, stemp, iWinkelPtr, _
                                                      BS0z, BS0bzprof, BS0bldueb) Then
            ' ZProf is rebuilt for every element, so entries left over from the previous element
            ' cannot be read. The called routine fills ZProf from index 1 and returns the count in
            ' iAnz.
            ReDim ZProf(1)
            Initialize(ZProf)
            'Holz = Alu
            If bZpProf Then
                ' The wood source is addressed by the system name that the helper returned in
                ' stemp.
                Call STDH_ZusatzprofileSystem(stemp, iAnz, ZProf, False)
            Else
                ' The non-wood source is addressed by the system pointer that the helper returned
                ' in iWinkelPtr.
                Call STDK_ZusatzprofileAusSystem(1, iWinkelPtr, iAnz, ZProf)
            End If
            ' When iAnz is zero or negative, nothing is appended and the counter is left
            ' unchanged.
            If iAnz > 0 Then
                ' i0 is the old count, so the new entries fill slots i0+1 to i0+iAnz. Example:
                ' bzprof 3 and iAnz 2 give i0 = 3, bzprof = 5, an upper bound of 5 and new entries
                ' at 4 and 5.
                i0 = BS0z.bzprof
                BS0z.bzprof += iAnz
                ReDim Preserve BS0bzprof(BS0z.bzprof)
                Initialize(BS0bzprof)
                'Ab da ganze Block einfügen und fertig
                For j = 1 To iAnz
                    ' Every appended entry starts with flag character Chr(1). Source entries
                    ' marked "V" then also get ALLG_SetzeBit applied with 128.
                    BS0bzprof(i0 + j).sKz = Chr(1)
                    ' The element's four range bounds are copied into every entry. The helper
                    ' later compares exactly these four strings to see that an element already has
                    ' profiles.
                    BS0bzprof(i0 + j).sSebVon = BS0bldueb(i).sebvon
                    BS0bzprof(i0 + j).sSebBis = BS0bldueb(i).sebbis
                    BS0bzprof(i0 + j).sWebVon = BS0bldueb(i).webvon
                    BS0bzprof(i0 + j).sWebBis = BS0bldueb(i).webbis
                    If ZProf(j).sKz = "V" Then
                        Call ALLG_SetzeBit(BS0bzprof(i0 + j).sKz, 128, 1)
                    End If
                    ' iStdPtr links the entry to its standard profile record; on the wood path it
                    ' is also the index used to read the width.
                    BS0bzprof(i0 + j).iStdPtr = ZProf(j).iStdPtr
                    'AL Holz (genormt) hat nur eine Breite pro Std Zusatzprofil
                    If bZpProf Then
                        ' On the wood path the width always comes from slot 0 of the standard
                        ' record's eBreite, whatever the element.
                        BS0bzprof(i0 + j).eBreite = SSHzprof(BS0bzprof(i0 + j).iStdPtr).eBreite(0)
                        BS0bzprof(i0 + j).iLieferArt = CSaftmerk.iLieferArt(2)
                    Else
                        ' A delivery kind of zero or more from the source is kept. A negative
                        ' value falls back to the general default. Example: -1 becomes
                        ' CSaftmerk.iLieferArt(2), while 0 stays 0.
                        If ZProf(j).iLieferArt >= 0 Then
                            BS0bzprof(i0 + j).iLieferArt = ZProf(j).iLieferArt
                        Else
                            BS0bzprof(i0 + j).iLieferArt = CSaftmerk.iLieferArt(2)
                        End If
                    End If
                    BS0bzprof(i0 + j).sProfArt = ZProf(j).sProfArt
                    BS0bzprof(i0 + j).sFormel = ZProf(j).sFormel.ToString
                    BS0bzprof(i0 + j).sOnline = ZProf(j).sOnline
                    ' CByte narrows the position and angle values to a byte; a value outside 0 to
                    ' 255 raises an OverflowException here.
                    BS0bzprof(i0 + j).yLage = CByte(ZProf(j).yLage)
                    BS0bzprof(i0 + j).yWinkel = CByte(ZProf(j).yWinkel)
                    BS0bzprof(i0 + j).sEigenKey = ZProf(j).sEigenKey
                    BS0bzprof(i0 + j).iOperator = ZProf(j).iOperator
                    BS0bzprof(i0 + j).sEigenWert = ZProf(j).sEigenWert
                Next j
            End If
        End If
    Next i
    ' Puts back the error-line code saved on entry.
    csFehlerzeile = a
End Sub

''' <summary>
''' psKz is a set of flag characters, each tested on its own with InStr. Several groups can
''' therefore be reset in one call, and they always run in the order of the checks below, not in the
''' order of the characters in the string. The two-character test "11" only matches when two 1s
''' stand next to each other.
''' </summary>
Public Sub Variableninit(ByRef psKz As String)
    Dim a As Integer = csFehlerzeile
    csFehlerzeile = 6199004
    Dim i, j, k As Short, bHolzInit As Boolean, stemp As String = ""
    Dim PfCh(1) As Short
    Dim AWTab() As TROLLallgemein
    Dim JFAllgT() As TJFallgemein
    Dim FFAllgT() As TJFallgemein

    ' Group "1" clears the element-level data: the shared BS tables, then every block-1 and
    ' block-2 array with its counter object.
    If InStr(psKz, "1") > 0 Then
        giAnzHolzPfCh = 0
        ReDim giHolzPfCh(1)
        CSaftmerk.bldstatus(1) = Chr(15)
        CSaftmerk.bldstatus(2) = Chr(15)
        ' Groups 1, 2, 4 and 5 set bHolzInit, which decides whether VariableninitStatus runs after
        ' all groups are done.
        bHolzInit = True
        '------  Ggf. mit übertrage im Block initialisieren
        SSztyp = 0
        ' Each array gets upper bound 1 before Initialize. Code that indexes from 1 therefore
        ' always finds an element, even when the count is zero.
        ReDim SSeinzeltyp(1)
        Initialize(SSeinzeltyp)
        SSzprt = 0
        ReDim SSpreistab(1)
        Initialize(SSpreistab)
        SSzpc = 0
        ReDim SSprfcon(1)
        Initialize(SSprfcon)
        BSzurbld = 0
        ReDim BSurbld(1)
        Initialize(BSurbld)
        BSzbogen = 0
        ReDim BSbogen(1)
        Initialize(BSbogen)
        BSztext = 0
        ReDim BSbemerkung(1)
        Initialize(BSbemerkung)
        BSzfbank = 0
        ReDim BSfbank(1)
        Initialize(BSfbank)
        BSzsondprs = 0
        ReDim BSsondprs(1)
        Initialize(BSsondprs)
        BSzewdb = 0
        ReDim BSewdbsys(1)
        Initialize(BSewdbsys)
        ReDim BSfehlStulp(1)
        Initialize(BSfehlStulp)
        ' Only element 1 of BSstpz gets a new counter object; later code, such as group "E", reads
        ' BSstpz(1).
        BSstpz(1) = New TSTPzaehler
        ReDim BSteiltpf(1)
        Initialize(BSteiltpf)
        ReDim BSpfaustlg(1)
        Initialize(BSpfaustlg)
        ReDim BSteiltbl(1)
        Initialize(BSteiltbl)
        ReDim BSblaustlg(1)
        Initialize(BSblaustlg)
        ReDim BSwg(1)
        Initialize(BSwg)
        ReDim BSwvB(1)
        Initialize(BSwvB)
        ReDim BSwvP(1)
        Initialize(BSwvP)
        ReDim BSanlfIdxBld(1)
        Initialize(BSanlfIdxBld)
        ReDim BSanlfBld(1)
        Initialize(BSanlfBld)
        ReDim BSanlfIdxPf(1)
        Initialize(BSanlfIdxPf)
        ReDim BSAnlfPf(1)
        Initialize(BSAnlfPf)
        ReDim BSanlBldfeld(1)
        Initialize(BSanlBldfeld)
        ReDim BSanlPfosten(1)
        Initialize(BSanlPfosten)
        'BLOCK 1
        BS1z = New Tzaehler
        ' BS1z is replaced first, so any count it held no longer describes the arrays that are
        ' cleared below.
        ReDim BS1elemupd(1)
        Initialize(BS1elemupd)
        ReDim BS1bldupd(1)
        Initialize(BS1bldupd)
        ReDim BS1pfupd(1)
        Initialize(BS1pfupd)
        ReDim BS1zwbld(1)
        Initialize(BS1zwbld)
        ReDim BS1bldueb(1)
        Initialize(BS1bldueb)
        ReDim BS1bld(1)
        Initialize(BS1bld)
        ReDim BS1iverb(1)
        Initialize(BS1iverb)
        ReDim BS1averb(1)
        Initialize(BS1averb)
        ReDim BS1akverb(1)
        Initialize(BS1akverb)
        ReDim BS1zverb(1)
        Initialize(BS1zverb)
        ReDim BS1zkverb(1)
        Initialize(BS1zkverb)
        ReDim BS1zwnb(1)
        Initialize(BS1zwnb)
        ReDim BS1pmbld(1)
        Initialize(BS1pmbld)
        ReDim BS1pmff(1)
        Initialize(BS1pmff)
        ReDim BS1plbld(1)
        Initialize(BS1plbld)
        ReDim BS1bnbld(1)
        Initialize(BS1bnbld)
        ' BS1aufdf is redimensioned without an Initialize call, so its elements keep the default
        ' values ReDim gives them.
        ReDim BS1aufdf(1)
        ReDim BS1aufd(1)
        Initialize(BS1aufd)
        ReDim BS1zusaufd(1)
        Initialize(BS1zusaufd)
        ReDim BS1kpmaufd(1)
        Initialize(BS1kpmaufd)
        ReDim BS1aufdgehr(1)
        Initialize(BS1aufdgehr)
        ReDim BS1pfueb(1)
        Initialize(BS1pfueb)
        ReDim BS1pfteil(1)
        Initialize(BS1pfteil)
        ReDim BS1pfdat(1)
        Initialize(BS1pfdat)
        ReDim BS1prs(1)
        Initialize(BS1prs)
        ReDim BS1bzprof(1)
        Initialize(BS1bzprof)
        ReDim BS1zpIdx(1)
        Initialize(BS1zpIdx)
        ReDim BS1zpProf(1)
        Initialize(BS1zpProf)
        ReDim BS1AnlfIdxBld(1)
        Initialize(BS1AnlfIdxBld)
        ReDim BS1AnlfBld(1)
        Initialize(BS1AnlfBld)
        ReDim BS1ohneAV(1)
        Initialize(BS1ohneAV)
        ReDim BSspr(1)
        Initialize(BSspr)
        ReDim BSsprbenutzer(1)
        Initialize(BSsprbenutzer)
        ReDim BSsprfeld(1)
        Initialize(BSsprfeld)
        ReDim BSsprfeldseite(1)
        Initialize(BSsprfeldseite)
        ReDim BSvssprfeld(1)
        Initialize(BSvssprfeld)
        ReDim BSvssprfeldseite(1)
        Initialize(BSvssprfeldseite)
        ReDim HSsprfeld(1)
        Initialize(HSsprfeld)
        ReDim HSsprfeldseite(1)
        Initialize(HSsprfeldseite)
        ReDim HSspr(1)
        Initialize(HSspr)
        ReDim BSfuellobj(1)
        ReDim BSfuellflg(1)
        ReDim BSfuellitem(1)
        ReDim BSfuellskz(1)
        Initialize(BSfuellobj)
        Initialize(BSfuellflg)
        Initialize(BSfuellitem)
        Initialize(BSfuellskz)
        'z. Zt. JPG's groß in die RAM-übertragung nehmen - 07.02.2000
        If InStr(psKz, "p") <= 0 Then
            ReDim BSjpg(1)
        End If
        ReDim BSglasupd(1)
        Initialize(BSglasupd)
        ReDim BSglas(1)
        Initialize(BSglas)
        ReDim BSglasK3Tec(1)
        Initialize(BSglasK3Tec)
        ReDim BSglasseite(1)
        ReDim BSglasleiste(1)
        ReDim BSgllupd(1)
        Initialize(BSglasseite)
        Initialize(BSglasleiste)
        Initialize(BSgllupd)
        ReDim BSgllfeld(1)
        ReDim BSgllfelds(1)
        ReDim BSgllfeldsteil(1)
        Initialize(BSgllfeld)
        Initialize(BSgllfelds)
        Initialize(BSgllfeldsteil)
        ReDim BSanlGebGll(1)
        Initialize(BSanlGebGll)
        '! 07.11.01 Im Rahmenmodus auch Stammdatenvera.; beim Löschen checken
        If InStr(psKz, "@") = 0 Then
            ReDim BSfuellbeleg(giAnzStdGlasArten)
            ReDim BSfuellDaten(giAnzStdGlasArten)
            Initialize(BSfuellDaten)
        End If
        ' The roller-shutter change marker is cleared here and again in group "4".
        CSaftmerk.bRolladenAenderung = 0
        BSrollz(1) = New TROLLzaehler
        ReDim BSrollber(1), BSrollpf(1), BSrollansU(1), BSrollansO(1), BSrollsonst(1)
        ReDim BSrollprof(1)
        Initialize(BSrollber)
        Initialize(BSrollpf)
        Initialize(BSrollsonst)
        Initialize(BSrollansU)
        Initialize(BSrollansO)
        Initialize(BSrollprof)
        ' Temporaries that carry settings across the rebuild of the roller and sliding tables.
        ' AWTab holds BSrollallg(1), JFAllgT holds BSallgF(0) and FFAllgT holds BSallgJ(0). Each
        ' is later written back into the table it came from, so the pairing must be kept if this
        ' is changed.
        ReDim AWTab(1) : Initialize(AWTab)
        ReDim JFAllgT(0) : Initialize(JFAllgT)
        ReDim FFAllgT(0) : Initialize(FFAllgT)
        ' The old values are only read under "11", before the arrays are redimensioned; after the
        ' ReDim they are gone.
        If InStr(psKz, "11") > 0 Then
            AWTab(1) = BSrollallg(1)
            JFAllgT(0) = BSallgF(0)
            FFAllgT(0) = BSallgJ(0)
        End If
        ReDim BSrollallg(1)
        Initialize(BSrollallg)
        ' Under "11" only the listed fields survive. Every other field of BSrollallg(1) keeps what
        ' Initialize gave it.
        If InStr(psKz, "11") > 0 Then
            BSrollallg(1).iPtrKastenSystem = AWTab(1).iPtrKastenSystem
            BSrollallg(1).iPtrKasten = AWTab(1).iPtrKasten
            BSrollallg(1).iPtrPanzerSystem = AWTab(1).iPtrPanzerSystem
            BSrollallg(1).iPtrBedienSystem = AWTab(1).iPtrBedienSystem
            BSrollallg(1).iBedienSeite = AWTab(1).iBedienSeite
            BSrollallg(1).eGurthoehe = AWTab(1).eGurthoehe
            BSrollallg(1).eKastenKorr(1) = AWTab(1).eKastenKorr(1)
            BSrollallg(1).eKastenKorr(2) = AWTab(1).eKastenKorr(2)
            BSrollallg(1).sKastenBezug = AWTab(1).sKastenBezug
        End If
        ReDim BSrollBedien(1)
        Initialize(BSrollBedien)
        ReDim BSrollid(1)
        Initialize(BSrollid)
        ' BSrollsonder gets upper bound 4, not 1 like its neighbours.
        ReDim BSrollsonder(4)
        Initialize(BSrollsonder)
        ' BSallgJ and BSallgF are indexed from 0 and sized to bound 0, unlike most tables here.
        ReDim BSallgJ(0)
        Initialize(BSallgJ)
        ' Puts back the selected fields of BSallgJ(0) from FFAllgT, which was filled from BSallgJ
        ' before the ReDim.
        If InStr(psKz, "11") > 0 Then
            BSallgJ(0).iSys = FFAllgT(0).iSys
            BSallgJ(0).iSysAusf = FFAllgT(0).iSysAusf
            BSallgJ(0).iBedArt = FFAllgT(0).iBedArt
            BSallgJ(0).iBedSeite = FFAllgT(0).iBedSeite
            BSallgJ(0).iAusfLamGew = FFAllgT(0).iAusfLamGew
            BSallgJ(0).iAusfSch = FFAllgT(0).iAusfSch
            BSallgJ(0).iEin = FFAllgT(0).iEin
        End If
        ReDim BSbereichJ(1)
        Initialize(BSbereichJ)
        ReDim BSeinJ(1)
        Initialize(BSeinJ)
        ReDim BSallgF(0)
        Initialize(BSallgF)
        ' Puts back the selected fields of BSallgF(0) from JFAllgT, which was filled from BSallgF
        ' before the ReDim.
        If InStr(psKz, "11") > 0 Then
            BSallgF(0).iSys = JFAllgT(0).iSys
            BSallgF(0).iSysAusf = JFAllgT(0).iSysAusf
            BSallgF(0).iBedArt = JFAllgT(0).iBedArt
            BSallgF(0).iBedSeite = JFAllgT(0).iBedSeite
            BSallgF(0).iAusfLamGew = JFAllgT(0).iAusfLamGew
            BSallgF(0).iAusfSch = JFAllgT(0).iAusfSch
            BSallgF(0).iEin = JFAllgT(0).iEin
        End If
        ReDim BSbereichF(1)
        Initialize(BSbereichF)
        ReDim BSeinF(1)
        Initialize(BSeinF)
        ' Block 2 is cleared the same way as block 1, whatever the material.
        BS2z = New Tzaehler
        ReDim BS2elemupd(1)
        Initialize(BS2elemupd)
        ReDim BS2bldupd(1)
        Initialize(BS2bldupd)
        ReDim BS2pfupd(1)
        Initialize(BS2pfupd)
        ReDim BS2zwbld(1)
        Initialize(BS2zwbld)
        ReDim BS2bldueb(1)
        Initialize(BS2bldueb)
        ReDim BS2bld(1)
        Initialize(BS2bld)
        ReDim BS2aufdf(1)
        ReDim BS2aufd(1)
        Initialize(BS2aufd)
        ReDim BS2zusaufd(1)
        Initialize(BS2zusaufd)
        ReDim BS2kpmaufd(1)
        Initialize(BS2kpmaufd)
        ReDim BS2aufdgehr(1)
        Initialize(BS2aufdgehr)
        ReDim BS2pfueb(1)
        Initialize(BS2pfueb)
        ReDim BS2pfteil(1)
        Initialize(BS2pfteil)
        ReDim BS2pfdat(1)
        Initialize(BS2pfdat)
        ReDim BS2prs(1)
        Initialize(BS2prs)
        ReDim BS2zwnb(1)
        Initialize(BS2zwnb)
        ReDim BS2pmbld(1)
        Initialize(BS2pmbld)
        ReDim BS2pmff(1)
        Initialize(BS2pmff)
        ReDim BS2plbld(1)
        Initialize(BS2plbld)
        ReDim BS2bnbld(1)
        Initialize(BS2bnbld)
        ReDim BS2averb(1)
        Initialize(BS2averb)
        ReDim BS2iverb(1)
        Initialize(BS2iverb)
        ReDim BS2akverb(1)
        Initialize(BS2akverb)
        ReDim BS2zverb(1)
        Initialize(BS2zverb)
        ReDim BS2zkverb(1)
        Initialize(BS2zkverb)
        ReDim BS2bzprof(1)
        Initialize(BS2bzprof)
        ReDim BS2zpIdx(1)
        Initialize(BS2zpIdx)
        ReDim BS2zpProf(1)
        Initialize(BS2zpProf)
        ReDim BS2AnlfIdxBld(1)
        Initialize(BS2AnlfIdxBld)
        ReDim BS2AnlfBld(1)
        Initialize(BS2AnlfBld)
        ReDim BS2ohneAV(1)
        Initialize(BS2ohneAV)
    End If

    ' Group "2" clears the field-level data. j and k keep the model index and fill count, because
    ' BSz is replaced by a new counter object below.
    If InStr(psKz, "2") > 0 Then
        bHolzInit = True
        j = BSz.iModell
        k = BSz.fuell
        ' Mini-Glas: Bei psKz On-Line-Rahmen mit JPG
        ' nur den Teil neu rauschreiben, der nicht auf lizensierung aufsetzt      '
        ' -> ist eine evtl. vorhandene lizensierung im JPG nicht mit im Satz   
        If InStr(psKz, "p") <= 0 Then
            ' Without "p" the counter is replaced outright; with "p" the current iJpg value is
            ' carried over into the new counter.
            BSz = New Tgzaehler
        Else
            i = BSz.iJpg
            BSz = New Tgzaehler
            BSz.iJpg = i
        End If
        ' The model index stays at least 1. Example: an old value of 0 becomes 1, and an old value
        ' of 3 stays 3.
        If j > 0 Then
            BSz.iModell = j
        Else
            BSz.iModell = 1
        End If
        ' When any fill entries existed before, the count is set to giAnzStdGlasArten rather than
        ' back to the old value. Example: k = 5 gives BSz.fuell = giAnzStdGlasArten.
        If k > 0 Then BSz.fuell = CShort(giAnzStdGlasArten)
        ReDim BSprfch(1)
        Initialize(BSprfch)
        ReDim gtEaDi(1)
        Initialize(gtEaDi)
        ReDim BSdichtvarBG(1)
        Initialize(BSdichtvarBG)
        ReDim BSdichtEABG(1)
        Initialize(BSdichtEABG)
        ReDim BSredGlas(1)
        Initialize(BSredGlas)
        ReDim BSredFlg(1)
        Initialize(BSredFlg)
        ReDim BSvarupd(1)
        Initialize(BSvarupd)
        ReDim BSbldfeld(1)
        Initialize(BSbldfeld)
        ReDim BSbldeinlgehr(1)
        Initialize(BSbldeinlgehr)
        ' With "p", BSfeldupd is kept as it is, just like iJpg above.
        If InStr(psKz, "p") <= 0 Then
            ReDim BSfeldupd(1)
            Initialize(BSfeldupd)
        End If
        ReDim BSfeldueb(1)
        Initialize(BSfeldueb)
        ReDim BSbeschlag(1)
        Initialize(BSbeschlag)
        ReDim BSbesparam(1)
        Initialize(BSbesparam)
        ReDim BSurfelds(1)
        Initialize(BSurfelds)
        ReDim BSvbIdx(1)
        Initialize(BSvbIdx)
        ReDim BSvbDaten(1)
        Initialize(BSvbDaten)
        ReDim BSvbGehr(1)
        Initialize(BSvbGehr)
        ReDim BSvbPtr(1)
        Initialize(BSvbPtr)
        ReDim BSvbListe(1)
        Initialize(BSvbListe)
        ReDim BSvbZumSet(1)
        Initialize(BSvbZumSet)
        ReDim BSvstprof(1)
        Initialize(BSvstprof)
        ReDim BSsprteinl(1)
        Initialize(BSsprteinl)
        ReDim BSeinlER(0)
        Initialize(BSeinlER)
        ReDim BSflgER(0)
        Initialize(BSflgER)
        '--- RÜ-Array für          BS1f
        BS1fz = New Tfzaehler
        ' The field arrays of block 1 follow their new counter object BS1fz.
        ReDim BS1bldfelds(1)
        Initialize(BS1bldfelds)
        ReDim BS1bldfeldsteil(1)
        Initialize(BS1bldfeldsteil)
        ReDim BS1felds(1)
        Initialize(BS1felds)
        ReDim BS1feldsupd(1)
        Initialize(BS1feldsupd)
        ReDim BS1einlf(1)
        ReDim BS1einl(1)
        Initialize(BS1einl)
        ReDim BS1einlgehr(1)
        Initialize(BS1einlgehr)
        ReDim BS1fzprof(1)
        Initialize(BS1fzprof)
        ReDim BS1zuseinl(1)
        Initialize(BS1zuseinl)
        ReDim BS1sprmeinl(1)
        Initialize(BS1sprmeinl)
        '--- RÜ-Array für          BS2f
        BS2fz = New Tfzaehler
        ' The field arrays of block 2 follow their new counter object BS2fz.
        ReDim BS2bldfelds(1)
        Initialize(BS2bldfelds)
        ReDim BS2bldfeldsteil(1)
        Initialize(BS2bldfeldsteil)
        ReDim BS2felds(1)
        Initialize(BS2felds)
        ReDim BS2feldsupd(1)
        Initialize(BS2feldsupd)
        ReDim BS2einlf(1)
        ReDim BS2einl(1)
        Initialize(BS2einl)
        ReDim BS2einlgehr(1)
        Initialize(BS2einlgehr)
        ReDim BS2fzprof(1)
        Initialize(BS2fzprof)
        ReDim BS2zuseinl(1)
        Initialize(BS2zuseinl)
        ReDim BS2sprmeinl(1)
        Initialize(BS2sprmeinl)
    End If

    If InStr(psKz, "3") > 0 Then
        ReDim BSmodell(1)
        Initialize(BSmodell)
        ' Group "3" also clears the master data, which is grouped by the flags in gtVerglGrdDat
        ' and by the material.
        Call VariableninitStammdaten(0)
    End If

    ' Group "4" clears the coupling data of both blocks, each with a new counter object.
    If InStr(psKz, "4") > 0 Then
        CSaftmerk.bRolladenAenderung = 0
        bHolzInit = True
        BS1kz = New Tkpzaehler
        ReDim BS1koppueb(1)
        Initialize(BS1koppueb)
        ReDim BS1koppteil(1)
        Initialize(BS1koppteil)
        ReDim BS1koppkoord(1)
        Initialize(BS1koppkoord)
        ReDim BS1koppfeld(1)
        Initialize(BS1koppfeld)
        ReDim BS1koppkopie(1)
        Initialize(BS1koppkopie)
        ReDim BS1kopprep(1)
        Initialize(BS1kopprep)
        BS2kz = New Tkpzaehler
        ReDim BS2koppueb(1)
        Initialize(BS2koppueb)
        ReDim BS2koppteil(1)
        Initialize(BS2koppteil)
        ReDim BS2koppkoord(1)
        Initialize(BS2koppkoord)
        ReDim BS2koppfeld(1)
        Initialize(BS2koppfeld)
        ReDim BS2koppkopie(1)
        Initialize(BS2koppkopie)
        ReDim BS2kopprep(1)
        Initialize(BS2kopprep)
    End If

    ' Group "5" clears the identification tables under a new BSiz counter.
    If InStr(psKz, "5") > 0 Then
        bHolzInit = True
        BSiz = New Tidzaehler
        ReDim BSidbp(1)
        Initialize(BSidbp)
        ReDim BSidpp(1)
        Initialize(BSidpp)
        ReDim BSidps(1)
        Initialize(BSidps)
        ReDim BSidpe(1)
        Initialize(BSidpe)
    End If

    ' Group "6" zeroes each drawing count together with its table, so that loops bounded by those
    ' counts read nothing stale.
    If InStr(psKz, "6") > 0 Then
        anzmal = 0
        ReDim mal(1)
        Initialize(mal)
        btz = 0
        ReDim bldraster(1)
        Initialize(bldraster)
        CSanzu = 0
        ReDim vbldrutab(1)
        Initialize(vbldrutab)
        CSanzl = 0
        ReDim vlutab(1)
        Initialize(vlutab)
        CSanzk = 0
        ReDim kantetab(1)
        Initialize(kantetab)
        CSanzw = 0
        ReDim winktab(1)
        Initialize(winktab)
        CSanzb = 0
        ReDim bogentab(1)
        Initialize(bogentab)
    End If

    ' Group "7" zeroes anzprs. A "D" in the same call therefore finds no entries to loop over.
    If InStr(psKz, "7") > 0 Then
        CSanzpfo = 0
        CSanzrie = 0
        anzprs = 0
        anzeck = 0
        ReDim prstab(1)
        Initialize(prstab)
        ReDim eckentab(1)
        Initialize(eckentab)
    End If

    ' Group "8" clears the per-level tables and applies ALLG_SetzeBit to vstatus with 8 and 0.
    If InStr(psKz, "8") > 0 Then
        CSanzpu = 0
        CSanzru = 0
        CSanzschr = 0
        CSanzseb = 0
        CSanzweb = 0
        CSanzteb = 0
        ReDim vputab(1)
        Initialize(vputab)
        ReDim vrutab(1)
        Initialize(vrutab)
        ReDim vsutab(1)
        Initialize(vsutab)
        ReDim ebenes(1)
        Initialize(ebenes)
        ReDim ebenew(1)
        Initialize(ebenew)
        ReDim ebenet(1)
        Initialize(ebenet)
        Call ALLG_SetzeBit(CSaftmerk.vstatus, 8, 0)
    End If

    ' Group "9" zeroes the four level values and applies ALLG_SetzeBit to vstatus with 6 and 0.
    If InStr(psKz, "9") > 0 Then
        CSaftmerk.tw = 0 : CSaftmerk.ts = 0
        CSaftmerk.webene = 0 : CSaftmerk.sebene = 0
        Call ALLG_SetzeBit(CSaftmerk.vstatus, 6, 0)
    End If
    ' "*" changes two status characters through ALLG_SetzeBit: vstatus with 63 and 0, merkmal6
    ' with 64 and 1.
    If InStr(psKz, "*") > 0 Then
        Call ALLG_SetzeBit(CSaftmerk.vstatus, 63, 0)
        Call ALLG_SetzeBit(CSaftmerk.merkmal6, 64, 1)
    End If

    If InStr(psKz, "A") > 0 Then
        Call ALLG_SetzeBit(CSaftmerk.gstatus, 12, 0)
    End If

    If InStr(psKz, "B") > 0 Then
        Call ALLG_SetzeBit(CSaftmerk.gstatus, 16, 0)
    End If

    If InStr(psKz, "C") > 0 Then
        Call ALLG_SetzeBit(CSaftmerk.gstatus, 32, 0)
    End If

    ' "D" resets the coupling marks of entries 1 to anzprs and keeps the rest of each entry. If
    ' "7" was also given, anzprs is already 0 and this loop does nothing.
    If InStr(psKz, "D") > 0 Then
        For i = 1 To anzprs
            prstab(i).koppl(1) = "0"
            prstab(i).koppl(2) = "0"
            Call ALLG_SetzeBit(prstab(i).ident, 40, 0)
            prstab(i).kpsys(1) = " "
            prstab(i).kpsys(2) = " "
        Next i
    End If

    ' "E" or "F": stemp collects the type characters whose entries are dropped from the update
    ' lists. "B" is always in it, and "E" adds "PKTGLQ".
    If InStr(psKz, "E") > 0 Or InStr(psKz, "F") > 0 Then
        stemp = "B"
        If InStr(psKz, "E") > 0 Then
            giAnzHolzPfCh = 0
            ReDim giHolzPfCh(1)
            ReDim PfCh(1)
            ' PfCh is redimensioned before each branch so PRF_Loeschen gets a fresh array. "E"
            ' also resets the wood count array and BSstpz(1).iAnzTpf.
            Call PRF_Loeschen(10, 0, PfCh, 0)
            Call PRF_Loeschen(10, 0, PfCh, 1)
            stemp &= "PKTGLQ"
            BSstpz(1).iAnzTpf = 0
        Else
            ReDim PfCh(1)
            Call PRF_Loeschen(11, 0, PfCh, 0)
            Call PRF_Loeschen(12, 0, PfCh, 0)
            Call PRF_Loeschen(11, 0, PfCh, 1)
        End If
        ' With "X" the deletions above still happen, but the update lists are not compacted.
        If InStr(psKz, "X") = 0 Then
            '-------------- Block 1-----------------
            j = 0 : k = BS1z.rahmupd
            ' The list is compacted in place. Kept entries are cloned down to the front in their
            ' original order; since j never runs ahead of i, no unread entry is overwritten.
            ' Example under "F" with types B, P, X, B: P and X remain and rahmupd becomes 2. Slots
            ' above the new count keep old entries but lie outside it.
            For i = 1 To k
                If InStr(stemp, CStr(BS1bldupd(i).typ)) = 0 Then
                    j += 1
                    BS1bldupd(j) = BS1bldupd(i).Clone
                End If
            Next i
            BS1z.rahmupd = j
            ' Block 2's update list is only compacted for wood-aluminium material.
            If CSaftmerk.material.IsWoodAluminum Then
                '-------------- Block 2-----------------
                j = 0 : k = BS2z.rahmupd
                For i = 1 To k
                    If InStr(stemp, CStr(BS2bldupd(i).typ)) = 0 Then
                        j += 1
                        BS2bldupd(j) = BS2bldupd(i).Clone
                    End If
                Next i
                BS2z.rahmupd = j
            End If
        End If
    End If

    ' "G" zeroes every glazing-bar count in BSz together with its array, so each count and its
    ' array go back to empty as a pair.
    If InStr(psKz, "G") > 0 Then
        BSz.sprueb = 0 : ReDim BSsprfeld(1) : Initialize(BSsprfeld)
        BSz.sprfeld = 0 : ReDim BSsprfeldseite(1) : Initialize(BSsprfeldseite)
        BSz.sprosse = 0 : ReDim BSspr(1) : Initialize(BSspr)
        BSz.hsprueb = 0 : ReDim HSsprfeld(1) : Initialize(HSsprfeld)
        BSz.hsprfeld = 0 : ReDim HSsprfeldseite(1) : Initialize(HSsprfeldseite)
        BSz.Hsprosse = 0 : ReDim HSspr(1) : Initialize(HSspr)
        BSz.sprben = 0 : ReDim BSsprbenutzer(1) : Initialize(BSsprbenutzer)
        BSz.vssprueb = 0 : ReDim BSvssprfeld(1) : Initialize(BSvssprfeld)
        BSz.vssprfeld = 0 : ReDim BSvssprfeldseite(1) : Initialize(BSvssprfeldseite)
        BSz.iSprUmr = 0 : ReDim gtSprUmr(1) : Initialize(gtSprUmr)
    End If

    ' "H" clears kzstulp on each field update entry up to BSz.feldueb and empties the variant
    ' update list.
    If InStr(psKz, "H") > 0 Then
        For i = 1 To BSz.feldueb : BSfeldupd(i).kzstulp = Chr(0) : Next i
        BSz.iVarUpd = 0 : ReDim BSvarupd(1) : Initialize(BSvarupd)
    End If

    ' "J" resets the system, pointer and surcharge fields on each field update entry, and clears
    ' the stored pointer and width of block 1's field sides.
    If InStr(psKz, "J") > 0 Then
        For i = 1 To BSz.feldueb
            BSfeldupd(i).sysptr(1) = 0 : BSfeldupd(i).bptr = 0 : BSfeldupd(i).etptr = 0
            BSfeldupd(i).iPrfCon = 0 : BSfeldupd(i).sAufschlag = "" : BSfeldupd(i).sModusAuf = Chr(0)
        Next i
        BS1fz.feldsupd = 0 : ReDim BS1feldsupd(1) : Initialize(BS1feldsupd)
        For j = 1 To BS1fz.fseite
            BS1felds(j).stdptr = 0 : BS1felds(j).breite = 0.0
        Next j
    End If

    ' "K" empties the insert and field add-on profile tables of block 1, and of block 2 only for
    ' wood-aluminium.
    If InStr(psKz, "K") > 0 Then
        BS1fz.feldsupd = 0 : ReDim BS1feldsupd(1) : Initialize(BS1feldsupd)
        BS1fz.einlf = 0 : ReDim BS1einlf(1)
        BS1fz.einl = 0 : ReDim BS1einl(1) : Initialize(BS1einl)
        BS1fz.fzprof = 0 : ReDim BS1fzprof(1) : Initialize(BS1fzprof)
        If CSaftmerk.material.IsWoodAluminum Then
            BS2fz.feldsupd = 0 : ReDim BS2feldsupd(1) : Initialize(BS2feldsupd)
            BS2fz.einlf = 0 : ReDim BS2einlf(1)
            BS2fz.einl = 0 : ReDim BS2einl(1) : Initialize(BS2einl)
            BS2fz.fzprof = 0 : ReDim BS2fzprof(1) : Initialize(BS2fzprof)
        End If
    End If

    ' "M" marks every mode entry up to BSkbz.iModus as default. If "3" ran earlier in the same
    ' call, that count was kept when BSkbz was replaced.
    If InStr(psKz, "M") > 0 Then
        For i = 1 To BSkbz.iModus : BSfmodus(i).bDefault = True : Next i
    End If
    ' "-" recomputes the grid positions.
    If InStr(psKz, "-") > 0 Then Call Variableninit_Raster()

    ' Runs after all groups so that it sees the final state. It is skipped when
    ' gbAuswertungAusErfassungDirectCall is set.
    If bHolzInit And Not gbAuswertungAusErfassungDirectCall Then Call VariableninitStatus(-1)
    ' "N" removes add-on profile index entries of kinds 3 and 6 to 22, from block 1 and, for
    ' wood-aluminium, also from block 2.
    If InStr(psKz, "N") > 0 Then
        For i = 1 To BS1z.iZpIdx
            If BS1zpIdx(i).bBelegt Then
                Select Case BS1zpIdx(i).iWas
                    Case 3, 6 To 22
                        ' The loop index is copied into j before the call, so anything
                        ' ZPPR_Loeschen does to its first argument cannot move i.
                        j = i : Call ZPPR_Loeschen(j, BS1zpIdx, BS1zpProf)
                End Select
            End If
        Next i
        If CSaftmerk.material.IsWoodAluminum Then
            For i = 1 To BS2z.iZpIdx
                If BS2zpIdx(i).bBelegt Then
                    Select Case BS2zpIdx(i).iWas
                        Case 3, 6 To 22
                            j = i : Call ZPPR_Loeschen(j, BS2zpIdx, BS2zpProf)
                    End Select
                End If
            Next i
        End If
    End If

    csFehlerzeile = a
End Sub

''' <summary>
''' Fills an 11 by 11 grid of positions. Slot 0 grows with i from 50, slot 1 grows with j from 30,
''' both in steps of giRasterAbstand. Example: with spacing 20, raster(2, 3) holds 90 and 90.
''' </summary>
Public Sub Variableninit_Raster()
    Dim a As Integer = csFehlerzeile
    csFehlerzeile = 6199006
    Dim i, j As Short

    For i = 0 To 10
        For j = 0 To 10
            raster(i, j, 0) = 50 + (giRasterAbstand * i)
            raster(i, j, 1) = 30 + (giRasterAbstand * j)
        Next j
    Next i

    csFehlerzeile = a
End Sub

''' <summary>
''' Clears master data tables. Which groups are cleared depends on the material and on the indexed
''' flags in gtVerglGrdDat.bStammdatenInitialisieren. The sliding and folding system tables, the
''' mode tables and SSvent are cleared on every call.
''' </summary>
Public Sub VariableninitStammdaten(ByRef piDummy As Short)
    Dim a As Integer = csFehlerzeile
    csFehlerzeile = 6199008
    Dim i, j, d, h, bef, l, n As Short

    SSzvent = 0 : ReDim SSvent(0)
    Initialize(SSvent)

    ' Wood and wood-aluminium tables. Flags 1 and 2 each control their own share of them, and flag
    ' 4 controls the edge tables.
    If CSaftmerk.material.IsWoodOrWoodAluminum Then
        With gtZaeAuswTab(1)
            .iProfil = 0
        End With
        ReDim gtProfilSeite(0)
        Initialize(gtProfilSeite)
        ' The comparison tables are cleared when either flag 1 or flag 2 is set; flag 2 alone also
        ' clears the bead, seal, sealing and stop tables.
        If gtVerglGrdDat.bStammdatenInitialisieren(1) Or gtVerglGrdDat.bStammdatenInitialisieren(2) Then
            With gtZaeAuswTab(1)
                .iVglTab = 0
            End With
            ReDim gtVergl(0)
            Initialize(gtVergl)
            With gtZaeAuswTab(1)
                .iVglDat = 0
            End With
            ReDim gtVerglDaten(0)
            Initialize(gtVerglDaten)
        End If
        If gtVerglGrdDat.bStammdatenInitialisieren(2) Then
            With gtZaeAuswTab(1)
                .iGlasl = 0
            End With
            ReDim gtGlasLeiste(0)
            Initialize(gtGlasLeiste)
            With gtZaeAuswTab(1)
                .iDicht = 0
            End With
            ReDim gtDichtInfo(0)
            Initialize(gtDichtInfo)
            With gtZaeAuswTab(1)
                .iVersieg = 0
            End With
            ReDim gtVersieg(0)
            Initialize(gtVersieg)
            With gtZaeAuswTab(1)
                .iVorlege = 0
            End With
            ReDim gtVorlege(0)
            Initialize(gtVorlege)
        End If

        ' These system and variant tables are cleared whenever the material is wood or
        ' wood-aluminium, whatever the flags.
        ReDim gsZulSysA(0)
        Initialize(gsZulSysA, "")
        ReDim gsZulSysB(0)
        Initialize(gsZulSysB, "")
        ReDim gtVarFa(0)
        Initialize(gtVarFa)
        ReDim gtVarFaBi(0)
        Initialize(gtVarFaBi)
        ReDim gtVarFaBiFw(0)
        Initialize(gtVarFaBiFw)
        ReDim gtVarBi(0)
        Initialize(gtVarBi)
        ReDim gtVarBiFw(0)
        Initialize(gtVarBiFw)
        ReDim gtVarBldEinl(0)
        Initialize(gtVarBldEinl)
        ReDim gtVarBldEinlFw(0)
        Initialize(gtVarBldEinlFw)
        ReDim gtZulSysI(0)
        Initialize(gtZulSysI)
        ReDim gtVarFi(0)
        Initialize(gtVarFi)

        ReDim gtVarEinlI(0)
        Initialize(gtVarEinlI)

        ' Under flag 1 SSHz is replaced, but the counts of tables this branch does not clear are
        ' copied over from a clone. wisch, iNFvar, stulp, iGH and iST belong to flag 2, the iKant
        ' counts to flag 4, and iFarbeAlu, iRS and zprof to VariableninitStammGrunddaten. Each
        ' count therefore stays matched with its array until that array's own reset runs.
        If gtVerglGrdDat.bStammdatenInitialisieren(1) Then
            Dim hhtemp As New THSzaehler
            hhtemp = SSHz.Clone()
            SSHz = New THSzaehler
            SSHz.wisch = hhtemp.wisch
            SSHz.iNFvar = hhtemp.iNFvar
            SSHz.stulp = hhtemp.stulp
            SSHz.iGH = hhtemp.iGH
            SSHz.iST = hhtemp.iST
            SSHz.iKantD = hhtemp.iKantD
            SSHz.iKantK = hhtemp.iKantK
            SSHz.iKantT = hhtemp.iKantT
            SSHz.iKantL = hhtemp.iKantL
            SSHz.iFarbeAlu = hhtemp.iFarbeAlu
            SSHz.iRS = hhtemp.iRS
            SSHz.zprof = hhtemp.zprof
            ' ReDim Preserve to bound 0 keeps element 0 of SSHzusQS, unlike the plain ReDim calls
            ' around it.
            ReDim Preserve SSHzusQS(0)
            Initialize(SSHzusQS)
            ReDim SSHblds(0)
            Initialize(SSHblds)
            ReDim SSHflgs(0)
            Initialize(SSHflgs)
            ReDim SSHvssys(0)
            Initialize(SSHvssys)
            ReDim SSHsprvar(0)
            Initialize(SSHsprvar)
            ReDim SSHserflg(0)
            Initialize(SSHserflg)
            ReDim SSHservar(0)
            Initialize(SSHservar)
            ReDim SSHeinls(0)
            Initialize(SSHeinls)
            ReDim SSHevsys(0)
            Initialize(SSHevsys)
            ReDim SSHbldq(0)
            Initialize(SSHbldq)
            ReDim SSHaufd(0)
            Initialize(SSHaufd)
            ReDim SSHevq(0)
            Initialize(SSHevq)
            ReDim SSHflgq(0)
            Initialize(SSHflgq)
            ReDim SSHsteg(0)
            Initialize(SSHsteg)
            ReDim SSHsprq(0)
            Initialize(SSHsprq)
            ReDim SSHsprgq(0)
            Initialize(SSHsprgq)
            ReDim SSHsprrq(0)
            Initialize(SSHsprrq)
            ReDim SSHspr456(0)
            Initialize(SSHspr456)
            ReDim SSHblda(0)
            Initialize(SSHblda)
            ReDim SSHsprra(0)
            Initialize(SSHsprra)
            ReDim SSHsprri(0)
            Initialize(SSHsprri)
            ReDim SSHbldi(0)
            Initialize(SSHbldi)
            ReDim SSHaufdi(0)
            Initialize(SSHaufdi)
            ReDim SSHevp(0)
            Initialize(SSHevp)
            ReDim SSHflga(0)
            Initialize(SSHflga)
            ReDim SSHflgi(0)
            Initialize(SSHflgi)
            ReDim SSHfeinla(0)
            Initialize(SSHfeinla)
            ReDim SSHeckvb(0)
            Initialize(SSHeckvb)
            ReDim SSHfeckvb(0)            ' 15.10.01 Schrägverbinder
            Initialize(SSHfeckvb)         ' 15.10.01 Schrägverbinder
            ReDim SSHhorn(0)              ' 13.06.00 Aufnahme von Hornskizzen
            Initialize(SSHhorn)           ' 13.06.00 Aufnahme von Hornskizzen
            ReDim SSHhornakt(0)           ' 16.01.09 Aufnahme von Hornartikel
            Initialize(SSHhornakt)        ' 16.01.09 Aufnahme von Hornartikel
            ReDim SSHgdt(0)
            Initialize(SSHgdt)
            ReDim SSHvgldicken(0)
            Initialize(SSHvgldicken)
            ReDim SSHtabLS(0)
            Initialize(SSHtabLS)
            ReDim SSHsegmEnd(0)
            Initialize(SSHsegmEnd)        '07. 01.01 Segmentende an Polyg
            ReDim SSHfalzw(0)
            Initialize(SSHfalzw)

        End If

        If gtVerglGrdDat.bStammdatenInitialisieren(2) Then
            ' Flag 2 zeroes the counts that flag 1 carried over, each together with its array, so
            ' a count never outlives its table.
            SSHz.wisch = 0 : SSHz.iNFvar = 0 : SSHz.blda = 0 : SSHz.aufdq = 0
            SSHz.stulp = 0
            SSHz.iGH = 0
            SSHz.iST = 0
            ReDim SSHwisch(0)
            Initialize(SSHwisch)
            ReDim SSHnfvar(0)
            Initialize(SSHnfvar)
            ReDim SSHblda(0)
            Initialize(SSHblda)
            ReDim SSHaufd(0)
            Initialize(SSHaufd)
            ReDim SSHstlp(0)
            Initialize(SSHstlp)
            ReDim SSHgh(0)
            Initialize(SSHgh)
            ReDim SSHstabd(0)
            Initialize(SSHstabd)
        End If

        ' The edge tables are only cleared when xiProgramm is 2 and flag 4 is set.
        If xiProgramm = 2 Then
            If gtVerglGrdDat.bStammdatenInitialisieren(4) Then
                SSHz.iKantD = 0
                SSHz.iKantK = 0
                SSHz.iKantT = 0
                SSHz.iKantL = 0
                ReDim SSHkantk(0)
                Initialize(SSHkantk)
                ReDim SSHkantd(0)
                Initialize(SSHkantd)
                ReDim SSHkantt(0)
                Initialize(SSHkantt)
                ReDim SSHkantl(0)
                Initialize(SSHkantl)
            End If
        End If
    End If

    ' For aluminium, plastics, wood-aluminium and alu-plus, the design and approval counts and
    ' arrays are always cleared. The rest depends on flag 0.
    If CSaftmerk.material.IsAluminumOrPlasticsOrWoodAluminiumOrAluPlus Then
        SSKz.iAusfGrd = 0 : SSKz.iZul = 0
        ReDim SSKausfGrd(1) : Initialize(SSKausfGrd)
        ReDim SSKzul(1) : Initialize(SSKzul)
        If gtVerglGrdDat.bStammdatenInitialisieren(0) Then
            ' Under flag 0 the whole SSKz counter object is replaced and iVerweis is set to 8.
            ' This also drops the values zeroed just above.
            SSKz = New TKSzaehler
            SSKz.iVerweis = 8
            ReDim SSKvorbeleg(1)
            Initialize(SSKvorbeleg)
            ReDim SSKwindzone(0)
            Initialize(SSKwindzone)
            ReDim SSKdichtsys(1)
            Initialize(SSKdichtsys)

            ReDim SSKeckvb(0)
            Initialize(SSKeckvb)               '13.01.2017 Profildichtung

            ReDim SSKrsysv(1)                  '06.01.2015 Profildichtung
            Initialize(SSKrsysv)
            ReDim SSKrsysa(1)
            Initialize(SSKrsysa)
            ReDim SSKrsysp(0)
            Initialize(SSKrsysp)

            ReDim SSKfsysv(0)                  '01.09.2014 neue Flügeldiagramme
            Initialize(SSKfsysv)
            ReDim SSKfsysa(0)
            Initialize(SSKfsysa)
            ReDim SSKfsysp(0)
            Initialize(SSKfsysp)
            ReDim SSKfsysdia(0)
            Initialize(SSKfsysdia)
            ReDim SSKflgdia(0)
            Initialize(SSKflgdia)
            ReDim SSKflgdialz(0)               ' 11.05.2017 Zusatzlinie in Konstruk
            Initialize(SSKflgdialz)            ' 11.05.2017 Zusatzlinie in Konstruk
            ReDim SSKflgdialzwahl(0)           ' 11.05.2017 Zusatzlinie in Konstruk
            Initialize(SSKflgdialzwahl)        ' 11.05.2017 Zusatzlinie in Konstruk
            ReDim SSKflgdialzlinie(0)          ' 11.05.2017 Zusatzlinie in Konstruk
            Initialize(SSKflgdialzlinie)       ' 11.05.2017 Zusatzlinie in Konstruk
            ReDim SSKflgdiaglasdicke(0)
            Initialize(SSKflgdiaglasdicke)
            ReDim SSKflgdialzstulp(0)
            Initialize(SSKflgdialzstulp, "")

            ReDim SSKevsys(0)
            Initialize(SSKevsys)
            ReDim SSKsprvar(0)
            Initialize(SSKsprvar)

            ReDim SSKhpv(0)                ' 09.12.09 Hauptprofilvarianten
            Initialize(SSKhpv)             ' 09.12.09 Hauptprofilvarianten
            ReDim SSKhpvix(0)             ' 14.01.11 wid_hp 3
            Initialize(SSKhpvix)          ' 14.01.11 wid_hp 3
            ReDim SSKhp(0)
            Initialize(SSKhp)
            ReDim SSKhpf(0)
            Initialize(SSKhpf)
            ReDim SSKhpfakz(0)            ' 19.01.2015 Zusatzdesignkennzeichen für Hauptprofile
            Initialize(SSKhpfakz)         ' 19.01.2015 Zusatzdesignkennzeichen für Hauptprofile
            ReDim SSKhpvstaufbau(0)       ' 09.04.2016 Verstärkungsaufbau
            Initialize(SSKhpvstaufbau)    ' 09.04.2016 Verstärkungsaufbau
            ReDim SSKhpvstaufbauprof(0)    ' 09.04.2016 Verstärkungsaufbau
            Initialize(SSKhpvstaufbauprof) ' 09.04.2016 Verstärkungsaufbau
            ReDim SSKbp(0)                ' 07.12.09 Baugruppenprof
            Initialize(SSKbp)             ' 07.12.09 Baugruppenprof
            ReDim SSKbpf(0)
            Initialize(SSKbpf)
            ReDim SSKbpdivar(0)
            Initialize(SSKbpdivar)

            ReDim SSKgllf(0)
            Initialize(SSKgllf)
            ReDim SSKgll(0)
            Initialize(SSKgll)
            ReDim SSKdi(0)
            Initialize(SSKdi)
            ReDim SSKdif(0)
            Initialize(SSKdif)
            ReDim SSKdivar(0)
            Initialize(SSKdivar)

            ReDim SSKdivarzus(0)
            Initialize(SSKdivarzus)

            ReDim SSKstvar(0)
            Initialize(SSKstvar)
            ReDim SSKvs(0)
            Initialize(SSKvs)
            ReDim SSKvsf(0)
            Initialize(SSKvsf)
            ReDim SSKvsr(0)
            Initialize(SSKvsr)
            ReDim SSKzp(0)
            Initialize(SSKzp)
            ReDim SSKzpOb(0)
            Initialize(SSKzpOb)
            ReDim SSKzeit(0)
            Initialize(SSKzeit)
            ReDim SSKvg(0)
            Initialize(SSKvg)
            ReDim SSKvgdicke(0)
            Initialize(SSKvgdicke)
            ReDim SSKvgseite(1)
            Initialize(SSKvgseite)
            ReDim SSKzultestWo(1)
            Initialize(SSKzultestWo)
            ReDim SSKzultestWas(1)
            Initialize(SSKzultestWas)
            ReDim SSKaktausfprof(1)
            Initialize(SSKaktausfprof)
            ReDim SSKausf(0)
            Initialize(SSKausf)
            ReDim SSKstangen(0)
            Initialize(SSKstangen)
            ReDim SSKvshp(0)
            Initialize(SSKvshp)
            ReDim SSKvshpmass(0)
            Initialize(SSKvshpmass)
            ReDim SSKsofa(0)
            Initialize(SSKsofa)           '10.03.2011 Sonderfarben aufnehmen (1-9)

            'Allgemein incl. Gewicht und Zubehör löschen
            '08.01.2003 wird eh nach dem Aufruf von Variableninit(psKz) überschrieben
            'Deshalb besser Bestehende Werte in temp. Variable, Löschen, zurückkopieren
            'so kann beim Löschen auf KEINEN FALL Ausversehen ein Wert vorgegeben werden
            d = SSAz.iEigen : h = SSAz.iGewicht : bef = SSAz.iEgBl : l = SSAz.iEgIt : n = SSAz.iAktEgBl
            ' The five counts saved in d, h, bef, l and n are written straight back into the new
            ' counter object.
            SSAz = New TASzaehler
            SSAz.iEigen = d : SSAz.iGewicht = h : SSAz.iEgBl = bef : SSAz.iEgIt = l : SSAz.iAktEgBl = n

            ReDim SSAvbkomp(0)
            Initialize(SSAvbkomp)
            ReDim SSAzuvbkomp(0)
            Initialize(SSAzuvbkomp)

            ReDim SSAliefervar(0)
            Initialize(SSAliefervar)
            ReDim SSAverb(0)
            Initialize(SSAverb)
            ReDim SSAverbvar(0)                 ' 01.02.2008 Verbindertyp 2
            Initialize(SSAverbvar)              ' 01.02.2008 Verbindertyp 2
            ReDim SSAverbdaten(0)
            Initialize(SSAverbdaten)
            ReDim SSAverbprof(0)
            Initialize(SSAverbprof)
            ReDim SSAverbset(0)
            Initialize(SSAverbset)
            ReDim SSAverbsetVerb(0)
            Initialize(SSAverbsetVerb)
            ReDim SSAverbsetZus(0)
            Initialize(SSAverbsetZus)
            ReDim SSAzutrSet(0)
            ReDim SSAverbSetAusgabe(0)
            Initialize(SSAverbSetAusgabe)
            ReDim SSAverbSetZusAusgabe(0)
            Initialize(SSAverbSetZusAusgabe)

            ReDim SSArollprof(0)
            Initialize(SSArollprof)             ' 04.01.2011 Rollladen aufnehmen
            ReDim SSAausf(0)
            Initialize(SSAausf)
            ReDim SSAausfvar(0)                 ' 22.01.2007 Ausführungsvarianten
            Initialize(SSAausfvar)
            ReDim SSAprgliste(0)
            Initialize(SSAprgliste)

            ReDim SSAprgrp(0)
            Initialize(SSAprgrp)                'Punktepreis 21.09.2006
            ReDim SSAprges(0)                   'Q-Preis                 13.01.2011
            Initialize(SSAprges)                'Q-Preis                 13.01.2011
            ReDim SSAgrdaufdvar(0)
            Initialize(SSAgrdaufdvar)
            ReDim SSAlisteUf(0)
            Initialize(SSAlisteUf)              'Uf                      26.08.2021
            ReDim SSAzeileUf(0)
            Initialize(SSAzeileUf)              'Uf                      26.08.2021
            ReDim SSAbestnrTab(0)
            Initialize(SSAbestnrTab)
            ReDim SSAbestnrVor(0)
            Initialize(SSAbestnrVor)
            ReDim SSAdaemmzone(0)
            Initialize(SSAdaemmzone)

            ReDim SSAbearbsystem(0)
            Initialize(SSAbearbsystem)
            ReDim SSAbearbfilter(0)
            Initialize(SSAbearbfilter)
            ReDim SSAbearbmakro(0)
            Initialize(SSAbearbmakro)
            ReDim SSAbearbkennung(0)
            Initialize(SSAbearbkennung)
        Else
            ' Without flag 0 the system tables are kept, and only the bFehlerAusgegeben flag of
            ' entries 0 to SSKz.iVgl is set back to False.
            For i = 0 To SSKz.iVgl : SSKvg(i).bFehlerAusgegeben = False : Next i
        End If
        ' The reinforcement counts and arrays are cleared in both branches.
        SSKz.iVsBes = 0
        SSKz.iVsBesFlg = 0
        SSKz.iVsBesMass = 0
        ReDim SSKvsbesflg(1) : Initialize(SSKvsbesflg)
        ReDim SSKvsbes(1) : Initialize(SSKvsbes)
        ReDim SSKvsbesmass(1) : Initialize(SSKvsbesmass)
    End If

    ' Flag 3 clears the glass standard tables and both glass check lists, with their counts.
    If gtVerglGrdDat.bStammdatenInitialisieren(3) Then
        SSGz = New TGSzaehler
        ReDim SSGstd(0)
        Initialize(SSGstd)
        ReDim SSGso(0)
        Initialize(SSGso)
        ReDim SSGsand(0)
        Initialize(SSGsand)
        BSzstdpruef = 0
        ReDim BSstdpruef(1)
        Initialize(BSstdpruef)
        BSzsopruef = 0
        ReDim BSsopruef(1)
        Initialize(BSsopruef)
    End If

    ' Flag 6 reads the bar counts in gtGPz before gtGPz is replaced further down, so this check
    ' has to stay ahead of that replacement.
    If gtVerglGrdDat.bStammdatenInitialisieren(6) Then
        If gtGPz.iMapSpr > 0 OrElse _
           gtGPz.iSysSpr > 0 Then
            ' The two material checks overlap: for wood-aluminium both run, and both bar variant
            ' tables are cleared.
            If CSaftmerk.material.IsWoodOrWoodAluminum Then
                SSHz.sprvar = 0
                ReDim SSHsprvar(0)
                Initialize(SSHsprvar)
            End If
            If CSaftmerk.material.IsAluminumOrPlastics OrElse _
               CSaftmerk.material.IsWoodAluminum Then
                SSKz.iSprVar = 0
                ReDim SSKsprvar(0)
                Initialize(SSKsprvar)
            End If
        End If
        gtGPz = New GlasProduktZaehler
        ReDim gtModell(0)
        Initialize(gtModell)
        ReDim gtGlasProdukt(0)
        Initialize(gtGlasProdukt)
        ReDim gtMapSpr(0)
        Initialize(gtMapSpr)
        ReDim gtSysSpr(0)
        Initialize(gtSysSpr)
        ReDim gtCacheGetSpr(0)
        Initialize(gtCacheGetSpr)
    End If

    ' 11.10.2018 Rollladen Stammdaten gesondert initialisieren
    If (gbNeueRollladenStammdaten AndAlso gtVerglGrdDat.bStammdatenInitialisieren(7)) OrElse
        Not gbNeueRollladenStammdaten Then
        ' The roller master data is cleared when the new roller data mode is off, or when it is on
        ' and flag 7 is set.
        SRSz = New TRSzaehler


        ReDim SRSsys(0)
        Initialize(SRSsys)
        ReDim SRSsyskasten(0)
        Initialize(SRSsyskasten)
        ReDim SRSkasten(0)
        Initialize(SRSkasten)
        ReDim SRSlisteprofkasten(0)
        Initialize(SRSlisteprofkasten)
        ReDim SRSprofkasten(0)
        Initialize(SRSprofkasten)
        ReDim SRSkastenGrzPanzer(0)
        Initialize(SRSkastenGrzPanzer)
        ReDim SRSsyspanzer(0)
        Initialize(SRSsyspanzer)
        ReDim SRSpanzer(0)
        Initialize(SRSpanzer)
        ReDim SRSlisteprofpanzer(0)
        Initialize(SRSlisteprofpanzer)
        ReDim SRSprofpanzer(0)
        Initialize(SRSprofpanzer)
        ReDim SRSsysbedien(0)
        Initialize(SRSsysbedien)
        ReDim SRSbedienung(0)
        Initialize(SRSbedienung)
        ReDim SRSartikelBed(0)                  '09.06.2021 Gurtband Bedienelemente erster Schritt
        Initialize(SRSartikelBed)               '09.06.2021 Gurtband Bedienelemente erster Schritt

        ReDim SRSoben(0)
        Initialize(SRSoben)
        ReDim SRSunten(0)
        Initialize(SRSunten)
        ReDim SRSleisteH(0)
        Initialize(SRSleisteH)
        ReDim SRSleisteK(0)
        Initialize(SRSleisteK)
        ReDim SRSkp(0)
        Initialize(SRSkp)
        ReDim SRSpp(0)
        Initialize(SRSpp)
        ReDim SRSzp(0)
        Initialize(SRSzp)
        ReDim SRSvp(0)
        Initialize(SRSvp)
        ReDim SRSzpZP(0)
        Initialize(SRSzpZP)
        ReDim SRSzub(0)
        Initialize(SRSzub)
        ReDim SRSzeit(0)
        Initialize(SRSzeit)
        ReDim SRSvsttab(0)
        Initialize(SRSvsttab)
        ReDim SRSvsttabz(0)
        Initialize(SRSvsttabz)
        ReDim SRSausfprof(0)
        Initialize(SRSausfprof)
    End If

    '!!!!!!! Die Schiebetüren werden immer als letztes initialisiert!!!!!!!!!
    SSJz = New TJSzaehler
    ' The sliding system tables are reset on every call, whatever the material or flags.
    ReDim SSJsys(0)
    Initialize(SSJsys)
    ReDim SSJsysausf(0)
    Initialize(SSJsysausf)
    ReDim SSJbed(0)
    Initialize(SSJbed)
    ReDim SSJfarbe(0)
    Initialize(SSJfarbe)
    'FALT-Fuellung    01.04.02
    SSFz = New TJSzaehler
    ' The folding fill tables use the same counter type as the sliding ones and are reset the same
    ' way.
    ReDim SSFsys(0)
    Initialize(SSFsys)
    ReDim SSFsysausf(0)
    Initialize(SSFsysausf)
    ReDim SSFbed(0)
    Initialize(SSFbed)
    ReDim SSFfarbe(0)
    Initialize(SSFfarbe)

    ' The mode count survives the replacement of BSkbz. BSfmodus is only cleared when that count
    ' is 0, so when entries exist they stay matched with the kept count. Example: iModus 3 keeps
    ' BSfmodus and sets iModus back to 3.
    j = BSkbz.iModus
    If j = 0 Then
        ReDim BSfmodus(1)
        Initialize(BSfmodus)
    End If
    BSkbz = New TKBzaehler
    BSkbz.iModus = j

    ReDim BSfitem(1)
    Initialize(BSfitem)
    ReDim BSfmodusein(1)
    Initialize(BSfmodusein)
    ReDim BSfitemein(1)
    Initialize(BSfitemein)

    csFehlerzeile = a
End Sub

''' <summary>
''' Resets the material and price master data: a full clear under flag 5, otherwise only the numeric
''' values inside the existing entries. pbHolzInitialisieren comes back True only when flag 2 is set
''' and add-on profiles existed before the clear.
''' </summary>
Public Sub VariableninitStammGrunddaten(ByRef pbHolzInitialisieren As Boolean)
    Dim k0, k1 As Short
    'Bei "K" auch mit initialisieren, da gleicher Kz.
    Dim a As Integer = csFehlerzeile
    csFehlerzeile = 6199010
    ' The active detail list is emptied on every call, before the flag checks.
    SSMz.iDetailAkt = 0 : ReDim SSMdetailAkt(0) : Initialize(SSMdetailAkt)

    If gtVerglGrdDat.bStammdatenInitialisieren(5) Then
        SSMz = New TMPzaehler

        ReDim SSMholzart(0)
        Initialize(SSMholzart)

        ReDim SSManstrich(0)
        Initialize(SSManstrich)

        ReDim SSMoberfl(0)                    '22.08.02
        Initialize(SSMoberfl)                 '22.08.02

        ReDim SSMsprpr(0)
        Initialize(SSMsprpr)

        ReDim SSMprgrp(0)
        Initialize(SSMprgrp)

        ReDim SSMpalette(0)
        Initialize(SSMpalette)

        ReDim SSMartnr(0)
        Initialize(SSMartnr)

        ReDim SSMzeit(0)
        Initialize(SSMzeit)

        ReDim SSMdetail(0)
        Initialize(SSMdetail)

        ReDim SSMgrdmat(0)                    ' 02.11.06 Grundmaterial
        Initialize(SSMgrdmat)

        ReDim SSMsprtyp(0)                    'sprmod                   VX-3 =======
        Initialize(SSMsprtyp)                  'sprmod                  Ende VX-3 =======
    Else
        ' Without flag 5 the entries and their counts stay. Only the value slots are zeroed over
        ' fixed index ranges per table, and every other field is left as it was.
        For k0 = 1 To SSMz.iHolzArt
            'Holz init.
            For k1 = 0 To 13 : SSMholzart(k0).eCbm(k1) = 0.0 : Next k1
            For k1 = 0 To 17 : SSMholzart(k0).eLfm(k1) = 0.0 : Next k1
            SSMholzart(k0).eCbmKantel = 0.0
            SSMholzart(k0).eLfmPL = 0.0
        Next k0
        For k0 = 1 To SSMz.iAnstr
            For k1 = 0 To 67 : SSManstrich(k0).eWert(k1) = 0.0 : Next k1
        Next k0
        For k0 = 1 To SSMz.iPrGrp : SSMprgrp(k0).eLfm = 0.0 : Next k0 '20.12.00
        For k0 = 1 To SSMz.iFarbe
            For k1 = 0 To 12
                SSMpalette(k0).eWert(k1) = 0.0
            Next k1
        Next k0
    End If

    ' False unless the check below finds profile data. Example: zprof 0 and iZusQS 2 under flag 2
    ' give True.
    pbHolzInitialisieren = False
    If gtVerglGrdDat.bStammdatenInitialisieren(2) Then
        SSHz.iFarbeAlu = 0
        ReDim SSHfarbealu(0)
        Initialize(SSHfarbealu)

        SSHz.iRS = 0
        ReDim SSHrs(0)
        Initialize(SSHrs)

        ' The counts are read before they are zeroed below; if this check moved after the clear,
        ' it would always give False.
        If SSHz.zprof > 0 OrElse SSHz.iZusQS > 0 Then pbHolzInitialisieren = True

        SSHz.zprof = 0
        ReDim SSHzprof(0)
        Initialize(SSHzprof)

        SSHz.iZusQS = 0
        ReDim SSHzusQS(0)
        Initialize(SSHzusQS)
    End If
    csFehlerzeile = a
End Sub

''' <summary>
''' Goes through error entries 1 to xiFehlges and sets the flag character to "F" on those whose code
''' matches the mask test.
''' </summary>
Public Sub VariableninitStatus(ByRef piDummy As Short)
    Dim a As Integer = csFehlerzeile
    csFehlerzeile = 6199012
    Dim onr As Short
    'Holz: Nicht mitbestellt- Flag zurücksetzen

    For onr = 1 To xiFehlges
        ' The mask &H63 keeps bits 0, 1, 5 and 6 of the character code, and the test passes only
        ' when just bit 0 remains. Example: codes 1, 5 and 129 become "F", while 3 and 65 stay.
        If ((Asc_C(xtFehler(onr).sKz) And &H63S) = &H1S) Then xtFehler(onr).sKz = "F"c
    Next onr

    csFehlerzeile = a
End Sub

''' <summary>
''' Resets the data used to pass on cross-section and pitch values: "B" gives gtAeIr a new object,
''' and "F" zeroes the pitch values of the existing entries.
''' </summary>
Public Sub Variableninit_AeIr(ByRef psWas As String)
    Dim a As Integer = csFehlerzeile
    csFehlerzeile = 6199014
    '  Variableninitialisierung zur Übertragung von Querschnitts- bzw Stichmassdaten
    If InStr(psWas, "B") > 0 Then
        ' "B" replaces the whole object.
        gtAeIr = New AussenEckigInnenRund
    End If

    If InStr(psWas, "F") > 0 Then
        Dim l As Short

        ' 16.04.2003
        For l = 1 To BSz.iFlgER
            ' Only eStich is cleared; the entries, their count BSz.iFlgER and their other fields
            ' stay.
            BSflgER(l).eStich = 0.0
        Next l

        ' The insert entries 1 to BSz.iEinlER are handled the same way.
        For l = 1 To BSz.iEinlER
            BSeinlER(l).eStich = 0.0
        Next l
    End If

    csFehlerzeile = a
End Sub

''' <summary>
''' Decides whether element piElemNr should get standard add-on profiles. As a side result it
''' returns the system name (wood) or the system pointer (other materials) that the caller uses to
''' fetch them. A True result needs the right per-element setting and no existing profile with the
''' same four range bounds.
''' </summary>
Public Function LESE_StandardRahmenZusatzprofile_Aufnehmen(ByVal pbHolz As Boolean, ByVal piElemNr As Short, _
                                ByRef psSystem As String, ByRef piPtrSys As Short, _
                                ByRef BS0z As Tzaehler, ByRef BS0bzprof() As Tbldzusatzprofil, _
                                ByRef BS0bldueb() As Tbldueberblick) As Boolean

    Dim a As Integer = csFehlerzeile
    csFehlerzeile = 6199016

    ' bZpProf starts as True and can only be switched to False below.
    Dim k As Short, bZpProf As Boolean = True

    If piElemNr = 0 Then                   'erster Holzrahmen, eine Aktion
        ' For element 0 the system comes from the global current index. Profiles are refused when
        ' the system asks for profiles per element, because that system-wide action runs only
        ' once.
        If pbHolz Then
            psSystem = SSHblds(SSHz.iIdxRsys).sKbez.Value
            If SSHblds(SSHz.iIdxRsys).bZusatzProfJeElement Then bZpProf = False
        Else
            piPtrSys = SSKz.iIdxRsys
            If SSKrsysa(SSKrsysv(SSKz.iIdxRsys).iPtrAllg).bZusatzProfJeElement Then bZpProf = False
        End If
    Else
        ' For every other element the system comes from its overview entry. Profiles are refused
        ' unless the system asks for them per element, the opposite of the element-0 rule.
        If pbHolz Then
            psSystem = SSHblds(BS0bldueb(piElemNr).iPtrSys).sKbez.Value
            If Not SSHblds(BS0bldueb(piElemNr).iPtrSys).bZusatzProfJeElement Then bZpProf = False
        Else
            piPtrSys = BS0bldueb(piElemNr).iPtrSys
            If Not SSKrsysa(SSKrsysv(BS0bldueb(piElemNr).iPtrSys).iPtrAllg).bZusatzProfJeElement Then bZpProf = False
        End If
    End If

    ' The duplicate check runs only when the element is still eligible, and stops at the first
    ' match.
    If bZpProf Then
        For k = 1 To BS0z.bzprof
            With BS0bzprof(k)
                ' A match needs all four bounds to be equal as strings. The caller copies exactly
                ' these four values into each entry it appends, so a repeat call for the same
                ' element finds its earlier entries and returns False.
                If .sSebVon = BS0bldueb(piElemNr).sebvon AndAlso _
                   .sSebBis = BS0bldueb(piElemNr).sebbis AndAlso _
                   .sWebVon = BS0bldueb(piElemNr).webvon AndAlso _
                   .sWebBis = BS0bldueb(piElemNr).webbis Then
                    bZpProf = False
                    Exit For
                End If
            End With
        Next k
    End If

    ' The result is returned by assigning it to the function name.
    LESE_StandardRahmenZusatzprofile_Aufnehmen = bZpProf
    csFehlerzeile = a
End Function
End Module
