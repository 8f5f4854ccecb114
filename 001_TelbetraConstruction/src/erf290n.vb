' Computes profile allowances, lengths and reinforcement data from the shared BS*, SSK* and VST*
' tables and the gtSpezDat record. For a frame side, VSTI_ProfilDaten_Zugabe_SprR_FormelnLesen
' stores the corner joint text and formula indices in gtSpezDat.
' VSTI_ProfilDaten_Zugabe_SprR_Daten and VSTI_ProfilDaten_SprR_Lg read that text, and
' VSTI_ProfilDaten_Zugabe_Endprofilauswerten reads the indices and the mtZugabeLg values, so they
' depend on the earlier calls for the same side. The other routines align reinforcement build
' numbers across the sashes of a field, measure lengths and derive glass weight figures. Every
' routine saves the shared csFehlerzeile marker, sets its own value and restores the saved value
' before it returns.
Option Strict Off
Option Explicit On
Imports Telbetra.Construction.Types

Partial Public Module erf290

#Region "Module variables"
#End Region

    ''' <summary>
    ''' Runs once for each end of the frame side piIdx (ili 1 and 2). It picks the connection record
    ''' named by vbptr and reads the corner joint through STDK_Eckverb_Get. It then calls
    ''' STDK_HauptprofilFormel for the side's main profile with the gtSpezDat slots for that end,
    ''' and keeps the joint text in gtSpezDat.sEckvb(ili).
    ''' </summary>
    Public Sub VSTI_ProfilDaten_Zugabe_SprR_FormelnLesen(ByVal piIdx As Short)

        Dim ilZ As Integer

        ilZ = csFehlerzeile
        csFehlerzeile = 6037132

        Dim ili As Short
        Dim ilfkt As Short
        Dim ilMaApIdx As Short
        Dim ilAnsPtr As Short
        Dim ilW As Short
        Dim ilW0(2) As Short
        Dim ilEck As Boolean
        Dim slEckAp As String = String.Empty

        ' End 1 tests bit value 8 and end 2 tests bit value 16 of the kz character, so ilW can
        ' only be 0 or the end's own mask.
        ilW0(1) = 8
        ilW0(2) = 16

        ' 0=AV,EV
        ' 1=AK

        For ili = 1 To 2
            ' Cleared for each end so that an end without a connection pointer stores an empty
            ' joint text.
            slEckAp = ""
            ' Both slots are set to 0 before the formula call, which receives them as arguments;
            ' iIdxf is later used as the SSKhpf index in
            ' VSTI_ProfilDaten_Zugabe_Endprofilauswerten.
            gtSpezDat.iIdxf(ili) = 0
            gtSpezDat.iEckVbTyp(ili) = 0
            ' werden ermittelt aus aufteilung
            ilW = Asc_C(BSvssprfeldseite(piIdx).kz) And ilW0(ili)
            ilMaApIdx = BSvssprfeldseite(piIdx).vbptr(ili)
            ' With the masks above ilW is always 0, 8 or 16, so this case is always taken.
            Select Case ilW
                Case 0, 8, 16
                    ' A clear bit reads the connection from BS1averb and a set bit reads it from
                    ' BS1akverb; in both cases bit value 128 of that record's kz gives ilEck.
                    If ilW = 0 Then
                        ilAnsPtr = BS1averb(ilMaApIdx).ptr
                        ilEck = (Asc_C(BS1averb(ilMaApIdx).kz) And 128)
                    Else
                        ilAnsPtr = BS1akverb(ilMaApIdx).ptr
                        ilEck = (Asc_C(BS1akverb(ilMaApIdx).kz) And 128)
                    End If

                    If ilAnsPtr > 0 Then
                        ' Selects the second corner joint when end 1 has the 128 bit set or end 2
                        ' has it clear. For example, end 1 with the bit clear uses
                        ' STDK_Eckverb_Get(ilAnsPtr, 1).
                        If ((ili = 2) AndAlso (ilEck <> 0)) OrElse ((ili = 1) AndAlso (ilEck = 0)) Then
                            ' Eckverbindungen getauscht
                            slEckAp = VERB_Getauscht(STDK_Eckverb_Get(ilAnsPtr, 1))
                        Else
                            slEckAp = VERB_Getauscht(STDK_Eckverb_Get(ilAnsPtr, 2))
                        End If
                    End If
            End Select

            ilFkt = BSvssprfeldseite(piIdx).stdptr
            ' The formula lookup uses the side's stdptr through SSKhpv and SSKhp and passes the
            ' joint text of this end.
            STDK_HauptprofilFormel(SSKhp(SSKhpv(ilFkt).iPtrHP).iPtrFormel, slEckAp, True, SSKhp(SSKhpv(ilFkt).iPtrHP).sKbez, gtSpezDat.iIdxf(ili), gtSpezDat.iEckVbTyp(ili), gtSpezDat.iIdxAns(ili), 0, 0, 0, 0, "")

            ' VSTI_ProfilDaten_Zugabe_SprR_Daten checks the first two characters of this text, and
            ' VSTI_ProfilDaten_SprR_Lg checks the first character of end 1.
            gtSpezDat.sEckvb(ili) = slEckAp
        Next ili ' 0=Innenecke
        ' 1=Aussenecke

        csFehlerzeile = ilZ
    End Sub

    ' Aufgrund dieser Daten, ob AnschlussProfile vorbereitet werden müssen.
    Public Sub VSTI_ProfilDaten_Zugabe_SprR_Daten(ByVal piIdx As Short)

        ' Refills mtZugabeLg with the values of the neighbouring side at each end that does not
        ' start with GS, GK or SD. That array then supplies the GP, GF and FF numbers for the
        ' formulas in VSTI_ProfilDaten_Zugabe_Endprofilauswerten.
        Dim ilZ As Integer

        ilZ = csFehlerzeile
        csFehlerzeile = 6037134

        Dim ili As Short
        Dim ilw As Short
        Dim ilw0(2) As Short
        Dim ilstart As Short
        Dim ilMaApIdx As Short
        Dim ilmp As Short
        Dim slv As String

        ' mtZugabeLg holds one element, and each value field in it is indexed by end minus one (0
        ' or 1). eEP and eBL are not filled here, so they keep whatever Initialize gives them.
        ReDim mtZugabeLg(0)

        Telbetra.Construction.Utility.Initialize(mtZugabeLg)

        ilw0(1) = 8
        ilw0(2) = 16

        For ili = 1 To 2
            ' Uses the same bit masks as VSTI_ProfilDaten_Zugabe_SprR_FormelnLesen, so the case
            ' below is always taken.
            ilw = Asc_C(BSvssprfeldseite(piIdx).kz) And ilw0(ili)
            ilMaApIdx = BSvssprfeldseite(piIdx).vbptr(ili)
            Select Case ilw
                Case 0, 8, 16
                    slv = Left(gtSpezDat.sEckvb(ili), 2)
                    ' An end whose joint text starts with GS, GK or SD keeps its initialized
                    ' values.
                    If (slv <> "GS") And (slv <> "GK") And (slv <> "SD") Then
                        ' End 1 takes the preceding side and end 2 takes the following side.
                        ' ilstart is reset to 1 before each call.
                        If (ili = 1) Then       ' Winkel ist das Profil Vorgänger
                            ilstart = 1
                            ilmp = ALLG_VorgaengerSprRahmen(piIdx, ilstart, BSvssprfeldseite)
                        Else
                            ilstart = 1
                            ilmp = ALLG_NachfolgerSprRahmen(piIdx, ilstart, BSvssprfeldseite)
                        End If
                        '    ilmp ist die Teileverbpr
                        mtZugabeLg(0).eGP(ili - 1) = BSvssprfeldseite(ilmp).breite
                        ' The falz values come from the neighbour's main profile through its first
                        ' falz pointer; the neighbour's breite is stored just before as eGP.
                        mtZugabeLg(0).eGF(ili - 1) = SSKhpfakz(SSKhp(SSKhpv(BSvssprfeldseite(ilmp).stdptr).iPtrHP).iPtrFalzKz(1)).eVgFalz
                        mtZugabeLg(0).eFF(ili - 1) = SSKhpfakz(SSKhp(SSKhpv(BSvssprfeldseite(ilmp).stdptr).iPtrHP).iPtrFalzKz(1)).eVgFalzFormel
                    End If
            End Select
        Next ili

        csFehlerzeile = ilZ
    End Sub

    ''' <summary>
    ''' Returns the distance between the start point of side piIdx and the start point of the
    ''' following side. When end 1's corner joint text starts with G it uses the ax/ay points, and
    ''' otherwise the ix/iy points.
    ''' </summary>
    Public Function VSTI_ProfilDaten_SprR_Lg(ByVal piIdx As Short) As Single

        Dim ilZ As Integer

        ilZ = csFehlerzeile
        csFehlerzeile = 6037136

        Dim elLg As Single
        Dim ilNachfolger As Short

        Dim otKoord As New echtkoord

        Dim ivz As Short
        ivz = 1

        ' ivz is a variable set to 1 rather than a literal so that it can be passed to the
        ' neighbour search.
        ilNachfolger = ALLG_NachfolgerSprRahmen(piIdx, ivz, BSvssprfeldseite)

        ' Lagemaß des Verb-Rahmen soll Maß "oben"
        If Left(gtSpezDat.sEckvb(1), 1) = "G" Then
            otKoord.ax = BSvssprfeldseite(piIdx).ax
            otKoord.ay = BSvssprfeldseite(piIdx).ay
            otKoord.ex = BSvssprfeldseite(ilNachfolger).ax
            otKoord.ey = BSvssprfeldseite(ilNachfolger).ay
        Else
            otKoord.ax = BSvssprfeldseite(piIdx).ix
            otKoord.ay = BSvssprfeldseite(piIdx).iy
            otKoord.ex = BSvssprfeldseite(ilNachfolger).ix
            otKoord.ey = BSvssprfeldseite(ilNachfolger).iy
        End If

        ' The echtkoord object only carries the two chosen points to AbstandAnachB.
        elLg = AbstandAnachB(otKoord.ax, otKoord.ay, otKoord.ex, otKoord.ey)

        VSTI_ProfilDaten_SprR_Lg = elLg

        csFehlerzeile = ilZ
    End Function

    ''' <summary>
    ''' Writes the allowance of each end into peZugabe(1) and peZugabe(2), so the caller's array
    ''' needs an upper bound of at least 2. It relies on gtSpezDat.iIdxf from
    ''' VSTI_ProfilDaten_Zugabe_SprR_FormelnLesen and on mtZugabeLg from
    ''' VSTI_ProfilDaten_Zugabe_SprR_Daten.
    ''' </summary>
    Public Sub VSTI_ProfilDaten_Zugabe_Endprofilauswerten(ByRef peZugabe() As Single)

        Dim ilZ As Integer

        ilZ = csFehlerzeile
        csFehlerzeile = 6037138

        Dim ili As Short
        Dim slFormel As String = String.Empty       ' evnl spez Formel für SprossRahmen
        Dim slEP As String = String.Empty
        Dim slGP As String = String.Empty
        Dim slGF As String = String.Empty
        Dim slFF As String = String.Empty
        Dim slBL As String = String.Empty

        For ili = 1 To 2
            ' A connection code starting with G takes the fixed eWert without a formula. When
            ' yFormel is 0 or negative, peZugabe for that end is left as the caller passed it.
            If Left(SSKhpf(gtSpezDat.iIdxf(ili)).sVerbKz, 1) = "G" Then
                peZugabe(ili) = SSKhpf(gtSpezDat.iIdxf(ili)).eWert
            Else
                ' yFormel selects a formula text built from the tokens EP, GP, GF, FF and BL. Code
                ' 5 or 11 with connection code WS, and code 7 with connection code LS, give "0"
                ' instead.
                If SSKhpf(gtSpezDat.iIdxf(ili)).yFormel > 0 Then
                    Select Case SSKhpf(gtSpezDat.iIdxf(ili)).yFormel
                        Case 1   ' Keine Zugabe nötig
                            slFormel = "0"
                        Case 2  ' GF
                            slFormel = "GF"
                        Case 3  ' FF
                            slFormel = "FF"
                        Case 4   ' Eckprofillänge jetzt auch in Formel
                            slFormel = "EP"
                        Case 5, 11   ' Halbe Breite des Eckprofils
                            If Left(SSKhpf(gtSpezDat.iIdxf(ili)).sVerbKz, 2) = "WS" Then
                                slFormel = "0"
                            Else
                                ' Halbe Breite des Eckprofils
                                slFormel = "EP/2"
                            End If
                        Case 6   ' Gegenprofillänge
                            slFormel = "GP"
                        Case 7     ' Anschlussprofilbreite
                            If SSKhpf(gtSpezDat.iIdxf(ili)).sVerbKz = "LS" Then
                                slFormel = "0"
                            Else
                                slFormel = "GP"
                            End If
                        Case 10     ' Bearbeitungslaenge BL
                            slFormel = "BL"
                    End Select

                    ' Str puts a leading space before positive numbers, which LTrim removes. Str
                    ' and Val both use a period as the decimal sign, so the text works the same in
                    ' every locale.
                    slEP = LTrim(Str(mtZugabeLg(0).eEP(ili - 1)))
                    slGP = LTrim(Str(mtZugabeLg(0).eGP(ili - 1)))
                    slGF = LTrim(Str(mtZugabeLg(0).eGF(ili - 1)))
                    slFF = LTrim(Str(mtZugabeLg(0).eFF(ili - 1)))
                    slBL = LTrim(Str(mtZugabeLg(0).eBL(ili - 1)))

                    ' Each token in the formula text is replaced by this end's value. For example,
                    ' with code 6 and eGP 60 the text becomes "60".
                    Austausch(slFormel, "EP", slEP)
                    Austausch(slFormel, "GP", slGP)
                    Austausch(slFormel, "GF", slGF)
                    Austausch(slFormel, "FF", slFF)
                    Austausch(slFormel, "BL", slBL)
                    RechneFormel(slFormel)
                    ' The evaluated formula plus eWert gives the allowance. Following the example,
                    ' eWert 5 gives 65.
                    peZugabe(ili) = Val(slFormel) + SSKhpf(gtSpezDat.iIdxf(ili)).eWert
                End If
            End If
        Next ili

        csFehlerzeile = ilZ
    End Sub

#Region "Behandlung der FlgProfile 18 Leistenanschluss 19 Vfbl 23 Kng 28 Vstgl"

    ''' <summary>
    ''' For each field and each sash ring in it, the sashes are walked once to get their VSTprofile
    ''' entries and build offsets. The sash with the largest offset is picked as the reference. The
    ''' other sashes then take over its reinforcement build number, or an error entry is recorded
    ''' when their profile has no build with that number.
    ''' </summary>
    Public Sub VSTI_FlgProfileAnpassen()
        Dim ilZ As Integer
        ilZ = csFehlerzeile
        csFehlerzeile = 6037140

        Dim ili As Short
        Dim ilj As Short
        Dim ilfeld As Short
        Dim ilbp As Short
        Dim ilflg As Short
        Dim ilflgStart As Short
        Dim ilBpIdx As Short
        Dim illzkdg As Short
        Dim slm As String = String.Empty
        Dim otFlg(1) As VSTFluegelAnpassung         ' flg bei einem Feld
        Dim ilAnz As Short      ' Akt. Anzahl Fluegel in einem Feld
        Dim iag As Single ' x der aussenseite
        Dim iay As Single ' y der aussenseite
        Dim ilFlgMaxIdx As Short
        Dim ilFehlerNrOben As Short
        Dim ilFehlerNrUnten As Short

        Telbetra.Construction.Utility.Initialize(otFlg)

        ' Both error classes are cleared first, so the messages left after this run come only from
        ' this run.
        ilFehlerNrOben = ALLG_FEHL_KlassNr(35, 108)
        Call ALLG_FEHL_loeschen(1, ilFehlerNrOben, (ilFehlerNrOben), 0, 0)

        ilFehlerNrUnten = ALLG_FEHL_KlassNr(37, 108)
        Call ALLG_FEHL_loeschen(1, ilFehlerNrUnten, (ilFehlerNrUnten), 0, 0)

        For ili = 1 To BSz.feldueb
            ' Fields with bit value 64 of hz set are skipped.
            If (Asc_C(BSfeldueb(ili).hz) And 64) = 0 Then
                ' A kz character above "Z" means the field has two sash rings (fptr 1 and 2), and
                ' otherwise it has one.
                If Asc_C(BSfeldueb(ili).kz) > Asc("Z") Then
                    illzkdg = 2
                Else
                    illzkdg = 1
                End If
                For ilj = 1 To illzkdg
                    ilAnz = 0
                    ReDim otFlg(1)
                    Telbetra.Construction.Utility.Initialize(otFlg)
                    ilflg = BSfeldueb(ili).fptr(ilj)
                    If ilflg > 0 Then
                        ilflgStart = ilflg
                        ' When the first sash has bit value 4 of kz set, the walk starts at its
                        ' successor. The loop ends when Nachfolgerflg returns to that start, so
                        ' the chain has to lead back to it.
                        If (Asc_C(BS1felds(ilflgStart).kz) And 4) = 4 Then
                            ilflgStart = Nachfolgerflg(ilflgStart, 4, BS1felds, False)
                            ilflg = ilflgStart
                        End If
                        Do
                            ilAnz = ilAnz + 1
                            ReDim Preserve otFlg(ilAnz)
                            Telbetra.Construction.Utility.Initialize(otFlg)
                            otFlg(ilAnz).iIdx = ilflgStart
                            otFlg(ilAnz).iStdPtr = BS1felds(ilflgStart).stdptr
                            ilfeld = 0
                            ' ilfeld becomes 1 when the profile group contains an "H" part and is
                            ' then passed to VSTI_HoleIdxBerechnung.
                            If SSKhpv(BS1felds(ilflgStart).stdptr).bIstProfilBgrp Then
                                For ilbp = 1 To SSKhpv(BS1felds(ilflgStart).stdptr).iBpanz
                                    ilBpIdx = SSKhpv(BS1felds(ilflgStart).stdptr).iBpptr + (ilbp - 1)
                                    If SSKbp(ilBpIdx).sProfArt = "H" Then    ' Vstg kommt hier nicht an.
                                        ilfeld = 1
                                        Exit For    ' Verstaerkung Hs ( ) zur Berechnung kann nur 1mal vorkommen.
                                    End If
                                Next ilbp
                            End If

                            ' Besonderen Index bestimmen
                            otFlg(ilAnz).iVst = VSTI_HoleIdxBerechnung(6, ilflgStart, ilfeld)

                            ' Sashes whose build number was changed keep their initialized offsets
                            ' and are not moved by the alignment below.
                            If Not VSTprofile(otFlg(ilAnz).iVst).bAufbauNrChange Then
                                Call VSTI_IxIyAusAufbau(otFlg(ilAnz).iVst, otFlg(ilAnz).eIx, otFlg(ilAnz).eIy)
                            End If

                            ilflgStart = Nachfolgerflg(ilflgStart, 4, BS1felds, False)
                        Loop Until ilflgStart = ilflg
                        ' Flgel anordnen... y uengleich ist wichtig
                        ilFlgMaxIdx = 1
                        ' The reference is the sash with the largest eIx, and eIy breaks ties. For
                        ' example, offsets (5,2), (7,1) and (7,3) select the third sash.
                        iag = otFlg(1).eIx
                        iay = otFlg(1).eIy
                        For ilflg = 2 To ilAnz
                            If (otFlg(ilflg).eIx > iag) _
                                    OrElse ((otFlg(ilflg).eIx = iag) AndAlso (otFlg(ilflg).eIy > iay)) Then
                                ilFlgMaxIdx = ilflg
                                iag = otFlg(ilflg).eIx
                                iay = otFlg(ilflg).eIy
                            End If
                        Next ilflg

                        For ilflg = 1 To ilAnz
                            If ilflg <> ilFlgMaxIdx Then
                                ' Only sashes with an unchanged build number greater than 0, not
                                ' reinforced after hardware, are aligned.
                                If Not VSTprofile(otFlg(ilflg).iVst).bAufbauNrChange _
                                        AndAlso Not VSTprofile(otFlg(ilflg).iVst).bVerstaerktNachBeschlag _
                                        AndAlso VSTprofile(otFlg(ilflg).iVst).iAufbauNr > 0 Then
                                    ' A sash with the same standard profile takes the number
                                    ' directly. A different profile takes it only if
                                    ' VSTI_AufbauNrKommtVor finds that number among its own
                                    ' builds.
                                    If otFlg(ilflg).iStdPtr = otFlg(ilFlgMaxIdx).iStdPtr Then
                                        VSTprofile(otFlg(ilflg).iVst).iAufbauNr = VSTprofile(otFlg(ilFlgMaxIdx).iVst).iAufbauNr
                                    Else
                                        If VSTI_AufbauNrKommtVor(VSTprofile(otFlg(ilFlgMaxIdx).iVst).iAufbauNr, otFlg(ilflg).iVst) Then
                                            VSTprofile(otFlg(ilflg).iVst).iAufbauNr = VSTprofile(otFlg(ilFlgMaxIdx).iVst).iAufbauNr
                                        Else
                                            ' The message gives the profile's short name and the
                                            ' reference build number, for example "name/3". Ring 1
                                            ' reports under the first error number and ring 2
                                            ' under the second.
                                            slm = SSKhpv(otFlg(ilflg).iStdPtr).sKbez & "/" & VSTprofile(otFlg(ilFlgMaxIdx).iVst).iAufbauNr
                                            If ilj = 1 Then
                                                Call ALLG_FEHL_aufnehmen(1, (ilFehlerNrOben), (ili), slm, 8244, False)   ' richtigen platz in var;... aufnehmen
                                            Else
                                                Call ALLG_FEHL_aufnehmen(1, (ilFehlerNrUnten), (ili), slm, 8244, False)   ' richtigen platz in var;... aufnehmen
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        Next ilflg
                    End If
                Next ilj
            End If
        Next ili
        csFehlerzeile = ilZ
    End Sub

    ''' <summary>
    ''' Returns the main profile's eIx/eIy plus the offsets of the first build record whose iNr
    ''' equals the profile's iAufbauNr. For example, a base of 100 and an offset of 40 give 140.
    ''' </summary>
    Public Sub VSTI_IxIyAusAufbau(ByVal piIdx As Short, ByRef peIx As Single, ByRef peIy As Single)
        Dim ilZ As Integer
        ilZ = csFehlerzeile
        csFehlerzeile = 6037142

        Dim ilAufbau As Short
        Dim ilStdPtr As Short

        ' An index of 0 or less gives 0,0. When no build matches, only the base values are
        ' returned.
        peIx = 0
        peIy = 0
        If piIdx > 0 Then
            ilStdPtr = VSTprofile(piIdx).iStdPtr
            peIx = SSKhp(SSKhpv(ilStdPtr).iPtrHP).eIx
            peIy = SSKhp(SSKhpv(ilStdPtr).iPtrHP).eIy
            ' The build records of a main profile are the iVanz consecutive entries starting at
            ' iVptr; when iVanz is 0 the loop does not run.
            For ilAufbau = SSKhp(SSKhpv(ilStdPtr).iPtrHP).iVptr To SSKhp(SSKhpv(ilStdPtr).iPtrHP).iVptr + SSKhp(SSKhpv(ilStdPtr).iPtrHP).iVanz - 1
                If SSKhpvstaufbau(ilAufbau).iNr = VSTprofile(piIdx).iAufbauNr Then
                    peIx = peIx + SSKhpvstaufbau(ilAufbau).eIx
                    peIy = peIy + SSKhpvstaufbau(ilAufbau).eIy
                    Exit For
                End If
            Next ilAufbau
        End If

        csFehlerzeile = ilZ
    End Sub

    ''' <summary>
    ''' Returns True when the given build number occurs among the build records of the profile
    ''' behind VSTprofile entry piIdx, and False for an index of 0 or less.
    ''' </summary>
    Public Function VSTI_AufbauNrKommtVor(ByVal piAufBauNr As Short, ByVal piIdx As Short) As Boolean
        Dim ilZ As Integer
        ilZ = csFehlerzeile
        csFehlerzeile = 6037144

        Dim ilAufbau As Short
        Dim ilStdPtr As Short

        VSTI_AufbauNrKommtVor = False
        If piIdx > 0 Then
            ilStdPtr = VSTprofile(piIdx).iStdPtr
            For ilAufbau = SSKhp(SSKhpv(ilStdPtr).iPtrHP).iVptr To SSKhp(SSKhpv(ilStdPtr).iPtrHP).iVptr + SSKhp(SSKhpv(ilStdPtr).iPtrHP).iVanz - 1
                If SSKhpvstaufbau(ilAufbau).iNr = piAufBauNr Then
                    VSTI_AufbauNrKommtVor = True
                    Exit For
                End If
            Next ilAufbau
        End If

        csFehlerzeile = ilZ
    End Function

#Region "SteckStufelages"

    ''' <summary>
    ''' Groups the sashes of the field's first ring by the numeric kurs code. It takes one glazed
    ''' sash from the group 0 to 2 and one from the group 4 to 6. It then combines their spans and
    ''' glass widths with the diagram's eMaxGlasGewicht, the test thickness and the specific weight.
    ''' </summary>
    Public Function VSTI_FlgGrDiagrammCheckOk_EinfacheHoehe(ByVal piFeldNr As Short, ByVal piPtr As Short, ByVal pePruefDicke As Single, ByVal pdSpezGlasGewicht As Double) As Single

        Dim ilZ As Integer
        ilZ = csFehlerzeile
        csFehlerzeile = 6037146

        Dim ilflgLaufIdx As Short
        Dim ilflgStartIdx As Short
        Dim ilflg As Short
        Dim ilgki1 As Short
        Dim ilgki2 As Short
        Dim ilglz(7) As Short

        ' As in the other ring walks, a start sash with bit value 4 of kz set is replaced by its
        ' successor, and the walk ends back at that start.
        ilflgStartIdx = BSfeldueb(piFeldNr).fptr(1)
        ilflgLaufIdx = ilflgStartIdx
        If (Asc_C(BS1felds(ilflgLaufIdx).kz) And 4) = 4 Then
            ilflgLaufIdx = Nachfolgerflg(ilflgLaufIdx, 4, BS1felds, False)
            ilflgStartIdx = ilflgLaufIdx
        End If
        Do
            ' Only kurs codes found in "012456" are recorded, indexed by their numeric value. A
            ' later sash with the same code replaces an earlier one.
            ilflg = CShort(Telbetra.Construction.Text.StringTools.Val(CStr(BS1felds(ilflgLaufIdx).kurs)))
            If InStr("012456", BS1felds(ilflgLaufIdx).kurs) > 0 Then    '1 Kennnumer der Verglasung in numerisch
                ilglz(ilflg) = ilflgLaufIdx
            End If
            ilflgLaufIdx = Nachfolgerflg(ilflgLaufIdx, 4, BS1felds, False)
        Loop Until ilflgLaufIdx = ilflgStartIdx

        ' The first side prefers code 1, then 0, then 2. The second side prefers 5, then 4, then
        ' 6.
        If ilglz(1) > 0 Then       ' Verglasung in Fluegel l
            ilgki1 = 1
        ElseIf ilglz(0) > 0 Then       ' Verglasung in Fluegel li
            ilgki1 = 0
        ElseIf ilglz(2) > 0 Then       ' Verglasung in Fluegel r
            ilgki1 = 2
        End If
        ' The result is eMaxGlasGewicht / ((W - G) * pePruefDicke * pdSpezGlasGewicht) + G. W is
        ' the outer span from the first sash's smaller x to the second sash's larger x divided by
        ' 10, and G is the two widths minus abzglas divided by 10. For example, a span of 2000 and
        ' widths 880 + 880 give W 200 and G 176; with 100, 2 and 0.00025 the result is 100 / 0.012
        ' + 176 ≈ 8509.3.
        If ilglz(5) > 0 Then       ' Verglasung in Fluegel r
            ilgki2 = 5
        ElseIf ilglz(4) > 0 Then       ' Verglasung in Fluegel ri
            ilgki2 = 4
        ElseIf ilglz(6) > 0 Then       ' Verglasung in Fluegel l
            ilgki2 = 6
        End If
        ' breite der offenen Fluegels - breite glas Summe geteilt duch spez Gewicht

        ' Aussenseiten
        ' ix: max und min sind eigentlich unnötig, weil in Feldumring die Verbindungen vereinheitlicht werden.
        VSTI_FlgGrDiagrammCheckOk_EinfacheHoehe = SSKflgdia(piPtr).eMaxGlasGewicht / (((Maximum(BS1felds(ilglz(ilgki2)).aussen.ax, BS1felds(ilglz(ilgki2)).aussen.ex) - Minimum(BS1felds(ilglz(ilgki1)).aussen.ax, BS1felds(ilglz(ilgki1)).aussen.ex)) / 10 - _
                ((BS1felds(ilglz(ilgki1)).breite - BS1felds(ilglz(ilgki1)).abzglas + (BS1felds(ilglz(ilgki2)).breite - BS1felds(ilglz(ilgki2)).abzglas)) / 10)) * pePruefDicke * pdSpezGlasGewicht) + ((BS1felds(ilglz(ilgki1)).breite - BS1felds(ilglz(ilgki1)).abzglas + (BS1felds(ilglz(ilgki2)).breite - BS1felds(ilglz(ilgki2)).abzglas)) / 10)

        csFehlerzeile = ilZ
    End Function

    ''' <summary>
    ''' Finds the field on the other side of the mullion. It is iUeb - 1 when the matching sash has
    ''' kurs "1", and otherwise iUeb + 1. It combines both fields' eStulpFaktor with Minimum.
    ''' </summary>
    Public Function VSTI_IxBerechnung_StulpAbminderungsfaktor(ByVal piIdx As Short) As Single

        Dim ilZ As Integer
        ilZ = csFehlerzeile
        csFehlerzeile = 6037148

        Dim elAbFa As Single
        Dim ilStPtr As Short
        Dim iUeb(1) As Short
        Dim ilFlgLaufIdx As Short
        Dim ilFlgStartIdx As Short

        ' Sashes are matched through BSurfelds by the value 1000 plus the profile's iIdx.
        ilStPtr = 1000 + VSTprofile(piIdx).iIdx
        iUeb(0) = VSTprofile(piIdx).iUeb
        ilFlgStartIdx = BSfeldueb(iUeb(0)).fptr(1)
        ilFlgLaufIdx = ilFlgStartIdx
        If (Asc_C(BS1felds(ilFlgLaufIdx).kz) And 4) = 4 Then
            ilFlgLaufIdx = Nachfolgerflg(ilFlgLaufIdx, 4, BS1felds, False)
            ilFlgStartIdx = ilFlgLaufIdx
        End If
        ' The walk stops at the first sash that matches. When none matches, iUeb(1) keeps its
        ' initial 0.
        Do
            If BSurfelds(BS1felds(ilFlgLaufIdx).snr).snr = ilStPtr Then
                If BS1felds(ilFlgLaufIdx).kurs = "1" Then
                    iUeb(1) = iUeb(0) - 1
                Else
                    iUeb(1) = iUeb(0) + 1
                End If
                Exit Do
            Else
                ilFlgLaufIdx = Nachfolgerflg(ilFlgLaufIdx, 4, BS1felds, False)
            End If
        Loop Until ilFlgLaufIdx = ilFlgStartIdx

        elAbFa = Minimum(SSKflgdialz(BSfeldueb(iUeb(0)).iPtrLzOhneVst).eStulpFaktor, SSKflgdialz(BSfeldueb(iUeb(1)).iPtrLzOhneVst).eStulpFaktor)
        ' A combined factor of 0 is returned as 1, so callers never get 0.
        If elAbFa = 0 Then
            elAbFa = 1
        End If
        VSTI_IxBerechnung_StulpAbminderungsfaktor = elAbFa

        csFehlerzeile = ilZ
    End Function

    ''' <summary>
    ''' Returns eGewicht of the first build record of the main profile whose iNr equals piAufbauNr,
    ''' or 0 when none matches.
    ''' </summary>
    Public Function VSTI_HoleKgLfmAusVerstAufbau(ByVal piAufbauNr As Short, ByVal piStdPtr As Short) As Single

        Dim ilZ As Integer

        ilZ = csFehlerzeile
        csFehlerzeile = 6037150

        Dim ili As Short

        VSTI_HoleKgLfmAusVerstAufbau = 0
        For ili = SSKhp(SSKhpv(piStdPtr).iPtrHP).iVptr To SSKhp(SSKhpv(piStdPtr).iPtrHP).iVptr + SSKhp(SSKhpv(piStdPtr).iPtrHP).iVanz - 1
            If SSKhpvstaufbau(ili).iNr = piAufbauNr Then
                VSTI_HoleKgLfmAusVerstAufbau = SSKhpvstaufbau(ili).eGewicht
                Exit For
            End If
        Next ili

        csFehlerzeile = ilZ

    End Function

    ''' <summary>
    ''' ! Vom User definierte Profilänge ist ohne Zugaben und in mm  !
    ''' </summary>
    ''' <param name="piLage">Ax oder Ay </param>
    ''' <param name="piIdx">VSTprofile-Index</param>
    ''' <returns>Soll Länge von ax bis ex inkl Zugabe ausser Gp/Ep</returns>
    Public Function VSTI_Soll_Laenge(ByVal piLage As Short, ByVal piIdx As Short) As Double
        ' Starts from eLgIxIy divided by 10. For a profile whose kz bits (mask 24) match the
        ' requested direction, it subtracts the outer length of every BS1zwbld entry listed in
        ' BSidbp for that profile. For example, 12000 gives 1200, and one listed entry of 500
        ' leaves 1150.
        Dim ilZ As Integer
        ilZ = csFehlerzeile
        csFehlerzeile = 6037142

        Dim ilj As Short
        Dim ilpnr As Short
        Dim illg As Double
        illg = VSTprofile(piIdx).eLgIxIy / 10
        ' Kind 1 reads the profile number through BS1koppueb and kind 4 uses iIdx directly. Any
        ' other kind gives 0 and skips the deductions.
        Select Case VSTprofile(piIdx).iWas
            Case 1     ' Bauteile RG/BG
                ilpnr = BS1koppueb(VSTprofile(piIdx).iIdx).pnr
            Case 4     ' AP/PP
                ilpnr = VSTprofile(piIdx).iIdx
            Case Else
                ilpnr = 0
        End Select
        If ilpnr > 0 Then
            ' Direction 0 needs exactly bit value 8 and direction 1 exactly bit value 16 in kz; a
            ' kz with both bits set matches neither.
            If ((Asc_C(BS1prs(ilpnr).kz) And 24) = 8 AndAlso piLage = 0) OrElse _
                             ((Asc_C(BS1prs(ilpnr).kz) And 24) = 16 AndAlso piLage = 1) Then
                For ilj = 1 To BSiz.idbp        ' Sind die Zugaben schon eingesetzt?
                    If BSidbp(ilj).pnr = ilpnr Then
                        illg = illg - (AbstandAnachB(BS1zwbld(BSidbp(ilj).bldnr).aussen.ax, BS1zwbld(BSidbp(ilj).bldnr).aussen.ay, BS1zwbld(BSidbp(ilj).bldnr).aussen.ex, BS1zwbld(BSidbp(ilj).bldnr).aussen.ey) / 10)
                    End If
                Next ilj
            End If
        End If
        VSTI_Soll_Laenge = illg
        csFehlerzeile = ilZ
    End Function
#End Region

#Region "Aufdopplungen zählen"

    ''' <summary>
    ''' Registers each undivided add-on piece of the element as an Ix or Iy profile, depending on
    ''' piLage, and raises piStufe to the highest layer found. The caller's piStufe is the starting
    ''' value, so with 0 and layers 1 and 3 it ends as 3.
    ''' </summary>
    Public Sub VSTI_SucheAufdopplungen(ByVal piLage As Short, ByVal piWas As Short, ByVal piIdx As Short, ByRef piStufe As Short)
        Dim ilZ As Integer
        ilZ = csFehlerzeile
        csFehlerzeile = 6037144
        Dim ilj As Short
        Dim ilc As Short

        ' The element's snr selects the BS1zwbld record whose anzaufd decides whether the add-on
        ' list is scanned at all.
        ilc = BS1bld(piIdx).snr
        If BS1zwbld(ilc).anzaufd > 0 Then
            For ilj = 1 To BS1z.aufdf
                ' Entries are skipped when their pointer is 0 or less, when bit value 8 of kz is
                ' set, when they belong to another element, or when they are marked as divided.
                If (BS1aufdf(ilj) > 0) _
                        AndAlso ((Asc_C(BS1aufd(BS1aufdf(ilj)).kz) And 8) = 0) _
                        AndAlso (BS1aufd(BS1aufdf(ilj)).snr = ilc) _
                        AndAlso (Not BS1aufd(BS1aufdf(ilj)).bGeteilt) Then
                    ' piLage 1 registers an Ix profile and every other value registers an Iy
                    ' profile; in both cases the type value 8 is passed.
                    If piLage = 1 Then
                        VSTI_IxProfilAufnehmen(piWas, piIdx, 8, BS1aufdf(ilj), BS1aufd(BS1aufdf(ilj)).stdptr, BS1aufd(BS1aufdf(ilj)).iSchicht)
                    Else
                        VSTI_IyProfilAufnehmen(piWas, piIdx, 8, BS1aufdf(ilj), BS1aufd(BS1aufdf(ilj)).stdptr, BS1aufd(BS1aufdf(ilj)).iSchicht)
                    End If
                    If BS1aufd(BS1aufdf(ilj)).iSchicht > piStufe Then
                        piStufe = BS1aufd(BS1aufdf(ilj)).iSchicht
                    End If
                End If
            Next ilj
        End If
        csFehlerzeile = ilZ
    End Sub

    ''' <summary>
    ''' Without the coupling bits (mask 24) the length is the profile's own coordinate distance.
    ''' Otherwise it sums the lengths of the matching elements separately for the two sides and
    ''' returns the shorter sum.
    ''' </summary>
    Public Function VSTI_ProfilAufnehmen_LaengeKopplung(ByVal piPnr As Short) As Single
        Dim ilZ As Integer
        ilZ = csFehlerzeile
        csFehlerzeile = 6037146
        Dim ilBld As Short
        Dim ilSnr As Short
        Dim l As Single
        Dim lu As Single
        Dim lo As Single

        If ((Asc_C(BS1prs(piPnr).kz) And 24) = 0) Then
            l = AbstandAnachB(BS1prs(piPnr).koord.ax, BS1prs(piPnr).koord.ay, _
                              BS1prs(piPnr).koord.ex, BS1prs(piPnr).koord.ey)
        Else        ' Kopplung
            ' Coupled elements are recognised by snr equal to 1000 plus the profile number, and
            ' elements with fz "F" are excluded.
            ilSnr = 1000 + piPnr
            For ilBld = 1 To BS1z.bld
                If BS1bld(ilBld).fz <> "F" Then
                    If BS1bld(ilBld).snr = ilSnr Then
                        l = AbstandAnachB(BS1bld(ilBld).aussen.ax, BS1bld(ilBld).aussen.ay, BS1bld(ilBld).aussen.ex, BS1bld(ilBld).aussen.ey)
                        ' kurs codes 1 to 4 add to lu and all others to lo. For example, lu 300 +
                        ' 200 = 500 and lo 450 return 450; with no matching element both stay 0.
                        If InStr("1234", BS1bld(ilBld).kurs) > 0 Then
                            lu = lu + l
                        Else
                            lo = lo + l
                        End If
                    End If
                End If
            Next ilBld
            l = Minimum(lo, lu)
        End If
        VSTI_ProfilAufnehmen_LaengeKopplung = l
        csFehlerzeile = ilZ
    End Function

#End Region

    ''' <summary>
    ''' Returns glass weight per area divided by thickness and by 10000, or 0.00025 when the glazing
    ''' is of an unsupported kind or no weight is found. For example, weight 25 and thickness 10
    ''' give 25 / 10 / 10000 = 0.00025.
    ''' </summary>
    Public Function VSTI_FlgGrDiagrammCheckOk_SpezifischesGewicht(ByVal piFeldNr As Short) As Double
        Dim ilZ As Integer

        ilZ = csFehlerzeile
        csFehlerzeile = 6037148

        Dim ilflgs As Short
        Dim ili As Short
        Dim ilVt As Short
        Dim ilFuGGP As Short
        Dim ilPtr As Short
        Dim elw As Single
        Dim elDicke As Single
        Dim slw As String = String.Empty

        ' The default is set first so that every early exit below returns it.
        VSTI_FlgGrDiagrammCheckOk_SpezifischesGewicht = 0.00025

        ' As in VSTI_FlgProfileAnpassen, a kz character above "Z" means two glazing groups are
        ' checked.
        If Asc_C(BSfeldueb(piFeldNr).kz) > Asc("Z") Then
            ilflgs = 2
        Else
            ilflgs = 1
        End If
        For ili = 1 To ilflgs       ' Gruppenverglasung prüfen
            ilVt = BSfeldueb(piFeldNr).gptr(ili)
            ilPtr = ilVt
            If ilPtr > 0 Then
                ' Each group is a ring linked by wptr, and the walk ends when it comes back to the
                ' first entry.
                Do
                    ' Entries whose filling pointer is outside 1 to BSz.fuell are not checked.
                    If BSglasupd(ilPtr).fuptr > 0 And BSglasupd(ilPtr).fuptr <= BSz.fuell Then
                        ilFuGGP = GEWICHT_GlasSandwich_HoleKennung(BSglasupd(ilPtr).fuptr)
                        ' Kind 4 passes, kind 16 passes only for a sandwich product, and any other
                        ' kind returns the default.
                        Select Case ilFuGGP
                            Case 4     ' Einfachverglasung
                            Case 16     ' Gruppenverglasung
                                If gtGlasProdukt(BSfuellDaten(BSglasupd(ilPtr).fuptr).iPtrGPakt).bSandwich Then
                                Else
                                    ' The marker is restored before each early exit, because Exit
                                    ' Function skips the restore at the end.
                                    csFehlerzeile = ilZ
                                    Exit Function
                                End If
                            Case Else
                                csFehlerzeile = ilZ
                                Exit Function
                        End Select
                    End If
                    ilPtr = BSglas(ilPtr).wptr
                Loop Until ilPtr = ilVt
            End If
        Next ili

        ' The weight comes only from the first entry of group 1. Kind 4 uses the standard weight
        ' table and the total thickness, and the other kinds use the area weight and the product
        ' thickness.
        ilVt = BSfeldueb(piFeldNr).gptr(1)
        ilPtr = ilVt
        If ilPtr > 0 Then
            If BSglasupd(ilPtr).fuptr > 0 And BSglasupd(ilPtr).fuptr <= BSz.fuell Then
                ilFuGGP = GEWICHT_GlasSandwich_HoleKennung(BSglasupd(ilPtr).fuptr)
                If ilFuGGP = 4 Then     ' Einfachverglasung
                    slw = RTrim(BSfuellDaten(BSglasupd(ilPtr).fuptr).tFuEin.sStandard.Value)
                    elw = GEWICHT_Holen(2, slw)
                    elDicke = BSfuellDaten(BSglasupd(ilPtr).fuptr).iGesDicke
                Else
                    elw = FLLG_GewichtQm(piFeldNr, BSglasupd(ilPtr).fuptr, True)
                    elDicke = gtGlasProdukt(BSfuellDaten(BSglasupd(ilPtr).fuptr).iPtrGPakt).eDicke
                End If
                ' A weight of 0 or less keeps the default.
                If elw > 0 Then
                    VSTI_FlgGrDiagrammCheckOk_SpezifischesGewicht = elw / elDicke / 10000
                End If
            End If
        End If
        csFehlerzeile = ilZ
    End Function

#End Region

End Module
