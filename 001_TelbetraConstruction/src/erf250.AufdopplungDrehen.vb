' Cleans up chains of Zusatzprofil assignments, rebinds Montageblendrahmen entries to the
' Blendrahmen that carries the post, corrects the intersection points of aluminium post
' connections, and works out which field number each Aufdopplung gets when its Ausschnitt is
' turned. All data lives in module-level arrays (BS0*, BS1*, BS2*, BS*) or arrives as ByRef
' arrays, and every loop runs from index 1 up to a stored counter. AUFD_Drehen calls
' AUFD_Drehen_FeldNr once per Aufdopplung, and that function filters candidate frames and profiles
' through AUFD_Drehen_Ergebnis_Zutreffend. MBPF_KorrekturAlu gets its shifted post edges from
' MBPF_KorrekturAlu_Pfosten. Every routine saves csFehlerzeile, sets its own marker and restores
' the saved value on every exit path, so nested calls hand the caller's marker back unchanged.
Imports System.Math

Imports Telbetra.Construction.Types

Partial Module erf250

#Region "ZUSATZPPROFILE: Zuordnungen bereinigen"
    ''' <summary>
    ''' Frees every chain whose head entry is in use (bBelegt), has iWas &gt; 0 and was not marked
    ''' bZugeordnet. Because ZPPR_Loeschen also clears bBelegt on the later members of the chain,
    ''' those members fail the test when the loop reaches them, so no chain is walked twice.
    ''' </summary>
    Public Sub ZPPR_ZuordnungIndex_Bereinigen(ByRef BS0z As Tzaehler, ByRef BS0zpIdx() As TZusatzZumProfilIndex, _
                                             ByRef BS0zpProf() As TZusatzZumProfil)
        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6080184
        Dim iIdx As Int16
        Dim iPtrZP As Int16

        For iIdx = 1 To BS0z.iZpIdx
            If BS0zpIdx(iIdx).iWas > 0 AndAlso BS0zpIdx(iIdx).bBelegt AndAlso Not BS0zpIdx(iIdx).bZugeordnet Then
                ' ZPPR_Loeschen resets its ByRef argument to 0, so it receives a copy; passing
                ' iIdx itself would reset the For counter and restart the scan.
                iPtrZP = iIdx
                ZPPR_Loeschen(iPtrZP, BS0zpIdx, BS0zpProf)
            End If
        Next

        csFehlerzeile = iFehlerzeileAlt
    End Sub

    ''' <summary>Zusatzkörper Zuordnungen aus der Kette nehmen und Liste freigeben</summary>
    Public Sub ZPPR_Loeschen(ByRef piPtrZP As Int16, _
                             ByRef BS0zpIdx() As TZusatzZumProfilIndex, ByRef BS0zpProf() As TZusatzZumProfil)
        ' Walks the chain that starts at piPtrZP through iWptr until a 0 link and marks every
        ' entry free. The caller's pointer is zeroed afterwards so it cannot be used again. A
        ' start of 0 means there is no chain and returns at once.
        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6080186
        If piPtrZP = 0 Then
            csFehlerzeile = iFehlerzeileAlt
            Exit Sub
        End If
        Dim iIdxWutNext As Int16 = piPtrZP
        ' The Do...Loop While body runs before the test, so the start entry is always freed; that
        ' is safe only because a 0 start was rejected above.
        Do
            BS0zpIdx(iIdxWutNext).bBelegt = False
            'Zuordnungs-Eintrag in Profile freigeben/schliessen
            If BS0zpIdx(iIdxWutNext).iIdx > 10000 Then
                ' An iIdx above 10000 encodes a slot in BS0zpProf, offset by 10000. For example,
                ' iIdx 10003 frees BS0zpProf(3). Smaller values refer to no profile slot and leave
                ' BS0zpProf untouched.
                BS0zpProf(BS0zpIdx(iIdxWutNext).iIdx - 10000).bBelegt = False
            End If
            iIdxWutNext = BS0zpIdx(iIdxWutNext).iWptr
        Loop While iIdxWutNext <> 0

        piPtrZP = 0    'Zeiger deaktivieren

        csFehlerzeile = iFehlerzeileAlt
    End Sub
#End Region

    ''' <summary>Blendrahmen-Anschlüssen Teil "Pf" einer Montageblendrahmenverbindung zuordnen, Montageblendrahmensverbindung korrigieren</summary>
    Public Sub VTMB_Ablauf_PruefeBldAnPf(ByRef BS0z As Tzaehler, ByRef BS0bld() As Tblendrahmen, _
                                         ByRef BS0zverb() As Tzverbindung, ByRef BS0pmbld() As Tprsmachtbld)
        ' For each Montageblendrahmen entry, and for its left (snrl) and right (snrr) Blendrahmen,
        ' walks that frame's ring of wptr links. It collects the frames in the same Schicht whose
        ' connection points back to the post as snr = -pnr. The side reference is replaced only
        ' when exactly one such frame exists; with zero or several matches the entry keeps its
        ' original frame.
        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6080188
        Dim iPtrPmBld, iD, iP As Int16
        Dim iPtrBld As Int16
        Dim iPtrWut, iFP As Int16
        Dim iZ As Int16
        Dim sahBlPf(2) As Int16
        Dim sahPmbldBm(2) As Int16
        'Liste der Blendrähme, die einem Montageblendrahmen-Eintrag zugeordnet sind
        Dim s2bm(1) As Int16

        '  /pfosten der gleichen schicht anschluß zuweisen/
        sahBlPf(1) = 6
        ' The two masks test kz bit groups: 6 covers bits 2 and 4, 24 covers bits 8 and 16. Index
        ' iD also selects vbptr(iD), so each mask is paired with one connection end.
        sahBlPf(2) = 24

        For iPtrPmBld = 1 To BS0z.pmbld
            iP = BS0pmbld(iPtrPmBld).pnr
            ' Both side frames are copied before either is overwritten, so the right side is still
            ' searched from the original snrr even after snrl has been replaced.
            sahPmbldBm(1) = BS0pmbld(iPtrPmBld).snrl
            sahPmbldBm(2) = BS0pmbld(iPtrPmBld).snrr

            'Loop über Blendrahmens-Teil an linker und rechter Seite
            For iFP = 1 To 2
                ' Only frames whose kz carries bit 32 are re-checked; other sides keep their
                ' current frame.
                If (Asc_C(BS0bld(sahPmbldBm(iFP)).kz) And 32) > 0 Then
                    iPtrBld = sahPmbldBm(iFP)
                    'Blendrähme der selben Schicht suchen
                    iPtrWut = iPtrBld
                    ' iZ restarts at 0 for each side. s2bm keeps its old contents, but only
                    ' s2bm(1) is read, and only when iZ = 1.
                    iZ = 0
                    Do
                        If BS0bld(iPtrWut).snr = BS0bld(sahPmbldBm(iFP)).snr Then
                            'gleiche Schicht
                            For iD = 1 To 2
                                If (Asc_C(BS0bld(iPtrWut).kz) And sahBlPf(iD)) > 0 _
                                AndAlso BS0zverb(BS0bld(iPtrWut).vbptr(iD)).snr = -iP Then
                                    iZ = iZ + 1
                                    'Pfosten gefunden und zuordnen
                                    ReDim Preserve s2bm(iZ)
                                    s2bm(iZ) = iPtrWut
                                    ' One matching connection end is enough to record the frame
                                    ' once, so a frame matching on both ends is not counted twice.
                                    Exit For
                                End If
                            Next
                        End If
                        'Zeiger weiterschalten
                        iPtrWut = BS0bld(iPtrWut).wptr
                    Loop While iPtrWut <> iPtrBld

                    ' Traversal of the ring ends when wptr comes back to the start frame, so the
                    ' start frame itself is among the candidates.
                    If iZ = 1 Then
                        'pfosten kann eingetragen werden, die zuordnung ist 1:1
                        If iFP = 1 Then
                            BS0pmbld(iPtrPmBld).snrl = s2bm(iZ)
                        Else
                            BS0pmbld(iPtrPmBld).snrr = s2bm(iZ)
                        End If
                    End If
                End If
            Next
        Next

        csFehlerzeile = iFehlerzeileAlt
    End Sub

    ''' <summary>A251_AX: Prüfen ob alle aufdopplungen systeme besitzen</summary>
    Public Function VTMB_FlgSystemeVorhanden() As Boolean
        ' Returns False as soon as one BSfeldueb entry has fsys(1) = 0. With no entries (feldueb =
        ' 0) the loop does not run and the result stays True.
        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6080190
        Dim iI As Int16
        VTMB_FlgSystemeVorhanden = True

        For iI = 1 To BSz.feldueb
            If BSfeldueb(iI).fsys(1) = 0 Then
                VTMB_FlgSystemeVorhanden = False
                Exit For
            End If
        Next iI

        csFehlerzeile = iFehlerzeileAlt
    End Function

#Region "MBPF: Koord"
    ''' <summary>Erf.050.3500: Schnittpunkte der Alu-Verbindungen von Pfosten am Montageblendrahmen korrigieren</summary>
    Public Sub MBPF_KorrekturAlu()
        ' For each post in BS2prs and each side Ea (1 = left, 2 = right), finds the matching
        ' Montageblendrahmen entry and picks the farther of its two frames. It intersects the
        ' shifted post edges from MBPF_KorrekturAlu_Pfosten with that frame's outer edge and
        ' writes the results into points 1 and 2 of the post's connection in BS2iverb.
        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6080192
        Dim iPrs As Int16
        Dim Ea As Int16	'Seite (1=links, 2=rechts)
        Dim iNrBldPm, iBld As Int16
        Dim iNrBmFd As Int16

        Dim sahLageLR(2) As Int16
        ' Per-side masks: left checks bits 1 and 2, right checks bits 4 and 8, each combined with
        ' the side's connection bit 16 or 32.
        Const sVB_LageLLR As Int16 = 1 + 2
        Const sVB_LageLRR As Int16 = 4 + 8

        Dim sahVbPf(2) As Int16
        Const sVB_LageVbPfLk As Int16 = 16  'Kennung in Pfostenschnitt
        Const sVB_LageVbPfRe As Int16 = 32  'Kennung in Pfostenschnitt

        'Liste der Blendrähme, die einem Montageblendrahmen-Eintrag zugeordnet sind
        Dim piBlPm(2) As Int16

        'Schnittkoordinaten für Ablauf vorbereiten
        Dim PfKo_VorneX, PfKo_VorneY As Single
        Dim PfKo_HintenX, PfKo_HintenY As Single
        Dim kreisX(2) As Single
        Dim kreisY(2) As Single
        Dim schnittX, schnittY As Single
        Dim laenge1(2) As Single
        Dim laenge2(2) As Single

        Dim AlKo As New echtkoord

        sahLageLR(1) = sVB_LageLLR
        sahLageLR(2) = sVB_LageLRR
        sahVbPf(1) = sVB_LageVbPfLk
        sahVbPf(2) = sVB_LageVbPfRe

        '1. Gesamte Pfosten-Liste durchlaufen
        For iPrs = 1 To BS2z.PRS

            '2. Laufvar. für schleife links/rechts
            For Ea = 1 To 2

                ' iBld first holds a BS2pmbld index and is later reused as a BS2bld index for the
                ' chosen frame. It is reset here so a side without a matching entry does nothing.
                iBld = 0

                'pruefen ob pfosten mit alu-verbinungen
                If (Asc_C(BS2prs(iPrs).hz) And (sahLageLR(Ea) + sahVbPf(Ea))) = sahVbPf(Ea) AndAlso _
                   BS2prs(iPrs).vbptr(Ea) > 0 Then
                    ' The connection must exist and its tnr(1) must be positive before any
                    ' geometry is computed.
                    If BS2iverb(BS2prs(iPrs).vbptr(Ea)).tnr(1) > 0 Then

                        'zugehörigen blendrahmen ermitteln
                        For iNrBldPm = 1 To BS2z.pmbld
                            ' The first entry that matches wins: kz not "F", same post, lage equal
                            ' to the side as text, and fall "1". Str(1) yields " 1", so Trim is
                            ' needed to compare against "1".
                            If BS2pmbld(iNrBldPm).kz <> "F" AndAlso _
                               BS2pmbld(iNrBldPm).pnr = iPrs AndAlso _
                               BS2pmbld(iNrBldPm).lage = Trim(Str(Ea)) AndAlso _
                               BS2pmbld(iNrBldPm).fall = "1" Then
                                iBld = iNrBldPm
                                Exit For
                            End If
                        Next

                        'blendrahmen gefunden
                        If iBld > 0 Then
                            'montageprofile blendrahmen speichern
                            piBlPm(1) = BS2pmbld(iBld).snrl
                            piBlPm(2) = BS2pmbld(iBld).snrr

                            ' The front point is the post's end on the left side and its start on
                            ' the right side. The back point is the opposite end and later decides
                            ' between two circle intersections.
                            If Ea = 1 Then
                                PfKo_VorneX = BS2prs(iPrs).koord.ex
                                PfKo_VorneY = BS2prs(iPrs).koord.ey
                                PfKo_HintenX = BS2prs(iPrs).koord.ax
                                PfKo_HintenY = BS2prs(iPrs).koord.ay
                            Else
                                PfKo_VorneX = BS2prs(iPrs).koord.ax
                                PfKo_VorneY = BS2prs(iPrs).koord.ay
                                PfKo_HintenX = BS2prs(iPrs).koord.ex
                                PfKo_HintenY = BS2prs(iPrs).koord.ey
                            End If

                            'Lotpunkte auf beiden Blendrahmen bestimmen
                            For iNrBmFd = 1 To 2

                                ' Type "l" is handled as a straight outer edge. Any other type is
                                ' projected onto the arc whose centre and radius come from BSbogen
                                ' via ptr.
                                If BS2bld(piBlPm(iNrBmFd)).typ = "l" Then
                                    'pmalu, aussen
                                    Lot(BS2bld(piBlPm(iNrBmFd)).aussen.ax, BS2bld(piBlPm(iNrBmFd)).aussen.ay, _
                                        BS2bld(piBlPm(iNrBmFd)).aussen.ex, BS2bld(piBlPm(iNrBmFd)).aussen.ey, _
                                        PfKo_VorneX, PfKo_VorneY, _
                                        laenge1(iNrBmFd), laenge2(iNrBmFd))

                                Else
                                    'pmalu, aussen
                                    LotBogen(BS2bld(piBlPm(iNrBmFd)).typ, _
                                             BS2bld(piBlPm(iNrBmFd)).aussen.ax, BS2bld(piBlPm(iNrBmFd)).aussen.ay, _
                                             BS2bld(piBlPm(iNrBmFd)).aussen.ex, BS2bld(piBlPm(iNrBmFd)).aussen.ey, _
                                             BSbogen(BS2bld(piBlPm(iNrBmFd)).ptr).mpx, BSbogen(BS2bld(piBlPm(iNrBmFd)).ptr).mpy, _
                                             BSbogen(BS2bld(piBlPm(iNrBmFd)).ptr).radius, 0, _
                                             PfKo_VorneX, PfKo_VorneY, laenge1(iNrBmFd), laenge2(iNrBmFd), _
                                             False, 0, 0)

                                End If

                            Next

                            'Der weiter entfernte Blendrahmen wird verwendet
                            If AbstandAnachB(PfKo_VorneX, PfKo_VorneY, laenge1(1), laenge2(1)) > AbstandAnachB(PfKo_VorneX, PfKo_VorneY, laenge1(2), laenge2(2)) Then
                                ' Lot returns the foot point in laenge1/laenge2, so each distance
                                ' is measured from the front point to its foot point on one frame.
                                ' On a tie the second frame is used.
                                iBld = piBlPm(1)
                            Else
                                iBld = piBlPm(2)
                            End If

                            'schnittpunkt Oberkante
                            AlKo = MBPF_KorrekturAlu_Pfosten(iPrs, 1)

                            If BS2bld(iBld).typ = "l" Then
                                'pmalu
                                Schnittlinielinie(BS2bld(iBld).aussen.ax, BS2bld(iBld).aussen.ay, _
                                                  BS2bld(iBld).aussen.ex, BS2bld(iBld).aussen.ey, _
                                                  AlKo.ax, AlKo.ay, _
                                                  AlKo.ex, AlKo.ey, _
                                                  schnittX, schnittY, False)

                            Else
                                'pmalubog
                                Schnittkreislinie(AlKo.ax, AlKo.ay, AlKo.ex, AlKo.ey, _
                                                  BSbogen(BS2bld(iBld).ptr).mpx, BSbogen(BS2bld(iBld).ptr).mpy, BSbogen(BS2bld(iBld).ptr).radius, _
                                                  kreisX(1), kreisY(1), kreisX(2), kreisY(2), _
                                                  1, 0, 0, 0, 0, False, 0.01F)

                                ' A line can cut a circle twice. The intersection nearer the
                                ' post's back point is kept.
                                If AbstandAnachB(PfKo_HintenX, PfKo_HintenY, kreisX(1), kreisY(1)) < AbstandAnachB(PfKo_HintenX, PfKo_HintenY, kreisX(2), kreisY(2)) Then
                                    schnittX = kreisX(1)
                                    schnittY = kreisY(1)
                                Else
                                    schnittX = kreisX(2)
                                    schnittY = kreisY(2)
                                End If
                            End If

                            ' Point 1 of the connection receives the intersection with edge 1 of
                            ' the shifted post.
                            BS2iverb(BS2prs(iPrs).vbptr(Ea)).x(1) = schnittX
                            BS2iverb(BS2prs(iPrs).vbptr(Ea)).y(1) = schnittY

                            'schnittpunkt UNTERKANTE
                            AlKo = MBPF_KorrekturAlu_Pfosten(iPrs, 2)

                            ' The same intersection as above, repeated for edge 2 of the shifted
                            ' post.
                            If BS2bld(iBld).typ = "l" Then
                                'pmalu
                                Schnittlinielinie(BS2bld(iBld).aussen.ax, BS2bld(iBld).aussen.ay, _
                                                  BS2bld(iBld).aussen.ex, BS2bld(iBld).aussen.ey, _
                                                  AlKo.ax, AlKo.ay, _
                                                  AlKo.ex, AlKo.ey, _
                                                  schnittX, schnittY, False)

                            Else
                                'pmalubog
                                Schnittkreislinie(AlKo.ax, AlKo.ay, AlKo.ex, AlKo.ey, _
                                                  BSbogen(BS2bld(iBld).ptr).mpx, BSbogen(BS2bld(iBld).ptr).mpy, BSbogen(BS2bld(iBld).ptr).radius, _
                                                  kreisX(1), kreisY(1), kreisX(2), kreisY(2), _
                                                  1, 0, 0, 0, 0, False, 0.01F)

                                If AbstandAnachB(PfKo_HintenX, PfKo_HintenY, kreisX(1), kreisY(1)) < AbstandAnachB(PfKo_HintenX, PfKo_HintenY, kreisX(2), kreisY(2)) Then
                                    schnittX = kreisX(1)
                                    schnittY = kreisY(1)
                                Else
                                    schnittX = kreisX(2)
                                    schnittY = kreisY(2)
                                End If
                            End If

                            ' Point 2 of the connection receives the intersection with edge 2.
                            BS2iverb(BS2prs(iPrs).vbptr(Ea)).x(2) = schnittX
                            BS2iverb(BS2prs(iPrs).vbptr(Ea)).y(2) = schnittY
                        End If
                    End If
                End If
            Next
        Next

        csFehlerzeile = iFehlerzeileAlt
    End Sub

    ''' <summary>Koordinaten-Paar eines Pfostens aus Erf.50 korrigieren (von Pmalu in den Teilungsgruppen)</summary>
    ''' <param name="piIdx">Index in BS2prs()</param>
    ''' <param name="piLageLR">Seiten-Kennung (1=links, 2=rechts)</param>
    Public Function MBPF_KorrekturAlu_Pfosten(ByVal piIdx As Int16, ByVal piLageLR As Int16) As echtkoord
        ' Returns one edge of post piIdx as a coordinate pair, either the post's own axis or the
        ' axis shifted sideways by its width or half its width. For side 1 the kz bit 8 keeps the
        ' axis and bit 16 selects the full width. For side 2 the roles of the two bits are swapped
        ' and the shift goes the other way.
        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6080194

        Dim sahVbAlu(2) As Single
        Dim sahVbPf(2) As Single
        Dim sAbstand As Single
        Dim sXneu As Single
        Dim sYneu As Single
        Dim sRichtung As String = String.Empty
        Dim tKoord As New echtkoord

        ' The direction of the post from start to end decides which way ParallelPunkt shifts, so a
        ' reversed post yields a mirrored edge.
        sRichtung = Richtung(BS2prs(piIdx).koord.ax, BS2prs(piIdx).koord.ay, _
                             BS2prs(piIdx).koord.ex, BS2prs(piIdx).koord.ey, 0)

        If piLageLR = 1 Then 'links
            If (Asc_C(BS2prs(piIdx).kz) And 8) = 8 Then
                ' Clone gives the result its own coordinates, so the caller can change the
                ' returned value without touching BS2prs.
                tKoord = BS2prs(piIdx).koord.Clone()
            Else
                If (Asc_C(BS2prs(piIdx).kz) And 16) = 16 Then
                    sAbstand = BS2prs(piIdx).breite
                Else
                    ' Example: with breite 60 and neither bit set, the left edge lies 30 to the
                    ' negative side of the axis. With bit 16 set it lies 60 to that side.
                    sAbstand = BS2prs(piIdx).breite / 2
                End If
                'Pfosten parallel verschieben
                ParallelPunkt(sRichtung, BS2prs(piIdx).koord, -sAbstand, sXneu, sYneu, False)
                ' ParallelPunkt returns only the offset, which is added to both ends so the
                ' shifted edge stays parallel to the post.
                tKoord.ax = BS2prs(piIdx).koord.ax + sXneu
                tKoord.ay = BS2prs(piIdx).koord.ay + sYneu
                tKoord.ex = BS2prs(piIdx).koord.ex + sXneu
                tKoord.ey = BS2prs(piIdx).koord.ey + sYneu
            End If
        Else
            If (Asc_C(BS2prs(piIdx).kz) And 16) = 16 Then
                tKoord = BS2prs(piIdx).koord.Clone()
            Else
                If (Asc_C(BS2prs(piIdx).kz) And 8) = 8 Then
                    sAbstand = BS2prs(piIdx).breite
                Else
                    sAbstand = BS2prs(piIdx).breite / 2
                End If
                'Pfosten parallel verschieben
                ParallelPunkt(sRichtung, BS2prs(piIdx).koord, sAbstand, sXneu, sYneu, False)
                tKoord.ax = BS2prs(piIdx).koord.ax + sXneu
                tKoord.ay = BS2prs(piIdx).koord.ay + sYneu
                tKoord.ex = BS2prs(piIdx).koord.ex + sXneu
                tKoord.ey = BS2prs(piIdx).koord.ey + sYneu
            End If
        End If

        MBPF_KorrekturAlu_Pfosten = tKoord
        csFehlerzeile = iFehlerzeileAlt
    End Function
#End Region

    ''' <summary>C6.ERF.250_7500: Ausschnitt Aufdoppelung drehen</summary>
    Public Sub AUFD_Drehen()
        ' For each active Aufdopplung listed in BS1aufdf (index > 0, kz bit 8 clear), builds a
        ' line from the first points of its two ends and stores the field number from
        ' AUFD_Drehen_FeldNr in iFeldNr. For a split Aufdopplung the value goes to every non-split
        ' BS1zusaufd entry with the same snr and Schicht instead of to the main entry.
        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6080196

        Dim iAufd As Int16
        Dim iZusAufd As Int16
        Dim iSnr As Int16
        Dim AufddatenKoord As New echtkoord
        Dim Aufddaten(2) As Aufdopplungsdaten
        ' Aufddaten is filled by UMRI_Aufdopplung_DatenAusVerbindung; elements 1 and 2 are read as
        ' the two ends.
        Utility.Initialize(Aufddaten)

        ' The Aufdopplung snr is passed as piZwNr and so indexes BS1zwbld inside
        ' AUFD_Drehen_FeldNr.
        For iAufd = 1 To BS1z.aufdf
            If BS1aufdf(iAufd) > 0 AndAlso _
               ((Asc_C(BS1aufd(BS1aufdf(iAufd)).kz) And 8) = 0) Then
                iSnr = BS1aufd(BS1aufdf(iAufd)).snr
                If BS1aufd(BS1aufdf(iAufd)).bGeteilt Then
                    'Aufgeteilte Aufdopplung: Teile mit gleicher Nummer und Schicht nachführen
                    For iZusAufd = 1 To BS1z.iAufdZus
                        If Not (BS1zusaufd(iZusAufd).bGeteilt) AndAlso _
                           BS1zusaufd(iZusAufd).snr = iSnr AndAlso _
                           BS1zusaufd(iZusAufd).iSchicht = BS1aufd(BS1aufdf(iAufd)).iSchicht Then

                            Call UMRI_Aufdopplung_DatenAusVerbindung(False, _
                                                                     iZusAufd, Aufddaten, BS1zusaufd, _
                                                                     BS1iverb, BS1zkverb)

                            ' AUFD_Drehen_FeldNr takes the coordinates ByRef and may swap their
                            ' ends. All four fields are rewritten before each call, so a swap
                            ' never carries over to the next Aufdopplung.
                            AufddatenKoord.ax = Aufddaten(1).ePx(1)
                            AufddatenKoord.ay = Aufddaten(1).ePy(1)

                            AufddatenKoord.ex = Aufddaten(2).ePx(1)
                            AufddatenKoord.ey = Aufddaten(2).ePy(1)

                            BS1zusaufd(iZusAufd).iFeldNr = AUFD_Drehen_FeldNr(iSnr, AufddatenKoord)
                        End If
                    Next
                Else
                    'nicht geteilte Aufdopplung
                    Call UMRI_Aufdopplung_DatenAusVerbindung(False, _
                                                             BS1aufdf(iAufd), Aufddaten, BS1aufd, _
                                                             BS1iverb, BS1zkverb)

                    AufddatenKoord.ax = Aufddaten(1).ePx(1)
                    AufddatenKoord.ay = Aufddaten(1).ePy(1)

                    AufddatenKoord.ex = Aufddaten(2).ePx(1)
                    AufddatenKoord.ey = Aufddaten(2).ePy(1)

                    BS1aufd(BS1aufdf(iAufd)).iFeldNr = AUFD_Drehen_FeldNr(iSnr, AufddatenKoord)
                End If
            End If
        Next

        csFehlerzeile = iFehlerzeileAlt
    End Sub

    ''' <summary>C6.ERF.250_7500.0100: Ausschnitt Aufdoppelung drehen</summary>
    ''' <param name="piZwNr">Zusammenfassnr. der Aufdoppelung: unterscheidet sich zur Profilnr. von der Tgviaprofilaufdoppelung</param>
    ''' <returns> &gt;0: Aufdoppelungs-FeldNr gedreht
    ''' <br>0: Kein Ergebnis
    ''' <br>-1: Kein eindeutiges Ergebnis
    ''' </returns>
    Public Function AUFD_Drehen_FeldNr(ByVal piZwNr As Int16, ByRef ptKoord As echtkoord) As Int16
        ' Decides the turned field number for Aufdopplung piZwNr. Every frame or profile that
        ' passes AUFD_Drehen_Ergebnis_Zutreffend is asked to turn through
        ' STDK_AusfNrausFarbkz_Drehen, and each answer sets bit 1 (turned) or bit 2 (not turned)
        ' in Drehergebnis. ptKoord is reordered in place, so the caller sees the swapped ends.
        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6080198

        Dim iSystBl(2) As Int16

        Dim iPrs As Int16
        Dim iP3 As Int16
        Dim iP2 As Int16
        Dim iBld As Int16
        Dim iNrPf As Int16
        Dim iWst As Int16
        Dim iSeit As Int16
        Dim iBldNrfr As Int16
        Dim iWert As Int16
        Dim iAnzWst As Int16
        Dim sahStpfUndSeite(1) As Int16
        Dim sSysteme As String = String.Empty
        Dim bSkz As Boolean
        Dim bFrFlg As Boolean = False
        Dim bTypenGleich As Boolean = False
        Dim Drehergebnis As Int16 = 0

        'waagerechte Aufdoppelung:
        'Die Funktion darf nur waagerechte Rahmen drehen. Sonst überschneiden sich die Koord.
        bTypenGleich = True
        ' iBldNrfr stays 0 when a profile Aufdopplung has no Kreuzprofil, and then the frame
        ' search below is skipped.
        iBldNrfr = 0

        ' A horizontal offset below 1 mm counts as vertical, and past this test the divisor is at
        ' least 1 in magnitude. A slope steeper than 1 in either direction also counts as vertical.
        If Math.Abs(BS1zwbld(piZwNr).aussen.ax - BS1zwbld(piZwNr).aussen.ex) < 1 Then
            'Senkrechte Rahmen (Versatz kleiner 1 mm)
            bTypenGleich = False
        ElseIf Math.Abs((BS1zwbld(piZwNr).aussen.ay - BS1zwbld(piZwNr).aussen.ey) / (BS1zwbld(piZwNr).aussen.ax - BS1zwbld(piZwNr).aussen.ex)) > 1 Then
            ' Example: a run of 200 with a rise of 150 gives 0.75 and counts as horizontal. A rise
            ' of 300 gives 1.5 and counts as vertical.
            bTypenGleich = False
        End If

        ' The ends are ordered so the first has the smaller x (horizontal) or the smaller y
        ' (vertical). AUFD_Drehen_Ergebnis_Zutreffend relies on this order.
        If bTypenGleich = True Then
            If ptKoord.ax > ptKoord.ex Then
                Swap(ptKoord.ax, ptKoord.ex)
                Swap(ptKoord.ay, ptKoord.ey)
            End If
        Else
            If ptKoord.ay > ptKoord.ey Then
                Swap(ptKoord.ax, ptKoord.ex)
                Swap(ptKoord.ay, ptKoord.ey)
            End If
        End If

        If (Asc_C(BS1zwbld(piZwNr).kz) And 16) = 16 Then
            'Aufdoppelung eines Profils
            If Asc_C(CSaftmerk.material) = Asc("P") Then
                ' iWst is 4 for material "P" or when iAusf(5) differs from iAusf(2), otherwise 1.
                ' It is passed on unchanged to STDK_AusfNrausFarbkz_Drehen.
                iWst = 4
            Else
                If CSaftmerk.iAusf(5) = CSaftmerk.iAusf(2) Then
                    iWst = 1
                Else
                    iWst = 4
                End If
            End If

            'Profil-Index des Rahmens bestimmen
            For iP3 = 1 To BSiz.idbp
                ' Only the first BSidbp entry for this frame number is used, because every path
                ' through this block ends in Exit For.
                If BSidbp(iP3).bldnr = piZwNr Then
                    iPrs = BSidbp(iP3).pnr
                    bSkz = (Asc_C(BS1prs(iPrs).kz) And 8) > 0
                    If bSkz = True Then
                        ' The kz bit 8 of the profile selects its second side data entry. The
                        ' index (p - 1) * 2 + iSeit holds two entries per profile; for example,
                        ' profile 3 on side 2 uses entry 6.
                        iSeit = 2
                    Else
                        iSeit = 1
                    End If
                    'kreuzprofil anarbeit ?
                    If (Asc_C(BS1prs(iPrs).kz) And 4) > 0 Then
                        ' For a Kreuzprofil the frames are searched under the profile number plus
                        ' 1000, restricted to the kurs digits in sSysteme. The profile itself is
                        ' not checked.
                        iBldNrfr = CShort(iPrs + 1000)
                        bFrFlg = True
                        If (bSkz = True) Then
                            sSysteme = "1234"
                        Else
                            sSysteme = "5670"
                        End If
                        Exit For
                    End If

                    If (Asc_C(BS1prs(iPrs).jz) And 2) > 0 Then
                        'Zeiger auf potenzielle Tauschprofile ermitteln und bei jedem einzelnen prüfen
                        Dim iWechselPtr As Int16 = 0
                        Dim saiWechselIdx(1) As Int16
                        With BSstpz(1)
                            ' STDK_Wechselteile fills saiWechselIdx with iWechselPtr exchange
                            ' parts. Each part is checked on its own, by its own BSpfaustlg
                            ' coordinates and its own BSanlf entries.
                            Call STDK_Wechselteile(iPrs, iWechselPtr, saiWechselIdx, .iAnzTpf, BSteiltpf)

                            For iP2 = 1 To iWechselPtr
                                'Profil vorhanden ?
                                If BSanlfIdxPf((saiWechselIdx(iP2) - 1) * 2 + iSeit).iPtrDaten > 0 Then
                                    ' kleine Aufdopplungen, die nur in einem Bereich existieren, führen
                                    ' nicht zu einem Drehen des Rahmens.
                                    If AUFD_Drehen_Ergebnis_Zutreffend(bTypenGleich, ptKoord, BSpfaustlg(saiWechselIdx(iP2)).koord) Then
                                        iNrPf = BSAnlfPf(BSanlfIdxPf((saiWechselIdx(iP2) - 1) * 2 + iSeit).iPtrDaten).iFeldNr
                                        If STDK_AusfNrausFarbkz_Drehen("H", iWst, iNrPf, False, 0, 0) Then
                                            Drehergebnis = Drehergebnis Or 1
                                            iWert = iNrPf
                                        Else
                                            Drehergebnis = Drehergebnis Or 2
                                        End If
                                    End If
                                End If
                            Next
                        End With
                    Else
                        ' kleine Aufdopplungen, die nur in einem Bereich existieren, führen
                        ' nicht zu einem Drehen des Rahmens.
                        If BS1prs(iPrs).stdptr < 5000 AndAlso _
                           BS1AnlfIdxPf((iPrs - 1) * 2 + iSeit).iPtrDaten > 0 AndAlso _
                           AUFD_Drehen_Ergebnis_Zutreffend(bTypenGleich, ptKoord, BS1prs(iPrs).koord) Then
                            ' Without exchange parts the profile counts only if stdptr is below
                            ' 5000 and it has side data.
                            iNrPf = BS1AnlfPf(BS1AnlfIdxPf((iPrs - 1) * 2 + iSeit).iPtrDaten).iFeldNr
                            If STDK_AusfNrausFarbkz_Drehen("H", iWst, iNrPf, False, 0, 0) Then
                                Drehergebnis = Drehergebnis Or 1
                                iWert = iNrPf
                            Else
                                Drehergebnis = Drehergebnis Or 2
                            End If
                        End If
                    End If

                    Exit For
                End If
            Next iP3
        Else
            iBldNrfr = piZwNr
        End If

        'Blendrahmen mit gleicher Nummer suchen und drehen
        If iBldNrfr > 0 Then
            'schleife über alle blendrahmen
            For iBld = 1 To BS1z.bld
                ' Frames marked "F" are skipped. Only frames with the searched number take part.
                If BS1bld(iBld).fz <> "F" AndAlso BS1bld(iBld).snr = iBldNrfr Then
                    ' AndAlso binds tighter than OrElse: with bFrFlg set, the frame's kurs must
                    ' appear as a digit in sSysteme (for example, kurs 3 in "1234"); without it,
                    ' every frame with the number qualifies.
                    If bFrFlg = True AndAlso InStr(sSysteme, CStr(BS1bld(iBld).kurs)) > 0 OrElse bFrFlg = False Then
                        'gleicher blendrahmen gefunden
                        If (Asc_C(BS1bld(iBld).jz) And 1) = 0 Then
                            ' A frame with jz bit 1 clear is tested once by its inner edge.
                            ' Otherwise each of its exchange parts is tested by its own inner
                            ' edge.
                            If AUFD_Drehen_Ergebnis_Zutreffend(bTypenGleich, ptKoord, BS1bld(iBld).innen) Then
                                iNrPf = BS1AnlfBld(BS1AnlfIdxBld(iBld).iPtrDaten).iFeldNr
                                If STDK_AusfNrausFarbkz_Drehen("H", 1, iNrPf, False, 0, 0) Then
                                    Drehergebnis = Drehergebnis Or 1
                                    iWert = iNrPf
                                Else
                                    Drehergebnis = Drehergebnis Or 2
                                End If
                            End If
                        Else
                            iAnzWst = 0
                            Dim iWstBldAdr(1) As Int16
                            With BSstpz(1)
                                Call STDK_Wechselteile(iBld, iAnzWst, iWstBldAdr, .iAnzTbl, BSteiltbl)
                                For iP2 = 1 To iAnzWst
                                    If AUFD_Drehen_Ergebnis_Zutreffend(bTypenGleich, ptKoord, BSblaustlg(iWstBldAdr(iP2)).innen) Then
                                        iNrPf = BSanlfBld(BSanlfIdxBld(iWstBldAdr(iP2)).iPtrDaten).iFeldNr
                                        If STDK_AusfNrausFarbkz_Drehen("H", 1, iNrPf, False, 0, 0) Then
                                            Drehergebnis = Drehergebnis Or 1
                                            iWert = iNrPf
                                        Else
                                            Drehergebnis = Drehergebnis Or 2
                                        End If
                                    End If
                                Next iP2
                            End With
                        End If
                    End If
                End If
            Next
        End If

        'Auswerten
        Select Case Drehergebnis
            ' Only successes (1) give the last turned field number. A mix of success and refusal
            ' (3) gives -1. Only refusals (2), or no candidate at all (0), give 0.
            Case 1 'alle Aufdoppelungen drehen
                AUFD_Drehen_FeldNr = iWert
            Case 2 'keine Aufdoppelung drehen
                AUFD_Drehen_FeldNr = 0
            Case 3 'ungültiges Ergebnis
                AUFD_Drehen_FeldNr = -1
            Case Else
                AUFD_Drehen_FeldNr = 0 'default
        End Select

        csFehlerzeile = iFehlerzeileAlt
    End Function

    ''' <summary>C6.ERF.250_7500.0300: Zur Ausschnitt-Drehung von Aufdoppelungen: prüfen, ob der gesuchte Rahmen im Bereich der Aufdoppelung liegt.</summary>
    ''' <param name="pbWaagerecht">&lt;true&gt;: Aufdoppelung ist waagerecht.</param>
    ''' <param name="ptAufd">Koordinaten der Aufdoppelung</param>
    ''' <param name="ptSuch">Koordinaten des gesuchten Rahmens</param>
    ''' <returns>&lt;true&gt;: Drehen ist zutreffend.
    ''' <br>&lt;false&gt;: Drehen ist nicht zutreffend, wird übersprungen</returns>
    Public Function AUFD_Drehen_Ergebnis_Zutreffend(ByVal pbWaagerecht As Boolean, ByRef ptAufd As echtkoord, ByRef ptSuch As echtkoord) As Boolean
        ' Drops perpendiculars from both ends of ptSuch onto the Aufdopplung line and tests
        ' whether that projected span overlaps the Aufdopplung on the x axis (horizontal) or the y
        ' axis (vertical). It relies on ptAufd being ordered with ax <= ex, or ay <= ey, as
        ' AUFD_Drehen_FeldNr arranges before calling.
        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6080200

        Dim ptSd As New echtkoord
        AUFD_Drehen_Ergebnis_Zutreffend = False

        Lot(ptAufd.ax, ptAufd.ay, ptAufd.ex, ptAufd.ey, ptSuch.ax, ptSuch.ay, ptSd.ax, ptSd.ay)
        Lot(ptAufd.ax, ptAufd.ay, ptAufd.ex, ptAufd.ey, ptSuch.ex, ptSuch.ey, ptSd.ex, ptSd.ey)

        If pbWaagerecht Then
            'Lot-Koordinate muss innerhalb der Aufdoppelung liegen
            If Maximum(ptSd.ax, ptSd.ex) > ptAufd.ax AndAlso _
               Minimum(ptSd.ax, ptSd.ex) < ptAufd.ex Then
                AUFD_Drehen_Ergebnis_Zutreffend = True
            End If
        Else
            'Lot-Koordinate muss innerhalb der Aufdoppelung liegen
            If Maximum(ptSd.ay, ptSd.ey) > ptAufd.ay AndAlso _
               Minimum(ptSd.ay, ptSd.ey) < ptAufd.ey Then
                AUFD_Drehen_Ergebnis_Zutreffend = True
            End If
        End If

        csFehlerzeile = iFehlerzeileAlt
    End Function

End Module
