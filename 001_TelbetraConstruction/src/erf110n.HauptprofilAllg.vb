' Reads the general part of a main-profile master-data block and its formula blocks from a line
' stream, one keyword and parameter per line, into the shared record arrays SSKhp (header), SSKhpv
' (variant) and SSKhpf (formula chain). Both routines pull lines through EOF_C, Input_C and
' STDK_HoleDaten until their closing keyword. Both put their own constant into the shared
' csFehlerzeile and restore the previous value on every exit. STDK_Hauptprofil_Allg fills the
' slots at SSKz.iHp and SSKz.iHpVar that are already counted in, and gives such a slot back when
' the short name is already known. STDK_HauptprofilFormel finds or appends a record in a linked
' formula chain, optionally wrapping the read in service 21.
Imports Telbetra.Construction.Text
Imports Telbetra.Construction.Types

Partial Public Module erf110n
    ''' <summary>
    ''' Consumes lines up to /Allg. piIdx comes back 0 when the header slot at SSKz.iHp stays new,
    ''' or as the index of an existing header with the same Kbez in the current SSAz.iAktEgBl.
    ''' piIdxVar likewise returns an existing variant, but is only written in that case. With
    ''' pbUeberlesen True the header keywords listed below are read but not stored.
    ''' </summary>
    Public Sub STDK_Hauptprofil_Allg(ByRef piIdx As Short, _
                                     ByRef piIdxVar As Short, _
                                     ByVal pbUeberlesen As Boolean)
        'Stammdatenerfassung Vorbelegung, Hauptprofil (Allgemeine Felder)
        'Kopf-, Gewichts- und Pivotsatz

        Const ici_Fehlerzeile = 6023142
        ' Holds the caller's csFehlerzeile so it can be put back before each return.
        Dim ici_AltFehlerzeile As Integer
        Dim iIdx As Short
        Dim iPtr As Short
        Dim iPtrMass As Short
        Dim bStdOverArbeitung As Boolean
        Dim Zeile As String = String.Empty
        Dim sWort As String = String.Empty
        Dim sParam As String = String.Empty
        Dim sMerkLV As String = String.Empty

        ici_AltFehlerzeile = csFehlerzeile
        csFehlerzeile = ici_Fehlerzeile

        ' 0 tells the caller that no existing header was matched.
        piIdx = 0

        Do While Not EOF_C()
            Zeile = Input_C()
            STDK_HoleDaten(Zeile, sWort, sParam)

            ' Set again for each line, so only the listed header keywords are skipped; every other
            ' keyword, including /Allg, still reaches the full Select below. Without pbUeberlesen
            ' the flag keeps its default False.
            If pbUeberlesen = True Then
                Select Case sWort
                    Case "Kbez", "Bez", "Online", "Kennung", _
                         "TypNr", "SkizzenNr", "ProfGewKlasse", _
                         "OptiKalk"
                        bStdOverArbeitung = True
                    Case Else
                        bStdOverArbeitung = False
                End Select
            End If

            If bStdOverArbeitung = True Then
                If sWort = "/Allg" Then Exit Do
            Else
                Select Case sWort
                    Case "/Allg"
                        Exit Do

                        'Kopfsatz
                    Case "Aktiv"
                        If sParam = "0" And xiProgramm = 1 Then
                            If (Asc_C(CSaftmerk.gstatus) And 1) = 0 Then
                            End If
                        End If

                    Case "Profilvariante"
                        'Vorsicht: Rekursion
                        If gtDaten67.bEigenschaftenChange = True Then
                            'Änderungsfall:
                            'ProfilVariante schon im system vorhanden ?
                            For iPtr = 1 To SSKz.iHpVar - 1
                                ' Case-insensitive match on the short name, limited to variants of
                                ' the same SSAz.iAktEgBl. On a match the reserved slot at
                                ' SSKz.iHpVar is given back by decrementing the counter and the
                                ' existing index is returned; the remaining lines of the block are
                                ' left unread by this call.
                                If UCase(SSKhpv(iPtr).sKbez) = UCase(sParam) And _
                                   SSKhpv(iPtr).iPtrEgBl = SSAz.iAktEgBl Then
                                    'ProfilVariante existiert im system
                                    SSKz.iHpVar = SSKz.iHpVar - 1
                                    piIdxVar = iPtr
                                    csFehlerzeile = ici_AltFehlerzeile
                                    Exit Sub
                                End If
                            Next iPtr

                            ' Reached only when no earlier variant matched, so the reserved slot
                            ' keeps the name; without the change flag the variant name is not
                            ' written here.
                            SSKhpv(SSKz.iHpVar).sKbez = sParam
                        End If

                        'Gewichtssatz (BaugruppenZusatzdaten)
                    Case "BezVariante"
                        SSKhpv(SSKz.iHpVar).sBez = sParam

                    Case "BaugruppenProfilListe"
                        SSKhpv(SSKz.iHpVar).bIstProfilBgrp = True

                    Case "/BaugruppenProfilListe"
                        iPtrMass = 0
                        ' Sums the profile kinds 3 and 4 over this variant's iBpanz entries, which
                        ' lie one after another in SSKbp from iBpptr on; with iBpptr 5 and iBpanz
                        ' 3 the entries 5, 6 and 7 are checked. Because 7 can only be made as 3+4,
                        ' the variant becomes pivot-capable exactly when one kind-3 and one kind-4
                        ' profile are listed, whatever other kinds appear.
                        For iIdx = 1 To SSKhpv(SSKz.iHpVar).iBpanz
                            iPtr = SSKhpv(SSKz.iHpVar).iBpptr + iIdx - 1
                            If SSKbp(iPtr).iArtProfil = 3 Or _
                                    SSKbp(iPtr).iArtProfil = 4 Then
                                iPtrMass += SSKbp(iPtr).iArtProfil
                            End If
                        Next iIdx
                        'Annahme ein Profil außen und mehrere Innenprofile (Riegel)
                        If iPtrMass = 7 Then
                            SSKhpv(SSKz.iHpVar).bIstPivotFaehig = True
                        End If

                        'Kopfsatz
                    Case "BaugruppenProfil"
                        STDK_Hauptprofil_Masse_BaugruppenProfil(True)

                        'Kopfsatz
                    Case "Kbez"
                        'Vorsicht: Rekursion
                        For iPtr = 1 To SSKz.iHp - 1
                            ' Same reuse rule as for the variant: an existing header with equal
                            ' short name (ignoring case) in the current SSAz.iAktEgBl makes the
                            ' reserved header slot go back via SSKz.iHp - 1, and its index is
                            ' returned through piIdx, ending the read early.
                            If UCase(SSKhp(iPtr).sKbez) = _
                               UCase(sParam) And _
                               SSKhp(iPtr).iPtrEgBl = SSAz.iAktEgBl Then
                                'Änderunsfall
                                SSKz.iHp = SSKz.iHp - 1
                                piIdx = iPtr
                                csFehlerzeile = ici_AltFehlerzeile
                                Exit Sub
                            End If
                        Next iPtr
                        SSKhp(SSKz.iHp).sKbez = sParam

                        'Gewichtssatz (BaugruppenZusatzdaten)
                    Case "Bez"
                        SSKhp(SSKz.iHp).sBez = sParam
                        ' Unless the material is AluPlus, the header description is also copied to
                        ' the current variant, so whichever of Bez and BezVariante comes later
                        ' decides the variant's description.
                        If Not (CSaftmerk.material.IsAluPlus) Then
                            SSKhpv(SSKz.iHpVar).sBez = sParam
                        End If

                        'Kopfsatz
                    Case "Online"
                        SSKhp(SSKz.iHp).sOnline = sParam

                        'Rohpreisliste
                    Case "Drucktext1"
                        SSKhpv(SSKz.iHpVar).sDruckText(0) = sParam
                    Case "Drucktext2"
                        SSKhpv(SSKz.iHpVar).sDruckText(1) = sParam

                        'Kopfsatz
                    Case "Kennung"
                        SSKhp(SSKz.iHp).sKennung = sParam

                    Case "TypNr"
                        ' Val reads the leading number and gives 0 for text without one; CShort
                        ' then rounds and throws if the value lies outside the Short range.
                        SSKhp(SSKz.iHp).iTypNr = CShort(Val(sParam))

                    Case "BestKode"
                        SSKhpv(SSKz.iHpVar).sBestellkode = sParam

                    Case "EanKode"
                        SSKhpv(SSKz.iHpVar).sEankode = sParam

                        'Kopfsatz
                    Case "SkizzenNr"
                        SSKhp(SSKz.iHp).sSkizze = sParam

                    Case "OptiKalk"
                        SSKhp(SSKz.iHp).iOptiKalk = CShort(Val(sParam))
                        'Annahme iOptiKalk <> OK_LM +IB/2+IF
                        '(läßt sich aktuell nicht über Kopfdialog einstellen)

                        'Kopfsatz / Liefersatz
                    Case "ProfGewKlasse"
                        ' Linear search in SSAgewicht by exact, case-sensitive key; the first
                        ' match wins, and no match leaves iPtrGewKl as it was.
                        For iIdx = 1 To SSAz.iGewicht
                            If SSAgewicht(iIdx).sKey = sParam Then
                                SSKhp(SSKz.iHp).iPtrGewKl = iIdx
                                Exit For
                            End If
                        Next iIdx

                        'Vorsicht: Der Liefervariantensatz wird erst _
                        'nach dem 1. Profilformelsatz erzeugt, d. h. der erste _
                        'Kappenwinkel enthält früh, aber richtig den zugeordneten _
                        'Liefervariantenpointer mit, da durchgängig nach dem 'Liefervariantensatz'
                    Case "Liefervariante"
                        ' Kept only for the following LiefervarianteDaten line, so Liefervariante
                        ' has to come before it within the block.
                        sMerkLV = sParam

                    Case "LiefervarianteDaten"
                        ' The index returned for the remembered name is stored as the variant's
                        ' delivery-variant link.
                        SSKhpv(SSKz.iHpVar).iPtrLiefVar = STDK_Hauptprofil_Allg_Liefervariante(sMerkLV)

                    Case "ProfildaemmzoneDaten"
                        'Vorsicht: Der Dämmzonensatz wird erst _
                        'nach dem Pivotsatz erzeugt, d. h. der erste _
                        'Kappenwinkel enthält früh, aber richtig den zugeordneten _
                        'Dämmzonenpointer mit, da durchgängig nach dem 'pivotsatz'
                        SSKhpv(SSKz.iHpVar).iPtrDz = STDK_Hauptprofil_Allg_Daemmzone()

                    Case "Verbundkomponente"
                        STDK_Hauptprofil_Verbundkomponente()

                    Case "IxWertZeile"
                        STDK_Hauptprofil_IxZeile()

                End Select
            End If
        Loop

        ' Normal end at /Allg or at end of input; restores the caller's value as the early returns
        ' do.
        csFehlerzeile = ici_AltFehlerzeile
    End Sub

    ''' <summary>
    ''' Finds or creates a formula record in the chain that starts at piPtr and links through
    ''' iPtrFormel, where 0 ends the chain. piPtr 0 means an empty chain, and the new head index is
    ''' written back. piIdxFormel returns the record used. With pyWas &gt; 0 and piIdxBgrpVb &gt; 0
    ''' the fields are copied from SSKbpf(piIdxBgrpVb) at (piBgrpArt, piLage); otherwise they are
    ''' read from the stream.
    ''' </summary>
    Public Sub STDK_HauptprofilFormel(ByRef piPtr As Short, _
                                      ByRef psVerb As String, _
                                      Optional ByRef pbServiceAufruf As Boolean = False, _
                                      Optional ByRef psProf As String = "", _
                                      Optional ByRef piIdxFormel As Short = 0, _
                                      Optional ByRef piIdxEckVb As Short = 0, _
                                      Optional ByRef piIdxAnschluss As Short = 0, _
                                      Optional ByRef pyWas As Byte = 0, _
                                      Optional ByRef piLage As Short = 0, _
                                      Optional ByRef piIdxBgrpVb As Short = 0, _
                                      Optional ByVal piBgrpArt As Short = 0, _
                                      Optional ByVal psKbez As String = "")
        'Stammdatenerfassung Vorbelegung, Hauptprofil (Allgemeine Felder)
        'Formelsatz

        Const ici_Fehlerzeile = 6023144
        Dim ici_AltFehlerzeile As Integer
        Dim iPtr As Short
        Dim iAnzParameter As Short
        Dim iServiceStatus As Short
        Dim bVorhanden As Boolean
        Dim sServiceText As String = String.Empty
        Dim Zeile As String = String.Empty
        Dim sWort As String = String.Empty
        Dim sParam As String = String.Empty
        Dim sVerbKz As String = String.Empty

        ici_AltFehlerzeile = csFehlerzeile
        csFehlerzeile = ici_Fehlerzeile

        ' Trimmed so padded connector codes still match the stored sVerbKz values.
        sVerbKz = Trim(psVerb)
        ' Cleared so any path that does not set them returns 0.
        piIdxFormel = 0
        piIdxAnschluss = 0
        piIdxEckVb = 0

        iPtr = piPtr
        If piPtr > 0 Then
            Do
                'Vorlage vorhanden ?
                If SSKhpf(iPtr).sVerbKz = sVerbKz And _
                   SSKhpf(iPtr).yWas = pyWas And _
                   SSKhpf(iPtr).iLage = piLage Then
                    ' Equal connector code, pyWas and position are enough for pyWas 0; for pyWas 1
                    ' the trimmed group code of SSKbpf(piIdxBgrpVb) and the short name psKbez must
                    ' match too. Any other pyWas value never counts as existing.
                    If pyWas = 0 OrElse (pyWas = 1 AndAlso _
                                     Trim(SSKbpf(piIdxBgrpVb).sVerbGP) = SSKhpf(iPtr).sVerbGP AndAlso _
                                     psKbez = SSKhpf(iPtr).sKbez) Then
                        'Formelsatz existiert bereits
                        If pbServiceAufruf Then
                            piIdxFormel = iPtr
                            piIdxAnschluss = STDK_Eckverb_Idx(sVerbKz)
                            piIdxEckVb = STDK_IdxAnschluss(piIdxFormel, "")
                            csFehlerzeile = ici_AltFehlerzeile
                            Exit Sub
                        Else
                            ' Marks the block as already present; for pyWas 0 its lines are then
                            ' only skipped below.
                            bVorhanden = True
                            Exit Do
                        End If
                    End If
                End If

                ' Advance along the chain; after the loop iPtr points at the matching record or at
                ' the tail.
                If SSKhpf(iPtr).iPtrFormel = 0 Then
                    Exit Do
                Else
                    iPtr = SSKhpf(iPtr).iPtrFormel
                End If
            Loop
        End If

        ' pyWas > 0 appends even when a match was found, so for those only a service call reuses a
        ' record.
        If pyWas > 0 Or bVorhanden <> True Then
            'Formelsatz nicht vorhanden (routine Stammdatenerfassung)
            SSKz.iHpFormel = SSKz.iHpFormel + 1
            ' The array grows by one, and the new record's index equals the new count.
            ReDim Preserve SSKhpf(SSKz.iHpFormel)
            Utility.Initialize(SSKhpf)
            ' The new record goes behind the last record of the chain. With an empty chain it
            ' becomes the head, and the head index goes back through piPtr.
            If piPtr = 0 Then
                piPtr = SSKz.iHpFormel
            Else
                If iPtr > 0 Then
                    ' iPtr may be the matching record rather than the tail, so walk on to the real
                    ' end before linking the new record.
                    Do While SSKhpf(iPtr).iPtrFormel > 0
                        iPtr = SSKhpf(iPtr).iPtrFormel
                    Loop
                    SSKhpf(iPtr).iPtrFormel = SSKz.iHpFormel
                End If
            End If
            piIdxFormel = SSKz.iHpFormel

            'Außenliegende Profile
            If pyWas > 0 And piIdxBgrpVb > 0 Then
                ' Copies the assembly formula values for this kind and position, then returns
                ' below without reading any lines.
                SSKhpf(SSKz.iHpFormel).sKbez = psKbez
                SSKhpf(SSKz.iHpFormel).sVerbKz = sVerbKz
                SSKhpf(SSKz.iHpFormel).yWas = pyWas
                SSKhpf(SSKz.iHpFormel).iLage = piLage
                SSKhpf(SSKz.iHpFormel).yFormel = SSKbpf(piIdxBgrpVb).yFormel(piBgrpArt, piLage)
                SSKhpf(SSKz.iHpFormel).eWert = SSKbpf(piIdxBgrpVb).eWert(piBgrpArt, piLage)
                'Formelwert ist abhängig vom Verbindertyp, GS und WS ist Diagonale, daher dort normale Werte durch Wurzel(2) teilen
                If InStr("GS/GK/KS/WS/LS", Left(SSKhpf(SSKz.iHpFormel).sVerbKz, 2)) > 0 Then
                    ' Diagonal connectors are recognised by the first two characters of the code;
                    ' the measure is divided by √2, so 10 becomes about 7.071.
                    SSKhpf(SSKz.iHpFormel).eWert = CSng(SSKhpf(SSKz.iHpFormel).eWert / Math.Sqrt(2))
                End If
                SSKhpf(SSKz.iHpFormel).sVerbGP = Trim(SSKbpf(piIdxBgrpVb).sVerbGP)
                SSKhpf(SSKz.iHpFormel).sAbschnitt = SSKbpf(piIdxBgrpVb).sAbschnitt(piBgrpArt, piLage)
                SSKhpf(SSKz.iHpFormel).sAnschnitt = SSKbpf(piIdxBgrpVb).sAnschnitt(piBgrpArt, piLage)
                'Eckverbindervorbelegung bei -Profilisierung-
                piIdxAnschluss = STDK_Eckverb_Idx(sVerbKz)
                ' Same index lookups as at the end of a service call.
                piIdxEckVb = STDK_IdxAnschluss(piIdxFormel, "")
                csFehlerzeile = ici_AltFehlerzeile
                Exit Sub
            End If
        End If

        If pbServiceAufruf Then
            ' The profile and the connector code are the two service parameters; a nonzero status
            ' from STDK_Service_Open ends the routine before any line is read, so the appended
            ' record gets none of the block's fields.
            Dim sParameter(1) As String
            Utility.Initialize(sParameter, String.Empty)
            STDK_ParameterHinzu(psProf, iAnzParameter, sParameter)
            STDK_ParameterHinzu(sVerbKz, iAnzParameter, sParameter)
            STDK_Service_Open(21, 0, String.Empty, iAnzParameter, sParameter, sServiceText, iServiceStatus, 0, "", "")
            If iServiceStatus <> 0 Then
                csFehlerzeile = ici_AltFehlerzeile
                Exit Sub
            End If
        End If

        ' Reads to /HauptprofilFormel; fields go to the last record, SSKz.iHpFormel, which is the
        ' one appended above whenever bVorhanden is False.
        Do While Not EOF_C()
            Zeile = Input_C()
            STDK_HoleDaten(Zeile, sWort, sParam)

            If bVorhanden = True Then
                If sWort = "/HauptprofilFormel" Then Exit Do
            Else
                'Zuweisung der yFormelListe
                Select Case sWort
                    'Verbindungs-Kennung (GS, GK, LS, ...)
                    Case "Kz" : SSKhpf(SSKz.iHpFormel).sVerbKz = sParam

                        'Formeln
                    Case "Formel"
                        ' Formula names map to the fixed codes 1 to 7, 10 and 11; an unlisted name
                        ' leaves yFormel unchanged.
                        Select Case sParam
                            Case "LM" : SSKhpf(SSKz.iHpFormel).yFormel = 1
                            Case "LM+GF" : SSKhpf(SSKz.iHpFormel).yFormel = 2
                            Case "LM+FF" : SSKhpf(SSKz.iHpFormel).yFormel = 3
                            Case "LM+EP" : SSKhpf(SSKz.iHpFormel).yFormel = 4
                            Case "LM+EPhalbe" : SSKhpf(SSKz.iHpFormel).yFormel = 5
                            Case "LM+GP" : SSKhpf(SSKz.iHpFormel).yFormel = 6
                            Case "AM" : SSKhpf(SSKz.iHpFormel).yFormel = 7
                            Case "BL" : SSKhpf(SSKz.iHpFormel).yFormel = 10
                            Case "LM+IB/2+IF" : SSKhpf(SSKz.iHpFormel).yFormel = 11
                        End Select

                        'Maße (Zahlenwert)
                    Case "Mass"
                        ' On this path the record's sVerbKz comes only from a Kz line, so Kz must
                        ' come before Mass for the √2 division to apply; Kz GS followed by Mass 20
                        ' stores about 14.142.
                        SSKhpf(SSKz.iHpFormel).eWert = CSng(Val(sParam))
                        'Formelwert ist abhängig vom Verbindertyp, GS und WS ist Diagonale, daher dort normale Werte durch Wurzel(2) teilen
                        If InStr("GS/GK/KS/WS/LS", Left(SSKhpf(SSKz.iHpFormel).sVerbKz, 2)) > 0 Then
                            SSKhpf(SSKz.iHpFormel).eWert = CSng(SSKhpf(SSKz.iHpFormel).eWert / Math.Sqrt(2))
                        End If

                        'Anschnitt
                    Case "Anschnitt" : SSKhpf(SSKz.iHpFormel).sAnschnitt = sParam

                        'Abschnitt
                    Case "Abschnitt" : SSKhpf(SSKz.iHpFormel).sAbschnitt = sParam

                        'Flg_Dickenpruefung
                    Case "DickenKontrolle" : SSKhpf(SSKz.iHpFormel).bDickePruefen = CBool(sParam = "1")

                        'Flg_DiffMass
                    Case "DiffMass" : SSKhpf(SSKz.iHpFormel).eMaxDiff = CSng(Val(sParam))

                    ' This flag and DickenKontrolle are True only for the exact text "1"; any
                    ' other text gives False.
                    Case "NurGleicheVerb" : SSKhpf(SSKz.iHpFormel).bNurGleicheVerb = CBool(sParam = "1")

                    Case "/HauptprofilFormel" : Exit Do
                End Select
            End If
        Loop

        ' Closes the service opened above; only reached when the open succeeded, since a failed
        ' open has already returned.
        If pbServiceAufruf Then
            piIdxAnschluss = STDK_Eckverb_Idx(sVerbKz)
            piIdxEckVb = STDK_IdxAnschluss(piIdxFormel, "")
            STDK_Service_Close(sServiceText)
        End If
        csFehlerzeile = ici_AltFehlerzeile
    End Sub
End Module
