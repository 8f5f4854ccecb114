' Loads a wing-system configuration, identified by system and variant, from a service stream, and
' returns its index in SSKfsysv. STDK_Fluegelsystem first looks for an already loaded variant. If
' none matches, it opens the service and reads tagged records through EOF_C and Input_C, which
' STDK_HoleDaten splits into tag and value. It appends general data to SSKfsysa and variant data
' to SSKfsysv. Nested sections are handed to STDK_Fluegelsystem_Allg and
' STDK_Fluegelsystem_Rahmen, which read on from the same stream up to their closing tag, so each
' must be called right after its opening tag. Each routine saves csFehlerzeile on entry and
' restores it on every exit.
Imports Telbetra.Construction.Types, Telbetra.Construction.Text, Telbetra.Construction.Utility

Partial Module erf110n

    '------------------------------------------------------------------------------
    ' Fluegelsystem Standardkonfig erforderlich .Flg   Fensterregie
    ' in: psSystem    : Fluegelsystem oder Start-Variante
    '     psVariante  : Fluegelsystem-Variante oder Leer-String sonst
    '     pbSystemUmsetzenBeiSpiegelPostion für "Automatische Zulässigkeit an Baugruppe" S. 386 ff in Programmierhinweisen ab Mai 2015
    ' Rueckgabe:  Index im SSKfsysv-Array
    '             0 = nicht gefunden oder Fehler
    '----------------------------------------------
    ' 20.01.99
    '------------------------------------------------------------------------------

    Function STDK_Fluegelsystem(ByRef psSystem As String, Optional ByRef pbSystemUmsetzenBeiSpiegelPostion As Boolean = False, Optional ByVal psVariante As String = "") As Short
        ' Saves the caller's error-line marker and sets this routine's own; all three exit paths
        ' below put the saved value back.
        Dim hFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6023116

        Dim hiPos As Short
        Dim hiGrunddaten As Short
        Dim hiVarianten As Short
        Dim hiAllg As Short
        Dim hiStulp As Short
        Dim hiStatus As Short
        ' hiZulAnz holds a profile count per group 1 to 3 and drives the loops near the end; the
        ' Rahmen reader fills these arrays, and STDK_Fluegelsystem_Belegung uses them once the
        ' stream is read.
        Dim hiZulAnz(3) As Short
        Dim hiZulaess(3, 4) As Byte
        Dim hiAnlage As Integer
        Dim hsServiceSatz As String = String.Empty
        Dim hsLeseSatz As String = String.Empty
        Dim hsLeseSatzT As String = String.Empty
        Dim hsLeseSatzW As String = String.Empty
        Dim halParameter As Short
        Dim hsAusgabe As String = String.Empty
        Dim hsBelegung As String(,) = New String(3, 8) {}
        Call Initialize(Of String)(hsBelegung, String.Empty)
        Dim htProfil As TKSflgsystemProfil(,) = New TKSflgsystemProfil(3, 1) {}
        Call Initialize(Of TKSflgsystemProfil)(htProfil)
        Dim bLeseZulAbgeschlossen As Boolean
        Dim bSystemSchonDefiniert As Boolean

        ' An empty variant means the system is its own variant: system "X" with no variant is
        ' looked up as Kbez "X" and System "X".
        psVariante = Trim(psVariante)
        If psVariante = "" Then psVariante = psSystem

        ' Matching ignores case and also requires the current EgBl pointer, so the same system
        ' loaded under another EgBl gets a new variant entry.
        For hiPos = 1 To SSKz.iFsysVar
            If UCase(SSKfsysv(hiPos).sKbez) = UCase(psVariante) AndAlso UCase(SSKfsysv(hiPos).sSystem) = UCase(psSystem) AndAlso SSKfsysv(hiPos).iPtrEgBl = SSAz.iAktEgBl Then
                STDK_Fluegelsystem = hiPos
                csFehlerzeile = hFehlerzeile
                Exit Function
            End If
        Next

        ' If general data for the system already exists, SystemArt is not overwritten and the Allg
        ' reader is told to skip that data.
        For hiPos = 1 To SSKz.iFsys
            If UCase(SSKfsysa(hiPos).sKbez) = UCase(psSystem) Then
                hiGrunddaten = hiPos
                bSystemSchonDefiniert = True
                Exit For
            End If
        Next

        ' The return stays 0 unless an Exist record with a non-zero value creates a variant entry.
        STDK_Fluegelsystem = 0 '0 / ok
        Dim strParamSystem(1) As String
        Call Initialize(Of String)(strParamSystem, String.Empty)
        ' Under AluPlus the variant is sent as a second parameter and a different Anlage number is
        ' used.
        STDK_ParameterHinzu(psSystem, halParameter, strParamSystem)

        If CSaftmerk.material.IsAluPlus Then
            STDK_ParameterHinzu(psVariante, halParameter, strParamSystem)
            hiAnlage = 163851
        Else
            hiAnlage = 75
        End If
        Call STDK_Service_Open(3, hiAnlage, "", halParameter, strParamSystem, hsServiceSatz, hiStatus, 0, "", "")
        ' The routine carries on when the status is 0 or xsAllgVerw is "OM"; otherwise it logs the
        ' status and returns 0.
        If hiStatus = 0 OrElse xsAllgVerw.Value = "OM" Then
        Else
            Call ALLG_FEHL_aufnehmen(2, 1002, 12, psVariante, hiStatus, False)
            csFehlerzeile = hFehlerzeile
            Exit Function
        End If

        ' Every line is consumed. After Exist "0", bLeseZulAbgeschlossen makes the rest of the
        ' stream be read without any processing.
        Do While Not EOF_C()
            hsLeseSatz = Input_C()

            If Not bLeseZulAbgeschlossen Then
                STDK_HoleDaten(hsLeseSatz, hsLeseSatzT, hsLeseSatzW)

                Select Case hsLeseSatzT
                    Case "Exist"
                        ' Exist "0" means the record is absent: an error is logged unless the
                        ' switch or "OM" suppresses it, and the return stays 0.
                        If hsLeseSatzW = "0" Then
                            If csanzeige <> "" Then
                                hsAusgabe = csanzeige & "/" & psVariante
                            Else
                                hsAusgabe = psVariante
                            End If
                            If Not gtSchalter.bKeinFehlerBeiStatus4 AndAlso xsAllgVerw.Value <> "OM" Then
                                Call ALLG_FEHL_aufnehmen(2, 1002, 12, hsAusgabe, 104, False)
                                If xiProgramm = 1 And xbLesenPos Then Call ALLG_FEHL_aufnehmen(4, 1002, 12, hsAusgabe, 104, False)
                            End If
                            bLeseZulAbgeschlossen = True
                        Else
                            ' With no matching general entry, a new SSKfsysa slot is appended at
                            ' the end, and mtAutoZulSys records its index.
                            If hiGrunddaten = 0 Then
                                SSKz.iFsys = SSKz.iFsys + 1
                                ReDim Preserve SSKfsysa(SSKz.iFsys)
                                Call Initialize(Of TKSflgsystemAllg)(SSKfsysa)
                                hiVarianten = SSKz.iFsys
                                mtAutoZulSys.iPtrWo = hiVarianten
                                mtAutoZulSys.yWo = 2
                                hiGrunddaten = SSKz.iFsys
                            End If

                            ' A new variant entry is appended, pointing at the general data and
                            ' the current EgBl; its index becomes the return value.
                            SSKz.iFsysVar = SSKz.iFsysVar + 1
                            ReDim Preserve SSKfsysv(SSKz.iFsysVar)
                            Call Initialize(Of TKSflgsystemVariante)(SSKfsysv)
                            SSKfsysv(SSKz.iFsysVar).sKbez = psVariante
                            SSKfsysv(SSKz.iFsysVar).sSystem = psSystem
                            SSKfsysv(SSKz.iFsysVar).iPtrAllg = hiGrunddaten
                            SSKfsysv(SSKz.iFsysVar).iPtrEgBl = SSAz.iAktEgBl
                            STDK_Fluegelsystem = SSKz.iFsysVar
                        End If

                    Case "SystemArt"
                        ' Writes into the last SSKfsysa slot, which is the one just created when
                        ' the system was not found earlier.
                        If Not bSystemSchonDefiniert Then
                            SSKfsysa(SSKz.iFsys).yWas = Val(hsLeseSatzW)
                        End If

                    Case "Allg"
                        ' The Allg reader returns an index above 0 only when its Kbez matched an
                        ' earlier entry; the variant is then repointed there, and the caller's
                        ' psSystem takes that entry's Kbez through ByRef.
                        Call STDK_Fluegelsystem_Allg(hiAllg, bSystemSchonDefiniert)
                        If hiAllg > 0 Then
                            hiGrunddaten = hiAllg
                            bSystemSchonDefiniert = True
                            psSystem = SSKfsysa(hiAllg).sKbez
                            SSKfsysv(SSKz.iFsysVar).iPtrAllg = hiGrunddaten
                        Else
                            psSystem = SSKfsysa(hiGrunddaten).sKbez
                        End If

                    Case "Rahmen"
                        ' The same reader handles Rahmen and VbProfil sections, distinguished by
                        ' the flag, and adds to the same local arrays.
                        Call STDK_Fluegelsystem_Rahmen(True, hiZulaess, hsBelegung, hiZulAnz, htProfil)

                    Case "Stulp"
                        ' Stulp must come before Stulpvariante, because the stored hiStulp is
                        ' passed on there.
                        hiStulp = Val(hsLeseSatzW)

                    Case "Stulpvariante"
                        Call STDK_StulpVariante(SSKz.iFsysVar, hiStulp, False, False)

                    Case "VbProfil"
                        ' False selects the VbProfil case; these results add to those gathered
                        ' from the Rahmen section.
                        Call STDK_Fluegelsystem_Rahmen(False, hiZulaess, hsBelegung, hiZulAnz, htProfil)

                    Case "Zusatzprofile"
                        ' Fills the pointer and count of additional profiles on the variant just
                        ' appended.
                        Call STDK_ZusatzprofileZumObjekt(SSKfsysv(SSKz.iFsysVar).iZptr, SSKfsysv(SSKz.iFsysVar).iZanz)

                    Case "FlgGrDiagrammme"
                        Call STDK_Fluegelsystem_Diagramme(psSystem)

                    Case "ListeAktiv"
                        ' Passes hiVarianten, which is only set in this call when a new general
                        ' entry was created.
                        Call STDK_ListeAktiv(9, hiVarianten, False, True, 0)

                End Select
            End If
        Loop

        If CSaftmerk.material.IsAluPlus Then
            ' For AluPlus systems whose type value is 3, profile entries with yWas 2 are changed
            ' to 1. For example, group 1 with count 2 and yWas values (2, 1) becomes (1, 1).
            If SSKfsysa(SSKfsysv(SSKz.iFsysVar).iPtrAllg).yWas = 3 Then
                ' hiGrunddaten is reused as the group counter here, since its value as an index is
                ' no longer needed.
                For hiGrunddaten = 1 To 3
                    If hiZulAnz(hiGrunddaten) > 0 Then
                        For hiPos = 1 To hiZulAnz(hiGrunddaten)
                            If htProfil(hiGrunddaten, hiPos).yWas = 2 Then
                                htProfil(hiGrunddaten, hiPos).yWas = 1
                            End If
                        Next
                    End If
                Next
            End If
        End If

        ' Runs even when the return is 0.
        Call STDK_Fluegelsystem_Belegung(hiZulaess, hsBelegung, hiZulAnz, htProfil)

        Call STDK_Service_Close(hsServiceSatz)

        ' The mirror-position adjustment runs only when the caller asks for it.
        If pbSystemUmsetzenBeiSpiegelPostion Then
            Call STD_UmsetzenSystemeBeiSpiegelPosition(False)
        End If

        Call STDK_BaugruppenprofileLesen()

        csFehlerzeile = hFehlerzeile

    End Function

    '----------------------------------------------------------------------
    ' Fluegelsystem Satz Allg.  einlesen
    ' In: pbUeberlesen  : bestehenden Satz überlesen ?
    ' Out : piIdx       : Index in SSKfsysa-Array = Gruinddaten-Index
    '      20.01.99
    '----------------------------------------------------------------------

    Sub STDK_Fluegelsystem_Allg(ByRef piIdx As Short, ByVal pbUeberlesen As Boolean)

        ' Same save-and-restore of the error-line marker as above.
        Dim hFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6023118

        Dim hiPos As Short
        Dim hbUeberle As Boolean
        Dim hsLeseSatz As String = String.Empty
        Dim hsLeseSatzT As String = String.Empty
        Dim hsLeseSatzW As String = String.Empty

        ' Reads until "/Allg" or the end of the stream.
        Do While Not EOF_C()
            hsLeseSatz = Input_C()
            STDK_HoleDaten(hsLeseSatz, hsLeseSatzT, hsLeseSatzW)

            ' In skip mode only Drucktext1, Drucktext2 and BezVariante are processed, but "/Allg"
            ' still ends the loop. When pbUeberlesen is False, hbUeberle stays False and every tag
            ' is handled.
            If pbUeberlesen Then
                If hsLeseSatzT = "Drucktext1" OrElse hsLeseSatzT = "Drucktext2" OrElse hsLeseSatzT = "BezVariante" Then
                    hbUeberle = False
                Else
                    hbUeberle = True
                End If
            End If

            If hbUeberle Then
                If hsLeseSatzT = "/Allg" Then Exit Do
            Else

                Select Case hsLeseSatzT
                    Case "/Allg"
                        Exit Do

                    Case "Aktiv"
                        If hsLeseSatzW = "0" AndAlso (xiProgramm = 1 And (Asc_C(CSaftmerk.gstatus) And 1) = 0) Then

                        Else

                        End If

                    Case "Kbez"
                        ' Searches the earlier entries, excluding the last one. On a match the new
                        ' last slot is dropped by lowering the count, its index is returned, and
                        ' skip mode is set for the rest of the section. Exit Select then leaves
                        ' out the Kbez assignment.
                        For hiPos = 1 To SSKz.iFsys - 1
                            If UCase(SSKfsysa(hiPos).sKbez) = UCase(hsLeseSatzW) Then
                                SSKz.iFsys = SSKz.iFsys - 1
                                piIdx = hiPos
                                pbUeberlesen = True
                                Exit Select
                            End If
                        Next
                        ' Otherwise the new slot is named, and for aluminium or plastics the
                        ' variant's Kbez and System are overwritten with the same value.
                        SSKfsysa(SSKz.iFsys).sKbez = hsLeseSatzW
                        If CSaftmerk.material.IsAluminumOrPlastics Then
                            SSKfsysv(SSKz.iFsysVar).sKbez = hsLeseSatzW
                            SSKfsysv(SSKz.iFsysVar).sSystem = hsLeseSatzW
                        End If

                    Case "Bez"
                        SSKfsysa(SSKz.iFsys).sBez = hsLeseSatzW
                        ' Under AluPlus the variant name is left to BezVariante.
                        If Not CSaftmerk.material.IsAluPlus Then
                            SSKfsysv(SSKz.iFsysVar).sBez = hsLeseSatzW
                        End If

                    Case "Online"
                        SSKfsysa(SSKz.iFsys).sOnline = hsLeseSatzW

                    Case "Drucktext1"
                        SSKfsysv(SSKz.iFsysVar).sDruckText(0) = hsLeseSatzW

                    Case "Drucktext2"
                        SSKfsysv(SSKz.iFsysVar).sDruckText(1) = hsLeseSatzW

                    Case "BezVariante"
                        SSKfsysv(SSKz.iFsysVar).sBez = hsLeseSatzW

                    Case "MinBr"
                        SSKfsysa(SSKz.iFsys).eMinBreite = Val(hsLeseSatzW)

                    Case "MinHoe"
                        SSKfsysa(SSKz.iFsys).eMinHoehe = Val(hsLeseSatzW)

                    ' In eMaxFlBrHo, the first index is 1 for Weiss and 2 for Farbig; the second
                    ' is 1 for Qm, 2 for Br and 3 for Hoe.
                    Case "MaxQmWeiss"
                        SSKfsysa(SSKz.iFsys).eMaxFlBrHo(1, 1) = Val(hsLeseSatzW)

                    Case "MaxBrWeiss"
                        SSKfsysa(SSKz.iFsys).eMaxFlBrHo(1, 2) = Val(hsLeseSatzW)

                    Case "MaxHoeWeiss"
                        SSKfsysa(SSKz.iFsys).eMaxFlBrHo(1, 3) = Val(hsLeseSatzW)

                    Case "MaxQmFarbig"
                        SSKfsysa(SSKz.iFsys).eMaxFlBrHo(2, 1) = Val(hsLeseSatzW)

                    Case "MaxBrFarbig"
                        SSKfsysa(SSKz.iFsys).eMaxFlBrHo(2, 2) = Val(hsLeseSatzW)

                    Case "MaxHoeFarbig"
                        SSKfsysa(SSKz.iFsys).eMaxFlBrHo(2, 3) = Val(hsLeseSatzW)

                    Case "FlgArt"
                        ' Only the exact value "1" gives True.
                        SSKfsysa(SSKz.iFsys).bDuoFlg = (hsLeseSatzW = "1")

                    Case "GehrungKleinsterWinkel"
                        SSKfsysa(SSKz.iFsys).eGrzwinkelGehrung = Val(hsLeseSatzW)

                    Case "FlgAussenOeffnend"
                        SSKfsysa(SSKz.iFsys).bSystemAussenOeffnend = (hsLeseSatzW = "1")

                End Select
            End If
        Loop

        csFehlerzeile = hFehlerzeile

    End Sub

    '----------------------------------------------------------------------
    ' Fluegelsystem  Rahmen  einlesen
    ' In:
    ' -> pbRahmen : Rahmen- oder Stulpe-VbProfil-Bmeldung
    ' Out:
    ' -> pyLage   : erlaubte Fluegellagen
    '----------------------------------------------------------------------

    Sub STDK_Fluegelsystem_Rahmen(ByRef pbRahmen As Boolean, ByRef pyLage As Byte(,), ByRef psVerb As String(,), ByRef piAnz As Short(), ByRef ptRahmen As TKSflgsystemProfil(,))

        ' Same save-and-restore of the error-line marker.
        Dim hFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6023120

        Dim hiKopfListe As Byte
        Dim hsLeseSatz As String = String.Empty
        Dim hsLeseSatzT As String = String.Empty
        Dim hsLeseSatzW As String = String.Empty

        ' hiKopfListe is 2 inside a BldEinlegerListe block and 1 outside it. Rahmenzeile always
        ' passes 0, while Einlegerzeile passes the current list state.
        hiKopfListe = 1
        Do While Not EOF_C()
            hsLeseSatz = Input_C()
            STDK_HoleDaten(hsLeseSatz, hsLeseSatzT, hsLeseSatzW)

            Select Case hsLeseSatzT
                Case "BldEinlegerListe"
                    hiKopfListe = 2
                Case "/BldEinlegerListe"
                    hiKopfListe = 1
                Case "Rahmenzeile"
                    Call STDK_Fluegelsystem_Rahmen_Rahmenzeile(pbRahmen, 0, pyLage, psVerb, piAnz, ptRahmen)

                Case "Einlegerzeile"
                    Call STDK_Fluegelsystem_Rahmen_Rahmenzeile(pbRahmen, hiKopfListe, pyLage, psVerb, piAnz, ptRahmen)

                ' Either closing tag ends the section, whatever pbRahmen says.
                Case "/Rahmen", "/VbProfil"
                    Exit Do

            End Select
        Loop

        csFehlerzeile = hFehlerzeile

    End Sub

End Module
