' Builds the outline of one frame member as sides in ptUmriss, counted by piAnz, appended through
' UMRI_SeiteAufnehmen. UMRI_Blendrahmen first has UMRI_Blendrahmen_Daten read both joints into
' pBldS, with 1 for the start and 2 for the end. It then draws the end joint and the start joint
' with the Wechselgebilde, Gehrung, GehrungAnsicht or KonterDurch routines, chosen by each joint's
' letter. After UMRI_ALLG_VorgKurs links the sides, Korrektur_Ende and Korrektur_Anfang cut the
' outline against neighbouring members. The routines share tables such as BS1bld, BS2bld and
' BSbogen, whose temporary arc slots are flagged kz "F" after use, and each one saves, sets and
' restores csFehlerzeile.
Option Strict Off
Option Explicit On

Public Module erfb03g

    Private Const klModul As Short = 6317
    ''' <summary>
    ''' klModulID is 6317 × 1000 = 6317000. Each procedure adds its own even offset from 2 to 34, so
    ''' csFehlerzeile holds 6317002 while UMRI_Blendrahmen runs and 6317034 in
    ''' UMRI_Blendrahmen_GehrungAnsicht_Breite. The product is an Integer because the literal 1000
    ''' is an Integer, so the Short constant does not overflow.
    ''' </summary>
    Private Const klModulID As Integer = klModul * 1000

#Region "Constants"

    'Blendrahmen
    Private Const kiWgTeilt As Short = 1
    ''' <summary>
    ''' These four values are the roles UMRI_Blendrahmen_Wechselgebilde can give the member within
    ''' one BSwg record: matched through iTeilt, through iGegen, or as the first or second entry of
    ''' iWteile. Only the first two are named in its Select; the other two share Case Else.
    ''' </summary>
    Private Const kiWgGegen As Short = 2
    Private Const kiWgWteil1 As Short = 3
    Private Const kiWgWteil2 As Short = 4

#End Region


#Region "Blendrahmen"
    ''' <summary>
    ''' Entry point. piIdx selects the member in BS0bld, and piDurchlauf makes neighbour lookups use
    ''' BS1bld when it is 1 and BS2bld for any other value. piAnz is reset to 0 and ends as the
    ''' number of recorded sides. pbFarbigeProfile and pbITF enable the view-style mitre.
    ''' pbBerechnung and pbKlinkschnittBerechnen are passed on to the joint reading. pbUfBerechnung,
    ''' together with piWas = 1, allows the display update at the end.
    ''' </summary>
    Public Sub UMRI_Blendrahmen(ByRef piWas As Short,
                                ByRef piDurchlauf As Short,
                                ByRef piIdx As Short,
                                ByRef BS0bld() As Types.Tblendrahmen,
                                ByRef BS0prs() As Types.Tprs,
                                ByRef BS0averb() As Types.Taverbindung,
                                ByRef BS0akverb() As Types.Takverbindung,
                                ByRef BS0zverb() As Types.Tzverbindung,
                                ByRef piAnz As Short,
                                ByRef ptUmriss() As Types.UmrissSeite,
                                Optional ByVal pbFarbigeProfile As Boolean = True,
                                Optional ByVal pbITF As Boolean = False,
                                Optional ByVal pbBerechnung As Boolean = False,
                                Optional ByVal pbUfBerechnung As Boolean = False,
                                Optional ByVal pbKlinkschnittBerechnen As Boolean = False)

        ' The caller's marker is kept in iFehlerzeile and put back on both exits, the early return
        ' of the "k9" case and the normal end, so the caller's value survives this call.
        Dim iFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = klModulID + 2

        Dim bHolz As Boolean
        Dim iWg As Short
        Dim pblvrls As String = String.Empty
        Dim punkt As New Types.echtkoord
        Dim pBldS(2) As Types.Blendrahmendaten
        Dim dLaenge As Single
        Dim dSNX As Single
        Dim dSNY As Single
        Dim iRc As Short
        Dim pbreion As Single

        ' Only indices 1 and 2 of pBldS are used: 1 holds the start joint and 2 the end joint,
        ' matching iLage in UMRI_Blendrahmen_Daten. Ends without a joint pointer are never written
        ' there, so for such ends this initialisation decides what the code below sees.
        Call Utility.Initialize(Of Types.Blendrahmendaten)(pBldS)
        piAnz = 0

        '# Sonderfall im Pfostendialog #
        If CSaftmerk.material.IsWoodOrWoodAluminum AndAlso piDurchlauf = 1 Then
            ' bHolz is true only for wood or wood-aluminium material on the first pass. It later
            ' selects the wood tables SSHevp and SSHeckvb over the other tables in the joint
            ' reading and in the display update.
            bHolz = True
        Else
            bHolz = False
        End If

        ' typ and kurs are joined as text, so the test matches a member of type "k" with kurs "9".
        ' Such a member gets two sides of type "k" on its own arc, both at (0,0). The second
        ' side's radius is reduced by the member width. The routine then returns without reading
        ' joints or running corrections.
        If BS0bld(piIdx).typ.ToString & BS0bld(piIdx).kurs.ToString = "k9" Then
            Call UMRI_SeiteAufnehmen(0, 0, True, "k", BS0bld(piIdx).ptr, piAnz, ptUmriss)
            Call UMRI_SeiteAufnehmen(0, 0, True, "k", BS0bld(piIdx).ptr, piAnz, ptUmriss, 0, 0, False)
            ' Example: an arc radius of 900 and a member width of 70 give 830 for the second side.
            ptUmriss(2).eRad = ptUmriss(2).eRad - BS0bld(piIdx).breite
            Call UMRI_ALLG_VorgKurs(False, piAnz, ptUmriss)
            csFehlerzeile = iFehlerzeile
            Exit Sub 'Sonderfall im Pfostenkreuz
        End If


        ' Must run before any pBldS field is read. It fills the points, neighbour numbers,
        ' correction members and the joint letter for both ends.
        Call UMRI_Blendrahmen_Daten(piDurchlauf, bHolz, piIdx, pBldS, BS0bld, BS0averb, BS0akverb, BS0zverb, pbBerechnung, pbKlinkschnittBerechnen)

        'vorhergehendes Gebilde
        pblvrls = BS0bld(piIdx).typ.ToString
        ' The end-2 part starts along the member's own edge, so the member's type becomes the side
        ' type. Type "k" is recorded as "i", as at the other places in this module where a "k"
        ' type is taken over.
        If pblvrls = "k" Then pblvrls = "i"

        'Sonderfall Umklappbaren Flügel im Flügelanbauen (Klappfenster)
        If pBldS(2).sVerbArt = "W" Then
            ' A "W" end joint takes the whole end-2 branch. The Wechselgebilde routine records the
            ' first side and the joint points itself, so none of the normal end-2 sides are added.
            Call UMRI_Blendrahmen_Wechselgebilde(pblvrls,
                                                 piIdx,
                                                 2,
                                                 pBldS,
                                                 BS0bld,
                                                 BS0prs,
                                                 piAnz,
                                                 ptUmriss)
        Else
            'Sonderfall : Wechselprofil erzeugter Pfostenschnitt (nur Kunststoff) kein Linienumriss!!!!!!!!
            If BS0bld(piIdx).sTypER <> BS0bld(piIdx).typ And (pBldS(2).sVerbArt = "G" Or pBldS(2).sVerbArt = "F") Then
                ' When the member's sTypER differs from its typ and the end joint is a mitre "G"
                ' or "F", the outline starts with a straight side at the outer end point. It then
                ' runs along the member's edge to the first joint point. The start branch closes
                ' this case later with a straight side back to the outer start point.
                Call UMRI_SeiteAufnehmen(BS0bld(piIdx).aussen.ex, BS0bld(piIdx).aussen.ey, True, "l", 0, piAnz, ptUmriss)
                Call UMRI_SeiteAufnehmen(pBldS(2).ePx(1), pBldS(2).ePy(1), False, pblvrls, BS0bld(piIdx).ptr, piAnz, ptUmriss)
            Else
                'Normale Ablaufvariante (alle standartmäßigen Sonderfälle mit eingeschlossen)
                Call UMRI_SeiteAufnehmen(pBldS(2).ePx(1), pBldS(2).ePy(1), True, pblvrls, BS0bld(piIdx).ptr, piAnz, ptUmriss)
            End If

            'Ersten Teil einer (verkeilten gesteckten) Verbindung zeichnen
            If pBldS(2).sVerbArt = "V" Then
                ' For a "V" joint, ALLG_Klinkschnitt receives the distance between the two joint
                ' points, the points themselves and 2 for the end. It returns a notch point in
                ' dSNX/dSNY and a code in iRc.
                dLaenge = AbstandAnachB(pBldS(2).ePx(1), pBldS(2).ePy(1), pBldS(2).ePx(2), pBldS(2).ePy(2))

                punkt.ax = pBldS(2).ePx(1)
                punkt.ay = pBldS(2).ePy(1)
                punkt.ex = pBldS(2).ePx(2)
                punkt.ey = pBldS(2).ePy(2)

                Call ALLG_Klinkschnitt(2, dLaenge, punkt, dSNX, dSNY, iRc)
                ' Only a zero code adds the notch point; otherwise the outline runs straight from
                ' ePx(1) to ePx(2). The start branch walks the same pieces in the opposite order,
                ' from ePx(2) through the notch to ePx(1).
                If iRc = 0 Then
                    Call UMRI_SeiteAufnehmen(dSNX, dSNY, False, "l", 0, piAnz, ptUmriss)
                End If

                Call UMRI_SeiteAufnehmen(pBldS(2).ePx(2), pBldS(2).ePy(2), False, "l", 0, piAnz, ptUmriss)

                'Gehrungsverbindung und Ofen-Gehrungsverbindung zeichnen
            ElseIf pBldS(2).sVerbArt = "G" OrElse pBldS(2).sVerbArt = "F" Then


                ' The view-style mitre is used only when four things hold: xiProgramm is 1 or
                ' pbITF is set, the joint is "G" rather than "F", and pbFarbigeProfile is true. In
                ' every other case control falls through to UMRI_Blendrahmen_Gehrung.
                If xiProgramm = 1 OrElse pbITF Then
                    'Erzeuge Trapezfrontschnitt durch WR-Farbe
                    If pBldS(2).sVerbArt = "G" Then
                        If pbFarbigeProfile Then

                            If gtSchalter.bWechselProfil Then
                                ' With the change-profile switch on, the member's snr is passed
                                ' instead of piIdx. That index is then used with BS1bld or BS2bld,
                                ' chosen by piDurchlauf, rather than with BS0bld.
                                iWg = BS0bld(piIdx).snr
                            Else
                                iWg = piIdx
                            End If

                            If piDurchlauf = 1 Then
                                Call UMRI_Blendrahmen_GehrungAnsicht(bHolz, iWg, 2, pBldS, BS1bld, BS1prs, piAnz, ptUmriss)
                            Else
                                Call UMRI_Blendrahmen_GehrungAnsicht(bHolz, iWg, 2, pBldS, BS2bld, BS2prs, piAnz, ptUmriss)
                            End If

                            ' Jumps over the plain mitre so the end-2 cut is not recorded twice.
                            GoTo ExitPt
                        End If
                    End If
                    'Weiter mit regulärem Schnittpunkt (Polymorph, Deckend, etc)
                End If

                '** ursprüngliche Version (vor WR-Schnittpunkt) **
                Call UMRI_Blendrahmen_Gehrung(piIdx, 2, pBldS, BS0bld, BS0prs, piAnz, ptUmriss)

            Else
                ' Every end-joint letter other than "V", "G" and "F" ends here. KonterDurch itself
                ' adds sides only for "D", "K" and "X".
                Call UMRI_Blendrahmen_KonterDurch(piDurchlauf, piIdx, 2, pBldS, BS0bld, piAnz, ptUmriss)
            End If

        End If

' Both end-2 paths meet here. From now on pBldS(1), the start joint, is handled.
ExitPt:

        ' As for the end, a "W" start joint replaces the whole start branch, including the closing
        ' straight side used for a differing sTypER.
        If pBldS(1).sVerbArt = "W" Then 'Spezialfall: Wechselgebilde
            Call UMRI_Blendrahmen_Wechselgebilde(pblvrls,
                                                 piIdx,
                                                 1,
                                                 pBldS,
                                                 BS0bld,
                                                 BS0prs,
                                                 piAnz,
                                                 ptUmriss)
        Else

            'folgendes Gebilde.
            pblvrls = BS0bld(piIdx).sTypER.ToString

            'Anderer Profiltyp mit gleichem Farbschlüssel (Sonderbehandlung bei ungleichem Farbschlüssel oder Ausnahmefall)
            If BS0bld(piIdx).sTypER <> BS0bld(piIdx).typ Then

                ' a = anderes Gebilde (zweite Farbaufnahme für Pfosten im Ofen)
                pblvrls = "a"
                ' When sTypER differs from typ, the side is recorded as type "a" and eBreiteER is
                ' passed as its width. Otherwise pbreion stays 0.
                pbreion = BS0bld(piIdx).eBreiteER

            End If

            If pblvrls = "k" Then pblvrls = "i"

            ' This side runs along the member's edge back to the start joint point ePx(2). The
            ' trailing arguments 0, pbreion and True differ from the other calls and carry the
            ' sTypER width.
            Call UMRI_SeiteAufnehmen(pBldS(1).ePx(2), pBldS(1).ePy(2), True, pblvrls, BS0bld(piIdx).ptr, piAnz, ptUmriss, 0, pbreion, True)
            ' When no width was passed, the arc radius is moved by the member width here instead:
            ' "i" sides shrink and "a" sides grow. This includes an "a" side whose eBreiteER is 0.
            ' Example: radius 1200 and width 68 give 1132 for "i" and 1268 for "a". Straight "l"
            ' sides are left alone.
            If pbreion = 0 Then
                If pblvrls = "i" Then
                    ptUmriss(piAnz).eRad = ptUmriss(piAnz).eRad - BS0bld(piIdx).breite
                ElseIf pblvrls = "a" Then
                    ptUmriss(piAnz).eRad = ptUmriss(piAnz).eRad + BS0bld(piIdx).breite
                End If
            End If

            'Ersten Teil einer (verkeilten gesteckten) Verbindung zeichnen
            If pBldS(1).sVerbArt = "V" Then
                ' The "V" start joint mirrors the end. The side to ePx(2) above comes first, then
                ' the notch point from ALLG_Klinkschnitt called with 1, then a side to ePx(1).
                dLaenge = AbstandAnachB(pBldS(1).ePx(1), pBldS(1).ePy(1), pBldS(1).ePx(2), pBldS(1).ePy(2))

                punkt.ax = pBldS(1).ePx(1)
                punkt.ay = pBldS(1).ePy(1)
                punkt.ex = pBldS(1).ePx(2)
                punkt.ey = pBldS(1).ePy(2)

                'iRc gibt zurück, dass kein Schnittpunkt entsteht.
                Call ALLG_Klinkschnitt(1, dLaenge, punkt, dSNX, dSNY, iRc)
                If iRc = 0 Then
                    Call UMRI_SeiteAufnehmen(dSNX, dSNY, False, "l", 0, piAnz, ptUmriss)
                End If

                Call UMRI_SeiteAufnehmen(pBldS(1).ePx(1), pBldS(1).ePy(1), False, "l", 0, piAnz, ptUmriss)


                'Gehrungsverbindung und Ofen-Gehrungsverbindung zeichnen
            ElseIf pBldS(1).sVerbArt = "G" OrElse pBldS(1).sVerbArt = "F" Then

                ' Same selection as for the end joint, now using the start data at index 1.
                If xiProgramm = 1 OrElse pbITF Then
                    'Erzeuge Trapezfrontschnitt durch WR-Farbe
                    If pBldS(1).sVerbArt = "G" Then
                        If pbFarbigeProfile Then

                            If gtSchalter.bWechselProfil Then
                                iWg = BS0bld(piIdx).snr
                            Else
                                iWg = piIdx
                            End If

                            If piDurchlauf = 1 Then
                                Call UMRI_Blendrahmen_GehrungAnsicht(bHolz, iWg, 1, pBldS, BS1bld, BS1prs, piAnz, ptUmriss)
                            Else
                                Call UMRI_Blendrahmen_GehrungAnsicht(bHolz, iWg, 1, pBldS, BS2bld, BS2prs, piAnz, ptUmriss)
                            End If

                            ' Skips the plain mitre for the start, so only the view-style cut is
                            ' recorded.
                            GoTo ExitPt2
                        End If
                    End If
                    'Weiter mit regulärem Schnittpunkt (Polymorph, Deckend, etc)
                End If


                '** ursprüngliche Version (vor WR-Schnittpunkt) **
                Call UMRI_Blendrahmen_Gehrung(piIdx, 1, pBldS, BS0bld, BS0prs, piAnz, ptUmriss)

            Else
                ' Start joints with letters other than "V", "G" and "F".
                Call UMRI_Blendrahmen_KonterDurch(piDurchlauf, piIdx, 1, pBldS, BS0bld, piAnz, ptUmriss)
            End If


ExitPt2:

            '### Ausnahmeschnitt nur bei Pfosten ###
            If BS0bld(piIdx).sTypER <> BS0bld(piIdx).typ Then
                ' Closes the case opened at the start of the end-2 branch. A member with differing
                ' sTypER and a mitre at the start ends with a straight side back to its outer
                ' start point.
                If pBldS(1).sVerbArt = "G" OrElse pBldS(1).sVerbArt = "F" Then
                    Call UMRI_SeiteAufnehmen(BS0bld(piIdx).aussen.ax, BS0bld(piIdx).aussen.ay, False, "l", 0, piAnz, ptUmriss)
                End If
            End If
        End If

        ' Called after every side is in and before the corrections, which follow each side's yVorg
        ' link to find where that side begins.
        Call UMRI_ALLG_VorgKurs(False, piAnz, ptUmriss)

        ' Corrections run for the end joint first, then the start joint. Each runs only when its
        ' joint is not "W" and iKorrSeite names a member (> 0). The first argument is True only
        ' for post–transom joints (iVerbTyp 3), and True makes the correction skip the
        ' UMRI_Blendrahmen_Korrektur_Unnoetig test.
        If Not pBldS(2).sVerbArt = "W" Then
            If pBldS(2).iKorrSeite > 0 Then Call UMRI_Blendrahmen_Korrektur_Ende(pBldS(2).iVerbTyp = 3,
                                                                                 pBldS(2).iKorrSeite,
                                                                                 BS0bld,
                                                                                 piAnz,
                                                                                 ptUmriss,
                                                                                 False)
        End If

        ' Start-joint correction, under the same conditions as the end joint.
        If Not pBldS(1).sVerbArt = "W" Then
            If pBldS(1).iKorrSeite > 0 Then Call UMRI_Blendrahmen_Korrektur_Anfang(pBldS(1).iVerbTyp = 3,
                                                                                  pBldS(1).iKorrSeite,
                                                                                  BS0bld,
                                                                                  piAnz,
                                                                                  ptUmriss,
                                                                                  False)
        End If

        '# Aufruf der Berechnung #
        If piWas = 1 Then
            '## Rahmenupdate wg. Berechnung ##
            If BS0bld(piIdx).snr > 1000 Then
                ' The display update runs only with piWas = 1, a member snr above 1000 and
                ' pbUfBerechnung set.
                If pbUfBerechnung Then
                    'neu sichern. Berechnung abwarten (ab RL 0507)
                    Call UMRI_Blendrahmen_AnzeigeBerechnung(bHolz, piIdx, piAnz, ptUmriss, BS0bld)
                End If
            End If
        End If

        '## LG-Aufschlag bei unverstärkt und Schiebefüllung ##
        If gtSchalter.bLgAufdEvMitZugabe Then
            ' The allowance is added only when all of these hold: the allowance switch is on, the
            ' change-profile switch is off, the material is aluminium, plastics or alu-plus, and
            ' the member is straight ("l").
            If Not gtSchalter.bWechselProfil Then
                If CSaftmerk.material.IsAluminumOrPlasticsOrAluPlus Then
                    If BS0bld(piIdx).typ = "l" Then
                        UMRI_Blendrahmen_Zugabe(piIdx, BS0bld, piAnz, ptUmriss)
                    End If
                End If
            End If
        End If

        ' Puts the caller's marker back on the normal exit.
        csFehlerzeile = iFehlerzeile

    End Sub

    ''' <summary>
    ''' Computes up to two lines for an arched member in BS1bld, one per end, returned in ptKoord
    ''' with their count (0, 1 or 2) in piAnz. At each end a 45-degree helper line leaves the outer
    ''' point: x + 100 and y - 100 at the start, x - 100 and y - 100 at the end. It is cut with a
    ''' circle around the arc centre, radius minus eBreiteER, and the hit nearer the outer point
    ''' becomes ex/ey. The ax/ay point is either the outer point or the helper line's cut with the
    ''' vertical through the inner point.
    ''' </summary>
    Public Sub UMRI_Blendrahmen_AeIrTeilung(ByRef piIdx As Short, _
                                            ByRef piAnz As Short, _
                                            ByRef ptKoord() As Types.echtkoord)

        Const PROCNAME As String = "UMRI_Blendrahmen_AeIrTeilung"

        Dim iFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = klModulID + 4

        Dim iRC As Short

        Dim bVBL As Boolean

        Dim dSNx() As Single
        Dim dSNy() As Single

        ReDim dSNx(2)
        ReDim dSNy(2)

        Dim punkt As New Types.echtkoord

        piAnz = 0

        ' ReDim ptKoord(1) gives elements 0 and 1. Entries are filled from index 1 as hits are
        ' found, so a member with no hits returns piAnz 0.
        ReDim ptKoord(1)
        Call Utility.Initialize(Of Types.echtkoord)(ptKoord)

        bVBL = False
        ' bVBL is reset for each end. It is set only when that end's joint pointer is positive and
        ' the joint's SSHeckvb entry has typ "1"; then ax/ay is the outer point itself.
        If BS1bld(piIdx).vbptr(1) > 0 Then
            If SSHeckvb(BS1averb(BS1bld(piIdx).vbptr(1)).ptr).typ = "1" Then bVBL = True
        End If
        punkt.ax = BS1bld(piIdx).aussen.ax
        punkt.ay = BS1bld(piIdx).aussen.ay

        'Berechnung des VB-Schnittpunktes bei Bogenzugabe für LG-Aufdopplung und Gehrung
        punkt.ex = punkt.ax + 100
        ' Example: the outer start point (0, 500) gives a helper line to (100, 400).
        punkt.ey = punkt.ay - 100

        ' The circle lies inside the outer arc by eBreiteER. Example: radius 1000 and eBreiteER 60
        ' give a circle of radius 940.
        iRC = Schnittkreislinie(punkt.ax, _
                                punkt.ay, _
                                punkt.ex, _
                                punkt.ey, _
                                BSbogen(BS1bld(piIdx).ptr).mpx, _
                                BSbogen(BS1bld(piIdx).ptr).mpy, _
                                BSbogen(BS1bld(piIdx).ptr).radius - BS1bld(piIdx).eBreiteER, _
                                dSNx(1), dSNy(1), dSNx(2), dSNy(2))
        ' Schnittkreislinie codes 1 and 2 count as a hit. Any other code leaves this end without
        ' an entry and piAnz unchanged.
        If iRC = 1 Or iRC = 2 Then
            piAnz = piAnz + 1
            ReDim Preserve ptKoord(piAnz)
            Call Utility.Initialize(Of Types.echtkoord)(ptKoord)
            ' Keeps whichever of the two returned points is nearer the outer point.
            If AbstandAnachB(punkt.ax, punkt.ay, dSNx(2), dSNy(2)) < AbstandAnachB(punkt.ax, punkt.ay, dSNx(1), dSNy(1)) Then
                ptKoord(piAnz).ex = dSNx(2)
                ptKoord(piAnz).ey = dSNy(2)
            Else
                ptKoord(piAnz).ex = dSNx(1)
                ptKoord(piAnz).ey = dSNy(1)
            End If
            If bVBL Then
                ptKoord(piAnz).ax = punkt.ax
                ptKoord(piAnz).ay = punkt.ay
            Else
                ' The vertical is given by two points on x = innen.ax at y 0 and 100. Example: the
                ' helper line from (0, 500) to (100, 400) with innen.ax = 60 gives (60, 440).
                Call Schnittlinielinie(punkt.ax, _
                                       punkt.ay, _
                                       punkt.ex, _
                                       punkt.ey, _
                                       BS1bld(piIdx).innen.ax, _
                                       0, _
                                       BS1bld(piIdx).innen.ax, _
                                       100, _
                                       ptKoord(piAnz).ax, _
                                       ptKoord(piAnz).ay, _
                                       False)
            End If
        End If
        ' Same steps for the end: aussen.ex/ey as the outer point, helper direction (-100, -100),
        ' joint pointer vbptr(2) and the vertical through innen.ex.
        bVBL = False
        If BS1bld(piIdx).vbptr(2) > 0 Then
            If SSHeckvb(BS1averb(BS1bld(piIdx).vbptr(2)).ptr).typ = "1" Then bVBL = True
        End If
        punkt.ax = BS1bld(piIdx).aussen.ex
        punkt.ay = BS1bld(piIdx).aussen.ey
        punkt.ex = punkt.ax - 100
        punkt.ey = punkt.ay - 100
        iRC = Schnittkreislinie(punkt.ax, _
                                punkt.ay, _
                                punkt.ex, _
                                punkt.ey, _
                                BSbogen(BS1bld(piIdx).ptr).mpx, _
                                BSbogen(BS1bld(piIdx).ptr).mpy, _
                                BSbogen(BS1bld(piIdx).ptr).radius - BS1bld(piIdx).eBreiteER, _
                                dSNx(1), dSNy(1), dSNx(2), dSNy(2))
        If iRC = 1 Or iRC = 2 Then
            piAnz = piAnz + 1
            ReDim Preserve ptKoord(piAnz)
            Call Utility.Initialize(Of Types.echtkoord)(ptKoord)
            If AbstandAnachB(punkt.ax, punkt.ay, dSNx(2), dSNy(2)) < AbstandAnachB(punkt.ax, punkt.ay, dSNx(1), dSNy(1)) Then
                ptKoord(piAnz).ex = dSNx(2)
                ptKoord(piAnz).ey = dSNy(2)
            Else
                ptKoord(piAnz).ex = dSNx(1)
                ptKoord(piAnz).ey = dSNy(1)
            End If
            If bVBL Then
                ptKoord(piAnz).ax = punkt.ax
                ptKoord(piAnz).ay = punkt.ay
            Else
                Call Schnittlinielinie(punkt.ax, _
                                       punkt.ay, _
                                       punkt.ex, _
                                       punkt.ey, _
                                       BS1bld(piIdx).innen.ex, _
                                       0, _
                                       BS1bld(piIdx).innen.ex, _
                                       100, _
                                       ptKoord(piAnz).ax, _
                                       ptKoord(piAnz).ay, _
                                       False)
            End If
        End If

        csFehlerzeile = iFehlerzeile

    End Sub


    ''' <summary>
    ''' Rahmenupdate für Blendrahmen-Berechnung
    ''' </summary>
    Public Sub UMRI_Blendrahmen_AnzeigeBerechnung(ByRef pbHolz As Boolean, ByRef piIdx As Short, ByRef piAnz As Short, ByRef ptUmriss() As Types.UmrissSeite, ByRef BS0bld() As Types.Tblendrahmen)

        ' Applies a coupling depth to the outline. For wood the depth comes from the SSHevp entry
        ' at the member's aptr. Otherwise it is eKpEkoppl of the entry at the second falz pointer
        ' of the main profile, reached through stdptr. A depth of 0 leaves the outline untouched.
        Const PROCNAME = "UMRI_Blendrahmen_AnzeigeBerechnung"

        Dim iFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = klModulID + 6

        Dim iVert As Short
        Dim dVertiefung As Single
        Dim pbD() As Boolean

        If pbHolz Then
            dVertiefung = SSHevp(BS0bld(piIdx).aptr).eKoppl
        Else
            dVertiefung = SSKhpfakz(SSKhp(SSKhpv(BS0bld(piIdx).stdptr).iPtrHP).iPtrFalzKz(2)).eKpEkoppl
        End If
        'Rahmenupdate nur anzeigen wenn Twinline-Falz angewählt
        If dVertiefung = 0 Then
            ' Zero depth: returns before ptUmriss is touched, restoring the marker first.
            csFehlerzeile = iFehlerzeile
            Exit Sub
        End If

        ' pbD holds one flag per side index, 0 to piAnz. iVert, the side index from
        ' UMRI_ALLG_IndexRechteSeite, and the depth go to UMRI_ALLG_LinksAusKopplung. The same pbD
        ' array is then handed to UMRI_ALLG_Straffen, so the two calls must stay in this order.
        ReDim pbD(piAnz)
        iVert = UMRI_ALLG_IndexRechteSeite(piAnz, ptUmriss, 1)
        Call UMRI_ALLG_LinksAusKopplung(iVert, pbD, dVertiefung, piAnz, ptUmriss)
        Call UMRI_ALLG_Straffen(pbD, piAnz, ptUmriss)

        csFehlerzeile = iFehlerzeile

    End Sub

    ''' <summary>
    ''' Fills ptDaten(1) for the start and ptDaten(2) for the end of member piIdx. Each gets a joint
    ''' kind (iVerbTyp 1 frame–post, 2 dummy, 3 post–transom), two joint points, neighbour number
    ''' iAnsSnr, correction member iKorrSeite, bOfwGr180 and the one-letter cut sVerbArt. The kind
    ''' comes from bits of the member's kz. The data comes from BS0averb, BS0akverb or BS0zverb
    ''' through vbptr. Ends with no pointer, or whose bits match no case, are not written.
    ''' </summary>
    Public Sub UMRI_Blendrahmen_Daten(ByRef piDurchlauf As Short, _
                                      ByRef pbHolz As Boolean, _
                                      ByRef piIdx As Short, _
                                      ByRef ptDaten() As Types.Blendrahmendaten, _
                                      ByRef BS0bld() As Types.Tblendrahmen, _
                                      ByRef BS0averb() As Types.Taverbindung, _
                                      ByRef BS0akverb() As Types.Takverbindung, _
                                      ByRef BS0zverb() As Types.Tzverbindung, _
                                      ByVal pbBerechnung As Boolean, _
                                      ByVal pbKlinkschnittBerechnen As Boolean)


        '/* 9597
        Const PROCNAME As String = "UMRI_Blendrahmen_Daten"

        Dim iFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = klModulID + 8

        Dim iLage, iKnr As Short
        Dim iKart(2) As Short
        Dim bAVerb As Boolean, bGr1 As Boolean, bGrtgl As Boolean, bTpHol As Boolean
        Dim bVZ As Boolean, bZKB As Boolean
        Dim iSchleife, iL As Short
        Dim iVerbKz, ink, ined, iAnsPtr, iLageVerb As Short
        Dim tar(4, 2) As Single
        Dim iKorrSeite, igegen, iKarr, iKolaufr, iCode As Short
        Dim sKtyp, sKart As String
        Dim iRc As Short

        sKtyp = String.Empty
        sKart = String.Empty

        'Endungen für Verbindungen.Gehrung(G), Ofengehrung(F), Verkeilung(V), Dummy(D), Kopie(K), Klinkschnitt(Z)
        iKart(1) = &H6S '** Anfang
        ' iKart(1) = 6 keeps kz bits 2 and 4 for the start, and iKart(2) = 24 (hex 18) keeps bits
        ' 8 and 16 for the end. Each end therefore reads its own pair of bits from the same
        ' character.
        iKart(2) = &H18S '** Ende

        For iLage = 1 To 2

            'Initialisieren
            iKorrSeite = 0

            ' Example: a kz code of 22 gives 22 And 6 = 6 at the start, a post–transom joint, and
            ' 22 And 24 = 16 at the end, a dummy joint. The value 2 at the start and 8 at the end
            ' match no Case and leave that end unwritten.
            iVerbKz = Asc_C(BS0bld(piIdx).kz) And iKart(iLage)

            iAnsPtr = BS0bld(piIdx).vbptr(iLage)

            iRc = 0

            ' A pointer of zero or less means no joint at this end, and ptDaten(iLage) is left as
            ' it was.
            If iAnsPtr > 0 Then
                Select Case iVerbKz
                    Case 0, 4, 16
                        ' Value 0, with neither bit set, reads a frame–post joint from BS0averb.
                        ' The value 4 at the start or 16 at the end reads a dummy joint from
                        ' BS0akverb.
                        If iVerbKz = 0 Then

                            'Rahmen Pfosten-Pfosten Verbindung
                            ptDaten(iLage).iVerbTyp = 1
                            ' On the first pass for non-wood members, the pointer is replaced by
                            ' the one ALLG_WechselVerbindungBld returns, before any field is read.
                            If piDurchlauf = 1 AndAlso Not pbHolz Then iAnsPtr = ALLG_WechselVerbindungBld(iAnsPtr, 1, piIdx) 'sonst beliebige Änderung der Griffseite von pBldDruch 1

                            ' Bits of the joint's kz: 128 sets bAVerb, 8 sets bGrtgl and 16 sets
                            ' bGr1. ptr names the opposing entry; 0 there means there is none.
                            bAVerb = (Asc_C(BS0averb(iAnsPtr).kz) And 128) <> 0
                            bGrtgl = (Asc_C(BS0averb(iAnsPtr).kz) And 8) <> 0
                            bGr1 = (Asc_C(BS0averb(iAnsPtr).kz) And 16) <> 0
                            igegen = BS0averb(iAnsPtr).ptr

                            bTpHol = False
                            If pbHolz Then
                                ' For wood, bit 32 together with an SSHeckvb entry of typ "1" sets
                                ' bTpHol. This changes which stored point lands in tar row 2.
                                If (Asc_C(BS0averb(iAnsPtr).kz) And 32) > 0 Then
                                    If SSHeckvb(BS0averb(iAnsPtr).ptr).typ = "1" Then
                                        bTpHol = True
                                    End If
                                End If
                            End If

                            ' tar rows 1 to 4 take points 1 to 4 of the joint; with bTpHol, row 2
                            ' takes point 5 instead. ined and ink later pick two of these rows.
                            For iSchleife = 1 To 4
                                If iSchleife = 2 Then
                                    If bTpHol Then
                                        'Verbindungspunkte bei Teilprofil vertauscht
                                        tar(iSchleife, 1) = BS0averb(iAnsPtr).x(5)
                                        tar(iSchleife, 2) = BS0averb(iAnsPtr).y(5)

                                    Else
                                        tar(iSchleife, 1) = BS0averb(iAnsPtr).x(iSchleife)
                                        tar(iSchleife, 2) = BS0averb(iAnsPtr).y(iSchleife)
                                    End If
                                Else
                                    tar(iSchleife, 1) = BS0averb(iAnsPtr).x(iSchleife)
                                    tar(iSchleife, 2) = BS0averb(iAnsPtr).y(iSchleife)
                                End If
                            Next

                        Else

                            'Dummy gegen konstruktive Verbindung
                            ptDaten(iLage).iVerbTyp = 2
                            ' The dummy joint also supplies knr, which becomes iKorrSeite for the
                            ' later correction. Its flags come from kz bit 128 and fz bits 1 and
                            ' 2.
                            iKorrSeite = BS0akverb(iAnsPtr).knr
                            bAVerb = (Asc_C(BS0akverb(iAnsPtr).kz) And 128) <> 0
                            bGrtgl = (Asc_C(BS0akverb(iAnsPtr).fz) And 1) <> 0
                            bGr1 = (Asc_C(BS0akverb(iAnsPtr).fz) And 2) <> 0
                            igegen = BS0akverb(iAnsPtr).ptr

                            For iSchleife = 1 To 4
                                tar(iSchleife, 1) = BS0akverb(iAnsPtr).x(iSchleife)
                                tar(iSchleife, 2) = BS0akverb(iAnsPtr).y(iSchleife)
                            Next


                        End If

                        'Ausnahmeverbindungen für Wechselprofile
                        If gtSchalter.bWechselProfil Then
                            'Wenn Verbindungsprofil ein Pfosten ist, dann müsste iKolaufr = iKolauf sein.
                            'In der S-Datei mit der Urseite arbeiten. Bei der Verbindungsangabe
                            'wechselt das Profil und deckt sich dann wieder mit der S0-Datei. Deswegen die sechste Seite.
                            'freifluchtend oder verkeilt normaler Fall


                            For iSchleife = 1 To BSstpz(1).iAnzTbl
                                ' With the change-profile switch on, the partial-profile table is
                                ' searched for an entry whose first or second part is this member.
                                ' Its iUrSeite replaces piIdx for the neighbour lookup, and the
                                ' GoTo leaves both loops at the first match.
                                For iL = 1 To 2
                                    If BSteiltbl(iSchleife).iTeil(iL) = piIdx Then
                                        '//# Es handelt sich um ein Teilprofil #//
                                        iKolaufr = BSteiltbl(iSchleife).iUrSeite
                                        GoTo GefundenBldTb
                                    End If
                                Next iL
                            Next iSchleife

                        Else
                            'Aktuellen Verbindungspunkte wählen.
                            iKolaufr = piIdx
                        End If
' The search and the plain case both continue here with iKolaufr set.
GefundenBldTb:

                        ' The neighbour is the predecessor for the start and the successor for the
                        ' end, looked up in BS1bld on the first pass and in BS2bld otherwise.
                        If iLage = 1 Then
                            If piDurchlauf = 1 Then
                                iKnr = Vorgaengerbld(iKolaufr, 1, BS1bld)
                            Else
                                iKnr = Vorgaengerbld(iKolaufr, 1, BS2bld)
                            End If
                        Else
                            If piDurchlauf = 1 Then
                                iKnr = Nachfolgerbld(iKolaufr, 1, BS1bld)
                            Else
                                iKnr = Nachfolgerbld(iKolaufr, 1, BS2bld)
                            End If
                        End If

                        ' With bGrtgl set, a neighbour whose snr is above 1000 is replaced by that
                        ' snr. iKnr then holds a number above 1000 rather than an index, and later
                        ' code keeps such values apart with iKnr < 1000 and iAnsSnr > 1000 tests.
                        If bGrtgl Then
                            If gtSchalter.bWechselProfil Then
                                'Anderes Gebilde suchen, dann Rahmenupdate berücksichtigen
                                If piDurchlauf = 1 Then
                                    If BS1bld(iKnr).snr > 1000 Then
                                        iKnr = BS1bld(iKnr).snr
                                    End If
                                Else
                                    If BS2bld(iKnr).snr > 1000 Then
                                        iKnr = BS2bld(iKnr).snr
                                    End If
                                End If
                            Else
                                If BS0bld(iKnr).snr > 1000 Then
                                    iKnr = BS0bld(iKnr).snr
                                End If
                            End If
                        End If

                        ' igegen 0 means no opposing joint. The cut letter is "X", and rows 2 and
                        ' 1 become the joint points.
                        sKtyp = " "
                        If igegen = 0 Then
                            'Griffseite ist freifluchtend oder verkeilt.
                            sKtyp = "X"
                            ined = 2
                            ink = 1
                        Else
                            ' The cut letter and rows depend on the opposing joint's type, read
                            ' from SSHeckvb for wood and from SSKeckvb otherwise.
                            If pbHolz Then

                                Select Case SSHeckvb(igegen).typ
                                    ' Wood type "1" gives mitre "G". It becomes "F" when merkmal10
                                    ' has bit 2, or when this member or a neighbour numbered below
                                    ' 1000 has sTypER different from typ. The iKnr < 1000 check
                                    ' keeps a number above 1000 from being used as a BS0bld index.
                                    Case "1"c 'Teilprofil
                                        sKtyp = "G" 'Gehrung
                                        'Unterscheiden ob mit Ofen oder ohne Ofen
                                        If (Asc_C(CSaftmerk.merkmal10) And 2) = 2 Then
                                            sKtyp = "F"
                                        Else
                                            If iKnr < 1000 AndAlso BS0bld(iKnr).sTypER <> BS0bld(iKnr).typ Then sKtyp = "F"
                                            If BS0bld(piIdx).sTypER <> BS0bld(piIdx).typ Then sKtyp = "F"
                                        End If

                                        ined = 2
                                        ink = 1

                                    ' Every "D" and "K" in this method picks rows by one rule. "D"
                                    ' uses rows (5 - iLage, 1) with bGr1 and (2, 2 + iLage)
                                    ' without it; "K" uses the opposite pair. Example at the start
                                    ' with bGr1 set: "D" takes rows 4 and 1, "K" rows 2 and 3.
                                    ' Wood types "2"/"5" give "D" for a start with bAVerb or an
                                    ' end without it. Types "3"/"4" give "K" in that same case.
                                    Case "2"c, "5"c 'Verkeilung bei Wechselprofilen ungültig
                                        If (iLage = 1 AndAlso bAVerb) OrElse (iLage = 2 AndAlso Not bAVerb) Then
                                            sKtyp = "D"
                                            If bGr1 Then
                                                ined = 5 - iLage
                                                ink = 1
                                            Else
                                                ined = 2
                                                ink = 2 + iLage
                                            End If
                                        Else
                                            sKtyp = "K"
                                            If bGr1 Then
                                                ined = 2
                                                ink = 2 + iLage
                                            Else
                                                ined = 5 - iLage
                                                ink = 1
                                            End If
                                        End If

                                    Case "3"c, "4"c 'Gesteckt, verzapft
                                        If (iLage = 1 AndAlso bAVerb) OrElse (iLage = 2 AndAlso Not bAVerb) Then
                                            sKtyp = "K"
                                            If bGr1 Then
                                                ined = 2
                                                ink = 2 + iLage
                                            Else
                                                ined = 5 - iLage
                                                ink = 1
                                            End If
                                        Else
                                            sKtyp = "D"
                                            If bGr1 Then
                                                ined = 5 - iLage
                                                ink = 1
                                            Else
                                                ined = 2
                                                ink = 2 + iLage
                                            End If
                                        End If

                                End Select

                            Else
                                Select Case SSKeckvb(igegen).sTyp
                                    ' Non-wood type "1": jz bit 32 at the start or 64 at the end
                                    ' (32 × iLage) gives "F", otherwise "G". Both use rows 2 and
                                    ' 1.
                                    Case "1"c 'Ecke mit Teilprofil
                                        'Ecke mit nicht verbogenem Teilprofil
                                        If (Asc_C(BS0bld(piIdx).jz) And 32 * iLage) <> 0 Then
                                            sKtyp = "F" 'Randfarbe
                                        Else
                                            sKtyp = "G" 'Trapezfarbe es entsteht eine normale Gehrung
                                        End If

                                        ined = 2
                                        ink = 1

                                    ' Type "4" gives "D" for an end with bAVerb or a start without
                                    ' it, provided pbBerechnung is off. It gives "K" in all other
                                    ' cases. The start/end pairing with bAVerb is the reverse of
                                    ' the wood types "2"/"5".
                                    Case "4"c
                                        If ((iLage = 2 AndAlso bAVerb) OrElse (iLage = 1 AndAlso Not bAVerb)) AndAlso Not pbBerechnung Then
                                            sKtyp = "D"
                                            If bGr1 Then
                                                ined = 5 - iLage
                                                ink = 1
                                            Else
                                                ined = 2
                                                ink = 2 + iLage
                                            End If
                                        Else
                                            sKtyp = "K"
                                            If bGr1 Then
                                                ined = 2
                                                ink = 2 + iLage
                                            Else
                                                ined = 5 - iLage
                                                ink = 1
                                            End If

                                        End If
                                    ' Type "5" gives "K" in exactly the cases where type "4" gives
                                    ' "D", and also whenever pbBerechnung is set; otherwise it
                                    ' gives "D".
                                    Case "5"c
                                        'großer Z-Einschnitt
                                        If (iLage = 2 AndAlso bAVerb) OrElse (iLage = 1 AndAlso Not bAVerb) OrElse pbBerechnung Then
                                            sKtyp = "K"
                                            If bGr1 Then
                                                ined = 2
                                                ink = 2 + iLage
                                            Else
                                                ined = 5 - iLage
                                                ink = 1
                                            End If
                                        Else
                                            sKtyp = "D"
                                            If bGr1 Then
                                                ined = 5 - iLage
                                                ink = 1
                                            Else
                                                ined = 2
                                                ink = 2 + iLage
                                            End If

                                        End If


                                    ' Any other non-wood type gets "X". With pbBerechnung the rows
                                    ' follow the "K" rule; without it, rows 2 and 1 are used.
                                    Case Else '; // * 2 oder 3   kein Großer Z
                                        sKtyp = "X"
                                        If pbBerechnung Then
                                            If bGr1 Then
                                                ined = 2
                                                ink = 2 + iLage
                                            Else
                                                ined = 5 - iLage
                                                ink = 1
                                            End If
                                        Else
                                            ined = 2
                                            ink = 1
                                        End If

                                End Select
                            End If
                        End If

                        'Daten einsetzen
                        ptDaten(iLage).ePx(1) = tar(ined, 1)
                        ' ePx(1)/ePy(1) come from row ined and ePx(2)/ePy(2) from row ink.
                        ' Frame–post joints keep iKorrSeite 0, so the caller runs no correction
                        ' for them. sKtyp is reduced to one character for sVerbArt.
                        ptDaten(iLage).ePy(1) = tar(ined, 2)
                        ptDaten(iLage).ePx(2) = tar(ink, 1)
                        ptDaten(iLage).ePy(2) = tar(ink, 2)
                        ptDaten(iLage).iAnsSnr = iKnr
                        ptDaten(iLage).iKorrSeite = iKorrSeite
                        ptDaten(iLage).bOfwGr180 = bGr1
                        ptDaten(iLage).sVerbArt = Telbetra.Construction.Text.StringTools.GetChar(sKtyp)

                    ' Values 6 at the start and 24 at the end, both bits set, read a post–transom
                    ' joint from BS0zverb.
                    Case 6, 24
                        '**** Die 9330 *****
                        'Pfosten-Riegel Verbindung
                        ptDaten(iLage).iVerbTyp = 3
                        ' iLageVerb equals iLage for kurs "1" or "3" and is swapped otherwise.
                        ' Example: kurs "5" at the start gives iLageVerb 2. This step only runs on
                        ' the first pass for non-wood members.
                        If piDurchlauf = 1 AndAlso Not pbHolz Then 'löschen von knr bz. Sonderfall: Wechselprofile
                            If InStr("13", BS0bld(piIdx).kurs) > 0 Then
                                iLageVerb = iLage
                            Else
                                iLageVerb = 3 - iLage
                            End If
                            ' With the change-profile switch on: an snr above 1000 calls
                            ' ALLG_WechselGebilde with iLageVerb and 100, an snr of 0 calls it
                            ' with the plain iLage and 0, and any other snr replaces the pointer.
                            ' With the switch off, only an snr above 1000 calls it (iLageVerb, 0);
                            ' every other snr replaces the pointer.
                            If gtSchalter.bWechselProfil Then
                                If BS0zverb(iAnsPtr).snr > 1000 Then
                                    iRc = ALLG_WechselGebilde(False, iLageVerb, piIdx, 100) 'Wechselgebilde bei pbDruch=0 im UF anhängen. 4718
                                ElseIf BS0zverb(iAnsPtr).snr = 0 Then
                                    iRc = ALLG_WechselGebilde(False, iLage, piIdx, 0) 'Wechselgebilde bei pbDruch=0 im UF anhängen. 4718
                                Else
                                    iAnsPtr = ALLG_WechselVerbindungBld(iAnsPtr, 3, piIdx) 'sonst beliebige Änderung der Griffseite von pBldDruch 1 '9597
                                End If
                            Else
                                If BS0zverb(iAnsPtr).snr > 1000 Then
                                    iRc = ALLG_WechselGebilde(False, iLageVerb, piIdx, 0) 'Wechselgebilde bei pbDruch=0 im UF anhängen. 4718
                                Else
                                    iAnsPtr = ALLG_WechselVerbindungBld(iAnsPtr, 3, piIdx) 'sonst beliebige Änderung der Griffseite von pBldDruch 1 '9597
                                End If

                            End If
                        End If

                        ' A positive result from ALLG_WechselGebilde marks the joint "W" and is
                        ' stored in iKorrSeite. UMRI_Blendrahmen_Wechselgebilde later reads that
                        ' value as its BSwg index. No other field of this joint is filled.
                        If iRc > 0 Then

                            ptDaten(iLage).sVerbArt = "W"c 'Wechselgebilde
                            ptDaten(iLage).iKorrSeite = iRc

                        Else

                            bVZ = False
                            bZKB = False
                            ' snr is split three ways. A negative value sets bZKB and takes its
                            ' absolute value, 0 to 999 sets bVZ and takes the value itself, and
                            ' 1000 or more subtracts 1000. iKnr is the plain value for bVZ and
                            ' 1000 plus it otherwise. Examples: -7 gives 1007, 12 gives 12, 1005
                            ' gives 1005 and 0 gives 0.
                            If BS0zverb(iAnsPtr).snr < 0 Then
                                bZKB = True
                                iKarr = Math.Abs(BS0zverb(iAnsPtr).snr)
                            ElseIf BS0zverb(iAnsPtr).snr < 1000 Then
                                bVZ = True
                                iKarr = BS0zverb(iAnsPtr).snr
                            Else
                                iKarr = BS0zverb(iAnsPtr).snr - 1000
                            End If
                            'bei Rahmenzugabe Koppelungsvermeidung vor normale Verbindung setzen
                            ptDaten(iLage).ePx(1) = BS0zverb(iAnsPtr).x(2)
                            ' The joint points are stored in reverse: the joint's point 2 becomes
                            ' ePx(1) and its point 1 becomes ePx(2).
                            ptDaten(iLage).ePy(1) = BS0zverb(iAnsPtr).y(2)
                            ptDaten(iLage).ePx(2) = BS0zverb(iAnsPtr).x(1)
                            ptDaten(iLage).ePy(2) = BS0zverb(iAnsPtr).y(1)
                            If bVZ Then
                                iKnr = iKarr
                            Else
                                iKnr = 1000 + iKarr
                            End If
                            ' "K" is the default. Only non-wood joints with a positive ptr can
                            ' become "G" or "V" below.
                            sKtyp = "K"
                            If BS0zverb(iAnsPtr).ptr > 0 AndAlso Not pbHolz Then
                                ' With jz bit 128 and a negative snr, the corner type from
                                ' STDK_Eckverb_Get is passed through VERB_Getauscht. A result
                                ' found inside the text "GS/GK", such as "GS" or "GK", makes the
                                ' cut a mitre.
                                If (Asc_C(BS0bld(piIdx).jz) And 128) = 128 AndAlso bZKB Then
                                    sKart = VERB_Getauscht(STDK_Eckverb_Get(BS0zverb(iAnsPtr).ptr, 1))
                                    If InStr("GS/GK", sKart) > 0 Then sKtyp = "G"
                                ElseIf pbKlinkschnittBerechnen Then
                                    sKart = VERB_Getauscht(STDK_Eckverb_Get(BS0zverb(iAnsPtr).ptr, 1))
                                    If (Asc_C(BS0bld(piIdx).fz) And 16 * iLage) > 0 Then sKart = sKart & "V"
                                    If Left(sKart, 2) = "KS" Then
                                        '// Klinkschnitt  #
                                        '// weitere Pröfung, ob Klinkschnitt erlaubt  #
                                        Call STDK_HauptprofilFormel(SSKhp(SSKhpv(BS0bld(piIdx).stdptr).iPtrHP).iPtrFormel, _
                                                                    sKart, _
                                                                    True, _
                                                                    SSKhp(SSKhpv(BS0bld(piIdx).stdptr).iPtrHP).sKbez, _
                                                                    iCode)
                                        If iCode > 0 Then
                                            If SSKhpf(iCode).yFormel = 5 OrElse SSKhpf(iCode).yFormel = 11 Then
                                                sKtyp = "V"
                                            End If
                                        End If

                                    End If
                                End If
                            End If
                            ' Post–transom joints store iKnr, the letter, and the joint's own iKnr
                            ' as the correction member.
                            ptDaten(iLage).iAnsSnr = iKnr
                            ptDaten(iLage).sVerbArt = Telbetra.Construction.Text.StringTools.GetChar(sKtyp)
                            ptDaten(iLage).iKorrSeite = BS0zverb(iAnsPtr).iKnr

                        End If
                End Select
            End If
        Next iLage

        csFehlerzeile = iFehlerzeile

    End Sub
    ''' <summary>
    ''' Adds the plain mitre cut at one end. For a post–transom joint with neighbour number above
    ''' 1000, profile BS0prs(iAnsSnr - 1000) is used. Its joint line, shifted by minus its width, is
    ''' cut with the member's outer edge through Verschiebungsschnitt. At the end the last side is
    ''' moved to that point and a straight side to ePx(2) follows; at the start one straight side to
    ''' the point is added. Post–transom joints numbered up to 1000 add nothing. Other joints add
    ''' one straight side to ePx(piLage).
    ''' </summary>
    Public Sub UMRI_Blendrahmen_Gehrung(ByRef piIdx As Short, _
                                        ByRef piLage As Short, _
                                        ByRef ptDaten() As Types.Blendrahmendaten, _
                                        ByRef BS0bld() As Types.Tblendrahmen, _
                                        ByRef BS0prs() As Types.Tprs, _
                                        ByRef piAnz As Short, _
                                        ByRef ptUmriss() As Types.UmrissSeite)

        Const PROCNAME As String = "UMRI_Blendrahmen_Gehrung"

        Dim iFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = klModulID + 10

        Dim dKX(3) As Single, dKY(3) As Single, iRC As Short
        Dim pNSn(2) As Short, ind As Short, ipl As Short
        Dim dSNX As Single, dSNY As Single, dBreite As Single
        Dim iMRC As Short
        Dim bSNO(2) As Types.BerechSeite
        Call Utility.Initialize(Of Types.BerechSeite)(bSNO)

        If ptDaten(piLage).iVerbTyp = 3 Then 'Pfosten-Riegel Verbindung

            If ptDaten(piLage).iAnsSnr > 1000 Then

                ' The two slots swap with the end. piLage 2 puts the member in bSNO(1) and the
                ' joint line in bSNO(2); piLage 1 does the reverse. Verschiebungsschnitt always
                ' takes bSNO(1) first, so the argument order of the two edges flips with piLage.
                ind = 3 - piLage
                ipl = piLage
                dBreite = BS0prs(ptDaten(piLage).iAnsSnr - 1000).breite

                bSNO(ind).typ = BS0bld(piIdx).typ
                bSNO(ind).kurs = BS0bld(piIdx).kurs
                bSNO(ind).ptr = BS0bld(piIdx).ptr
                bSNO(ind).koord = BS0bld(piIdx).aussen.Clone
                bSNO(ind).abzug = 0
                bSNO(ipl).typ = "l"c
                bSNO(ipl).ptr = 0
                bSNO(ipl).koord.ax = ptDaten(piLage).ePx(1)
                bSNO(ipl).koord.ay = ptDaten(piLage).ePy(1)
                bSNO(ipl).koord.ex = ptDaten(piLage).ePx(2)
                bSNO(ipl).koord.ey = ptDaten(piLage).ePy(2)
                ' At the start the joint line is reversed before Richtung computes its direction.
                ' Example: (0,0)→(0,100) becomes (0,100)→(0,0).
                If piLage = 1 Then
                    Swap(bSNO(ipl).koord.ax, bSNO(ipl).koord.ex)
                    Swap(bSNO(ipl).koord.ay, bSNO(ipl).koord.ey)
                End If

                bSNO(ipl).kurs = Richtung(bSNO(ipl).koord.ax, bSNO(ipl).koord.ay, bSNO(ipl).koord.ex, bSNO(ipl).koord.ey)
                ' Only the joint line is shifted, by the profile width with a negative sign; the
                ' member's outer edge keeps abzug 0.
                bSNO(ipl).abzug = -dBreite

                iMRC = Verschiebungsschnitt(" ", _
                                            bSNO(1).typ, _
                                            bSNO(1).kurs, _
                                            bSNO(1).koord, _
                                            bSNO(1).ptr, _
                                            bSNO(1).abzug, _
                                            bSNO(2).typ, _
                                            bSNO(2).kurs, _
                                            bSNO(2).koord, _
                                            bSNO(2).ptr, _
                                            bSNO(2).abzug, _
                                            0, _
                                            dKX, dKY, iRC, pNSn)


                ' Only a result of 1 uses the first returned point, rounded to three decimals;
                ' example: 12.34567 becomes 12.346.
                If iMRC = 1 Then
                    dSNX = ALLG_Runden(dKX(1), 3)
                    dSNY = ALLG_Runden(dKY(1), 3)
                End If
                ' At the end, the end point of the last recorded side is overwritten with the cut
                ' point before the closing straight side to ePx(2) is added.
                If piLage = 2 Then
                    ptUmriss(piAnz).ePx = dSNX
                    ptUmriss(piAnz).ePy = dSNY
                    Call UMRI_SeiteAufnehmen(ptDaten(piLage).ePx(2), ptDaten(piLage).ePy(2), False, "l", 0, piAnz, ptUmriss)
                Else
                    Call UMRI_SeiteAufnehmen(dSNX, dSNY, False, "l", 0, piAnz, ptUmriss)
                End If
            End If 'Ja = 1001-1007

        Else
            ' Other joint kinds: ePx(piLage) is point 1 at the start and point 2 at the end.
            Call UMRI_SeiteAufnehmen(ptDaten(piLage).ePx(piLage), ptDaten(piLage).ePy(piLage), False, "l", 0, piAnz, ptUmriss)
        End If 'Verbindung mit gegendrückendem Gebilde

        csFehlerzeile = iFehlerzeile

    End Sub
    ''' <summary>
    ''' Adds the side for a butt or through cut at one end. "D" and "K" get a side of the
    ''' neighbour's type to ePx(piLage), "X" gets a straight dummy side there, and other letters get
    ''' nothing. The neighbour's type and arc come from BS1bld/BS2bld with the change-profile switch
    ''' on, else from BS0bld. A neighbour number above 1000 or equal to 0 gives a straight side.
    ''' Afterwards an arc side may have its radius moved by the neighbour's width.
    ''' </summary>
    Public Sub UMRI_Blendrahmen_KonterDurch(ByRef piDurchlauf As Short, _
                                            ByRef piIdx As Short, _
                                            ByRef piLage As Short, _
                                            ByRef ptDaten() As Types.Blendrahmendaten, _
                                            ByRef BS0bld() As Types.Tblendrahmen, _
                                            ByRef piAnz As Short, _
                                            ByRef ptUmriss() As Types.UmrissSeite)
        '    /* 9806 III. Abfrage #
        Const PROCNAME As String = "UMRI_Blendrahmen_KonterDurch"

        Dim iFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = klModulID + 12

        Dim psTyp As String
        Dim psTyp9806 As String
        Dim piPtr As Short

        Dim pArBreite As Single

        psTyp = String.Empty
        psTyp9806 = String.Empty

        Select Case ptDaten(piLage).sVerbArt

            Case "D"c, "K"c

                ' Numbers above 1000 are not BS0bld indices, so these are recorded as straight
                ' sides with no arc pointer.
                If ptDaten(piLage).iAnsSnr > 1000 Or ptDaten(piLage).iAnsSnr = 0 Then
                    'Konterschnitt
                    psTyp = "l"
                    piPtr = 0
                Else
                    If gtSchalter.bWechselProfil Then
                        If piDurchlauf = 1 Then
                            psTyp = BS1bld(ptDaten(piLage).iAnsSnr).typ.ToString
                            If psTyp.Equals("k") Then psTyp = "i"
                            piPtr = BS1bld(ptDaten(piLage).iAnsSnr).ptr
                            pArBreite = BS1bld(ptDaten(piLage).iAnsSnr).breite
                        Else
                            psTyp = BS2bld(ptDaten(piLage).iAnsSnr).typ.ToString
                            If psTyp.Equals("k") Then psTyp = "i"
                            piPtr = BS2bld(ptDaten(piLage).iAnsSnr).ptr
                            pArBreite = BS2bld(ptDaten(piLage).iAnsSnr).breite
                        End If
                    Else
                        ' "K" joints against a neighbour whose sTypER differs use that sTypER and
                        ' its eBreiteER. Type "k" still becomes "i".
                        If ptDaten(piLage).sVerbArt = "K" AndAlso BS0bld(ptDaten(piLage).iAnsSnr).typ <> BS0bld(ptDaten(piLage).iAnsSnr).sTypER Then
                            psTyp = BS0bld(ptDaten(piLage).iAnsSnr).sTypER
                            pArBreite = BS0bld(ptDaten(piLage).iAnsSnr).eBreiteER
                        Else
                            psTyp = BS0bld(ptDaten(piLage).iAnsSnr).typ.ToString
                            pArBreite = BS0bld(ptDaten(piLage).iAnsSnr).breite
                        End If
                        If psTyp.Equals("k") Then psTyp = "i"
                        piPtr = BS0bld(ptDaten(piLage).iAnsSnr).ptr
                    End If
                End If

                ' With bOfwGr180 set, an "a" neighbour is recorded as "i" and an "i" neighbour as
                ' "a"; "l" passes unchanged. psTyp keeps the unswapped type for the radius step
                ' below.
                If ptDaten(piLage).bOfwGr180 And InStr("ai", psTyp) > 0 Then
                    '### zugabeseiten vertauscht ###
                    If psTyp.Equals("a") Then
                        psTyp9806 = "i"
                    Else
                        psTyp9806 = "a"
                    End If
                Else
                    psTyp9806 = psTyp
                End If

                Call UMRI_SeiteAufnehmen(ptDaten(piLage).ePx(piLage), ptDaten(piLage).ePy(piLage), False, psTyp9806, piPtr, piAnz, ptUmriss)

                ' The width is applied for "K" without bOfwGr180 and for "D" with it. The sign
                ' follows the unswapped psTyp: "a" adds and anything else subtracts. Example: "D",
                ' bOfwGr180 set, neighbour "a" of width 60, radius 1000: the side is recorded as
                ' "i" with radius 1060.
                If Not psTyp.Equals("l") Then
                    If ptDaten(piLage).sVerbArt = "K"c And Not ptDaten(piLage).bOfwGr180 Then
                        If psTyp.Equals("a") Then
                            ptUmriss(piAnz).eRad = ptUmriss(piAnz).eRad + pArBreite
                        Else
                            ptUmriss(piAnz).eRad = ptUmriss(piAnz).eRad - pArBreite
                        End If
                    ElseIf ptDaten(piLage).sVerbArt = "D" And ptDaten(piLage).bOfwGr180 Then
                        If psTyp.Equals("a") Then
                            ptUmriss(piAnz).eRad = ptUmriss(piAnz).eRad + pArBreite
                        Else
                            ptUmriss(piAnz).eRad = ptUmriss(piAnz).eRad - pArBreite
                        End If
                    End If
                End If

            ' "X" adds a straight side flagged as a dummy side.
            Case "X"c
                'mit Laibung
                Call UMRI_SeiteAufnehmen(ptDaten(piLage).ePx(piLage), ptDaten(piLage).ePy(piLage), False, "l", 0, piAnz, ptUmriss)
                ptUmriss(piAnz).bDummySeite = True

        End Select

        csFehlerzeile = iFehlerzeile

    End Sub
    ''' <summary>
    ''' Cuts the beginning of the outline against member piKnr's outer edge. It first checks the
    ''' side at iIdx from UMRI_ALLG_IndexRechteSeite. It then walks later sides until one meets the
    ''' edge, and either inserts a side of the neighbour's type (bGefunden) or moves one point
    ''' (bDunno). Finally, the last side's end point moves to where side 1 meets the edge. Hits
    ''' count only if PunktinStrecke or PunktinBogenNeu place them on the side. Nothing happens for
    ''' piKnr 0, or when the Unnoetig test allows skipping.
    ''' </summary>
    Public Sub UMRI_Blendrahmen_Korrektur_Anfang(ByVal pbZverbindung As Boolean, _
                                                 ByRef piKnr As Short, _
                                                 ByRef BS0bld() As Types.Tblendrahmen, _
                                                 ByRef piAnz As Short, _
                                                 ByRef ptUmriss() As Types.UmrissSeite, _
                                                 Optional ByRef pbPfosten As Boolean = False)

        Const PROCNAME As String = "UMRI_Blendrahmen_Korrektur_Anfang"

        Dim iFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = klModulID + 14

        '#### Anfangsverkürzen ####
        Dim iIdx As Short
        Dim piCnt As Short, bGefunden As Boolean, bKorr As Boolean, bDunno As Boolean, iMRC As Short
        Dim dAEPX, dAEPY As Single
        Dim bSNO(2) As Types.BerechSeite
        Call Utility.Initialize(Of Types.BerechSeite)(bSNO)
        Dim dSNX, dSNY As Single
        Dim dKX(3) As Single, dKY(3) As Single
        Dim iRC As Short
        Dim pNSn(2) As Short
        Dim sBldKurs As String = String.Empty

        If piKnr > 0 Then
            If pbZverbindung = False Then
                If UMRI_Blendrahmen_Korrektur_Unnoetig(piKnr, BS0bld, piAnz, ptUmriss) Then
                    csFehlerzeile = iFehlerzeile
                    Exit Sub
                End If
            End If

            ' The neighbour's outer edge is the fixed partner in every intersection below. Each
            ' outline side is rebuilt from its predecessor's end point (through yVorg) to its own
            ' end point.
            iIdx = UMRI_ALLG_IndexRechteSeite(piAnz, ptUmriss, 1)

            bSNO(1).typ = BS0bld(piKnr).typ
            bSNO(1).kurs = BS0bld(piKnr).kurs
            bSNO(1).ptr = BS0bld(piKnr).ptr
            bSNO(1).koord = BS0bld(piKnr).aussen.Clone
            bSNO(1).abzug = 0
            bSNO(2).typ = ptUmriss(iIdx).sTyp
            bSNO(2).kurs = ptUmriss(iIdx).sKurs
            ' An arc side needs an arc slot, so a temporary BSbogen entry is filled with the
            ' side's centre and radius and flagged "F" after use.
            If Not ptUmriss(iIdx).sTyp = "l" Then
                bSNO(2).ptr = BOG_zeigerholen
                BSbogen(bSNO(2).ptr).mpx = ptUmriss(iIdx).eMpx
                BSbogen(bSNO(2).ptr).mpy = ptUmriss(iIdx).eMpy
                BSbogen(bSNO(2).ptr).radius = ptUmriss(iIdx).eRad
            End If
            bSNO(2).koord.ax = ptUmriss(ptUmriss(iIdx).yVorg).ePx
            bSNO(2).koord.ay = ptUmriss(ptUmriss(iIdx).yVorg).ePy
            bSNO(2).koord.ex = ptUmriss(iIdx).ePx
            bSNO(2).koord.ey = ptUmriss(iIdx).ePy
            bSNO(2).abzug = 0

            iMRC = Verschiebungsschnitt(" ", _
                                        bSNO(2).typ, _
                                        bSNO(2).kurs, _
                                        bSNO(2).koord, _
                                        bSNO(2).ptr, _
                                        bSNO(2).abzug, _
                                        bSNO(1).typ, _
                                        bSNO(1).kurs, _
                                        bSNO(1).koord, _
                                        bSNO(1).ptr, _
                                        bSNO(1).abzug, _
                                        0, _
                                        dKX, dKY, iRC, pNSn)


            ' Here iMRC holds the function result, and only 1 counts as a hit.
            If iMRC = 1 Then
                dSNX = ALLG_Runden(dKX(1), 3)
                dSNY = ALLG_Runden(dKY(1), 3)

                'Wenn keine Linie, dann prüfe, ob Schnittpunkt auf Bogen liegt
                If ptUmriss(iIdx).sTyp <> "l" Then
                    ' For this side the opposite of its own type is passed to PunktinBogenNeu, "a"
                    ' as "i" and "i" as "a". The loop below passes each side's own type.
                    If ptUmriss(iIdx).sTyp = "a" Then
                        sBldKurs = "i"
                    ElseIf ptUmriss(iIdx).sTyp = "i" Then
                        sBldKurs = "a"
                    End If

                    If PunktinBogenNeu("O", _
                                      sBldKurs, _
                                      ptUmriss(iIdx).eMpx, _
                                      ptUmriss(iIdx).eMpy, _
                                      ptUmriss(ptUmriss(iIdx).yVorg).ePx, _
                                      ptUmriss(ptUmriss(iIdx).yVorg).ePy, _
                                      ptUmriss(iIdx).ePx, _
                                      ptUmriss(iIdx).ePy, _
                                      dSNX, _
                                      dSNY) Then
                        ' The hit on side iIdx is only remembered here in bKorr, dAEPX and dAEPY;
                        ' it is written into the outline inside the loop below.
                        bKorr = True
                        dAEPX = dSNX
                        dAEPY = dSNY

                    End If

                ElseIf PunktinStrecke(ptUmriss(ptUmriss(iIdx).yVorg).ePx, ptUmriss(ptUmriss(iIdx).yVorg).ePy, ptUmriss(iIdx).ePx, ptUmriss(iIdx).ePy, dSNX, dSNY) Then
                    bKorr = True
                    dAEPX = dSNX
                    dAEPY = dSNY
                End If

            End If

            If bSNO(2).ptr > 0 Then BSbogen(bSNO(2).ptr).kz = "F" 'zweiten Bogenpunkt löschen

            ' Walks the sides after iIdx, and the first side carrying a hit ends the loop. If iIdx
            ' equals piAnz the body never runs.
            For piCnt = iIdx + 1 To piAnz
                bGefunden = False
                bDunno = False
                bSNO(2).typ = ptUmriss(piCnt).sTyp
                bSNO(2).kurs = ptUmriss(piCnt).sKurs
                If Not ptUmriss(piCnt).sTyp = "l" Then
                    bSNO(2).ptr = BOG_zeigerholen
                    BSbogen(bSNO(2).ptr).mpx = ptUmriss(piCnt).eMpx
                    BSbogen(bSNO(2).ptr).mpy = ptUmriss(piCnt).eMpy
                    BSbogen(bSNO(2).ptr).radius = ptUmriss(piCnt).eRad
                End If
                bSNO(2).koord.ax = ptUmriss(ptUmriss(piCnt).yVorg).ePx
                bSNO(2).koord.ay = ptUmriss(ptUmriss(piCnt).yVorg).ePy
                bSNO(2).koord.ex = ptUmriss(piCnt).ePx
                bSNO(2).koord.ey = ptUmriss(piCnt).ePy
                bSNO(2).abzug = 0
                iMRC = Verschiebungsschnitt(" ", _
                                            bSNO(2).typ, _
                                            bSNO(2).kurs, _
                                            bSNO(2).koord, _
                                            bSNO(2).ptr, _
                                            bSNO(2).abzug, _
                                            bSNO(1).typ, _
                                            bSNO(1).kurs, _
                                            bSNO(1).koord, _
                                            bSNO(1).ptr, _
                                            bSNO(1).abzug, _
                                            0, _
                                            dKX, dKY, iRC, pNSn)


                If iMRC = 1 Then
                    dSNX = ALLG_Runden(dKX(1), 3)
                    dSNY = ALLG_Runden(dKY(1), 3)
                    'Wenn keine Linie, dann prüfe, ob Schnittpunkt auf Bogen liegt
                    If ptUmriss(piCnt).sTyp <> "l" Then
                        If PunktinBogenNeu("O", _
                                           ptUmriss(piCnt).sTyp.ToString, _
                                           ptUmriss(piCnt).eMpx, _
                                           ptUmriss(piCnt).eMpy, _
                                           ptUmriss(ptUmriss(piCnt).yVorg).ePx, _
                                           ptUmriss(ptUmriss(piCnt).yVorg).ePy, _
                                           ptUmriss(piCnt).ePx, _
                                           ptUmriss(piCnt).ePy, _
                                           dSNX, _
                                           dSNY) Then
                            ' On a hit with pbPfosten set, the last side only moves a point and
                            ' earlier sides get an inserted side. Without pbPfosten it is the
                            ' other way round.
                            If pbPfosten Then

                                If (piCnt = piAnz) Then
                                    bDunno = True 'nur einpunkten
                                Else
                                    bGefunden = True 'einpunkten und zweipunkten
                                End If
                            Else

                                If piCnt = piAnz Then
                                    bGefunden = True 'nur zweipunkten
                                Else
                                    bDunno = True 'zweipunkten und einpunkten
                                End If
                            End If
                        End If
                    ElseIf PunktinStrecke(ptUmriss(ptUmriss(piCnt).yVorg).ePx, ptUmriss(ptUmriss(piCnt).yVorg).ePy, ptUmriss(piCnt).ePx, ptUmriss(piCnt).ePy, dSNX, dSNY) Then
                        If pbPfosten Then
                            If piCnt = piAnz Then
                                bDunno = True
                            Else
                                bGefunden = True
                            End If
                        Else

                            If piCnt = piAnz Then
                                bGefunden = True
                            Else
                                bDunno = True
                            End If
                        End If
                    End If
                End If

                ' The remembered hit replaces side iIdx's end point only for a straight neighbour
                ' and only from inside the loop, so with iIdx equal to piAnz it is never written.
                If BS0bld(piKnr).typ = "l" And bKorr = True Then
                    ptUmriss(iIdx).ePx = dAEPX
                    ptUmriss(iIdx).ePy = dAEPY
                End If

                If bSNO(2).ptr > 0 Then BSbogen(bSNO(2).ptr).kz = "F" 'zweiten Bogenpunkt löschen
                ' Example of an insertion: piAnz 5 grows to 6, side 6 takes side 5's old end
                ' point, and side 5 now ends at the cut. Side 6 takes the neighbour's type and arc
                ' and is marked as neither a length side nor a dummy side.
                If bGefunden Then
                    piAnz = piAnz + 1

                    ReDim Preserve ptUmriss(piAnz)
                    Call Utility.Initialize(Of Types.UmrissSeite)(ptUmriss)

                    ptUmriss(piAnz).ePx = ptUmriss(piAnz - 1).ePx
                    ptUmriss(piAnz).ePy = ptUmriss(piAnz - 1).ePy
                    ptUmriss(piAnz - 1).ePx = dSNX
                    ptUmriss(piAnz - 1).ePy = dSNY
                    ptUmriss(piAnz).sTyp = BS0bld(piKnr).typ
                    If BS0bld(piKnr).ptr > 0 Then
                        ptUmriss(piAnz).eMpx = BSbogen(BS0bld(piKnr).ptr).mpx
                        ptUmriss(piAnz).eMpy = BSbogen(BS0bld(piKnr).ptr).mpy
                        ptUmriss(piAnz).eRad = BSbogen(BS0bld(piKnr).ptr).radius
                    End If
                    ptUmriss(piAnz).bLaengsSeite = False
                    ptUmriss(piAnz).bDummySeite = False
                    Call UMRI_ALLG_VorgKurs(False, piAnz, ptUmriss)
                    Exit For
                ElseIf bDunno Then
                    ' With pbPfosten, the point move changes where side piCnt starts, which is its
                    ' predecessor's end point. Without pbPfosten it changes where the side ends.
                    If pbPfosten Then
                        ptUmriss(ptUmriss(piCnt).yVorg).ePx = dSNX
                        ptUmriss(ptUmriss(piCnt).yVorg).ePy = dSNY
                    Else
                        ptUmriss(piCnt).ePx = dSNX
                        ptUmriss(piCnt).ePy = dSNY
                    End If
                    Exit For
                End If
            Next piCnt

            '### vorletzte Seite korrigieren ###
            bSNO(2).typ = ptUmriss(1).sTyp
            ' Side 1 is cut against the neighbour, with the neighbour passed first here. A hit
            ' moves the end point of the last side, which joins the outline onto side 1.
            bSNO(2).kurs = ptUmriss(1).sKurs
            If Not ptUmriss(1).sTyp = "l" Then
                bSNO(2).ptr = BOG_zeigerholen
                BSbogen(bSNO(2).ptr).mpx = ptUmriss(1).eMpx
                BSbogen(bSNO(2).ptr).mpy = ptUmriss(1).eMpy
                BSbogen(bSNO(2).ptr).radius = ptUmriss(1).eRad
            End If
            bSNO(2).koord.ax = ptUmriss(ptUmriss(1).yVorg).ePx
            bSNO(2).koord.ay = ptUmriss(ptUmriss(1).yVorg).ePy
            bSNO(2).koord.ex = ptUmriss(1).ePx
            bSNO(2).koord.ey = ptUmriss(1).ePy
            bSNO(2).abzug = 0
            iMRC = Verschiebungsschnitt(" ", _
                                        bSNO(1).typ, _
                                        bSNO(1).kurs, _
                                        bSNO(1).koord, _
                                        bSNO(1).ptr, _
                                        bSNO(1).abzug, _
                                        bSNO(2).typ, _
                                        bSNO(2).kurs, _
                                        bSNO(2).koord, _
                                        bSNO(2).ptr, _
                                        bSNO(2).abzug, _
                                        0, _
                                        dKX, dKY, iRC, pNSn)

            If iMRC = 1 Then
                dSNX = ALLG_Runden(dKX(1), 3)
                dSNY = ALLG_Runden(dKY(1), 3)
                'Wenn keine Linie, dann prüfe, ob Schnittpunkt auf Bogen liegt
                If ptUmriss(1).sTyp <> "l" Then
                    If PunktinBogenNeu("O", _
                                       ptUmriss(1).sTyp.ToString, _
                                       ptUmriss(1).eMpx, _
                                       ptUmriss(1).eMpy, _
                                       ptUmriss(ptUmriss(1).yVorg).ePx, _
                                       ptUmriss(ptUmriss(1).yVorg).ePy, _
                                       ptUmriss(1).ePx, _
                                       ptUmriss(1).ePy, _
                                       dSNX, dSNY) Then
                        ptUmriss(piAnz).ePx = dSNX
                        ptUmriss(piAnz).ePy = dSNY
                    End If
                ElseIf PunktinStrecke(ptUmriss(ptUmriss(1).yVorg).ePx, ptUmriss(ptUmriss(1).yVorg).ePy, ptUmriss(1).ePx, ptUmriss(1).ePy, dSNX, dSNY) Then
                    ptUmriss(piAnz).ePx = dSNX
                    ptUmriss(piAnz).ePy = dSNY
                    ' For a straight neighbour whose earlier hit was remembered, a straight hit on
                    ' side 1 also turns the last side into a straight side.
                    If BS0bld(piKnr).typ = "l" Then
                        If bKorr = True Then
                            ptUmriss(piAnz).sTyp = "l"c 'seitenTyp
                        End If
                    End If
                End If
            End If
            ' Flags the temporary arc only when side 1 is an arc, since only then was a slot taken
            ' in this step.
            If Not ptUmriss(1).sTyp = "l" Then BSbogen(bSNO(2).ptr).kz = "F" 'zweiten Bogenpunkt löschen
            Call UMRI_ALLG_VorgKurs(False, piAnz, ptUmriss)
        End If

        csFehlerzeile = iFehlerzeile

    End Sub


    ''' <summary>
    ''' Cuts the end of the outline against member piKnr, mirroring
    ''' UMRI_Blendrahmen_Korrektur_Anfang. The hit on side 1 is remembered first. Sides 2 to iIdx -
    ''' 1 are then searched, where a hit inserts a side before the found one or moves a point.
    ''' Finally, side iIdx moves its start point to the cut. That last step runs only for a straight
    ''' neighbour; for an arc the routine returns earlier, skipping the last UMRI_ALLG_VorgKurs.
    ''' Here iRC holds the function result and iMRC the output code.
    ''' </summary>
    Public Sub UMRI_Blendrahmen_Korrektur_Ende(ByVal pbZverbindung As Boolean, ByRef piKnr As Short, ByRef BS0bld() As Types.Tblendrahmen, ByRef piAnz As Short, ByRef ptUmriss() As Types.UmrissSeite, Optional ByRef pbPfosten As Boolean = False)

        Const PROCNAME As String = "UMRI_Blendrahmen_Korrektur_Ende"

        Dim iFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = klModulID + 16

        '#### Ende Korrektur  ####
        Dim piCnt, ipz, iIdx As Short
        Dim bGefunden, bKorr, bDunno As Boolean
        Dim bSNO(2) As Types.BerechSeite
        Call Utility.Initialize(Of Types.BerechSeite)(bSNO)
        Dim dAepx, dAepy, pSNX, pSNy As Single
        Dim dSNX(), dSNY() As Single
        Dim iMRC, iRC As Short
        Dim pNSn(2) As Short
        Dim sBldKurs As String

        sBldKurs = String.Empty

        ' ReDim (3) gives indices 0 to 3 for the points returned by Verschiebungsschnitt; only
        ' index 1 is read.
        ReDim dSNX(3)
        ReDim dSNY(3)

        If piKnr > 0 Then
            If pbZverbindung = False Then
                If UMRI_Blendrahmen_Korrektur_Unnoetig(piKnr, BS0bld, piAnz, ptUmriss) Then
                    csFehlerzeile = iFehlerzeile
                    Exit Sub
                End If
            End If

            bSNO(1).typ = BS0bld(piKnr).typ
            bSNO(1).kurs = BS0bld(piKnr).kurs
            bSNO(1).ptr = BS0bld(piKnr).ptr
            bSNO(1).koord = BS0bld(piKnr).aussen.Clone
            bSNO(1).abzug = 0
            bSNO(2).typ = ptUmriss(1).sTyp
            bSNO(2).kurs = ptUmriss(1).sKurs
            If Not ptUmriss(1).sTyp = "l" Then
                bSNO(2).ptr = BOG_zeigerholen
                BSbogen(bSNO(2).ptr).mpx = ptUmriss(1).eMpx
                BSbogen(bSNO(2).ptr).mpy = ptUmriss(1).eMpy
                BSbogen(bSNO(2).ptr).radius = ptUmriss(1).eRad
            End If
            bSNO(2).koord.ax = ptUmriss(ptUmriss(1).yVorg).ePx
            bSNO(2).koord.ay = ptUmriss(ptUmriss(1).yVorg).ePy
            bSNO(2).koord.ex = ptUmriss(1).ePx
            bSNO(2).koord.ey = ptUmriss(1).ePy
            bSNO(2).abzug = 0
            iRC = Verschiebungsschnitt(" ", _
                                       bSNO(2).typ, _
                                       bSNO(2).kurs, _
                                       bSNO(2).koord, _
                                       bSNO(2).ptr, _
                                       bSNO(2).abzug, _
                                       bSNO(1).typ, _
                                       bSNO(1).kurs, _
                                       bSNO(1).koord, _
                                       bSNO(1).ptr, _
                                       bSNO(1).abzug, _
                                       0, _
                                       dSNX, dSNY, iMRC, pNSn)

            ' Side 1 is checked first. With bKorr set, the hit is written to side 1's end point
            ' inside the loop below.
            If iRC = 1 Then
                pSNX = ALLG_Runden(dSNX(1), 3)
                pSNy = ALLG_Runden(dSNY(1), 3)
                If Not ptUmriss(1).sTyp = "l" Then
                    'Wenn keine Linie, dann prüfe, ob Schnittpunkt auf Bogen liegt
                    If PunktinBogenNeu("O", _
                                   ptUmriss(1).sTyp.ToString, _
                                   ptUmriss(1).eMpx, _
                                   ptUmriss(1).eMpy, _
                                   ptUmriss(ptUmriss(1).yVorg).ePx, _
                                   ptUmriss(ptUmriss(1).yVorg).ePy, _
                                   ptUmriss(1).ePx, _
                                   ptUmriss(1).ePy, _
                                   pSNX, pSNy) Then

                        bKorr = True
                        dAepx = pSNX
                        dAepy = pSNy

                    End If
                ElseIf PunktinStrecke(ptUmriss(ptUmriss(1).yVorg).ePx, ptUmriss(ptUmriss(1).yVorg).ePy, ptUmriss(1).ePx, ptUmriss(1).ePy, pSNX, pSNy) Then
                    bKorr = True
                    dAepx = pSNX
                    dAepy = pSNy
                End If

            End If

            If bSNO(2).ptr > 0 Then BSbogen(bSNO(2).ptr).kz = "F" 'zweiten Bogenpunkt löschen


            '### Schnittermittlung vom ersten bis zur drittletzten Seite durchführen ###
            iIdx = UMRI_ALLG_IndexRechteSeite(piAnz, ptUmriss, 1)
            ' Example: piAnz 6 with iIdx 5 searches sides 2, 3 and 4. With iIdx 2 or less nothing
            ' is searched.
            For piCnt = 2 To iIdx - 1

                bGefunden = False
                bDunno = False
                bSNO(2).typ = ptUmriss(piCnt).sTyp
                bSNO(2).kurs = ptUmriss(piCnt).sKurs
                If Not ptUmriss(piCnt).sTyp = "l" Then
                    bSNO(2).ptr = BOG_zeigerholen
                    BSbogen(bSNO(2).ptr).mpx = ptUmriss(piCnt).eMpx
                    BSbogen(bSNO(2).ptr).mpy = ptUmriss(piCnt).eMpy
                    BSbogen(bSNO(2).ptr).radius = ptUmriss(piCnt).eRad
                End If
                bSNO(2).koord.ax = ptUmriss(ptUmriss(piCnt).yVorg).ePx
                bSNO(2).koord.ay = ptUmriss(ptUmriss(piCnt).yVorg).ePy
                bSNO(2).koord.ex = ptUmriss(piCnt).ePx
                bSNO(2).koord.ey = ptUmriss(piCnt).ePy
                bSNO(2).abzug = 0
                iRC = Verschiebungsschnitt(" ", _
                                           bSNO(1).typ, _
                                           bSNO(1).kurs, _
                                           bSNO(1).koord, _
                                           bSNO(1).ptr, _
                                           bSNO(1).abzug, _
                                           bSNO(2).typ, _
                                           bSNO(2).kurs, _
                                           bSNO(2).koord, _
                                           bSNO(2).ptr, _
                                           bSNO(2).abzug, _
                                           0, _
                                           dSNX, dSNY, iMRC, pNSn)


                If iRC = 1 Then
                    pSNX = ALLG_Runden(dSNX(1), 3)
                    pSNy = ALLG_Runden(dSNY(1), 3)
                    If Not ptUmriss(piCnt).sTyp = "l" Then
                        'Wenn keine Linie, dann prüfe, ob Schnittpunkt auf Bogen liegt
                        If PunktinBogenNeu("O", _
                                       ptUmriss(piCnt).sTyp.ToString, _
                                       ptUmriss(piCnt).eMpx, _
                                       ptUmriss(piCnt).eMpy, _
                                       ptUmriss(ptUmriss(piCnt).yVorg).ePx, _
                                       ptUmriss(ptUmriss(piCnt).yVorg).ePy, _
                                       ptUmriss(piCnt).ePx, _
                                       ptUmriss(piCnt).ePy, _
                                       pSNX, _
                                       pSNy) Then

                            ' Same decision as the start correction, but keyed on side 2 instead
                            ' of the last side. With pbPfosten, side 2 moves a point and later
                            ' sides insert; without it, side 2 inserts and later sides move a
                            ' point.
                            If pbPfosten Then


                                If piCnt = 2 Then
                                    bDunno = True 'nur einpunkten
                                Else
                                    bGefunden = True 'einpunkten und zweipunkten
                                End If
                            Else
                                If piCnt = 2 Then
                                    bGefunden = True 'nur zweipunkten
                                Else
                                    bDunno = True 'zweipunkten und einpunkten
                                End If
                            End If
                        End If

                    ElseIf PunktinStrecke(ptUmriss(ptUmriss(piCnt).yVorg).ePx, ptUmriss(ptUmriss(piCnt).yVorg).ePy, ptUmriss(piCnt).ePx, ptUmriss(piCnt).ePy, pSNX, pSNy) Then
                        If pbPfosten Then
                            If piCnt = 2 Then
                                bDunno = True 'nur einpunkten
                            Else
                                bGefunden = True 'einpunkten und zweipunkten
                            End If
                        Else

                            If piCnt = 2 Then
                                bGefunden = True 'nur zweipunkten
                            Else
                                bDunno = True 'zweipunkten und einpunkten
                            End If
                        End If
                    End If
                End If

                '//  I.
                If bKorr Then
                    ' Applied on every pass of the loop, before a possible insertion shifts the
                    ' sides.
                    ptUmriss(1).ePx = dAepx
                    ptUmriss(1).ePy = dAepy
                End If


                If bSNO(2).ptr > 0 Then BSbogen(bSNO(2).ptr).kz = "F" 'zweiten Bogenpunkt löschen
                If bGefunden Then

                    ' On insertion, the sides from piCnt to the old last move one place up. Side
                    ' piCnt is rewritten as a side of the neighbour's type ending at the cut, with
                    ' the neighbour's arc when it has one.
                    piAnz = piAnz + 1

                    ReDim Preserve ptUmriss(piAnz)
                    Call Utility.Initialize(Of Types.UmrissSeite)(ptUmriss)
                    'Bogen kopieren
                    For ipz = piAnz To piCnt + 1 Step -1
                        ' Example: piAnz grows to 7 with piCnt 3. Sides 6→7, 5→6, 4→5 and 3→4 are
                        ' copied as clones, then side 3 is rewritten.
                        ptUmriss(ipz) = ptUmriss(ipz - 1).Clone
                    Next

                    ptUmriss(piCnt).ePx = pSNX
                    ptUmriss(piCnt).ePy = pSNy
                    ptUmriss(piCnt).sTyp = BS0bld(piKnr).typ
                    If BS0bld(piKnr).ptr > 0 Then
                        ptUmriss(piCnt).eMpx = BSbogen(BS0bld(piKnr).ptr).mpx
                        ptUmriss(piCnt).eMpy = BSbogen(BS0bld(piKnr).ptr).mpy
                        ptUmriss(piCnt).eRad = BSbogen(BS0bld(piKnr).ptr).radius
                    End If
                    ptUmriss(piCnt).bLaengsSeite = False
                    ptUmriss(piCnt).bDummySeite = False

                    Call UMRI_ALLG_VorgKurs(False, piAnz, ptUmriss)
                    Exit For

                ElseIf bDunno Then
                    ' Mirrors the start correction: with pbPfosten the end point of side piCnt
                    ' moves, otherwise its predecessor's end point moves.
                    If pbPfosten Then
                        ptUmriss(piCnt).ePx = pSNX
                        ptUmriss(piCnt).ePy = pSNy
                    Else
                        ptUmriss(ptUmriss(piCnt).yVorg).ePx = pSNX
                        ptUmriss(ptUmriss(piCnt).yVorg).ePy = pSNy
                    End If

                    Exit For

                End If

            Next piCnt

            '//  II.
            If Not BS0bld(piKnr).typ = "l" Then  'Problemfall
                ' The last step runs only for a straight neighbour; the marker is restored before
                ' this early return.
                csFehlerzeile = iFehlerzeile
                Exit Sub
            End If

            ' iIdx is fetched again because an insertion may have changed piAnz.
            iIdx = UMRI_ALLG_IndexRechteSeite(piAnz, ptUmriss, 1)
            bSNO(2).typ = ptUmriss(iIdx).sTyp
            bSNO(2).kurs = ptUmriss(iIdx).sKurs
            If Not ptUmriss(iIdx).sTyp = "l" Then
                bSNO(2).ptr = BOG_zeigerholen
                BSbogen(bSNO(2).ptr).mpx = ptUmriss(iIdx).eMpx
                BSbogen(bSNO(2).ptr).mpy = ptUmriss(iIdx).eMpy
                BSbogen(bSNO(2).ptr).radius = ptUmriss(iIdx).eRad
            End If
            bSNO(2).koord.ax = ptUmriss(ptUmriss(iIdx).yVorg).ePx
            bSNO(2).koord.ay = ptUmriss(ptUmriss(iIdx).yVorg).ePy
            bSNO(2).koord.ex = ptUmriss(iIdx).ePx
            bSNO(2).koord.ey = ptUmriss(iIdx).ePy
            bSNO(2).abzug = 0
            iRC = Verschiebungsschnitt(" ", _
                                       bSNO(1).typ, _
                                       bSNO(1).kurs, _
                                       bSNO(1).koord, _
                                       bSNO(1).ptr, _
                                       bSNO(1).abzug, _
                                       bSNO(2).typ, _
                                       bSNO(2).kurs, _
                                       bSNO(2).koord, _
                                       bSNO(2).ptr, _
                                       bSNO(2).abzug, _
                                       0, _
                                       dSNX, dSNY, iMRC, pNSn)

            If iRC = 1 Then
                pSNX = ALLG_Runden(dSNX(1), 3)
                pSNy = ALLG_Runden(dSNY(1), 3)
                If Not ptUmriss(iIdx).sTyp = "l" Then
                    'Wenn keine Linie, dann prüfe, ob Schnittpunkt auf Bogen liegt
                    If ptUmriss(iIdx).sTyp = "a" Then
                        sBldKurs = "i"
                    ElseIf ptUmriss(iIdx).sTyp = "i" Then
                        sBldKurs = "a"
                    End If

                    ' A hit on an arc side is checked with the swapped type, as in the start
                    ' correction's first step.
                    If PunktinBogenNeu("O", sBldKurs, ptUmriss(iIdx).eMpx, ptUmriss(iIdx).eMpy, ptUmriss(ptUmriss(iIdx).yVorg).ePx, ptUmriss(ptUmriss(iIdx).yVorg).ePy, ptUmriss(iIdx).ePx, ptUmriss(iIdx).ePy, pSNX, pSNy) Then
                        ptUmriss(ptUmriss(iIdx).yVorg).ePx = pSNX
                        ptUmriss(ptUmriss(iIdx).yVorg).ePy = pSNy
                    End If


                ElseIf PunktinStrecke(ptUmriss(ptUmriss(iIdx).yVorg).ePx, ptUmriss(ptUmriss(iIdx).yVorg).ePy, ptUmriss(iIdx).ePx, ptUmriss(iIdx).ePy, pSNX, pSNy) Then
                    ' A straight hit moves the start of side iIdx, which is its predecessor's end
                    ' point. With bKorr, the predecessor also becomes a straight side.
                    ptUmriss(ptUmriss(iIdx).yVorg).ePx = pSNX
                    ptUmriss(ptUmriss(iIdx).yVorg).ePy = pSNy
                    If bKorr Then
                        ptUmriss(ptUmriss(iIdx).yVorg).sTyp = "l"c
                    End If
                End If
            End If
            If Not ptUmriss(iIdx).sTyp = "l" Then BSbogen(bSNO(2).ptr).kz = "F" 'zweiten Bogenpunkt löschen
            Call UMRI_ALLG_VorgKurs(False, piAnz, ptUmriss)
        End If

        csFehlerzeile = iFehlerzeile

    End Sub

    '/* 4714
    Public Sub UMRI_Blendrahmen_Wechselgebilde(ByRef psTyp As String, _
                                               ByRef piIdx As Short, _
                                               ByRef piLage As Short, _
                                               ByRef ptDaten() As Types.Blendrahmendaten, _
                                               ByRef BS0bld() As Types.Tblendrahmen, _
                                               ByRef BS0prs() As Types.Tprs, _
                                               ByRef piAnz As Short, _
                                               ByRef ptUmriss() As Types.UmrissSeite)

        ' Records the sides for a joint marked "W", using the BSwg record whose index iKorrSeite
        ' received from ALLG_WechselGebilde. The member's role in that record decides which stored
        ' points are used. iTeilt and iGegen are compared with 2000 + piIdx when the
        ' change-profile switch is on and with piIdx otherwise. iWteile is always compared with
        ' plain piIdx. A member matching no role returns without adding sides. In the first two
        ' roles, point order follows the record's iLage or iLageG, not piLage.
        Const PROCNAME As String = "UMRI_Blendrahmen_Wechselgebilde"

        Dim iFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = klModulID + 18

        Dim iPs, iPr, iTeil As Short

        iPs = ptDaten(piLage).iKorrSeite
        ' Example: piIdx 4 gives iPr 2004 with the switch on and 4 with it off.
        If gtSchalter.bWechselProfil Then iPr = (2000 + piIdx) Else iPr = piIdx
        If BSwg(iPs).iTeilt = iPr Then
            '# Verbindung mit Teilprofil #
            iTeil = kiWgTeilt
        ElseIf BSwg(iPs).iGegen = iPr Then
            '# Verbindung mit gegendrückendem Profil #
            iTeil = kiWgGegen
        ElseIf gtSchalter.bWechselProfil Then
            If BSwg(iPs).iWteile(1) = piIdx Then
                iTeil = kiWgWteil1
            ElseIf BSwg(iPs).iWteile(2) = piIdx Then
                iTeil = kiWgWteil2
            Else
                csFehlerzeile = iFehlerzeile
                Exit Sub
            End If
        Else
            csFehlerzeile = iFehlerzeile
            Exit Sub
        End If


        Select Case iTeil

            Case kiWgTeilt

                ' 3 - iLage = 1 holds exactly when iLage is 2. Then the sides run from point 1,
                ' through point 3 when a notch is stored, to point 2. Otherwise they run from
                ' point 2 through 3 to 1. The first call starts a new side.
                If 3 - BSwg(iPs).iLage = 1 Then

                    Call UMRI_SeiteAufnehmen(BSwg(iPs).eXt(1), BSwg(iPs).eYt(1), True, "l", 0, piAnz, ptUmriss)
                    If BSwg(iPs).bKlinkschnitt Then
                        Call UMRI_SeiteAufnehmen(BSwg(iPs).eXt(3), BSwg(iPs).eYt(3), False, "l", 0, piAnz, ptUmriss)
                    End If

                    Call UMRI_SeiteAufnehmen(BSwg(iPs).eXt(2), BSwg(iPs).eYt(2), False, "l", 0, piAnz, ptUmriss)

                Else

                    Call UMRI_SeiteAufnehmen(BSwg(iPs).eXt(2), BSwg(iPs).eYt(2), True, "l", 0, piAnz, ptUmriss)
                    If BSwg(iPs).bKlinkschnitt Then
                        Call UMRI_SeiteAufnehmen(BSwg(iPs).eXt(3), BSwg(iPs).eYt(3), False, "l", 0, piAnz, ptUmriss)
                    End If

                    Call UMRI_SeiteAufnehmen(BSwg(iPs).eXt(1), BSwg(iPs).eYt(1), False, "l", 0, piAnz, ptUmriss)

                End If

            ' Same pattern with the opposing points eXg/eYg, iLageG and bKlinkschnittG.
            Case kiWgGegen
                '**********************************************************************
                If 3 - BSwg(iPs).iLageG = 1 Then
                    '# Verbindung und dahinterliegender Punkt #
                    Call UMRI_SeiteAufnehmen(BSwg(iPs).eXg(1), BSwg(iPs).eYg(1), True, "l", 0, piAnz, ptUmriss)
                    If BSwg(iPs).bKlinkschnittG Then
                        Call UMRI_SeiteAufnehmen(BSwg(iPs).eXg(3), BSwg(iPs).eYg(3), False, "l", 0, piAnz, ptUmriss)
                    End If

                    Call UMRI_SeiteAufnehmen(BSwg(iPs).eXg(2), BSwg(iPs).eYg(2), False, "l", 0, piAnz, ptUmriss)
                Else
                    '# Verbindung und dahinterliegender Punkt #
                    Call UMRI_SeiteAufnehmen(BSwg(iPs).eXg(2), BSwg(iPs).eYg(2), True, "l", 0, piAnz, ptUmriss)
                    If BSwg(iPs).bKlinkschnittG Then
                        Call UMRI_SeiteAufnehmen(BSwg(iPs).eXg(3), BSwg(iPs).eYg(3), False, "l", 0, piAnz, ptUmriss)
                    End If

                    Call UMRI_SeiteAufnehmen(BSwg(iPs).eXg(1), BSwg(iPs).eYg(1), False, "l", 0, piAnz, ptUmriss)
                End If

            Case Else 'kiWgWteil1, kiWgWteil2
                '# Anderes Gebilde: Entsprechende Lage errechnen !!!!
                If BSwg(iPs).bKlinkschnitt Then
                    ' With a notch, a corner point is built from one coordinate of the outer start
                    ' point and one of notch point 3. Kurs "1" and "5" take x from aussen.ax and y
                    ' from point 3; kurs "3" and "7" take x from point 3 and y from aussen.ay.
                    ' piLage 1 ends at this corner and piLage 2 starts there. Kurs values other
                    ' than these four add nothing.
                    Select Case BSblaustlg(piIdx).kurs
                        ' Kurs "1" and "7" begin at point 1 for the start and end at point 2 for
                        ' the end. Kurs "3" and "5" use the reverse pair.
                        Case "1"c
                            If piLage = 1 Then
                                Call UMRI_SeiteAufnehmen(BSwg(iPs).eXt(1), BSwg(iPs).eYt(1), True, "l", 0, piAnz, ptUmriss)
                                Call UMRI_SeiteAufnehmen(BSwg(iPs).eXt(3), BSwg(iPs).eYt(3), False, "l", 0, piAnz, ptUmriss)
                                'Ersten Schnittpunkt eintragen
                                Call UMRI_SeiteAufnehmen(BSblaustlg(piIdx).aussen.ax, BSwg(iPs).eYt(3), False, "l", 0, piAnz, ptUmriss)

                            Else
                                'Ersten Schnittpunkt eintragen
                                Call UMRI_SeiteAufnehmen(BSblaustlg(piIdx).aussen.ax, BSwg(iPs).eYt(3), True, "l", 0, piAnz, ptUmriss)

                                Call UMRI_SeiteAufnehmen(BSwg(iPs).eXt(3), BSwg(iPs).eYt(3), False, "l", 0, piAnz, ptUmriss)
                                Call UMRI_SeiteAufnehmen(BSwg(iPs).eXt(2), BSwg(iPs).eYt(2), False, "l", 0, piAnz, ptUmriss)
                            End If

                        Case "3"c
                            If piLage = 1 Then
                                Call UMRI_SeiteAufnehmen(BSwg(iPs).eXt(2), BSwg(iPs).eYt(2), True, "l", 0, piAnz, ptUmriss)
                                Call UMRI_SeiteAufnehmen(BSwg(iPs).eXt(3), BSwg(iPs).eYt(3), False, "l", 0, piAnz, ptUmriss)
                                'Ersten Schnittpunkt eintragen
                                Call UMRI_SeiteAufnehmen(BSwg(iPs).eXt(3), BSblaustlg(piIdx).aussen.ay, False, "l", 0, piAnz, ptUmriss)
                            Else
                                'Ersten Schnittpunkt eintragen
                                Call UMRI_SeiteAufnehmen(BSwg(iPs).eXt(3), BSblaustlg(piIdx).aussen.ay, True, "l", 0, piAnz, ptUmriss)

                                Call UMRI_SeiteAufnehmen(BSwg(iPs).eXt(3), BSwg(iPs).eYt(3), False, "l", 0, piAnz, ptUmriss)
                                Call UMRI_SeiteAufnehmen(BSwg(iPs).eXt(1), BSwg(iPs).eYt(1), False, "l", 0, piAnz, ptUmriss)
                            End If

                        Case "5"c
                            If piLage = 1 Then
                                Call UMRI_SeiteAufnehmen(BSwg(iPs).eXt(2), BSwg(iPs).eYt(2), True, "l", 0, piAnz, ptUmriss)
                                Call UMRI_SeiteAufnehmen(BSwg(iPs).eXt(3), BSwg(iPs).eYt(3), False, "l", 0, piAnz, ptUmriss)
                                'Ersten Schnittpunkt eintragen
                                Call UMRI_SeiteAufnehmen(BSblaustlg(piIdx).aussen.ax, BSwg(iPs).eYt(3), False, "l", 0, piAnz, ptUmriss)
                            Else
                                'Ersten Schnittpunkt eintragen
                                Call UMRI_SeiteAufnehmen(BSblaustlg(piIdx).aussen.ax, BSwg(iPs).eYt(3), True, "l", 0, piAnz, ptUmriss)

                                Call UMRI_SeiteAufnehmen(BSwg(iPs).eXt(3), BSwg(iPs).eYt(3), False, "l", 0, piAnz, ptUmriss)
                                Call UMRI_SeiteAufnehmen(BSwg(iPs).eXt(1), BSwg(iPs).eYt(1), False, "l", 0, piAnz, ptUmriss)
                            End If

                        Case "7"c
                            If piLage = 1 Then
                                Call UMRI_SeiteAufnehmen(BSwg(iPs).eXt(1), BSwg(iPs).eYt(1), True, "l", 0, piAnz, ptUmriss)
                                Call UMRI_SeiteAufnehmen(BSwg(iPs).eXt(3), BSwg(iPs).eYt(3), False, "l", 0, piAnz, ptUmriss)
                                'Ersten Schnittpunkt eintragen
                                Call UMRI_SeiteAufnehmen(BSwg(iPs).eXt(3), BSblaustlg(piIdx).aussen.ay, False, "l", 0, piAnz, ptUmriss)
                            Else
                                'Ersten Schnittpunkt eintragen
                                Call UMRI_SeiteAufnehmen(BSwg(iPs).eXt(3), BSblaustlg(piIdx).aussen.ay, True, "l", 0, piAnz, ptUmriss)

                                Call UMRI_SeiteAufnehmen(BSwg(iPs).eXt(3), BSwg(iPs).eYt(3), False, "l", 0, piAnz, ptUmriss)
                                Call UMRI_SeiteAufnehmen(BSwg(iPs).eXt(2), BSwg(iPs).eYt(2), False, "l", 0, piAnz, ptUmriss)
                            End If

                    End Select

                Else

                    ' Without a notch, the two tSchnitt points are used: the first side gets type
                    ' psTyp and the member's arc pointer, and the second side is straight. For
                    ' piLage 1, kurs "1"/"3" run ax/ay then ex/ey. Kurs "5"/"7" use that order
                    ' only when xiProgramm is 1 and the reverse order otherwise. piLage 2 uses the
                    ' opposite orders, and other kurs values add nothing.
                    If piLage = 1 Then
                        Select Case BSblaustlg(piIdx).kurs
                            Case "1"c, "3"c
                                Call UMRI_SeiteAufnehmen(BSwg(iPs).tSchnitt.ax, BSwg(iPs).tSchnitt.ay, True, psTyp, BS0bld(piIdx).ptr, piAnz, ptUmriss)
                                Call UMRI_SeiteAufnehmen(BSwg(iPs).tSchnitt.ex, BSwg(iPs).tSchnitt.ey, False, "l", 0, piAnz, ptUmriss)
                            Case "5"c, "7"c
                                If xiProgramm = 1 Then
                                    Call UMRI_SeiteAufnehmen(BSwg(iPs).tSchnitt.ax, BSwg(iPs).tSchnitt.ay, True, psTyp, BS0bld(piIdx).ptr, piAnz, ptUmriss)
                                    Call UMRI_SeiteAufnehmen(BSwg(iPs).tSchnitt.ex, BSwg(iPs).tSchnitt.ey, False, "l", 0, piAnz, ptUmriss)
                                Else
                                    Call UMRI_SeiteAufnehmen(BSwg(iPs).tSchnitt.ex, BSwg(iPs).tSchnitt.ey, True, psTyp, BS0bld(piIdx).ptr, piAnz, ptUmriss)
                                    Call UMRI_SeiteAufnehmen(BSwg(iPs).tSchnitt.ax, BSwg(iPs).tSchnitt.ay, False, "l", 0, piAnz, ptUmriss)
                                End If
                        End Select

                    Else

                        Select Case BSblaustlg(piIdx).kurs
                            Case "1"c, "3"c
                                Call UMRI_SeiteAufnehmen(BSwg(iPs).tSchnitt.ex, BSwg(iPs).tSchnitt.ey, True, psTyp, BS0bld(piIdx).ptr, piAnz, ptUmriss)
                                Call UMRI_SeiteAufnehmen(BSwg(iPs).tSchnitt.ax, BSwg(iPs).tSchnitt.ay, False, "l", 0, piAnz, ptUmriss)
                            Case "5"c, "7"c
                                If xiProgramm = 1 Then
                                    Call UMRI_SeiteAufnehmen(BSwg(iPs).tSchnitt.ex, BSwg(iPs).tSchnitt.ey, True, psTyp, BS0bld(piIdx).ptr, piAnz, ptUmriss)
                                    Call UMRI_SeiteAufnehmen(BSwg(iPs).tSchnitt.ax, BSwg(iPs).tSchnitt.ay, False, "l", 0, piAnz, ptUmriss)
                                Else
                                    Call UMRI_SeiteAufnehmen(BSwg(iPs).tSchnitt.ax, BSwg(iPs).tSchnitt.ay, True, psTyp, BS0bld(piIdx).ptr, piAnz, ptUmriss)
                                    Call UMRI_SeiteAufnehmen(BSwg(iPs).tSchnitt.ex, BSwg(iPs).tSchnitt.ey, False, "l", 0, piAnz, ptUmriss)
                                End If
                        End Select
                    End If
                End If
        End Select

        csFehlerzeile = iFehlerzeile

    End Sub

    ''' <summary>
    ''' Returns True when the cut against member piKnr can be skipped. Three tests run in order.
    ''' First, for an arc neighbour: whether both its outer start and outer end lie on the -1 side
    ''' of some outline side. Second, for kurs "1" and "5": a check of the members at zptr and wptr.
    ''' Third: whether the zptr and wptr members' kurs fall outside the three directions before and
    ''' after piKnr's kurs in a circular sequence.
    ''' </summary>
    Public Function UMRI_Blendrahmen_Korrektur_Unnoetig(ByRef piKnr As Short, ByRef BS0bld() As Types.Tblendrahmen, ByRef piAnz As Short, ByRef ptUmriss() As Types.UmrissSeite) As Boolean

        Const PROCNAME As String = "UMRI_Blendrahmen_Korrektur_Unnoetig"

        Dim iFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = klModulID + 20

        Dim iWPtr, iZPtr, iL, iv, ip As Short
        Dim psEgk As String = String.Empty
        Dim pba As String = String.Empty
        Dim pSeite As New Types.echtkoord

        UMRI_Blendrahmen_Korrektur_Unnoetig = False
        ' The digits 0 to 7 are written twice to make a circular sequence, so three neighbours on
        ' either side can be read without wrapping.
        psEgk = "1234567012345670"
        iZPtr = BS0bld(piKnr).zptr
        iWPtr = BS0bld(piKnr).wptr
        'Zuerst die Schnittkorrektur-Verbindungen für Blendrahmen und abgewandtes Blendrahmengebilde abfragen.
        If Not BS0bld(piKnr).typ = "l" Then
            iv = 0
            ' Each loop counts at most once because it stops at the first matching side, so iv is
            ' 2 only when both outer points found a side.
            For iL = 1 To piAnz

                pSeite.ax = ptUmriss(ptUmriss(iL).yVorg).ePx
                pSeite.ay = ptUmriss(ptUmriss(iL).yVorg).ePy
                pSeite.ex = ptUmriss(iL).ePx
                pSeite.ey = ptUmriss(iL).ePy
                If Vonrechtsoderlinks("O", 0, pSeite.ax, pSeite.ay, pSeite.ex, pSeite.ey, BS0bld(piKnr).aussen.ax, BS0bld(piKnr).aussen.ay) = -1 Then
                    '#Seite ist dem Aussenpunkt anfang zugewandt#
                    iv = iv + 1
                    Exit For
                End If
            Next iL

            For iL = 1 To piAnz

                pSeite.ax = ptUmriss(ptUmriss(iL).yVorg).ePx
                pSeite.ay = ptUmriss(ptUmriss(iL).yVorg).ePy
                pSeite.ex = ptUmriss(iL).ePx
                pSeite.ey = ptUmriss(iL).ePy
                If Vonrechtsoderlinks("O", 0, pSeite.ax, pSeite.ay, pSeite.ex, pSeite.ey, BS0bld(piKnr).aussen.ex, BS0bld(piKnr).aussen.ey) = -1 Then
                    '#Seite ist dem Aussenpunkt ende zugewandt#
                    iv = iv + 1
                    Exit For
                End If
            Next iL

            If iv = 2 Then
                'Wenn beide Blendrahmen
                UMRI_Blendrahmen_Korrektur_Unnoetig = True
                csFehlerzeile = iFehlerzeile
                Exit Function
            End If
        End If
        ' Kurs "1" with the zptr member at kurs "7" and an arc wptr member at kurs "3" is skipped
        ' when that arc's centre y is smaller than the zptr member's inner end y. Kurs "5" runs
        ' the same test with zptr and wptr exchanged.
        If BS0bld(piKnr).kurs = "1" Then
            'Sonderbehandlung für Kopfblendrahmen mit 1/3-Kurs
            If BS0bld(iZPtr).kurs = "7" And BS0bld(iWPtr).kurs = "3" And BS0bld(iWPtr).typ <> "l" Then
                If BSbogen(BS0bld(iWPtr).ptr).mpy < BS0bld(iZPtr).innen.ey Then
                    UMRI_Blendrahmen_Korrektur_Unnoetig = True
                    csFehlerzeile = iFehlerzeile
                    Exit Function
                End If
            End If
        ElseIf BS0bld(piKnr).kurs = "5" Then
            'Sonderbehandlung für Kopfblendrahmen mit 1/3-Kurs
            If BS0bld(iWPtr).kurs = "7" And BS0bld(iZPtr).kurs = "3" And BS0bld(iZPtr).typ <> "l" Then
                If BSbogen(BS0bld(iZPtr).ptr).mpy < BS0bld(iWPtr).innen.ey Then
                    UMRI_Blendrahmen_Korrektur_Unnoetig = True
                    csFehlerzeile = iFehlerzeile
                    Exit Function
                End If
            End If
        End If


        ' Example for kurs "1": the first position is 1, so pba = "234". The second "1" is at
        ' position 9, so the three characters before it are "670". The correction stays needed
        ' only when zptr's kurs is 6, 7 or 0 and wptr's kurs is 2, 3 or 4. For kurs "0": pba is
        ' "123" and the preceding three are "567".
        ip = InStr(psEgk, BS0bld(piKnr).kurs.ToString)
        pba = Mid(psEgk, ip + 1, 3)
        ip = InStr(ip + 1, psEgk, BS0bld(piKnr).kurs.ToString)

        ' Uses Or, so either member outside its range is enough to return True.
        If InStr(Mid(psEgk, ip - 3, 3), BS0bld(iZPtr).kurs.ToString) = 0 Or InStr(pba, BS0bld(iWPtr).kurs.ToString) = 0 Then
            UMRI_Blendrahmen_Korrektur_Unnoetig = True
        End If

        csFehlerzeile = iFehlerzeile
    End Function


    ''' <summary>
    ''' Adds a length allowance to the outline. An end qualifies when its kz bits (6 at the start,
    ''' 24 at the end) are all clear and its neighbour has an snr below 1000 in BS1bld. For each
    ''' such end, LgZugabeBldPfoRieVorhanden fills pVA with the member's start or end corner type.
    ''' UMRI_ZugabeBerechnen then applies both values, and a skipped end keeps 0.
    ''' </summary>
    Public Sub UMRI_Blendrahmen_Zugabe(ByRef piIdx As Short, ByRef BS0bld() As Types.Tblendrahmen, ByRef piAnz As Short, ByRef ptUmriss() As Types.UmrissSeite)
        Const PROCNAME As String = "UMRI_Blendrahmen_Zugabe"

        Dim iFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = klModulID + 22

        Dim piI As Short
        Dim iArr(2) As Short
        Dim pafld(2) As Short
        Dim iBld1, iBld As Short
        Dim pVA(2) As Single
        Dim sKtyp As String = String.Empty
        Dim bVorhanden As Boolean

        If gtSchalter.bWechselProfil Then
            ' With the change-profile switch on, the snr chain is followed twice, first through
            ' BS0bld and then through BS1bld.
            iBld1 = BS0bld(piIdx).snr
            iBld = BS1bld(iBld1).snr 'Herkunft rollieren

        Else
            iBld = BS0bld(piIdx).snr
        End If

        ' A number above 1000 on a kurs "1" or "3" member gets another 1000; example: 1003 becomes
        ' 2003.
        If (iBld > 1000 And InStr("13", BS0bld(piIdx).kurs.ToString) > 0) Then
            iBld = iBld + 1000
        End If

        pafld(1) = &H6S '#Anfang#
        pafld(2) = &H18S '#Ende#
        ' Neighbours are found in BS0bld, but their snr is read from BS1bld.
        iArr(1) = Vorgaengerbld(piIdx, 1, BS0bld)
        iArr(2) = Nachfolgerbld(piIdx, 1, BS0bld)
        For piI = 1 To 2
            If (Asc_C(BS0bld(piIdx).kz) And pafld(piI)) = 0 Then
                If BS1bld(iArr(piI)).snr < 1000 Then
                    If piI = 1 Then
                        sKtyp = BS0bld(piIdx).anfecke
                    Else
                        sKtyp = BS0bld(piIdx).endecke
                    End If
                    bVorhanden = LgZugabeBldPfoRieVorhanden(7, "S", iBld, Telbetra.Construction.Text.StringTools.Chr(piI), sKtyp, pVA(piI), BS1z.rahmupd, BS1bldupd, False)
                End If

            End If
        Next piI
        Call UMRI_ZugabeBerechnen(pVA, piAnz, ptUmriss)

        csFehlerzeile = iFehlerzeile

    End Sub


    ''' <summary>
    ''' Adds the view-style mitre cut at one end: a corner split by the bisector of the two meeting
    ''' edges. For post–transom joints against a profile (neighbour number above 1000), it first
    ''' finds the plain mitre point pd as the plain mitre routine does. It then bisects the two edge
    ''' directions at joint point 2 and cuts the bisector with the member's edge and the profile's
    ''' edge, keeping the cut nearer the joint point. For other joints the neighbouring member
    ''' replaces the profile. Temporary arcs are flagged "F" at the end.
    ''' </summary>
    Public Sub UMRI_Blendrahmen_GehrungAnsicht(ByRef pbHolz As Boolean, ByRef piIdx As Short, ByRef piLage As Short, ByRef ptDaten() As Types.Blendrahmendaten, ByRef BS0bld() As Types.Tblendrahmen, ByRef BS0prs() As Types.Tprs, ByRef piAnz As Short, ByRef ptUmriss() As Types.UmrissSeite)

        Const PROCNAME As String = "UMRI_Blendrahmen_GehrungAnsicht"

        Dim iFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = klModulID + 24

        Dim iBld, iKnr, iRc As Short
        Dim pNSn(2) As Short
        Dim ind, ipl, ik, iBldp, iBldx, iBld2 As Short
        Dim bSeiteave As Boolean
        Dim bDroben As Boolean
        Dim pdx, pdY, dAx, dAy As Single
        Dim pbD(3) As Single, pbK(3) As Single
        Dim dwl, dwr, dRcx, dRcY, pbreion As Single
        Dim pblvrls As String = String.Empty
        Dim aSeite As New Types.echtkoord
        Dim aVA As New Types.echtkoord
        Dim aKrz As New Types.echtkoord
        Dim bSNO(2) As Types.BerechSeite
        Call Utility.Initialize(Of Types.BerechSeite)(bSNO)
        Dim ikz As Short

        If ptDaten(piLage).iVerbTyp = 3 Then 'Pfosten-Riegel Verbindung

            If ptDaten(piLage).iAnsSnr > 1000 Then
                iBldp = ptDaten(piLage).iAnsSnr - 1000
                ' Here pblvrls holds the direction of the profile's line from Richtung and is used
                ' as kurs by the helpers below; it is not a side type.
                pblvrls = erfz22.Richtung(BS0prs(iBldp).koord.ax, BS0prs(iBldp).koord.ay, BS0prs(iBldp).koord.ex, BS0prs(iBldp).koord.ey)
                ind = 3 - piLage
                ipl = piLage
                pbreion = BS0prs(iBldp).breite
                bSNO(ind).typ = BS0bld(piIdx).typ
                bSNO(ind).kurs = BS0bld(piIdx).kurs
                bSNO(ind).ptr = BS0bld(piIdx).ptr
                bSNO(ind).koord = BS0bld(piIdx).aussen.Clone
                bSNO(ind).abzug = 0
                bSNO(ipl).typ = "l"c
                bSNO(ipl).ptr = 0
                bSNO(ipl).koord.ax = ptDaten(piLage).ePx(1)
                bSNO(ipl).koord.ay = ptDaten(piLage).ePy(1)
                bSNO(ipl).koord.ex = ptDaten(piLage).ePx(2)
                bSNO(ipl).koord.ey = ptDaten(piLage).ePy(2)
                If piLage = 1 Then
                    Swap(bSNO(ipl).koord.ax, bSNO(ipl).koord.ex)
                    Swap(bSNO(ipl).koord.ay, bSNO(ipl).koord.ey)
                End If

                bSNO(ipl).kurs = erfz22.Richtung(bSNO(ipl).koord.ax, bSNO(ipl).koord.ay, bSNO(ipl).koord.ex, bSNO(ipl).koord.ey)
                bSNO(ipl).abzug = -pbreion

                ikz = erfz05.Verschiebungsschnitt(" ", bSNO(1).typ, bSNO(1).kurs, _
                                                  bSNO(1).koord, bSNO(1).ptr, _
                                                  bSNO(1).abzug, bSNO(2).typ, bSNO(2).kurs, _
                                                  bSNO(2).koord, bSNO(2).ptr, bSNO(2).abzug, _
                                                  0, pbD, pbK, iRc, pNSn)

                If ikz = 1 Then
                    pdx = erfz22.ALLG_Runden(pbD(1), 3)
                    pdY = erfz22.ALLG_Runden(pbK(1), 3)
                End If

                '# Druch-Schnittpunkt vorhanden #
                dAx = ptDaten(piLage).ePx(2)
                dAy = ptDaten(piLage).ePy(2)

                If piLage = 1 Then

                    ' The corner number is the character code of the member's start or end corner.
                    ' GeradePR compares it with the profile's nr1 to choose a direction sign.
                    iKnr = Asc_C(BS0bld(piIdx).anfecke)

                    ' At the start, aSeite is the profile's line ending at dA and aVA is the
                    ' member's line starting there, or its tangent for an arc. At the end the two
                    ' roles swap.
                    aSeite = UMRI_Blendrahmen_GehrungAnsicht_GeradePR(2, iKnr, pblvrls, iBldp, dAx, dAy, BS0prs).Clone

                    '# Endpunkt der Trennlinie errechnen #
                    If BS0bld(piIdx).typ = "l" Then
                        aVA = UMRI_Blendrahmen_GehrungAnsicht_Gerade(1, piIdx, dAx, dAy, BS0bld).Clone
                    Else
                        Call ALLG_tangente(1, BS0bld(piIdx).typ, BSbogen(BS0bld(piIdx).ptr).mpx, BSbogen(BS0bld(piIdx).ptr).mpy, dAx, dAy, aVA)
                    End If

                Else   'unteres Ende
                    iKnr = Asc_C(BS0bld(piIdx).endecke)

                    If BS0bld(piIdx).typ = "l" Then
                        aSeite = UMRI_Blendrahmen_GehrungAnsicht_Gerade(2, piIdx, dAx, dAy, BS0bld).Clone
                    Else
                        Call ALLG_tangente(2, BS0bld(piIdx).typ, BSbogen(BS0bld(piIdx).ptr).mpx, BSbogen(BS0bld(piIdx).ptr).mpy, dAx, dAy, aSeite)
                    End If

                    '# Endpunkt des Druchschnittlinie errechnen #
                    aVA = UMRI_Blendrahmen_GehrungAnsicht_GeradePR(1, iKnr, pblvrls, iBldp, dAx, dAy, BS0prs).Clone
                End If


                ' ALLG_Winkelhalbierende writes the bisector of aSeite and aVA into aKrz.
                Call ALLG_Winkelhalbierende(aKrz, aSeite, aVA, False)

                '# Von hier ab parallelen Schnittpunkt mit der Blendrahmen-Schnittlinie in Ecke ermitteln #
                If BS0bld(piIdx).typ = "l" Then
                    ' The member's edge is taken through the plain mitre point pd: a straight line
                    ' in the member's direction, or for an arc a concentric arc through pd. Of the
                    ' two circle hits, the one nearer pd is kept.
                    aSeite = UMRI_Blendrahmen_GehrungAnsicht_Gerade(2, piIdx, pdx, pdY, BS0bld).Clone
                    Call Schnittlinielinie(aSeite.ax, aSeite.ay, aSeite.ex, aSeite.ey, _
                                           aKrz.ax, aKrz.ay, aKrz.ex, aKrz.ey, dwl, dwr, False)
                Else
                    iBldx = UMRI_Blendrahmen_GehrungAnsicht_Bogen(piIdx, pdx, pdY, BS0bld)
                    Call Schnittkreislinie(aKrz.ax, aKrz.ay, aKrz.ex, aKrz.ey, BSbogen(iBldx).mpx, BSbogen(iBldx).mpy, BSbogen(iBldx).radius, pbD(1), pbK(1), pbD(2), pbK(2))
                    If AbstandAnachB(pdx, pdY, pbD(1), pbK(1)) < AbstandAnachB(pdx, pdY, pbD(2), pbK(2)) Then
                        dwl = pbD(1)
                        dwr = pbK(1)
                    Else
                        dwl = pbD(2)
                        dwr = pbK(2)
                    End If
                End If

                '# Position des vorgebrochenen Ecke eintragen #
                aSeite = UMRI_Blendrahmen_GehrungAnsicht_Pfosten(piLage, piIdx, pblvrls, iBldp, dAx, dAy, BS0bld, BS0prs).Clone
                ' The profile's edge comes from UMRI_Blendrahmen_GehrungAnsicht_Pfosten, a line
                ' parallel to the profile offset by none, half or all of its width.
                Call Schnittlinielinie(aSeite.ax, aSeite.ay, aSeite.ex, aSeite.ey, _
                                       aKrz.ax, aKrz.ay, aKrz.ex, aKrz.ey, _
                                       dRcx, dRcY, False)


                '# Stimmt die Pfostenecke mit der sonstigen Ecke überein ?? Dann Vcrtespunkt aufnehmen.
                If AbstandAnachB(dRcx, dRcY, dAx, dAy) < AbstandAnachB(dwl, dwr, dAx, dAy) Then
                    ' If the profile edge is hit nearer the joint point than the member edge, the
                    ' corner gets two points. At the end, the last side moves to pd, then sides go
                    ' to the profile cut and joint point 2. At the start, sides go to the profile
                    ' cut and then pd. Otherwise only the member-edge cut is used.
                    If piLage = 2 Then
                        ptUmriss(piAnz).ePx = pdx
                        ptUmriss(piAnz).ePy = pdY
                        Call UMRI_SeiteAufnehmen(dRcx, dRcY, False, "l", 0, piAnz, ptUmriss)
                        Call UMRI_SeiteAufnehmen(dAx, dAy, False, "l", 0, piAnz, ptUmriss)
                    Else
                        Call UMRI_SeiteAufnehmen(dRcx, dRcY, False, "l", 0, piAnz, ptUmriss)
                        Call UMRI_SeiteAufnehmen(pdx, pdY, False, "l", 0, piAnz, ptUmriss)
                    End If

                Else

                    If piLage = 2 Then
                        ptUmriss(piAnz).ePx = dwl
                        ptUmriss(piAnz).ePy = dwr
                        Call UMRI_SeiteAufnehmen(dAx, dAy, False, "l", 0, piAnz, ptUmriss)
                    Else
                        Call UMRI_SeiteAufnehmen(dwl, dwr, False, "l", 0, piAnz, ptUmriss)
                    End If

                End If

                '# Bogenpunkt rücksetzen #
                If iBldx > 0 Then BSbogen(iBldx).kz = "F"

            End If

        Else    'Ende von Pfostenverbindung mit Gebilde

            '//  II. Fall : Keine Dummyseite ???

            If pbHolz = False Then bSeiteave = False

            ' bOfwGr180 differing from bSeiteave gives bDroben False: joint point 1 becomes the
            ' base dA and point 2 is used for the cuts (ik 2). Otherwise point 2 is the base and
            ' point 1 is used for the cuts.
            If (ptDaten(piLage).bOfwGr180 = True And bSeiteave = False) Or (ptDaten(piLage).bOfwGr180 = False And bSeiteave = True) Then
                bDroben = False

                dAx = ptDaten(piLage).ePx(1)
                dAy = ptDaten(piLage).ePy(1)
                ik = 2
            Else
                bDroben = True

                dAx = ptDaten(piLage).ePx(2)
                dAy = ptDaten(piLage).ePy(2)
                ik = 1
            End If

            ' The neighbour is the predecessor at the start and the successor at the end. At the
            ' start the neighbour's edge is aSeite, and at the end the member's own edge is; each
            ' is a straight line, or a tangent for an arc.
            If piLage = 1 Then
                iBld = Vorgaengerbld(piIdx, 1, BS0bld)

                '# Ablauf für die Schnittpunktberechnung mit Kreisbogen einbauen,
                '# falls angrenzendes Gebilde ein Kreisbogenstück ist !!!!!
                If BS0bld(iBld).typ = "l" Then
                    aSeite = UMRI_Blendrahmen_GehrungAnsicht_Gerade(2, iBld, dAx, dAy, BS0bld).Clone
                Else
                    Call ALLG_tangente(2, BS0bld(iBld).typ, BSbogen(BS0bld(iBld).ptr).mpx, BSbogen(BS0bld(iBld).ptr).mpy, dAx, dAy, aSeite)
                End If
                If BS0bld(piIdx).typ = "l" Then
                    aVA = UMRI_Blendrahmen_GehrungAnsicht_Gerade(1, piIdx, dAx, dAy, BS0bld).Clone
                Else
                    Call ALLG_tangente(1, BS0bld(piIdx).typ, BSbogen(BS0bld(piIdx).ptr).mpx, BSbogen(BS0bld(piIdx).ptr).mpy, dAx, dAy, aVA)
                End If
            Else
                iBld = Nachfolgerbld(piIdx, 1, BS0bld)

                '# Ablauf für die Schnittpunktberechnung mit Kreisbogen einbauen,
                '# falls angrenzendes Gebilde ein Kreisbogenstück ist !!!!!
                If BS0bld(piIdx).typ = "l" Then
                    aSeite = UMRI_Blendrahmen_GehrungAnsicht_Gerade(2, piIdx, dAx, dAy, BS0bld).Clone
                Else
                    Call ALLG_tangente(2, BS0bld(piIdx).typ, BSbogen(BS0bld(piIdx).ptr).mpx, BSbogen(BS0bld(piIdx).ptr).mpy, dAx, dAy, aSeite)
                End If
                If BS0bld(iBld).typ = "l" Then
                    aVA = UMRI_Blendrahmen_GehrungAnsicht_Gerade(1, iBld, dAx, dAy, BS0bld).Clone
                Else
                    Call ALLG_tangente(1, BS0bld(iBld).typ, BSbogen(BS0bld(iBld).ptr).mpx, BSbogen(BS0bld(iBld).ptr).mpy, dAx, dAy, aVA)
                End If

            End If

            Call ALLG_Winkelhalbierende(aKrz, aSeite, aVA, False)

            ' Both edges are cut with the bisector through ePx(ik): the member's edge gives
            ' dwl/dwr and the neighbour's edge gives dRcx/dRcY. Arcs again use a concentric copy,
            ' keeping the nearer hit.
            If bDroben Then

                If BS0bld(piIdx).typ = "l" Then
                    aSeite = UMRI_Blendrahmen_GehrungAnsicht_Gerade(2, piIdx, ptDaten(piLage).ePx(ik), ptDaten(piLage).ePy(ik), BS0bld).Clone
                    Call Schnittlinielinie(aSeite.ax, aSeite.ay, aSeite.ex, aSeite.ey, _
                                           aKrz.ax, aKrz.ay, aKrz.ex, aKrz.ey, dwl, dwr, False)
                Else

                    iBldx = UMRI_Blendrahmen_GehrungAnsicht_Bogen(piIdx, ptDaten(piLage).ePx(ik), ptDaten(piLage).ePy(ik), BS0bld)

                    Call Schnittkreislinie(aKrz.ax, aKrz.ay, aKrz.ex, aKrz.ey, BSbogen(iBldx).mpx, BSbogen(iBldx).mpy, BSbogen(iBldx).radius, pbD(1), pbK(1), pbD(2), pbK(2))

                    If AbstandAnachB(ptDaten(piLage).ePx(ik), ptDaten(piLage).ePy(ik), pbD(1), pbK(1)) < AbstandAnachB(ptDaten(piLage).ePx(ik), ptDaten(piLage).ePy(ik), pbD(2), pbK(2)) Then
                        dwl = pbD(1)
                        dwr = pbK(1)
                    Else
                        dwl = pbD(2)
                        dwr = pbK(2)
                    End If

                End If


                If BS0bld(iBld).typ = "l" Then

                    aSeite = UMRI_Blendrahmen_GehrungAnsicht_Gerade(2, iBld, ptDaten(piLage).ePx(ik), ptDaten(piLage).ePy(ik), BS0bld).Clone
                    Call Schnittlinielinie(aSeite.ax, aSeite.ay, aSeite.ex, aSeite.ey, _
                                           aKrz.ax, aKrz.ay, aKrz.ex, aKrz.ey, dRcx, dRcY, False)

                Else
                    iBld2 = UMRI_Blendrahmen_GehrungAnsicht_Bogen(iBld, ptDaten(piLage).ePx(ik), ptDaten(piLage).ePy(ik), BS0bld)
                    Call Schnittkreislinie(aKrz.ax, aKrz.ay, aKrz.ex, aKrz.ey, BSbogen(iBld2).mpx, BSbogen(iBld2).mpy, BSbogen(iBld2).radius, pbD(1), pbK(1), pbD(2), pbK(2))

                    If AbstandAnachB(ptDaten(piLage).ePx(ik), ptDaten(piLage).ePy(ik), pbD(1), pbK(1)) < AbstandAnachB(ptDaten(piLage).ePx(ik), ptDaten(piLage).ePy(ik), pbD(2), pbK(2)) Then
                        dRcx = pbD(1)
                        dRcY = pbK(1)
                    Else
                        dRcx = pbD(2)
                        dRcY = pbK(2)
                    End If
                End If

                ' An extra corner point is considered only when either member is an arc or their
                ' widths from UMRI_Blendrahmen_GehrungAnsicht_Breite differ. Two straight members
                ' of equal width get only the closing side to ePx(piLage).
                If piLage = 2 Then
                    If BS0bld(piIdx).typ <> "l" OrElse _
                        BS0bld(iBld).typ <> "l" OrElse _
                        UMRI_Blendrahmen_GehrungAnsicht_Breite(piIdx, BS0bld, BS0prs) <> UMRI_Blendrahmen_GehrungAnsicht_Breite(iBld, BS0bld, BS0prs) Then

                        ' The neighbour's cut is used when it lies nearer the base point dA. It is
                        ' recorded with the neighbour's type and the temporary arc iBld2, which is
                        ' 0 for a straight neighbour. Otherwise the last side's end point moves to
                        ' the member's cut.
                        If AbstandAnachB(dRcx, dRcY, dAx, dAy) < AbstandAnachB(dwl, dwr, dAx, dAy) Then
                            Call UMRI_SeiteAufnehmen(dRcx, dRcY, False, BS0bld(iBld).typ.ToString, iBld2, piAnz, ptUmriss)
                        Else
                            ptUmriss(piAnz).ePx = dwl
                            ptUmriss(piAnz).ePy = dwr
                        End If
                    End If
                    Call UMRI_SeiteAufnehmen(ptDaten(piLage).ePx(piLage), ptDaten(piLage).ePy(piLage), False, "l", 0, piAnz, ptUmriss)
                Else

                    If BS0bld(piIdx).typ <> "l" OrElse _
                    BS0bld(iBld).typ <> "l" OrElse _
                    UMRI_Blendrahmen_GehrungAnsicht_Breite(piIdx, BS0bld, BS0prs) <> UMRI_Blendrahmen_GehrungAnsicht_Breite(iBld, BS0bld, BS0prs) Then


                        If AbstandAnachB(dRcx, dRcY, dAx, dAy) < AbstandAnachB(dwl, dwr, dAx, dAy) Then
                            Call UMRI_SeiteAufnehmen(dRcx, dRcY, False, "l", 0, piAnz, ptUmriss)
                            Call UMRI_SeiteAufnehmen(ptDaten(piLage).ePx(piLage), ptDaten(piLage).ePy(piLage), False, BS0bld(iBld).typ.ToString, iBld2, piAnz, ptUmriss)
                        Else
                            Call UMRI_SeiteAufnehmen(dwl, dwr, False, "l", 0, piAnz, ptUmriss)
                        End If
                    Else
                        Call UMRI_SeiteAufnehmen(ptDaten(piLage).ePx(piLage), ptDaten(piLage).ePy(piLage), False, BS0bld(iBld).typ.ToString, iBld2, piAnz, ptUmriss)
                    End If
                End If
            Else


                If BS0bld(piIdx).typ = "l" Then
                    aSeite = UMRI_Blendrahmen_GehrungAnsicht_Gerade(2, piIdx, ptDaten(piLage).ePx(ik), ptDaten(piLage).ePy(ik), BS0bld).Clone

                    Call Schnittlinielinie(aSeite.ax, aSeite.ay, aSeite.ex, aSeite.ey, _
                                           aKrz.ax, aKrz.ay, aKrz.ex, aKrz.ey, _
                                           dwl, dwr, False)

                Else

                    iBldx = UMRI_Blendrahmen_GehrungAnsicht_Bogen(piIdx, ptDaten(piLage).ePx(ik), ptDaten(piLage).ePy(ik), BS0bld)

                    Call Schnittkreislinie(aKrz.ax, aKrz.ay, aKrz.ex, aKrz.ey, _
                                           BSbogen(iBldx).mpx, BSbogen(iBldx).mpy, BSbogen(iBldx).radius, _
                                           pbD(1), pbK(1), pbD(2), pbK(2))

                    If AbstandAnachB(ptDaten(piLage).ePx(ik), ptDaten(piLage).ePy(ik), pbD(1), pbK(1)) < AbstandAnachB(ptDaten(piLage).ePx(ik), ptDaten(piLage).ePy(ik), pbD(2), pbK(2)) Then
                        dwl = pbD(1)
                        dwr = pbK(1)
                    Else
                        dwl = pbD(2)
                        dwr = pbK(2)
                    End If
                End If

                ' With bSeiteave only the member's cut is used. Otherwise the neighbour's edge is
                ' cut too, and the same nearer-point rule applies with the start and end handling
                ' exchanged relative to the bDroben branch.
                If bSeiteave Then
                    If piLage = 2 Then
                        Call UMRI_SeiteAufnehmen(dwl, dwr, False, "l", 0, piAnz, ptUmriss)
                    Else
                        ptUmriss(piAnz).ePx = dwl
                        ptUmriss(piAnz).ePy = dwr
                        Call UMRI_SeiteAufnehmen(ptDaten(piLage).ePx(piLage), ptDaten(piLage).ePy(piLage), False, BS0bld(iBld).typ.ToString, 0, piAnz, ptUmriss)

                    End If
                Else

                    If BS0bld(iBld).typ = "l" Then

                        aSeite = UMRI_Blendrahmen_GehrungAnsicht_Gerade(2, iBld, ptDaten(piLage).ePx(ik), ptDaten(piLage).ePy(ik), BS0bld).Clone

                        Call Schnittlinielinie(aSeite.ax, aSeite.ay, aSeite.ex, aSeite.ey, _
                                               aKrz.ax, aKrz.ay, aKrz.ex, aKrz.ey, _
                                               dRcx, dRcY, False)

                    Else

                        iBld2 = UMRI_Blendrahmen_GehrungAnsicht_Bogen(iBld, ptDaten(piLage).ePx(ik), ptDaten(piLage).ePy(ik), BS0bld)

                        Call Schnittkreislinie(aKrz.ax, aKrz.ay, aKrz.ex, aKrz.ey, _
                                               BSbogen(iBld2).mpx, BSbogen(iBld2).mpy, BSbogen(iBld2).radius, _
                                               pbD(1), pbK(1), pbD(2), pbK(2))

                        If AbstandAnachB(ptDaten(piLage).ePx(ik), ptDaten(piLage).ePy(ik), pbD(1), pbK(1)) < AbstandAnachB(ptDaten(piLage).ePx(ik), ptDaten(piLage).ePy(ik), pbD(2), pbK(2)) Then
                            dRcx = pbD(1)
                            dRcY = pbK(1)
                        Else
                            dRcx = pbD(2)
                            dRcY = pbK(2)
                        End If
                    End If


                    If piLage = 1 Then

                        If BS0bld(piIdx).typ <> "l" OrElse _
                            BS0bld(iBld).typ <> "l" OrElse _
                            UMRI_Blendrahmen_GehrungAnsicht_Breite(piIdx, BS0bld, BS0prs) <> UMRI_Blendrahmen_GehrungAnsicht_Breite(iBld, BS0bld, BS0prs) Then

                            If AbstandAnachB(dRcx, dRcY, dAx, dAy) < AbstandAnachB(dwl, dwr, dAx, dAy) Then
                                Call UMRI_SeiteAufnehmen(dRcx, dRcY, False, BS0bld(iBld).typ.ToString, iBld2, piAnz, ptUmriss)
                            Else
                                ptUmriss(piAnz).ePx = dwl
                                ptUmriss(piAnz).ePy = dwr
                            End If
                        End If
                        Call UMRI_SeiteAufnehmen(ptDaten(piLage).ePx(piLage), ptDaten(piLage).ePy(piLage), False, "l", 0, piAnz, ptUmriss)
                    Else
                        If BS0bld(piIdx).typ <> "l" OrElse _
                            BS0bld(iBld).typ <> "l" OrElse _
                            UMRI_Blendrahmen_GehrungAnsicht_Breite(piIdx, BS0bld, BS0prs) <> UMRI_Blendrahmen_GehrungAnsicht_Breite(iBld, BS0bld, BS0prs) Then

                            If AbstandAnachB(dRcx, dRcY, dAx, dAy) < AbstandAnachB(dwl, dwr, dAx, dAy) Then
                                Call UMRI_SeiteAufnehmen(dRcx, dRcY, False, "l", 0, piAnz, ptUmriss)
                                Call UMRI_SeiteAufnehmen(ptDaten(piLage).ePx(piLage), ptDaten(piLage).ePy(piLage), False, BS0bld(iBld).typ.ToString, iBld2, piAnz, ptUmriss)
                            Else
                                Call UMRI_SeiteAufnehmen(dwl, dwr, False, "l", 0, piAnz, ptUmriss)
                            End If
                        Else
                            Call UMRI_SeiteAufnehmen(ptDaten(piLage).ePx(piLage), ptDaten(piLage).ePy(piLage), False, BS0bld(iBld).typ.ToString, iBld2, piAnz, ptUmriss)
                        End If
                    End If
                End If
            End If

            '# Bogenpunkt rücksetzen #
            If iBldx > 0 Then BSbogen(iBldx).kz = "F"
            ' Flags whichever temporary arcs were taken by UMRI_Blendrahmen_GehrungAnsicht_Bogen
            ' in this call.
            If iBld2 > 0 Then BSbogen(iBld2).kz = "F"

        End If

        csFehlerzeile = iFehlerzeile

    End Sub
    ''' <summary>
    ''' Returns a helper segment of length 100 through (peX, peY) in the member's direction. For
    ''' piLage 1 the point is the start and the far end is computed; for piLage 2 the point is the
    ''' end. Kurs "1"/"5" run along y, "3"/"7" along x, and "2"/"4" and "0"/"6" follow the slope of
    ''' the member's outer line. Any other kurs leaves the far point at the value of a new
    ''' echtkoord.
    ''' </summary>
    Public Function UMRI_Blendrahmen_GehrungAnsicht_Gerade(ByRef piLage As Short, ByRef piIdx As Short, ByRef peX As Single, ByRef peY As Single, ByRef BS0bld() As Types.Tblendrahmen) As Types.echtkoord

        Const PROCNAME As String = "UMRI_Blendrahmen_GehrungAnsicht_Gerade"

        Dim iFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = klModulID + 26

        Dim Dsteig As Single
        Dim aPtmp As New Types.echtkoord

        If piLage = 1 Then
            'Unteren Punkt aus oberem errechnen
            aPtmp.ax = peX
            aPtmp.ay = peY

            Select Case BS0bld(piIdx).kurs
                Case "1"c
                    aPtmp.ex = aPtmp.ax
                    ' Example: point (10, 20) with kurs "1" gives (10, 20) to (10, 120). piLage 2
                    ' with the same point gives (10, -80) to (10, 20).
                    aPtmp.ey = aPtmp.ay + 100
                Case "5"c
                    aPtmp.ex = aPtmp.ax
                    aPtmp.ey = aPtmp.ay - 100
                Case "3"c
                    aPtmp.ex = aPtmp.ax + 100
                    aPtmp.ey = aPtmp.ay
                Case "7"c
                    aPtmp.ex = aPtmp.ax - 100
                    aPtmp.ey = aPtmp.ay
                Case "2"c, "4"c
                    ' Slope of the outer line. Example: outer points (0, 0) and (200, 100) give
                    ' 0.5, so kurs "2" at (10, 20) yields the far point (110, 70). Kurs "0"/"6"
                    ' step 100 the other way in x.
                    Dsteig = (BS0bld(piIdx).aussen.ey - BS0bld(piIdx).aussen.ay) / (BS0bld(piIdx).aussen.ex - BS0bld(piIdx).aussen.ax)  ' entlang aussenpunkte
                    aPtmp.ex = aPtmp.ax + 100
                    aPtmp.ey = (100 * Dsteig) + aPtmp.ay
                Case "0"c, "6"c
                    Dsteig = (BS0bld(piIdx).aussen.ey - BS0bld(piIdx).aussen.ay) / (BS0bld(piIdx).aussen.ex - BS0bld(piIdx).aussen.ax)  ' entlang aussenpunkte
                    aPtmp.ex = aPtmp.ax - 100
                    aPtmp.ey = (-100 * Dsteig) + aPtmp.ay
            End Select
        Else
            'Oberen Punkt aus unterem errechnen
            aPtmp.ex = peX
            aPtmp.ey = peY

            Select Case BS0bld(piIdx).kurs
                Case "1"c
                    aPtmp.ax = aPtmp.ex
                    aPtmp.ay = aPtmp.ey - 100
                Case "5"c
                    aPtmp.ax = aPtmp.ex
                    aPtmp.ay = aPtmp.ey + 100
                Case "3"c
                    aPtmp.ax = aPtmp.ex - 100
                    aPtmp.ay = aPtmp.ey
                Case "7"c
                    aPtmp.ax = aPtmp.ex + 100
                    aPtmp.ay = aPtmp.ey
                Case "2"c, "4"c
                    Dsteig = (BS0bld(piIdx).aussen.ey - BS0bld(piIdx).aussen.ay) / (BS0bld(piIdx).aussen.ex - BS0bld(piIdx).aussen.ax)  ' entlang aussenpunkte
                    aPtmp.ax = aPtmp.ex - 100
                    aPtmp.ay = (-100 * Dsteig) + aPtmp.ey
                Case "0"c, "6"c
                    Dsteig = (BS0bld(piIdx).aussen.ey - BS0bld(piIdx).aussen.ay) / (BS0bld(piIdx).aussen.ex - BS0bld(piIdx).aussen.ax)  ' entlang aussenpunkte
                    aPtmp.ax = aPtmp.ex + 100
                    aPtmp.ay = (100 * Dsteig) + aPtmp.ey
            End Select
        End If

        csFehlerzeile = iFehlerzeile
        Return aPtmp


    End Function
    ''' <summary>
    ''' Takes a new arc slot, copies the member's arc into it and sets the radius to the distance
    ''' from the centre to (peX, peY). The result is a concentric arc through that point. Example:
    ''' centre (0, 0) and point (300, 400) give radius 500. The caller flags the slot "F" when done.
    ''' </summary>
    Public Function UMRI_Blendrahmen_GehrungAnsicht_Bogen(ByRef piIdx As Short, ByRef peX As Single, ByRef peY As Single, ByRef BS0bld() As Types.Tblendrahmen) As Short

        Const PROCNAME As String = "UMRI_Blendrahmen_GehrungAnsicht_Bogen"

        Dim iFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = klModulID + 28

        Dim piBogenIdx As Short

        piBogenIdx = BOG_zeigerholen()
        BSbogen(piBogenIdx) = BSbogen(BS0bld(piIdx).ptr).Clone
        BSbogen(piBogenIdx).radius = AbstandAnachB(peX, peY, BSbogen(piBogenIdx).mpx, BSbogen(piBogenIdx).mpy)

        UMRI_Blendrahmen_GehrungAnsicht_Bogen = piBogenIdx

        csFehlerzeile = iFehlerzeile

    End Function
    ''' <summary>
    ''' Works like UMRI_Blendrahmen_GehrungAnsicht_Gerade, but for profile piIdx in BS0prs and only
    ''' for kurs "1", "3", "2" and "4". The step of 100 is multiplied by the sign iVZ, so the
    ''' segment points along or against the profile's stored direction.
    ''' </summary>
    Public Function UMRI_Blendrahmen_GehrungAnsicht_GeradePR(ByRef piLage As Short, ByRef piEckNr As Short, ByRef psKurs As String, ByRef piIdx As Short, ByRef peX As Single, ByRef peY As Single, ByRef BS0prs() As Types.Tprs) As Types.echtkoord

        Const PROCNAME As String = "UMRI_Blendrahmen_GehrungAnsicht_GeradePR"

        Dim iFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = klModulID + 30

        Dim iVZ As Integer
        Dim dSteig As Single

        Dim pbecke As New Types.echtkoord

        ' iVZ is the sign of the profile's y extent for kurs "1", or of its x extent otherwise,
        ' when nr1 equals the corner number; the opposite sign is used otherwise. A profile with
        ' no extent on that axis gives 0 and a segment of length 0.
        If prstab(piIdx).nr1 = piEckNr Then
            If psKurs = "1" Then
                iVZ = Math.Sign(BS0prs(piIdx).koord.ey - BS0prs(piIdx).koord.ay)
            Else
                iVZ = Math.Sign(BS0prs(piIdx).koord.ex - BS0prs(piIdx).koord.ax)
            End If
        Else
            If psKurs = "1" Then
                iVZ = Math.Sign(BS0prs(piIdx).koord.ay - BS0prs(piIdx).koord.ey)
            Else
                iVZ = Math.Sign(BS0prs(piIdx).koord.ax - BS0prs(piIdx).koord.ex)
            End If
        End If

        If piLage = 1 Then
            'Unteren Punkt aus oberem errechnen
            pbecke.ax = peX
            pbecke.ay = peY

            Select Case psKurs
                Case "1"
                    pbecke.ex = pbecke.ax
                    ' Example: profile from (0, 0) to (0, 500), kurs "1", matching corner: iVZ is
                    ' 1, so the point (50, 100) gives (50, 100) to (50, 200).
                    pbecke.ey = pbecke.ay + (iVZ * 100)
                Case "3"
                    pbecke.ex = pbecke.ax + (iVZ * 100)
                    pbecke.ey = pbecke.ay
                Case "2", "4"
                    dSteig = (BS0prs(piIdx).koord.ey - BS0prs(piIdx).koord.ay) / (BS0prs(piIdx).koord.ex - BS0prs(piIdx).koord.ax)  ' entlang aussenpunkte
                    pbecke.ex = pbecke.ax + (iVZ * 100)
                    pbecke.ey = (iVZ * 100 * dSteig) + pbecke.ay
            End Select
        Else
            'Oberen Punkt aus unterem errechnen
            pbecke.ex = peX
            pbecke.ey = peY

            Select Case psKurs
                Case "1"
                    pbecke.ax = pbecke.ex
                    ' For piLage 2 the computed start also lies in the iVZ direction from the
                    ' given point, unlike the plain line helper, which steps backwards.
                    pbecke.ay = pbecke.ey + (iVZ * 100)
                Case "3"
                    pbecke.ax = pbecke.ex + (iVZ * 100)
                    pbecke.ay = pbecke.ey
                Case "2", "4"
                    dSteig = (BS0prs(piIdx).koord.ey - BS0prs(piIdx).koord.ay) / (BS0prs(piIdx).koord.ex - BS0prs(piIdx).koord.ax)  ' entlang aussenpunkte
                    pbecke.ax = pbecke.ex + (iVZ * 100)
                    pbecke.ay = (iVZ * 100 * dSteig) + pbecke.ey
            End Select
        End If


        csFehlerzeile = iFehlerzeile
        Return pbecke


    End Function
    ''' <summary>
    ''' Returns profile piPnr's line shifted sideways. The reference point dP is taken on the
    ''' member: its outer end for piLage 1 or outer start for piLage 2, or the tangent's end or
    ''' start for an arc. The side of the profile line on which dP lies, together with the profile's
    ''' kz bits 8 and 16, gives the offset. ParallelPunkt turns the offset into x/y shifts, which
    ''' are added to both endpoints.
    ''' </summary>
    Public Function UMRI_Blendrahmen_GehrungAnsicht_Pfosten(ByRef piLage As Short, ByRef piIdx As Short, ByRef psKurs As String, ByRef piPnr As Short, ByRef peX As Single, ByRef peY As Single, ByRef BS0bld() As Types.Tblendrahmen, ByRef BS0prs() As Types.Tprs) As Types.echtkoord

        Const PROCNAME As String = "UMRI_Blendrahmen_GehrungAnsicht_Pfosten"

        Dim iFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = klModulID + 32

        Dim aErgebnis As New Types.echtkoord
        Dim ttx, tty, pbreion As Single
        Dim dPx, dPy As Single
        Dim bKant As New Types.echtkoord
        Dim pnd As Short


        If piLage = 1 Then
            'Die Kanten des Prosiles einbeziehen. nur Pfostenkreuz
            If BS0bld(piIdx).typ = "l" Then
                dPx = BS0bld(piIdx).aussen.ex
                dPy = BS0bld(piIdx).aussen.ey
            Else
                pnd = 1
                Call ALLG_tangente( _
pnd, _
BS0bld(piIdx).typ, _
BSbogen(BS0bld(piIdx).ptr).mpx, BSbogen(BS0bld(piIdx).ptr).mpy, _
peX, peY, bKant)

                dPx = bKant.ex
                dPy = bKant.ey
            End If
        Else

            '* Untere seite aus oberer errechnen
            If BS0bld(piIdx).typ = "l" Then
                dPx = BS0bld(piIdx).aussen.ax
                dPy = BS0bld(piIdx).aussen.ay
            Else
                pnd = 2

                Call ALLG_tangente( _
pnd, _
BS0bld(piIdx).typ, _
BSbogen(BS0bld(piIdx).ptr).mpx, BSbogen(BS0bld(piIdx).ptr).mpy, _
peX, peY, bKant)

                dPx = bKant.ax
                dPy = bKant.ay
            End If
        End If


        ' On the -1 side, bit 8 gives the full width, bit 16 gives none, and neither bit gives
        ' half. On the other side the values are 0, minus the full width and minus half. Example:
        ' width 80 with neither bit gives 40 or -40. The bits are read from BS1prs while the width
        ' comes from BS0prs.
        If Vonrechtsoderlinks("O", 0, BS0prs(piPnr).koord.ax, BS0prs(piPnr).koord.ay, BS0prs(piPnr).koord.ex, BS0prs(piPnr).koord.ey, dPx, dPy) = -1 Then
            '#Seite ist dem Aussenpunkt anfang zugewandt#
            If (Asc_C(BS1prs(piPnr).kz) And 8) = 8 Then
                pbreion = BS0prs(piPnr).breite
            ElseIf (Asc_C(BS1prs(piPnr).kz) And 16) = 16 Then
                pbreion = 0
            Else
                pbreion = BS0prs(piPnr).breite / 2
            End If
        Else
            If (Asc_C(BS1prs(piPnr).kz) And 8) = 8 Then
                pbreion = 0
            ElseIf (Asc_C(BS1prs(piPnr).kz) And 16) = 16 Then
                pbreion = -BS0prs(piPnr).breite
            Else
                pbreion = -BS0prs(piPnr).breite / 2
            End If
        End If


        ParallelPunkt(psKurs, BS0prs(piPnr).koord, pbreion, ttx, tty, False)


        With aErgebnis
            .ax = BS0prs(piPnr).koord.ax + ttx
            .ay = BS0prs(piPnr).koord.ay + tty
            .ex = BS0prs(piPnr).koord.ex + ttx
            .ey = BS0prs(piPnr).koord.ey + tty
        End With

        csFehlerzeile = iFehlerzeile
        Return aErgebnis

    End Function
    ''' <summary>
    ''' Returns the member's width, or, for a member with kz bit 64 and snr above 1000, the width of
    ''' profile snr - 1000. Example: snr 1004 reads BS0prs(4).breite. The view-style mitre compares
    ''' these widths to decide whether two straight members need an extra corner point.
    ''' </summary>
    Public Function UMRI_Blendrahmen_GehrungAnsicht_Breite(ByVal piIdx As Short, ByRef BS0bld() As Types.Tblendrahmen, ByRef BS0prs() As Types.Tprs) As Single

        Const PROCNAME As String = "UMRI_Blendrahmen_GehrungAnsicht_Breite"

        Dim iFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = klModulID + 34

        UMRI_Blendrahmen_GehrungAnsicht_Breite = BS0bld(piIdx).breite
        If (Asc_C(BS0bld(piIdx).kz) And 64) > 0 Then
            If BS0bld(piIdx).snr > 1000 Then
                UMRI_Blendrahmen_GehrungAnsicht_Breite = BS0prs(BS0bld(piIdx).snr - 1000).breite
            End If

        End If

        csFehlerzeile = iFehlerzeile

    End Function
#End Region

End Module
