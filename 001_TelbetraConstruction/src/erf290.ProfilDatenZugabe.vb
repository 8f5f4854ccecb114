Imports Telbetra.Construction.Types

Partial Public Module erf290

#Region "Verstärkungsberechnung: Bereich Ix-Iy-Ermittlung"
    Public Function VSTI_IyBerechnung_IyWert(piIdx As Short, ByRef ptIyProf() As VstIxIyErmittlung) As Single
        Dim v As Short
        Dim vStdPtr As Short
        Dim vBgrp As Short
        Dim vIyProf As Short
        Dim vIy As Single

        ' V3.4
        ' Iy des Profils aus dem Tabellenbereich ermitteln
        ' ================================================
        ' Da die Iy-Werte der Einzelprofile bereits in die Profilbestimmung einfliessen,
        ' reicht es, nur das Iy des Haupprofils zu ermitteln.
        ' Dieses ist ebenfalls einfacher zu ermitteln, als in der Ix-Ermittlung, wo die jeweilige
        ' Variante des Verstärkungsaufbaus ausgewertet werden muss. Hier reicht es, erstmal die
        ' Iy - Summe in der Schleife zu ermitteln. Der jeweils benötigte Wert ergibt sich durch den
        ' Vergleich in Folgeschritten.

        vIyProf = ptIyProf(piIdx).iIdxProf

        vIy = 0
        If vIyProf > 0 Then
            ' A pointer of 5000 or more is not used as an SSKhpv index. The result then stays 0,
            ' as it does when iIdxProf is 0 or less.
            If VSTprofile(vIyProf).iStdPtr < 5000 Then
                vStdPtr = VSTprofile(vIyProf).iStdPtr

                ' Das Iy des Haupprofils (Summe aus) ermitteln
                vIy = SSKhp(SSKhpv(vStdPtr).iPtrHP).eIy

                ' Alu Plus adds the plain eIy of each base part. Plastics instead add the eIy of
                ' the reinforcement variant whose iNr equals iAufbauNr, and add nothing for a part
                ' without such a variant.
                If CSaftmerk.material.IsAluPlus Then
                    ' ABPlus
                    If SSKhpv(vStdPtr).bIstProfilBgrp Then
                        ' VB evaluates the For bounds once. Reassigning vStdPtr inside the loop
                        ' changes which profile is read, but not the range of group parts walked.
                        For vBgrp = SSKhpv(vStdPtr).iBpptr To (SSKhpv(vStdPtr).iBpptr + SSKhpv(vStdPtr).iBpanz - 1)
                            If SSKbp(vBgrp).sProfArt = "H" Then
                                vStdPtr = SSKbp(vBgrp).iPtrHP
                                vIy = vIy + SSKhp(SSKhpv(vStdPtr).iPtrHP).eIy
                            End If
                        Next vBgrp
                    End If
                Else
                    ' (Kunststoff)
                    If SSKhpv(vStdPtr).bIstProfilBgrp Then
                        For vBgrp = SSKhpv(vStdPtr).iBpptr To (SSKhpv(vStdPtr).iBpptr + SSKhpv(vStdPtr).iBpanz - 1)
                            If SSKbp(vBgrp).sProfArt = "H" Then
                                vStdPtr = SSKbp(vBgrp).iPtrHP
                                For v = SSKhp(SSKhpv(vStdPtr).iPtrHP).iVptr To SSKhp(SSKhpv(vStdPtr).iPtrHP).iVptr + SSKhp(SSKhpv(vStdPtr).iPtrHP).iVanz - 1
                                    ' Only the first variant with a matching number counts. Later
                                    ' duplicates are ignored.
                                    If SSKhpvstaufbau(v).iNr = ptIyProf(piIdx).iAufbauNr Then
                                        vIy = vIy + SSKhpvstaufbau(v).eIy
                                        Exit For
                                    End If
                                Next v
                            End If
                        Next vBgrp
                    Else
                        ' Einzelprofil (kein Bigruppenprofil)
                        For v = SSKhp(SSKhpv(vStdPtr).iPtrHP).iVptr To SSKhp(SSKhpv(vStdPtr).iPtrHP).iVptr + SSKhp(SSKhpv(vStdPtr).iPtrHP).iVanz - 1
                            If SSKhpvstaufbau(v).iNr = ptIyProf(piIdx).iAufbauNr Then
                                vIy = vIy + SSKhpvstaufbau(v).eIy
                                Exit For
                            End If
                        Next v
                    End If
                End If
            End If
        End If
        VSTI_IyBerechnung_IyWert = vIy

    End Function

    Public Sub VSTI_IyBerechnung_HoleProfile(piIdx As Short, ByRef piAnz As Short, ByRef ptIyProf() As VstIxIyErmittlung, ByRef piMaxStufe As Short)
        Dim vI As Short
        Dim vjdx As Short
        Dim vStdPtr As Short
        Dim vHptr As Short

        ' V3.4
        ' Profile (Sprossenprofile, bei Kunststoff: Auch Verstärkungsprofile) bei Kunststoff heraussuchen,
        ' die für die Ix-Berechnung dienen.
        ' =================================================================================================
        ' - Nur Sprossenprofile behandeln, Verstärkungsprofile (aus ptTab) werden hier nicht behandelt.
        ' - Bei Sprossen: Nur untere Sprosse und deren Varianten werden hier behandelt (Militär-, Wiener und Glasteilerstege)
        '
        ' Die Durchlaufreihenfolge deer Sprossen entspricht der Reihenfolge, in der die Sprossenprofile
        ' bereits in der Tabelle stehen. Folgende Reihenfolge wird aufgrund der Datenbeispiele (19.11.2010 erwartet):
        ' - Jedes Sprossenprofil als Basis-Profil P1A1 (Nr: 1)
        '   Dieses auch als Bigruppenprofil P1A1
        ' - Wenn Biggruppenprofil Wiener oder Militärsprosse:
        '   Alle seine Varianten
        ' - Biggruppenprofil
        '   Alle seine Varianten
        ' Generell wichtig sind nur die Varianten von Bigruppenprofilen, da die anderen Profile immer (nur) entweder
        ' nur als Basis-Profil P1A1 vorhanden sind, oder als Bigruppenprofil P1A1

        piMaxStufe = -1

        ' Only entries whose iIdxWo and iWo both match the requested VSTdoIy row are taken.
        For vI = 1 To VSTz.iProfIy
            ' Auswählen nach Winkel/Stufe
            ' ===========================
            If VSTprofIy(vI).iIdxWo = VSTdoIy(piIdx).iIdx And VSTprofIy(vI).iWo = VSTdoIy(piIdx).iWas Then

                ' AndAlso keeps a pointer of 5000 or more from indexing SSKhpv.
                If VSTprofIy(vI).iStdPtrWas < 5000 AndAlso SSKhpv(VSTprofIy(vI).iStdPtrWas).bIstProfilBgrp Then
                    ' Nur für Biggruppenprofile
                    ' =========================
                    vjdx = 0
                    For vStdPtr = 1 To SSKhpv(VSTprofIy(vI).iStdPtrWas).iBpanz
                        vHptr = SSKhpv(VSTprofIy(vI).iStdPtrWas).iBpptr + vStdPtr - 1
                        If SSKbp(vHptr).sProfArt = "H" Then
                            ' Basisprofil
                            ' ===========

                            vjdx = vjdx + 1
                            ' vjdx numbers only the base ("H") parts, starting from 1. Single
                            ' profiles pass 0. piAnz is not reset here, so entries add to what the
                            ' caller already holds.
                            VSTI_IyBerechnung_HoleProfile_Hinzu(vI, vjdx, piAnz, ptIyProf, piMaxStufe)

                        End If
                    Next vStdPtr
                Else
                    ' Bei Einzelprofilenen (die kein Biggruppprofil sind):
                    ' ===================================================
                    VSTI_IyBerechnung_HoleProfile_Hinzu(vI, 0, piAnz, ptIyProf, piMaxStufe)
                End If

            End If
        Next vI


    End Sub

    ''' <summary>
    ''' Required stiffness from the weight of all glass in the sash: halved weight times vGra·(3·vl²
    ''' − 4·vGra²), over 240·vMat·vMatFaktor. Example: halved weight 20, vGra 50, vl 150, vMat
    ''' 210000, factor 0.3 give 20·50·(67500 − 10000) = 57,500,000 over 15,120,000, about 3.80.
    ''' </summary>
    Public Function VSTI_IyBerechnung_Soll(piIdx As Short) As Single
        Dim vHptr As Short
        Dim vProptr As Short
        Dim vBgrp As Short
        Dim vIdxIy As Short
        Dim vIsthInBgrp As Short
        Dim vGlaesIdx As Short
        Dim vMaxGlas As Short
        Dim vGlsIdxArr(1) As Short

        Dim vMat As Integer
        Dim vMatFaktor As Double
        Dim vWas As Short
        Dim vIdx As Short

        Dim vl As Double
        Dim vGewicht As Single
        Dim vGra As Double
        Dim vDblVal As Single

        Dim vGewAufd As Double

        ' Plastics use 210000 in the denominator and every other material 70000, so the same load
        ' yields a smaller result on plastics.
        If CSaftmerk.material.IsPlastics Then
            vMat = 210000
        Else
            vMat = 70000 ' Alu
        End If

        vWas = VSTdoIy(piIdx).iWas
        vIdx = VSTdoIy(piIdx).iIdx

        ' V3.4 Gewicht aller Glaser pro Flügel ermitteln
        ' ==============================================
        Dim vAnz As Short = 0
        Call VSTI_HoleGlaeser(vWas, vIdx, vMaxGlas, vAnz, vGlsIdxArr)

        ' V3.4 - Vorgehensweise
        ' =====================
        ' Die Berechnung für die Ix-Werte ist gesondert abgehandelt, daher kann nur die Werte zur Iy-Berechnung erstellt werden.

        ' sSollWert = ((8 * Feldbreite) + (16 * Zughakenposition)) / ((4 * dfEModul * Iy) * Maxdurchbiegung * 2)

        ' V3.4
        ' Prüfen auf Bigruppenprofil
        ' ==========================
        vIsthInBgrp = 0
        ' vIsthInBgrp turns 1 only for a group profile with at least one base ("H") part. It
        ' selects which entry VSTI_HoleIdxBerechnung returns.
        vProptr = VSTdoIy(piIdx).iStdPtr

        If vProptr < 5000 Then
            If SSKhpv(vProptr).bIstProfilBgrp Then
                ' Bigruppenprofil
                ' ===============

                ' V3.4
                ' Links- und Rechthaus-Handlung nicht unterscheiden
                ' =================================================

                For vBgrp = 1 To SSKhpv(vProptr).iBpanz
                    vHptr = SSKhpv(vProptr).iBpptr + vBgrp - 1
                    If SSKbp(vHptr).sProfArt = "H" Then
                        ' nur Basisprofil
                        ' ===============
                        vIsthInBgrp = 1
                        Exit For
                    End If
                Next vBgrp
            End If
        End If

        vIdxIy = VSTI_HoleIdxBerechnung(VSTdoIy(piIdx).iWas, VSTdoIy(piIdx).iIdx, vIsthInBgrp)
        ' Both vl and vGra are divided by 10, so they share the same scale in the formula.
        vl = VSTprofile(vIdxIy).eLgIxIy / 10 ' Max-Bietungsprofile, oder nicht ?

        ' V3.4
        vGra = SSKvorbeleg(1).eAuflageAbstand / 10

        ' Maxdurchbiegung in mm
        ' =====================
        If SSKvorbeleg(1).eDurchbiegung = 0 Then
            ' With no deflection set, the cap value is used directly, which also avoids dividing
            ' by zero.
            vMatFaktor = 0.3
        Else
            vMatFaktor = vl / SSKvorbeleg(1).eDurchbiegung

            ' Example: vl = 150 and eDurchbiegung = 300 give 0.5, which is cut to 0.3. vl = 60
            ' gives 0.2, which stays.
            If vMatFaktor > 0.3 Then

                ' Für alle Materialien 0.3 als max siehe Technische Hinweise TI 15121995, Seite 25 Berechnung der Sprossen:
                ' Grenzfall ln/y = 120 bzw. eDastLG = Durchbiegung am Sprossenende (y) (ohne Winddruck) / Auflageabstand der Pfosten (ln) <= 1/120 = 0,83 ‰
                vMatFaktor = 0.3
            End If
        End If

        ' V3.4
        ' Glasfläche Berechnen
        vGewAufd = 0
        ' With no glass found, the sum stays 0 and so does the result. vBgrp is reused here to
        ' hold the glass number.
        For vGlaesIdx = 1 To vMaxGlas
            vBgrp = VSTanlglas(vGlsIdxArr(vGlaesIdx)).iGlasNr
            vDblVal = GEWICHT_GlasScheibe((31), BSglas(vBgrp).feldnr, vBgrp, vGewicht, (0))
            ' Summe aller Glasflächen nach Gr aufteilen
            vGewAufd = vGewAufd + vDblVal
        Next vGlaesIdx

        ' Aufdoppelung ist doppelt zu berücksichtigen.
        vGewAufd = vGewAufd / 2

        ' Max. Biegungsmonoment in der Mitte von x
        VSTI_IyBerechnung_Soll = vGewAufd * vGra * (3 * (vl ^ 2) - 4 * (vGra ^ 2)) / (240 * vMat * vMatFaktor)
    End Function

    Public Sub VSTI_AuswertenVerstTabProfile(piAufbauNr As Short, piStdPtr As Short, ByRef piAnz As Short, ByRef ptVstProf() As TKSverstaerkungsaufbauprofil)
        Dim vI, vP As Short

        ' Entries are filled from index 1, and index 0 is unused. With no matching build-up, piAnz
        ' stays 0 and the array still has the slot at 1.
        piAnz = 0
        ReDim ptVstProf(1)
        Initialize(ptVstProf)

        'V3.4 - Gruppe ist hier noch beibehalten worden.
        ' Alte Vorgehensweise
        ' ====================
        For vI = SSKhp(SSKhpv(piStdPtr).iPtrHP).iVptr To SSKhp(SSKhpv(piStdPtr).iPtrHP).iVptr + SSKhp(SSKhpv(piStdPtr).iPtrHP).iVanz - 1
            ' Only the first build-up with the wanted number is read.
            If SSKhpvstaufbau(vI).iNr = piAufbauNr Then
                For vP = SSKhpvstaufbau(vI).iPptr To SSKhpvstaufbau(vI).iPptr + SSKhpvstaufbau(vI).iPanz - 1
                    piAnz = piAnz + 1

                    ReDim Preserve ptVstProf(piAnz)
                    Initialize(ptVstProf)

                    ptVstProf(piAnz) = SSKhpvstaufbauprof(vP).Clone()

                Next vP

                Exit For
            End If
        Next vI

    End Sub

#End Region

    ''' <summary>
    ''' Dispatches on the profile kind in iWas. A kind not listed only runs the final
    ''' Endprofilauswerten step.
    ''' </summary>
    Public Sub VSTI_ProfilDaten_Zugabe(piIdx As Short, ByRef peZugabe() As Single)

        Dim vFh As Short
        Dim vUbfld As Short
        Dim vZusfld As Short
        Dim vProfptr As Short

        Select Case VSTprofile(piIdx).iWas
            Case 8 ' Aufdoppelung
                Call VSTI_ProfilDaten_Zugabe_Aufd_FormelnLesen(VSTprofile(piIdx).iIdx, BS1aufd)
                Call VSTI_ProfilDaten_Zugabe_Aufd_Daten(VSTprofile(piIdx).iIdx, BS1aufd)
            Case 12 ' Zusatz-Aufdoppelung
                Call VSTI_ProfilDaten_Zugabe_Aufd_FormelnLesen(VSTprofile(piIdx).iIdx, BS1zusaufd)
                Call VSTI_ProfilDaten_Zugabe_Aufd_Daten(VSTprofile(piIdx).iIdx, BS1zusaufd)
            Case 10 ' Kopp
                Call VSTI_ProfilDaten_Zugabe_Kopp_FormelnLesen(VSTprofile(piIdx).iIdx)
                Call VSTI_ProfilDaten_Zugabe_Kopp_Daten(VSTprofile(piIdx).iIdx)
            Case 2 ' Blendrahmen
                Call VSTI_ProfilDaten_Zugabe_Bld_FormelnLesen(VSTprofile(piIdx).iIdx)
                Call VSTI_ProfilDaten_Zugabe_Bld_Daten(VSTprofile(piIdx).iIdx)
            Case 4 ' Pfosten/Riegel
                Call VSTI_ProfilDaten_Zugabe_PfRie_FormelnLesen(VSTprofile(piIdx).iIdx)
                Call VSTI_ProfilDaten_Zugabe_PfRie_Daten(VSTprofile(piIdx).iIdx)

            Case 5 ' Stulpe
                vUbfld = VSTprofile(piIdx).iUeb
                vZusfld = VSTprofile(piIdx).iZus
                ' BS1urfelds.snr holds a value offset by 1000. Subtracting 1000 gives the BS1prs
                ' index of the field's profile.
                vProfptr = BS1prs(BSurfelds(BS1felds(vZusfld).snr).snr - 1000).stdptr
                Call VSTI_ProfilDaten_Zugabe_Stulp_FormelnLesen(vUbfld, VSTprofile(piIdx).iZus, False, vProfptr)
                Call VSTI_ProfilDaten_Zugabe_Stulp_Daten(VSTprofile(piIdx).iZus)
            Case 13 ' Stulpverstärkungsprofil
                vUbfld = VSTprofile(piIdx).iUeb
                vZusfld = VSTprofile(piIdx).iZus
                ' V3.4
                vFh = CShort(Fix((Val(BS1felds(vZusfld).kurs) + 1) / 2))
                Dim vFeldVar As Short = BSfeldupd(vUbfld).iStVar(vFh)

                Dim vStVarPtr As Short = erf110n.STDK_StulpVariante(BSfeldueb(vUbfld).fsys(1), vFeldVar, True, False)
                ' When no Stulp variant is found, vProfptr keeps its default 0, and that value is
                ' passed on.
                If vStVarPtr > 0 Then
                    vProfptr = SSKstvar(vStVarPtr).iStZusPtr
                End If
                Call VSTI_ProfilDaten_Zugabe_Stulp_FormelnLesen(vUbfld, VSTprofile(piIdx).iZus, True, vProfptr)
                Call VSTI_ProfilDaten_Zugabe_Stulp_Daten(VSTprofile(piIdx).iZus)

            Case 6 ' Flügelrahmen
                Call VSTI_ProfilDaten_Zugabe_Flg_FormelnLesen(VSTprofile(piIdx).iIdx)
                Call VSTI_ProfilDaten_Zugabe_Flg_Daten(VSTprofile(piIdx).iIdx)
            Case 9 ' Einlegeprofil
                Call VSTI_ProfilDaten_Zugabe_Einl_FormelnLesen(VSTprofile(piIdx).iIdx, BS1einl)
                ' Hier zunächst für Rahmen (oben/unten) machen, später für Flügel (links/rechts), damit untenstehende Prozedur
                ' hier nichts weiter machen kann (D.H. für Flügelprof. Rahmen = 100)
                Call VSTI_ProfilDaten_Zugabe_Einl_Daten(False, VSTprofile(piIdx).iIdx, BS1einl)
            Case 15 ' Zusatzeinlegeprofil
                Call VSTI_ProfilDaten_Zugabe_Einl_FormelnLesen(VSTprofile(piIdx).iIdx, BS1zuseinl)
                Call VSTI_ProfilDaten_Zugabe_Einl_Daten(True, VSTprofile(piIdx).iIdx, BS1zuseinl)
            Case 7 ' Sprosse
                ' Only Sprossen type 1 take allowances.
                If erf614.ALLG_SprossenTyp(VSTprofile(piIdx).iIdx) = 1 Then ' nur breitseitig, schmalseitig hat keinerlei Auswirkungen
                    Call VSTI_ProfilDaten_Zugabe_Spr_FormelnLesen(VSTprofile(piIdx).iIdx)
                    Call VSTI_ProfilDaten_Zugabe_Spr_Daten(VSTprofile(piIdx).iIdx)
                End If
            Case 14 ' Winkel
                Call VSTI_ProfilDaten_Zugabe_SprR_Daten(VSTprofile(piIdx).iIdx)
            Case 11 ' Blendrahmen Wanddurchbruch
                ' A wall-opening frame reuses the mullion/transom routines, indexed by the pnr of
                ' its BS1pfueb entry.
                vFh = BS1pfueb(VSTprofile(piIdx).iUeb).pnr
                Call VSTI_ProfilDaten_Zugabe_PfRie_FormelnLesen(vFh)
                Call VSTI_ProfilDaten_Zugabe_PfRie_Daten(vFh)
        End Select

        ' V3.4
        ' Falls noch Raderwerteriele (LForm > LGew)
        ' =========================================
        Call VSTI_ProfilDaten_Zugabe_Endprofilauswerten(peZugabe)

    End Sub

    Public Sub VSTI_ProfilDaten_Zugabe_Aufd_FormelnLesen(piIdx As Short, ByRef BS0aufd() As Taufdopplung)
        Dim v As Short
        Dim vEckptr As Short
        Dim vStdPtr As Short
        Dim vEvo As String

        vEvo = ""

        ' V3.4
        ' Die Werte der VB-Formel einer Aufdoppelung hier zunächst ermitteln
        ' Da die Gewichtsgruppt im jeweiligen Format festeht, muss ermittelt werden,
        ' ob eine solche Formel (GS oder GK) einbezogen werden soll.
        ' Hier ist L-Ecke nur mit ihrem kurs voll einbezogen.
        For v = 1 To 2   ' Eckvorbindungen
            ' Reset per end so a joint or formula index from the previous end or profile does not
            ' carry over. An end without a joint stores "" in sEckvb.
            vEvo = ""
            gtSpezDat.iIdxf(v) = 0
            gtSpezDat.iEckVbTyp(v) = 0
            ' Zugegebene Eckverbindung behandeln (oder Antwort auf unterbrechungkanal)
            vEckptr = Asc_C(BS0aufd(piIdx).eck(v))
            If vEckptr > 0 Then
                ' Verbinderbezeichnung holen
                vEvo = VERB_Getauscht(STDK_Eckverb_Get(vEckptr, 1))
                ' GSV ist GS
                If vEvo = "GS" Or vEvo = "GK" Then
                    ' Sichern des Buchstaben für Lage (R, L ) für die globale Variable, auszuwerten je nach rechts oder links oder verbindung oder FEV !!
                    If (Asc_C(BS0aufd(piIdx).kz) And (v * 2)) > 0 Then
                        vEvo = vEvo + "F"
                    End If
                End If
                vStdPtr = BS0aufd(piIdx).stdptr
                Call STDK_HauptprofilFormel(SSKhp(SSKhpv(vStdPtr).iPtrHP).iPtrFormel,
                                            vEvo, True,
                                            SSKhp(SSKhpv(vStdPtr).iPtrHP).sKbez,
                                            gtSpezDat.iIdxf(v), gtSpezDat.iEckVbTyp(v), gtSpezDat.iIdxAns(v))

            End If

            gtSpezDat.sEckvb(v) = vEvo
        Next v

    End Sub

    Public Sub VSTI_ProfilDaten_Zugabe_Aufd_Daten(piIdx As Short, ByRef BS0aufd() As Taufdopplung)
        Dim v As Short
        Dim vUerg As Short
        Dim vKZ As Short

        ReDim mtZugabeLg(0)
        Initialize(mtZugabeLg)

        Dim vFHv(2) As Short

        ' "AND" - Erklärung
        ' =================
        ' In "vKZ" wird der Wert des Aufdlagerkz aus der vorhandenen Eckverbindungseinstellung gewonnen .
        ' Entspr. wird nachfolgend in der Schleife geprüft, ob in der Eigenschaft BS1prs.bEckE(1) der gesuchte Winkel in der entspr. Var.
        ' (BS0verst.eck(1) enthalten ist.
        ' Beispiel: L=Winkel: BS1prs(1).bEckE(vFh)=1   AND   vKZ(1)=1 = TRUE
        vFHv(1) = 1
        ' End 1 tests kz bit 1, end 2 tests bit 128.
        vFHv(2) = 128

        For v = 1 To 2
            ' Ends whose joint name starts with "G" keep eGP at its reset value.
            If Left(gtSpezDat.sEckvb(v), 1) <> "G" Then
                ' V3.4
                ' Winkel (gerade, oder Gehrung) behandeln
                ' =======================================
                vKZ = Asc_C(BS0aufd(piIdx).kz) And vFHv(v)
                vUerg = BS0aufd(piIdx).vbptr(v)

                ' An automatically added L corner takes priority, and its width comes from
                ' BS1koppteil. Only otherwise, with the kz bit clear, is the width of the joined
                ' profile from BS1iverb.tnr(1) used, and only for values 1 to 1000.
                If BS0aufd(piIdx).yEvIdx(v) > 0 Then
                    ' Wenn automatisch ergänzte L-Ecke vorliegt
                    ' =========================================
                    mtZugabeLg(0).eGP(v - 1) = BS1koppteil(BS0aufd(piIdx).yEvIdx(v)).breite

                ElseIf vKZ = 0 Then

                    ' Profil foranden(kann auch Doppelblattrahmen sein)
                    ' =================================================
                    ' V3.4
                    ' Doppelblattrahmen ist hier miterfasst.

                    Dim vSNR As Short = BS1iverb(vUerg).tnr(1)

                    If vSNR <= 1000 Then
                        If vSNR > 0 Then
                            Dim vProfNr As Short = BS1iverb(vUerg).tnr(1)
                            mtZugabeLg(0).eGP(v - 1) = BS1aufd(vProfNr).breite
                        End If
                    End If

                End If


            End If
        Next v


    End Sub

    Public Sub VSTI_ProfilDaten_Zugabe_Kopp_FormelnLesen(piIdx As Short)
        Dim v As Short
        Dim vEckptr As Short
        Dim vStdPtr As Short
        Dim vEvo As String
        vEvo = ""

        ' V3.4
        ' Die Werte der VB-Formel hier ermitteln
        ' Da die Gewichtsgruppt im jeweiligen Format festeht, muss ermittelt werden,
        ' ob eine solche Formel (GS oder GK) einbezogen werden soll.
        ' Hier ist L-Ecke nur mit ihrem kurs voll einbezogen.
        For v = 1 To 2   ' Eckvorbindungen
            vEvo = ""
            gtSpezDat.iIdxf(v) = 0
            gtSpezDat.iEckVbTyp(v) = 0
            ' Zugegebene Eckverbindung behandeln (oder Antwort auf unterbrechungkanal)
            vEckptr = Asc_C(BS1koppteil(piIdx).eckptr(v))
            If vEckptr > 0 Then
                ' Verbinderbezeichnung holen
                vEvo = VERB_Getauscht(STDK_Eckverb_Get(vEckptr, 1))
                vStdPtr = BS1koppteil(piIdx).stdptr
                Call STDK_HauptprofilFormel(SSKhp(SSKhpv(vStdPtr).iPtrHP).iPtrFormel,
                                            vEvo, True,
                                            SSKhp(SSKhpv(vStdPtr).iPtrHP).sKbez,
                                            gtSpezDat.iIdxf(v), gtSpezDat.iEckVbTyp(v), gtSpezDat.iIdxAns(v))

            End If

            gtSpezDat.sEckvb(v) = vEvo
        Next v

    End Sub

    Public Sub VSTI_ProfilDaten_Zugabe_Kopp_Daten(piIdx As Short)
        Dim v As Short
        Dim vKnr As Short
        Dim vSNR As Short
        Dim vUeb As Short
        Dim vProfNr, vTeilNr As Short
        Dim vX, vY As Single

        ReDim mtZugabeLg(0)
        Initialize(mtZugabeLg)

        vKnr = BS1koppteil(piIdx).kptr
        For v = 1 To 2   ' Enden des Koppteils
            ' V3.4
            ' Koppprofile sind auch immer Winkel,
            ' und können (theoretisch) nur 1000 + Winkel haben
            ' Falls also 1000 + Winkel im lsnr steht
            If BS1koppkoord(vKnr).lsnr(v) > 1000 Then
                vSNR = BS1koppkoord(vKnr).lsnr(v) - 1000

                ' 13.07.2012
                If vSNR > BS1z.PRS Then
                    ' ------------------
                    ' Ergänzter Winkel 1
                    ' ------------------
                    Dim vKk As Short = BS1kz.kpk
                    For vProfNr = 1 To vKk
                        If BS1koppkopie(vProfNr).knr = vSNR Then
                            vSNR = BS1koppkopie(vProfNr).pnr
                            Exit For
                        End If
                    Next vProfNr
                End If
                ' V3.3, Suchen nach Koppueb (links oder rechts) und Ableitung des Winkel ptr
                For vProfNr = 1 To BS1kz.kpu
                    If BS1koppueb(vProfNr).pnr = vSNR Then
                        vUeb = vProfNr
                        Exit For
                    End If
                Next vProfNr

                ' V3.4
                ' --- A. Zughaken-Profil mit Kopptueil + Offset, B.Normales Zughaken-Profil mit Winkelrichtung
                ' Erst Aufgÿltuno Kopftueil 1 - 2 und dann Winkelrichtung rechts oder links auswerten (siehe auch OverlapGroup)
                ' Koord ist Part.X rechts oder Part.Y unten
                vX = (BS1koppkoord(vKnr).lkoord.ax + BS1koppkoord(vKnr).lkoord.ex) / 2
                vY = (BS1koppkoord(vKnr).lkoord.ay + BS1koppkoord(vKnr).lkoord.ey) / 2
                If Vonrechtsoderlinks("O", 0, BS1prs(vSNR).koord.ax, BS1prs(vSNR).koord.ay, BS1prs(vSNR).koord.ex, BS1prs(vSNR).koord.ey, vX, vY) = -1 Then
                    ' Rechts
                    vTeilNr = BS1koppueb(vUeb).tptr + 1
                Else
                    ' Links (oder unten)
                    vTeilNr = BS1koppueb(vUeb).tptr + BS1koppueb(vUeb).anzt - 1 - 1
                End If

                ' V3.4
                ' Das Anschlagmaß des Kopptiles ändern sich ja nicht, egal ob Winkel gedreht wurde, oder nicht, und deshalb sicher gilt.
                mtZugabeLg(0).eGP(v - 1) = BS1koppteil(vTeilNr).breite
            End If

        Next v

    End Sub

    Public Sub VSTI_ProfilDaten_Zugabe_Bld_FormelnLesen(piIdx As Short)
        Dim v As Short
        Dim vEvptr As Short
        Dim vStdPtr As Short
        Dim vKZ As Short
        Dim vFh As Short
        Dim vFhv() As Short
        Dim vNurGCF As Boolean
        Dim vEvo As String

        ReDim vFhv(2)
        vEvo = ""
        vFhv(1) = 6
        ' End 1 masks kz bits 2 and 4 (6), end 2 masks bits 8 and 16 (24).
        vFhv(2) = 24

        ' ================
        ' A n s c h l a g
        ' ================
        For v = 1 To 2   ' Eckvorbindungen
            ' 2015-05-05, Masaüberplatt
            ' Überplattungen müssen 1 x ins VB - Create Formelergebnis - Array (gtSpezDat),
            ' werden sie mehrfach aufgenommen, wird kein Fehler erzeugt, nur zwei bretg.
            ' mit Einzelbeernung im MZA.

            vEvo = ""
            gtSpezDat.iIdxf(v) = 0
            gtSpezDat.iEckVbTyp(v) = 0
            ' Here iIdxAns is reset as well.
            gtSpezDat.iIdxAns(v) = 0

            vFh = BS1bld(piIdx).vbptr(v)
            ' Resulting vKZ: 0 reads BS1averb, a single bit of 4 or 16 reads BS1akverb, and both
            ' bits (6 or 24) read BS1zverb. The other single bit (2 or 8) finds no joint and
            ' leaves vEvo as "".
            vKZ = Asc_C(BS1bld(piIdx).kz) And vFhv(v)

            ' Für die Winkel oder Überplattungskopie die Verbinderbezeichnung herausfiltern
            Select Case vKZ

                ' Winkel oder Überplattungskopie
                Case 0, 4, 16
                    If vKZ = 0 Then
                        vEvptr = BS1averb(vFh).ptr
                        vNurGCF = (Asc_C(BS1averb(vFh).kz) And 128) <> 0

                    Else
                        vEvptr = BS1akverb(vFh).ptr
                        vNurGCF = (Asc_C(BS1akverb(vFh).kz) And 128) <> 0
                    End If


                    ' GerichteteAnsEcke nicht bedacht für reines C/F. (V/L)
                    ' Ich empfehle bis V3.28 im Blendrahmen einen Winkel nie fertigen. Evtl. kurzfristiger Ansatz dann mit
                    ' FEV-Verschnitt mit Winkelbrwed., oder aber golt falls Winkelbrwerd <> Rahmenbrwed, zeichnerisch nachbearbeiteter
                    ' Mittelpunkt. Dann jedoch keine Überplattung bzw. Überbreitenkopie mehr.
                    If vEvptr > 0 Then
                        ' The 128 flag of the joint flips which side of the joint name is read.
                        ' End 1 without it and end 2 with it take side 1; the other cases take
                        ' side 2.
                        If (v = 2 And vNurGCF) Or (v = 1 And Not vNurGCF) Then
                            ' nach rechts oder unten orientierte Beschriftng, also Bereich L = unten (2) oder R = Rechts (1).
                            vEvo = (VERB_Getauscht(STDK_Eckverb_Get(vEvptr, 1)))

                        Else
                            ' nach rechts oder unten orientierte Beschriftng (Blendrahmen).
                            vEvo = (VERB_Getauscht(STDK_Eckverb_Get(vEvptr, 2)))

                        End If
                        If vEvo = "GS" Or vEvo = "GK" Then
                            ' jz bit 32 for end 1 and bit 64 for end 2 add "F" to GS or GK.
                            If (Asc_C(BS1bld(piIdx).jz) And 32 * v) > 0 Then
                                vEvo = vEvo + "F"
                            End If
                        End If
                    End If

                Case 6, 24
                    If BS1zverb(vFh).ptr > 0 Then
                        ' rechtwinliger Verbinder HAND oder HAER
                        vEvptr = BS1zverb(vFh).ptr
                        vEvo = (VERB_Getauscht(STDK_Eckverb_Get(vEvptr, 1)))

                    End If


                Case Else
                    ' Doppelblattrahmen
                    ' Nichts aus Felder zu holen.
                    ' Gewichtsgruppe ist immer FO, Formelergebnis nur mit Basisformelnummer.

            End Select
            vStdPtr = BS1bld(piIdx).stdptr
            ' Unlike the Aufd and Kopp routines, the formula lookup here runs for every end, even
            ' with an empty joint name.
            Call STDK_HauptprofilFormel(SSKhp(SSKhpv(vStdPtr).iPtrHP).iPtrFormel,
                                        vEvo, True,
                                        SSKhp(SSKhpv(vStdPtr).iPtrHP).sKbez,
                                        gtSpezDat.iIdxf(v), gtSpezDat.iEckVbTyp(v), gtSpezDat.iIdxAns(v))

            gtSpezDat.sEckvb(v) = vEvo
        Next v
    End Sub

End Module
