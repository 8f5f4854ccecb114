' Gives out slots in the muntin arrays and reads fold insets, web widths and glass insets for
' muntins and muntin field sides. Two branches run through it, chosen by
' CSaftmerk.material.IsWoodOrWoodAluminum. Wood and wood-aluminium use STDH_HoleFalzWert and the
' SSHsprvar/SSHsprgq tables. Other materials follow the chain SSKhpv → SSKhp → SSKhpfakz, where
' fold code index 1 is the LO edge and index 2 the RU edge. SPR_FALZ_Ecke calls
' SPR_FALZ_SprFeldseite for two neighbouring sides. For sides that belong to a muntin, that
' function calls SPR_FALZ_Sprosse. Every routine saves and restores the global csFehlerzeile
' around its work.
Imports Telbetra.Construction.Types

Public Module erf617

    Private Const klModul As Short = 6171
    Private Const klModulID As Integer = 6171000


    ''' <summary>
    ''' Returns an index into HSspr. A free slot found by SuchinType_HSspr is reused; otherwise the
    ''' array grows by one, and BSz.Hsprosse stays equal to its upper bound.
    ''' </summary>
    Public Function SPR_B_gtSprossenpointer(ByRef piDummy As Short) As Short

        Dim alterErrCode As Integer
        Dim i As Short

        alterErrCode = csFehlerzeile
        csFehlerzeile = 6171002

        ' Any index above 0 counts as a reusable slot. That entry is replaced with a new
        ' HEinzelSprosse, so none of its old data remains.
        i = SuchinType_HSspr()
        If i > 0 Then
            SPR_B_gtSprossenpointer = i
            HSspr(i) = New HEinzelSprosse
        Else
            ' The counter is raised before the ReDim so that the new upper bound and the returned
            ' index are the same. For example, 7 becomes 8 and slot 8 is handed out.
            BSz.Hsprosse = BSz.Hsprosse + 1
            SPR_B_gtSprossenpointer = BSz.Hsprosse
            ReDim Preserve HSspr(BSz.Hsprosse)
            Utility.Initialize(HSspr)
        End If

        csFehlerzeile = alterErrCode
        Exit Function

    End Function
    '======================================================================================
    '
    '       Routine erzeugt einen neuen BS Sprossen-Pointer.
    '
    '======================================================================================
    Public Function SPR_B_neuersprossenpointer(ByRef piDummy As Short) As Short
        Dim alterErrCode As Integer
        Dim i As Short

        alterErrCode = csFehlerzeile
        csFehlerzeile = 6171004

        ' Same scheme as the HSspr routine, but for BSspr, with BSz.sprosse as its upper-bound
        ' counter and TEinzelSprosse as the new entry type.
        i = SuchinType_BSspr()
        If i > 0 Then
            SPR_B_neuersprossenpointer = i
            BSspr(i) = New TEinzelSprosse
        Else
            BSz.sprosse = BSz.sprosse + 1
            SPR_B_neuersprossenpointer = BSz.sprosse
            ReDim Preserve BSspr(BSz.sprosse)
            Utility.Initialize(BSspr)
        End If

        csFehlerzeile = alterErrCode
        Exit Function
    End Function
    '======================================================================================
    '
    '                     Holt die Falzeinstaende einer Ecke
    '                     Wird der Falz des Winkels P2 berechnet,
    '                     so wird die momentane Ecke benötigt, die jedoch
    '                     mit dem Vorgängerwinkel benötigt wird.
    '
    '======================================================================================
    Public Sub SPR_FALZ_Ecke(ByRef pbFib As Boolean, ByRef pbVerbund As Boolean,
                             ByVal piFeldNr As Short, ByRef piK As Short,
                             ByRef peFalzK As Single, ByRef peFalzV As Single,
                             ByRef peX As Single, ByRef peY As Single, ByRef piFehler As Short)
        Dim alterErrCode As Integer
        Dim i As Short
        Dim iV As Short
        Dim lSchnittpunkt As Short
        Dim piPtr(2) As Short
        Dim vekK As New echtkoord
        Dim vekV As New echtkoord
        Dim x(3) As Single
        Dim y(3) As Single

        alterErrCode = csFehlerzeile
        csFehlerzeile = 6171006

        ' piFehler is cleared first, so a value of 1 on return always comes from this call's
        ' failed intersection.
        piFehler = 0
        ' The corner needs the fold insets of two sides, its own side piK and its predecessor iV.
        ' Both are returned to the caller as well as being used here.
        iV = VorgaengerSprfeldseite(piK)
        peFalzK = SPR_FALZ_SprFeldseite(pbFib, pbVerbund, piFeldNr, piK)
        peFalzV = SPR_FALZ_SprFeldseite(pbFib, pbVerbund, piFeldNr, iV)

        'Va und Vl sammeln
        vekK.ax = BSsprfeldseite(piK).ax
        ' vekK runs from the corner to its successor (wptr), and vekV from the predecessor to the
        ' corner. This keeps both sides pointing the same way round the field.
        vekK.ay = BSsprfeldseite(piK).ay
        i = BSsprfeldseite(piK).wptr
        vekK.ex = BSsprfeldseite(i).ax
        vekK.ey = BSsprfeldseite(i).ay

        vekV.ax = BSsprfeldseite(iV).ax
        vekV.ay = BSsprfeldseite(iV).ay
        vekV.ex = BSsprfeldseite(piK).ax
        vekV.ey = BSsprfeldseite(piK).ay

        'Faleinstaende ermitteln
        If Verschiebungsschnitt _
             (" ", BSsprfeldseite(iV).typ, BSsprfeldseite(iV).kurs, vekV, BSsprfeldseite(iV).ptr, _
                  -peFalzV, BSsprfeldseite(piK).typ, BSsprfeldseite(piK).kurs, vekK, _
                  BSsprfeldseite(piK).ptr, -peFalzK, 0, x, y, lSchnittpunkt, piPtr) _
                        = 1 Then
            ' Verschiebungsschnitt moves each side by the negative of its fold inset and
            ' intersects the two. A result of 1 means one usable point, which is rounded to 3
            ' decimals.
            peX = ALLG_Runden(x(1), 3)
            peY = ALLG_Runden(y(1), 3)
        Else
            ' The corner point peX/peY stays as the caller passed it. Only piFehler signals that
            ' no intersection was found.
            piFehler = 1 'Quantitative Schnittpunktsfehler auffangen

        End If

        csFehlerzeile = alterErrCode
        Exit Sub
    End Sub
    '======================================================================================
    '
    '                     Holt den Falzeinstand einer Sprosse
    '                     Wird von SPR_FALZ_EinsetzenSeite benötigt
    '
    '======================================================================================
    Public Function SPR_FALZ_SprFeldseite(ByRef pbFib As Boolean, ByRef pbVerbund As Boolean, _
                                          ByVal piFeldNr As Short, _
                                          ByRef piIdx As Short) As Single


        Dim alterErrCode As Integer
        Dim sProzedur As String
        Dim i As Short
        Dim z As Short
        Dim bld As Short
        Dim snr As Short
        Dim snrz As Short
        Dim gptr(2) As Short
        Dim ok As Boolean
        Dim bAGI As Boolean
        Dim sSuchKenn As String
        Dim vekl As New echtkoord
        Dim poffsi As Single
        Dim poffsv As Single

        alterErrCode = csFehlerzeile
        csFehlerzeile = 6171008
        sProzedur = String.Empty

        ' The result stays 0 when no branch below finds a value, for example when no inserted
        ' element matches or a pointer is 0.
        SPR_FALZ_SprFeldseite = 0
        '-------------------------- Urseitennr. einer Sprossenseite ermitteln (Seite HO/LO)
        '                           Ist eine Seite keine negative Urseite
        z = System.Math.Abs(BSsprfeldseite(piIdx).urseite)
        ' ok picks the LO value (true) or the RU value (false) wherever two edges are possible
        ' further down.
        If ALLG_LinksOben(String.Empty, vekl, piIdx, False) Then ok = True

        ' Side numbers above 5000 point at a muntin rather than a frame field side. For example,
        ' 5003 means muntin 3, whose LO/RU insets come from SPR_FALZ_Sprosse.
        If z > 5000 Then
            bld = z - 5000
            SPR_FALZ_Sprosse(piFeldNr, pbVerbund, bld, 0, poffsi, poffsv)
            If ok Then
                SPR_FALZ_SprFeldseite = poffsi
            Else
                SPR_FALZ_SprFeldseite = poffsv
            End If
        Else
            bAGI = CSaftmerk.material.IsWoodOrWoodAluminum
            ' snr identifies the frame coupling of the side's original field. Values above 1000
            ' are mullion couplings with profile index snr - 1000. Smaller values are looked up in
            ' BS1bld, and i keeps that index for use further down.
            If BSurfelds(BS1felds(z).snr).snr > 0 Then
                If BSurfelds(BS1felds(z).snr).snr > 1000 Then 'Stulkopplung
                    snr = BSurfelds(BS1felds(z).snr).snr
                    snrz = snr - 1000
                Else
                    'Standardkopplung
                    i = BSurfelds(BS1felds(z).snr).snr
                    snr = BS1bld(i).snr
                End If
            End If

            '-------------------------- Element vorhanden -----------------------------
            If BS1felds(z).anzeinl > 0 Then
                ' bld is 0 on this path unless a composite is requested. It is then compared with
                ' the element's Verbund flag bit, so only an element with the same composite state
                ' matches.
                If pbVerbund Then
                    bld = 128 'Bit 7 gesetzt -> Verbund
                End If
                'Kennung für gesuchtes Element
                sSuchKenn = BS1felds(z).anfecke.ToString & _
                                        BS1felds(z).endecke.ToString
                ' The inserted elements are searched from the highest index down, and the search
                ' stops at the first match. Entries of 0 are skipped.
                For i = BS1fz.einlf To 1 Step -1 'Bereich Einlagerungen durchlaufen
                    If BS1einlf(i) > 0 Then
                        ' Elements flagged invisible or as muntins are never taken as the element
                        ' that supplies the fold.
                        If (Asc_C(BS1einl(BS1einlf(i)).kz) And _
                                   (e_ElKz.TP_unsichtbar Or e_ElKz.TP_Sprossen)) = 0 Then
                            'nicht unsichtbare
                            '-----------------------Besonderes Element
                            If BS1einl(BS1einlf(i)).zwnr = snr And _
                               BS1einl(BS1einlf(i)).anfecke.ToString & _
                                BS1einl(BS1einlf(i)).endecke.ToString = sSuchKenn AndAlso _
                               (Asc_C(BS1einl(BS1einlf(i)).kz) And e_ElKz.TP_Verbund) = bld Then
                                ' A match needs the same coupling number, the same start/end
                                ' corner key and the same Verbund bit. Wood materials then ask
                                ' STDH_HoleFalzWert, passing the negated element pointer to mark
                                ' the source as an inserted element.
                                If bAGI Then
                                    '-----------------------Variante der Sprosse
                                    If BS1einl(BS1einlf(i)).iStdI > 0 Then
                                        ' pbFib selects the Eigenschaft table without composite,
                                        ' and otherwise the Std table with pbVerbund.
                                        If pbFib Then
                                            SPR_FALZ_SprFeldseite = _
                                                STDH_HoleFalzWert _
                                                         (e_StDH.Falz, e_StDH.Eigenschaft, piFeldNr, _
                                                          False, _
                                                          BS1einl(BS1einlf(i)).iStdI, -BS1einlf(i), _
                                                          0, 0, False, 0)
                                        Else
                                            SPR_FALZ_SprFeldseite = _
                                                STDH_HoleFalzWert _
                                                         (e_StDH.Falz, e_StDH.Std, piFeldNr, _
                                                          pbVerbund, _
                                                          BS1einl(BS1einlf(i)).iStdI, -BS1einlf(i), _
                                                          0, 0, False, 0)
                                        End If
                                    End If
                                Else
                                    ' For other materials, the LO fold code (index 1) of the
                                    ' element's standard profile is used, and only when stdptr is
                                    ' set.
                                    If BS1einl(BS1einlf(i)).stdptr > 0 Then
                                        SPR_FALZ_SprFeldseite = _
                                                  SSKhpfakz(SSKhp(SSKhpv(BS1einl(BS1einlf(i)).stdptr).iPtrHP). _
                                                                                         iPtrFalzKz(1)). _
                                                                                             eVgFalz
                                    End If
                                End If
                                Exit For
                            End If
                        End If
                    End If
                Next i

                '-------------------------- Element nicht vorhanden -----------------------------
            Else
                ' When no element is inserted, the field's own iStdI is used, with the plain field
                ' number z as source instead of a negated element pointer.
                If bAGI Then
                    If pbFib Then
                        SPR_FALZ_SprFeldseite = _
                             STDH_HoleFalzWert _
                                       (e_StDH.Falz, e_StDH.Eigenschaft, piFeldNr, False, _
                                        BS1felds(z).iStdI, z, _
                                        0, 0, False, 0)
                    Else
                        SPR_FALZ_SprFeldseite = _
                             STDH_HoleFalzWert _
                                       (e_StDH.Falz, e_StDH.Std, piFeldNr, pbVerbund, _
                                        BS1felds(z).iStdI, z, _
                                        0, 0, False, 0)
                    End If
                Else
                    ' For other materials and pbFib, the source profile depends on the coupling
                    ' type found above. Without pbFib, the field's own standard profile is used.
                    If pbFib Then
                        If snr > 1000 Then
                            '....... Profilrahmen gekuppelt
                            If BS1prs(snrz).stdptr > 5000 Then 'Kopplung aus Bauelement 
                                ALLG_PRS_KUNST_SystemStdPtrLR(snrz, BS1z, BS1pfueb, BS1pfteil, _
                                                              gptr, 0, 0, 0)
                                If ok Then
                                    'Kopplung zum HO : LO
                                    SPR_FALZ_SprFeldseite = _
                                        SSKhpfakz(SSKhp(SSKhpv(gptr(1)).iPtrHP).iPtrFalzKz(1)). _
                                                                                           eVgFalz
                                Else
                                    'Kopplung zum HU : RU
                                    SPR_FALZ_SprFeldseite = _
                                         SSKhpfakz(SSKhp(SSKhpv(gptr(2)).iPtrHP).iPtrFalzKz(1)). _
                                                                                           eVgFalz
                                End If
                            Else
                                ' Otherwise the profile's own stdptr is used, with yIdxFaKz(1) or
                                ' yIdxFaKz(2) choosing which fold code entry applies.
                                If ok Then
                                    'Kopplung zum HO : LO
                                    SPR_FALZ_SprFeldseite = _
                                        SSKhpfakz(SSKhp(SSKhpv(BS1prs(snrz).stdptr).iPtrHP). _
                                                               iPtrFalzKz(BS1prs(snrz).yIdxFaKz(1))). _
                                                                                           eVgFalz
                                Else
                                    'Kopplung zum HU : RU
                                    SPR_FALZ_SprFeldseite = _
                                        SSKhpfakz(SSKhp(SSKhpv(BS1prs(snrz).stdptr).iPtrHP). _
                                                            iPtrFalzKz(BS1prs(snrz).yIdxFaKz(2))). _
                                                                                          eVgFalz
                                End If
                            End If
                        Else
                            ' For a standard coupling, i still holds the BS1bld index found from
                            ' BSurfelds above.
                            SPR_FALZ_SprFeldseite = _
                            SSKhpfakz(SSKhp(SSKhpv(BS1bld(i).stdptr).iPtrHP).iPtrFalzKz(1)). _
                                                                          eVgFalz
                        End If
                    Else
                        SPR_FALZ_SprFeldseite = _
                        SSKhpfakz(SSKhp(SSKhpv(BS1felds(z).stdptr).iPtrHP).iPtrFalzKz(1)). _
                                                                          eVgFalz
                    End If
                End If
            End If
        End If
        csFehlerzeile = alterErrCode
        Exit Function
    End Function
    '======================================================================================
    '
    '       Holt den Falzeinstand einer Sprosse von beiden Kanten (LO und RU) einzeln
    '
    '======================================================================================
    Public Sub SPR_FALZ_Sprosse(ByVal piFeldNr As Short, ByVal pbVerbund As Boolean, _
                                ByRef piIdx As Short, ByRef piPtrVar As Short, _
                                ByRef peFalzLO As Single, ByRef peFalzRU As Single)
        Dim alterErrCode As Integer
        Dim sProzedur As String
        Dim lPtrVar As Short
        Dim lPtrBenutzer As Short
        Dim lGrundstueck As Short
        Dim bOk As Boolean
        Dim sTyp As String

        alterErrCode = csFehlerzeile
        csFehlerzeile = 6171010
        sProzedur = String.Empty

        ' Both outputs are 0 unless one of the branches below finds a value. This covers muntin
        ' types above "2" and a variant of 0.
        peFalzLO = 0
        peFalzRU = 0

        ' An indexed muntin takes its user record from BSspr and uses variante(1). A placeholder
        ' muntin uses the passed variant with CSaftmerk.uniint as its user record.
        If piIdx > 0 Then
            '-------------------------------- Indexierte Sprosse
            lPtrBenutzer = SPR_IndexBenutzerAusBSspr(piIdx)
            lPtrVar = BSsprbenutzer(lPtrBenutzer).daten.variante(1)
        Else
            '-------------------------------- Platzhaltersprosse
            lPtrVar = piPtrVar
            lPtrBenutzer = CSaftmerk.uniint
        End If
        sTyp = SprossenTypVariante(lPtrVar, 0)
        ' This is a string comparison, so "1" and "2" pass while "3" does not.
        If sTyp <= "2" Then
            bOk = CSaftmerk.material.IsWoodOrWoodAluminum
            If lPtrVar > 0 Then
                '-------------------------------- Programmfall AGI
                If bOk Then
                    ' The wood path needs a corner transition entry (qptr1). Without it, both
                    ' insets stay 0.
                    If SSHsprvar(lPtrVar).qptr1 > 0 Then 'Eckuebergang existiert
                        ' A fixed muntin ("1") reads its two insets from the user record's
                        ' iStdI(1,1) and iStdI(1,2), with source code 5001. Other types use the
                        ' lo/ru pointers of the transition entry.
                        If sTyp = "1" Then
                            'Feste Sprosse
                            peFalzLO = STDH_HoleFalzWert _
                                         (e_StDH.Falz, e_StDH.Std, piFeldNr, pbVerbund, _
                                           BSsprbenutzer(lPtrBenutzer).iStdI(1, 1), 5001, 1, _
                                            lPtrBenutzer, False, 0)
                            peFalzRU = STDH_HoleFalzWert _
                                         (e_StDH.Falz, e_StDH.Std, piFeldNr, pbVerbund, _
                                           BSsprbenutzer(lPtrBenutzer).iStdI(1, 2), 5001, 1, _
                                           lPtrBenutzer, False, 0)
                        Else
                            peFalzLO = STDH_HoleFalzWert _
                                         (e_StDH.Falz, e_StDH.Std, piFeldNr, pbVerbund, _
                                           SSHsprgq(SSHsprvar(lPtrVar).qptr1).loptr, _
                                           0, _
                                           0, _
                                           0, False, 0)
                            peFalzRU = STDH_HoleFalzWert _
                                         (e_StDH.Falz, e_StDH.Std, piFeldNr, pbVerbund, _
                                           SSHsprgq(SSHsprvar(lPtrVar).qptr1).ruptr, _
                                           0, _
                                           0, _
                                           0, False, 0)
                        End If
                    End If
                Else
                    ' For other materials, a hollow profile (type "2") uses iStdPtr(3). A fixed
                    ' indexed muntin uses the user's qptr(1), and a placeholder uses iStdPtr(1).
                    If sTyp = "2" Then
                        lGrundstueck = SSKsprvar(lPtrVar).iStdPtr(3) 'Hohlprofil
                    ElseIf piIdx > 0 Then
                        lGrundstueck = BSsprbenutzer(lPtrBenutzer).daten.qptr(1) 'festes Profil
                    Else
                        lGrundstueck = SSKsprvar(lPtrVar).iStdPtr(1)
                    End If
                    If lGrundstueck > 0 Then


                        'Sprosse
                        peFalzLO = SSKhpfakz(SSKhp(SSKhpv(lGrundstueck).iPtrHP).iPtrFalzKz(1)).eVgFalz
                        ' The same profile supplies both edges: fold code index 1 gives LO and
                        ' index 2 gives RU.
                        peFalzRU = SSKhpfakz(SSKhp(SSKhpv(lGrundstueck).iPtrHP).iPtrFalzKz(2)).eVgFalz

                    End If
                End If
            End If
        End If

        csFehlerzeile = alterErrCode
        Exit Sub
    End Sub
    '======================================================================================
    '
    '       Holt den Wert für die Stegbreite und den Glaseinstand
    '
    '======================================================================================
    Public Sub SPR_StegbreiteUndEinstandGlas(piNr As Int32,
                                             piIdx As Short, psKz As String,
                                             pbLinksOben As Boolean,
                                             ByRef peStegBreite As Single,
                                             ByRef peEinstGlas As Single,
                                              Optional ByVal pbHSprosse As Boolean = False)

        Dim lPtrSI As Short
        Dim lPtrBenutzer As Short
        Dim alterErrCode As Integer
        Dim lfeldnr As Short
        Dim bSicht As Boolean
        Dim iStdI As Short
        Dim lVariante As Short
        Dim eEinstFabl As Single
        Dim iAluVar As Short

        alterErrCode = csFehlerzeile
        csFehlerzeile = 6171012

        ' pbHSprosse decides whether piIdx indexes HSspr or BSspr.
        If pbHSprosse Then
            lPtrBenutzer = SPR_IndexBenutzerAusHSspr(piIdx)
        Else
            lPtrBenutzer = SPR_IndexBenutzerAusBSspr(piIdx)
        End If
        ' The field number comes from the first character of the user record's feld value, passed
        ' through Asc_C.
        lfeldnr = Asc_C(Left$(BSsprbenutzer(lPtrBenutzer).feld.ToString, 1))
        ' The kind flags in psKz set two things. TP_eingesetzt sets the composite flag passed to
        ' STDH_HoleFalzWert, and TP_Verbund switches variant and std slot 1 to slot 2.
        bSicht = (Asc_C(psKz) And e_ElKz.TP_eingesetzt) > 0 'Eingesetzt im Verbund
        peStegBreite = 0
        peEinstGlas = 0
        iStdI = 1
        If (Asc_C(psKz) And e_ElKz.TP_Verbund) = e_ElKz.TP_Verbund Then iStdI = 2
        If lPtrBenutzer > 0 Then
            lVariante = BSsprbenutzer(lPtrBenutzer).daten.variante(iStdI)
        End If

        If CSaftmerk.material.IsWoodOrWoodAluminum Then
            '-------------------------------- Programmfall AGI
            If lVariante > 0 Then
                ' A web width exists only for type "2" muntins. For other types peStegBreite stays
                ' 0.
                If SSHsprvar(lVariante).typ = "2" Then
                    peStegBreite = SSHsprvar(lVariante).stegbreite
                End If
                lPtrSI = SSHsprvar(lVariante).qptr1
                If lPtrSI > 0 Then
                    If pbLinksOben Then
                        ' Fixed muntins read the glass inset from the user's iStdI slot with
                        ' source code 5001. Other types use the transition entry's loptr or ruptr,
                        ' but only when that pointer is set.
                        If SSHsprvar(lVariante).typ = "1" Then
                            'Feste Sprosse
                            peEinstGlas = STDH_HoleFalzWert _
                                         (e_StDH.Std, e_StDH.Std, lfeldnr, _
                                          bSicht, BSsprbenutzer(lPtrBenutzer).iStdI(iStdI, 1), 5001, _
                                          iStdI, lPtrBenutzer, False, 0)
                        Else
                            If SSHsprgq(lPtrSI).loptr > 0 Then
                                peEinstGlas = STDH_HoleFalzWert _
                                         (e_StDH.Std, e_StDH.Std, lfeldnr, _
                                          bSicht, SSHsprgq(lPtrSI).loptr, _
                                          0, _
                                          0, _
                                          0, False, 0)
                            End If
                        End If
                    Else
                        'Feste Sprosse
                        If SSHsprvar(lVariante).typ = "1" Then
                            peEinstGlas = STDH_HoleFalzWert _
                                         (e_StDH.Std, e_StDH.Std, lfeldnr, _
                                          bSicht, BSsprbenutzer(lPtrBenutzer).iStdI(iStdI, 2), 5001, _
                                          iStdI, lPtrBenutzer, False, 0)
                        Else
                            If SSHsprgq(lPtrSI).ruptr > 0 Then
                                peEinstGlas = STDH_HoleFalzWert _
                                         (e_StDH.Std, e_StDH.Std, lfeldnr, _
                                          bSicht, SSHsprgq(lPtrSI).ruptr, _
                                          0, _
                                          0, _
                                          0, False, 0)
                            End If
                        End If
                    End If
                    ' For wood-aluminium with glass thickness correction switched on, the reduced
                    ' glass inset of the matching aluminium variant is subtracted. With no
                    ' aluminium variant, eEinstFabl stays 0 and nothing changes.
                    If CSaftmerk.bAluGlasDickeKorrektur AndAlso CSaftmerk.material.IsWoodAluminum Then
                        iAluVar = STDH_HoleAluVariante(lVariante)
                        If iAluVar > 0 Then
                            lPtrSI = SSKsprvar(iAluVar).iStdPtr(1)
                            If pbLinksOben Then
                                eEinstFabl = SSKhpfakz(SSKhp(SSKhpv(lPtrSI).iPtrHP).iPtrFalzKz(1)).eVgGlasRed
                            Else
                                eEinstFabl = SSKhpfakz(SSKhp(SSKhpv(lPtrSI).iPtrHP).iPtrFalzKz(2)).eVgGlasRed
                            End If
                        End If
                        peEinstGlas = peEinstGlas - eEinstFabl
                    End If
                End If
            End If
        Else
            '-------------------------------- Programmfall GAI
            If lVariante > 0 And SSKsprvar(lVariante).sTyp = "2" Then 'Hohlprofil
                ' For hollow profiles, bIstProfilBgrp decides whether the geometry comes from
                ' iStdPtr(1) or iStdPtr(3). The web width is the chosen main profile's eBreite.
                If SSKhpv(SSKsprvar(lVariante).iStdPtr(1)).bIstProfilBgrp Then
                    lPtrSI = SSKsprvar(lVariante).iStdPtr(1)  'Geometrie'suche
                Else
                    lPtrSI = SSKsprvar(lVariante).iStdPtr(3)  'Geometrie'suche
                End If
                If lPtrSI > 0 Then
                    peStegBreite = SSKhp(SSKhpv(lPtrSI).iPtrHP).eBreite
                End If
            Else
                ' Non-hollow muntins take their geometry from the user's qptr for the slot chosen
                ' by the Verbund flag.
                lPtrSI = BSsprbenutzer(lPtrBenutzer).daten.qptr(iStdI)  'Geometriesuche
            End If
            If lPtrSI > 0 Then
                'Sprosse
                If pbLinksOben Then
                    ' VTMF_ReduzierterGlasEinstand(piNr) chooses between the reduced and the
                    ' normal glass inset. Fold code index 1 is used for the LO edge and index 2
                    ' for the RU edge.
                    If VTMF_ReduzierterGlasEinstand(piNr) Then
                        peEinstGlas = SSKhpfakz(SSKhp(SSKhpv(lPtrSI).iPtrHP).iPtrFalzKz(1)).eVgGlasRed
                    Else
                        peEinstGlas = SSKhpfakz(SSKhp(SSKhpv(lPtrSI).iPtrHP).iPtrFalzKz(1)).eVgGlas
                    End If

                Else
                    If VTMF_ReduzierterGlasEinstand(piNr) Then
                        peEinstGlas = SSKhpfakz(SSKhp(SSKhpv(lPtrSI).iPtrHP).iPtrFalzKz(2)).eVgGlasRed
                    Else
                        peEinstGlas = SSKhpfakz(SSKhp(SSKhpv(lPtrSI).iPtrHP).iPtrFalzKz(2)).eVgGlas
                    End If
                End If
            End If
        End If

        csFehlerzeile = alterErrCode
        Exit Sub
    End Sub

End Module
