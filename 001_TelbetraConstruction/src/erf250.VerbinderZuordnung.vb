' Computes a frame's partial dimensions and builds the connector assignment index for covering
' strips. VTMB_BldTeilmassBerechnung gets the frame corners, collects profile cut positions, sorts
' them, and writes up to three segment lengths per axis and reading direction into geBTM0.
' VBPR_ZuordnungIndex resets the shared lists, then runs the category passes in a fixed order. In
' the covering-strip pass, VBPR_ZuordnungIndex_Aufd gets a strip's connector profiles from
' VBPR_HoleVerbindungsProfile and uses the mitre register (VBPR_EintragGehrungVorhanden /
' VBPR_EintragGehrungAufnehmen) to handle indirect mitres once per pair. It then finds or adds
' index entries with VBPR_ZuordnungIndex_Suchen and VBPR_ZuordnungIndex_Aufnehmen. State is shared
' through the BSz counters and the BSvbIdx, BSvbGehr and BSvbDaten arrays, and every routine
' saves, sets and restores csFehlerzeile.
Imports Telbetra.Construction.Types
Imports Telbetra.Construction.Utility
Imports Telbetra.Framework.Interop


Partial Public Module erf250

    ''' <summary>
    ''' Derives segment lengths between the frame edges and the profiles inside it, separately for x
    ''' and y, and returns them scaled by 1/1000 in geBTM0.
    ''' </summary>
    Public Sub VTMB_BldTeilmassBerechnung(ByVal piDurchlauf As Short, ByRef BS0z As Tzaehler, ByRef BS0zwbld() As Tzwblendrahmen, ByRef BS0prs() As Tprs, ByRef geBTM0(,,) As Single)
        ' csFehlerzeile is saved, set to this routine's own value while it runs and restored
        ' before leaving; every routine below follows the same pattern, so any early exit must
        ' restore it too.
        Dim miFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6080202

        Dim miIIndex As Short
        Dim miJIndex As Short
        Dim miAnz As Short

        Dim jh0 As Short
        Dim jv0 As Short
        Dim miIndex As Short
        ' mxy collects x positions and mxyh y positions; slots 0 and 1 start as the frame's start
        ' and end corner, and profile positions are appended after them.
        Dim mxy(1) As Single
        Dim mxyh(1) As Single
        Dim mTeil(0) As Single
        Dim mEckkoord As New echtkoord
        Dim sRichtung As String = String.Empty

        ' geBTM0 is 2×2×3: the first index is 0 for horizontal and 1 for vertical, the second
        ' selects the reading direction, the third holds up to three segments; ReDim clears it, so
        ' unused slots stay 0.
        ReDim geBTM0(1, 1, 2)

'Ermitteln der Eckkoordinaten des Blendrahmens

        Call GRZ_fenster(piDurchlauf, BS0z.zwbld, BS0zwbld, mEckkoord, "B", "", 0, 0, 0, False)

        ' Only slots 1 upward are sorted later, so slot 0 keeps the start coordinate as the base
        ' of the first difference.
        mxy(0) = mEckkoord.ax
        mxyh(0) = mEckkoord.ay
        mxy(1) = mEckkoord.ex
        mxyh(1) = mEckkoord.ey
        jh0 = 1
        jv0 = 1

        For miIIndex = 1 To BS0z.PRS

            ' Richtung classifies the profile by its start and end point; result "1" adds its
            ' start x as a horizontal cut, "3" its start y as a vertical cut, and any other result
            ' is ignored.
            sRichtung = Richtung(BS0prs(miIIndex).koord.ax, BS0prs(miIIndex).koord.ay, BS0prs(miIIndex).koord.ex, BS0prs(miIIndex).koord.ey, 0)

            Select Case sRichtung

                Case "1"
                    jh0 = jh0 + 1
                    ReDim Preserve mxy(jh0)
                    mxy(jh0) = BS0prs(miIIndex).koord.ax

                Case "3"
                    jv0 = jv0 + 1
                    ReDim Preserve mxyh(jv0)
                    mxyh(jv0) = BS0prs(miIIndex).koord.ay

            End Select

        Next miIIndex
'Berechnen der horizontalen Teilmaße

        If jh0 > 1 Then
            ' Exchange sort putting slots 1..jh0 in ascending order; with no cut profiles jh0
            ' stays 1 and there is a single segment from start to end corner.
            For miIIndex = 1 To jh0 - 1
                For miJIndex = miIIndex + 1 To jh0
                    If mxy(miJIndex) < mxy(miIIndex) Then
                        Call Swap(mxy(miIIndex), mxy(miJIndex))
                    End If
                Next miJIndex
            Next miIIndex
        End If

        ' mTeil(i) is the gap between neighbouring sorted positions and mTeil(0) stays unused;
        ' e.g. corners 0 and 3000 with one cut at 1000 give [0,3000,1000], sorted [0,1000,3000],
        ' segments 1000 and 2000.
        ReDim mTeil(jh0)

        For miIIndex = 1 To jh0
            mTeil(miIIndex) = mxy(miIIndex) - mxy(miIIndex - 1)
        Next miIIndex

        miIndex = -1

        ' The first three segments from the low end go into geBTM0(0,0,0..2) scaled by 1/1000, so
        ' the example gives 1.0 and 2.0; any further segments are dropped by the Exit For.
        For miIIndex = 1 To jh0
            miIndex = miIndex + 1
            If miIndex > 2 Then Exit For
            geBTM0(0, 0, miIndex) = mTeil(miIIndex) / 1000
        Next miIIndex

        miIndex = -1

        ' The same segments are stored again from the high end into geBTM0(0,1,…), so the example
        ' gives 2.0 then 1.0.
        For miIIndex = jh0 To 1 Step -1
            miIndex = miIndex + 1
            If miIndex > 2 Then Exit For
            geBTM0(0, 1, miIndex) = mTeil(miIIndex) / 1000
        Next miIIndex

'Berechnen der vertikalen Teilmaße

        If jv0 > 1 Then
            For miIIndex = 1 To jv0 - 1
                For miJIndex = miIIndex + 1 To jv0
                    If mxyh(miJIndex) < mxyh(miIIndex) Then
                        Call Swap(mxyh(miIIndex), mxyh(miJIndex))
                    End If
                Next miJIndex
            Next miIIndex
        End If

        ' Same derivation for the y positions.
        ReDim mTeil(jv0)

        For miIIndex = 1 To jv0
            mTeil(miIIndex) = mxyh(miIIndex) - mxyh(miIIndex - 1)
        Next miIIndex

        miIndex = -1

        ' For the vertical axis the ascending order goes to geBTM0(1,1,…) and the reverse order to
        ' geBTM0(1,0,…), the opposite of the horizontal layout.
        For miIIndex = 1 To jv0
            miIndex = miIndex + 1
            If miIndex > 2 Then Exit For
            geBTM0(1, 1, miIndex) = mTeil(miIIndex) / 1000
        Next miIIndex

        miIndex = -1

        For miIIndex = jv0 To 1 Step -1
            miIndex = miIndex + 1
            If miIndex > 2 Then Exit For
            geBTM0(1, 0, miIndex) = mTeil(miIIndex) / 1000
        Next miIIndex

        csFehlerzeile = miFehlerzeileAlt

    End Sub
    ''' <summary>
    ''' Rebuilds the connector assignment from scratch: empties the working lists, runs the category
    ''' passes and post-processes the result.
    ''' </summary>
    Public Sub VBPR_ZuordnungIndex()
        Dim miFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6080204

        ' 106.101 Tz. 3089
        BSz.iVbGehrung = 0
        ' Each of the four lists is reset to count 0 with one initialized slot, so the passes
        ' below append from a clean state.
        ReDim BSvbGehr(1)
        Call Initialize(BSvbGehr)

        BSz.iVbZeiger = 0
        ReDim BSvbPtr(1)
        Call Initialize(BSvbPtr)

        BSz.iVbListe = 0
        ReDim BSvbListe(1)
        Call Initialize(BSvbListe)

        BSz.iVbZumSet = 0
        ReDim BSvbZumSet(1)
        Call Initialize(BSvbZumSet)
        ' 106.101 Tz. 3089
        Dim miIndex As Short
        ' Clears bZugeordnet on every index entry; afterwards only entries that
        ' VBPR_ZuordnungIndex_Suchen matched during this run carry the mark.
        For miIndex = 1 To BSz.iVbIdx
            BSvbIdx(miIndex).bZugeordnet = False
        Next miIndex
        ' Bereinigen runs with mode 1 before the passes and mode 2 after them; the passes in
        ' between share the index, mitre and data lists.
        Call VBPR_ZuordnungIndex_Bereinigen(1)

        Call VBPR_ZuordnungIndex_Aufd()
        Call VBPR_ZuordnungIndex_Ev()
        Call VBPR_ZuordnungIndex_Bldr()
        Call VBPR_ZuordnungIndex_PfRie()
        Call VBPR_ZuordnungIndex_Flg()
        Call VBPR_ZuordnungIndex_Einl()
        Call VBPR_ZuordnungIndex_Spr()

        '    1.26.01 Tz. 1305; Tz. 1281; Geht sicherste Lösung...
        Call VBPR_ZuordnungIndex_Bereinigen(2)
        ' 107.202 Tz. 3875
        If xiProgramm = 2 AndAlso CSaftmerk.material.IsAluPlus Then
            ' Runs only for program variant 2 when the material's IsAluPlus flag is set.
            VBPR_VerbindersetAuswertung()
        End If
        ' 107.202 Tz. 3875

        csFehlerzeile = miFehlerzeileAlt

    End Sub ' ZuordnungIndex

    ''' <summary>
    ''' Registers connector index entries for covering strips: first those listed in BS1aufdf (kind
    ''' 1), then the additional ones in BS1zusaufd (kind 2), each for both ends and for every
    ''' division found by RahmenTeilungen.
    ''' </summary>
    Public Sub VBPR_ZuordnungIndex_Aufd()
        Dim miFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6080206

        Dim i As Short
        Dim j As Short

        Dim miIndex As Short
        Dim miVerbinderIndex As Short

        Dim miAufD As Short
        Dim miAufdZu As Short
        Dim miWas As Short
        Dim miWasG As Short
        Dim miIdxG As Short
        Dim miAnschlussG As Short
        Dim miStdPtr As Short
        Dim miVbDoppel As Short
        Dim miVbDoppelP As Short
        Dim miVbAnzahl As Short
        Dim miIVG As Short
        Dim miIndex1 As Short
        Dim miIndexD As Short
        ' miId is the nine-slot identity of an entry; slot 7 takes the profile number and slot 8
        ' the position, 1 or 2 for an end and 100+n for the nth division.
        Dim miId(8) As Short
        Dim miIdG(8) As Short
        Dim mlWinkel As Single
        Dim msBuffer As String = String.Empty
        Dim mRTzeile(1) As RahmenTeilungsZeile
        Call Initialize(mRTzeile)
        Dim mvbpr(1) As TVerbinderAuswertungsProfile
        Call Initialize(mvbpr)
        Dim mbProfKz(1) As Boolean

        Dim miT As Short
        Dim miWiederholungen As Short
        Dim miVgIdx As Short
        Dim miVgStdPtr As Boolean
        Dim miZaehleredf250 As Short

        ' 107.001 Tz.2133

        For miIndex = 1 To BS1z.aufdf
            miWas = 1
            ' Skips list slots holding 0, strips whose kz has bit 8 set, and strips marked
            ' bGeteilt.
            If BS1aufdf(miIndex) > 0 AndAlso (Asc_C(BS1aufd(BS1aufdf(miIndex)).kz) And 8) = 0 _
                AndAlso BS1aufd(BS1aufdf(miIndex)).bGeteilt = False Then

                ' Returns the connector id of the flagged profile, its position in mvbpr
                ' (miVbDoppelP) and the count of evaluated profiles; a count of 0 skips the strip.
                miVbDoppel = VBPR_HoleVerbindungsProfile(BS1aufd(BS1aufdf(miIndex)).stdptr, miVbDoppelP, miVbAnzahl, mvbpr)

                If miVbAnzahl > 0 Then
                    Call VBPR_HoleID(miWas, BS1aufdf(miIndex), miId, 0, False)

                    For miT = 1 To 2
                        ' mbProfKz is ReDim'd for every end, so profiles skipped at end 1 are
                        ' active again at end 2.
                        Call VBPR_ZuordnungIndex_InitVbProfKz(miVbAnzahl, mvbpr)

                        ReDim mbProfKz(miVbAnzahl)

                        ' miIVG starts as the connector id; the mitre logic may lower it to 0
                        ' (search small-index entries) or -1 (no search), and it is then stored as
                        ' iPtrVbKzDo of the flagged profile.
                        miIVG = miVbDoppel
                        miId(8) = miT
                        miId(7) = 0

                        ' An end is processed only when the strip has a connector pointer for it.
                        If BS1aufd(BS1aufdf(miIndex)).vbptr(miT) > 0 Then
                            msBuffer = VBPR_ZuordnungIndex_Aufd_EckVb(BS1aufdf(miIndex), miT, BS1aufd)

                            mlWinkel = VBPR_ZuordnungIndex_Aufd_Winkel(BS1aufdf(miIndex), miT, BS1aufd)

                            ' For an indirect mitre only the flagged profile stays active; all
                            ' other profiles of the strip are marked to be skipped at this end.
                            If Left(msBuffer, 1) = "G" Then ' Indirekte Gehrung

                                For i = 1 To miVbAnzahl ' 1.50.01;ts
                                    If i <> miVbDoppelP Then
                                        mbProfKz(i) = True
                                    End If
                                Next i

                                ' If this end already appears on either side of a recorded mitre
                                ' pair it gets -1; otherwise the pair with its partner is
                                ' recorded. E.g. strip A end 2 meets strip B end 1: A records
                                ' (A,2)-(B,1), and when B end 1 is visited the lookup finds it.
                                If VBPR_EintragGehrungVorhanden(miWas, miId) Then
                                    miIVG = -1
                                Else
                                    Call VBPR_ZuordnungIndex_Aufd_Zuordnung(miWasG, miIdxG, miAnschlussG, BS1aufdf(miIndex), miT)
                                    Call VBPR_HoleID(miWasG, miIdxG, miIDg, 0, False)
                                    '1.50.01;ts
                                    miIDg(8) = miAnschlussG
                                    Call VBPR_EintragGehrungAufnehmen(miWas, miId, miWasG, miIDg)
                                    '1.50.01;ts
                                    If SSAverb(miVbDoppel).iGehrung = 0 Then
                                        miIVG = 0
                                    Else
                                        If miWasG = 1 Then
                                            miStdPtr = BS1aufd(miIdxG).stdptr
                                        Else
                                            miStdPtr = BS1zusaufd(miIdxG).stdptr
                                        End If

                                        If miVbDoppel <> VBPR_HoleVerbindungsKz(miStdPtr) Then
                                            miIVG = 0
                                        End If

                                    End If
                                End If
                            End If ' 1.50.01; 52.23 ts

                            ' Overwrites the value InitVbProfKz gave the flagged profile with the
                            ' outcome of the mitre check.
                            mvbpr(miVbDoppelP).iPtrVbKzDo = miIVG

                            For j = 1 To miVbAnzahl ' 1.50.01; ts
                                If mbProfKz(j) = False Then ' 1.50.01;ts
                                    miId(7) = mvbpr(j).iNr
                                    ' Three-way dispatch on iPtrVbKzDo: above 0 searches entries
                                    ' above 20000 or creates one, 0 searches entries below 10000,
                                    ' negative yields -1; the result, including 0 for not found,
                                    ' is handed to VBPR_ZuordnungIndex_AufnehmenZeiger.
                                    If mvbpr(j).iPtrVbKzDo > 0 Then
                                        miIndex1 = VBPR_ZuordnungIndex_Suchen(1, miWas, miId)

                                        If miIndex1 = 0 Then
                                            ' A new data record comes from
                                            ' VBPR_HoleVerbinderProfil and its index entry is
                                            ' tagged 10000 + record number;
                                            ' VBPR_ZuordnungIndex_Aufnehmen turns miIndex1 from 0
                                            ' into the new entry's index.
                                            miIndexD = VBPR_HoleVerbinderProfil()
                                            Call VBPR_ZuordnungIndex_Aufnehmen(miIndex1, 10000 + miIndexD, miWas, miId)
                                            BSvbDaten(miIndexD).iStdPtr = mvbpr(j).iPtrVbVar

                                        Else
                                            ' Entries found in mode 1 have iIdx above 20000, so
                                            ' subtracting 20000 gives the data record number.
                                            miIndexD = BSvbIdx(miIndex1).iIdx - 20000
                                        End If

                                        ' Corner string and angle are written whether the record
                                        ' is new or reused, so the last end that reaches a shared
                                        ' record sets them.
                                        BSvbDaten(miIndexD).sOnlineEckVb = msBuffer
                                        BSvbDaten(miIndexD).elaengeWinkel = mlWinkel

                                    ElseIf mvbpr(j).iPtrVbKzDo = 0 Then
                                        miIndex1 = VBPR_ZuordnungIndex_Suchen(2, miWas, miId)

                                    Else
                                        miIndex1 = -1

                                    End If

                                    Call VBPR_ZuordnungIndex_AufnehmenZeiger(miIndex1, miWas, miId, 0, 0, False)
                                End If 'mbprofkz oder VG
                            Next j
                        End If
                    Next miT


                    ReDim mRTzeile(1)
                    Call Initialize(mRTzeile)

                    ' Division key is 2000 plus the list value for listed strips; additional
                    ' strips use 3000 plus their index.
                    miVgIdx = 2000 + BS1aufdf(miIndex)
                    miVgStdPtr = False

                    ' Only the division count returned in miZaehleredf250 is used below.
                    RahmenTeilungen(miVgIdx, miVgStdPtr, miZaehleredf250, mRTzeile, BS1z, BS1bld, BS1prs, BS1bldupd, BS1aufd, BS1zusaufd, False)

                    For miT = 1 To miZaehleredf250
                        Call VBPR_ZuordnungIndex_InitVbProfKz(miVbAnzahl, mvbpr)

                        ' Division positions are numbered 101, 102, … so they never collide with
                        ' end positions 1 and 2.
                        miId(8) = 1 * 100 + miT
                        ReDim mbProfKz(miVbAnzahl)

                        For j = 1 To miVbAnzahl
                            miId(7) = mvbpr(j).iNr

                            ' Divisions have no mitre handling: iPtrVbKzDo comes from InitVbProfKz
                            ' alone, and every connector record gets "LS" with 180.
                            If mvbpr(j).iPtrVbKzDo > 0 Then
                                miIndex1 = VBPR_ZuordnungIndex_Suchen(1, miWas, miId)

                                If miIndex1 = 0 Then
                                    miIndexD = VBPR_HoleVerbinderProfil()
                                    Call VBPR_ZuordnungIndex_Aufnehmen(miIndex1, 10000 + miIndexD, miWas, miId)
                                    BSvbDaten(miIndexD).iStdPtr = mvbpr(j).iPtrVbVar

                                Else
                                    miIndexD = BSvbIdx(miIndex1).iIdx - 20000
                                End If

                                BSvbDaten(miIndexD).sOnlineEckVb = "LS"
                                BSvbDaten(miIndexD).elaengeWinkel = 180.0!

                            ElseIf mvbpr(j).iPtrVbKzDo = 0 Then
                                miIndex1 = VBPR_ZuordnungIndex_Suchen(2, miWas, miId)

                            Else
                                miIndex1 = -1

                            End If

                            Call VBPR_ZuordnungIndex_AufnehmenZeiger(miIndex1, miWas, miId, 0, 0, False)
                        Next j
                    Next miT
                End If
            End If
        Next miIndex

        For miIndex = 1 To BS1z.iAufdZus
            miWas = 2

            ' Additional strips are filtered only by bGeteilt, not by the kz bit or a zero list
            ' value.
            If BS1zusaufd(miIndex).bGeteilt = False Then
                miVbDoppel = VBPR_HoleVerbindungsProfile(BS1zusaufd(miIndex).stdptr, miVbDoppelP, miVbAnzahl, mvbpr)

                If miVbAnzahl > 0 Then
                    Call VBPR_HoleID(miWas, miIndex, miId, 0, False)

                    For miT = 1 To 2
                        Call VBPR_ZuordnungIndex_InitVbProfKz(miVbAnzahl, mvbpr)
                        ReDim mbProfKz(miVbAnzahl)

                        miIVG = miVbDoppel
                        miId(8) = miT
                        miId(7) = 0

                        If BS1zusaufd(miIndex).vbptr(miT) > 0 Then
                            msBuffer = VBPR_ZuordnungIndex_Aufd_EckVb(miIndex, miT, BS1zusaufd)

                            'TBZ  55971-2020
                            If BS1zusaufd(miIndex).iEckNr(miT) > 0 Then
                                mlWinkel = 180
                            Else
                                mlWinkel = VBPR_ZuordnungIndex_Aufd_Winkel(miIndex, miT, BS1zusaufd)
                            End If

                            If Left(msBuffer, 1) = "G" Then   ' Indirekte Gehrung

                                '1.50.01;ts
                                For i = 1 To miVbAnzahl
                                    If i <> miVbDoppelP Then
                                        mbProfKz(i) = True
                                    End If
                                Next i

                                If VBPR_EintragGehrungVorhanden(miWas, miId) Then
                                    miIVG = -1
                                Else
                                    ' The partner lookup uses the index returned by
                                    ' MBEV_Laenge_UrIdx rather than the additional strip's own
                                    ' index; j is only borrowed here and is reset by the For loop
                                    ' below.
                                    j = MBEV_Laenge_UrIdx(miIndex, BS1z, BS1kpmaufd)
                                    Call VBPR_ZuordnungIndex_Aufd_Zuordnung(miWasG, miIdxG, miAnschlussG, j, miT)
                                    Call VBPR_HoleID(miWasG, miIdxG, miIDg, 0, False)
                                    miIDg(8) = miAnschlussG
                                    Call VBPR_EintragGehrungAufnehmen(miWas, miId, miWasG, miIDg)

                                    If SSAverb(miVbDoppel).iGehrung = 0 Then
                                        miIVG = 0
                                    Else
                                        If miWasG = 1 Then
                                            miStdPtr = BS1aufd(miIdxG).stdptr
                                        Else
                                            miStdPtr = BS1zusaufd(miIdxG).stdptr
                                        End If
                                        miIDg(8) = miAnschlussG
                                        If miVbDoppel <> VBPR_HoleVerbindungsKz(miStdPtr) Then
                                            miIVG = 0
                                        End If
                                    End If
                                End If
                            End If '1.50.01; 52.23 ts

                            mvbpr(miVbDoppelP).iPtrVbKzDo = miIVG
                            For j = 1 To miVbAnzahl '1.50.01;ts
                                If mbProfKz(j) = False Then '1.50.01;ts
                                    miId(7) = mvbpr(j).iNr
                                    If mvbpr(j).iPtrVbKzDo > 0 Then
                                        miIndex1 = VBPR_ZuordnungIndex_Suchen(1, miWas, miId)
                                        If miIndex1 = 0 Then
                                            miIndexD = VBPR_HoleVerbinderProfil()
                                            Call VBPR_ZuordnungIndex_Aufnehmen(miIndex1, 10000 + miIndexD, miWas, miId)
                                            BSvbDaten(miIndexD).iStdPtr = mvbpr(j).iPtrVbVar
                                        Else
                                            miIndexD = BSvbIdx(miIndex1).iIdx - 20000
                                        End If

                                        BSvbDaten(miIndexD).sOnlineEckVb = msBuffer
                                        BSvbDaten(miIndexD).elaengeWinkel = mlWinkel

                                    ElseIf mvbpr(j).iPtrVbKzDo = 0 Then
                                        miIndex1 = VBPR_ZuordnungIndex_Suchen(2, miWas, miId)

                                    Else
                                        miIndex1 = -1

                                    End If
                                    Call VBPR_ZuordnungIndex_AufnehmenZeiger(miIndex1, miWas, miId, 0, 0, False)
                                End If

                            Next j

                        End If
                    Next miT

                    ReDim mRTzeile(1)
                    Call Initialize(mRTzeile)

                    miVgIdx = 3000 + miIndex
                    miVgStdPtr = False

                    RahmenTeilungen(miVgIdx, miVgStdPtr, miZaehleredf250, mRTzeile, BS1z, BS1bld, BS1prs, BS1bldupd, BS1aufd, BS1zusaufd, False)

                    For miT = 1 To miZaehleredf250

                        Call VBPR_ZuordnungIndex_InitVbProfKz(miVbAnzahl, mvbpr)

                        miId(8) = 1 * 100 + miT

                        ReDim mbProfKz(miVbAnzahl)

                        For j = 1 To miVbAnzahl
                            miId(7) = mvbpr(j).iNr

                            If mvbpr(j).iPtrVbKzDo > 0 Then

                                miIndex1 = VBPR_ZuordnungIndex_Suchen(1, miWas, miId)

                                If miIndex1 = 0 Then

                                    miIndexD = VBPR_HoleVerbinderProfil()
                                    Call VBPR_ZuordnungIndex_Aufnehmen(miIndex1, 10000 + miIndexD, miWas, miId)
                                    BSvbDaten(miIndexD).iStdPtr = mvbpr(j).iPtrVbVar

                                Else
                                    miIndexD = BSvbIdx(miIndex1).iIdx - 20000
                                End If

                                BSvbDaten(miIndexD).sOnlineEckVb = "LS"
                                BSvbDaten(miIndexD).elaengeWinkel = 180.0!

                            ElseIf mvbpr(j).iPtrVbKzDo = 0 Then

                                miIndex1 = VBPR_ZuordnungIndex_Suchen(2, miWas, miId)

                            Else

                                miIndex1 = -1

                            End If

                            Call VBPR_ZuordnungIndex_AufnehmenZeiger(miIndex1, miWas, miId, 0, 0, False)
                        Next j
                    Next miT 'aufdeckelung bei teilung

                End If
            End If

        Next miIndex

        ' 107.001 Tz.2133

        csFehlerzeile = miFehlerzeileAlt

    End Sub ' ZuordnungIndex_Aufd

    ''' <summary>
    ''' Builds the corner-connection string for one end of a strip from its kz bits and the end's
    ''' connector pointer.
    ''' </summary>
    Public Function VBPR_ZuordnungIndex_Aufd_EckVb(ByVal piIdx As Short, ByVal piLage As Short, ByRef BS0aufd() As Taufdopplung) As String
        Dim miFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6080208

        Dim miKz As Short
        Dim miPtr As Short
        Dim msEckVb As String = String.Empty

        msEckVb = "  "

        miKz = Asc_C(BS0aufd(piIdx).kz)
        miPtr = BS0aufd(piIdx).vbptr(piLage)

        ' kz bit 1 chooses between BS1iverb and BS1zkverb for end 1, bit 128 for end 2; the vbptr
        ' of that end indexes the chosen table, whose ptr goes to STDK_Eckverb_Get.
        If piLage = 1 Then
            If (miKz And 1) = 0 Then
                msEckVb = STDK_Eckverb_Get(BS1iverb(miPtr).ptr, 1)

            Else
                msEckVb = STDK_Eckverb_Get(BS1zkverb(miPtr).ptr, 1)

            End If
        Else

            If (miKz And 128) = 0 Then
                msEckVb = STDK_Eckverb_Get(BS1iverb(miPtr).ptr, 1)

            Else
                msEckVb = STDK_Eckverb_Get(BS1zkverb(miPtr).ptr, 1)

            End If
        End If

        ' piLage*2 tests bit 2 for end 1 and bit 4 for end 2; e.g. kz code 130 reads end 1 from
        ' BS1iverb and appends "F", and reads end 2 from BS1zkverb without "F".
        If (miKz And (piLage * 2)) > 0 Then
            msEckVb = msEckVb & "F"
        End If

        VBPR_ZuordnungIndex_Aufd_EckVb = msEckVb
        csFehlerzeile = miFehlerzeileAlt

    End Function 'ZuordnungIndex_Aufd_EckVb

    ''' <summary>
    ''' Angle at one end of a strip between the frame segment it sits on and the neighbouring
    ''' segment.
    ''' </summary>
    Public Function VBPR_ZuordnungIndex_Aufd_Winkel(ByVal piIdx As Short, ByVal piLage As Short, ByRef BS0aufd() As Taufdopplung) As Single
        Dim miFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6080210

        Dim miIdxvzw As Short
        Dim miIdxnzw As Short

        ' At end 1 the strip's segment is the successor and its predecessor is looked up; at end 2
        ' it is the predecessor and its successor is looked up, so the angle routine always gets
        ' predecessor first.
        If piLage = 1 Then
            miIdxnzw = BS0aufd(piIdx).snr
            miIdxvzw = Vorgaengerzwbld(miIdxnzw, 1, BS1zwbld)

        Else

            miIdxvzw = BS0aufd(piIdx).snr
            miIdxnzw = Nachfolgerzwbld(miIdxvzw, 1, BS1zwbld)

        End If


        VBPR_ZuordnungIndex_Aufd_Winkel = VBPR_ZuordnungIndex_Winkel(CStr(BS1zwbld(miIdxvzw).typ),
                                          BS1zwbld(miIdxvzw).aussen,
                                          BS1zwbld(miIdxvzw).ptr,
                                          CStr(BS1zwbld(miIdxnzw).typ),
                                          BS1zwbld(miIdxnzw).aussen,
                                          BS1zwbld(miIdxnzw).ptr)
        csFehlerzeile = miFehlerzeileAlt

    End Function ' ZuordnungIndex_Aufd_Winkel

    ''' <summary>
    ''' Appends one mitre pair: kind and nine-slot identity of this end and of the partner end, with
    ''' BSz.iVbGehrung as the count.
    ''' </summary>
    Public Sub VBPR_EintragGehrungAufnehmen(ByVal piWas As Short,
                                            ByRef piId() As Short,
                                            ByVal piWasG As Short,
                                            ByRef piIdG() As Short)
        Dim miFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6080212

        Dim miIndex As Short

        BSz.iVbGehrung = BSz.iVbGehrung + 1
        ReDim Preserve BSvbGehr(BSz.iVbGehrung)
        Call Initialize(BSvbGehr)

        BSvbGehr(BSz.iVbGehrung).iWas = piWas
        BSvbGehr(BSz.iVbGehrung).iWasG = piWasG

        For miIndex = 0 To 8
            BSvbGehr(BSz.iVbGehrung).iId(miIndex) = piId(miIndex)
            BSvbGehr(BSz.iVbGehrung).iIdG(miIndex) = piIdG(miIndex)
        Next miIndex

        csFehlerzeile = miFehlerzeileAlt

    End Sub 'ZuordnungIndex_EintragGehrungAufnehmen

    ''' <summary>
    ''' True when the given identity matches either side of any recorded mitre pair in all nine
    ''' slots.
    ''' </summary>
    Public Function VBPR_EintragGehrungVorhanden(ByVal piWas As Short,
                                                 ByRef piId() As Short) As Boolean
        Dim miFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6080214

        Dim vbProfIndex As Short
        Dim idIrtum As Short 'Gleichzeitig wird Irtum als Steuervariable verwendet!
        Dim bGefunden As Boolean

        VBPR_EintragGehrungVorhanden = False

        ' Linear scan; the own side is checked first, then the partner side, and the first full
        ' match ends the loop.
        For vbProfIndex = 1 To BSz.iVbGehrung

            If BSvbGehr(vbProfIndex).iWas = piWas Then

                bGefunden = True
                For idIrtum = 0 To 8

                    If BSvbGehr(vbProfIndex).iId(idIrtum) <> piId(idIrtum) Then
                        bGefunden = False
                        Exit For
                    End If
                Next idIrtum

                If bGefunden = True Then
                    VBPR_EintragGehrungVorhanden = True
                    Exit For
                End If
            End If

            'Auch vergleichen, ob ein indirekte Gehrung vorhanden ist
            If BSvbGehr(vbProfIndex).iWasG = piWas Then
                bGefunden = True
                For idIrtum = 0 To 8
                    If BSvbGehr(vbProfIndex).iIdG(idIrtum) <> piId(idIrtum) Then
                        bGefunden = False
                        Exit For
                    End If
                Next idIrtum

                If bGefunden = True Then
                    VBPR_EintragGehrungVorhanden = True
                    Exit For
                End If
            End If
        Next vbProfIndex

        csFehlerzeile = miFehlerzeileAlt

    End Function 'ZuordnungIndex_EintragGehrungVorhanden

    ''' <summary>
    ''' Lists the connector profiles of a bar definition and returns the connector id of the profile
    ''' carrying the connector flag.
    ''' </summary>
    Public Function VBPR_HoleVerbindungsProfile(ByVal piStdPtr As Short,
                                                ByRef piIdxVbKz As Short,
                                                ByRef piAnz As Short,
                                                ByRef ptVbProf() As TVerbinderAuswertungsProfile) As Short
        Dim miFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6080216

        ' All outputs are reset first, so nothing from a previous call remains.
        VBPR_HoleVerbindungsProfile = 0

        piIdxVbKz = 0
        piAnz = 0
        ReDim ptVbProf(1)
        Call Initialize(ptVbProf)

        Dim hIndex As Short
        Dim hIndex2 As Short
        Dim hAnzahl As Short
        Dim hIndexHP As Short
        Dim hIndexHPP As Short

        ' A zero pointer returns -1 with count 0, which makes the caller skip the strip.
        If piStdPtr = 0 Then
            VBPR_HoleVerbindungsProfile = -1

        Else

            If SSKhpv(piStdPtr).bIstProfilBgrp = True Then
                hAnzahl = 0
                For hIndex = 1 To SSKhpv(piStdPtr).iBpanz
                    hIndex2 = SSKhpv(piStdPtr).iBpptr + (hIndex - 1)
                    ' Only members of art "H" are counted, and iNr is the position among them;
                    ' e.g. members H, other, H give iNr 1 and 2.
                    If SSKbp(hIndex2).sProfArt = "H" Then
                        hIndexHPP = SSKhpv(SSKbp(hIndex2).iPtrHP).iPtrHP
                        hAnzahl = hAnzahl + 1
                        If SSKbp(hIndex2).bVerbinderKzAuswerten = True Then
                            piAnz = piAnz + 1
                            ReDim Preserve ptVbProf(piAnz)
                            Call Initialize(ptVbProf)
                            ptVbProf(piAnz).iNr = hAnzahl
                            ptVbProf(piAnz).iPtrVbVar = SSKhp(hIndexHPP).iPtrVbKzVar
                            ptVbProf(piAnz).iPtrVbKz = SSAverbvar(SSKhp(hIndexHPP).iPtrVbKzVar).iPtrVb
                        End If
                    End If
                    ' The flag is checked for every member and takes the bar of the most recent
                    ' "H" member; piIdxVbKz becomes the current count, i.e. the flagged profile's
                    ' position in ptVbProf.
                    If SSKbp(hIndex2).bHatVerbinderKz = True Then
                        hIndexHP = hIndexHPP
                        piIdxVbKz = piAnz
                    End If
                Next hIndex

            Else
                ' A single profile yields one entry with iNr 0 at position 1.
                hIndexHP = SSKhpv(piStdPtr).iPtrHP
                piAnz = 1
                ptVbProf(piAnz).iNr = 0
                ptVbProf(piAnz).iPtrVbVar = SSKhp(hIndexHP).iPtrVbKzVar
                ptVbProf(piAnz).iPtrVbKz = SSAverbvar(SSKhp(hIndexHP).iPtrVbKzVar).iPtrVb
                piIdxVbKz = 1
            End If
            ' Returns 0 when the chosen bar has no connector variant.
            If SSKhp(hIndexHP).iPtrVbKzVar > 0 Then
                VBPR_HoleVerbindungsProfile = SSAverbvar(SSKhp(hIndexHP).iPtrVbKzVar).iPtrVb

            End If
        End If

        csFehlerzeile = miFehlerzeileAlt

    End Function 'ZuordnungIndex_HoleVerbindungsProfile

    ''' <summary>
    ''' Looks up the index entry with the given kind and identity; mode 1 accepts iIdx above 20000,
    ''' mode 2 iIdx between 1 and 9999.
    ''' </summary>
    Public Function VBPR_ZuordnungIndex_Suchen(ByVal piAktion As Short, ByVal piWas As Short, ByRef piId() As Short) As Short
        Dim miFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6080218

        Dim piIndex1 As Short
        Dim piIndex2 As Short
        Dim bGefunden As Boolean

        ' 106.022 Tz. 3063 ( 1.26.01 Tz. 1281 )
        For piIndex1 = 1 To BSz.iVbIdx
            ' A match needs an occupied entry of the same kind with all nine identity slots equal.
            If BSvbIdx(piIndex1).bBelegt = True AndAlso BSvbIdx(piIndex1).iWas = piWas Then
                bGefunden = True
                For piIndex2 = 0 To 8
                    If BSvbIdx(piIndex1).iId(piIndex2) <> piId(piIndex2) Then
                        bGefunden = False
                        Exit For
                    End If
                Next piIndex2
                If bGefunden = True Then
                    ' Außerdem noch prüfen, ob Indexsatz von geeignetem Typ,
                    ' dh. für Stangen, die in iverb verarbeitet werden, die 20000 passiert wurde,
                    ' für alle anderen eben unter 10000
                    bGefunden = False
                    ' An identity match of the wrong type does not stop the scan; later entries
                    ' are still checked.
                    If piAktion = 1 AndAlso BSvbIdx(piIndex1).iIdx > 20000 Then
                        bGefunden = True
                    ElseIf piAktion = 2 AndAlso BSvbIdx(piIndex1).iIdx > 0 AndAlso BSvbIdx(piIndex1).iIdx < 10000 Then
                        bGefunden = True
                    End If
                    If bGefunden = True Then
                        VBPR_ZuordnungIndex_Suchen = piIndex1
                        Dim piIndexW As Short

                        piIndexW = piIndex1
                        ' Marks the found entry and every entry reached through iWptr as assigned,
                        ' stopping at a pointer of 0.
                        Do
                            ' 1.47.12 TS
                            BSvbIdx(piIndexW).bZugeordnet = True
                            piIndexW = BSvbIdx(piIndexW).iWptr

                        Loop While piIndexW <> 0
                        ' 106.022 Tz. 3063 ( 1.26.01 Tz. 1281 )

                        csFehlerzeile = miFehlerzeileAlt
                        ' csFehlerzeile is restored just above because this exit skips the restore
                        ' at the end.
                        Exit Function
                    End If
                End If
            End If
        Next piIndex1
        ' 0 means no suitable entry exists.
        VBPR_ZuordnungIndex_Suchen = 0

        csFehlerzeile = miFehlerzeileAlt

    End Function ' ZuordnungIndex_Suchen

    ''' <summary>
    ''' Adds an index entry, either as the head of a new chain (piLastIdx 0) or appended after
    ''' piLastIdx.
    ''' </summary>
    Public Sub VBPR_ZuordnungIndex_Aufnehmen(ByRef piLastIdx As Short, 'muss Parameter sein!
                                             ByVal piIdx As Short,
                                             ByVal piWas As Short,
                                             ByRef piId() As Short)
        Dim miFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6080220

        Dim piIndex1 As Short
        Dim piNeu As Short

        'TBZ 39127
        piNeu = VBPR_HoleVerbinderProfilIndex()
        ' Only a chain head receives kind and identity; appended entries are reached through the
        ' head.
        If piLastIdx = 0 Then
            BSvbIdx(piNeu).iWas = piWas
            For piIndex1 = 0 To 8
                BSvbIdx(piNeu).iId(piIndex1) = piId(piIndex1)
            Next piIndex1
        End If
        BSvbIdx(piNeu).iIdx = piIdx
        BSvbIdx(piNeu).iWptr = 0
        ' Appending links both ways: the previous entry's iWptr points forward and the new entry's
        ' iZptr points back.
        If piLastIdx = 0 Then
            BSvbIdx(piNeu).iZptr = 0
        Else
            BSvbIdx(piLastIdx).iWptr = piNeu
            BSvbIdx(piNeu).iZptr = piLastIdx
        End If

        ' Returning the new slot through piLastIdx lets the next call append after it; callers
        ' such as VBPR_ZuordnungIndex_Aufd then pass it on as the entry's index.
        piLastIdx = piNeu
        csFehlerzeile = miFehlerzeileAlt

    End Sub ' ZuordnungIndex_Aufnehmen

End Module
