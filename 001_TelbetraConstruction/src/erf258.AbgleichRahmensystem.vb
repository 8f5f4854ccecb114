' Aligns profile pointers, widths and thicknesses of frame items and posts with the frame system
' they belong to, and works out an insert width for adjoining fields. MBRA_AbgleichRahmensystem
' applies the system of a matching copy entry to every item in the ring of the current overview
' entry. MBRA_AbgleichRahmensystemPR first finds, for each post, the overview entry that holds it,
' either from the post's midpoint or by following connected posts to a frame edge, then sets the
' post's profile and finally overlays any stored frame update. On pass 1 both routines report
' changed widths through MBRA_AbgleichRahmensystem_UpdateProfil, which records them with
' Rahmenaenderungupdate and sets mbBldUpdate. Each routine saves csFehlerzeile, sets its own value
' and restores the saved value before it leaves.
Imports System.Math
Imports Telbetra.Construction.Utility
Imports Telbetra.Construction.Text
Imports Telbetra.Construction.Types
Imports Telbetra.Construction.Types.ConstructionConstants
Imports Telbetra.Framework

Partial Public Module erf258

#Region "Module-level variable declarations"
#End Region

#Region "Procedures"

    ''' <summary>
    ''' Bei Kopplungstyp: Kopie auf gedrehte Position abgleichen
    ''' </summary>
    ''' <param name="piDurchlauf">Nummer des Berechnungsdurchlaufs des aufrufenden Prozesses
    ''' 1 = 1. Durchlauf: Abgleich Sprossenhoehe und Profilbreite
    ''' 2 = 2. Durchlauf: Abgleich sonstiges Ausbauelement</param>
    Public Sub MBRA_AbgleichRahmensystem(ByVal piDurchlauf As Short, _
                                         ByVal pbHolz As Boolean, _
                                         ByRef piKopieZ As Short, _
                                         ByRef ptKopieUpd() As TElementUpdate, _
                                         ByRef BS0z As Tzaehler, _
                                         ByRef BS0bldueb() As Tbldueberblick, _
                                         ByRef BS0elemupd() As TElementUpdate, _
                                         ByRef BS0bld() As Tblendrahmen, _
                                         ByRef BS0kz As Tkpzaehler, _
                                         ByRef BS0koppueb() As Tkopplungueberblick)
        'Version 01.00.00 vom 14.02.08

        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        ' The caller's csFehlerzeile is kept in iFehlerzeileAlt and written back at the end of the
        ' Sub, so the marker set here only lasts while this routine runs.
        csFehlerzeile = 6088076

        Dim i, j, k As Short
        Dim n, srsys, kpi As Short
        Dim sProfilnr1 As Short
        Dim snr As Short
        ' Only indexes 1 to 4 are filled, and sLage(0) stays 0.
        Dim sLage(4) As Short
        Dim kLageOK As Boolean
        Dim snchfg As Short
        Dim sblditem As Short

        ' sLage maps a position number to a column of SSHblds(n).qptr and .breite. The mapping is
        ' 1 to 1, 2 to 3, 3 to 4 and 4 to 2, so a position of 2 reads column 3. Only the wood
        ' branch uses this mapping. The SSK branch compares sProfilnr1 with yLage directly.
        sLage(1) = 1
        sLage(2) = 3
        sLage(3) = 4
        sLage(4) = 2

        ' The first copy entry whose web and seb ranges both equal those of the current overview
        ' entry BS0z.bldueb is applied. It is applied only if it names a system above 0 that
        ' differs from the current one. The Exit For after the ring walk means that at most one
        ' copy entry is ever applied.
        For i = 1 To piKopieZ
            If ptKopieUpd(i).sWebVon = BS0bldueb(BS0z.bldueb).webvon And ptKopieUpd(i).sWebBis = BS0bldueb(BS0z.bldueb).webbis Then
                If ptKopieUpd(i).sSebVon = BS0bldueb(BS0z.bldueb).sebvon And ptKopieUpd(i).sSebBis = BS0bldueb(BS0z.bldueb).sebbis Then
                    If ptKopieUpd(i).iPtrSys > 0 Then
                        If ptKopieUpd(i).iPtrSys <> BS0bldueb(BS0z.bldueb).iPtrSys Then
                            n = ptKopieUpd(i).iPtrSys
                            ' The element update and the overview entry both get the new system
                            ' index n. This keeps them in step for later passes, and it also stops
                            ' the same copy from matching again, because the check above then
                            ' finds equal systems.
                            BS0elemupd(BS0z.iElemUpd).iPtrSys = n
                            BS0elemupd(BS0z.iElemUpd).iChByte = ptKopieUpd(i).iChByte
                            BS0bldueb(BS0z.bldueb).iPtrSys = n

                            ' The ring walk starts at the overview entry's ptr. If that item has
                            ' bit 1 of its kz set, the walk starts at its successor instead, and
                            ' it stops when it comes back to that starting item.
                            srsys = BS0bldueb(BS0z.bldueb).ptr
                            sblditem = srsys

                            If (Asc_C(BS0bld(sblditem).kz) And 1) = 1 Then
                                snchfg = 1
                                sblditem = Nachfolgerbld(sblditem, snchfg, BS0bld)
                                srsys = sblditem
                            End If

                            Do

                                ' The position number is the numeric value of
                                ' ALLG_BestimmeLageKunst for the item's course and outer geometry.
                                ' It selects the table column, and for items with snr of 1000 or
                                ' more its parity chooses between partial bar (odd) and partial
                                ' frame (even).
                                sProfilnr1 = StringTools.Val(ALLG_BestimmeLageKunst(BS0bld(sblditem).kurs, BS0bld(sblditem).aussen, False))

                                snr = BS0bld(sblditem).snr

                                ' Wood uses the SSH tables and the sLage mapping. Every other
                                ' material uses the SSK tables, and there a lookup only happens
                                ' when kLageOK allows it.
                                If pbHolz Then
                                    ' Bei Holzanwendung (Sprossensystem Pfosten-Riegel) Profilnr1 unbedingt abgleichen
                                    ' (hier wird die Sprosse einem Sprossensystem zugeordnet)
                                    If BS0bld(sblditem).snr < 1000 Then
                                        ' Standard-Blendrahmen aus Kopie-Bereich:
                                        BS0bld(sblditem).stdptr = SSHblds(n).qptr(sLage(sProfilnr1))
                                        ' For an item below 1000, the profile pointer and width
                                        ' are always taken from column sLage(sProfilnr1) of system
                                        ' n. No coupling lookup is needed for these items.
                                        BS0bld(sblditem).breite = SSHblds(n).breite(sLage(sProfilnr1))

                                        ' A pointer of 1000 or more has no SSHbldq row, so eDicke
                                        ' keeps its old value.
                                        If BS0bld(sblditem).stdptr < 1000 Then
                                            BS0bld(sblditem).eDicke = SSHbldq(BS0bld(sblditem).stdptr).eDicke(1)
                                        End If

                                        ' Updates are recorded only on pass 1. Here snr is still
                                        ' the item's own number, because the 1000/2000 offsets
                                        ' apply only in the Else branch.
                                        If piDurchlauf = 1 Then
                                            'Update der Daten fuer Bearbeitung
                                            Call MBRA_AbgleichRahmensystem_UpdateProfil(sProfilnr1, "B", snr, BS0bld(sblditem).breite, BS0z.bldueb, BS0bldueb)
                                        End If
                                    Else
                                        ' Sprosse oder doppelter Blendrahmen

                                        If sProfilnr1 Mod 2 = 1 Then
                                            ' Teil-Sprosse:
                                            snr = 1000 + snr
                                        Else
                                            ' Teil-Blendrahmen:
                                            snr = 2000 + snr
                                        End If

                                        ' kpi is the item number less 1000, and it is used to find
                                        ' the coupling overview entry. At the same time, the local
                                        ' snr has already been offset for the update record. For
                                        ' example, an item with snr 1003 at position 1 gives kpi 3
                                        ' and an update number of 2003. The same item at position
                                        ' 2 would give an update number of 3003.
                                        kpi = BS0bld(sblditem).snr - 1000

                                        'Sprossensystem suchen
                                        k = 0
                                        ' This is a linear search through the BS0kz.kpu coupling
                                        ' entries. If no entry has pnr equal to kpi, k stays 0 and
                                        ' this item is left unchanged.
                                        For j = 1 To BS0kz.kpu
                                            If BS0koppueb(j).pnr = kpi Then
                                                k = BS0koppueb(j).sptr
                                                Exit For
                                            End If
                                        Next

                                        If k > 0 Then
                                            ' The copy system's profile is taken only when the
                                            ' found system has bBldAusRahmensystem set. Otherwise
                                            ' the item keeps its pointer and width.
                                            If SSHevsys(k).bBldAusRahmensystem Then
                                                ' Standard-Profil-Nr. vom Rahmensystem = Kopierahmensystem
                                                BS0bld(sblditem).stdptr = SSHblds(n).qptr(sLage(sProfilnr1))
                                                BS0bld(sblditem).breite = SSHblds(n).breite(sLage(sProfilnr1))

                                                ' When ALLG_LinksOben is false, the system's last
                                                ' element (stk(anzq).lptr) is checked. Otherwise the
                                                ' first element (stk(1).rptr) is checked. If that
                                                ' SSHevp entry has art "2" or "3", its eKoppl is
                                                ' added to the width, so a width of 60 with eKoppl 2
                                                ' becomes 62.
                                                If Not ALLG_LinksOben(BS0bld(sblditem).kurs, BS0bld(sblditem).aussen, 0, False) Then
                                                    'Vom ersten Element abweichendes letztes Element?
                                                    If SSHevp(SSHevsys(k).stk(SSHevsys(k).anzq).lptr).art = "2"c Or SSHevp(SSHevsys(k).stk(SSHevsys(k).anzq).lptr).art = "3"c Then
                                                        'Kopplungsbleche mit Breite addieren
                                                        BS0bld(sblditem).breite = BS0bld(sblditem).breite + SSHevp(SSHevsys(k).stk(SSHevsys(k).anzq).lptr).eKoppl
                                                    End If
                                                Else
                                                    'Abweichendes erstes Element?
                                                    If SSHevp(SSHevsys(k).stk(1).rptr).art = "2"c Or SSHevp(SSHevsys(k).stk(1).rptr).art = "3"c Then
                                                        'Kopplungsbleche mit Breite addieren
                                                        BS0bld(sblditem).breite = BS0bld(sblditem).breite + SSHevp(SSHevsys(k).stk(1).rptr).eKoppl
                                                    End If
                                                End If

                                                ' The thickness is read only after the width has
                                                ' been adjusted, using the same rule as for plain
                                                ' items: below 1000 it comes from SSHbldq, otherwise
                                                ' eDicke is not touched.
                                                If BS0bld(sblditem).stdptr < 1000 Then
                                                    BS0bld(sblditem).eDicke = SSHbldq(BS0bld(sblditem).stdptr).eDicke(1)
                                                End If

                                                ' The update carries the offset snr and the width
                                                ' including any coupling addition.
                                                If piDurchlauf = 1 Then
                                                    'Update der Daten fuer Bearbeitung
                                                    Call MBRA_AbgleichRahmensystem_UpdateProfil(sProfilnr1, "B", snr, BS0bld(sblditem).breite, BS0z.bldueb, BS0bldueb)
                                                End If
                                            End If
                                        End If
                                    End If
                                Else
                                    ' Pro- bzw. Contesse:

                                    kLageOK = False
                                    ' For non-wood items, kLageOK decides whether the SSK profile
                                    ' search below runs. Items below 1000 always qualify.
                                    If BS0bld(sblditem).snr < 1000 Then
                                        ' Geradsteg:
                                        kLageOK = True
                                    Else
                                        ' Sprosse oder doppelter Blendrahmen

                                        If sProfilnr1 Mod 2 = 1 Then
                                            ' Teil-Sprosse:
                                            snr = 1000 + snr
                                        Else
                                            ' Teil-Blendrahmen:
                                            snr = 2000 + snr
                                        End If

                                        ' kpi is derived in the same way as in the wood branch, so
                                        ' an item with snr 1005 is looked up as coupling number 5.
                                        kpi = BS0bld(sblditem).snr - 1000

                                        'Kopplungssystem suchen
                                        k = 0
                                        ' The first coupling entry with a matching pnr supplies
                                        ' the system index k. If there is no match, kLageOK stays
                                        ' False.
                                        For j = 1 To BS0kz.kpu
                                            If BS0koppueb(j).pnr = kpi Then
                                                k = BS0koppueb(j).sptr
                                                Exit For
                                            End If
                                        Next

                                        If k > 0 Then
                                            'Kopplungssystem gefunden

                                            If Not ALLG_LinksOben(BS0bld(sblditem).kurs, BS0bld(sblditem).aussen, 0, False) Then
                                                'sind die beiden Augenpaare halbiert
                                                'wenn hier das flache Auge (1) vorhanden
                                                'koennen die alten Lagenangaben im Rahmensystem
                                                'geaendert werden
                                                If SSKevsys(k).tStk(SSKevsys(k).iAnz).yWoher = 1 Then
                                                    ' The lookup is allowed only when the system's last
                                                    ' stk entry has yWoher 1.
                                                    kLageOK = True
                                                End If
                                            Else
                                                ' For the other orientation, the first stk entry's
                                                ' yWoher decides instead.
                                                If SSKevsys(k).tStk(1).yWoher = 1 Then
                                                    kLageOK = True
                                                End If
                                            End If
                                        End If
                                    End If

                                    If kLageOK Then
                                        ' Only the profile range iProfV..iProfB of system n is
                                        ' searched. The first entry with yLage equal to the
                                        ' position and yWas 0 sets both pointer and width, and
                                        ' Exit For stops at it. If no entry matches, the item
                                        ' keeps its values.
                                        For j = SSKrsysv(n).iProfV To SSKrsysv(n).iProfB
                                            If SSKrsysp(j).yLage = sProfilnr1 And SSKrsysp(j).yWas = 0 Then
                                                ' The width is not stored with the pointer. It is
                                                ' reached through SSKhpv(pointer).iPtrHP into SSKhp.
                                                BS0bld(sblditem).stdptr = SSKrsysp(j).iStdPtr
                                                'Profilbreite gefunden
                                                BS0bld(sblditem).breite = SSKhp(SSKhpv(SSKrsysp(j).iStdPtr).iPtrHP).eBreite
                                                If piDurchlauf = 1 Then
                                                    'Update der Daten fuer Bearbeitung 
                                                    Call MBRA_AbgleichRahmensystem_UpdateProfil(sProfilnr1, "B", snr, BS0bld(sblditem).breite, BS0z.bldueb, BS0bldueb)
                                                End If
                                                Exit For
                                            End If
                                        Next
                                    End If
                                End If

                                ' The walk steps to the successor of each item until it comes back
                                ' to srsys, so Nachfolgerbld must lead back to that start item for
                                ' the loop to end.
                                snchfg = 1
                                sblditem = Nachfolgerbld(sblditem, snchfg, BS0bld)

                            Loop Until sblditem = srsys
                            ' Only the first matching copy entry is processed, even if later
                            ' entries would match as well.
                            Exit For

                        End If
                    End If
                End If
            End If
        Next

        csFehlerzeile = iFehlerzeileAlt
    End Sub

    ''' <summary>
    ''' Rahmensystem abgleichen
    ''' </summary>
    ''' <param name="piDurchlauf">Nummer des Berechnungsdurchlaufs des aufrufenden Prozesses
    ''' 1 = 1. Durchlauf: Abgleich Sprossenhoehe und Profilbreite
    ''' 2 = 2. Durchlauf: Abgleich sonstiges Ausbauelement</param>
    Public Sub MBRA_AbgleichRahmensystemPR(ByRef pbPfostenProfilWechsel As Boolean, _
                                           ByVal piDurchlauf As Short, ByRef BS0z As Tzaehler, ByRef BS0prs() As Tprs, _
                                           ByRef BS0bld() As Tblendrahmen, ByRef BS0bldueb() As Tbldueberblick, _
                                           ByRef BS0bldupd() As Trahmenupdate, _
                                            ByRef pbBreitenAenderungBockPfosten As Boolean)
        'Version 01.00.00 vom 21.02.08
        'Version 02.00.00 vom 23.06.10 Breite beibehalten bei Pfosten-Bock-Profilwechsel mit unterschiedlichen Breiten
        'Version 01.00.20 vom 03.11.10 Breitenänderungen bei Bockpfosten berücksichtigen für 1Pf-System
        'Version 01.00.00 vom 28.02.12 Pro-Version beachten
        'Version 02.00.00 vom 11.06.13 Bei Holzpfosten nur an das Rahmensystem des 1. Pros abgleichen, anderenfalls kann es zu falschen Profilen kommen
        'Version 02.00.00 vom 06.10.14 Breite beibehalten bei Pfosten-Bock-Profilwechsel mit unterschiedlichen Breiten
        'BreiteGeaendert wurde erweitert
        'also z.B. Pfosten von Profil1(Fall1) aufgrund Bock geändert auf Profil1(Fall2)

        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        ' The saved csFehlerzeile is restored at the end. Every path through this Sub reaches that
        ' line, because the GoTo targets all lie inside the post loop.
        csFehlerzeile = 6088078

        Dim i, j, ron, k, aPfostenRand, m, z, ePfostenRand, aProfilzuweisung, eProfilzuweisung, sProfilnr1, snchfg As Short
        Dim sRandSnr As Short ' Nummer des Rahmens, an dem der Pfosten endet
        Dim sRandSeite As Short ' 1 = Pfostenanfang, 2 = Pfostenende
        ' sBeteil selects one of the beteil strings. A value of 0 accepts frame items with any
        ' course.
        Dim sBeteil As Short ' Index der Beteiligtenlage, 0 = jede Lage
        Dim sblditem As Short
        Dim UeberOb As Boolean
        Dim sx!, sy!
        Dim srschl As Short, gef As Short

        Dim PfostenBeBl(1) As Short, anz As Short
        Dim bPB As Boolean
        Dim bMerkWechsel As Boolean
        Dim beteil(2) As String
        ' beteil is sized 0..2, and only entries 1 and 2 are filled below.
        Call Initialize(beteil, String.Empty)

        Dim bRegUseLongDatenausBldUpdate As Boolean
        Dim tRegDatenausBldUpdate As New Datenausbldupdate

        ' The flag starts False on every call. It becomes True only when a post that has bit 8 or
        ' 16 of its kz set gets a profile from the tables.
        pbBreitenAenderungBockPfosten = False

        ' bPB can only be True on pass 1, for wood or wood-aluminium material. On pass 2 every
        ' post goes through the SSK lookup.
        If piDurchlauf = 1 Then
            If CSaftmerk.material.IsWoodOrWoodAluminum Then bPB = True
        End If

        ' A frame item qualifies for side 1 if its course digit is one of 1 to 4. It qualifies for
        ' side 2 if its course digit is one of 5, 6, 7 or 0.
        beteil(1) = "1234"
        beteil(2) = "5670"

        ' Each post is handled independently. ron, gef and the search state are set fresh inside
        ' the loop for each post.
        For i = 1 To BS0z.PRS
            ' Mask 37 covers bits 1, 4 and 32. A post with any of these bits set skips the whole
            ' body, including the update overlay at the end.
            If (Asc_C(BS0prs(i).kz) And 37) = 0 Then
                ' kein Bockpfosten, keine Klaerung der Positionierung

                'Pfostenmitte erst noch berechnen
                UeberOb = (Asc_C(BS0prs(i).kz) And 64) = 64
                ' The midpoint is used as the test point, for example (0,0)-(100,40) gives
                ' (50,20). On the frame-system path it is replaced by an end point when the walk
                ' ends at side 1 or 2.
                sx = (BS0prs(i).koord.ax + BS0prs(i).koord.ex) / 2
                sy = (BS0prs(i).koord.ay + BS0prs(i).koord.ey) / 2

                'Rahmensystem suchen, in das der Pfosten gehoert

                k = i
                ' The incoming flag is saved so that it can be put back if a stored update later
                ' replaces the profile chosen here.
                bMerkWechsel = pbPfostenProfilWechsel

                ' When both bits 64 and 128 of hz are set, a single overview entry is taken
                ' directly. With several entries, the first entry whose element contains the
                ' midpoint is taken. If none contains it, ron stays 0 and the profile is left
                ' alone.
                If (Asc_C(BS0prs(i).hz) And 192) = 192 Then
                    'Profil hat Sprossensystem

                    If BS0z.bldueb = 1 Then
                        ' gef is the overview index that is later written to the post and passed
                        ' to the update.
                        ron = BS0bldueb(1).iPtrSys
                        gef = 1
                    Else
                        ron = 0
                        For j = 1 To BS0z.bldueb

                            If MBRA_AbgleichRahmensystemPR_InnerhalbElement(sx, sy, j, BS0bld, BS0bldueb) Then
                                ron = BS0bldueb(j).iPtrSys
                                gef = j
                                Exit For
                            End If

                        Next
                    End If

                Else
                    'Profil hat Rahmensystem

                    aProfilzuweisung = 1
                    ' PfostenBeBl lists the posts already visited on the walk, starting with post
                    ' i. It is used to detect a chain that loops back on itself.
                    ReDim PfostenBeBl(1)
                    PfostenBeBl(aProfilzuweisung) = k

                    ' aptr and eptr below 1000 are frame numbers, and values of 1000 or more point
                    ' to another post at ptr - 1000. The walk follows aptr from post to post until
                    ' it reaches a frame or a neighbour with kz bit 4.
                    Do  'Start Pfostenrand
                        ' When either end touches a frame, the start end wins if both do. sBeteil
                        ' 0 then lets items of any course match that frame number.
                        If BS0prs(k).aptr < 1000 Or BS0prs(k).eptr < 1000 Then
                            If BS0prs(k).aptr < 1000 Then
                                sRandSnr = BS0prs(k).aptr
                                sRandSeite = 1
                            Else
                                sRandSnr = BS0prs(k).eptr
                                sRandSeite = 2
                            End If
                            sBeteil = 0
                            Exit Do
                        End If

                        aPfostenRand = BS0prs(k).aptr - 1000
                        ePfostenRand = BS0prs(k).eptr - 1000
                        ' If neither end reaches a frame but a neighbouring post has kz bit 4,
                        ' that neighbour's end pointer becomes sRandSnr. The start neighbour is
                        ' checked first.
                        If (Asc_C(BS0prs(aPfostenRand).kz) And 4) > 0 _
                            Or (Asc_C(BS0prs(ePfostenRand).kz) And 4) > 0 Then
                            If (Asc_C(BS0prs(aPfostenRand).kz) And 4) > 0 Then
                                sRandSnr = BS0prs(k).aptr
                                sRandSeite = 1
                                z = aPfostenRand
                            Else
                                sRandSnr = BS0prs(k).eptr
                                sRandSeite = 2
                                z = ePfostenRand
                            End If
                            ' The side of neighbour z on which the midpoint lies picks the course
                            ' set. A result of -1 selects "5670", and anything else selects
                            ' "1234".
                            If Vonrechtsoderlinks("O", 0, BS0prs(z).koord.ax, BS0prs(z).koord.ay, _
                                                BS0prs(z).koord.ex, BS0prs(z).koord.ey, sx, sy) = -1 Then
                                sBeteil = 2
                            Else
                                sBeteil = 1
                            End If
                            Exit Do
                        End If

                        ' The walk moves to the post at the start end, so an aptr of 1007
                        ' continues at post 7.
                        k = BS0prs(k).aptr - 1000
                        ' Reaching a post that is already in the list means the chain is circular.
                        ' sRandSeite 0 keeps the midpoint as the test point.
                        For m = 1 To aProfilzuweisung
                            If PfostenBeBl(m) = k Then
                                sRandSeite = 0
                                GoTo ProfilAusserhalb

                            End If
                        Next
                        ' ReDim Preserve grows the list by one and keeps the posts already
                        ' recorded.
                        aProfilzuweisung = aProfilzuweisung + 1
                        ReDim Preserve PfostenBeBl(aProfilzuweisung)
                        PfostenBeBl(aProfilzuweisung) = k

                    Loop

ProfilAusserhalb:

                    ' The test point becomes the start or end coordinate of post k, the last post
                    ' reached on the walk, not of post i.
                    If sRandSeite = 1 Then
                        sx = BS0prs(k).koord.ax
                        sy = BS0prs(k).koord.ay
                    ElseIf sRandSeite = 2 Then
                        sx = BS0prs(k).koord.ex
                        sy = BS0prs(k).koord.ey
                    End If

                    ' Rahmensystem suchen

                    'Bed.: Lage des Rahmensystems = gewaehlte bzw. abgelesene Lage des der Kopie zugrundeliegenden
                    '      Pros.; dazu wird aber die vorherige Suche nach der gleichartigen Lage nicht gebraucht,
                    '      sondern nur das Rahmensystem in dem das Kopiere_Profil liegt.

                    ron = 0 'kein Rahmensystem gefunden

                    ' Every overview entry's ring is walked, with the same kz bit 1 start rule as
                    ' the copy alignment. The first item that passes the tests ends the whole
                    ' search through Ende_Abgleichprsys.
                    For j = 1 To BS0z.bldueb

                        srschl = BS0bldueb(j).ptr
                        sblditem = srschl

                        If (Asc_C(BS0bld(sblditem).kz) And 1) = 1 Then
                            snchfg = 1
                            sblditem = Nachfolgerbld(sblditem, snchfg, BS0bld)
                            srschl = sblditem
                        End If

                        Do
                            ' Only items whose number equals the frame or post number found by the
                            ' walk are tested.
                            If BS0bld(sblditem).snr <> sRandSnr Then GoTo MBRA_AbgleichRahmensystemPR_NextBld

                            'je nach Beteiligtenlage hat BS0prs(k).koord.ax/.ay den Element-Anfangspunkt oder den Element-Endpunkt
                            'je nach Beteiligtenlage kommt aus der Vorabermittlung "oben" oder "unten"
                            'Es reicht also eine Behandlung

                            If sBeteil = 0 OrElse _
                                    InStr(beteil(sBeteil), CStr(BS0bld(sblditem).kurs)) > 0 Then
                                ' An item of typ "k" with course 9 matches as soon as its number
                                ' and course set fit, without any geometry test.
                                If CStr(BS0bld(sblditem).typ) & CStr(BS0bld(sblditem).kurs) = "k9" Then
                                    ron = BS0bldueb(j).iPtrSys
                                    gef = j
                                    GoTo Ende_Abgleichprsys
                                Else
                                    ' If post k has kz bit 8 or 16, the match is also taken
                                    ' without a geometry test.
                                    If (Asc_C(BS0prs(k).kz) And 24) > 0 Then
                                        ron = BS0bldueb(j).iPtrSys
                                        gef = j
                                        GoTo Ende_Abgleichprsys
                                    Else
                                        ' Items of typ "l" are checked against the straight outer
                                        ' edge. All others are checked with PunktinBogenNeu, using
                                        ' the arc centre from BSbogen at the item's ptr.
                                        If CStr(BS0bld(sblditem).typ) = "l" Then   'gilt bei Rahmengeometrie
                                            If PunktinStrecke(BS0bld(sblditem).aussen.ax, BS0bld(sblditem).aussen.ay, BS0bld(sblditem).aussen.ex, BS0bld(sblditem).aussen.ey, sx, sy, False, 0, False) Then
                                                ron = BS0bldueb(j).iPtrSys
                                                gef = j
                                                GoTo Ende_Abgleichprsys
                                            End If

                                        Else    'gilt bei Rahmengeometrie

                                            If PunktinBogenNeu("O", BS0bld(sblditem).typ, BSbogen(BS0bld(sblditem).ptr).mpx, BSbogen(BS0bld(sblditem).ptr).mpy, _
                                                    BS0bld(sblditem).aussen.ax, BS0bld(sblditem).aussen.ay, BS0bld(sblditem).aussen.ex, BS0bld(sblditem).aussen.ey, sx, sy) Then
                                                ron = BS0bldueb(j).iPtrSys
                                                gef = j
                                                GoTo Ende_Abgleichprsys
                                            End If
                                        End If
                                    End If
                                End If
                            End If

' This label is the shared step to the next item. The ring ends when the walk comes back to
' srschl.
MBRA_AbgleichRahmensystemPR_NextBld:
                            snchfg = 1
                            sblditem = Nachfolgerbld(sblditem, snchfg, BS0bld)
                            If sblditem = srschl Then Exit Do

                        Loop
                    Next j
                End If

' This label is reached with ron 0 when no system was found, or by GoTo with ron and gef set.
Ende_Abgleichprsys:

                ' The post stores gef as the character from StringTools.Chr, and the profile is
                ' reset only for pointers below 5000.
                If ron > 0 Then  'Rahmensystem gefunden

                    'Pros in gefundenem Rahmensystem braucht als Lagenangabe die laufende Vergabe 
                    ' 1-9 ausserhalb des Rahmensystems

                    BS0prs(i).bldueb = StringTools.Chr(gef)

                    'Profil abgleichen

                    If BS0prs(i).stdptr < 5000 Then   'kein System-Pros (aber auch schon Daten geaendert)

                        ' No alignment happens when the found system is the table's iIdxRsys. The
                        ' table is SSHz for wood and SSKz otherwise.
                        If (bPB And ron <> SSHz.iIdxRsys) OrElse (Not bPB And ron <> SSKz.iIdxRsys) Then
                            'Sonst handelt es sich um einen (Sprossen-) Pros, kein Abgleich erforderlich

                            If UeberOb Then 'Pros oberhalb
                                ' An upper post later sends update position 1, which in
                                ' UpdateProfil selects the seb range. A lower post sends 3, which
                                ' selects the web range.
                                sProfilnr1 = 6
                                eProfilzuweisung = 1
                            Else
                                sProfilnr1 = 5
                                eProfilzuweisung = 3
                            End If

                            If bPB Then
                                ' For wood, columns 5 and 6 of SSHblds are read directly, without
                                ' the sLage mapping used for frame items.
                                BS0prs(i).stdptr = SSHblds(ron).qptr(sProfilnr1)
                                BS0prs(i).breite = SSHblds(ron).breite(sProfilnr1)

                                'Ist Pfosten am Bock beteiligt?
                                If (Asc_C(BS0prs(i).kz) And 24) > 0 Then
                                    'Flag für Breitenänderung des Bockes setzen
                                    pbBreitenAenderungBockPfosten = True
                                End If

                                'Mögliche Laenge-/Winkeländerungen durch Dickenänderung berücksichtigen
                                If BS0prs(i).stdptr > 5000 Then 'Sys
                                    ' A pointer above 5000 has no SSHbldq row, so the thickness is
                                    ' set to 0.
                                    BS0prs(i).eDicke = 0
                                Else
                                    BS0prs(i).eDicke = SSHbldq(BS0prs(i).stdptr).eDicke(1)
                                End If

                                If piDurchlauf = 1 Then
                                    'Update der Daten fuer Bearbeitung
                                    Call MBRA_AbgleichRahmensystem_UpdateProfil(eProfilzuweisung, "P", i, BS0prs(i).breite, gef, BS0bldueb)
                                End If

                            Else
                                ' Only the first SSK entry with a matching yLage and yWas 0 is
                                ' used, and the loop exits there. If that entry's iStdPtr is 0 or
                                ' less, nothing is changed.
                                For j = SSKrsysv(ron).iProfV To SSKrsysv(ron).iProfB
                                    If SSKrsysp(j).yLage = sProfilnr1 And SSKrsysp(j).yWas = 0 Then
                                        If SSKrsysp(j).iStdPtr > 0 Then
                                            ' On pass 2, the change flag is set only when the new
                                            ' pointer differs from the post's current one.
                                            If piDurchlauf = 2 Then
                                                If BS0prs(i).stdptr <> SSKrsysp(j).iStdPtr Then
                                                    'Profilwechsel kann zu Geometrieänderungen führen
                                                    pbPfostenProfilWechsel = True
                                                End If
                                            End If
                                            BS0prs(i).stdptr = SSKrsysp(j).iStdPtr
                                            'Profilbreite gefunden
                                            BS0prs(i).breite = SSKhp(SSKhpv(SSKrsysp(j).iStdPtr).iPtrHP).eBreite

                                            'Ist Pfosten am Bock beteiligt?
                                            If (Asc_C(BS0prs(i).kz) And 24) > 0 Then
                                                'Flag für Breitenänderung des Bockes setzen
                                                pbBreitenAenderungBockPfosten = True
                                            End If

                                            If piDurchlauf = 1 Then
                                                'Update der Daten für Bearbeitung  
                                                Call MBRA_AbgleichRahmensystem_UpdateProfil(eProfilzuweisung, "P", i, BS0prs(i).breite, gef, BS0bldueb)

                                            End If
                                        End If

                                        ' Exit For is taken after the first matching entry even
                                        ' when its pointer was not usable.
                                        Exit For
                                    End If
                                Next j

                            End If
                        End If
                    End If
                End If

                'Bei Pro- und Contesen Kanal mit Sprossenangabe abgleichen

                If BS0prs(i).stdptr < 5000 Then   'kein System-Zarge (aber auch schon Daten geaendert)

                    ' Daten holen
                    tRegDatenausBldUpdate.breite = BS0prs(i).breite
                    ' tRegDatenausBldUpdate is created once and reused for every post. Its width
                    ' and first pointer are loaded from the post, and Rahmenaenderungensuchen may
                    ' replace them with a stored "P" update for post i.
                    tRegDatenausBldUpdate.ptr(1) = BS0prs(i).stdptr

                    ' bRegUseLongDatenausBldUpdate is reset before every call because it is passed
                    ' by reference.
                    bRegUseLongDatenausBldUpdate = False

                    If bPB Then
                        ' Wood passes 3 + 2048 as the count argument, and every other material
                        ' passes 3.
                        anz = 3 + 2048
                    Else
                        anz = 3
                    End If

                    Call Rahmenaenderungensuchen(tRegDatenausBldUpdate, 1, anz, -1, _
                        "P", i, " ", " ", 0, BS0z.rahmupd, BS0bldupd, bRegUseLongDatenausBldUpdate, False)

                    ' The width coming back is written to the post unconditionally, whether or not
                    ' a stored update was found.
                    BS0prs(i).breite = tRegDatenausBldUpdate.breite

                    ' A profile different from the stored update undoes this post's change flag set
                    ' above, because this pointer replaces the realigned one.
                    If BS0prs(i).stdptr <> tRegDatenausBldUpdate.ptr(1) Then
                        ' The flag goes back to the value it had on entry to this post, which
                        ' drops any change set by the table lookup above.
                        pbPfostenProfilWechsel = bMerkWechsel
                    End If

                    ' From here on the post uses the pointer returned by the search.
                    BS0prs(i).stdptr = tRegDatenausBldUpdate.ptr(1)

                    If bPB Then
                        'Wurde die Dicke upgedatet?
                        If tRegDatenausBldUpdate.bUpdateDicke Then
                            'Dicke aktualisieren
                            BS0prs(i).eDicke = tRegDatenausBldUpdate.eDicke
                        Else
                            'Wichtig, da bDickeNachUpdate true was
                            If BS0prs(i).stdptr > 5000 Then 'Sys
                                ' For wood without a thickness update, eDicke is recomputed from
                                ' the final pointer: 0 above 5000, otherwise the SSHbldq value.
                                BS0prs(i).eDicke = 0
                            Else
                                BS0prs(i).eDicke = SSHbldq(BS0prs(i).stdptr).eDicke(1)
                            End If
                        End If
                    End If
                End If

            End If
        Next i

        ' The restored marker is the one saved on entry.
        csFehlerzeile = iFehlerzeileAlt
    End Sub

    ''' <summary>
    ''' Aussenbreite Alu-Einleger mit Hoehe verrechnen
    ''' </summary>
    Public Function MBRA_AluAussenBzglHolzInnen_Abzug_BreiteEinleger(ByVal pbHolz As Boolean, ByVal piIdx As Short, ByRef BS0z As Tzaehler, ByRef BS0anlfIdx() As IndexAnliegendeFelderErf, ByRef BS0anlf() As AnliegendeFelderErf, ByRef BS0felds() As Tfeldseite, ByRef peSoAlu As Single) As Single
        'Version 02.00.00 vom 26.03.12 Alubreite nach Holzdialog neu ermitteln

        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        ' The saved csFehlerzeile is written back before each of the three exits.
        csFehlerzeile = 6088080

        Dim i, j, gef As Short
        Dim sFeldNr As Short
        Dim sFeldseite As Short
        Dim sEinlf2 As Short
        Dim sPtrEinlf2 As Short

        ' An index above 1000 refers to a post side: above 2000 it is side 2, otherwise side 1.
        ' The index row is (i - 1) * 2 + side, so 1003 uses row 5 and 2003 uses row 6. An index of
        ' 1000 or less is a frame row, used directly.
        If piIdx > 1000 Then
            ' Post rows are read only when some adjoining post fields exist.
            If BS0z.iAnzAnlfPf > 0 Then
                If piIdx > 2000 Then
                    i = piIdx - 2000
                    gef = 2
                Else
                    i = piIdx - 1000
                    gef = 1
                End If

                ' The fields of a row lie at iPtrDaten .. iPtrDaten + iAnzFeld - 1. The first
                ' field whose BSfeldueb entry has hz bit 64 set decides the result.
                For j = 1 To BS0anlfIdx((i - 1) * 2 + gef).iAnzFeld
                    sFeldNr = BS0anlf(BS0anlfIdx((i - 1) * 2 + gef).iPtrDaten + j - 1).iFeldNr
                    If (Asc_C(BSfeldueb(sFeldNr).hz) And 64) > 0 Then
                        sFeldseite = BS0anlf(BS0anlfIdx((i - 1) * 2 + gef).iPtrDaten + j - 1).iFeldSeite
                        'Wenn nicht Holz, dann ermittelte Aussenhoehe zurueckgeben
                        If Not pbHolz Then
                            ' Bit 1 of CSaftmerk.aktion2 is set only around the
                            ' ALLG_EINL_ObersterEinleger call and is cleared directly after it.
                            Call ALLG_SetzeBit(CSaftmerk.aktion2, 1, 1)

                            sPtrEinlf2 = 0
                            sEinlf2 = ALLG_EINL_ObersterEinleger(False, sFeldNr, sFeldseite, 0, _
                                                                 BS2fz.einlf + 1, BS2bld, BS2felds, BS2einlf, BS2einl, True, False, sPtrEinlf2)

                            'Saftmerkmal Aktion2 wieder zuruecksetzen
                            Call ALLG_SetzeBit(CSaftmerk.aktion2, 1, 0)


                            'Hier nochmal diffizieller Fall: Kein Update der Aussenhoehe,
                            'aber Berechnugn SoAlu muss beruecksichtigt werden
                            If sEinlf2 > 5000 Then
                                ' A result above 5000 carries the insert index plus 5000, so 5012
                                ' means insert 12. Only then is peSoAlu written: from the insert's
                                ' eSoAlu if iChange bit 16 is set, otherwise from the fold table
                                ' reached through the insert's pointer.
                                sEinlf2 = sEinlf2 - 5000
                                If (BS2einl(sEinlf2).iChange And 16) > 0 Then
                                    peSoAlu = BS2einl(sEinlf2).eSoAlu
                                Else
                                    peSoAlu = SSKhpfakz(SSKhp(SSKhpv(BS2einl(sEinlf2).stdptr).iPtrHP).iPtrFalzKz(1)).eSoAluFib
                                End If
                            End If
                        End If
                        ' The insert width of the field side is returned for wood and non-wood
                        ' alike. peSoAlu is changed only on the non-wood path.
                        MBRA_AluAussenBzglHolzInnen_Abzug_BreiteEinleger = BS0felds(sFeldseite).einlbr
                        csFehlerzeile = iFehlerzeileAlt
                        Exit Function
                    End If
                Next
            End If
        Else
            ' The frame path mirrors the post path, but it uses piIdx as the row and requires
            ' iAnzAnlfBld above 0.
            If BS0z.iAnzAnlfBld > 0 Then
                For j = 1 To BS0anlfIdx(piIdx).iAnzFeld
                    sFeldNr = BS0anlf(BS0anlfIdx(piIdx).iPtrDaten + j - 1).iFeldNr
                    If (Asc_C(BSfeldueb(sFeldNr).hz) And 64) > 0 Then
                        sFeldseite = BS0anlf(BS0anlfIdx(piIdx).iPtrDaten + j - 1).iFeldSeite
                        'Wenn nicht Holz, dann ermittelte Aussenhoehe zurueckgeben
                        If Not pbHolz Then
                            Call ALLG_SetzeBit(CSaftmerk.aktion2, 1, 1)

                            sPtrEinlf2 = 0
                            sEinlf2 = ALLG_EINL_ObersterEinleger(False, sFeldNr, sFeldseite, 0, _
                                                                 BS2fz.einlf + 1, BS2bld, BS2felds, BS2einlf, BS2einl, True, False, sPtrEinlf2)

                            'Saftmerkmal Aktion2 wieder zuruecksetzen
                            Call ALLG_SetzeBit(CSaftmerk.aktion2, 1, 0)


                            'Hier nochmal diffizieller Fall: Kein Update der Aussenhoehe,
                            'aber Berechnugn SoAlu muss beruecksichtigt werden
                            If sEinlf2 > 5000 Then
                                sEinlf2 = sEinlf2 - 5000
                                If (BS2einl(sEinlf2).iChange And 16) > 0 Then
                                    peSoAlu = BS2einl(sEinlf2).eSoAlu
                                Else
                                    peSoAlu = SSKhpfakz(SSKhp(SSKhpv(BS2einl(sEinlf2).stdptr).iPtrHP).iPtrFalzKz(1)).eSoAluFib
                                End If
                            End If
                        End If
                        MBRA_AluAussenBzglHolzInnen_Abzug_BreiteEinleger = BS0felds(sFeldseite).einlbr
                        csFehlerzeile = iFehlerzeileAlt
                        Exit Function
                    End If
                Next
            End If
        End If
        ' 0 is returned when there are no adjoining rows or when no listed field has hz bit 64.
        MBRA_AluAussenBzglHolzInnen_Abzug_BreiteEinleger = 0

        csFehlerzeile = iFehlerzeileAlt
    End Function

    ''' <summary>
    ''' Vorbereitung für Abgleich Rahmensystem in Update
    ''' </summary>
    ''' <param name="piIdxUeb">Index in Übersicht für Update</param>
    ''' <param name="peBreite">Möglicherweise geänderte Breite</param>
    Public Sub MBRA_AbgleichRahmensystem_UpdateProfil(ByVal piLage As Short, _
                                                      ByVal psTyp As String, ByVal piIdNr1 As Short, ByVal peBreite As Single, ByRef piIdxUeb As Short, _
                                                      ByRef BS0bldueb() As Tbldueberblick)

        'Version 01.00.00 vom 21.02.08
        If BS1z.PRS = 0 Then Exit Sub

        ' The early return when BS1z.PRS is 0 happens before csFehlerzeile is changed, so nothing
        ' needs restoring on that path.
        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6088082

        Dim sUebSeite As Short
        Dim tDatenausBldUpdate As New Datenausbldupdate
        Dim tDatenausBldUpdateSeite As New Datenausbldupdate

        ' Positions above 2 take the overview entry's web range, and positions 1 and 2 take its
        ' seb range. This is why a lower post (position 3) and an upper post (position 1) record
        ' against different ranges.
        If piLage > 2 Then
            tDatenausBldUpdateSeite.ebvon = BS0bldueb(piIdxUeb).webvon
            tDatenausBldUpdateSeite.ebbis = BS0bldueb(piIdxUeb).webbis
        Else
            tDatenausBldUpdateSeite.ebvon = BS0bldueb(piIdxUeb).sebvon
            tDatenausBldUpdateSeite.ebbis = BS0bldueb(piIdxUeb).sebbis
        End If

        ' The side number passed on is the character code of the range start.
        sUebSeite = Asc_C(tDatenausBldUpdateSeite.ebvon)

        ' Only the width is filled in. The pointer fields of tDatenausBldUpdate stay at their
        ' initial values.
        tDatenausBldUpdate.breite = peBreite

        'Rahmenänderungsupdate
        Call Rahmenaenderungupdate(tDatenausBldUpdateSeite, tDatenausBldUpdate, _
                                            9, _
                                            1, psTyp, piIdNr1, "", "", _
                                            giAnzBldUpd, gtBldUpd, sUebSeite)

        ' mbBldUpdate is set after every recorded update and is never reset here.
        mbBldUpdate = True

        csFehlerzeile = iFehlerzeileAlt
    End Sub

#End Region

End Module
