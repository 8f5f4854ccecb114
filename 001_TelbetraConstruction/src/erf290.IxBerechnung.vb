' Checks the second moments of area (Ix, and Iy in the second half) of the profiles at each
' Doppelstelle in VSTdoIx / VSTdoIy against a required value derived from wind load, span and the
' widest adjacent field or glass. For each Doppelstelle the profiles are gathered into a small
' iProf array, their Aufbau entries in SSKhpvstaufbau are reordered by Ix or Iy, and the summed
' actual value is compared with the required value from the matching _Soll function. While the
' requirement is not met, the code steps each profile to its next Aufbau on the current level
' (iFwert), then raises the level up to iFmax, and recomputes after every change. When no option
' is left, an error entry is recorded under the class number cleared at the start. The chosen
' Aufbau numbers are finally copied back into VSTprofile except for profiles flagged
' bAufbauNrChange.
Partial Public Module erf290

    Public Sub VSTI_IxBerechnung()
        Dim PS_APP_ERR As Integer
        Dim iKlassNr As Short
        Dim index1 As Short, index2 As Short, i As Short
        Dim iz As Short, izz As Short
        Dim iKeys As Short, iSpr As Short, izzstart As Short, iIdxSoll As Short
        Dim iFwert As Short, iFmax As Short
        Dim ifraus As Boolean, bAlleriffel As Boolean
        Dim saz As String = String.Empty
        Dim fund As Single, fvor As Single, fnach As Single

        ' Every routine here saves the current Public50.csFehlerzeile, sets its own value for the
        ' duration of the call and restores the saved value on exit, so nested calls leave the
        ' caller's value intact.
        PS_APP_ERR = Public50.csFehlerzeile
        Public50.csFehlerzeile = 6037066

        Dim iProf(1) As Types.VstIxIyErmittlung 'max. 2 - 2020-07-14
        Utility.Initialize(iProf)

        'Init-Wert setzen:
        iKlassNr = ALLG_FEHL_KlassNr(11, 105)
        ' Clears all previous error entries of this class before the run, so each call reports
        ' only the Doppelstellen that fail now.
        Call ALLG_FEHL_loeschen(1, iKlassNr, iKlassNr, 0, 0)

        ' Each Doppelstelle is handled on its own: the profile list, the level iFwert and the
        ' error flag are reset per pass, and only the sorted SSKhpvstaufbau order and the
        ' written-back Aufbau numbers carry over to later passes.
        For index1 = 1 To VSTz.iDoIx
            ifraus = False
            i = 0
            ' ReDim plus Initialize drops the profiles gathered for the previous Doppelstelle, so
            ' iProf restarts with two empty slots; the routines below only use indices 1 to i.
            ReDim iProf(1) '2020-10-12
            Utility.Initialize(iProf)

            'Alle Profile zur Doppelstelle holen
            Call VSTI_IxBerechnung_HoleProfile(index1, i, iProf, iFmax)

            ' Bei Alu plus nicht sortieren, da dort die Auswahl bereits vorgenommen wurde - 2020-09-11
            If Not CSaftmerk.material.IsAluPlus Then
                ' Prüfen, ob mehrere Aufbauten möglich sind
                ' Dann Aufbauten sortieren, gröter Ix oben!
                For index2 = 1 To i
                    ' Selection-style pass over the Aufbau range of each profile's main profile
                    ' (iVptr to iVptr + iVanz - 1): every earlier entry iz is compared with each
                    ' later entry izz and the pair is swapped when iz has the larger eIx.
                    iSpr = SSKhpv(VSTprofile(iProf(index2).iIdxProf).iStdPtr).iPtrHP
                    ' The outer loop stops one entry short of the range end, because the inner
                    ' loop always starts at iz + 1; with iVanz of 0 or 1 neither loop runs.
                    For iz = SSKhp(iSpr).iVptr To (SSKhp(iSpr).iVptr + SSKhp(iSpr).iVanz) - 2
                        izzstart = iz + 1
                        For izz = izzstart To (SSKhp(iSpr).iVptr + SSKhp(iSpr).iVanz) - 1
                            If SSKhpvstaufbau(iz).eIx > SSKhpvstaufbau(izz).eIx Then
                                'VariantenPtr in Aufbauten umsetzen
                                For iKeys = SSKhpvstaufbau(iz).iPptr To SSKhpvstaufbau(iz).iPptr + SSKhpvstaufbau(iz).iPanz - 1
                                    ' Before the two Aufbau records trade places, the profile rows
                                    ' that point back to them (iPptr/iPanz ranges) are redirected
                                    ' to the new positions, so the iPtrAufbau back-references stay
                                    ' valid after Swap.
                                    SSKhpvstaufbauprof(iKeys).iPtrAufbau = izz
                                Next
                                For iKeys = SSKhpvstaufbau(izz).iPptr To SSKhpvstaufbau(izz).iPptr + SSKhpvstaufbau(izz).iPanz - 1
                                    SSKhpvstaufbauprof(iKeys).iPtrAufbau = iz
                                Next
                                Swap(SSKhpvstaufbau(iz), SSKhpvstaufbau(izz))
                            End If
                        Next
                    Next
                Next
            End If

            ' iFwert is the level currently being searched; it starts at 0 and only grows, so a
            ' level that has been left is never revisited for this Doppelstelle.
            iFwert = 0
            bAlleriffel = False
            ' Each pass recomputes the summed Ix from the profiles' current Aufbau numbers; the
            ' loop ends either by Exit Do when the sum is enough, or through ifraus after an error
            ' has been recorded.
            Do
                fund = 0
                'Profile Aufbauenweise durchaddieren
                For index2 = 1 To i
                    'Berechnung Ix-Wert
                    fund = fund + VSTI_IxBerechnung_IxWert(index2, iProf)
                Next
                ' Only Pfosten/Riegel with more than one profile and Stulp get a factor from
                ' SSKvorbeleg(1); for every other iWas the plain sum is compared.
                Select Case VSTdoIx(index1).iWas
                    Case 4 'Pfosten/Riegel
                        If i > 1 Then
                            fund = fund * SSKvorbeleg(1).eFaktorPfRi
                        End If
                    Case 5 'Stulp ***liegend***
                        ' The reduction factor is taken from the first gathered profile only, even
                        ' when two profiles are summed.
                        fvor = VSTI_IxBerechnung_StulpAbminderungsfaktor(iProf(1).iIdxProf)
                        fund = fund * SSKvorbeleg(1).eFaktorStlp * fvor
                End Select
                'Soll-Ix-Wert ermitteln
                fnach = VSTI_IxBerechnung_Soll((index1))

                ' For Alu plus the required value is written into the first profile's eIx on every
                ' pass, overwriting whatever value that record held before.
                If CSaftmerk.material.IsAluPlus Then
                    VSTprofile(iProf(1).iIdxProf).eIx = fnach
                End If

                ' A requirement equal to the sum counts as fulfilled; only a strictly larger
                ' required value starts the search.
                If fnach > fund Then
                    'Profil tauschen oder stärkeres Profil suchen
                    'kein alternativen Aufbau
                    ' Bei Alu plus gibt es generell keinen Folge-Aufbau (gleicher Platz) - 2020-09-11
                    While True
                        ' Searching is only allowed when no repeat has been detected yet
                        ' (bAlleriffel), the material is not Alu plus, yFlgVstAusw is not 2, and
                        ' at least one changeable profile sits on the current level.
                        If Not bAlleriffel AndAlso Not CSaftmerk.material.IsAluPlus AndAlso SSKvorbeleg(1).yFlgVstAusw <> 2 AndAlso VSTI_ProfileAufStufeVorhanden(iFwert, i, iProf) Then
                            If VSTI_FolgeAufbauNrVorhanden(iFwert, i, iProf) Then
                                ' Advances every eligible profile one Aufbau further; Continue Do
                                ' skips the rest of the While and starts a fresh Do pass, so the
                                ' new sum is compared before anything else is tried.
                                Call VSTI_HoleNaechsteAufbauNr(iFwert, i, iProf, bAlleriffel)
                                Continue Do
                            Else
                                ' No profile on this level has a further Aufbau, so the level is
                                ' raised and the per-profile history strings are cleared, because
                                ' repeat detection only applies within one level; the While then
                                ' runs again with the new level.
                                iFwert = iFwert + 1
                                For index2 = 1 To i
                                    iProf(index2).sListeAufbauNr = ""
                                Next
                            End If

                            'Profile mit aufbauenweise hochstufen
                            'Profile durchlaufen, max. eine Stufe heraufsetzen
                            ' Bei Alu plus gibt es generell keinen neuen Profil (andereren Platz) - 2020-09-11
                        ElseIf Not bAlleriffel AndAlso Not CSaftmerk.material.IsAluPlus AndAlso SSKvorbeleg(1).yFlgVstAusw <> 2 AndAlso iFwert < iFmax Then
                            ' Reached when no profile sits on the current level but the level is
                            ' still below iFmax; with iFmax left at -1 this branch can never fire,
                            ' since iFwert starts at 0.
                            iFwert = iFwert + 1
                            For index2 = 1 To i
                                iProf(index2).sListeAufbauNr = ""
                            Next
                        Else
                            ' Every option is used up or blocked, so the shortfall is reported
                            ' below with the current, last tried Aufbau combination.
                            Exit While
                        End If
                    End While
                    ' Setting ifraus makes Loop Until end the Do after the error entry, so each
                    ' failing Doppelstelle produces exactly one entry per call.
                    ifraus = True

                    'Ausgabe
                    Select Case VSTdoIx(index1).iWas
                        Case 1 'Pfosten
                            iIdxSoll = 0
                        Case 3, 4 'Sprosse, PfRi
                            iIdxSoll = 1
                        Case 2 'Riegel
                            iIdxSoll = 2
                        Case 5 'Stulp
                            iIdxSoll = 3
                        Case 7 'Glasleiste
                            iIdxSoll = 5
                    End Select
                    ' The status text chosen by iIdxSoll and the profile's short name are put in
                    ' front of whatever csanzeige holds after ALLG_FuelleFehlerwerte is called
                    ' with the actual value, "<" and the required value.
                    Call ALLG_FuelleFehlerwerte(fund, "<", fnach)
                    ' iStdPtr values above 5000 address SSKevsys by offset, e.g. 5003 reads
                    ' SSKevsys(3); values from 1 to 5000 go through SSKhpv to the main profile in
                    ' SSKhp, and 0 or less gives an empty name.
                    If VSTdoIx(index1).iStdPtr > 5000 Then      'Kompos
                        saz = SSKevsys(VSTdoIx(index1).iStdPtr - 5000).sKbez
                    ElseIf VSTdoIx(index1).iStdPtr > 0 Then
                        saz = SSKhp(SSKhpv(VSTdoIx(index1).iStdPtr).iPtrHP).sKbez
                    Else
                        saz = ""
                    End If
                    csanzeige = VSTStatusTexte(iIdxSoll) & " " & saz & " " & csanzeige
                    Call ALLG_FEHL_aufnehmen(1, iKlassNr, VSTdoIx(index1).iIdx, csanzeige, 8241, False) 'Erffz14
                Else
                    Exit Do
                End If

            Loop Until ifraus

            ' Writes the final Aufbau number back even after an error, so a failed check still
            ' leaves the last tried combination in VSTprofile; profiles flagged bAufbauNrChange
            ' are never touched.
            If Not CSaftmerk.material.IsAluPlus Then
                For index2 = 1 To i
                    If Not VSTprofile(iProf(index2).iIdxProf).bAufbauNrChange AndAlso _
                     VSTprofile(iProf(index2).iIdxProf).iAufbauNr <> iProf(index2).iAufbauNr Then
                        VSTprofile(iProf(index2).iIdxProf).iAufbauNr = iProf(index2).iAufbauNr
                    End If
                Next
            End If
        Next

        Public50.csFehlerzeile = PS_APP_ERR
    End Sub

    ''' <summary>
    ''' Collects into ptIxProf every VSTprofIx entry whose iIdxWo/iWo match the Doppelstelle's
    ''' iIdx/iWas, incrementing piAnz through the adding helper; piMaxStufe starts at -1 and is
    ''' passed on to that helper for each addition.
    ''' </summary>
    Public Sub VSTI_IxBerechnung_HoleProfile(ByVal piIdx As Short, ByRef piAnz As Short, _
     ByRef ptIxProf() As Types.VstIxIyErmittlung, ByRef piMaxStufe As Short)
        Dim PS_APP_ERR As Integer
        Dim index1 As Short, index2 As Short, index3 As Short, i2 As Short

        PS_APP_ERR = Public50.csFehlerzeile
        Public50.csFehlerzeile = 6037068

        piMaxStufe = -1

        For index1 = 1 To VSTz.iProfIx
            'Profile finden
            If VSTprofIx(index1).iIdxWo = VSTdoIx(piIdx).iIdx _
             AndAlso VSTprofIx(index1).iWo = VSTdoIx(piIdx).iWas Then
                'Profile finden, auch bei Bgrp
                If VSTprofIx(index1).iStdPtrWas < 5000 AndAlso SSKhpv(VSTprofIx(index1).iStdPtrWas).bIstProfilBgrp Then
                    'Bei Systembautiefengruppe nur nicht H-Hauptprofile suchen
                    i2 = 0
                    ' For a Bgrp profile the helper is called once per component of type "H",
                    ' numbered 1, 2, … in component order; e.g. components H, X, H give calls with
                    ' 1 and 2, and a group without "H" components adds nothing.
                    For index2 = 1 To SSKhpv(VSTprofIx(index1).iStdPtrWas).iBpanz
                        index3 = SSKhpv(VSTprofIx(index1).iStdPtrWas).iBpptr + (index2 - 1)
                        If SSKbp(index3).sProfArt = "H" Then
                            i2 = i2 + 1
                            VSTI_IxBerechnung_HoleProfile_Hinzu(index1, i2, piAnz, ptIxProf, piMaxStufe)
                        End If
                    Next
                Else
                    ' AndAlso keeps SSKhpv from being indexed with a value of 5000 or more; such
                    ' entries and non-Bgrp profiles are added once with number 0.
                    Call VSTI_IxBerechnung_HoleProfile_Hinzu(index1, 0, piAnz, ptIxProf, piMaxStufe)
                End If
            End If
        Next

        Public50.csFehlerzeile = PS_APP_ERR
    End Sub

    ''' <summary>
    ''' Returns the Ix contribution of one gathered profile; an iIdxProf of 0 yields 0. The value
    ''' starts from the main profile's eIx, and then a length-based entry (Alu plus) or the entry of
    ''' the profile's current Aufbau is added or used.
    ''' </summary>
    Public Function VSTI_IxBerechnung_IxWert(ByVal piIdx As Short, _
     ByRef ptIxProf() As Types.VstIxIyErmittlung) As Single
        ' Return IxWert oder IyWert --> PS 13.10.92
        Dim PS_APP_ERR As Integer
        Dim index2 As Short, index As Short
        Dim iIdxprof As Short
        Dim iStdPtr As Short
        Dim fwert As Single

        PS_APP_ERR = Public50.csFehlerzeile
        Public50.csFehlerzeile = 6037070


        iIdxprof = ptIxProf(piIdx).iIdxProf
        fwert = 0
        If iIdxprof > 0 Then
            iStdPtr = VSTprofile(iIdxprof).iStdPtr
            ' This base value is read for every profile, including those whose Ix is then replaced
            ' by the Alu plus length table below.
            fwert = SSKhp(SSKhpv(iStdPtr).iPtrHP).eIx

            If CSaftmerk.material.IsAluPlus Then
                ' Wir sollen aus dem Haupt-Profil-IX die spez Komponenten holen
                If SSKhpv(iStdPtr).bIstProfilBgrp Then
                    ' For Bgrp, each "H" component contributes the Ix of its own length table; VB
                    ' evaluates the For bounds once, so reassigning iStdPtr inside the loop does
                    ' not change the component range being scanned.
                    For index2 = SSKhpv(iStdPtr).iBpptr To SSKhpv(iStdPtr).iBpptr + SSKhpv(iStdPtr).iBpanz - 1
                        If SSKbp(index2).sProfArt = "H" Then
                            iStdPtr = SSKbp(index2).iPtrHP
                            For index = SSKhpv(iStdPtr).iIxptr To SSKhpv(iStdPtr).iIxptr + SSKhpv(iStdPtr).iIxanz - 1
                                ' Takes the first table entry, in table order, whose length is at
                                ' least the profile length; e.g. profile length 2400 with entries
                                ' for 2000 and 3000 uses the 3000 entry, and if every entry is
                                ' shorter nothing is added.
                                If VSTprofile(iIdxprof).eLg <= SSKhpvix(index).eLg Then
                                    fwert = fwert + SSKhpvix(index).eIx
                                    Exit For
                                End If
                            Next
                        End If
                    Next
                Else
                    For index = SSKhpv(iStdPtr).iIxptr To SSKhpv(iStdPtr).iIxptr + SSKhpv(iStdPtr).iIxanz - 1
                        If VSTprofile(iIdxprof).eLg <= SSKhpvix(index).eLg Then
                            ' Here the table value replaces the base value instead of being added
                            ' to it.
                            fwert = SSKhpvix(index).eIx
                            Exit For
                        End If
                    Next
                End If
            Else
                ' Profiles with iStdPtr of 5000 or more get no Aufbau share and keep just the base
                ' value.
                If iStdPtr < 5000 Then 'Glasleiste
                    If SSKhpv(iStdPtr).bIstProfilBgrp Then
                        For index2 = SSKhpv(iStdPtr).iBpptr To SSKhpv(iStdPtr).iBpptr + SSKhpv(iStdPtr).iBpanz - 1
                            If SSKbp(index2).sProfArt = "H" Then
                                iStdPtr = SSKbp(index2).iPtrHP
                                For index = SSKhp(SSKhpv(iStdPtr).iPtrHP).iVptr To SSKhp(SSKhpv(iStdPtr).iPtrHP).iVptr + SSKhp(SSKhpv(iStdPtr).iPtrHP).iVanz - 1
                                    ' Adds the eIx of the Aufbau record whose iNr equals the
                                    ' profile's current iAufbauNr, so each step made by
                                    ' VSTI_HoleNaechsteAufbauNr changes the result; without a
                                    ' match only the base value remains.
                                    If SSKhpvstaufbau(index).iNr = ptIxProf(piIdx).iAufbauNr Then
                                        fwert = fwert + SSKhpvstaufbau(index).eIx
                                        Exit For
                                    End If
                                Next
                            End If
                        Next
                    Else
                        For index = SSKhp(SSKhpv(iStdPtr).iPtrHP).iVptr To SSKhp(SSKhpv(iStdPtr).iPtrHP).iVptr + SSKhp(SSKhpv(iStdPtr).iPtrHP).iVanz - 1
                            If SSKhpvstaufbau(index).iNr = ptIxProf(piIdx).iAufbauNr Then
                                fwert = fwert + SSKhpvstaufbau(index).eIx
                                Exit For
                            End If
                        Next
                    End If
                End If
            End If
        End If

        VSTI_IxBerechnung_IxWert = fwert

        Public50.csFehlerzeile = PS_APP_ERR
    End Function

    ''' <summary>
    ''' Linear search for the first VSTprofile entry with matching iWas, iIdx and iBgrpNr; returns 0
    ''' when none matches, and with duplicates the lowest index wins.
    ''' </summary>
    Public Function VSTI_HoleIdxBerechnung(ByVal piWas As Short, ByVal piIdx As Short, ByVal piBgrpNr As Short) As Short
        ' Returns: Index auf VSTprofile
        Dim PS_APP_ERR As Integer
        Dim index As Short

        PS_APP_ERR = Public50.csFehlerzeile
        Public50.csFehlerzeile = 6037072

        VSTI_HoleIdxBerechnung = 0
        For index = 1 To VSTz.iProfile
            If VSTprofile(index).iWas = piWas _
             AndAlso VSTprofile(index).iIdx = piIdx _
             AndAlso VSTprofile(index).iBgrpNr = piBgrpNr Then
                VSTI_HoleIdxBerechnung = index
                Exit For
            End If
        Next

        Public50.csFehlerzeile = PS_APP_ERR
    End Function

    ''' <summary>
    ''' Required Ix for one Doppelstelle: for each of the two sides that has fields (or glasses for
    ''' Glasleiste), the widest field width and the span length feed the bending formula below, and
    ''' the results of both sides are added.
    ''' </summary>
    Public Function VSTI_IxBerechnung_Soll(ByVal piIdx As Short) As Single
        Dim PS_APP_ERR As Integer
        Dim index As Short, index2 As Short, index3 As Short, codein As Short
        Dim iProfIdx As Short, iBgrp As Short
        Dim pfanz(1) As Short, pfbptr(1) As Short, pfptr(1) As Short
        Dim iE As Integer
        Dim fSoll As Single, fFeldIx As Single
        Dim fDoSum As Double, fYkMax As Double, fLaenge As Double, fyk As Double, fDurchbieg As Double
        Dim [xor] As New Types.echtkoord

        PS_APP_ERR = Public50.csFehlerzeile
        Public50.csFehlerzeile = 6037074

        ' iE is the E in the formula given below and only depends on the material flag.
        If CSaftmerk.material.IsPlastics Then
            iE = 210000
        Else
            iE = 70000
        End If
        'Fehlerhafte Doppelstellen vorher aus dem Bestand nehmen!

        'Anzahl Profile pro Doppelstelle ermitteln
        If VSTdoIx(piIdx).iWas = 7 Then 'Glasleiste
            ' The helpers return the count per side in pfanz(0)/pfanz(1) and all entries of both
            ' sides in one list pfptr.
            Call VSTI_HoleGlaeser(VSTdoIx(piIdx).iWas, VSTdoIx(piIdx).iIdx, pfanz(0), pfanz(1), pfptr)
        Else
            Call VSTI_HoleFelder(VSTdoIx(piIdx).iWas, VSTdoIx(piIdx).iIdx, pfanz(0), pfanz(1), pfptr, False, False)
        End If

        ' pfbptr gives each side's offset into pfptr; e.g. pfanz(0)=2, pfanz(1)=3 makes side 0
        ' read pfptr(1..2) and side 1 read pfptr(3..5).
        pfbptr(0) = 0
        pfbptr(1) = pfanz(0)

        'Profil vom Typ Bgrp testen! 'PS 5.3.98
        iBgrp = 0
        ' iBgrp becomes 1 only for a Bgrp profile with at least one "H" component, and is used as
        ' the BgrpNr when the matching VSTprofile entry is looked up.
        index3 = VSTdoIx(piIdx).iStdPtr
        If index3 < 5000 Then
            If SSKhpv(index3).bIstProfilBgrp Then
                For index2 = 1 To SSKhpv(index3).iBpanz
                    index = SSKhpv(index3).iBpptr + (index2 - 1)
                    If SSKbp(index).sProfArt = "H" Then
                        iBgrp = 1
                        Exit For
                    End If
                Next
            End If
        End If

        'IdxBerechnung (iBgrp) entspricht hier bTyp=0
        iProfIdx = VSTI_HoleIdxBerechnung(VSTdoIx(piIdx).iWas, VSTdoIx(piIdx).iIdx, iBgrp)

        'maximalen Durchbiegungswert
        fYkMax = SSKwindzone(gtSpezDat.iWindZone).eWindlast / 1000000.0F

        ' fYkMax is the zone's wind load divided by 1,000,000 and is the same for both sides.
        For index = 0 To 1
            If pfanz(index) > 0 Then
                fDoSum = 0

                fLaenge = VSTI_Soll_Laenge(index, iProfIdx)
                ' The allowed deflection is span / zone divisor, capped at 1.5, with 1.5 also used
                ' when the divisor is 0 to avoid a division by zero; e.g. span 2000 with divisor
                ' 200 gives 10, capped to 1.5, and span 200 with divisor 200 gives 1.0.
                If SSKwindzone(gtSpezDat.iWindZone).eDurchbiegung = 0 Then
                    fDurchbieg = 1.5
                Else
                    fDurchbieg = fLaenge / SSKwindzone(gtSpezDat.iWindZone).eDurchbiegung
                    If fDurchbieg > 1.5 Then fDurchbieg = 1.5
                End If

                ' Bei Riegel größte Felder auswählen - 2020-09-18
                Select Case VSTdoIx(piIdx).iWas
                    Case 7 'Glasleiste
                        For index2 = 1 To pfanz(index)
                            ' Side 1 entries start after all side 0 entries, hence the offset from
                            ' pfbptr.
                            index3 = pfbptr(index) + index2
                            codein = VSTanlglas(pfptr(index3)).iGlasNr
                            ' GRZ_glas (or GRZ_Urfeld below) fills the reusable [xor] with the
                            ' extent coordinates of the glass or field, from which the width is
                            ' taken.
                            erf164.GRZ_glas(codein, [xor], " ", 0, 0, 0, False, False)
                            'Berechnungsbreite für Ret-Profile
                            If VSTprofile(iProfIdx).bSenkrecht Then
                                ' A vertical profile uses the horizontal extent and a horizontal
                                ' one the vertical extent, divided by 20; e.g. ex - ax = 1000
                                ' gives 50.
                                fFeldIx = ([xor].ex - [xor].ax) / 20.0F
                            Else
                                fFeldIx = ([xor].ey - [xor].ay) / 20.0F
                            End If
                            ' Despite its name, fDoSum ends up holding the largest width of the
                            ' side, not a sum; it is 0 again for each side.
                            If fFeldIx > fDoSum Then fDoSum = fFeldIx
                        Next
                    Case Else
                        For index2 = 1 To pfanz(index)
                            index3 = pfbptr(index) + index2
                            codein = VSTanlfeld(pfptr(index3)).iFeldNr
                            With BSfeldueb(codein)
                                GRZ_Urfeld(.urptr, [xor], " ", 0, 0, True)
                            End With
                            'Berechnungsbreite für Ret-Profile
                            If VSTprofile(iProfIdx).bSenkrecht Then
                                fFeldIx = ([xor].ex - [xor].ax) / 20.0F
                            Else
                                fFeldIx = ([xor].ey - [xor].ay) / 20.0F
                            End If
                            If fFeldIx > fDoSum Then fDoSum = fFeldIx
                        Next
                End Select

                ' PS 13.10.92 ----> soll=dg*Loe^4*(25-40*xx^2+16*xx^4)/(1920*E*b)

                fyk = fYkMax * fLaenge ^ 4 * fDoSum * _
                 (25 - 40 * (fDoSum / fLaenge) ^ 2 + 16 * (fDoSum / fLaenge) ^ 4) / (1920 * iE * fDurchbieg)


                ' fSoll starts at 0 by VB default and collects the value of each side that has
                ' entries; a side without entries adds nothing, so no fields on either side gives
                ' 0.
                fSoll = fSoll + fyk
            End If
        Next
        VSTI_IxBerechnung_Soll = fSoll

        Public50.csFehlerzeile = PS_APP_ERR
    End Function

    ''' <summary>
    ''' Returns False as soon as a second BS1bld entry other than type "F" shares the snr and kurs
    ''' of entry piIdx; the count includes piIdx itself when it is not an "F" entry, so one match
    ''' means True.
    ''' </summary>
    Public Function VSTI_NichtGeteilt(ByVal piIdx As Short) As Boolean
        Dim PS_APP_ERR As Integer
        Dim i As Short, iSprossen As Short, iId As Short
        Dim sKurs As String = String.Empty
        'Wird nur für Betrachtung FB-Profil benötigt,
        'um festzustellen, ob es sich um zwei Sprossen an einem Flügel handelt
        'Wird FLEX-Anwendungen gemacht, muss mehr geprüft werden!!!!
        'PS 22.7.96 ----------------------------------------------------------

        PS_APP_ERR = Public50.csFehlerzeile
        Public50.csFehlerzeile = 6037076

        VSTI_NichtGeteilt = True

        iId = BS1bld(piIdx).snr
        sKurs = BS1bld(piIdx).kurs

        iSprossen = 0
        For i = 1 To BS1z.bld
            If BS1bld(i).fz <> "F" _
             AndAlso BS1bld(i).snr = iId _
             AndAlso BS1bld(i).kurs = sKurs Then
                iSprossen = iSprossen + 1
                If iSprossen > 1 Then
                    VSTI_NichtGeteilt = False
                    Exit For
                End If
            End If
        Next

        Public50.csFehlerzeile = PS_APP_ERR
    End Function

    ''' <summary>
    ''' True when any changeable profile (no bAufbauNrChange) has iStufe equal to the given level;
    ''' decides whether the level can still be searched.
    ''' </summary>
    Public Function VSTI_ProfileAufStufeVorhanden(ByVal piStufe As Short, _
     ByVal piAnz As Short, ByRef ptProf() As Types.VstIxIyErmittlung) As Boolean
        Dim PS_APP_ERR As Integer
        Dim i As Short

        PS_APP_ERR = Public50.csFehlerzeile
        Public50.csFehlerzeile = 6037078

        VSTI_ProfileAufStufeVorhanden = False
        For i = 1 To piAnz
            If Not VSTprofile(ptProf(i).iIdxProf).bAufbauNrChange AndAlso _
             ptProf(i).iStufe = piStufe Then
                VSTI_ProfileAufStufeVorhanden = True
                Exit For
            End If
        Next

        Public50.csFehlerzeile = PS_APP_ERR
    End Function

    ''' <summary>
    ''' Same test as VSTI_ProfileAufStufeVorhanden, but the profile must also still have
    ''' bWeiterSuchen set, i.e. a further Aufbau was not ruled out.
    ''' </summary>
    Public Function VSTI_FolgeAufbauNrVorhanden(ByVal piStufe As Short, _
      ByVal piAnz As Short, ByRef ptProf() As Types.VstIxIyErmittlung) As Boolean
        Dim PS_APP_ERR As Integer
        Dim i As Short

        PS_APP_ERR = Public50.csFehlerzeile
        Public50.csFehlerzeile = 6037080

        VSTI_FolgeAufbauNrVorhanden = False
        For i = 1 To piAnz
            If Not VSTprofile(ptProf(i).iIdxProf).bAufbauNrChange AndAlso _
             ptProf(i).iStufe = piStufe AndAlso ptProf(i).bWeiterSuchen Then
                VSTI_FolgeAufbauNrVorhanden = True
                Exit For
            End If
        Next

        Public50.csFehlerzeile = PS_APP_ERR
    End Function

    ''' <summary>
    ''' Moves every searchable profile on the given level to the Aufbau that follows its current one
    ''' in the (sorted) range and records the visited numbers, so a cycle can be detected; profiles
    ''' flagged bAufbauNrChange are marked as finished.
    ''' </summary>
    Public Sub VSTI_HoleNaechsteAufbauNr(ByVal piStufe As Short, _
     ByVal piAnz As Short, ByRef ptProf() As Types.VstIxIyErmittlung, ByRef pbEndlos As Boolean)
        Dim PS_APP_ERR As Integer
        Dim i As Short, iZ As Short, iDprf As Short
        Dim sDummy As String = String.Empty

        PS_APP_ERR = Public50.csFehlerzeile
        Public50.csFehlerzeile = 6037082

        'Naechste Aufbaunummer eintragen (Index ptProf() ist StdPtr)
        For i = 1 To piAnz
            If VSTprofile(ptProf(i).iIdxProf).bAufbauNrChange Then 'PS 2.7.96
                ptProf(i).bWeiterSuchen = False
            Else
                ' And evaluates both sides, which is harmless here because both are plain fields.
                If ptProf(i).iStufe = piStufe And ptProf(i).bWeiterSuchen Then
                    '2.7.96...
                    iDprf = VSTprofile(ptProf(i).iIdxProf).iStdPtr

                    ' Locates the current Aufbau number in the main profile's range; if it is not
                    ' found at all, the profile stays unchanged and keeps bWeiterSuchen.
                    For iZ = SSKhp(SSKhpv(iDprf).iPtrHP).iVptr To SSKhp(SSKhpv(iDprf).iPtrHP).iVptr + SSKhp(SSKhpv(iDprf).iPtrHP).iVanz - 1
                        If SSKhpvstaufbau(iZ).iNr = ptProf(i).iAufbauNr Then
                            ' The last entry of the range has no successor, so searching stops for
                            ' this profile and VSTI_FolgeAufbauNrVorhanden will no longer count
                            ' it.
                            If iZ = SSKhp(SSKhpv(iDprf).iPtrHP).iVptr + SSKhp(SSKhpv(iDprf).iPtrHP).iVanz - 1 Then
                                ptProf(i).bWeiterSuchen = False 'Ende erreicht
                            Else
                                ptProf(i).iAufbauNr = SSKhpvstaufbau(iZ + 1).iNr
                                sDummy = ptProf(i).iAufbauNr.ToString() & "/"
                                ' The history is a "/"-terminated list and both sides get a
                                ' leading "/", so "12/" in "3/12/" is found as "/12/" while "2/"
                                ' cannot match inside "12/"; a repeat sets pbEndlos, which blocks
                                ' any further search in the caller.
                                If InStr("/" & ptProf(i).sListeAufbauNr, "/" & sDummy) > 0 Then
                                    pbEndlos = True
                                Else
                                    ptProf(i).sListeAufbauNr = ptProf(i).sListeAufbauNr & sDummy
                                End If
                            End If
                            Exit For
                        End If
                    Next
                End If
            End If
        Next

        Public50.csFehlerzeile = PS_APP_ERR
    End Sub

    ''' <summary>
    ''' Iy counterpart of VSTI_IxBerechnung with the same search by Aufbau and level, but sorted and
    ''' summed by Iy, without the Pfosten/Riegel and Stulp factors and without the Alu plus write to
    ''' eIx; its errors go to a separate class.
    ''' </summary>
    Public Sub VSTI_IyBerechnung()
        Dim PS_APP_ERR As Integer
        Dim iKlassNr As Short
        Dim index1 As Short, index2 As Short, i As Short
        Dim iz As Short, izz As Short
        Dim iKeys As Short, iSpr As Short, izzstart As Short, iIdxSoll As Short
        Dim iFwert As Short, iFmax As Short
        Dim bMerkeVarVorhanden As Boolean, bFraus As Boolean, bAlleriffel As Boolean

        Dim sAzb As String = String.Empty
        Dim fund As Single, fsoll As Single

        PS_APP_ERR = Public50.csFehlerzeile
        Public50.csFehlerzeile = 6037084

        Dim iProf(1) As Types.VstIxIyErmittlung 'max. 2 - 2020-07-14
        Utility.Initialize(iProf)

        'Init-Wert setzen:
        iKlassNr = ALLG_FEHL_KlassNr(11, 106)
        Call ALLG_FEHL_loeschen(1, iKlassNr, iKlassNr, 0, 0)

        For index1 = 1 To VSTz.iDoIy
            bFraus = False
            i = 0
            ReDim iProf(1) '2020-10-12
            Utility.Initialize(iProf)

            'Alle Profile zur Doppelstelle holen
            Call VSTI_IyBerechnung_HoleProfile(index1, i, iProf, iFmax)

            ' Stays True unless a profile below excludes the whole Doppelstelle from the Iy check.
            bMerkeVarVorhanden = True
            If Not CSaftmerk.material.IsAluPlus Then
                ' Prüfen, ob mehrere Aufbauten möglich sind
                ' Dann Aufbauten sortieren, größter Ix oben!
                For index2 = 1 To i
                    iSpr = SSKhpv(VSTprofile(iProf(index2).iIdxProf).iStdPtr).iPtrHP
                    For iz = SSKhp(iSpr).iVptr To (SSKhp(iSpr).iVptr + SSKhp(iSpr).iVanz) - 2
                        izzstart = iz + 1
                        For izz = izzstart To SSKhp(iSpr).iVptr + SSKhp(iSpr).iVanz - 1
                            ' Same reordering as in the Ix routine, but comparing eIy; since both
                            ' routines reorder the shared SSKhpvstaufbau records, running one
                            ' after the other leaves the order of the later one.
                            If SSKhpvstaufbau(iz).eIy > SSKhpvstaufbau(izz).eIy Then
                                'VariantenPtr in Aufbauten umsetzen
                                For iKeys = SSKhpvstaufbau(iz).iPptr To SSKhpvstaufbau(iz).iPptr + SSKhpvstaufbau(iz).iPanz - 1
                                    SSKhpvstaufbauprof(iKeys).iPtrAufbau = izz
                                Next
                                For iKeys = SSKhpvstaufbau(izz).iPptr To SSKhpvstaufbau(izz).iPptr + SSKhpvstaufbau(izz).iPanz - 1
                                    SSKhpvstaufbauprof(iKeys).iPtrAufbau = iz
                                Next

                                Swap(SSKhpvstaufbau(iz), SSKhpvstaufbau(izz))
                            End If
                        Next 'end of for
                    Next 'end of for
                Next 'end of for
            End If

            'PS 2.7.96 -------------------------------------------------------------
            '... wird an der Stelle noch benoetigt
            For index2 = 1 To i
                ' Gibt Riegel etc, die nicht in die Iy-Betrachtung einbezogen werden? - 2020-08-25
                If VSTprofile(iProf(index2).iIdxProf).bKeineIyBetrachtung Then
                    ' One profile with bKeineIyBetrachtung and iWas 2, 4, 5, 6 or 13 is enough to
                    ' skip this Doppelstelle completely: no check, no error and no write-back of
                    ' Aufbau numbers.
                    Select Case VSTprofile(iProf(index2).iIdxProf).iWas
                        Case 2, 4, 5, 6, 13
                            bMerkeVarVorhanden = False
                            Exit For
                        Case Else
                            ' ok, ist ein Profil, welches betrachtet wird
                    End Select
                End If
            Next 'end of for

            ' From here on the flow matches the Ix routine step for step.
            If bMerkeVarVorhanden Then
                'PS 2.7.96 ---------------------------------------------------------

                iFwert = 0
                bAlleriffel = False
                Do
                    'IY aufaddieren
                    fund = 0
                    For index2 = 1 To i
                        'Berechnung Iy-Wert
                        fund = fund + VSTI_IyBerechnung_IyWert(index2, iProf)
                    Next index2

                    'Soll-Iy-Wert ermitteln
                    fsoll = VSTI_IyBerechnung_Soll((index1))

                    If fsoll > fund Then
                        'Profil tauschen oder stärkeres Profil suchen
                        'kein alternativen Aufbau

                        ' Bei Alu plus gibt es generell keinen Folge-Aufbau (gleicher Platz) - 2020-09-11
                        While True
                            ' Same gate as in the Ix search; when the conditions fail, the
                            ' level-raising branch is tried before the error is recorded.
                            If Not bAlleriffel AndAlso Not CSaftmerk.material.IsAluPlus AndAlso SSKvorbeleg(1).yFlgVstAusw <> 2 AndAlso VSTI_ProfileAufStufeVorhanden(iFwert, i, iProf) Then
                                If VSTI_FolgeAufbauNrVorhanden(iFwert, i, iProf) Then
                                    Call VSTI_HoleNaechsteAufbauNr(iFwert, i, iProf, bAlleriffel)
                                    Continue Do
                                Else
                                    iFwert = iFwert + 1
                                    For index2 = 1 To i
                                        iProf(index2).sListeAufbauNr = ""
                                    Next index2

                                End If

                                'Profile mit aufbauenweise hochstufen
                                'Profile durchlaufen, max. eine Stufe heraufsetzen
                                ' Bei Alu plus gibt es generell keinen neuen Profil (andereren Platz) - 2020-09-11
                            ElseIf Not bAlleriffel AndAlso Not CSaftmerk.material.IsAluPlus AndAlso SSKvorbeleg(1).yFlgVstAusw <> 2 AndAlso iFwert < iFmax Then
                                iFwert = iFwert + 1
                                For index2 = 1 To i
                                    iProf(index2).sListeAufbauNr = ""
                                Next index2
                            Else
                                Exit While
                            End If
                        End While

                        bFraus = True
                        'PS 2.7.96 ---------------------------------------------------------
                        'Ausgabe
                        Select Case VSTdoIy(index1).iWas
                            Case 1
                                'Pfosten
                                iIdxSoll = 0
                            Case 2
                                'Riegel
                                iIdxSoll = 6
                            Case 3, 4
                                'Sprosse, PfRi
                                iIdxSoll = 1
                            Case 5
                                'Stulp
                                iIdxSoll = 3
                            Case 6
                                'Fensterbank
                                iIdxSoll = 4
                            Case 7
                                'Glasleiste
                                iIdxSoll = 5
                        End Select
                        ' The Iy texts differ from Ix only in the index used for Riegel (6) and
                        ' the extra Fensterbank case (4).
                        Call ALLG_FuelleFehlerwerte(fund, "<", fsoll)
                        If VSTdoIy(index1).iStdPtr > 5000 Then      'Kompos
                            sAzb = SSKevsys(VSTdoIy(index1).iStdPtr - 5000).sKbez
                        ElseIf VSTdoIy(index1).iStdPtr > 0 Then
                            sAzb = SSKhp(SSKhpv(VSTdoIy(index1).iStdPtr).iPtrHP).sKbez
                        Else
                            sAzb = ""
                        End If
                        csanzeige = VSTStatusTexte(iIdxSoll) & " " & sAzb & " " & csanzeige
                        Call ALLG_FEHL_aufnehmen(1, iKlassNr, VSTdoIy(index1).iIdx, csanzeige, 8242, False) 'Erffz14
                    Else
                        Exit Do
                    End If
                Loop Until bFraus

                ' As in the Ix routine, the last tried Aufbau numbers are written back whether or
                ' not the check passed.
                If Not CSaftmerk.material.IsAluPlus Then
                    For index2 = 1 To i
                        If Not VSTprofile(iProf(index2).iIdxProf).bAufbauNrChange AndAlso _
                         VSTprofile(iProf(index2).iIdxProf).iAufbauNr <> iProf(index2).iAufbauNr Then
                            VSTprofile(iProf(index2).iIdxProf).iAufbauNr = iProf(index2).iAufbauNr
                        End If
                    Next
                End If
            End If '2.7.96
        Next

        Public50.csFehlerzeile = PS_APP_ERR
    End Sub

End Module
