Imports Telbetra.Construction.MContainer
Imports Telbetra.Framework

Partial Public Module erf253


    Sub MBAD_blendrahmen(ByRef piDurchlauf As Int16, ByRef BS0z As Types.Tzaehler, _
                             ByRef BS0zwbld() As Types.Tzwblendrahmen, ByRef BS0aufdf() As Int16, ByRef BS0aufd() As Types.Taufdopplung, _
                             ByRef BS0iverb() As Types.Tiverbindung, ByRef BS0zkverb() As Types.Tzkverbindung, _
                             ByRef BS0bldupd() As Types.Trahmenupdate, _
                             Optional ByVal pbNurAufdopplung As Boolean = False)
        Dim iVergleichsseite As Int16
        Dim bDreh As Boolean
        Dim b As Int16
        Dim a As Int16
        Dim b1 As Int16
        Dim k As Int16
        Dim bFehler As Boolean
        Dim n As Int16
        Dim eDrunterPruefare() As Single
        Dim i1 As Int16

        ' The previous csFehlerzeile is restored on every exit path, including the early exits
        ' after errors.
        Dim csH As Integer
        csH = csFehlerzeile
        csFehlerzeile = 6083010
        ' With pbNurAufdopplung only the add-ons are reset and reassigned. The side detection, the
        ' box drop per segment and the frame outline corrections are skipped.
        If Not (pbNurAufdopplung) Then 'Volle Berechnung
            '************************************************************************************************
            '*  Herausfinden der Aufdoppelungshalbierungart und der Aufdopplungsseite
            '*  iVergleichsseite : Die Seite, für die die Aufdoppelung gelten soll

            If piDurchlauf = 1 And CSaftmerk.material.IsWoodOrWoodAluminum Then
                ' bDreh later selects the wood coupling table instead of the plastic one when the
                ' box drop is increased.
                bDreh = True 'Holz, Holzaluminium
                If CSaftmerk.steuaufdH = "I" Then
                    ' An inner setting gives side 0 and anything else gives side 1. This is
                    ' compared with bit 1 of each add-on's hz.
                    iVergleichsseite = 0
                Else
                    iVergleichsseite = 1
                End If
            Else
                bDreh = False 'Kunstoff
                If CSaftmerk.steuaufdK = "I" Then
                    iVergleichsseite = 0
                Else
                    iVergleichsseite = 1
                End If
            End If
            '************************************************************************************************
            '*  Schliessen bzw. Öffnen des Rollarms aufgrund des Abstand Kasteninnenkante-Aussenkante bei RollK bzw.
            '*  des Abstand Kasteninnenkante-Falzinnenkante bei RollO
            '*  Umschalten des Lichtmasses bei Rollo/Rollk
            If piDurchlauf = 1 Then
                'Kasten-Maße aus BSrollallg in BSrollallg.xxx253 für die Berechnung %512 übertragen
                'Im Falle des Berechnungsaufrufs nach Änderung der L-Maße bleiben die xxx253-Maße im Hintergrund erhalten.
                BSrollallg(1).eKastenhoehe253 = 0
                ' These values are reset on pass 1 so that box data from an earlier calculation
                ' does not carry over into this one.
                BSrollallg(1).eEinstandKasten253 = 0
                BSrollallg(1).ePanzerZugabe253 = 0
                BSrollallg(1).eDiffKastenHoehe = 0
                BSrollallg(1).eDiffPanzerHoehe = 0

            End If

            '***********************************************************************************************
            '*  Aufsetzen des eventuell erforderlichen Drunterdruck-Feldes
            '*  EDrunterpruefare() : Array für den Kastenaußenablauf je Segment

            ReDim eDrunterPruefare(BS0z.zwbld)
            For a = 1 To BS0z.zwbld
                eDrunterPruefare(a) = 0.0#
                '************************************************************************************************
                '*  Ermittelung des Kastenaußenablaufes
                '*  je Rahmen aufsummiert durch Addition der Kastenbreite zur Rahmenbreite
                If piDurchlauf = 1 And (LicenseData.Instance.RollerShutterDetailProfile Or LicenseData.Instance.RollerShutter) _
                    And (Asc_C(CSaftmerk.merkmal5) And 4) = 4 And CSaftmerk.iPtrRolladensystem > 0 Then

                    If BSrollallg(1).sKastenBezug = "I" Then
                        ' If any of these feature bits are set, an inner box reference is switched
                        ' to outer and warning 242 is recorded. A flag bit is also set in
                        ' iRolladenKz.
                        If ((Asc_C(CSaftmerk.merkmal1) And 8) > 0) Or ((Asc_C(CSaftmerk.merkmal4) And 128) > 0) _
                        Or ((Asc_C(CSaftmerk.merkmal7) And 8) > 0) Then
                            ' Kastenbezugsmass aussen erzwingen
                            BSrollallg(1).sKastenBezug = "A"
                            BSrollallg(1).iRolladenKz = BSrollallg(1).iRolladenKz Or 16384
                            ALLG_FEHL_aufnehmen(2, 550, 0, "", 242, False)
                            If gtSchalter.bNachrichtDoppelt Then
                                gtSchalter.bNachrichtInBerechnung = True 'es wurde ein Fehler in der Berechnung aufgenommen, der per Auswerten-Aufruf hier nicht zur erweiterten Meldung führt
                                i1 = xiFehlanz
                                ' The error list is copied before the control evaluation and
                                ' restored afterwards, so the evaluation at the next step still
                                ' sees the same entries.
                                Dim atFehlerKopie As Types.Fehlersatz() = AllgClassCopy(xtFehler)
                                ALLG_FEHL_auswerten(0) 'zu Kontrollzwecken auswerten(Start 'im Verzicht auf die speicherung der Warnungen in TauscheFehlerdaten durch ALLG_FEHL_auswerten(255)
                                xiFehlanz = i1
                                xtFehler = AllgClassCopy(atFehlerKopie)
                            End If
                            ALLG_FEHL_auswerten(0) 'Start 'im Verzicht auf die speicherung der Warnungen in TauscheFehlerdaten durch ALLG_FEHL_auswerten(255)

                        End If
                    End If
                    ' The type and course characters of the segment are joined into one key and
                    ' looked up in the list. For a two-segment frame the second list also applies.
                    If piDurchlauf = 1 _
                    And (InStr("l3a3i3l2a2i2l4a4i4k9", CStr(BS0zwbld(a).typ) + CStr(BS0zwbld(a).kurs)) > 0 _
                    Or (BS0z.zwbld = 2 _
                    And InStr("i1i5", CStr(BS0zwbld(a).typ) + CStr(BS0zwbld(a).kurs)) > 0)) Then
                        ' = unterer|mittlerer unterer|mittlerer unterer|Schwergewichtbrett bzw. 1.u.2.Segment beim 2-Segmenter muss kurze Kastenseite schliessen für MBRO_KastenaussenablaufJe(a) Call
                        ' mit wahr, die Ausgabe MBRO_KastenaussenablaufJe() mit kz<=32767 immer wegsetzen!
                        BSrollallg(1).sKastenBezug253 = BSrollallg(1).sKastenBezug
                        ' A pure box model (iPtrKasten) takes priority. Otherwise only the shutter
                        ' curtain allowance is taken from the roller shutter system.
                        If BSrollallg(1).iPtrKasten > 0 Then 'RollK - Modell ist nur ein reiner Kasten
                            BSrollallg(1).eKastenhoehe253 = SRSkasten(BSrollallg(1).iPtrKasten).eHoehe
                            BSrollallg(1).eEinstandKasten253 = MBRO_EinstandKasten()
                            BSrollallg(1).ePanzerZugabe253 = SRSkasten(BSrollallg(1).iPtrKasten).ePanzerZugabe
                            If BSrollallg(1).sKastenBezug = "I" Then
                                ' Only with an inner box reference does the segment start with a
                                ' drop. Example: box height 200 and box inset 30 give 170.
                                eDrunterPruefare(a) = SRSkasten(BSrollallg(1).iPtrKasten).eHoehe - MBRO_EinstandKasten()
                            End If
                        ElseIf CSaftmerk.iPtrRolladensystem > 0 Then
                            BSrollallg(1).ePanzerZugabe253 = SRSsys(CSaftmerk.iPtrRolladensystem).ePanzerZugabe
                        End If
                    End If
                ElseIf piDurchlauf = 1 Then
                    ' For a third-party shutter with inner dimensioning, the same feature bits
                    ' force outer dimensioning. Otherwise the segment drop is the box height of
                    ' the third-party shutter.
                    If gtFremdRol.bAktiv _
                    AndAlso gtFremdRol.bAufsatz _
                    AndAlso gtFremdRol.bVermassungInnerhalb Then
                        If ((Asc_C(CSaftmerk.merkmal1) And 8) > 0) Or ((Asc_C(CSaftmerk.merkmal4) And 128) > 0) _
                        Or ((Asc_C(CSaftmerk.merkmal7) And 8) > 0) Then
                            ' Kastenbezugsmass aussen erzwingen
                            gtFremdRol.bVermassungInnerhalb = False
                            ALLG_FEHL_aufnehmen(2, 550, 0, "", 242, False)
                            If gtSchalter.bNachrichtDoppelt Then
                                gtSchalter.bNachrichtInBerechnung = True 'es wurde ein Fehler in der Berechnung aufgenommen, der per Auswerten-Aufruf hier nicht zur erweiterten Meldung führt
                                i1 = xiFehlanz
                                Dim atFehlerKopie As Types.Fehlersatz() = AllgClassCopy(xtFehler)
                                ALLG_FEHL_auswerten(0) 'zu Kontrollzwecken auswerten(Start 'im Verzicht auf die speicherung der Warnungen in TauscheFehlerdaten durch ALLG_FEHL_auswerten(255)
                                xiFehlanz = i1
                                xtFehler = AllgClassCopy(atFehlerKopie)
                            End If
                            ALLG_FEHL_auswerten(0) 'Start 'im Verzicht auf die speicherung der Warnungen in TauscheFehlerdaten durch ALLG_FEHL_auswerten(255)

                        ElseIf InStr("l3a3i3l2a2i2l4a4i4k9", CStr(BS0zwbld(a).typ) + CStr(BS0zwbld(a).kurs)) > 0 _
                        OrElse (BS0z.zwbld = 2 _
                          AndAlso InStr("i1i5", CStr(BS0zwbld(a).typ) + CStr(BS0zwbld(a).kurs)) > 0) Then
                            ' = unterer|mittlerer unterer|mittlerer unterer|Schwergewichtbrett bzw. 1.u.2.Segment beim 2-Segmenter muss kurze Kastenseite schliessen für MBRO_KastenaussenablaufJe(a) Call
                            ' mit wahr, die Ausgabe MBRO_KastenaussenablaufJe() mit kz<=32767 immer wegsetzen!
                            eDrunterPruefare(a) = gtFremdRol.eKastenHoehe
                        End If
                    End If
                    BSrollallg(1).ePanzerZugabe253 = SRSsys(CSaftmerk.iPtrRolladensystem).ePanzerZugabe
                End If
            Next


            '************************************************************************************************
            '*  Durchwandern der Aufdopplungen und Erhöhen des Kastenaussenablaufes je Segment
            For a = 1 To BS0z.aufdf
                If BS0aufdf(a) > 0 Then
                    If (Asc_C(BS0aufd(BS0aufdf(a)).kz) And 8) = 0 Then
                        ' Only valid add-ons, without bit 8 in kz and belonging to the chosen
                        ' side, raise the drop of their segment.
                        If (Asc_C(BS0aufd(BS0aufdf(a)).hz) And 1) = iVergleichsseite Then 'nur wenn Aufdopplung gültig, außen-außen verlegt und für die Seite gültig
                            If bDreh Then
                                ' The add-on width minus its coupling dimension is added to the
                                ' drop. Example: width 40 and coupling 5 raise the segment by 35.
                                eDrunterPruefare(BS0aufd(BS0aufdf(a)).snr) = eDrunterPruefare(BS0aufd(BS0aufdf(a)).snr) + BS0aufd(BS0aufdf(a)).breite - SSHaufdi(SSHaufd(BS0aufd(BS0aufdf(a)).stdptr).iPtr).eKoppl
                            Else
                                eDrunterPruefare(BS0aufd(BS0aufdf(a)).snr) = eDrunterPruefare(BS0aufd(BS0aufdf(a)).snr) + BS0aufd(BS0aufdf(a)).breite - SSKhpfakz(SSKhp(CType(SSKhpv(BS0aufd(BS0aufdf(a)).stdptr).iPtrHP, Int32)).iPtrFalzKz(1)).eKpEkoppl
                            End If
                        End If
                    End If
                End If
            Next

            '*******************************************************************************
            '*  Ausnullen der Blendrahmeline und Aufdoppelungen (falls nicht S-Kz ) und
            '*  Verbinderverknüpfung (S-Verb Kz)
            For a = 1 To BS0z.zwbld
                ' Segments with bit 8 in kz are left unchanged here.
                If (Asc_C(BS0zwbld(a).kz) And 8) = 0 Then
                    ALLG_SetzeBit(BS0zwbld(a).kz, 7, 0)
                End If
            Next

            '************************************************************************************************
            '*  Den Kastenaussen-Ablauf je Segment zum Kastenaussen/Lichtmass-Ablauf erhöhen

            MBAD_aussenausLuft(eDrunterPruefare, BS0z.zwbld, BS0zwbld)

            ' When the outline calculation has recorded errors, the add-on assignment is skipped
            ' entirely.
            If xiFehlanz > 0 Then
                csFehlerzeile = csH
                Exit Sub
            End If

            '************************************************************************************************
            '*    Korrektur der MBAD_aussenausLuft-Ausgabe
            '*    Ermitteln des Winkels des Ofenwinkels vom 2.Seg. aus mit Kastenbezug innen

            MBAD_aussenausLuftkorrektur(BS0z.zwbld, BS0zwbld)

            If xiFehlanz > 0 Then
                csFehlerzeile = csH
                Exit Sub
            End If

            '*********************************************************************************
            ' Erhöhen von Ofen = 180 Grad oder Ofen <>180 mit Bogenstück auf <= 1 Grad zu 90 Grad

            MBAD_OfwGr180(BS0z, BS0zwbld)

        End If 'nur alle Aufdopplungen ausnullen

        '************************************************************************************************
        '*  Eintragen des eingegangenen Aufdoppelungsmateriales und der Kanten

        For a = 1 To BS0z.zwbld  'Durchwandern des Blendrahmens und Ausnullen der Aufdoppelung und der Kanten
            BS0zwbld(a).aufdbr = 0.0#
            BS0zwbld(a).anzaufd = 0
            ' The add-on clear dimension starts from the outer dimension of the segment. Width and
            ' count are rebuilt from zero on every call.
            BS0zwbld(a).aufdp = BS0zwbld(a).aussen.Clone() 'Aussen,Lichtmass in das Aufdoppelungslichtmass übertragen

            '***************************************************************************************
            '*  Freigeben der Kanten
            ALLG_SetzeBit(BS0zwbld(a).kz, 4, 0) ' Außenkante schließen
            ' Bit 2 of kz decides whether the inner edge is opened again after the outer edge is
            ' closed.
            If (Asc_C(BS0zwbld(a).kz) And 2) = 2 Then
                ALLG_SetzeBit(BS0zwbld(a).kz, 4, 1) ' Innenkante öffnen
            End If
        Next
        For a = 1 To BS0z.aufdf 'Durchwandern der Aufdoppelung, wenn nich aus prog. ausgeschaltet
            If BS0aufdf(a) > 0 Then
                If (Asc_C(BS0aufd(BS0aufdf(a)).kz) And 8) = 0 Then

                    '***********************************************************************************
                    '*  Freigeben des Innen/Außenverbinders und Verbinderreihe
                    If BS0aufd(BS0aufdf(a)).vbptr(1) > 0 Then

                        ' Bit 1 of kz decides whether vbptr(1) points into BS0zkverb or BS0iverb.
                        ' In the same way, bit 128 decides this for vbptr(2).
                        If (Asc_C(BS0aufd(BS0aufdf(a)).kz) And 1) <> 1 Then
                            ' The index is checked against the array bounds before the connector
                            ' is marked free. The pointer is cleared either way.
                            If UBound(BS0iverb) >= BS0aufd(BS0aufdf(a)).vbptr(1) Then
                                BS0iverb(BS0aufd(BS0aufdf(a)).vbptr(1)).kz = "F"
                            End If

                        Else
                            If UBound(BS0zkverb) >= BS0aufd(BS0aufdf(a)).vbptr(1) Then
                                BS0zkverb(BS0aufd(BS0aufdf(a)).vbptr(1)).kz = "F"
                            End If
                        End If
                        BS0aufd(BS0aufdf(a)).vbptr(1) = 0
                    End If

                    If BS0aufd(BS0aufdf(a)).vbptr(2) > 0 Then

                        If ((Asc_C(BS0aufd(BS0aufdf(a)).kz)) And 128) <> 128 Then
                            If UBound(BS0iverb) >= BS0aufd(BS0aufdf(a)).vbptr(2) Then
                                BS0iverb(BS0aufd(BS0aufdf(a)).vbptr(2)).kz = "F"
                            End If
                        Else
                            If UBound(BS0zkverb) >= BS0aufd(BS0aufdf(a)).vbptr(2) Then
                                BS0zkverb(BS0aufd(BS0aufdf(a)).vbptr(2)).kz = "F"
                            End If
                        End If
                        BS0aufd(BS0aufdf(a)).vbptr(2) = 0
                    End If

                    ' The mask 129 covers bits 1 and 128, the same bits that chose the connector
                    ' table above.
                    ALLG_SetzeBit(BS0aufd(BS0aufdf(a)).kz, 129, 0)   'Aufdoppelung aufschließen und zweiten Profil schließen
                End If
            End If
        Next

        n = 1

        ' Entries that fail in MBAD_einzel are removed from the index list and the For loop
        ' restarts at the same position, which now holds the next entry. The Do ends only once a
        ' pass runs through to the end. If the failing entry was the last one, n already exceeds
        ' the reduced count and the loop stops.
        Do 'alle Aufdopplungen durchwandern bis keine Aufdopplung in den Nächsten Abschnitt ragt

            '*******************************************************************************************
            '*  Rausdrehen einer Aufdoppelung, die nicht bis zu dem Aufdoppelungslichtmass reicht
            For a = n To BS0z.aufdf
                If BS0aufdf(a) > 0 Then 'wenn Aufdopplung nicht konstruktiv
                    If (Asc_C(BS0aufd(BS0aufdf(a)).kz) And 8) = 0 Then
                        MBAD_einzel(piDurchlauf, a, BS0z.aufdf, BS0aufdf, BS0aufd, BS0zwbld, BS0z.iverb, BS0iverb, BS0z.zkverb, BS0zkverb, bFehler)

                        If bFehler Then
                            gtSchalter.bBerechnungAufdopplungOk = False
                            bFehler = False
                            For b = a + 1 To BS0z.aufdf
                                ' Only the index table BS0aufdf is shifted down. The BS0aufd
                                ' record itself stays in place and is simply no longer referenced.
                                BS0aufdf(b - 1) = BS0aufdf(b)
                            Next
                            BS0z.aufdf = CType(BS0z.aufdf - 1, Int16)
                            n = a
                            Exit For
                        End If

                        k = BS0aufd(BS0aufdf(a)).snr
                        '******************************************************************************************
                        '*  Eintragen der Parameter in den Blendahmenpreis gilt nur bei E
                        If piDurchlauf = 1 And CSaftmerk.material.IsWoodOrWoodAluminum Then
                            ' The first layer on a segment sets the segment price pointer. It then
                            ' takes a price pointer from a matching frame update and falls back to
                            ' MBAD_Aussenprofil when none is found.
                            If BS0zwbld(k).anzaufd = 0 Then
                                BS0zwbld(k).aptr = SSHaufd(BS0aufd(BS0aufdf(a)).stdptr).aptr
                                For b = 1 To BS0z.rahmupd  'Falls ein Aufdoppelungsaustausch stattfand, dann muss im Rahmenupdate nachgesehen werden,
                                    If CStr(BS0bldupd(b).typ) = "B" And BS0bldupd(b).idnr1 = k Then 'Falls Blendrahmen gefunden
                                        If (Asc_C(BS0bldupd(b).chbyte) And 4) > 0 Then 'falls 101 Kode vorhanden
                                            If BS0bldupd(b).ptr(2) > 0 Then 'und Aufdoppelungspreispointer gefunden, dann zuordnen
                                                BS0aufd(BS0aufdf(a)).aptr = BS0bldupd(b).ptr(2)
                                            End If
                                        End If
                                        ' The change bit is taken back for every matching frame
                                        ' update, even when no price pointer was taken over.
                                        ALLG_SetzeBit(BS0bldupd(b).chbyte, 4, 0)   'Wenn blendrahmen gefunden ist, dann rahmendupdate byte zurücknehmen
                                    End If
                                Next
                                If BS0aufd(BS0aufdf(a)).aptr = 0 Then
                                    BS0aufd(BS0aufdf(a)).aptr = MBAD_Aussenprofil(ALLG_BestimmeLageKunst(CStr(BS0zwbld(k).kurs), BS0zwbld(k).aufdp, False))
                                End If

                                '*********************************************************************************************
                                '* Eintragen des Nutfalzverbinders in die erste Aufdopplung

                                If gtSonder.bNutFalzAktiv Then
                                    ' The groove-rebate connector is only filled when neither
                                    ' pointer is set yet. A pointer to a groove-rebate element
                                    ' takes priority over a default code value.
                                    If BS0aufd(BS0aufdf(a)).iPtrNF = 0 And BS0aufd(BS0aufdf(a)).fbptr = 0 Then
                                        If gtVarAllg.iPtrNF(BS0zwbld(k).yLage) > 0 Then    'es handelt sich um einen Pointer auf ein Nutfalzelement
                                            BS0aufd(BS0aufdf(a)).iPtrNF = gtVarAllg.iPtrNF(BS0zwbld(k).yLage)
                                        ElseIf gtVarAllg.iAnzNF(BS0zwbld(k).yLage) > 0 Then    'es handelt sich um einen Default-Codewert
                                            BS0aufd(BS0aufdf(a)).fbptr = GRD_FbWerte(BS0zwbld(k).yLage)
                                        End If
                                    End If
                                End If
                            Else
                                ' Any later layer on the same segment looks back through the
                                ' earlier positions for the layer beneath it. It inherits that
                                ' layer's price, colour and groove-rebate pointers if it has none
                                ' of its own. The lower layer then gets the standard add-on price
                                ' pointer.
                                b1 = MBAD_drunter(k, CType(a - 1, Int16), BS0aufdf, BS0aufd)
                                If b1 > 0 Then
                                    If BS0aufd(BS0aufdf(a)).aptr = 0 Then
                                        BS0aufd(BS0aufdf(a)).aptr = BS0aufd(b1).aptr
                                        BS0aufd(BS0aufdf(a)).fbptr = BS0aufd(b1).fbptr
                                        If gtSonder.bNutFalzAktiv Then
                                            BS0aufd(BS0aufdf(a)).iPtrNF = BS0aufd(b1).iPtrNF
                                        End If
                                    End If
                                    BS0aufd(b1).aptr = SSHaufd(BS0aufd(BS0aufdf(a)).stdptr).aptr
                                End If
                            End If
                        End If
                        BS0zwbld(k).anzaufd = CType(BS0zwbld(k).anzaufd + 1, Int16)
                        ' Layers are numbered per segment in index-table order, e.g. three add-ons
                        ' on segment 2 get iSchicht 1, 2 and 3. This counting runs for every
                        ' material, outside the wood-only price block.
                        BS0aufd(BS0aufdf(a)).iSchicht = BS0zwbld(k).anzaufd
                    End If
                End If
            Next
        Loop Until a > BS0z.aufdf

        ' The roller shutter special handling also runs when only the add-ons were recalculated.
        If (Asc_C(CSaftmerk.merkmal7) And 8) > 0 Then 'Besonderheiten bei Rollladen
            MBAD_RolladenSonder()
        End If
        csFehlerzeile = csH

    End Sub

    ''' <summary>
    ''' Returns the BS0aufd index of the nearest valid add-on on segment piSnr, searching backwards
    ''' from position piStart. It returns 0 when there is none or when piStart is 0.
    ''' </summary>
    Function MBAD_drunter(ByRef piSnr As Int16, _
                              ByRef piStart As Int16, _
                              ByRef BS0aufdf() As Int16, _
                              ByRef BS0aufd() As Types.Taufdopplung) As Int16

        '*****************************************************************************************
        '*  Wird die zu bearbeitende Aufdopplung schon Aufgefüllt und darf der Blendahmenpreis verändert
        '*  werden, dann wird der erste möglichste Drunterteilpreis zu einem Blendahmen addiert
        '*
        Dim g1 As Int16
        Dim csH As Integer

        csH = csFehlerzeile
        csFehlerzeile = 6083012
        For g1 = piStart To 1 Step -1
            If BS0aufdf(g1) > 0 Then
                If (Asc_C(BS0aufd(BS0aufdf(g1)).kz) And 8) = 0 Then
                    If BS0aufd(BS0aufdf(g1)).snr = piSnr Then
                        ' The value returned is the entry of the index table, not the position in
                        ' it.
                        MBAD_drunter = BS0aufdf(g1)
                        Exit For
                    End If
                End If
            End If
        Next
        csFehlerzeile = csH

    End Function

End Module
