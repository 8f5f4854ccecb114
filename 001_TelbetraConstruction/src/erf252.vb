''' <summary>
''' Builds, for pass piDurchlauf 1 or 2, the working segment table BS0zwbld from the base segments
''' BSurbld. It fills each segment's widths and Aufdopplung deductions, computes the offset corner
''' points where neighbours meet, inserts connector segments where offsets miss each other, and sets
''' offset arc radii in BSbogen. MBLU_blendrahmen runs the steps in the order MBLU_initZwbld,
''' MBLU_abzugUrbld, MBLU_berechnung, MBLU_korrektur, MBLU_updateUrbld, MBLU_ZWrestdaten, and stops
''' early when xiFehlanz is nonzero after the intersection or correction step. Segments form a ring:
''' zptr points to the predecessor and wptr to the successor. Pass 1 reads the SSH* tables for wood
''' materials and the SSK* tables otherwise.
''' </summary>
Public Module erf252
    Const klModul As Short = 6082
    ''' <summary>
    ''' Evaluates to 6082 * 1000 = 6082000. The literal 1000 is an Integer, so the product is
    ''' computed as Integer and does not overflow the Short range of klModul.
    ''' </summary>
    Const klModulID As Integer = klModul * 1000
    ''' <summary>
    ''' Bit value that MBLU_einfuegenSeite writes into kz for every connector it appends.
    ''' MBLU_updateUrbld copies segments carrying this bit into BSurbld, and MBLU_korrektur's mask
    ''' 40 (32 + 8) skips them.
    ''' </summary>
    Const kiStandard As Short = 32

    'Allgemeine Aufdopplung
    Const kiAufdBasisprofil As Short = 0
    Const kiAufdOben As Short = 0
    Const kiAufdUnten As Short = 1
    Const kiAufdLinks As Short = 2
    Const kiAufdRechts As Short = 3

    ''' <summary>
    ''' For each base segment 1..BSzurbld, fills BSurbld(i).breite for this pass (breite(2) and ealu
    ''' in pass 2), the summed Aufdopplung deduction aufdplg(piDurchlauf) and, in pass 1, eKasten.
    ''' BS0zwbld is indexed by the same number, so MBLU_initZwbld must already have rebuilt it with
    ''' BSzurbld entries. MBLU_berechnung and MBLU_ZWrestdaten later add these fields into each
    ''' segment's offset.
    ''' </summary>
    Public Sub MBLU_abzugUrbld(ByRef piDurchlauf As Short,
                               ByRef BS0z As Types.Tzaehler,
                               ByRef BS0zwbld() As Types.Tzwblendrahmen,
                               ByRef BS0aufd() As Types.Taufdopplung,
                               ByRef BS0bldupd() As Types.Trahmenupdate)

        ' Keeps the caller's csFehlerzeile. The method then sets its own marker and writes the
        ' saved value back before returning; the other methods of this module follow the same
        ' save, set and restore pattern.
        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        Dim iZwNr As Short
        Dim eAufdopplung As Single
        Dim iAufd As Short
        Dim eBreitebuffer As Single
        Dim iZWsystem As Short

        csFehlerzeile = 6082002

        For iZwNr = 1 To BSzurbld

            With BS0zwbld(iZwNr)
                ' Pass 1 wood-aluminium: MBLU_ZuordnungBreiteHolz returns the largest frame-update
                ' width over this segment's corner spans, or .breite unchanged when the segment
                ' has fewer than two corners.
                If piDurchlauf = 1 And CSaftmerk.material.IsWoodAluminum Then
                    BSurbld(iZwNr).breite(piDurchlauf) = MBLU_ZuordnungBreiteHolz(iZwNr, .breite)
                ElseIf piDurchlauf = 2 Then
                    ' Pass 2: MBLU_ZuordnungBreiteAlu writes BSurbld(iZwNr).breite(2) and .ealu
                    ' itself. stdptr and breite are passed through local buffers and copied back
                    ' afterwards. The pass-1 width BS1zwbld(iZwNr).breite is handed in as the wood
                    ' width for comparing spans.
                    iZWsystem = .stdptr
                    eBreitebuffer = .breite
                    MBLU_ZuordnungBreiteAlu(iZwNr, iZWsystem, eBreitebuffer, BS1zwbld(iZwNr).breite)
                    .stdptr = iZWsystem
                    .breite = eBreitebuffer
                Else
                    ' Remaining case, pass 1 for other materials: copies the width filled by
                    ' MBLU_ZWdatenausSTD straight into the pass slot.
                    BSurbld(iZwNr).breite(piDurchlauf) = BS0zwbld(iZwNr).breite
                    If piDurchlauf = 2 Then
                        BSurbld(iZwNr).ealu = SSKhpfakz(SSKhp(SSKhpv(BS0zwbld(iZwNr).stdptr).iPtrHP).iPtrFalzKz(1)).eSoAlu
                    End If
                End If

                ' With bldr = 4, pass 1 also overwrites breite(0) with the negated width from
                ' MBLU_ZuordnungBreite4; a found width of 68 is stored as -68.
                If piDurchlauf = 1 And
                        CSaftmerk.bldr = 4 Then
                    BSurbld(iZwNr).breite(0) = MBLU_ZuordnungBreite4(iZwNr, BS0z, BS0bldupd)
                End If
            End With


            'ggf Aufdopplung von vorgelagerten ZW abziehen
            ' nur für wenn Lage und Bei sonst gleicher Geometrie, nicht aufdoppeln Segmente einbeziehen!
            If BS0z.AUFD > 0 Then
                ' Sums over all BS0z.AUFD records that belong to this segment; each adds its
                ' breite minus the coupling value from MBLU_ekopplAufd. Example: records of width
                ' 20 and 15, each with coupling 5, give 15 + 10 = 25.
                eAufdopplung = 0
                For iAufd = 1 To BS0z.AUFD
                    If Not BS0aufd(iAufd).kz = "F" Then
                        ' Only records whose kz is not "F" and whose bit value 8 is clear are
                        ' counted. The bit values 32 and 0 stored by MBLU_fuellenAufd,
                        ' MBLU_fuellenAufdNeu and MBLU_StandardAufd both leave bit 8 clear.
                        If Not CBool(Asc_C(BS0aufd(iAufd).kz) And 8) Then
                            If BS0aufd(iAufd).snr = iZwNr Then
                                eAufdopplung = eAufdopplung +
                                               BS0aufd(iAufd).breite -
                                               MBLU_ekopplAufd(piDurchlauf, BS0aufd(iAufd).stdptr)
                            End If
                        End If
                    End If
                Next
                ' aufdplg is written only when the record counter is positive. With no records the
                ' slot keeps whatever it held before.
                BSurbld(iZwNr).aufdplg(piDurchlauf) = eAufdopplung
            End If

            If piDurchlauf = 1 Then
                ' eKasten is cleared only in pass 1, so the value set below survives into pass 2,
                ' where MBLU_berechnung adds it to the offset.
                BSurbld(iZwNr).eKasten = 0
            End If


            ' keine Leistungsmerkmals-Prüfung wegen evlt. Kalkulationsrohlinge Rollladenkastenmessung ...
            If piDurchlauf = 1 And (LicenseData.Instance.RollerShutterDetailProfile Or LicenseData.Instance.RollerShutter) And (Asc_C(CSaftmerk.merkmal5) And 4) = 4 And CSaftmerk.iPtrRolladensystem > 0 Then
                With BSrollallg(1)
                    ' Also requires sKastenBezug "I", with bit 8 of merkmal1, bit 128 of merkmal4
                    ' and bit 8 of merkmal7 all clear.
                    If .sKastenBezug = "I" And
                            (Asc_C(CSaftmerk.merkmal1) And 8) = 0 And
                            (Asc_C(CSaftmerk.merkmal4) And 128) = 0 And
                            (Asc_C(CSaftmerk.merkmal7) And 8) = 0 Then
                        'L, Dreiecke und Vierecke Kastenbezug innen
                        If InStr("l3a3",
                                 (BSurbld(iZwNr).typ.ToString + BSurbld(iZwNr).kurs.ToString)) > 0 AndAlso .iPtrKasten > 0 Then

                            ' The two-character key typ & kurs is searched in "l3a3": "l3" is
                            ' found at position 1 and "a3" at position 3. The value is
                            ' SRSkasten(.iPtrKasten).eHoehe minus MBRO_EinstandKasten().
                            BSurbld(iZwNr).eKasten =
                                SRSkasten(.iPtrKasten).eHoehe -
                                MBRO_EinstandKasten()
                        End If
                    End If
                End With
            End If
        Next

        csFehlerzeile = iFehlerzeileAlt
    End Sub

    ''' <summary>
    ''' Records one Aufdopplung for segment piZwNr. It writes a data record in BS0aufd (counted by
    ''' BS0zaufd) and a list entry in BS0aufdf (counted by BS0zaufdf) that holds that record's
    ''' index. Several list entries may point at the same record. Callers pass bit value 32 or 0 as
    ''' piBitwert, and it becomes kz.
    ''' </summary>
    Public Sub MBLU_aufdaufnehmen(ByVal pbHolz As Boolean, ByRef piBitwert As Short, ByRef piZwNr As Short,
                                  ByRef piStdPtr As Short, ByRef peBreite As Single, ByRef psEckPtr1 As String,
                                  ByRef psEckPtr2 As String,
                                  ByRef BS0zaufdf As Short,
                                  ByRef BS0aufdf() As Short,
                                  ByRef BS0zaufd As Short,
                                  ByRef BS0aufd() As Types.Taufdopplung)
        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        Dim i As Short

        csFehlerzeile = 6082004

        ' Typ suchen
        i = SuchinType_BSaufd(BS0aufd, BS0zaufd)
        ' SuchinType_BSaufd returns 0 when there is nothing to reuse. A found record i is reset
        ' with TypeInit and then refilled below.
        If i = 0 Then
            ' Typ aufnehmen
            BS0zaufd = BS0zaufd + 1
            ' Grows the record array by one; the new record's index equals the new count.
            ReDim Preserve BS0aufd(BS0zaufd)
            Utility.Initialize(BS0aufd)
            i = BS0zaufd
        Else
            ' Wert init. etc..
            TypeInit(Of Types.Taufdopplung)(i, BS0aufd)
        End If

        ' Aufdopplung aufnehmen
        BS0zaufdf = BS0zaufdf + 1
        ' The list entry stores the record index i; MBLU_berechnung_AufdopplungInnen reaches the
        ' record through BS0aufdf(k).
        ReDim Preserve BS0aufdf(BS0zaufdf)
        BS0aufdf(BS0zaufdf) = i

        ' Daten füllen
        With BS0aufd(i)
            .snr = piZwNr
            .stdptr = piStdPtr
            .breite = peBreite
            ' With pbHolz the thickness is read from the wood table SSHaufd, so piStdPtr must then
            ' be a valid SSHaufd index.
            If pbHolz Then
                .eDicke = SSHaufd(piStdPtr).eDicke(1)
            End If
            ' kz becomes the single character whose code is piBitwert. MBLU_abzugUrbld later tests
            ' kz for "F" and for bit value 8.
            .kz = Text.StringTools.Chr(piBitwert)
            .vbptr(1) = 0
            'mehr wird nicht benötigt
            .vbptr(2) = 0
            .eck(1) = psEckPtr1
            .eck(2) = psEckPtr2
            .tptr = 0
            ' The delivery type comes from slot kiAufdBasisprofil (0) of the order's iLieferArt.
            .iLieferArt = CSaftmerk.iLieferArt(kiAufdBasisprofil)
        End With

        csFehlerzeile = iFehlerzeileAlt
    End Sub

    ''' <summary>
    ''' Returns the outer-profile pointer for position psLage. Only pass 1 with a wood or
    ''' wood-aluminium material has one, read from the SSHblds row of the current system; every
    ''' other case returns 0. MBLU_ZWdatenausSTD stores the result in aptr.
    ''' </summary>
    Public Function MBLU_aussenprofilausSTD(ByRef piDurchlauf As Short, ByRef psLage As String) As Short

        Dim iFehlerzeileAlt As Integer = csFehlerzeile

        csFehlerzeile = 6082006

        If piDurchlauf = 1 And CSaftmerk.material.IsWoodOrWoodAluminum Then
            ' Val turns psLage straight into the column, e.g. "3" selects aptr(3). Unlike the
            ' width and profile lookups, there is no iListe remapping here.
            MBLU_aussenprofilausSTD = SSHblds(SSHz.iIdxRsys).aptr(Text.StringTools.Val(psLage))
        Else
            MBLU_aussenprofilausSTD = 0
        End If

        csFehlerzeile = iFehlerzeileAlt

    End Function

    'erfz 17,43,44,45,46,46,64
    Public Sub MBLU_berechnung(ByRef piDurchlauf As Short,
                               ByRef BS0zzwbld As Short,
                               ByRef BS0zwbld() As Types.Tzwblendrahmen,
                               ByRef BS0zrahmupd As Short,
                               ByRef BS0bldupd() As Types.Trahmenupdate)

        ' Shifts each base segment and its successor by their offsets ewbld and intersects them,
        ' writing the start and end points into BS0zwbld(...).luft. One meeting point joins the
        ' two segments; two or three points insert one or two straight connectors through
        ' MBLU_einfuegenSeite. After that, every arc gets its own BSbogen entry with the radius
        ' moved by the offset. Requires BS0zwbld rebuilt with BSzurbld entries and the BSurbld
        ' width fields filled by MBLU_abzugUrbld.
        Dim nchbl As Short
        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        Dim idb As Short
        Dim bnext As Short
        Dim iNext As Short
        Dim vorbl(2) As Short
        Dim iwinkel As Short
        Dim iTypkennung As Short
        Dim poix(3) As Single
        Dim poiy(3) As Single
        ' Sized to the segment count on entry, which equals BSzurbld after MBLU_initZwbld.
        ' Inserted connectors are straight ("l") and are never read from ewbld.
        Dim ewbld(BS0zzwbld) As Single
        Dim peEckDatenfeld As String = String.Empty


        csFehlerzeile = 6082008

        'Bei einfacher Eingabe vorwärts ohne Berücksichtigung der Aufdopplung
        If piDurchlauf = 1 And CSaftmerk.bldr = 1 Then

            ' Pass 1 with bldr = 1 takes the base outline unshifted, rounded to three decimals,
            ' and returns without intersections or arc radii.
            For idb = 1 To BS0zzwbld
                BS0zwbld(idb).luft.ax = ALLG_Runden(BSurbld(idb).aussen.ax, 3)
                BS0zwbld(idb).luft.ay = ALLG_Runden(BSurbld(idb).aussen.ay, 3)
                BS0zwbld(idb).luft.ex = ALLG_Runden(BSurbld(idb).aussen.ex, 3)
                BS0zwbld(idb).luft.ey = ALLG_Runden(BSurbld(idb).aussen.ey, 3)
            Next
            csFehlerzeile = iFehlerzeileAlt
            Exit Sub
        End If

        'erfz17
        For idb = 1 To BSzurbld
            ' Successor with wrap-around: with 4 segments the pairs are (1,2), (2,3), (3,4) and
            ' (4,1).
            bnext = idb + 1
            If idb = BSzurbld Then bnext = 1
            ' A single segment has no neighbour, so nothing is intersected. Its ewbld stays 0, and
            ' the arc loop below keeps the base radius.
            If BSzurbld = 1 Then
                Exit For
            End If 'nur bei einfacher Eingabe  notwendig

            If piDurchlauf = 1 Then
                ' Pass 1 offset is luft plus breite(0). Both ends of the pair are computed in each
                ' iteration; BSurbld does not change inside the loop, so repeated values agree.
                ewbld(idb) = BSurbld(idb).luft + BSurbld(idb).breite(0)
                ewbld(bnext) = BSurbld(bnext).luft + BSurbld(bnext).breite(0)
            Else
                ' Pass 2 offset is luft + breite(0) + breite(1) + ealu. It adds aufdplg(1) when
                ' the pass-1 Aufdopplung counts inwards, subtracts breite(2), subtracts aufdplg(2)
                ' under the same test, and adds eKasten. Example: 2 + 70 + 0 + 10 + 3 - 5 - 0 + 0
                ' = 80.
                If (MBLU_berechnung_AufdopplungInnen(1, idb, BS1z, BS1aufdf, BS1aufd)) Then
                    ewbld(idb) = BSurbld(idb).luft + BSurbld(idb).breite(0) + BSurbld(idb).breite(1) _
                                    + BSurbld(idb).aufdplg(1) + BSurbld(idb).ealu
                Else
                    ewbld(idb) = BSurbld(idb).luft + BSurbld(idb).breite(0) + BSurbld(idb).breite(1) _
                                    + BSurbld(idb).ealu
                End If
                'Aufdopplung vom silikon abziehen
                If (MBLU_berechnung_AufdopplungInnen(2, idb, BS2z, BS2aufdf, BS2aufd)) Then
                    ' The literals 1 and 2 choose which pass's tables are inspected (BS1z/BS1aufd
                    ' or BS2z/BS2aufd), independent of piDurchlauf.
                    ewbld(idb) = ewbld(idb) - BSurbld(idb).breite(2) - BSurbld(idb).aufdplg(2)
                Else
                    ewbld(idb) = ewbld(idb) - BSurbld(idb).breite(2)

                End If
                ' Kasten innen spielt erst bei der DXFAusgabe eine Rolle
                ewbld(idb) = ewbld(idb) + BSurbld(idb).eKasten

                If (MBLU_berechnung_AufdopplungInnen(1, bnext, BS1z, BS1aufdf, BS1aufd)) Then
                    ' Same sum for the successor, so both sides of the intersection use consistent
                    ' offsets.
                    ewbld(bnext) = BSurbld(bnext).luft + BSurbld(bnext).breite(0) + BSurbld(bnext).breite(1) _
                                   + BSurbld(bnext).aufdplg(1) + BSurbld(bnext).ealu
                Else
                    ewbld(bnext) = BSurbld(bnext).luft + BSurbld(bnext).breite(0) + BSurbld(bnext).breite(1) +
                                   BSurbld(bnext).ealu
                End If
                'Aufdopplung vom silikon abziehen
                If (MBLU_berechnung_AufdopplungInnen(2, bnext, BS2z, BS2aufdf, BS2aufd)) Then
                    ewbld(bnext) = ewbld(bnext) - BSurbld(bnext).breite(2) - BSurbld(bnext).aufdplg(2)
                Else
                    ewbld(bnext) = ewbld(bnext) - BSurbld(bnext).breite(2)
                End If
                ewbld(bnext) = ewbld(bnext) + BSurbld(bnext).eKasten

            End If

            'erfz46
            iTypkennung = Verschiebungsschnitt(" ",
                                               BSurbld(idb).typ,
                                               BSurbld(idb).kurs,
                                               BSurbld(idb).aussen,
                                               BSurbld(idb).ptr,
                                               ewbld(idb),
                                               BSurbld(bnext).typ,
                                               BSurbld(bnext).kurs,
                                               BSurbld(bnext).aussen,
                                               BSurbld(bnext).ptr,
                                               ewbld(bnext),
                                               0, poix, poiy, nchbl, vorbl)

            'rundungsproblem
            poix(1) = ALLG_Runden(poix(1), 3)
            poiy(1) = ALLG_Runden(poiy(1), 3)
            ' Verschiebungsschnitt fills poix/poiy, and the cases below read one, two or three
            ' points depending on iTypkennung. Rounding to three decimals gives neighbours
            ' identical shared points. Points 2 and 3 are rounded only when more than one point is
            ' used.
            If iTypkennung > 1 Then
                poix(2) = ALLG_Runden(poix(2), 3)
                poiy(2) = ALLG_Runden(poiy(2), 3)

                poix(3) = ALLG_Runden(poix(3), 3)
                poiy(3) = ALLG_Runden(poiy(3), 3)

            End If

            Select Case iTypkennung
                'erfz17A
                Case 0
                    ' No usable intersection: error 205 is recorded and the method returns. Pairs
                    ' handled earlier keep their new coordinates.
                    ALLG_FEHL_aufnehmen(2, 400, 0, "", 205, False)
                    csFehlerzeile = iFehlerzeileAlt
                    Exit Sub

                Case 1
                    'Schnittpunkt liegt auf vorheriger regulärer Bildachse
                    BS0zwbld(idb).luft.ex = poix(1)
                    BS0zwbld(idb).luft.ey = poiy(1)
                    BS0zwbld(bnext).luft.ax = poix(1)
                    BS0zwbld(bnext).luft.ay = poiy(1)

                Case 2
                    'Schnittpunkt liegt auf vorheriger regulärer Bildachse
                    If eckentab(idb).anz > 2 Then
                        ALLG_FEHL_aufnehmen(2, 400, 0, "", 205, False)
                        csFehlerzeile = iFehlerzeileAlt
                        Exit Sub
                    End If


                    BS0zwbld(idb).luft.ex = poix(1)
                    BS0zwbld(idb).luft.ey = poiy(1)
                    ' BS0zzwbld + 1 is the index MBLU_einfuegenSeite is about to assign. idb's
                    ' successor and bnext's predecessor therefore point at the connector before it
                    ' is appended.
                    BS0zwbld(idb).wptr = BS0zzwbld + 1
                    BS0zwbld(bnext).luft.ax = poix(2)
                    BS0zwbld(bnext).luft.ay = poiy(2)
                    BS0zwbld(bnext).zptr = BS0zzwbld + 1

                    ' The corner direction depends on the uppercased typ pair; typ "l" followed by
                    ' "i" gives "LI". That case uses the straight segment's end and the
                    ' successor's arc centre, while "II" uses the two intersection points.
                    Select Case Text.StringTools.UCase(BSurbld(idb).typ.ToString() + BSurbld(bnext).typ.ToString())

                        'erfz17B bei L-A  ERfz69 keines
                        Case "LI", "LA"
                            peEckDatenfeld =
                                Richtung(BSurbld(idb).aussen.ex, BSurbld(idb).aussen.ey, BSbogen(BSurbld(bnext).ptr).mpx,
                                         BSbogen(BSurbld(bnext).ptr).mpy, 0)

                            'erfz17C bei A_L ERfz6a0 keines
                        Case "IL", "AL"
                            peEckDatenfeld =
                                Richtung(BSbogen(BSurbld(idb).ptr).mpx, BSbogen(BSurbld(idb).ptr).mpy, BSurbld(bnext).aussen.ax,
                                         BSurbld(bnext).aussen.ay, 0)


                        Case "II"
                            'erfz17D
                            peEckDatenfeld = Richtung(poix(1), poiy(1), poix(2), poiy(2), 0)

                            'erfz17E bei 0_a ERfz6b0 Zw nach Zw
                        Case Else
                    End Select

                    ' Appends the straight connector from point 1 to point 2 between idb and
                    ' bnext; peEckDatenfeld becomes its kurs.
                    MBLU_einfuegenSeite(piDurchlauf, BS0zzwbld, BS0zwbld, BS0zrahmupd, BS0bldupd, "l", peEckDatenfeld,
                                        poix(1), poiy(1), poix(2), poiy(2), idb, bnext)

                Case 3
                    'Schnittpunkt liegt innerhalb regulärer Bildachse
                    'erfz17G
                    BS0zwbld(idb).luft.ex = poix(1)
                    BS0zwbld(idb).luft.ey = poiy(1)
                    ' Three points form a triangle: idb ends at point 1 and bnext starts at point
                    ' 3. With 4 segments, connector 5 runs p1 to p2 and connector 6 runs p2 to p3,
                    ' so idb.wptr = 5 and bnext.zptr = 6.
                    BS0zwbld(idb).wptr = BS0zzwbld + 1
                    BS0zwbld(bnext).luft.ax = poix(3)
                    BS0zwbld(bnext).luft.ay = poiy(3)
                    BS0zwbld(bnext).zptr = BS0zzwbld + 2

                    'Dreieck einfügen
                    peEckDatenfeld = Richtung(poix(1), poiy(1), poix(2), poiy(2), 0)
                    ' First connector: predecessor idb, successor BS0zzwbld + 2. The expression is
                    ' evaluated before the call, so it is the second connector's index.
                    MBLU_einfuegenSeite(piDurchlauf,
                                        BS0zzwbld,
                                        BS0zwbld,
                                        BS0zrahmupd,
                                        BS0bldupd,
                                        "l",
                                        peEckDatenfeld,
                                        poix(1),
                                        poiy(1),
                                        poix(2),
                                        poiy(2),
                                        idb,
                                        BS0zzwbld + 2)
                    '2ten Teil: bnext und Dreieck
                    peEckDatenfeld = Richtung(poix(2), poiy(2), poix(3), poiy(3), 0)
                    ' Second connector: the parentheses pass a copy of BS0zzwbld as piZptr.
                    ' MBLU_einfuegenSeite increments its ByRef BS0zzwbld first; without the copy,
                    ' piZptr would alias the count and the connector would point at itself instead
                    ' of at the first connector.
                    MBLU_einfuegenSeite(piDurchlauf,
                                        BS0zzwbld,
                                        BS0zwbld,
                                        BS0zrahmupd,
                                        BS0bldupd,
                                        "l",
                                        peEckDatenfeld,
                                        poix(2),
                                        poiy(2),
                                        poix(3),
                                        poiy(3),
                                        (BS0zzwbld),
                                        bnext)
            End Select

        Next
        'erfz43 Bogen zeiger
        For idb = 1 To BS0zzwbld
            ' Only non-straight segments get a new BSbogen entry. Connectors are typ "l", so ewbld
            ' and BSurbld are indexed only up to the original segment count.
            If Not BS0zwbld(idb).typ = "l" Then
                iwinkel = 0
                ' BOG_zeigerholen supplies a fresh arc index. Centre, vorrang and kz are copied,
                ' so the base arc entry itself is not modified.
                iNext = BOG_zeigerholen(iwinkel)

                BS0zwbld(idb).ptr = iNext
                BSbogen(iNext).mpx = BSbogen(BSurbld(idb).ptr).mpx
                BSbogen(iNext).mpy = BSbogen(BSurbld(idb).ptr).mpy
                BSbogen(iNext).vorrang = BSbogen(BSurbld(idb).ptr).vorrang

                'Aufdopplung auf Radius
                BSbogen(iNext).kz = BSbogen(BSurbld(idb).ptr).kz
                ' Typ "a" enlarges the radius by the offset and other arcs reduce it; base radius
                ' 500 with ewbld 80 gives 580 or 420.
                If BS0zwbld(idb).typ = "a" Then

                    BSbogen(iNext).radius = BSbogen(BSurbld(idb).ptr).radius + ewbld(idb)

                Else
                    BSbogen(iNext).radius = BSbogen(BSurbld(idb).ptr).radius - ewbld(idb)
                End If
                ' A nonzero achsmass keeps the base radius. MBLU_blendrahmen zeroes achsmass
                ' around this call in pass 1, so when called from there this applies only in pass
                ' 2.
                If Not CSaftmerk.achsmass = 0 Then
                    BSbogen(iNext).radius = BSbogen(BSurbld(idb).ptr).radius
                End If

            End If
        Next

        csFehlerzeile = iFehlerzeileAlt

    End Sub

    ''' <summary>
    ''' Runs the whole frame build for one pass in a fixed order, each step relying on the tables
    ''' the previous one left. It ends with BS0zwbld(...).aussen holding the final offset
    ''' coordinates and BSurbld extended by the inserted connectors.
    ''' </summary>
    Public Sub MBLU_blendrahmen(ByRef piDurchlauf As Short,
                                ByRef BS0z As Types.Tzaehler,
                                ByRef BS0zwbld() As Types.Tzwblendrahmen,
                                ByRef BS0aufdf() As Short,
                                ByRef BS0aufd() As Types.Taufdopplung,
                                ByRef BS0bldupd() As Types.Trahmenupdate)

        'erfz15
        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        Dim iIdx As Short
        Dim siAchsmass As Short

        csFehlerzeile = 6082010

        'wenn Berechnung nochmal: neue Überzählige BS0zwbld löschen   ect
        MBLU_initZwbld(piDurchlauf, BS0z, BS0zwbld, BS0bldupd, BS0aufdf, BS0aufd)

        'von den Urbldilder  BSurbld die Aufdopplugen abweichend abziehen
        'Achsmaß gesetzt wenn zeichnungsmaß = 1
        MBLU_abzugUrbld(piDurchlauf, BS0z, BS0zwbld, BS0aufd, BS0bldupd)

        ' MBLU_initZwbld and MBLU_abzugUrbld have already run above. Pass 1 hides achsmass from
        ' MBLU_berechnung so its arc radii are offset, and restores it right after the call.
        If piDurchlauf = 1 Then
            siAchsmass = CSaftmerk.achsmass
            CSaftmerk.achsmass = 0
        End If

        'Die regulären Bildachsen einfügen
        MBLU_berechnung(piDurchlauf, BS0z.zwbld, BS0zwbld, BS0z.rahmupd, BS0bldupd)

        'Achsmaß    zurücksetzten ansonsten Achsenvergleich ....
        If piDurchlauf = 1 Then
            CSaftmerk.achsmass = siAchsmass
        End If

        ' A pending error count stops the remaining steps, leaving BS0zwbld as MBLU_berechnung
        ' left it.
        If xiFehlanz > 0 Then
            csFehlerzeile = iFehlerzeileAlt
            Exit Sub
        End If

        '****************  Anfang Einfügen der weiteren Bildachsen *******************
        ' wenn nicht einfach Eingabe oder Zeichnungsmaß vorhanden!
        ' wenn keine einfache Berechnung

        'erfz18
        If Not CSaftmerk.bldr = 1 Or piDurchlauf = 2 Then
            ' Correction is skipped only for bldr = 1 in pass 1, the case MBLU_berechnung handles
            ' without intersections.
            MBLU_korrektur(piDurchlauf, BS0z.zwbld, BS0zwbld)
            If xiFehlanz > 0 Then
                csFehlerzeile = iFehlerzeileAlt
                Exit Sub
            End If
        End If

        '****************  Ende Einfügen der weiteren Liniensegmente  *******************
        For iIdx = 1 To BS0z.zwbld
            ' Arc entries referenced by the table are marked "F", as MBLU_initZwbld does with the
            ' old pointers before a rebuild.
            If (BS0zwbld(iIdx).ptr > 0) Then
                BSbogen(BS0zwbld(iIdx).ptr).kz = "F"
            End If
            ' aussen receives a Clone of the final luft of every segment, connectors included.
            BS0zwbld(iIdx).aussen = BS0zwbld(iIdx).luft.Clone()
        Next iIdx

        'Kurswerte updaten (ergänzungen)
        MBLU_updateUrbld(BS0z.zwbld, BS0zwbld)

        'restlichen Zerlegungsdaten füllen,
        'zum Beispiel Rahmenziger, Änderungsursache, Position Nullzahlsegment, usw.

        MBLU_ZWrestdaten(piDurchlauf, BS0z.zwbld, BS0zwbld)


        csFehlerzeile = iFehlerzeileAlt
    End Sub

    ''' <summary>
    ''' Returns the main-profile width for position psLage. Wood pass 1 reads an SSHblds width
    ''' column through iListe. Otherwise the first system profile entry with that yLage and yWas = 0
    ''' supplies its main profile's width. When nothing matches, or the match has iStdPtr = 0, the
    ''' function returns 0.
    ''' </summary>
    Public Function MBLU_breiteausSTD(ByRef piDurchlauf As Short, ByRef psLage As String) As Single

        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        Dim iRbd As Short
        Dim iEvsys As Short
        Dim BSiRS As Short
        Dim iListe(4) As Short

        csFehlerzeile = 6082012

        iEvsys = Text.StringTools.Val(psLage)
        ' Maps position to column as 1→1, 2→3, 3→4, 4→2, so psLage "2" reads breite(3).
        iListe(1) = 1
        iListe(2) = 3
        iListe(3) = 4
        iListe(4) = 2

        'erfz (7)1
        If piDurchlauf = 1 And CSaftmerk.material.IsWoodOrWoodAluminum Then
            MBLU_breiteausSTD = SSHblds(SSHz.iIdxRsys).breite(iListe(iEvsys))
        Else
            BSiRS = SSKz.iIdxRsys
            ' In pass 2 with no coupled profile and bit 1 of BS2elemupd(1).iChByte set, that
            ' update's system pointer replaces the current system.
            If piDurchlauf = 2 AndAlso MBLU_KeineKopplung(piDurchlauf) AndAlso (BS2elemupd(1).iChByte And 1) > 0 Then
                BSiRS = BS2elemupd(1).iPtrSys
            End If

            ' The scan stops at the first entry matching the position, even when that entry has no
            ' profile pointer.
            For iRbd = SSKrsysv(BSiRS).iProfV To SSKrsysv(BSiRS).iProfB
                If SSKrsysp(iRbd).yLage = iEvsys And SSKrsysp(iRbd).yWas = 0 Then
                    If SSKrsysp(iRbd).iStdPtr > 0 Then
                        MBLU_breiteausSTD = SSKhp(SSKhpv(SSKrsysp(iRbd).iStdPtr).iPtrHP).eBreite
                    End If
                    csFehlerzeile = iFehlerzeileAlt
                    Exit Function
                End If
            Next
        End If
        csFehlerzeile = iFehlerzeileAlt
    End Function

    ''' <summary>
    ''' Appends one straight connector to BS0zwbld, linked to predecessor piZptr and successor
    ''' piWptr, with the given points as luft. It is then filled from master data like an ordinary
    ''' segment.
    ''' </summary>
    Public Sub MBLU_einfuegenSeite(ByRef piDurchlauf As Short,
                                   ByRef BS0zzwbld As Short,
                                   ByRef BS0zwbld() As Types.Tzwblendrahmen,
                                   ByRef BS0zrahmupd As Short,
                                   ByRef BS0bldupd() As Types.Trahmenupdate,
                                   ByRef psTyp As String,
                                   ByRef psKurs As String,
                                   ByRef peAX As Single,
                                   ByRef peAy As Single,
                                   ByRef peEx As Single,
                                   ByRef peEy As Single,
                                   ByRef piZptr As Short,
                                   ByRef piWptr As Short)

        'erfz52

        Dim iFehlerzeileAlt As Integer = csFehlerzeile

        csFehlerzeile = 6082014

        Dim ptKoord As New Types.echtkoord

        ptKoord.ax = peAX
        ptKoord.ay = peAy
        ptKoord.ex = peEx
        ptKoord.ey = peEy


        ' The count is incremented first, so the new segment's index is the updated BS0zzwbld.
        ' Callers pass copies where they need the old value (see case 3 in MBLU_berechnung).
        BS0zzwbld = BS0zzwbld + 1
        ReDim Preserve BS0zwbld(BS0zzwbld)
        Utility.Initialize(BS0zwbld)

        BS0zwbld(BS0zzwbld).kurs = Richtung(peAX, peAy, peEx, peEy, 0)
        BS0zwbld(BS0zzwbld).typ = Text.StringTools.GetChar(psTyp)
        ' The course written from Richtung on the line above is replaced here by the caller's
        ' psKurs.
        BS0zwbld(BS0zzwbld).kurs = Text.StringTools.GetChar(psKurs)
        ' Sets bit kiStandard (32) in kz. MBLU_updateUrbld selects connectors by this bit, and
        ' MBLU_korrektur skips them.
        ALLG_SetzeBit(BS0zwbld(BS0zzwbld).kz, kiStandard, 1)
        BS0zwbld(BS0zzwbld).luft = ptKoord.Clone()
        BS0zwbld(BS0zzwbld).zptr = piZptr
        BS0zwbld(BS0zzwbld).wptr = piWptr

        'Zwischenbl Stammdaten ausfüllen
        MBLU_ZWdatenausSTD(ptKoord, piDurchlauf, BS0zzwbld, BS0zwbld, BS0zrahmupd, BS0bldupd)

        ' Except with bldr = 4, the width filled by MBLU_ZWdatenausSTD is reset to Nothing, i.e.
        ' 0.
        If Not CSaftmerk.bldr = 4 Then
            BS0zwbld(BS0zzwbld).breite = Nothing
        End If


        csFehlerzeile = iFehlerzeileAlt


    End Sub

    ''' <summary>
    ''' Returns the coupling value that MBLU_abzugUrbld deducts from each Aufdopplung. Wood pass 1
    ''' reads it through SSHaufd/SSHaufdi; every other case goes through the main profile's first
    ''' fold code in SSKhpfakz. piStdPtr must index the table of the branch taken.
    ''' </summary>
    Public Function MBLU_ekopplAufd(ByRef piDurchlauf As Short,
                                    ByRef piStdPtr As Short) As Single

        Dim iFehlerzeileAlt As Integer = csFehlerzeile

        csFehlerzeile = 6082016


        'erfz26
        If piDurchlauf = 1 And CSaftmerk.material.IsWoodOrWoodAluminum Then
            MBLU_ekopplAufd = SSHaufdi(SSHaufd(piStdPtr).iPtr).eKoppl

        Else
            MBLU_ekopplAufd = SSKhpfakz(SSKhp(SSKhpv(piStdPtr).iPtrHP).iPtrFalzKz(1)).eKpEkoppl

        End If

        csFehlerzeile = iFehlerzeileAlt

    End Function

    ''' <summary>
    ''' For one segment, records each Aufdopplung entry (yWas &gt; 0) of the current system whose
    ''' yLage equals the segment's position. Each is recorded through MBLU_aufdaufnehmen with bit
    ''' value 32.
    ''' </summary>
    Public Sub MBLU_fuellenAufd(ByVal pbHolz As Boolean,
                                ByRef BS0zwbld() As Types.Tzwblendrahmen,
                                ByRef piZwNr As Short,
                                ByRef BS0zaufdf As Short,
                                ByRef BS0aufdf() As Short,
                                ByRef BS0zaufd As Short,
                                ByRef BS0aufd() As Types.Taufdopplung)

        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        Dim iPtr As Short
        Dim iEvsys As Short
        Dim profilinfo As Single
        Dim lage As String
        Dim ivpr1 As String
        Dim ivpr2 As String = String.Empty

        csFehlerzeile = 6082018


        'lage bestimmen
        lage = ALLG_BestimmeLageKunst(CStr(BS0zwbld(piZwNr).kurs), BSurbld(piZwNr).aussen, False)
        ' Val of the position string, e.g. "3" → 3, is compared with yLage.
        iEvsys = Text.StringTools.Val(lage)
        'erfz 34
        With SSKrsysv(SSKz.iIdxRsys)
            ' Walks the system's profile range iProfV..iProfB and adds one record per matching
            ' entry.
            For iPtr = .iProfV To .iProfB

                'Nur Aufdopplung
                If (SSKrsysp(iPtr).yLage = iEvsys And SSKrsysp(iPtr).yWas > 0) Then

                    If SSKrsysp(iPtr).iStdPtr > 0 Then
                        profilinfo = SSKhp(SSKhpv(SSKrsysp(iPtr).iStdPtr).iPtrHP).eBreite
                    End If

                    ' For positions "2" and "4" the two corner pointers are stored swapped.
                    If InStr("24", lage) > 0 Then
                        ivpr1 = Text.StringTools.Chr(SSKrsysp(iPtr).yEckPtr(2))
                        ivpr2 = Text.StringTools.Chr(SSKrsysp(iPtr).yEckPtr(1))
                    Else
                        ivpr1 = Text.StringTools.Chr(SSKrsysp(iPtr).yEckPtr(1))
                        ivpr2 = Text.StringTools.Chr(SSKrsysp(iPtr).yEckPtr(2))
                    End If

                    ' Each match is stored with the entry's profile pointer and the width of its
                    ' main profile.
                    MBLU_aufdaufnehmen(pbHolz, 32, piZwNr, SSKrsysp(iPtr).iStdPtr, profilinfo, ivpr1,
                                       ivpr2, BS0zaufdf,
                                       BS0aufdf, BS0zaufd, BS0aufd)

                End If
            Next iPtr
        End With

        csFehlerzeile = iFehlerzeileAlt

    End Sub


    ''' <summary>
    ''' Rebuilds BS0zwbld from BSurbld and fills each segment from master data. It then decides
    ''' which Aufdopplung sources are added: system entries for old positions (MBLU_fuellenAufd),
    ''' for new positions (MBLU_fuellenAufdNeu), and the general standard data (MBLU_StandardAufd).
    ''' It must run before MBLU_abzugUrbld and MBLU_berechnung, which index BS0zwbld by base segment
    ''' number.
    ''' </summary>
    Public Sub MBLU_initZwbld(ByRef piDurchlauf As Short,
                              ByRef BS0z As Types.Tzaehler,
                              ByRef BS0zwbld() As Types.Tzwblendrahmen,
                              ByRef BS0bldupd() As Types.Trahmenupdate,
                              ByRef BS0aufdf() As Short,
                              ByRef BS0aufd() As Types.Taufdopplung)

        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        Dim idb As Short
        Dim bPruefung As Boolean
        Dim buweh As Boolean
        Dim buw33 As Short


        csFehlerzeile = 6082020

        Dim h1 As String = String.Empty
        Dim aufdgueltig(2) As String

        Utility.Initialize(aufdgueltig, String.Empty)


        'Bestimme, ob Aufdopplung normaler Bildachse automatisch angerechnet werden muss
        '#####################################################################################################
        '#####################################################################################################
        If piDurchlauf = 1 AndAlso CSaftmerk.material.IsAluminumOrPlasticsOrAluPlus Then
            ' buweh is False for pass 2 and for pass 1 with aluminium, plastics or AluPlus, and
            ' True otherwise. Both system-based fills below require False, so they always receive
            ' pbHolz = False.
            buweh = False
        ElseIf piDurchlauf = 2 Then
            buweh = False
        Else
            buweh = True
        End If
        '#####################################################################################################
        '#####################################################################################################

        'bestimme, ob aufdopplungen schon aufgenommen wurden
        '#####################################################################################################
        '#nur im Aufmaß bei altem Auftrag, keine neuen Positionen ersatz      ##################################
        bPruefung = (BS0z.aufdf = 0)

        'Abzugswerte löschen damit nur Einmal aufgenommen werden, keine reine Schnittpunktberechnung
        '#####################################################################################################

        If BS0z.zwbld > 0 Then

            ' Before the rebuild, the old table's arc entries (ptr and lptr) are marked "F".
            For idb = 1 To BS0z.zwbld
                If BS0zwbld(idb).ptr > 0 Then BSbogen(BS0zwbld(idb).ptr).kz = "F"
                If BS0zwbld(idb).lptr > 0 Then BSbogen(BS0zwbld(idb).lptr).kz = "F"
            Next
        End If

        'Neu füllen vorhandenne ZW       ###################################################################
        BS0z.zwbld = BSzurbld
        ' Recreates the table with one entry per base segment, dropping connectors from an earlier
        ' run; MBLU_berechnung inserts them again.
        ReDim BS0zwbld(BS0z.zwbld)
        Utility.Initialize(BS0zwbld)

        'Verwendung in MBLU_fuellenAufdNeu
        aufdgueltig(1) = "l1,l3,l5,l7" 'vorne
        ' Round 1 accepts straight segments with courses 1, 3, 5, 7, and round 2 those with 2, 4,
        ' 6, 0. The two lists share no key.
        aufdgueltig(2) = "l2,l4,l6,l0" 'hinten

        'Standardzeitpunkt wählen damit Aufdopplungen nach Lage übernommen werden
        'Jede sichtbare Achsrichtung entspricht pro Lage einm ZW 

        'Bestimme, ob Aufdopplung normaler Bildachse automatisch angerechnet werden muss
        'oder unter Sondermaß aufgenommen ist
        '########################################################
        '########################################################

        If gbStandardAufdEinlAufSchraeg Then
            ' With gbStandardAufdEinlAufSchraeg both rounds run; otherwise only round 1 runs.
            buw33 = 2
        Else
            buw33 = 1
        End If


        ' Each round again copies links, typ and kurs and calls MBLU_ZWdatenausSTD for every
        ' segment; only the aufdgueltig(zaehl) filter differs between rounds.
        For zaehl As Short = 1 To buw33

            For idb = 1 To BS0z.zwbld

                BS0zwbld(idb).wptr = BSurbld(idb).wptr
                BS0zwbld(idb).zptr = BSurbld(idb).zptr

                BS0zwbld(idb).typ = BSurbld(idb).typ

                BS0zwbld(idb).kurs = BSurbld(idb).kurs

                h1 = BS0zwbld(idb).typ.ToString() + BS0zwbld(idb).kurs.ToString()
                MBLU_ZWdatenausSTD(BSurbld(idb).aussen, piDurchlauf, idb, BS0zwbld, BS0z.rahmupd, BS0bldupd)


                ' System entries are added here only when the position is neither new nor newly
                ' typed, bAufdAusStdNachReihenfolge is off, the calculation switch is on and buweh
                ' is False.
                If gtDaten67.bNeuePosition = False _
                        AndAlso gtDaten67.bNeueTypPosition = False _
                        AndAlso gtDaten67.bAufdAusStdNachReihenfolge = False _
                        AndAlso gtSchalter.bBerechnungAufdopplungOk = True _
                        AndAlso buweh = False Then 'bei alter Eingabe


                    ' bPruefung was evaluated once before the loop (no list entries yet), so
                    ' records added in round 1 do not block round 2.
                    If bPruefung Then
                        ' h1 is typ & kurs: "l3" is found in round 1's list, while "a3" is found
                        ' in neither.
                        If InStr(aufdgueltig(zaehl), h1) > 0 Then
                            gbAlteStammdatenAufdopplungen = True
                            MBLU_fuellenAufd(buweh, BS0zwbld, idb, BS0z.aufdf, BS0aufdf, BS0z.AUFD, BS0aufd)
                        End If
                    End If

                End If

            Next idb
        Next


        If gtDaten67.bNeuePosition = True _
            OrElse gtDaten67.bNeueTypPosition = True _
            OrElse gtDaten67.bAufdAusStdNachReihenfolge = True Then

            ' New positions use MBLU_fuellenAufdNeu, which walks all segments itself, under the
            ' same buweh and bPruefung conditions.
            If gtSchalter.bBerechnungAufdopplungOk AndAlso buweh = False And bPruefung = True Then
                'Nur Aufdopplungen bei einfacher Bildachse - Standard

                MBLU_fuellenAufdNeu(buweh, buw33, aufdgueltig, BS0z, BS0zwbld, BS0aufdf, BS0aufd)
            End If
        End If

        ' And binds tighter than Or. After the switch check, the test reads: (gstatus bit 1 clear
        ' And merkmal2 bit piDurchlauf clear And bPruefung) Or merkmal6 bit piDurchlauf set Or
        ' merkmal8 bit 1 set Or (bTypFenster And bPruefung And merkmal9 bit 16 clear). piDurchlauf
        ' doubles as the bit value, so pass 1 tests 1 and pass 2 tests 2.
        If gtSchalter.bBerechnungAufdopplungOk AndAlso ((Asc_C(CSaftmerk.gstatus) And 1) = 0 And (Asc_C(CSaftmerk.merkmal2) And piDurchlauf) = 0 And bPruefung Or (Asc_C(CSaftmerk.merkmal6) And piDurchlauf) = piDurchlauf Or (Asc_C(CSaftmerk.merkmal8) And 1) = 1 Or gtSpezDat.bTypFenster And bPruefung And (Asc_C(CSaftmerk.merkmal9) And 16) = 0) Then

            ' Parsed as (WoodAluminum And pass 2) Or Not WoodAluminum. For wood-aluminium,
            ' merkmal8 bit 1 stays set after pass 1, so it can trigger the standard fill again in
            ' pass 2.
            If CSaftmerk.material.IsWoodAluminum And piDurchlauf = 2 Or Not CSaftmerk.material.IsWoodAluminum Then
                ALLG_SetzeBit(CSaftmerk.merkmal8, 1, 0)
            End If

            ' This pass's merkmal6 bit is set to 0 before the fill. MBLU_StandardAufd sets
            ' merkmal9 bit 16 when it finds a profile, which disables the last Or term next time.
            ALLG_SetzeBit(CSaftmerk.merkmal6, piDurchlauf, 0)
            MBLU_StandardAufd(piDurchlauf, BS0z, BS0zwbld, BS0aufdf, BS0aufd)
        End If
        ' The merkmal2 bit of this pass is set to 0 whether or not the fill ran.
        ALLG_SetzeBit(CSaftmerk.merkmal2, piDurchlauf, 0)

        csFehlerzeile = iFehlerzeileAlt

    End Sub



    ''' <summary>
    ''' Repairs segments whose offset line came out reversed against the base outline: the segment
    ''' is marked, and its predecessor and successor are intersected directly. After each repair the
    ''' scan restarts from segment 1, and it ends once a full scan finds no reversal. A failed
    ''' repair restores the entry snapshot in pass 2, or records error 206 in pass 1. A single
    ''' segment is left as is.
    ''' </summary>
    Public Sub MBLU_korrektur(ByVal piDurchlauf As Short,
                              ByRef BS0zzwbld As Short,
                              ByRef BS0zwbld() As Types.Tzwblendrahmen)

        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        Dim idb As Short
        Dim updat As Boolean
        Dim bzwnext As Short
        Dim bzwvor As Short
        Dim idx As Short
        Dim iTypKennung As Short
        Dim vorbl(2) As Short
        Dim poix(3) As Single
        Dim poiy(3) As Single
        Dim eckentabhilf() As Types.Tzwblendrahmen


        csFehlerzeile = 6082022

        'erfz 18
        If BS0zzwbld = 1 Then ' lohnt nicht einfache Eingabe
            csFehlerzeile = iFehlerzeileAlt
            Exit Sub
        End If

        ' Snapshot of the table before any change; a failed repair in pass 2 restores it.
        eckentabhilf = AllgClassCopy(BS0zwbld)
        Do
            ' A successful repair sets updat to False, which makes the Do loop scan again.
            updat = True
            'vorbl Startblock auf orgurb positioneieren
            For idb = 1 To BS0zzwbld
                ' Mask 40 = 32 + 8, so connectors (bit 32) and segments with bit 8 are never
                ' checked.
                If (Asc_C(BS0zwbld(idb).kz) And 40) = 0 Then

                    ' Richtungumgekehrt compares the base outline BSurbld(idb).aussen with the
                    ' offset luft. A reversal causes the segment to be bridged.
                    If Richtungumgekehrt(BSurbld(idb).aussen, BS0zwbld(idb).luft, 1) Then
                        updat = False
                        ALLG_SetzeBit(BS0zwbld(idb).kz, 15, 1)
                        bzwnext = Nachfolgerzwbld(idb, 8, BS0zwbld)
                        bzwvor = Vorgaengerzwbld(idb, 8, BS0zwbld)

                        ' The neighbours, found through Nachfolgerzwbld and Vorgaengerzwbld with
                        ' bit value 8, are intersected on their current luft with zero offset.
                        iTypKennung = Verschiebungsschnitt(" ", BS0zwbld(bzwvor).typ, BS0zwbld(bzwvor).kurs,
                                                           BS0zwbld(bzwvor).luft, BS0zwbld(bzwvor).ptr,
                                                           0, BS0zwbld(bzwnext).typ, BS0zwbld(bzwnext).kurs,
                                                           BS0zwbld(bzwnext).luft, BS0zwbld(bzwnext).ptr,
                                                           0, 0,
                                                           poix, poiy, idx, vorbl)

                        ' With one point, the predecessor ends and the successor starts there, and
                        ' Exit For restarts the scan on the new geometry.
                        If iTypKennung = 1 Then
                            BS0zwbld(bzwvor).luft.ex = poix(1)
                            BS0zwbld(bzwvor).luft.ey = poiy(1)
                            BS0zwbld(bzwnext).luft.ax = poix(1)
                            BS0zwbld(bzwnext).luft.ay = poiy(1)
                            Exit For
                        Else
                            ' Any other result ends the correction. Pass 2 reverts silently to the
                            ' snapshot; pass 1 records error 206 and keeps the modified table.
                            If piDurchlauf = 2 Then
                                BS0zwbld = AllgClassCopy(eckentabhilf)
                            Else
                                ALLG_FEHL_aufnehmen(2, 400, 0, "", 206, False)
                            End If
                            csFehlerzeile = iFehlerzeileAlt
                            Exit Sub
                        End If
                    End If
                End If
            Next

        Loop While updat = False

        csFehlerzeile = iFehlerzeileAlt

    End Sub

    ''' <summary>
    ''' Returns the profile pointer for position psLage, the counterpart of MBLU_breiteausSTD. Wood
    ''' pass 1 reads the SSHblds qptr column through iListe. Otherwise it returns iStdPtr of the
    ''' first system entry with that yLage and yWas = 0, or 0 when none matches.
    ''' </summary>
    Public Function MBLU_profnrausSTD(ByRef piDurchlauf As Short, ByRef psLage As String) As Short

        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        Dim iRbd As Short
        Dim iEvsys As Short
        Dim BSiRS As Short
        Dim iListe(4) As Short

        csFehlerzeile = 6082024

        iEvsys = Text.StringTools.Val(psLage)
        iListe(1) = 1
        iListe(2) = 3
        iListe(3) = 4
        iListe(4) = 2

        'erfz41
        If piDurchlauf = 1 And CSaftmerk.material.IsWoodOrWoodAluminum Then
            ' Same remapping as MBLU_breiteausSTD, so psLage "3" reads qptr(4).
            MBLU_profnrausSTD = SSHblds(SSHz.iIdxRsys).qptr(iListe(iEvsys))
        Else
            BSiRS = SSKz.iIdxRsys
            If piDurchlauf = 2 AndAlso MBLU_KeineKopplung(piDurchlauf) AndAlso (BS2elemupd(1).iChByte And 1) > 0 Then
                BSiRS = BS2elemupd(1).iPtrSys
            End If

            For iRbd = SSKrsysv(BSiRS).iProfV To SSKrsysv(BSiRS).iProfB
                If SSKrsysp(iRbd).yLage = iEvsys And SSKrsysp(iRbd).yWas = 0 Then
                    MBLU_profnrausSTD = SSKrsysp(iRbd).iStdPtr
                    csFehlerzeile = iFehlerzeileAlt
                    Exit Function
                End If
            Next
        End If
        csFehlerzeile = iFehlerzeileAlt

    End Function

    ''' <summary>
    ''' Adds the general standard Aufdopplungen stored in the order's "GD" record. Each round holds
    ''' up to 16 entries, each with a width, side code, profile name and, for non-wood, two corner
    ''' connection codes. Each resolved entry is attached to the segments whose key matches its
    ''' side, through MBLU_aufdaufnehmen with bit value 0. xbLesenPos is forced True meanwhile and
    ''' restored at the end.
    ''' </summary>
    Public Sub MBLU_StandardAufd(ByRef piDurchlauf As Short,
                                 ByRef BS0z As Types.Tzaehler,
                                 ByRef BS0zwbld() As Types.Tzwblendrahmen,
                                 ByRef BS0aufdf() As Short,
                                 ByRef BS0aufd() As Types.Taufdopplung)

        Dim iFehlerzeileAlt As Integer = csFehlerzeile

        csFehlerzeile = 6082026

        Dim iz As Short
        Dim idb As Short
        Dim zaehl As Short
        Dim idatei As Short
        Dim aufdopp As Short
        Dim irec As Integer
        Dim iGroesse As Integer
        Dim iPtr As Short
        Dim lage As Short
        Dim ivorder As Short
        Dim bXbLesenPos As Boolean
        Dim bSonderbld As Boolean
        Dim profilinfo As Single
        Dim paufdgd(1) As Types.UMPosGrunddaten

        Utility.Initialize(paufdgd)

        Dim Buffer As String = String.Empty
        Dim BSiaufdx As String = String.Empty
        Dim BSiaufdy As String = String.Empty
        Dim HVorbelegungAufdVB As String = String.Empty
        Dim HAufdBasisEckD As String = String.Empty
        Dim hAufdEs As String = String.Empty

        Dim aufdgueltig(2) As String

        Utility.Initialize(aufdgueltig, String.Empty)
        Dim bufferbyte(1) As Byte

        'Standardwerte abholen
        '#######################################################################################################
        'wenn nicht offen, Auftragsdatei öffnen
        If Not CSoffen(5) Then
            ' The order file is opened on demand; if it still is not open, nothing is added.
            PGM_OeffneAuftragsdatei(False)
            If Not CSoffen(5) Then
                csFehlerzeile = iFehlerzeileAlt
                Exit Sub
            End If
        End If

        ' Reads the "GD" record into bufferbyte; a nonzero idatei ends the method without changes.
        PGM_BinaerBelegGet("GD", False, 0, idatei, irec, bufferbyte, True)
        If idatei <> 0 Then
            csFehlerzeile = iFehlerzeileAlt
            Exit Sub
        End If
        'Struktur mit daten füllen
        iGroesse = paufdgd(1).SizeOf()
        Dim allgdatenbyte(iGroesse) As Byte
        ' The structure begins 24 bytes into the buffer. iGroesse bytes are copied and
        ' deserialised into paufdgd(1).
        System.Buffer.BlockCopy(bufferbyte, 24, allgdatenbyte, 0, iGroesse)
        paufdgd(1).Deserialize(allgdatenbyte)

        '#######################################################################################################

        If piDurchlauf = 1 And CSaftmerk.material.IsWoodOrWoodAluminum Then
            ' Pass 1 with wood materials uses the record's Holz fields; everything else uses the
            ' Kunst fields.
            bSonderbld = True
        End If

        bXbLesenPos = xbLesenPos
        ' Saved here and restored after both loops; the early returns above happen before it is
        ' changed.
        xbLesenPos = True


        If gbStandardAufdEinlAufSchraeg = True Then
            ' Two rounds use the two aufdgueltig lists, as in MBLU_initZwbld.
            aufdopp = 2 'Für Schrägfenster: Standard Aufdopplung Vorne sowie Hinten
        Else
            aufdopp = 1
        End If     'V/H


        aufdgueltig(1) = "l1,l3,l5,l7" 'vorne
        aufdgueltig(2) = "l2,l4,l6,l0" 'hinten


        For zaehl = 1 To aufdopp

            For iz = 1 To 16

                Dim bSeitentauschen As Boolean
                bSeitentauschen = False

                If bSonderbld Then
                    profilinfo = ByteBuffer.ToSingle(paufdgd(1).eHolzAufdBr(iz - 1).y)
                Else
                    profilinfo = ByteBuffer.ToSingle(paufdgd(1).eKunstAufdBr(iz - 1).y)
                End If

                ' The first entry with width 0 ends the round, and later entries are ignored.
                If profilinfo = 0 Then Exit For

                If bSonderbld Then
                    lage = ByteBuffer.ToInt16(paufdgd(1).iHolzAufdLage(iz - 1).y)
                Else
                    lage = ByteBuffer.ToInt16(paufdgd(1).iKunstAufdLage(iz - 1).y)
                End If

                ' Side code to segment key: 0→"l3", 1→"l7", 2→"l1", 3→"l5". Codes 1 and 3 also
                ' exchange the two corner connections below.
                Select Case (lage)
                    Case 0 : Buffer = "l3"
                    Case 1 : Buffer = "l7" : bSeitentauschen = True
                    Case 2 : Buffer = "l1"
                    Case 3 : Buffer = "l5" : bSeitentauschen = True

                End Select

                'erfz33
                'erfz34
                If bSonderbld Then
                    ALLG_ByteInString(BSiaufdy, 0, 0, paufdgd(1).sHolzAufdProf(iz - 1).y)
                    ' Wood resolves the profile name with STDH_Querschnitt and reads no corner
                    ' connection codes.
                    iPtr = STDH_Querschnitt(11, BSiaufdy, 0, 0)
                Else

                    ALLG_ByteInString(BSiaufdy, 0, 0, paufdgd(1).sKunstAufdProf(iz - 1).y)
                    BSiaufdx = ""
                    ' For AluPlus, a profile variant is looked up first and passed to
                    ' STDK_Hauptprofil; other materials pass an empty variant.
                    If CSaftmerk.material.IsAluPlus Then
                        'erfz34A
                        'erfz34b
                        iPtr = STDK_GrdAufdVariante(Trim(BSiaufdy))

                        If iPtr > 0 Then BSiaufdx = SSAgrdaufdvar(iPtr).sProfVariante
                    End If

                    iPtr = STDK_Hauptprofil(Trim(BSiaufdy),
                                            True,
                                            BSiaufdx)

                    ALLG_ByteInString(HAufdBasisEckD, 0, 0, paufdgd(1).sKunstAufdVerbLU(iz - 1).y)

                    HAufdBasisEckD = Left(HAufdBasisEckD, 2)

                    ' Only the first two characters count. Two blanks mean no code, and the
                    ' default corner pointer SSKvorbeleg(1).yEckPtr(5) is used; otherwise
                    ' STDK_Eckverb resolves the code with "/--" appended.
                    If HAufdBasisEckD = "  " Then

                        HVorbelegungAufdVB = Text.StringTools.Chr(SSKvorbeleg(1).yEckPtr(5))
                    Else
                        HVorbelegungAufdVB = Text.StringTools.Chr(STDK_Eckverb(False, HAufdBasisEckD & "/--"))

                    End If

                    ALLG_ByteInString(HAufdBasisEckD, 0, 0, paufdgd(1).sKunstAufdVerbRO(iz - 1).y)

                    HAufdBasisEckD = Left(HAufdBasisEckD, 2)
                    If HAufdBasisEckD = "  " Then
                        hAufdEs = Text.StringTools.Chr(SSKvorbeleg(1).yEckPtr(5)) 'rechnth = linksvb 
                    Else
                        hAufdEs = Text.StringTools.Chr(STDK_Eckverb(False, HAufdBasisEckD & "/--"))
                    End If
                    If bSeitentauschen Then Swap(HVorbelegungAufdVB, hAufdEs)
                End If

                If iPtr > 0 Then

                    ivorder = 0
                    ' A resolved profile sets merkmal9 bit 16, which MBLU_initZwbld tests before a
                    ' later standard fill.
                    ALLG_SetzeBit(CSaftmerk.merkmal9, 16, 1)

                    'kein Glasrahmen
                    'aufgenommen wird immer mit Originalseite
                    For idb = 1 To BS0z.zwbld
                        ' Only segments whose typ & kurs appears in the round's list are
                        ' considered.
                        If InStr(aufdgueltig(zaehl), (BS0zwbld(idb).typ.ToString + BS0zwbld(idb).kurs.ToString())) > 0 Then

                            If zaehl = 1 Then

                                BSiaufdx = BS0zwbld(idb).kurs
                            Else
                                ' Round 1 matches on kurs directly. Round 2 matches on the
                                ' position from ALLG_BestimmeLageKunst, called with its third
                                ' argument True.
                                BSiaufdx = ALLG_BestimmeLageKunst(BS0zwbld(idb).kurs, BSurbld(idb).aussen, True)
                            End If

                            ' Example: side code 2 gives "l1", and a segment with typ "l" and kurs
                            ' "1" receives the Aufdopplung.
                            If (BS0zwbld(idb).typ.ToString + BSiaufdx) = Buffer Then

                                ' ivorder is 0, so kz becomes the character with code 0. Bit 8 is
                                ' clear, so MBLU_abzugUrbld counts these records.
                                MBLU_aufdaufnehmen(bSonderbld, ivorder, idb, iPtr, profilinfo, HVorbelegungAufdVB,
                                     hAufdEs, BS0z.aufdf, BS0aufdf, BS0z.AUFD, BS0aufd)

                            End If
                        End If
                    Next
                ElseIf xiProgramm = 1 Then
                    ' When the profile cannot be resolved and xiProgramm = 1, pending messages are
                    ' removed and the error count is reset to 0.
                    If xiFehlanz > 0 Then
                        xiFehlanz = 0
                        ALLG_FEHL_Direktmeldungloeschen(-1)
                    End If
                End If
            Next

        Next
        'erfz33
        xbLesenPos = bXbLesenPos

        csFehlerzeile = iFehlerzeileAlt

    End Sub

    ''' <summary>
    ''' Appends to BSurbld every connector marked with kz bit 32, so base and working tables share
    ''' indexes for MBLU_ZWrestdaten. Each copy is spliced into the ring. Its outline starts at the
    ''' predecessor's end and runs a 100-unit step along its course.
    ''' </summary>
    Public Sub MBLU_updateUrbld(ByRef BS0zzwbld As Short,
                                ByRef BS0zwbld() As Types.Tzwblendrahmen)

        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        Dim BSier As Short
        Dim BSien As Short
        Dim ix0 As Single
        Dim iy0 As Single
        Dim iz As Short


        csFehlerzeile = 6082030


        For iz = 1 To BS0zzwbld

            If (Asc_C(BS0zwbld(iz).kz) And 32) = 32 Then


                BSzurbld = BSzurbld + 1
                ReDim Preserve BSurbld(BSzurbld)
                Utility.Initialize(BSurbld)
                BSurbld(BSzurbld).typ = BS0zwbld(iz).typ
                BSurbld(BSzurbld).kurs = BS0zwbld(iz).kurs
                BSurbld(BSzurbld).zptr = BS0zwbld(iz).zptr
                BSurbld(BSzurbld).wptr = BS0zwbld(iz).wptr
                BSien = BS0zwbld(iz).zptr
                BSier = BS0zwbld(iz).wptr

                ' The predecessor's wptr and the successor's zptr are redirected to the new index.
                BSurbld(BSien).wptr = BSzurbld
                BSurbld(BSier).zptr = BSzurbld

                'zweim für kurs 3 und kurs 5 abgefragt
                BSurbld(BSzurbld).aussen.ax = BSurbld(BSien).aussen.ex
                BSurbld(BSzurbld).aussen.ay = BSurbld(BSien).aussen.ey

                ' End point = start plus a step for the course: "1" (0,100), "3" (100,0), "5"
                ' (0,-100), "7" (-100,0). Courses "2"/"4" step +100 in x and "0"/"6" step -100,
                ' with y taken from the luft slope.
                Select Case BSurbld(BSzurbld).kurs

                    Case "1"c
                        ix0 = 0
                        iy0 = 100

                    Case "2"c, "4"c
                        ix0 = 100
                        ' Example: luft from (0,0) to (50,25) has slope 0.5, so course "2" gives
                        ' iy0 = 50 and an end at start + (100, 50).
                        iy0 = (BS0zwbld(iz).luft.ey - BS0zwbld(iz).luft.ay) /
                              (BS0zwbld(iz).luft.ex - BS0zwbld(iz).luft.ax) * ix0

                    Case "3"c
                        ix0 = 100
                        iy0 = 0

                    Case "5"c
                        ix0 = 0
                        iy0 = -100

                    Case "7"c
                        ix0 = -100
                        iy0 = 0

                    Case "0"c, "6"c
                        ix0 = -100
                        iy0 = (BS0zwbld(iz).luft.ey - BS0zwbld(iz).luft.ay) /
                              (BS0zwbld(iz).luft.ex - BS0zwbld(iz).luft.ax) * ix0

                End Select

                BSurbld(BSzurbld).aussen.ex = BSurbld(BSzurbld).aussen.ax + ix0

                BSurbld(BSzurbld).aussen.ey = BSurbld(BSzurbld).aussen.ay + iy0

                ' The copied connector has no arc.
                BSurbld(BSzurbld).ptr = 0
                'ende update

            End If

        Next

        csFehlerzeile = iFehlerzeileAlt

    End Sub


    ''' <summary>
    ''' Pass-1 width for segment piIdx with bldr = 4, returned negated (68 returns -68). It uses the
    ''' first BSidbp profile entry of the segment. A coupled profile reads the width of the coupling
    ''' system's first or last piece; otherwise the width belongs to internal type "P" or "R".
    ''' Rahmenaenderungensuchen may then replace the width. Without a profile entry the function
    ''' returns -breite(1).
    ''' </summary>
    Public Function MBLU_ZuordnungBreite4(ByRef piIdx As Short,
                                          ByRef BS0z As Types.Tzaehler,
                                          ByRef BS0bldupd() As Types.Trahmenupdate) As Single
        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        Dim pptr As Short
        Dim hpidx As Short
        Dim iAnzObLage As Short
        Dim iEvsys As Short
        Dim treff As Boolean
        Dim ibrobergefunden As Single
        Dim envrahmen As New Types.Datenausbldupdate
        Dim oblageprlage As String = String.Empty
        Dim interntyp As String = String.Empty
        Dim kpevsys As String = String.Empty


        csFehlerzeile = 6082032

        'erfz45
        'erfz45A
        treff = CSaftmerk.material.IsWoodOrWoodAluminum
        'Profil des Blendrahmen suchen = RAhmen hinzian
        'erfz46
        'socketverbindung suchen

        ibrobergefunden = BSurbld(piIdx).breite(1)
        'die oberen Profile raussuchen


        'Profil aus Kopplung suchen?

        For pptr = 1 To BSiz.idbp
            ' Only the first BSidbp entry for the segment is used.
            If BSidbp(pptr).bldnr = piIdx Then

                hpidx = BSidbp(pptr).pnr

                Exit For
            End If
        Next

        ' hpidx stays 0 when no entry is found, and the breite(1) read above is returned negated.
        If hpidx > 0 Then
            'erfz47

            If prstab(hpidx).koppl(1) = "1" Then

                'erfz48
                If InStr("1234", BSurbld(piIdx).kurs.ToString()) > 0 Then
                    ' Courses "1" to "4" give "L"; all others give "R".
                    oblageprlage = "L"
                Else
                    oblageprlage = "R"
                End If


                kpevsys = RTrim(prstab(hpidx).kpsys(1).ToString())
                ' treff selects the wood (SSHevsys) or plastics (SSKevsys) coupling systems,
                ' matched by kpevsys. If no name matches, iAnzObLage stays 0 and the breite(1)
                ' default is kept.
                If treff Then
                    'holzRahmen evsystem

                    For iEvsys = 1 To SSHz.evsys
                        If Trim(SSHevsys(iEvsys).bez.ToString) = kpevsys Then

                            If oblageprlage = "L" Then
                                iAnzObLage = SSHevsys(iEvsys).anzq
                                ' "L" takes the last piece (anzq) and "R" the first.
                                ibrobergefunden = SSHevsys(iEvsys).stk(iAnzObLage).breite
                            Else
                                iAnzObLage = 1
                                ibrobergefunden = SSHevsys(iEvsys).stk(1).breite
                            End If
                            Exit For
                        End If
                    Next
                Else
                    ' kunststoffrahmen selsystem


                    For iEvsys = 1 To SSKz.iEvsys
                        If SSKevsys(iEvsys).sKbez = kpevsys Then

                            If oblageprlage = "L" Then
                                iAnzObLage = SSKevsys(iEvsys).iAnz
                            Else
                                iAnzObLage = 1
                            End If
                            ' Plastics: the width of the chosen piece's main profile.
                            ibrobergefunden = SSKhp(SSKhpv(SSKevsys(iEvsys).tStk(iAnzObLage).iStdPtr).iPtrHP).eBreite
                            Exit For
                        End If
                    Next

                End If


                ' Rahmenaenderungensuchen may overwrite envrahmen.breite. The id is 1000 + hpidx
                ' when iAnzObLage is 1, and 2000 + hpidx otherwise, including the unmatched case
                ' with iAnzObLage 0.
                envrahmen.breite = ibrobergefunden

                'erfz50
                If iAnzObLage = 1 Then
                    'nur kpprofile neu einsetzen was in erfz07A geht verändert keinen Rahmen nicht hier nochmal aufrufen
                    Rahmenaenderungensuchen(envrahmen, 1, 1, -1, "B", 1000 + hpidx, " ", " ", 0, BS0z.rahmupd, BS0bldupd,
                                            False, False)
                Else
                    'immer oberste Kopplung anrauschen, die unter LU alle überschreibend: "A"
                    Rahmenaenderungensuchen(envrahmen, 1, 1, -1, "B", 2000 + hpidx, " ", " ", 0, BS0z.rahmupd, BS0bldupd,
                                            False, False)

                End If

                ibrobergefunden = envrahmen.breite

            Else
                'erfz49
                'Startzentrierung nach "innen" anstatt vorher festzustellen ob rechts oder links Bogen vorhanden
                Select Case BSurbld(piIdx).kurs
                    ' Not coupled: courses "1"/"5" use internal type "P", and "3"/"7" use "R".
                    Case "1", "5"
                        interntyp = "P"

                    Case "3", "7"
                        interntyp = "R"
                    Case Else
                        'Nach "innen" zentrieren
                        If (BSurbld(piIdx).aussen.ey - BSurbld(piIdx).aussen.ay) / (BSurbld(piIdx).aussen.ex - BSurbld(piIdx).aussen.ax) < 1 Then
                            interntyp = "R"
                        Else
                            interntyp = "P"
                        End If


                End Select

                oblageprlage = MBZW_bestimmeLage(interntyp)

                ' The width comes from MBZW_PFbreiteausSTD for the position returned by
                ' MBZW_bestimmeLage; a "P" frame update for hpidx may then replace it.
                ibrobergefunden = MBZW_PFbreiteausSTD(1, oblageprlage)


                envrahmen.breite = ibrobergefunden

                Rahmenaenderungensuchen(envrahmen, 1, 1, -1, "P", hpidx, " ", " ", 0, BS0z.rahmupd, BS0bldupd, False, False)

                ibrobergefunden = envrahmen.breite

            End If

        End If
        'Profil aus Rahmen ermittelt, Breite zurückgeben
        MBLU_ZuordnungBreite4 = -ibrobergefunden
        csFehlerzeile = iFehlerzeileAlt

    End Function

    ''' <summary>
    ''' Sets the pass-2 width breite(2) and ealu for segment piIdx. The segment is split into spans
    ''' between consecutive sorted corners. Each span starts with the pass-1 wood width and the
    ''' pass-2 width, and matching frame updates may replace both. Spans with the largest wood width
    ''' decide; among them the largest aluminium width wins, and its profile sets ealu.
    ''' </summary>
    Public Sub MBLU_ZuordnungBreiteAlu(ByRef piIdx As Short,
                                       ByRef piStdPtr As Short,
                                       ByRef peBreiteAlu As Single,
                                       ByRef peBreiteHolz As Single)

        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        Dim iMaxEcken As Short
        Dim iIdx As Short
        Dim iAnzahlKombinationen As Short
        Dim peBreiteNeu() As Single
        Dim peBreiteAluNeu() As Single
        Dim piSystemNeu() As Short
        Dim piZuordnungStartEcken(1) As Short
        Dim peBreiteMax As Single
        Dim peBreiteAluMax As Single
        Dim peBreiteMaxIdx As Short


        csFehlerzeile = 6082034


        MBLU_ZuordnungEcken(piIdx, iMaxEcken, piZuordnungStartEcken)

        ' Fewer than two corners means no spans, so the given width and profile are used directly.
        If iMaxEcken < 2 Then
            BSurbld(piIdx).breite(2) = peBreiteAlu
            'Falzkz: Kopplung Ekpslu = Breite der Glasleiste Wichtig KUNSTSTOFF-Kopplung
            BSurbld(piIdx).ealu = SSKhpfakz(SSKhp(SSKhpv(piStdPtr).iPtrHP).iPtrFalzKz(1)).eSoAlu
            csFehlerzeile = iFehlerzeileAlt
            Exit Sub
        End If

        ' n corners give n - 1 spans, e.g. 3 corners give 2 spans.
        iAnzahlKombinationen = iMaxEcken - 1

        ReDim peBreiteNeu(iAnzahlKombinationen)
        ReDim piSystemNeu(iAnzahlKombinationen)

        For iIdx = 1 To iAnzahlKombinationen
            peBreiteNeu(iIdx) = peBreiteHolz
        Next iIdx

        'idurchlauf 1
        MBLU_ZuordnungRahmenUpdate(1, piIdx, iMaxEcken, piZuordnungStartEcken, piSystemNeu, peBreiteNeu, BS1z, BS1bldupd)

        ReDim peBreiteAluNeu(iAnzahlKombinationen)

        ' The system pointers written by the pass-1 update are overwritten here, so only pass-2
        ' updates can change a span's profile.
        For iIdx = 1 To iAnzahlKombinationen
            peBreiteAluNeu(iIdx) = peBreiteAlu
            piSystemNeu(iIdx) = piStdPtr
        Next iIdx

        'idurchlauf 2
        MBLU_ZuordnungRahmenUpdate(2, piIdx, iMaxEcken, piZuordnungStartEcken, piSystemNeu, peBreiteAluNeu, BS2z, BS2bldupd)

        peBreiteMax = peBreiteNeu(1)

        For iIdx = 1 To iAnzahlKombinationen

            If peBreiteNeu(iIdx) > peBreiteMax Then
                peBreiteMax = peBreiteNeu(iIdx)
            End If

        Next iIdx

        peBreiteAluMax = 0
        peBreiteMaxIdx = piStdPtr

        ' Example: wood [68, 68] with aluminium [40, 45] picks span 2 (45), and wood [60, 68] with
        ' [40, 45] also picks span 2. peBreiteAluMax starts at 0, so non-positive aluminium widths
        ' leave 0 and piStdPtr.
        For iIdx = 1 To iAnzahlKombinationen

            If peBreiteNeu(iIdx) = peBreiteMax Then
                If peBreiteAluNeu(iIdx) > peBreiteAluMax Then
                    peBreiteAluMax = peBreiteAluNeu(iIdx)
                    peBreiteMaxIdx = piSystemNeu(iIdx)
                End If
            End If

        Next iIdx

        BSurbld(piIdx).breite(2) = peBreiteAluMax
        BSurbld(piIdx).ealu = SSKhpfakz(SSKhp(SSKhpv(peBreiteMaxIdx).iPtrHP).iPtrFalzKz(1)).eSoAlu

        csFehlerzeile = iFehlerzeileAlt

    End Sub

    ''' <summary>
    ''' Pass-1 wood width of segment piIdx. Spans between sorted corners start at peBreite and are
    ''' updated from pass-1 frame updates, and the largest span width is returned. With fewer than
    ''' two corners, peBreite is returned unchanged.
    ''' </summary>
    Public Function MBLU_ZuordnungBreiteHolz(ByRef piIdx As Short,
                                             ByRef peBreite As Single) As Single

        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        Dim iMaxEcken As Short
        Dim iIdx As Short
        Dim iAnzahlKombinationen As Short
        Dim peBreiteNeu() As Single
        Dim piSystemNeu() As Short
        Dim piZuordnungStartEcken(1) As Short
        Dim peBreiteMax As Single

        csFehlerzeile = 6082036

        MBLU_ZuordnungEcken(piIdx, iMaxEcken, piZuordnungStartEcken)
        If iMaxEcken < 2 Then
            MBLU_ZuordnungBreiteHolz = peBreite
            csFehlerzeile = iFehlerzeileAlt
            Exit Function
        End If

        iAnzahlKombinationen = iMaxEcken - 1

        ReDim peBreiteNeu(iAnzahlKombinationen)
        ReDim piSystemNeu(iAnzahlKombinationen)

        For iIdx = 1 To iAnzahlKombinationen
            peBreiteNeu(iIdx) = peBreite
        Next iIdx

        MBLU_ZuordnungRahmenUpdate(1, piIdx, iMaxEcken, piZuordnungStartEcken, piSystemNeu, peBreiteNeu, BS1z, BS1bldupd)

        peBreiteMax = peBreiteNeu(1)

        ' Starts at 2 because span 1 seeds the maximum.
        For iIdx = 2 To iAnzahlKombinationen

            If peBreiteNeu(iIdx) > peBreiteMax Then
                peBreiteMax = peBreiteNeu(iIdx)
            End If
        Next iIdx
        MBLU_ZuordnungBreiteHolz = peBreiteMax

        csFehlerzeile = iFehlerzeileAlt

    End Function

    ''' <summary>
    ''' Maps a corner number from a frame update to its position in the sorted corner list. 0 means
    ''' the first position and 255 the last; any other number is searched. An unknown number falls
    ''' back to position 1 for piLage 1 and to the last position otherwise. Example: list [7, 3, 9]
    ''' gives 3 → 2, and 5 → 1 or 3.
    ''' </summary>
    Public Function MBLU_ZuordnungBreite_Idx(ByRef piLage As Short,
                                             ByRef piEckNr As Short,
                                             ByRef piAnzEcken As Short,
                                             ByRef piEckenSeite() As Short) As Short

        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        Dim Buffer As Short

        csFehlerzeile = 6082038

        If piEckNr = 0 Then
            Buffer = 1
        ElseIf piEckNr = 255 Then
            Buffer = piAnzEcken
        Else
            For iIdx As Short = 1 To piAnzEcken
                If piEckNr = piEckenSeite(iIdx) Then
                    Buffer = iIdx
                    Exit For
                End If
            Next iIdx
        End If

        If Buffer = 0 Then
            If piLage = 1 Then
                Buffer = 1
            Else
                Buffer = piAnzEcken
            End If
        End If

        MBLU_ZuordnungBreite_Idx = Buffer
        csFehlerzeile = iFehlerzeileAlt

    End Function

    ''' <summary>
    ''' Collects into piEckenSeite every eckentab corner 1..anzeck that has a "B" entry for segment
    ''' piIdx, counted in piAnzEcken. It then sorts them by coordinate according to the segment's
    ''' course. With no match the count is 0 and the array keeps its passed size.
    ''' </summary>
    Public Sub MBLU_ZuordnungEcken(ByRef piIdx As Short,
                                   ByRef piAnzEcken As Short,
                                   ByRef piEckenSeite() As Short)

        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        Dim iIdx As Short
        Dim iEckIdx As Short
        Dim Buffer As Boolean
        Dim iIdxkurs As Boolean

        csFehlerzeile = 6082040

        piAnzEcken = 0

        For iIdx = 1 To anzeck
            For iEckIdx = 1 To eckentab(iIdx).anz
                ' A corner is added once, at its first matching entry.
                If (eckentab(iIdx).zutr(iEckIdx).kenn = "B") And (eckentab(iIdx).zutr(iEckIdx).nr = piIdx) Then
                    piAnzEcken = piAnzEcken + 1
                    ReDim Preserve piEckenSeite(piAnzEcken)
                    piEckenSeite(piAnzEcken) = iIdx
                    Exit For
                End If

            Next iEckIdx

        Next iIdx

        ' Courses "2", "3", "4" sort by ascending ax and "0", "6", "7" by descending ax. "5" sorts
        ' by ascending ay, and "1" and any other course by descending ay.
        If InStr("2345", BSurbld(piIdx).kurs.ToString()) > 0 Then Buffer = True
        If InStr("023467", BSurbld(piIdx).kurs.ToString()) > 0 Then iIdxkurs = True

        If iIdxkurs = True Then

            If Buffer = True Then

                ' Exchange sort: each position in turn receives the smallest (or largest)
                ' remaining value.
                For iIdx = 1 To piAnzEcken - 1
                    For iEckIdx = iIdx + 1 To piAnzEcken
                        If eckentab(piEckenSeite(iEckIdx)).ax < eckentab(piEckenSeite(iIdx)).ax Then
                            Swap(piEckenSeite(iEckIdx), piEckenSeite(iIdx))
                        End If
                    Next iEckIdx
                Next iIdx

            Else

                For iIdx = 1 To piAnzEcken - 1
                    For iEckIdx = iIdx + 1 To piAnzEcken
                        If eckentab(piEckenSeite(iEckIdx)).ax > eckentab(piEckenSeite(iIdx)).ax Then
                            Swap(piEckenSeite(iEckIdx), piEckenSeite(iIdx))
                        End If
                    Next iEckIdx
                Next iIdx

            End If


        ElseIf Buffer = True Then

            For iIdx = 1 To piAnzEcken - 1
                For iEckIdx = iIdx + 1 To piAnzEcken
                    If eckentab(piEckenSeite(iEckIdx)).ay < eckentab(piEckenSeite(iIdx)).ay Then
                        Swap(piEckenSeite(iEckIdx), piEckenSeite(iIdx))
                    End If
                Next iEckIdx
            Next iIdx

        Else

            For iIdx = 1 To piAnzEcken - 1
                For iEckIdx = iIdx + 1 To piAnzEcken
                    If eckentab(piEckenSeite(iEckIdx)).ay > eckentab(piEckenSeite(iIdx)).ay Then
                        Swap(piEckenSeite(iEckIdx), piEckenSeite(iIdx))
                    End If
                Next iEckIdx
            Next iIdx

        End If

        csFehlerzeile = iFehlerzeileAlt

    End Sub

    ''' <summary>
    ''' Applies frame updates of typ "B" for segment piIdx with chbyte bit 1 set to the spans of the
    ''' sorted corner list. An update covering corner positions iMin..iMax sets the width and
    ''' profile pointer of spans iMin..iMax-1, if MBLU_ZuordnungRahmenUpdate_Ok allows it. Later
    ''' updates overwrite earlier ones on shared spans.
    ''' </summary>
    Public Sub MBLU_ZuordnungRahmenUpdate(ByRef piDurchlauf As Short,
                                          ByRef piIdx As Short,
                                          ByRef piAnzEcken As Short,
                                          ByRef piEckenSeite() As Short,
                                          ByRef piStdPtr() As Short,
                                          ByRef peBreite() As Single,
                                          ByRef BS0z As Types.Tzaehler,
                                          ByRef BS0bldupd() As Types.Trahmenupdate)

        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        Dim iUpdIdx As Short
        Dim iMin As Short
        Dim iMax As Short
        Dim iIdx As Short

        csFehlerzeile = 6082042


        For iUpdIdx = 1 To BS0z.rahmupd
            If (BS0bldupd(iUpdIdx).typ = "B") And
               (BS0bldupd(iUpdIdx).idnr1 = piIdx) _
               AndAlso (Asc_C(BS0bldupd(iUpdIdx).chbyte) And 1) = 1 Then


                ' idnr2 and idnr3 go through Asc_C to give the corner numbers that
                ' MBLU_ZuordnungBreite_Idx turns into list positions.
                iIdx = Asc_C(BS0bldupd(iUpdIdx).idnr2)
                iMin = MBLU_ZuordnungBreite_Idx(1, iIdx, piAnzEcken, piEckenSeite)

                iIdx = Asc_C(BS0bldupd(iUpdIdx).idnr3)
                iMax = MBLU_ZuordnungBreite_Idx(2, iIdx, piAnzEcken, piEckenSeite)

                If MBLU_ZuordnungRahmenUpdate_Ok(piDurchlauf, iMin, iMax, piEckenSeite, BS0z, BS0bldupd) = True Then

                    ' Positions 1 to 3 change spans 1 and 2; iMin >= iMax changes nothing.
                    For iIdx = iMin To iMax - 1
                        peBreite(iIdx) = BS0bldupd(iUpdIdx).breite
                        piStdPtr(iIdx) = BS0bldupd(iUpdIdx).ptr(1)
                    Next iIdx

                End If


            End If
        Next iUpdIdx

        csFehlerzeile = iFehlerzeileAlt

    End Sub

    ''' <summary>
    ''' Checks whether an update may span the corners strictly between positions piVon and piBis. It
    ''' rejects the update if any profile ("P") entry there is coupled in this pass or has a corner
    ''' connection of type "7". Adjacent positions have no interior corner and return True.
    ''' </summary>
    Public Function MBLU_ZuordnungRahmenUpdate_Ok(ByRef piDurchlauf As Short,
                                                  ByRef piVon As Short,
                                                  ByRef piBis As Short,
                                                  ByRef piEckenSeite() As Short,
                                                  ByRef BS0z As Types.Tzaehler,
                                                  ByRef BS0bldupd() As Types.Trahmenupdate) As Boolean

        Dim istrchidx As Boolean
        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        Dim iIdx As Short
        Dim iEckIdx As Short
        Dim iPrIdx As Short
        Dim typerand As String = String.Empty

        csFehlerzeile = 6082044


        ' Wood pass 1 checks the connection in SSHeckvb; otherwise in SSKeckvb.
        If CSaftmerk.material.IsWoodOrWoodAluminum And piDurchlauf = 1 Then istrchidx = True

        'ebenso unterstes Segment einbeziehen

        For iIdx = piVon + 1 To piBis - 1

            ' Interior corners only: positions 1 to 4 check the corners at positions 2 and 3.
            For iEckIdx = 1 To eckentab(piEckenSeite(iIdx)).anz
                If (eckentab(piEckenSeite(iIdx)).zutr(iEckIdx).kenn = "P") Then

                    Dim dpruef As New Types.Datenausbldupdate
                    iPrIdx = eckentab(piEckenSeite(iIdx)).zutr(iEckIdx).nr
                    typerand = eckentab(piEckenSeite(iIdx)).zutr(iEckIdx).vb.ToString
                    ' A profile coupled in this pass rejects the update at once.
                    If prstab(iPrIdx).koppl(piDurchlauf) = "1" Then
                        'zweimal bestimmter profilbereich als kopplung abgefragt

                        csFehlerzeile = iFehlerzeileAlt
                        Return False
                    End If

                    ' Vb "A" looks the connection up through ptr(3) with flag 8, and any other vb
                    ' through ptr(4) with flag 16. dpruef is created anew for each entry, so no
                    ' earlier result carries over.
                    If typerand = "A" Then
                        dpruef.ptr(3) = Nothing
                        'erfz17F bei L - A
                        Rahmenaenderungensuchen(dpruef, 1, 8, -1, "P", iPrIdx, " ", " ", 0, BS0z.rahmupd, BS0bldupd, False, False)

                        'Crfz 21aa
                        If dpruef.ptr(3) > 0 Then
                            If istrchidx Then

                                'Socketsystem = Holz
                                If SSHeckvb(dpruef.ptr(3)).typ = "7" Then
                                    csFehlerzeile = iFehlerzeileAlt
                                    Return False
                                End If
                            Else
                                If SSKeckvb(dpruef.ptr(3)).sTyp = "7" Then
                                    csFehlerzeile = iFehlerzeileAlt
                                    Return False
                                End If
                            End If


                        End If
                    Else
                        dpruef.ptr(4) = Nothing
                        'erfz17G bei I - A
                        Rahmenaenderungensuchen(dpruef, 1, 16, -1, "P", iPrIdx, " ", " ", 0, BS0z.rahmupd, BS0bldupd, False, False)

                        'Crfz 21aa
                        If dpruef.ptr(4) > 0 Then
                            If istrchidx Then

                                'Socketsystem = Holz
                                If SSHeckvb(dpruef.ptr(4)).typ = "7" Then
                                    csFehlerzeile = iFehlerzeileAlt
                                    Return False
                                End If
                            Else
                                If SSKeckvb(dpruef.ptr(4)).sTyp = "7" Then
                                    csFehlerzeile = iFehlerzeileAlt
                                    Return False
                                End If
                            End If


                        End If
                    End If

                End If
            Next iEckIdx
        Next iIdx

        MBLU_ZuordnungRahmenUpdate_Ok = True
        csFehlerzeile = iFehlerzeileAlt

    End Function

    ''' <summary>
    ''' Fills segment piZwNr from master data: yLage, width, and profile and outer-profile pointers
    ''' for its position, plus optional Nutfalz pointers in pass 1. It then applies typ "B" frame
    ''' updates through Rahmenaenderungensuchen. In pass 2, and in pass 1 for aluminium, plastics or
    ''' AluPlus, the width is finally replaced by the main-profile width of the resulting profile
    ''' pointer.
    ''' </summary>
    Public Sub MBLU_ZWdatenausSTD(ByRef ptKoord As Types.echtkoord, ByRef piDurchlauf As Short, ByRef piZwNr As Short,
                                  ByRef BS0zwbld() As Types.Tzwblendrahmen, ByRef BS0zrahmupd As Short,
                                  ByRef BS0bldupd() As Types.Trahmenupdate)


        Dim zrprsys As Short
        Dim istdptr As Short
        Dim rbprsys As Boolean
        Dim arbst As Boolean = False
        Dim iFehlerzeileAlt As Integer = csFehlerzeile

        csFehlerzeile = 6082046

        Dim idb As Short
        Dim aufddaten As New Types.Datenausbldupdate
        Dim lageprkunst As String = String.Empty

        ' The position string comes from kurs and ptKoord: MBLU_einfuegenSeite passes the
        ' connector's own points, and MBLU_initZwbld passes the base outline.
        lageprkunst = ALLG_BestimmeLageKunst(BS0zwbld(piZwNr).kurs.ToString(), ptKoord, False)

        'erfz42
        Select Case lageprkunst
            'erfz44
            Case "1" : BS0zwbld(piZwNr).yLage = 2
            ' Position to yLage: "1"→2, "2"→4, "3"→1, "4"→3. Any other string leaves yLage
            ' unchanged.
            Case "2" : BS0zwbld(piZwNr).yLage = 4
            Case "3" : BS0zwbld(piZwNr).yLage = 1
            Case "4" : BS0zwbld(piZwNr).yLage = 3
        End Select

        'erfz23

        aufddaten.breite = MBLU_breiteausSTD(piDurchlauf, lageprkunst)
        aufddaten.ptr(1) = MBLU_profnrausSTD(piDurchlauf, lageprkunst)
        aufddaten.ptr(2) = MBLU_aussenprofilausSTD(piDurchlauf, lageprkunst)
        'Nutfalzzuordnung
        If gtSonder.bNutFalzAktiv And piDurchlauf = 1 Then
            ' A direct Nutfalz pointer for the yLage takes precedence; otherwise, when a count
            ' exists, GRD_FbWerte supplies iFbPtr.
            If gtVarAllg.iPtrNF(BS0zwbld(piZwNr).yLage) > 0 Then

                BS0zwbld(piZwNr).iPtrNF = gtVarAllg.iPtrNF(BS0zwbld(piZwNr).yLage)

            ElseIf gtVarAllg.iAnzNF(BS0zwbld(piZwNr).yLage) > 0 Then

                BS0zwbld(piZwNr).iFbPtr = GRD_FbWerte(BS0zwbld(piZwNr).yLage)
            End If

        End If

        'erfz24
        'erfz51
        'erfz52
        If CSaftmerk.bldr = 4 Then
            ' With bldr = 4, the first BSidbp profile entry of the segment is looked up. A profile
            ' coupled in this pass is searched under 2000 + index for courses "1" and "3", and
            ' 1000 + index otherwise; an uncoupled one is searched under the segment number.
            For idb = 1 To BSiz.idbp
                If BSidbp(idb).bldnr = piZwNr Then
                    zrprsys = BSidbp(idb).pnr
                    Exit For
                End If
            Next idb
            If zrprsys > 0 Then
                If prstab(zrprsys).koppl(piDurchlauf) = "1" Then

                    rbprsys = True
                    If InStr("13", BSurbld(piZwNr).kurs.ToString()) > 0 Then
                        istdptr = 2000 + zrprsys
                    Else
                        istdptr = 1000 + zrprsys
                    End If

                End If
            End If
            If rbprsys = True Then
                Rahmenaenderungensuchen(aufddaten, 1, 7, -1, "B", istdptr, " ", " ", 0, BS0zrahmupd, BS0bldupd,
                                        False, False)
            Else
                Rahmenaenderungensuchen(aufddaten, 1, 7, -1, "B", piZwNr, " ", " ", 0, BS0zrahmupd, BS0bldupd,
                                        False, False)
            End If

        ElseIf arbst And CSaftmerk.material.IsWoodAluminum Then
            Rahmenaenderungensuchen(aufddaten, 1, 7, -1, "B", piZwNr, " ", " ", 0, BS0zrahmupd, BS0bldupd,
                                    False, False)

        Else

            ' Default: typ "B" updates for the segment, with Chr(0) and Chr(255) as range bounds
            ' (the codes MBLU_ZuordnungBreite_Idx treats as first and last corner).
            Rahmenaenderungensuchen(aufddaten, 7, 7, -1, "B", piZwNr, Text.StringTools.Chr(0), Text.StringTools.Chr(255), 0, BS0zrahmupd, BS0bldupd,
                                    False, False)
        End If


        BS0zwbld(piZwNr).breite = aufddaten.breite
        BS0zwbld(piZwNr).stdptr = aufddaten.ptr(1)
        BS0zwbld(piZwNr).aptr = aufddaten.ptr(2)
        ' Pass 2, and pass 1 for aluminium, plastics or AluPlus, take the width from stdptr's main
        ' profile, so an updated profile pointer also changes the width.
        If piDurchlauf = 2 Then
            BS0zwbld(piZwNr).breite = SSKhp(SSKhpv(BS0zwbld(piZwNr).stdptr).iPtrHP).eBreite

        ElseIf piDurchlauf = 1 And
                CSaftmerk.material.IsAluminumOrPlasticsOrAluPlus Then
            BS0zwbld(piZwNr).breite = SSKhp(SSKhpv(BS0zwbld(piZwNr).stdptr).iPtrHP).eBreite
        End If
        csFehlerzeile = iFehlerzeileAlt


    End Sub

    ''' <summary>
    ''' Final pass over BS0zwbld. It recalculates courses from luft, copies the Aufdopplung
    ''' deduction into aufdbr, gives each arc an lptr entry with an offset radius, and records error
    ''' 205 for a negative radius. It runs after MBLU_updateUrbld, so BSurbld has an entry for every
    ''' index, connectors included.
    ''' </summary>
    Public Sub MBLU_ZWrestdaten(ByRef durchlauf As Short, ByRef BS0zzwbld As Short, ByRef BS0zwbld() As Types.Tzwblendrahmen)

        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        Dim iz As Short
        Dim iWinkel As Short
        Dim ivprue As Single

        csFehlerzeile = 6082048

        For iz = 1 To BS0zzwbld

            ' Course "9" is kept; all other courses are recalculated from the final points.
            If Not BS0zwbld(iz).kurs = "9" Then
                BS0zwbld(iz).kurs = Richtung(BS0zwbld(iz).luft.ax, BS0zwbld(iz).luft.ay,
                                             BS0zwbld(iz).luft.ex, BS0zwbld(iz).luft.ey, 0)
            End If
            BS0zwbld(iz).aufdbr = BSurbld(iz).aufdplg(durchlauf)
            'bogenzeiger suchen für L-Zeiger
            'Bogenzeiger noch nicht angelegt
            'erfz65
            If Not (BS0zwbld(iz).typ = "l") Then
                iWinkel = 0
                ' lptr always receives a fresh BSbogen entry. ptr is redirected to it unless the
                ' relevant steuaufd setting is "I", in which case ptr keeps its earlier value.
                BS0zwbld(iz).lptr = BOG_zeigerholen(iWinkel)

                ' Wood pass 1 consults steuaufdH; every other case consults steuaufdK.
                If durchlauf = 1 And CSaftmerk.material.IsWoodOrWoodAluminum Then
                    'Holz Stammdaten zweite Stellen 
                    If CSaftmerk.steuaufdH <> "I" Then
                        BS0zwbld(iz).ptr = BS0zwbld(iz).lptr
                    End If
                Else
                    'Kunststoff
                    If CSaftmerk.steuaufdK <> "I" Then
                        BS0zwbld(iz).ptr = BS0zwbld(iz).lptr
                    End If
                End If


                ' Centre, vorrang and kz are copied from the base arc; only the radius differs.
                BSbogen(BS0zwbld(iz).lptr).mpx = BSbogen(BSurbld(iz).ptr).mpx
                BSbogen(BS0zwbld(iz).lptr).mpy = BSbogen(BSurbld(iz).ptr).mpy
                BSbogen(BS0zwbld(iz).lptr).vorrang = BSbogen(BSurbld(iz).ptr).vorrang
                BSbogen(BS0zwbld(iz).lptr).kz = BSbogen(BSurbld(iz).ptr).kz


            End If

            'Lichtradiusmaß nur wenn vorhanden
            If (BS0zwbld(iz).lptr > 0) Then
                If durchlauf = 1 Then

                    ' Pass 1 offset is luft + breite(0). Typ "a" adds it and other arcs subtract
                    ' it, so radius 300 with offset 20 gives 320 or 280.
                    ivprue = BSurbld(iz).luft + BSurbld(iz).breite(0)

                    If BS0zwbld(iz).typ = "a" Then

                        BSbogen(BS0zwbld(iz).lptr).radius = BSbogen(BSurbld(iz).ptr).radius + ivprue

                    Else
                        BSbogen(BS0zwbld(iz).lptr).radius = BSbogen(BSurbld(iz).ptr).radius - ivprue

                    End If
                Else


                    'kann nur Holz sein evtl Nutkorrektur
                    If CSaftmerk.steuaufdH = "I" Then

                        ' Pass 2 with steuaufdH "I" includes both aufdplg terms; otherwise both
                        ' are left out. The choice is made here from steuaufdH alone, whereas
                        ' MBLU_berechnung asks MBLU_berechnung_AufdopplungInnen per segment and
                        ' table.
                        ivprue = BSurbld(iz).luft + BSurbld(iz).breite(0) + BSurbld(iz).breite(1) +
                                 BSurbld(iz).aufdplg(1) + BSurbld(iz).ealu - BSurbld(iz).breite(2) -
                                 BSurbld(iz).aufdplg(2)
                    Else
                        'Kunst oder wenn beim kleben aufdoppeln
                        ivprue = BSurbld(iz).luft + BSurbld(iz).breite(0) + BSurbld(iz).breite(1) +
                                 BSurbld(iz).ealu - BSurbld(iz).breite(2)

                    End If

                    'Silikon abziehen

                    If BS0zwbld(iz).typ = "a" Then

                        BSbogen(BS0zwbld(iz).lptr).radius = BSbogen(BSurbld(iz).ptr).radius + ivprue

                    Else
                        BSbogen(BS0zwbld(iz).lptr).radius = BSbogen(BSurbld(iz).ptr).radius - ivprue

                    End If
                End If

                ' A nonzero achsmass offsets by luft only: radius 300 with luft 2 gives 302 for
                ' "a" and 298 otherwise.
                If Not CSaftmerk.achsmass = 0 Then

                    If BS0zwbld(iz).typ = "a" Then
                        BSbogen(BS0zwbld(iz).lptr).radius = BSbogen(BSurbld(iz).ptr).radius + BSurbld(iz).luft
                    Else
                        BSbogen(BS0zwbld(iz).lptr).radius = BSbogen(BSurbld(iz).ptr).radius - BSurbld(iz).luft
                    End If
                End If
                'erfz65aa
                If BSbogen(BS0zwbld(iz).lptr).radius < 0 Then
                    ' A negative radius, e.g. base 300 minus offset 320, records error 205, but
                    ' the loop continues.
                    ALLG_FEHL_aufnehmen(2, 400, 0, "", 205, False)
                End If
            End If
        Next iz

        csFehlerzeile = iFehlerzeileAlt

    End Sub

    ''' <summary>
    ''' Decides whether segment piIdx's Aufdopplung in the tables of pass piDurchlauf counts
    ''' inwards. isw is bit 1 of hz in the segment's first list record. With steuaufd "I" it counts
    ''' when isw is clear, with "A" when isw is set, and with any other value never. Pass 1 uses
    ''' steuaufdH and pass 2 steuaufdK, so a segment without records counts only under "I".
    ''' </summary>
    Public Function MBLU_berechnung_AufdopplungInnen(ByVal piDurchlauf As Short, ByVal piIdx As Short, ByRef BS0z As Types.Tzaehler, ByRef BS0aufdf() As Short, ByRef BS0aufd() As Types.Taufdopplung) As Boolean

        Dim iFehlerzeileAlt As Integer = csFehlerzeile

        csFehlerzeile = 6082050

        MBLU_berechnung_AufdopplungInnen = False

        Dim ivgl As Short
        Dim isw As Boolean = False

        ' List entries holding 0 are skipped, and only the segment's first record decides.
        For ivgl = 1 To BS0z.aufdf
            If BS0aufdf(ivgl) > 0 Then
                If BS0aufd(BS0aufdf(ivgl)).snr = piIdx Then
                    isw = (Asc_C(BS0aufd(BS0aufdf(ivgl)).hz) And 1) > 0
                    Exit For
                End If

            End If


        Next

        'wertet die Schaltcharakter aus
        If piDurchlauf = 1 Then
            If CSaftmerk.steuaufdH = "I" And Not isw Or CSaftmerk.steuaufdH = "A" And isw Then
                MBLU_berechnung_AufdopplungInnen = True
            End If
        ElseIf CSaftmerk.steuaufdK = "I" And Not isw Or CSaftmerk.steuaufdK = "A" And isw Then
            MBLU_berechnung_AufdopplungInnen = True
        End If

        'erfz40
        csFehlerzeile = iFehlerzeileAlt

    End Function

    ''' <summary>
    ''' True when no profile 1..anzprs is coupled (koppl = "1") in the given pass; an empty profile
    ''' table also gives True.
    ''' </summary>
    Public Function MBLU_KeineKopplung(ByVal piDurchlauf As Short) As Boolean

        Dim iFehlerzeileAlt As Integer = csFehlerzeile

        'Nur wenn keine Kopplung vorhanden
        csFehlerzeile = 6082052

        MBLU_KeineKopplung = True
        For iIdx As Short = 1 To anzprs
            If prstab(iIdx).koppl(piDurchlauf) = "1" Then
                MBLU_KeineKopplung = False
                Exit For
            End If
        Next

        csFehlerzeile = iFehlerzeileAlt

    End Function

    ''' <summary>
    ''' For new positions, records every Aufdopplung entry (yWas &gt; 0) of the current system on
    ''' each segment whose position equals the entry's yLage and whose typ &amp; kurs appears in
    ''' psGueltig of the round, for rounds 1..piBis. With the disjoint lists from MBLU_initZwbld, a
    ''' segment matches in at most one round, so it gets at most one record per entry.
    ''' </summary>
    Public Sub MBLU_fuellenAufdNeu(ByVal pbHolz As Boolean,
                                   ByVal piBis As Short,
                                   ByRef psGueltig() As String,
                                   ByRef BS0z As Types.Tzaehler,
                                   ByRef BS0zwbld() As Types.Tzwblendrahmen,
                                   ByRef BS0aufdf() As Short,
                                   ByRef BS0aufd() As Types.Taufdopplung)

        Dim iFehlerzeileAlt As Integer = csFehlerzeile

        csFehlerzeile = 6082054

        Dim iPtr As Short
        Dim idb As Short
        Dim iEvsys As Short
        Dim profilinfo As Single
        Dim lage As String = String.Empty
        Dim ivpr1 As String
        Dim ivpr2 As String = String.Empty
        Dim iWtyp As String = String.Empty


        'SK-System Rahmen
        'erfz60
        'erfz61
        'erfz62
        'erfz63
        With SSKrsysv(SSKz.iIdxRsys)
            For iPtr = .iProfV To .iProfB

                'Nur Aufdopplung
                'erfz64
                If (SSKrsysp(iPtr).yWas > 0) Then

                    If SSKrsysp(iPtr).iStdPtr > 0 Then
                        profilinfo = SSKhp(SSKhpv(SSKrsysp(iPtr).iStdPtr).iPtrHP).eBreite
                    End If

                    For zaehl As Short = 1 To piBis

                        For idb = 1 To BS0z.zwbld

                            'suche Rahmen deren Segment innen Kurs und Geometrie dem vom Querschnitt entspricht


                            iWtyp = BS0zwbld(idb).typ.ToString + BS0zwbld(idb).kurs.ToString

                            lage = ALLG_BestimmeLageKunst(CStr(BS0zwbld(idb).kurs), BSurbld(idb).aussen, False)

                            iEvsys = Text.StringTools.Val(lage)

                            ' Example: an entry with yLage 3 goes on a segment at position "3"
                            ' whose key, say "l5", is in the round's list.
                            If (SSKrsysp(iPtr).yLage = iEvsys) AndAlso InStr(psGueltig(zaehl), iWtyp) > 0 Then

                                ' As in MBLU_fuellenAufd, positions "2" and "4" store the corner
                                ' pointers swapped.
                                If InStr("24", lage) > 0 Then
                                    ivpr1 = Text.StringTools.Chr(SSKrsysp(iPtr).yEckPtr(2))
                                    ivpr2 = Text.StringTools.Chr(SSKrsysp(iPtr).yEckPtr(1))
                                Else
                                    ivpr1 = Text.StringTools.Chr(SSKrsysp(iPtr).yEckPtr(1))
                                    ivpr2 = Text.StringTools.Chr(SSKrsysp(iPtr).yEckPtr(2))
                                End If

                                MBLU_aufdaufnehmen(pbHolz, 32, idb, SSKrsysp(iPtr).iStdPtr, profilinfo, ivpr1,
                                                   ivpr2, BS0z.aufdf, BS0aufdf, BS0z.AUFD, BS0aufd)


                            End If

                        Next
                    Next
                End If
            Next
        End With

        csFehlerzeile = iFehlerzeileAlt

    End Sub

End Module
