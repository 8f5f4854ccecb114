' Builds the roller-shutter areas of a window drawing in the module-wide BSroll* arrays, whose
' counts live in BSrollz(1). MBRO_Rolladenbereiche drives the work. It saves the old areas and
' attachments, clears state with MBRO_Init(0), finds top and bottom attachments, turns corner
' points into rectangular areas, records the posts crossing each area, collects and measures the
' profiles at each area side, and merges saved and master data back through
' MBRO_ZuordnungSystemdaten. Side ids share one range: below 1000 an intermediate frame, 1000 plus
' n post n, above 5000 a special frame. Failures return through piFehler and usually clear
' merkmal5 bit 4 or call MBRO_Init(1).
Imports Telbetra.Framework
Imports Telbetra.Construction.Types
Imports Telbetra.Construction.Text
Imports Telbetra.Construction.Utility

Public Module erf25d

    Private Const klModul As Int16 = 6224 'Modulnummer 
    ''' <summary>
    ''' Base for csFehlerzeile. Each routine stores this plus its own offset (41 for
    ''' MBRO_SucheRahmenteile_Fluegel) and puts the caller's value back before it returns, so the
    ''' value reflects the routine of this module that is currently running.
    ''' </summary>
    Private Const klModulID As Int32 = 6224000 'Modulnummer + 0

    '
    ' Liste der Prozeduren
    '
    ' MBRO_AuswertenGesetztePfosten		            Dg Berechnung 
    ' MBRO_BestimmeAnsObenUnten                     Dg Berechnung
    ' MBRO_BestimmeBereiche_Profile		            Dg Berechnung
    ' MBRO_BestimmeBereiche_Profile_Mass            Dg Berechnung
    ' MBRO_BestimmePfostenimUrBereich               Dg Berechnung 
    ' MBRO_BestimmeUrBereich_Sonder                 Dg Berechnung
    ' MBRO_BestimmeUrBereiche                       Dg Berechnung 
    ' MBRO_BestimmeUrBereiche_BereichHinzu          Dg Berechnung 
    ' MBRO_BestimmeUrBereiche_PruefeDurch           Dg Berechnung 
    ' MBRO_BestimmeUrBereiche_PruefeKopplung        Dg Berechnung 
    ' MBRO_BestimmeUrBereiche_UrPfPunktHinzu        Dg Berechnung
    ' MBRO_BestimmeUrBereiche_UrZwPunktHinzu        Dg Berechnung
    ' MBRO_HoleKopplungsteil                        Dg Berechnung
    ' MBRO_HolePfostenteil                          Dg Berechnung
    ' MBRO_Init                                     Dg Berechnung
    ' MBRO_LeistenAusStammdaten		                Dg Berechnung 
    ' MBRO_PfostenVonObenBisUnten                   Dg Berechnung
    ' MBRO_Rolladenbereiche		                    Dg Berechnung 
    ' MBRO_SucheBlendrahmen                         Dg Berechnung
    ' MBRO_SucheRahmenteile		                    Dg Berechnung 
    ' MBRO_SucheRahmenteile_Fluegel                 Dg Berechnung
    ' MBRO_ZuordnungMauerwerkslichtmass             Dg Berechnung
    ' MBRO_ZuordnungSystemdaten                     Dg Berechnung
    ' MBRO_ZuordnungSystemLeisten_Bld 	            Dg Berechnung
    ' MBRO_ZuordnungSystemLeisten_Pf                Dg Berechnung
    ' MBRO_Fremdanbaute_Pfosten                     Dg Berechnung
    ' MBRO_Fremdanbaute_Pfosten_VonObenBisUnten     Dg Berechnung

#Region "Rolladenbereiche"

    ' Zweck    checken, ob eindeutig gesetzte Pfosten
    '          alle anderen Pfosten, die im gleichen UrBereich stehen,
    '          werden entfernt
    Public Sub MBRO_AuswertenGesetztePfosten(ByRef BS0prs() As Tprs)

        ' Splits areas at posts whose BSrollpf entry carries sKz bit 1.
        ' MBRO_BestimmePfostenimUrBereich sets that bit for posts flagged by iz bit 16 or by
        ' prstab ident bit 8. The routine relies on BSrollpf being grouped by Ur area and sorted
        ' by x within each group, which that routine's closing sort provides. The split itself is
        ' done by MBRO_TeilenRolladenbereich. It must run after the Ur posts are known and before
        ' MBRO_BestimmeBereiche_Profile collects profiles for the areas.
        Dim ErrLine As Int32 '                               ' Fehlerbehandlung
        Dim Pfostennr1, Pfostennr2, Idx As Int16
        Dim BereichKz, BereichLage As Int16

        ErrLine = csFehlerzeile : csFehlerzeile = klModulID + 2
        '                                                    ' Start

        For Pfostennr1 = 1 To BSrollz(1).iAnzUrPf

            ' Asc_C yields the character code of sKz; only posts with bit 1 in that code split an
            ' area.
            If (Asc_C(BSrollpf(Pfostennr1).sKz) And 1) = 1 Then

                ' 0 means no earlier marked post was found in this Ur area. Otherwise Pfostennr2
                ' holds 1000 plus that post's number, the same encoding an area uses for a post
                ' side in iIdL.
                Pfostennr2 = 0

                ' Walks left through the entries before this one. Because entries are grouped by
                ' iUrNr, the first entry of another Ur area ends the scan.
                For Idx = Pfostennr1 - 1 To 1 Step -1

                    If BSrollpf(Idx).iUrNr <> BSrollpf(Pfostennr1).iUrNr Then Exit For

                    If BSrollpf(Idx).iUrNr = BSrollpf(Pfostennr1).iUrNr And
                       (Asc_C(BSrollpf(Idx).sKz) And 1) = 1 Then

                        ' Example: if post 7 is the nearest marked post to the left in the same Ur
                        ' area, Pfostennr2 becomes 1007. The split below then targets the area
                        ' whose left side is post 7, the piece created when post 7 was split.
                        Pfostennr2 = 1000 + BSrollpf(Idx).iPfNr : Exit For
                    End If
                Next Idx
                For Idx = 1 To BSrollz(1).iAnzBer

                    ' And binds tighter than Or, so the bracket reads "Pfostennr2 = 0 Or
                    ' (Pfostennr2 > 0 And iIdL = Pfostennr2)". With no earlier marked post, the
                    ' first non-"F" area of the Ur area is split; otherwise the area that starts
                    ' at that earlier post is split.
                    If BSrollber(Idx).sKz <> "F" And
                       BSrollpf(Pfostennr1).iUrNr = BSrollber(Idx).iUrNr AndAlso
                       (Pfostennr2 = 0 Or
                        Pfostennr2 > 0 And BSrollber(Idx).iIdL = Pfostennr2) Then
                        ' Pfosten aufteilen

                        With BSrollpf(Pfostennr1)
                            MBRO_TeilenRolladenbereich(Idx, .iPfNr, BereichKz, BereichLage, BS0prs)
                        End With
                        ' At most one area is split per marked post.
                        Exit For
                    End If
                Next Idx
            End If
        Next Pfostennr1

        csFehlerzeile = ErrLine
        '                                                    ' Ende

    End Sub

    ' Zweck    Ermitteln der Ansaetze oben/unten
    Public Sub MBRO_BestimmeAnsObenUnten(ByRef BS0z As Tzaehler, ByRef BS0zwbld() As Tzwblendrahmen, ByRef piFehler As Int16)

        ' Lists candidate top attachments in BSrollansO and bottom ones in BSrollansU, storing the
        ' BS0zwbld index of each in iZwNr. The counts are appended to, so MBRO_Init must have
        ' reset them first, as MBRO_Rolladenbereiche does. More than one top candidate makes
        ' piFehler -1, and the caller answers that by switching the calculation off. Any number of
        ' bottom candidates is accepted.
        Dim ErrLine As Int32 '                               ' Fehlerbehandlung
        Dim Obenzaehler, Unterzaehler, Idx As Int16

        ErrLine = csFehlerzeile : csFehlerzeile = klModulID + 4
        '                                                    ' Start

        piFehler = 0

        ' Round-arch case (merkmal7 bit 8): no frames are examined. One top and one bottom
        ' attachment are created with the pseudo ids 5002 and 5004, the same ids
        ' MBRO_BestimmeUrBereich_Sonder gives its single area as iIdO and iIdU.
        If Asc_C(CSaftmerk.merkmal7) And 8 Then
            ' rundbogen
            BSrollz(1).iAnzAnsO = 1
            ' Entries are 1-based; index 0 of these arrays stays unused.
            ReDim Preserve BSrollansO(BSrollz(1).iAnzAnsO)
            Call Initialize(BSrollansO)
            BSrollansO(BSrollz(1).iAnzAnsO).iZwNr = 5002

            BSrollz(1).iAnzAnsU = 1
            ReDim Preserve BSrollansU(BSrollz(1).iAnzAnsU)
            Call Initialize(BSrollansU)
            BSrollansU(BSrollz(1).iAnzAnsU).iZwNr = 5004
            '                                               ' Ende
            csFehlerzeile = ErrLine
            ' Returns with piFehler 0, so the round-arch case never reports an ambiguous top
            ' attachment.
            Exit Sub
        End If

        '                                                    ' Zwischenrahmen
        For Idx = 1 To BS0z.zwbld

            ' Binary InStr looks up the concatenated typ and kurs, e.g. "l3", among the pairs l3,
            ' a3, i3, l2 and l4. The match is case-sensitive.
            If InStr("l3a3i3l2l4",
                     BS0zwbld(Idx).typ & BS0zwbld(Idx).kurs, vbBinaryCompare) > 0 Then

                ' moeglicher Ansatz oben
                BSrollz(1).iAnzAnsO = BSrollz(1).iAnzAnsO + 1

                ' The array grows by one slot per candidate, so the new entry sits at the new
                ' count.
                ReDim Preserve BSrollansO(BSrollz(1).iAnzAnsO)
                Call Initialize(BSrollansO)

                BSrollansO(BSrollz(1).iAnzAnsO).iZwNr = Idx
            End If

            ' Only the exact pair "l7" is a bottom candidate. It is not in the top list, so a
            ' frame counts at most once.
            If BS0zwbld(Idx).typ & BS0zwbld(Idx).kurs = "l7" Then

                ' moeglicher Ansatz unten
                BSrollz(1).iAnzAnsU = BSrollz(1).iAnzAnsU + 1

                ReDim Preserve BSrollansU(BSrollz(1).iAnzAnsU)
                Call Initialize(BSrollansU)

                BSrollansU(BSrollz(1).iAnzAnsU).iZwNr = Idx
            End If
        Next Idx

        '                                                    ' pruefen ob klar ist
        If BSrollz(1).iAnzAnsO > 1 Then piFehler = -1

        csFehlerzeile = ErrLine
        '                                                    ' Ende

    End Sub

    ' Zweck    Anlegen Bereich mit Profilen
    ' piBereichNr          =0 Bereich neu anlegen
    '                      >0 existieren Bereich erstmal loeschen
    '                         pruefen, ob er nach jeweils nach oben
    '--------------------------------------------------------------------------------
    Public Sub MBRO_BestimmeBereiche_Profile(ByRef piBereichNr As Int16,
                                             ByRef BS0z As Tzaehler,
                                             ByRef BS0zwbld() As Tzwblendrahmen,
                                             ByRef BS0bld() As Tblendrahmen,
                                             ByRef BS0aufdf() As Int16,
                                             ByRef BS0aufd() As Taufdopplung,
                                             ByRef BS0prs() As Tprs,
                                             ByRef BS0iverb() As Tiverbindung,
                                             ByRef BS0zkverb() As Tzkverbindung,
                                             ByRef BS0kz As Tkpzaehler,
                                             ByRef BS0koppueb() As Tkopplungueberblick,
                                             ByRef BS0koppteil() As Tkopplungteil,
                                             ByRef BS0koppkoord() As Tkopplungkoordinaten,
                                             ByRef BS0pfueb() As Tkopplungueberblick,
                                             ByRef BS0pfteil() As Tkopplungteil,
                                             ByRef BS0pfdat() As Tkopplungkoordinaten,
                                             ByRef piFehler As Int16)

        ' Works in two passes over the chosen areas. The first pass fills BSrollprof through
        ' MBRO_SucheRahmenteile with the profiles on each area side. The second pass turns them
        ' into eRahmenBreite and ePx through MBRO_BestimmeBereiche_Profile_Mass, which reads the
        ' profiles the first pass stored, so the passes cannot be merged or swapped.
        Dim ErrLine As Int32 '                               ' Fehlerbehandlung
        Dim BereichA, BereichB, BereichK As Int16
        Dim BereichIdx, IdIdx As Int16
        Dim Lage As Int16

        ErrLine = csFehlerzeile : csFehlerzeile = klModulID + 6
        '                                                    ' Start

        '                                                    ' Bereiche durchlaufen, nacheinander links/rechts
        If piBereichNr = 0 Then
            ' piBereichNr 0 covers areas 1 to iAnzBer; a positive value covers only that one area.
            BereichA = 1
            BereichB = BSrollz(1).iAnzBer
        Else
            BereichA = piBereichNr
            BereichB = piBereichNr
        End If

        '                                                    ' zu jedem UrBereich zeigt Rahen-IdNr auf UrBereich
        '                                                    ' zu jedem Idnummer stehen Zeiger auf Pfostenprofile
        For BereichK = BereichA To BereichB

            ' Skips areas marked "F" and areas whose sKz has bit 2 set. New areas start with
            ' Chr(1), so they pass unless bit 2 is set later.
            If BSrollber(BereichK).sKz <> "F" And
               (Asc_C(BSrollber(BereichK).sKz) And 2) = 0 Then

                ' Lage 32 handles the left side (iIdL) and 128 the right side (iIdR), as
                ' MBRO_SucheRahmenteile maps them. The left side is searched for each area that
                ' passes the test above.
                Lage = 32 : MBRO_SucheRahmenteile(BereichK, Lage, BS0z, BS0zwbld, BS0bld, BS0aufdf, BS0aufd, BS0prs,
                                                  BS0iverb, BS0zkverb, BS0kz, BS0koppueb, BS0koppteil, BS0koppkoord,
                                                 BS0pfueb, BS0pfteil, BS0pfdat)
                ' The right side is collected only on a full run, and only when iIdR is not a post
                ' id in 1000..5000. Profiles for a post side are therefore gathered only while
                ' that post is some area's left side.
                If piBereichNr = 0 And (BSrollber(BereichK).iIdR < 1000 Or
                   BSrollber(BereichK).iIdR > 5000) Then

                    Lage = 128 : MBRO_SucheRahmenteile(BereichK, Lage, BS0z, BS0zwbld, BS0bld, BS0aufdf, BS0aufd, BS0prs,
                                                       BS0iverb, BS0zkverb, BS0kz, BS0koppueb, BS0koppteil, BS0koppkoord,
                                                       BS0pfueb, BS0pfteil, BS0pfdat)
                End If

            End If

        Next BereichK

        '                                                    ' jetzt feste Massparameter
        For BereichK = BereichA To BereichB

            ' The measure pass tests only for "F", so it also runs for areas with sKz bit 2.
            If BSrollber(BereichK).sKz <> "F" Then

                Lage = 32 : MBRO_BestimmeBereiche_Profile_Mass(Lage, BereichK, BS0prs, piFehler)
                Lage = 128 : MBRO_BestimmeBereiche_Profile_Mass(Lage, BereichK, BS0prs, piFehler)
                ' A positive piFehler, such as 100 for a missing profile pair, stops measuring
                ' further areas; the caller then switches the calculation off.
                If piFehler > 0 Then Exit For

            End If

        Next BereichK

        csFehlerzeile = ErrLine
        '                                                    ' Ende

    End Sub

    ' Zweck    Istmasse der Rahmensteile eintragen
    Public Sub MBRO_BestimmeBereiche_Profile_Mass(ByRef piLage As Int16,
                                                  ByRef piIdxBer As Int16,
                                                  ByRef BS0prs() As Tprs,
                                                  ByRef piFehler As Int16)
        ' Writes eRahmenBreite and ePx for one side of one area: index 1 for the left side (Lage
        ' 32, iIdL), index 2 for the right side (Lage 128, iIdR). MBRO_HoleIndizesProfile and
        ' MBRO_WerteProfileAus supply two BSrollprof indices and a Relation value for that side
        ' id. The formula then depends on whether the side is a frame, a post with kz bit 4, or
        ' another post.
        Dim ErrLine As Int32 '                               ' Fehlerbehandlung
        Dim PfIdx1, PfIdx2, IdR As Int16

        Dim PfostenIdx As Int16
        Dim PfBreite As Single
        Dim IdL, Relation, BereichsLage As Int16
        Dim PfProfilPtr() As Int16

        Dim Stulptrenner As Boolean
        Dim Zwr As Int16


        ErrLine = csFehlerzeile : csFehlerzeile = klModulID + 8
        '                                                    ' Start

        If piLage = 32 Then

            IdL = BSrollber(piIdxBer).iIdL
            BereichsLage = 1

        Else

            IdL = BSrollber(piIdxBer).iIdR
            BereichsLage = 2

        End If

        '                                                    ' Rahmensteile
        Relation = 0
        ' Relation and PfProfilPtr are reset before the lookup; entries 1 and 2 are read
        ' afterwards.
        ReDim PfProfilPtr(1)
        MBRO_HoleIndizesProfile(IdL, Relation, PfProfilPtr)
        MBRO_WerteProfileAus(IdL, piLage, Relation, PfProfilPtr, False)

        PfIdx1 = PfProfilPtr(1) : PfIdx2 = PfProfilPtr(2)

        ' Without both profiles nothing is written and piFehler becomes 100, which stops the
        ' measuring loop in MBRO_BestimmeBereiche_Profile.
        If PfIdx1 = 0 Or PfIdx2 = 0 Then
            piFehler = 100

            csFehlerzeile = ErrLine
            Exit Sub
        End If
        '                                                    ' von System abhaengige Parameter

        If IdL < 1000 Or IdL > 5000 Then

            ' Frame or special-frame side: the width spans from ePx(1) of the first profile to
            ' ePx(2) of the second, e.g. 10 and 78 give 68.
            With BSrollber(piIdxBer)

                .eRahmenBreite(BereichsLage) = BSrollprof(PfIdx2).ePx(2) - BSrollprof(PfIdx1).ePx(1)
                '                                           ' 19.11.2013
                If piLage = 32 Then
                    ' With the profiles of the example above, the left side stores ePx 10 and the
                    ' right side 78.
                    .ePx(BereichsLage) = BSrollprof(PfIdx1).ePx(BereichsLage)
                Else
                    .ePx(BereichsLage) = BSrollprof(PfIdx2).ePx(BereichsLage)
                End If
            End With

        Else
            ' Nutstein, Pfostenlage
            PfostenIdx = IdL - 1000
            ' Post side: IdL minus 1000 is the post index in BS0prs. kz bit 4 selects the variants
            ' below; otherwise the post is centred.
            If (Asc_C(BS0prs(PfostenIdx).kz) And 4) = 4 Then

                ' ALLG_PruefeBockVersetzt decides the branch used when Relation is not 1.
                Stulptrenner = ALLG_PruefeBockVersetzt(PfostenIdx)

                ' Relation 1 uses half of the first profile's own width, with ePx at its middle;
                ' e.g. ePx 100..140 gives width 20 and ePx 120.
                If Relation = 1 Then

                    With BSrollber(piIdxBer)
                        .eRahmenBreite(BereichsLage) = (BSrollprof(PfIdx1).ePx(2) - BSrollprof(PfIdx1).ePx(1)) / 2
                        .ePx(BereichsLage) = BSrollprof(PfIdx1).ePx(1) + .eRahmenBreite(BereichsLage)
                    End With
                ElseIf Stulptrenner Then

                    ' Uses the full width of one profile. The left side takes the second profile
                    ' and its ePx(1); the right side takes the first profile and its ePx(2).
                    ' Example: profiles 100..130 and 130..160 give width 30 at 130 for both sides.
                    With BSrollber(piIdxBer)

                        If piLage = 32 Then
                            .eRahmenBreite(BereichsLage) = BSrollprof(PfIdx2).ePx(2) - BSrollprof(PfIdx2).ePx(1)
                            .ePx(BereichsLage) = BSrollprof(PfIdx2).ePx(1)
                        Else
                            .eRahmenBreite(BereichsLage) = BSrollprof(PfIdx1).ePx(2) - BSrollprof(PfIdx1).ePx(1)
                            .ePx(BereichsLage) = BSrollprof(PfIdx1).ePx(2)
                        End If
                    End With
                Else
                    ' If MBRO_SitzBeiKopplungMittig holds, the side is centred on the span of both
                    ' profiles: 100 and 160 give width 30 and ePx 130.
                    If MBRO_SitzBeiKopplungMittig(IdL, BS0prs) Then

                        With BSrollber(piIdxBer)

                            .eRahmenBreite(BereichsLage) = (BSrollprof(PfIdx2).ePx(2) - BSrollprof(PfIdx1).ePx(1)) / 2
                            .ePx(BereichsLage) = BSrollprof(PfIdx1).ePx(1) + .eRahmenBreite(BereichsLage)
                        End With

                    ElseIf SRSsys(CSaftmerk.iPtrRolladensystem).sSitzFuehrKp = "3" Then

                        ' A system whose sSitzFuehrKp is "3" uses the same one-profile rule as the
                        ' Stulptrenner branch above.
                        With BSrollber(piIdxBer)

                            If piLage = 32 Then

                                .eRahmenBreite(BereichsLage) = BSrollprof(PfIdx2).ePx(2) - BSrollprof(PfIdx2).ePx(1)
                                .ePx(BereichsLage) = BSrollprof(PfIdx2).ePx(1)
                            Else
                                .eRahmenBreite(BereichsLage) = BSrollprof(PfIdx1).ePx(2) - BSrollprof(PfIdx1).ePx(1)
                                .ePx(BereichsLage) = BSrollprof(PfIdx1).ePx(2)
                            End If
                        End With
                    Else

                        ' Otherwise the centred rule applies as well.
                        With BSrollber(piIdxBer)
                            .eRahmenBreite(BereichsLage) = (BSrollprof(PfIdx2).ePx(2) - BSrollprof(PfIdx1).ePx(1)) / 2
                            .ePx(BereichsLage) = BSrollprof(PfIdx1).ePx(1) + .eRahmenBreite(BereichsLage)
                        End With
                    End If
                End If
                '-------------------------------------------------------------------------------
            Else
                ' full mull, normal

                With BSrollber(piIdxBer)
                    ' Posts without kz bit 4 are centred the same way, on half the span of both
                    ' profiles.
                    .eRahmenBreite(BereichsLage) = (BSrollprof(PfIdx2).ePx(2) - BSrollprof(PfIdx1).ePx(1)) / 2
                    .ePx(BereichsLage) = BSrollprof(PfIdx1).ePx(1) + .eRahmenBreite(BereichsLage)
                End With
            End If
        End If

        csFehlerzeile = ErrLine
        '                                                    ' Ende

    End Sub

    ' Zweck    Pruefen, welche Pfosten im Urbereich stehen
    '--------------------------------------------------------------------------------
    Public Sub MBRO_BestimmePfostenimUrBereich(ByRef BS0z As Tzaehler, ByRef BS0prs() As Tprs)

        ' Builds BSrollpf, one entry per post that lies inside a non-"F" area and, alone or with
        ' collinear posts, reaches from the area's bottom side to its top side. PfostenSperre
        ' first excludes posts by kz bits, by slope and by the kz bit 32 rules. It then records
        ' posts already taken, including those MBRO_PfostenVonObenBisUnten chains in. Entries
        ' receive sKz bits from the post's flags and are finally ordered by x within each Ur area.
        Dim ErrLine As Int32 '                               ' Fehlerbehandlung
        Dim BereichK, PfostenK As Int16
        Dim PfostenY As Single

        Dim PfostenSperre() As Boolean
        Dim AndereFolie As Boolean

        Dim KzVgl As Int16

        Dim swLage As Char

        ErrLine = csFehlerzeile : csFehlerzeile = klModulID + 10
        '                                                    ' Start

        ReDim PfostenSperre(0 To BS0z.PRS)

        ' Exclusion mask: 65 (bits 1 and 64) for a round arch, otherwise 91 (bits 1, 2, 8, 16 and
        ' 64). A post with any of these kz bits is excluded.
        If Asc_C(CSaftmerk.merkmal7) And 8 Then
            KzVgl = 65
        Else
            KzVgl = 91
        End If

        For PfostenK = 1 To BS0z.PRS

            ' A nonzero result of And counts as True in this If.
            If Asc_C(BS0prs(PfostenK).kz) And KzVgl Then
                PfostenSperre(PfostenK) = True
                '                                           ' nur gerade Pfosten beruecksichtigen
            ElseIf BS0prs(PfostenK).koord.ax <> BS0prs(PfostenK).koord.ex And
                   BS0prs(PfostenK).koord.ay <> BS0prs(PfostenK).koord.ey Then

                ' A post whose ends differ in both x and y is sloped and excluded; horizontal and
                ' vertical posts stay candidates.
                PfostenSperre(PfostenK) = True
            End If

            If PfostenSperre(PfostenK) = False Then

                ' Posts with kz bit 32 are excluded when prstab kode is 4, or when either end
                ' pointer lies above 1000, in the post id range.
                If Asc_C(BS0prs(PfostenK).kz) And 32 Then
                    '                                       ' alle Pfosten der Tlibe sperren
                    '                                       ' auch am oberen / unteren Rand, sonst krasse Eingabe im Nutmass
                    If prstab(PfostenK).kode = 4 Then
                        PfostenSperre(PfostenK) = True
                        '                                   ' ... aber eins frei, wenn Ansatz danach
                    ElseIf BS0prs(PfostenK).aptr > 1000 Or
                           BS0prs(PfostenK).eptr > 1000 Then
                        PfostenSperre(PfostenK) = True
                    End If
                End If

            End If

        Next PfostenK

        ' Membership test: the post's ax must lie strictly between the area's tBld.ax and tBld.ex,
        ' and the mean of its ay and ey strictly between tBld.ay and tBld.ey. Example: area
        ' 0..1000 by 0..1500 and a post at x 500 from y 200 to 900 gives midpoint 550, so it
        ' qualifies.
        For BereichK = 1 To BSrollz(1).iAnzBer

            If BSrollber(BereichK).sKz <> "F" Then

                For PfostenK = 1 To BS0z.PRS

                    If PfostenSperre(PfostenK) = False Then

                        If BSrollber(BereichK).tBld.ax < BS0prs(PfostenK).koord.ax And
                           BS0prs(PfostenK).koord.ax < BSrollber(BereichK).tBld.ex Then

                            PfostenY = (BS0prs(PfostenK).koord.ay + BS0prs(PfostenK).koord.ey) / 2

                            If BSrollber(BereichK).tBld.ay < PfostenY And
                               PfostenY < BSrollber(BereichK).tBld.ey Then

                                ' Marked before the chain search so the search cannot reuse the
                                ' start post. The mark stays even when the search fails, so the
                                ' post is not tried in later areas.
                                PfostenSperre(PfostenK) = True
                                '                           ' dann sehen wir mal weiter
                                If MBRO_PfostenVonObenBisUnten(BereichK, PfostenK, PfostenSperre, BS0z, BS0prs) = True Then

                                    ' An entry is added only when the post chain reaches both the
                                    ' area's bottom and top side.
                                    BSrollz(1).iAnzUrPf = BSrollz(1).iAnzUrPf + 1

                                    ReDim Preserve BSrollpf(BSrollz(1).iAnzUrPf)
                                    Call Initialize(BSrollpf)

                                    ' pruefen, ob Blickrichtung
                                    AndereFolie = False
                                    ' sKz bit 1 comes from iz bit 16 (set by
                                    ' MBRO_Fremdanbaute_Pfosten) when a foreign roller shutter is
                                    ' active, and otherwise from prstab ident bit 8.
                                    ' MBRO_AuswertenGesetztePfosten splits areas at posts with
                                    ' this bit.
                                    If gtFremdRol.bAktiv Then
                                        If Asc_C(BS0prs(PfostenK).iz) And 16 Then
                                            AndereFolie = True
                                        End If
                                    ElseIf (Asc_C(prstab(PfostenK).ident) And 8) = 8 Then
                                        AndereFolie = True
                                    End If

                                    If AndereFolie Then
                                        ALLG_SetzeBit(BSrollpf(BSrollz(1).iAnzUrPf).sKz, 1, 1)
                                    End If
                                    ' pruefen, ob Luftungselegent
                                    If (Asc_C(prstab(PfostenK).ident) And 2) = 2 Then
                                        ' prstab ident bit 2 becomes sKz bit 128.
                                        ALLG_SetzeBit(BSrollpf(BSrollz(1).iAnzUrPf).sKz, 128, 1)
                                    End If

                                    ' iPfNr indexes BS0prs; iUrNr indexes BSrollber.
                                    BSrollpf(BSrollz(1).iAnzUrPf).iPfNr = PfostenK
                                    BSrollpf(BSrollz(1).iAnzUrPf).iUrNr = BereichK

                                End If

                            End If

                        End If

                    End If

                Next PfostenK

            End If

        Next BereichK

        ' Entries were appended area by area, so they are already grouped by iUrNr. Swapping only
        ' inside a group orders each group by ascending ax while the groups keep their places.
        ' BereichK and PfostenK are reused here as BSrollpf indices.
        For BereichK = 1 To BSrollz(1).iAnzUrPf - 1

            For PfostenK = BereichK + 1 To BSrollz(1).iAnzUrPf

                ' nach Pfostennr von links nach rechts sortieren

                If BSrollpf(PfostenK).iUrNr = BSrollpf(BereichK).iUrNr Then

                    If BS0prs(BSrollpf(PfostenK).iPfNr).koord.ax < BS0prs(BSrollpf(BereichK).iPfNr).koord.ax Then

                        Call Swap(BSrollpf(BereichK), BSrollpf(PfostenK))

                    End If

                End If

            Next PfostenK

        Next BereichK

        csFehlerzeile = ErrLine
        '                                                    ' Ende

    End Sub

    ''' <summary>
    ''' Creates the single area of the round-arch case. Its sides use ids 5001 to 5004.
    ''' MBRO_SucheRahmenteile turns a side id above 5000 back into a BSrollsonder index by
    ''' subtracting 5000, so 5001 reads BSrollsonder(1) and 5003 reads BSrollsonder(3). The count is
    ''' set to 1, so MBRO_Init must have cleared the arrays first.
    ''' </summary>
    Public Sub MBRO_BestimmeUrBereich_Sonder()

        Dim ErrLine As Int32 '                               ' Fehlerbehandlung

        ErrLine = csFehlerzeile : csFehlerzeile = klModulID + 12
        '                                                    ' Start

        BSrollz(1).iAnzBer = 1

        ReDim Preserve BSrollber(BSrollz(1).iAnzBer)
        Call Initialize(BSrollber)

        ' Chr(1) sets sKz bit 1 only, the same start value MBRO_BestimmeUrBereiche_BereichHinzu
        ' uses, so the area is neither "F" nor skipped by the bit 2 test.
        BSrollber(BSrollz(1).iAnzBer).sKz = StringTools.Chr(1)
        BSrollber(BSrollz(1).iAnzBer).iUrNr = BSrollz(1).iAnzBer

        BSrollber(BSrollz(1).iAnzBer).iIdL = 5001
        BSrollber(BSrollz(1).iAnzBer).iIdO = 5002
        BSrollber(BSrollz(1).iAnzBer).iIdR = 5003
        BSrollber(BSrollz(1).iAnzBer).iIdU = 5004

        ' tBld takes ax and ey from element 1, ex from the ax of element 3, and ay from element 4,
        ' all from aussen.
        BSrollber(BSrollz(1).iAnzBer).tBld.ax = BSrollsonder(1).aussen.ax
        BSrollber(BSrollz(1).iAnzBer).tBld.ey = BSrollsonder(1).aussen.ey
        BSrollber(BSrollz(1).iAnzBer).tBld.ex = BSrollsonder(3).aussen.ax
        BSrollber(BSrollz(1).iAnzBer).tBld.ay = BSrollsonder(4).aussen.ay

        ' tAufd uses the same elements, read from aufdp.
        BSrollber(BSrollz(1).iAnzBer).tAufd.ax = BSrollsonder(1).aufdp.ax
        BSrollber(BSrollz(1).iAnzBer).tAufd.ey = BSrollsonder(1).aufdp.ey
        BSrollber(BSrollz(1).iAnzBer).tAufd.ex = BSrollsonder(3).aufdp.ax
        BSrollber(BSrollz(1).iAnzBer).tAufd.ay = BSrollsonder(4).aufdp.ay

        csFehlerzeile = ErrLine
        '                                                    ' Ende

    End Sub

    ' Zweck    Zeichnung durchsehen und Eckpunkte herausfischen,
    '          die in Ansaetzen liegen
    Public Sub MBRO_BestimmeUrBereiche(ByRef pbHolz As Boolean,
                                       ByRef BS0z As Tzaehler,
                                       ByRef BS0zwbld() As Tzwblendrahmen,
                                       ByRef BS0prs() As Tprs,
                                       ByRef BS0kz As Tkpzaehler,
                                       ByRef BS0koppueb() As Tkopplungueberblick,
                                       ByRef piFehler As Int16)

        ' Finds the areas of a general drawing in three steps. First, corner points are gathered
        ' into ptUrPunkt: one per intermediate frame from MBRO_BestimmeUrBereiche_UrZwPunktHinzu,
        ' and two per qualifying post end from MBRO_BestimmeUrBereiche_UrPfPunktHinzu, after
        ' MBRO_BestimmeUrBereiche_PruefeDurch has checked and registered the post chain. Second,
        ' the points are sorted by y descending and x ascending. Third, a chaining loop links four
        ' points with iLage 1 to 4 that share sides into one rectangle, which
        ' MBRO_BestimmeUrBereiche_BereichHinzu appends.
        Dim ErrLine As Int32 '                              ' Fehlerbehandlung
        Dim EckenA, EckenB, EckenK As Int16
        Dim ZwNrA, ZwNrB As Int16
        Dim IdNr, EndeIdx, EndeIdxZ, IdSperre As Int16
        Dim IdIdx1, IdIdx2, IdxIdnr As Int16
        Dim AuszugIdx As Int16

        Dim Schleife As Boolean
        Dim iOffsetSeite As Int16

        Dim Idx1, Idx2, BereichIdx, Idxsortierung As Int16

        Dim ImAnsatz As Boolean

        Dim FehlerCode As Int16
        Dim Aufdop As Int16
        Dim BereichBreite, PfostenBreite As Single
        Dim FBreite, FHoehe As Single

        Dim EckenIdx As Int16

        '                                                    ' Start
        ErrLine = csFehlerzeile : csFehlerzeile = klModulID + 14

        ' Zur Abhandlung der Ansaetze
        ' Welche Eckpunkte werden berührt?       LageImEck = 1, 2, 3, 4

        ' einem UrBereich zugeordete Seiten
        Dim UrBereiche(2) As UrBereichSeite
        ' UrBereiche(1) and (2) hold the two sides meeting at the frame's corner. Their sLage and
        ' iNr come from eckentab, which is indexed here by the frame number.
        Call Initialize(UrBereiche)
        Dim swLage As String = String.Empty
        '                                                    ' Temporaerer Ansatzbereich
        Dim ptUrPunkt(1) As UrBereichPunkt
        Call Initialize(ptUrPunkt)

        ' EndeIdx counts the points in ptUrPunkt; the helpers grow the array through ReDim
        ' Preserve and raise the count.
        piFehler = 0 : EndeIdx = 0

        '                                                    ' Zwischenrahmen
        For ZwNrA = 1 To BS0z.zwbld

            ' Pruefen, ob Seiten an Ansaetzen beteiligt sind

            For IdNr = 1 To 2

                UrBereiche(IdNr).sLage = eckentab(ZwNrA).zutr(IdNr).vb
                UrBereiche(IdNr).iNr = eckentab(ZwNrA).zutr(IdNr).nr
                '                                            ' Universalbogen
                If (Asc_C(BS0zwbld(UrBereiche(IdNr).iNr).kz) And 16) = 16 Then
                    ' For a frame with kz bit 16, the side id is replaced by 1000 plus the post
                    ' that BSidbp links to the frame, so it is treated as a post side from here
                    ' on.
                    For BereichIdx = 1 To BSiz.idbp

                        If BSidbp(BereichIdx).bldnr = UrBereiche(IdNr).iNr Then
                            UrBereiche(IdNr).iNr = 1000 + BSidbp(BereichIdx).pnr : Exit For
                        End If

                    Next BereichIdx
                End If
            Next IdNr
            '                                                'Eine der Seiten suchen; die erste nehmen, fuer die eine koperatives Fachtrennung gefunden wird
            For IdNr = 1 To 2

                ' The first side that is still a frame id (below 1000) decides which frame, and
                ' which end ("A" or the other), the point is taken from.
                If UrBereiche(IdNr).iNr < 1000 Then

                    ZwNrB = UrBereiche(IdNr).iNr
                    swLage = UrBereiche(IdNr).sLage
                    Exit For
                End If

            Next IdNr

            MBRO_BestimmeUrBereiche_UrZwPunktHinzu(ZwNrB, swLage, EndeIdx, ptUrPunkt, UrBereiche, BS0zwbld)

        Next ZwNrA
        '                                                   ' Pfosten, wo ein Eckpunkt anhängt
        For IdNr = 1 To BSiz.idpe

            ' Only posts whose prstab kode is odd are examined for corner points.
            If prstab(BSidpe(IdNr).pnr).kode Mod 2 = 1 Then

                ' bei Mittelpfosten schauen ob Kopplung
                If (Asc_C(BS0prs(BSidpe(IdNr).pnr).kz) And 4) = 4 And pbHolz Then
                    ' When pbHolz is set (wood or wood-aluminium in the caller), posts with kz bit
                    ' 4 get a coupling check. A negative result leaves at once, and the caller
                    ' then resets the module through MBRO_Init(1).
                    MBRO_BestimmeUrBereiche_PruefeKopplung(BSidpe(IdNr).pnr, BS0prs, BS0kz, BS0koppueb, piFehler)
                    If piFehler < 0 Then
                        '                                    ' Ende
                        csFehlerzeile = ErrLine : Exit Sub
                    End If
                End If

                ' When ALLG_PruefeBockVersetzt returns True, both ends are checked and registered
                ' even without type "P", but no corner points are added for them.
                ImAnsatz = ALLG_PruefeBockVersetzt(BSidpe(IdNr).pnr)

                ' Pfosten, wo ein Eckpunkt anhängt
                If BSidpe(IdNr).typ1 = "P" Or
                   ImAnsatz Then

                    ' Seite 1
                    FehlerCode = BSidpe(IdNr).enr1
                    ' FehlerCode carries the corner number of end 1 in.
                    ' MBRO_BestimmeUrBereiche_PruefeDurch replaces it with the last corner reached
                    ' along the collinear post chain, which is where the points are then placed.
                    MBRO_BestimmeUrBereiche_PruefeDurch("A", BSidpe(IdNr).pnr, FehlerCode, BS0prs, piFehler)

                    If piFehler < 0 Then

                        ' A failed chain check switches the calculation off by clearing merkmal5
                        ' bit 4, the switch MBRO_Rolladenbereiche tests before doing anything.
                        ALLG_SetzeBit(CSaftmerk.merkmal5, 4, 0)
                        '                                    ' Ende
                        csFehlerzeile = ErrLine : Exit Sub
                    ElseIf ImAnsatz = False Then
                        ' Adds two points for end "A", with iLage 3 and 4.
                        MBRO_BestimmeUrBereiche_UrPfPunktHinzu("A", BSidpe(IdNr).pnr, FehlerCode, EndeIdx, ptUrPunkt, BS0zwbld, BS0prs)
                    End If
                End If
                ' nur wenn auf Pfosten ein Punkt
                If BSidpe(IdNr).typ2 = "P" Or
                   ImAnsatz Then
                    ' Seite 2
                    FehlerCode = BSidpe(IdNr).enr2
                    ' End "E" follows the prstab nr2 corners instead of nr1.
                    MBRO_BestimmeUrBereiche_PruefeDurch("E", BSidpe(IdNr).pnr, FehlerCode, BS0prs, piFehler)

                    If piFehler < 0 Then

                        ALLG_SetzeBit(CSaftmerk.merkmal5, 4, 0)
                        '                                    ' Ende
                        csFehlerzeile = ErrLine : Exit Sub
                    ElseIf ImAnsatz = False Then
                        ' Adds two points for end "E", with iLage 1 and 2.
                        MBRO_BestimmeUrBereiche_UrPfPunktHinzu("E", BSidpe(IdNr).pnr, FehlerCode, EndeIdx, ptUrPunkt, BS0zwbld, BS0prs)
                    End If

                End If

            End If

        Next IdNr
        '                                                   ' sortieren nach oben nach unten
        For EckenIdx = 1 To EndeIdx - 1

            ' Exchange sort: a later point moves up when its ePy is larger, or when ePy is equal
            ' and its ePx smaller. Example: (0,0), (500,1500), (0,1500) become (0,1500),
            ' (500,1500), (0,0).
            For BereichIdx = EckenIdx + 1 To EndeIdx

                If ptUrPunkt(BereichIdx).ePy > ptUrPunkt(EckenIdx).ePy Then

                    Call Swap(ptUrPunkt(BereichIdx), ptUrPunkt(EckenIdx))
                    '                                       ' bei gleicher Hoehe von links nach rechts sortieren
                ElseIf ptUrPunkt(BereichIdx).ePy = ptUrPunkt(EckenIdx).ePy Then

                    If ptUrPunkt(BereichIdx).ePx < ptUrPunkt(EckenIdx).ePx Then

                        Call Swap(ptUrPunkt(BereichIdx), ptUrPunkt(EckenIdx))
                    End If
                End If

            Next BereichIdx
        Next EckenIdx
        '                                                   ' jetzt Urbereichs-Koordinaten aufbauen
        ' Aufteilung nach Suchtabelle
        Idx1 = 1 : Idx2 = 1 : ZwNrA = 0
        ' Chaining state: Idx1 is the corner position sought (1 to 4); Idx2 is the iSeite slot
        ' that must equal ZwNrA, the side carried over from the previous point (0 means any);
        ' EckenA, EckenB and EckenK give the scan range and direction. BereichBreite and
        ' PfostenBreite are reused to hold the x and y of the last accepted point.
        EckenA = 1 : EckenB = EndeIdx : EckenK = 1
        ' ParadoxNr(1) to (4) receive the ptUrPunkt indices of the current rectangle.
        Dim ParadoxNr(4) As Int16

        Do

            ' Schleife is set when a pass accepts a point, and a pass that accepts none ends the
            ' loop. Points already taken for an unfinished rectangle stay used without producing
            ' an area.
            Schleife = False
            AuszugIdx = Idx1
            '                                               ' Liste der Eckpunkte suchen
            For BereichIdx = EckenA To EckenB Step EckenK

                ' Bedingung für Durchlauf
                ' ist Punkt noch nicht verbraucht     und
                ' < Suchlage                      und
                '       eine ZwNr oder ein Eckpunkt != ZwNr
                ' oder jeweils die erste der Suchlage,
                '    in die die beiden Punkte eines Zwischenrahmen zum Dimensionblock tragen
                ' ergebend Punkt

                If ptUrPunkt(BereichIdx).bSperre = False AndAlso
                   ptUrPunkt(BereichIdx).iLage = Idx1 AndAlso
                   (ZwNrA = 0 Or ZwNrA > 0 And ptUrPunkt(BereichIdx).iSeite(Idx2) = ZwNrA) AndAlso
                   (Idx1 = 1 Or Idx1 > 1 And (ptUrPunkt(BereichIdx).ePx <> BereichBreite Or ptUrPunkt(BereichIdx).ePy <> PfostenBreite)) Then

                    ' Reached for the first unused point with iLage equal to Idx1 that shares the
                    ' carried side and, after the first corner, does not sit at the previous
                    ' point's coordinates.
                    Schleife = True
                    ParadoxNr(Idx1) = BereichIdx
                    BereichBreite = ptUrPunkt(BereichIdx).ePx
                    PfostenBreite = ptUrPunkt(BereichIdx).ePy

                    '                                       ' Punkt verbrauchen
                    ptUrPunkt(BereichIdx).bSperre = True

                    ' The fourth corner completes the rectangle.
                    ' MBRO_BestimmeUrBereiche_BereichHinzu reads only corners 1 and 3.
                    If Idx1 = 4 Then

                        MBRO_BestimmeUrBereiche_BereichHinzu(ParadoxNr, ptUrPunkt, piFehler, BS0zwbld)

                        If piFehler < 0 Then

                            ALLG_SetzeBit(CSaftmerk.merkmal5, 4, 0)
                            '                                   ' Ende
                            csFehlerzeile = ErrLine : Exit Sub
                        End If
                    End If

                    ' Idx2 toggles between 1 and 2. Corner 1 passes its iSeite(2), which becomes
                    ' iIdO, to corner 2. Corner 2 passes its iSeite(1) to corner 3, whose
                    ' iSeite(1) becomes iIdR. Corner 3 passes its iSeite(2), which becomes iIdU,
                    ' to corner 4. After four toggles Idx2 is 1 again.
                    Idx1 = Idx1 + 1
                    Idx2 = 3 - Idx2
                    ZwNrA = ptUrPunkt(BereichIdx).iSeite(Idx2)
                    ' The next corner is searched after the accepted point in sort order.
                    EckenA = BereichIdx + 1

                    If Idx1 > 4 Then
                        ' After a full rectangle, the search starts again at the first point, with
                        ' any side allowed.
                        Idx1 = 1 : EckenA = 1 : ZwNrA = 0
                    End If

                    If Idx1 = 4 Then

                        ' The fourth corner is searched backwards, from the point before the third
                        ' down to the first.
                        EckenB = 1 : EckenK = -1 : EckenA = BereichIdx - 1
                    Else
                        EckenB = EndeIdx : EckenK = 1
                    End If

                    Exit For

                End If

            Next BereichIdx

            If Idx1 = AuszugIdx And Schleife = True Then

                ' Fehlermeldung
                piFehler = 240
                ALLG_SetzeBit(CSaftmerk.merkmal5, 4, 0)
                '                                           ' Ende
                csFehlerzeile = ErrLine : Exit Sub
            End If
        Loop While Schleife

        ' No two areas may share a left side id or a right side id; e.g. two areas with iIdL 1005
        ' give piFehler -1.
        For BereichIdx = 1 To BSrollz(1).iAnzBer - 1

            For IdNr = BereichIdx + 1 To BSrollz(1).iAnzBer

                If BSrollber(BereichIdx).iIdL = BSrollber(IdNr).iIdL Or
                   BSrollber(BereichIdx).iIdR = BSrollber(IdNr).iIdR Then

                    piFehler = -1

                    ALLG_SetzeBit(CSaftmerk.merkmal5, 4, 0)
                    '                                       ' Ende
                    csFehlerzeile = ErrLine : Exit Sub
                End If
            Next IdNr

        Next BereichIdx
        '                                                   ' Verbreiterungsmaß des UrBereichs eintragen
        For BereichIdx = 1 To BSrollz(1).iAnzBer

            ' The area's bottom side id indexes bldraster. The first vbldrutab entry, or any entry
            ' with kennung "U", whose koord1 and koord2 equal that raster's ex and ax supplies
            ' eMassVerm.
            IdNr = BSrollber(BereichIdx).iIdU

            For AuszugIdx = 1 To CSanzu

                If (AuszugIdx = 1 Or vbldrutab(AuszugIdx).kennung = "U") And
                   vbldrutab(AuszugIdx).koord1 = bldraster(IdNr).ex And
                   vbldrutab(AuszugIdx).koord2 = bldraster(IdNr).ax Then

                    BSrollber(BereichIdx).eMassVerm = vbldrutab(AuszugIdx).wert

                    ' Unless CSaftmerk.bldr is 1, eMassEinstand(2) and (1) are read as numbers
                    ' from the vlutab inputs of the previous and the next raster position.
                    If CSaftmerk.bldr <> 1 Then
                        '                                   ' Bezeichnung aus Tabelle
                        EndeIdxZ = Vorgaengerbldraster(IdNr)
                        BSrollber(BereichIdx).eMassEinstand(2) = StringTools.Val(vlutab(EndeIdxZ).eingabe)

                        EndeIdxZ = Nachfolgerbldraster(IdNr)
                        BSrollber(BereichIdx).eMassEinstand(1) = StringTools.Val(vlutab(EndeIdxZ).eingabe)
                        '                                   ' wie heute, bis Eingabetool VL fertig
                    End If

                    Exit For
                End If
            Next AuszugIdx
        Next BereichIdx

        ' Finding no area at all also counts as a failure.
        If BSrollz(1).iAnzBer = 0 Then

            ALLG_SetzeBit(CSaftmerk.merkmal5, 4, 0)
            piFehler = -1
        End If
        '                                                   ' Ende
        csFehlerzeile = ErrLine
    End Sub

    ' Zweck    Punkt fuer Urbereich hinzufügen
    Public Sub MBRO_BestimmeUrBereiche_BereichHinzu(ByRef piMerkPunkt() As Int16,
                                                    ByRef ptUrPunkt() As UrBereichPunkt,
                                                    ByRef piFehler As Int16,
                                                    ByRef BS0zwbld() As Tzwblendrahmen)

        ' Appends one area from the four chained corners. Corner 1 gives iIdL, iIdO, tBld.ax and
        ' tBld.ey; corner 3 gives iIdR, iIdU, tBld.ex and tBld.ay. A post id above 1000 as the top
        ' or bottom side rejects the rectangle with piFehler -1; the entry has been counted by
        ' then, and the caller aborts the whole search. tAufd then starts as a copy of tBld and is
        ' widened using the doubling data of the adjoining frames.
        Dim ErrLine As Int32 '                               ' Fehlerbehandlung
        Dim Obenzaehler, Unterzaehler As Int16
        Dim Eckenkode As Int16

        ErrLine = csFehlerzeile : csFehlerzeile = klModulID + 16
        '                                                    ' Start

        BSrollz(1).iAnzBer = BSrollz(1).iAnzBer + 1

        ReDim Preserve BSrollber(BSrollz(1).iAnzBer)
        Call Initialize(BSrollber)
        ' The new area is not "F", has sKz bit 1 set, and carries its own index in iUrNr.
        BSrollber(BSrollz(1).iAnzBer).sKz = StringTools.Chr(1)
        BSrollber(BSrollz(1).iAnzBer).iUrNr = BSrollz(1).iAnzBer
        BSrollber(BSrollz(1).iAnzBer).iIdL = ptUrPunkt(piMerkPunkt(1)).iSeite(1)
        BSrollber(BSrollz(1).iAnzBer).iIdO = ptUrPunkt(piMerkPunkt(1)).iSeite(2)

        If BSrollber(BSrollz(1).iAnzBer).iIdO > 1000 Then
            '                                               ' Nutsteg oben kann kein Bereich bilden
            piFehler = -1

            '                                               ' Ende
            csFehlerzeile = ErrLine : Exit Sub
        End If

        BSrollber(BSrollz(1).iAnzBer).iIdR = ptUrPunkt(piMerkPunkt(3)).iSeite(1)
        BSrollber(BSrollz(1).iAnzBer).iIdU = ptUrPunkt(piMerkPunkt(3)).iSeite(2)

        If BSrollber(BSrollz(1).iAnzBer).iIdU > 1000 Then
            '                                               ' Nutsteg unten kann kein Bereich bilden
            piFehler = -1

            '                                               ' Ende
            csFehlerzeile = ErrLine : Exit Sub
        End If

        BSrollber(BSrollz(1).iAnzBer).tBld.ax = ptUrPunkt(piMerkPunkt(1)).ePx
        BSrollber(BSrollz(1).iAnzBer).tBld.ey = ptUrPunkt(piMerkPunkt(1)).ePy

        BSrollber(BSrollz(1).iAnzBer).tBld.ex = ptUrPunkt(piMerkPunkt(3)).ePx
        BSrollber(BSrollz(1).iAnzBer).tBld.ay = ptUrPunkt(piMerkPunkt(3)).ePy

        ' Clone makes tAufd an independent copy, so widening it leaves tBld unchanged.
        BSrollber(BSrollz(1).iAnzBer).tAufd = BSrollber(BSrollz(1).iAnzBer).tBld.Clone

        Eckenkode = BSrollber(BSrollz(1).iAnzBer).iIdO

        ' The top frame's kurs chooses the top edge: "2" takes aufdp.ey, "4" takes aufdp.ay, and
        ' any other kurs adds aufdbr to ey.
        If BS0zwbld(Eckenkode).kurs = "2" Then
            BSrollber(BSrollz(1).iAnzBer).tAufd.ey = BS0zwbld(Eckenkode).aufdp.ey
        ElseIf BS0zwbld(Eckenkode).kurs = "4" Then
            BSrollber(BSrollz(1).iAnzBer).tAufd.ey = BS0zwbld(Eckenkode).aufdp.ay
        Else
            BSrollber(BSrollz(1).iAnzBer).tAufd.ey = BSrollber(BSrollz(1).iAnzBer).tAufd.ey +
                                                     BS0zwbld(BSrollber(BSrollz(1).iAnzBer).iIdO).aufdbr
        End If

        ' Example: ay 100 and a bottom frame aufdbr of 20 give tAufd.ay 80.
        BSrollber(BSrollz(1).iAnzBer).tAufd.ay = BSrollber(BSrollz(1).iAnzBer).tAufd.ay -
                                                 BS0zwbld(BSrollber(BSrollz(1).iAnzBer).iIdU).aufdbr

        ' Left and right are widened only for frame sides; a post side keeps the tBld value.
        ' Example: ax 0 and aufdbr 15 give -15; ex is increased the same way on the right.
        If BSrollber(BSrollz(1).iAnzBer).iIdL < 1000 Then
            BSrollber(BSrollz(1).iAnzBer).tAufd.ax = BSrollber(BSrollz(1).iAnzBer).tAufd.ax -
                                                     BS0zwbld(BSrollber(BSrollz(1).iAnzBer).iIdL).aufdbr
        End If

        If BSrollber(BSrollz(1).iAnzBer).iIdR < 1000 Then
            BSrollber(BSrollz(1).iAnzBer).tAufd.ex = BSrollber(BSrollz(1).iAnzBer).tAufd.ex +
                                                     BS0zwbld(BSrollber(BSrollz(1).iAnzBer).iIdR).aufdbr
        End If
        '                                                   ' Ende
        csFehlerzeile = ErrLine
    End Sub

    ' pruefen, ob Merkmal-Pfosten Kopplungsseite
    Public Sub MBRO_BestimmeUrBereiche_PruefeDurch(ByRef psLage As String,
                                                   ByRef piPfNr As Int16,
                                                   ByRef piEckNr As Int16,
                                                   ByRef BS0prs() As Tprs,
                                                   ByRef piFehler As Int16)

        ' Follows post piPfNr through shared corners to further posts of kode 1 or 5 on the same
        ' x. Each next corner comes from prstab nr1 for side "A" and from nr2 otherwise. The walk
        ' ends at a corner whose first assignment has kenn "B". A chain that mixes posts with and
        ' without kz bit 4 is rejected. Each chain post is registered in BSrollid under the side
        ' id 1000 plus piPfNr, which MBRO_SucheRahmenteile scans, and the last corner reached is
        ' returned in piEckNr.
        Dim ErrLine As Int32 '                               ' Fehlerbehandlung
        Dim Pfosten1, Pfosten2, Eckpunkt1, Eckpunkt2, HaeufigkeitP As Int16
        Dim StulpTrennerBetroffen, StulpTrennerGeschlossen, AbbruchGrund As Boolean

        ErrLine = csFehlerzeile : csFehlerzeile = klModulID + 18

        Dim Haeufigkeit As Int16
        Dim PfostenStulpIdx(1) As Int16

        ' wenn Eckpunkt auf Mittelpfosten liegt, nachsehen, ob weiterer Eckpunkt
        Eckpunkt1 = piEckNr
        Pfosten1 = piPfNr

        ' The chain starts with the post itself.
        Haeufigkeit = 1
        PfostenStulpIdx(1) = piPfNr
        '                                                   ' Seite durchlaufen
        Do

            ' The walk ends as soon as the current corner's first assignment has kenn "B".
            If eckentab(Eckpunkt1).zutr(1).kenn = "B" Then

                '                                           ' Stulptrenner gefunden, weiter schauen
                Exit Do
            End If

            AbbruchGrund = False

            ' Looks for another post among the corner's assignments; only kode 1 or 5 on the
            ' starting post's ax continues the chain.
            For HaeufigkeitP = 1 To eckentab(Eckpunkt1).anz

                If (eckentab(Eckpunkt1).zutr(HaeufigkeitP).kenn = "P") And
                   eckentab(Eckpunkt1).zutr(HaeufigkeitP).nr <> Pfosten1 Then

                    ' Eckpunkt2 holds a post number here, not a corner.
                    Eckpunkt2 = eckentab(Eckpunkt1).zutr(HaeufigkeitP).nr
                    '                                       ' bin ich Pfosten oder Bock
                    '                                       ' und ist es der Pfosten oben auf der Achse ?
                    If (prstab(Eckpunkt2).kode = 1 Or prstab(Eckpunkt2).kode = 5) And
                       BS0prs(Eckpunkt2).koord.ax = BS0prs(piPfNr).koord.ax Then
                        ' weitersuchen
                        Pfosten1 = Eckpunkt2
                        ' The next corner lies at the same end of the newly found post.
                        If psLage = "A" Then
                            Eckpunkt1 = prstab(Pfosten1).nr1
                        Else
                            Eckpunkt1 = prstab(Pfosten1).nr2
                        End If

                        Haeufigkeit = Haeufigkeit + 1
                        ReDim Preserve PfostenStulpIdx(Haeufigkeit)
                        PfostenStulpIdx(Haeufigkeit) = Eckpunkt2
                        AbbruchGrund = True

                        Exit For ' next Eckpunkt1
                    End If

                End If

            Next HaeufigkeitP

            ' A corner that neither ends the walk nor leads to a further post leaves with piFehler
            ' -1.
            If AbbruchGrund = False Then

                piFehler = -1 ' nicht geschlossener Eckpunkt
                '                                           ' Ende
                csFehlerzeile = ErrLine : Exit Sub
            End If

        Loop
        '                                                   ' was mit Stulptrenner?
        StulpTrennerGeschlossen = False : StulpTrennerBetroffen = False

        ' Example: a chain of post 4 with kz bit 4 and post 9 without it sets both flags and is
        ' rejected.
        For HaeufigkeitP = 1 To Haeufigkeit

            If Asc_C(BS0prs(PfostenStulpIdx(HaeufigkeitP)).kz) And 4 Then
                StulpTrennerBetroffen = True
            Else
                StulpTrennerGeschlossen = True
            End If
        Next HaeufigkeitP

        If StulpTrennerGeschlossen And StulpTrennerBetroffen Then

            piFehler = -1
            '                                               ' Ende
            csFehlerzeile = ErrLine : Exit Sub
        End If

        ' Appends the whole chain at the end of BSrollid in one block.
        BSrollz(1).iAnzId = BSrollz(1).iAnzId + Haeufigkeit

        ReDim Preserve BSrollid(BSrollz(1).iAnzId)
        Call Initialize(BSrollid)

        For HaeufigkeitP = 1 To Haeufigkeit

            BSrollid(BSrollz(1).iAnzId - Haeufigkeit + HaeufigkeitP).iIdLR = 1000 + piPfNr

            BSrollid(BSrollz(1).iAnzId - Haeufigkeit + HaeufigkeitP).iPfNr = PfostenStulpIdx(HaeufigkeitP)

        Next HaeufigkeitP

        ' piEckNr is ByRef, so the caller's variable now holds the final corner.
        piEckNr = Eckpunkt1

        '                                                   ' Ende
        csFehlerzeile = ErrLine
    End Sub

    ' Zweck    Kopplungspruefung, wo Pfosten mit Rolladen stoert
    Public Sub MBRO_BestimmeUrBereiche_PruefeKopplung(ByRef piPnr As Int16,
                                                      ByRef BS0prs() As Tprs,
                                                      ByRef BS0kz As Tkpzaehler,
                                                      ByRef BS0koppueb() As Tkopplungueberblick,
                                                      ByRef piFehler As Int16)

        ' Sets piFehler -1 when the coupling overview entry for post piPnr has exactly two parts
        ' and either kz bit 8 is set while the coupling system's stk(2).qptr is 0, or kz bit 16 is
        ' set while stk(1).qptr is 0; otherwise piFehler stays 0. And binds tighter than Or in
        ' that condition. Only the first overview entry for the post is examined.
        Dim ErrLine As Int32 '                              ' Fehlerbehandlung
        Dim BereichKopIdx As Int16

        ErrLine = csFehlerzeile : csFehlerzeile = klModulID + 20
        '                                                    ' Start

        piFehler = 0

        '                                                    ' kann sein, dass Rolladenbereich
        For BereichKopIdx = 1 To BS0kz.kpu
            '                                               ' zwischen zwei Bloecke gequetscht
            If BS0koppueb(BereichKopIdx).pnr = piPnr Then
                '                                           ' ist, Fehler!
                If BS0koppueb(BereichKopIdx).anzt = 2 AndAlso
                   ((Asc_C(BS0prs(piPnr).kz) And 8) = 8 And SSHevsys(BS0koppueb(BereichKopIdx).sptr).stk(2).qptr = 0 _
                    Or
                    (Asc_C(BS0prs(piPnr).kz) And 16) = 16 And SSHevsys(BS0koppueb(BereichKopIdx).sptr).stk(1).qptr = 0) Then
                    '                                       ' keine Staerke, verdeckt links bzw. rechts

                    piFehler = -1
                End If
                '                                           ' Ende
                Exit For
            End If
        Next BereichKopIdx

        '                                                    ' Ende
        csFehlerzeile = ErrLine
    End Sub

    ' Zweck    Eckpunkt
    '          Seite p zu A
    Public Sub MBRO_BestimmeUrBereiche_UrPfPunktHinzu(ByRef psLage As String,
                                                      ByRef piPnr As Int16,
                                                      ByRef piEnr As Int16,
                                                      ByRef piAnzUrP As Int16,
                                                      ByRef ptUrPunkt() As UrBereichPunkt,
                                                      ByRef BS0zwbld() As Tzwblendrahmen,
                                                      ByRef BS0prs() As Tprs)

        ' Adds two equal points for one end of a post. x is the post's ax and y the aussen.ay of
        ' the frame listed first at corner piEnr; iSeite(1) is the post id 1000 plus piPnr and
        ' iSeite(2) that frame. End "A" yields iLage 3 and 4, end "E" yields 1 and 2. In the
        ' chaining loop, corner 1 hands its iSeite(1) to the area as iIdL, and corner 2 hands it
        ' on to corner 3, which supplies iIdR. The "E" pair therefore lets the post be the left
        ' side of one area and the right side of another.
        Dim ErrLine As Int32 '                               ' Fehlerbehandlung
        Dim Punktlage As Int16
        Dim IndexZw As Int16

        ErrLine = csFehlerzeile : csFehlerzeile = klModulID + 22

        ' "A" offsets the positions by 2; any other value is handled as "E".
        If psLage = "A" Then
            Punktlage = 2
        Else ' "E"
            Punktlage = 0
        End If
        '                                                   ' Punkt zum Ansatz
        piAnzUrP = piAnzUrP + 2
        ReDim Preserve ptUrPunkt(piAnzUrP)
        Call Initialize(ptUrPunkt)

        ptUrPunkt(piAnzUrP - 1).ePx = BS0prs(piPnr).koord.ax
        IndexZw = eckentab(piEnr).zutr(1).nr

        ptUrPunkt(piAnzUrP - 1).ePy = BS0zwbld(IndexZw).aussen.ay
        ptUrPunkt(piAnzUrP - 1).iSeite(1) = 1000 + piPnr
        ptUrPunkt(piAnzUrP - 1).iSeite(2) = IndexZw

        ptUrPunkt(piAnzUrP - 1).iLage = 1 + Punktlage

        ' Clone keeps the second point independent; only its iLage differs.
        ptUrPunkt(piAnzUrP) = ptUrPunkt(piAnzUrP - 1).Clone

        ptUrPunkt(piAnzUrP).iLage = 2 + Punktlage
        '                                                   ' Ende
        csFehlerzeile = ErrLine
    End Sub

    ' Zweck    Eckpunkte der Zwischenrahmen
    Public Sub MBRO_BestimmeUrBereiche_UrZwPunktHinzu(ByRef piZwNr As Int16,
                                                      ByRef psLage As String,
                                                      ByRef piAnzUrP As Int16,
                                                      ByRef ptUrPunkt() As UrBereichPunkt,
                                                      ByRef ptSeite() As UrBereichSeite,
                                                      ByRef BS0zwbld() As Tzwblendrahmen)

        ' Adds one corner point for one end of a frame. Start "A" uses aussen.ax and ay; the other
        ' end uses aussen.ex and a y chosen by frame shape. kurs decides the chain position and
        ' whether the two sides are stored as given or swapped. At the start: 1 gives position 4
        ' swapped, 2 to 4 give 1, 5 gives 2 swapped, 7 gives 3. At the end: 1 gives 1, 2 to 4 give
        ' 2 swapped, 5 gives 3, 7 gives 4 swapped. Other kurs values set no iLage.
        Dim ErrLine As Int32 '                               ' Fehlerbehandlung
        Dim Bogen1BldX As Single
        Dim Bogen2BldX As Single
        Dim Bld1Universal As Boolean
        Dim Bld2Universal As Boolean

        ErrLine = csFehlerzeile : csFehlerzeile = klModulID + 24
        '                                                    ' Start

        piAnzUrP = piAnzUrP + 1

        ReDim Preserve ptUrPunkt(piAnzUrP)
        Call Initialize(ptUrPunkt)

        If psLage = "A" Then

            ptUrPunkt(piAnzUrP).ePx = BS0zwbld(piZwNr).aussen.ax
            ptUrPunkt(piAnzUrP).ePy = BS0zwbld(piZwNr).aussen.ay

            Select Case BS0zwbld(piZwNr).kurs

                Case "1"

                    ptUrPunkt(piAnzUrP).iLage = 4
                    ptUrPunkt(piAnzUrP).iSeite(1) = ptSeite(2).iNr
                    ptUrPunkt(piAnzUrP).iSeite(2) = ptSeite(1).iNr

                Case "2", "3", "4"

                    ptUrPunkt(piAnzUrP).iLage = 1
                    ptUrPunkt(piAnzUrP).iSeite(1) = ptSeite(1).iNr
                    ptUrPunkt(piAnzUrP).iSeite(2) = ptSeite(2).iNr

                Case "5"

                    ptUrPunkt(piAnzUrP).iLage = 2
                    ptUrPunkt(piAnzUrP).iSeite(1) = ptSeite(2).iNr
                    ptUrPunkt(piAnzUrP).iSeite(2) = ptSeite(1).iNr

                Case "7"

                    ptUrPunkt(piAnzUrP).iLage = 3
                    ptUrPunkt(piAnzUrP).iSeite(1) = ptSeite(1).iNr
                    ptUrPunkt(piAnzUrP).iSeite(2) = ptSeite(2).iNr

            End Select

        Else ' Endpunkt

            Bld1Universal = False
            Bld2Universal = False

            ' The adjoining side is inspected only when it is a frame id. An "i3" or "l2" shape
            ' there changes the y of an "l1" frame's end below.
            If ptSeite(2).iNr < 1000 Then

                If BS0zwbld(ptSeite(2).iNr).typ & BS0zwbld(ptSeite(2).iNr).kurs = "i3" Then

                    Bld1Universal = True
                ElseIf BS0zwbld(ptSeite(2).iNr).typ & BS0zwbld(ptSeite(2).iNr).kurs = "l2" Then

                    Bld2Universal = True
                End If
            End If

            ptUrPunkt(piAnzUrP).ePx = BS0zwbld(piZwNr).aussen.ex

            If BS0zwbld(piZwNr).typ & BS0zwbld(piZwNr).kurs = "i3" Then

                ' Example: an "i3" end uses mpy plus radius of its BSbogen entry, so mpy 800 and
                ' radius 300 give 1100.
                ptUrPunkt(piAnzUrP).ePy = BSbogen(BS0zwbld(piZwNr).ptr).mpy + BSbogen(BS0zwbld(piZwNr).ptr).radius
            ElseIf BS0zwbld(piZwNr).typ & BS0zwbld(piZwNr).kurs = "l4" Then

                ptUrPunkt(piAnzUrP).ePy = BS0zwbld(piZwNr).aussen.ay
            ElseIf BS0zwbld(piZwNr).typ & BS0zwbld(piZwNr).kurs = "l1" And Bld1Universal Then

                '                                           ' Bogies mit Radius 0 dazwischen
                ptUrPunkt(piAnzUrP).ePy = BSbogen(BS0zwbld(ptSeite(2).iNr).ptr).mpy + BSbogen(BS0zwbld(ptSeite(2).iNr).ptr).radius
            ElseIf BS0zwbld(piZwNr).typ & BS0zwbld(piZwNr).kurs = "l1" And Bld2Universal Then

                ptUrPunkt(piAnzUrP).ePy = BS0zwbld(ptSeite(2).iNr).aussen.ey
            Else

                ' Frames matching none of the shape cases use aussen.ey.
                ptUrPunkt(piAnzUrP).ePy = BS0zwbld(piZwNr).aussen.ey
            End If

            Select Case BS0zwbld(piZwNr).kurs

                Case "1"

                    ptUrPunkt(piAnzUrP).iLage = 1
                    ptUrPunkt(piAnzUrP).iSeite(1) = ptSeite(1).iNr
                    ptUrPunkt(piAnzUrP).iSeite(2) = ptSeite(2).iNr

                Case "2", "3", "4"

                    ptUrPunkt(piAnzUrP).iLage = 2
                    ptUrPunkt(piAnzUrP).iSeite(1) = ptSeite(2).iNr
                    ptUrPunkt(piAnzUrP).iSeite(2) = ptSeite(1).iNr

                Case "5"

                    ptUrPunkt(piAnzUrP).iLage = 3
                    ptUrPunkt(piAnzUrP).iSeite(1) = ptSeite(1).iNr
                    ptUrPunkt(piAnzUrP).iSeite(2) = ptSeite(2).iNr

                Case "7"

                    ptUrPunkt(piAnzUrP).iLage = 4
                    ptUrPunkt(piAnzUrP).iSeite(1) = ptSeite(2).iNr
                    ptUrPunkt(piAnzUrP).iSeite(2) = ptSeite(1).iNr

            End Select
        End If
        '                                                   ' Ende
        csFehlerzeile = ErrLine
    End Sub

    ' Zweck    Istmasse der Rahmensteile eintragen
    Public Sub MBRO_HoleKopplungsteil(ByRef piIdx As Int16,
                                      ByRef piAnz As Int16,
                                      ByRef ptProfile() As TROLLprofile,
                                      ByRef BS0koppteil() As Tkopplungteil,
                                      ByRef BS0koppkoord() As Tkopplungkoordinaten)
        ' Appends one profile for coupling part piIdx, with id 3000 plus piIdx and edges from the
        ' lkoord.ax and rkoord.ax of its coordinate record. piAnz is the caller's running count
        ' (ZwischenIdx) and is raised by one.
        Dim ErrLine As Int32 '                               ' Fehlerbehandlung

        ErrLine = csFehlerzeile : csFehlerzeile = klModulID + 26

        piAnz = piAnz + 1

        ReDim Preserve ptProfile(piAnz)
        Call Initialize(ptProfile)

        ptProfile(piAnz).iIdx = piIdx + 3000
        ptProfile(piAnz).ePx(1) = BS0koppkoord(BS0koppteil(piIdx).kptr).lkoord.ax
        ptProfile(piAnz).ePx(2) = BS0koppkoord(BS0koppteil(piIdx).kptr).rkoord.ax

        csFehlerzeile = ErrLine
    End Sub

    ' Zweck    Istmasse der Pfosten eintragen
    Public Sub MBRO_HolePfostenteil(ByRef piPnr As Int16,
                                    ByRef piAnz As Int16,
                                    ByRef ptProfile() As TROLLprofile,
                                    ByRef BS0z As Tzaehler,
                                    ByRef BS0pfueb() As Tkopplungueberblick,
                                    ByRef BS0pfteil() As Tkopplungteil,
                                    ByRef BS0pfdat() As Tkopplungkoordinaten)

        ' Appends one profile per part of the split post piPnr, found through the first BS0pfueb
        ' entry for that post. Parts tptr to tptr plus anzt minus 1 get ids 4000 plus their index;
        ' the first part is marked with sKz bit 2 and the last with bit 4. Example: tptr 5 and
        ' anzt 3 add ids 4005 to 4007. With a single part only bit 2 is set, because the ElseIf is
        ' not reached.
        Dim ErrLine As Int32 '                               ' Fehlerbehandlung
        Dim iZahl As Int16
        Dim PfualfIdx As Int16

        ErrLine = csFehlerzeile : csFehlerzeile = klModulID + 28

        For iZahl = 1 To BS0z.pfu
            If BS0pfueb(iZahl).pnr = piPnr Then
                PfualfIdx = iZahl : Exit For
            End If
        Next iZahl

        For iZahl = BS0pfueb(PfualfIdx).tptr To (BS0pfueb(PfualfIdx).tptr + BS0pfueb(PfualfIdx).anzt - 1)

            piAnz = piAnz + 1

            ReDim Preserve ptProfile(piAnz)
            Call Initialize(ptProfile)

            ptProfile(piAnz).iIdx = iZahl + 4000
            ptProfile(piAnz).ePx(1) = BS0pfdat(BS0pfteil(iZahl).kptr).lkoord.ax
            ptProfile(piAnz).ePx(2) = BS0pfdat(BS0pfteil(iZahl).kptr).rkoord.ax

            If iZahl = BS0pfueb(PfualfIdx).tptr Then
                ' oberstes Profil des Pfostens
                ALLG_SetzeBit(ptProfile(piAnz).sKz, 2, 1)

            ElseIf iZahl = (BS0pfueb(PfualfIdx).tptr + BS0pfueb(PfualfIdx).anzt - 1) Then
                ' unterstes Profil des Pfostens
                ALLG_SetzeBit(ptProfile(piAnz).sKz, 4, 1)
            End If

        Next iZahl
        '                                                ' Ende
        csFehlerzeile = ErrLine
    End Sub

    ''' <summary>
    ''' Resets the area, post, attachment, profile and id counters, and sizes their arrays to
    ''' indices 0 and 1, before a rebuild. piWas 1 also clears BSrollsonst and its count.
    ''' MBRO_Rolladenbereiche passes 0 before rebuilding and 1 when it gives up.
    ''' </summary>
    Public Sub MBRO_Init(ByRef piWas As Int16)

        Const Arraygro As Int16 = 1
        Dim ErrLine As Int32 '                               ' Fehlerbehandlung

        ErrLine = csFehlerzeile : csFehlerzeile = klModulID + 30

        BSrollz(1).iAnzBer = 0
        BSrollz(1).iAnzUrPf = 0
        BSrollz(1).iAnzAnsU = 0
        BSrollz(1).iAnzAnsO = 0
        BSrollz(1).iAnzProf = 0
        BSrollz(1).iAnzId = 0

        ReDim BSrollber(Arraygro)
        Call Initialize(BSrollber)
        ReDim BSrollpf(Arraygro)
        Call Initialize(BSrollpf)
        ReDim BSrollansU(Arraygro)
        Call Initialize(BSrollansU)
        ReDim BSrollansO(Arraygro)
        Call Initialize(BSrollansO)
        ReDim BSrollprof(Arraygro)
        Call Initialize(BSrollprof)
        ReDim BSrollid(Arraygro)
        Call Initialize(BSrollid)


        If piWas = 1 Then

            BSrollz(1).iAnzSonst = 0
            ReDim BSrollsonst(Arraygro)
            Call Initialize(BSrollsonst)

        End If

        csFehlerzeile = ErrLine
    End Sub

    ' Zweck    Anlegen Leisten des gesetzten Pfostens
    '          in der Datei Sonstiges
    Public Sub MBRO_LeistenAusStammdaten(ByRef piWas As Int16,
                                         ByRef piPtr1 As Int16,
                                         ByRef piPtr2 As Int16,
                                         ByRef piId As Int16)
        ' For category piWas and side id piId, writes the Sonstiges entry for side 32 from piPtr1
        ' and for side 128 from piPtr2, or deletes it when the pointer is 0 or less. After a
        ' pointer is written, a delivery type is written with the True flag: categories 1 and 2
        ' use iLieferArt(6), category 6 uses iLieferArt(5), and others get none. This is the same
        ' assignment MBRO_ZuordnungSystemLeisten_Bld makes.
        Dim ErrLine As Int32 '                              ' Fehlerbehandlung
        Dim LiefArt As Int16

        ErrLine = csFehlerzeile : csFehlerzeile = klModulID + 32

        '                                                   ' Kuenstliche lieferart fuer Leisten
        Select Case piWas
            Case 1, 2
                LiefArt = CSaftmerk.iLieferArt(6)
            Case 6
                LiefArt = CSaftmerk.iLieferArt(5)
            Case Else
                ' -1 marks "no delivery type" and suppresses the second update.
                LiefArt = -1
        End Select

        '                                                   ' Fuerungsleisten
        If piPtr1 > 0 Then
            MBRO_Sonstiges_Update(piWas, 32, piId, piPtr1, False)
            If LiefArt >= 0 Then
                MBRO_Sonstiges_Update(piWas, 32, piId, LiefArt, True)
            End If
        Else
            MBRO_Sonstiges_Loeschen(piWas, 32, piId)
        End If
        '                                                   ' Fuerungsleisten
        If piPtr2 > 0 Then

            MBRO_Sonstiges_Update(piWas, 128, piId, piPtr2, False)
            If LiefArt >= 0 Then
                MBRO_Sonstiges_Update(piWas, 128, piId, LiefArt, True)
            End If
        Else

            MBRO_Sonstiges_Loeschen(piWas, 128, piId)
        End If
        csFehlerzeile = ErrLine
    End Sub

    ' Zweck    Pfosten suchen
    '          der den Ur-Bereich teilt
    Public Function MBRO_PfostenVonObenBisUnten(ByRef piIdxBer As Int16,
                                                ByRef piPfNr As Int16,
                                                ByRef pbSperre() As Boolean,
                                                ByRef BS0z As Tzaehler,
                                                ByRef BS0prs() As Tprs) As Boolean

        ' Decides whether post piPfNr, together with collinear posts, spans area piIdxBer. It
        ' first follows aptr links to posts whose eptr matches, until an aptr equals the area's
        ' iIdU. It then follows eptr links until an eptr equals iIdO. In the round-arch case any
        ' pointer below 1000 also ends a walk. Both walks must succeed, and the chain may not mix
        ' posts with and without kz bit 4. On success the chain is registered in BSrollid under
        ' 1000 plus piPfNr.
        Dim ErrLine As Int32 '                              ' Fehlerbehandlung
        Dim PrsIdx1, PrsIdx2 As Int16
        Dim Suchergebnis, Oben_ok, Unten_ok As Boolean

        Dim PrsIdx1k As Int16
        Dim PrsHaeufigkeit As Int16

        ErrLine = csFehlerzeile : csFehlerzeile = klModulID + 34

        Dim PrsIdx2k(1) As Int16

        ' False unless both walks succeed and the flag check passes.
        MBRO_PfostenVonObenBisUnten = False

        PrsHaeufigkeit = 1
        PrsIdx2k(PrsHaeufigkeit) = piPfNr
        '                                                   ' aufwaerts nachven identischen Pfosten suchen
        PrsIdx1 = piPfNr : PrsIdx2 = piPfNr
        Do

            ' bei Abbruch hier raus
            If BS0prs(PrsIdx2).aptr = BSrollber(piIdxBer).iIdU Or
               (BS0prs(PrsIdx2).aptr < 1000 And (Asc_C(CSaftmerk.merkmal7) And 8) > 0) Then

                ' Ende, pruefen, ob verbunden
                Oben_ok = True : Exit Do
            End If

            ' Reset to 0 so that a search finding nothing ends the Do loop without setting
            ' Oben_ok.
            PrsIdx1 = 0

            For PrsIdx1k = 1 To BS0z.PRS

                ' suchen, ob anderer Eckpunkt
                If pbSperre(PrsIdx1k) = False Then

                    ' The continuing post must have exactly the same ax, with no tolerance, and
                    ' its eptr must equal the current aptr.
                    If BS0prs(PrsIdx1k).koord.ax = BS0prs(PrsIdx2).koord.ax And
                       BS0prs(PrsIdx1k).eptr = BS0prs(PrsIdx2).aptr Then

                        ' gefunden
                        pbSperre(PrsIdx1k) = True
                        ' Found posts are marked in the caller's pbSperre at once. The marks stay
                        ' even if the function returns False, so these posts are not tried as
                        ' start posts later.
                        PrsIdx1 = PrsIdx1k : PrsIdx2 = PrsIdx1k

                        ' Example: start post 3 continued by post 8 gives PrsIdx2k = (3, 8) and
                        ' PrsHaeufigkeit 2.
                        PrsHaeufigkeit = PrsHaeufigkeit + 1

                        ReDim Preserve PrsIdx2k(PrsHaeufigkeit)
                        PrsIdx2k(PrsHaeufigkeit) = PrsIdx1k

                        Exit For ' Loop
                    End If
                End If

            Next PrsIdx1k
            ' bis nichts mehr gefunden
        Loop Until PrsIdx1 = 0

        ' nach Oben durch, rueckwaerts die gesammelten pfosten sperren
        If Oben_ok = False Then

            ' No path to the bottom side, so the result stays False.
            csFehlerzeile = ErrLine : Exit Function
        End If
        ' nach unten durch, rueckwaerts die gesammelten pfosten sperren
        '                                                   ' abwaerts nachven identischen Pfosten suchen
        PrsIdx1 = piPfNr : PrsIdx2 = piPfNr
        Do

            ' bei Abbruch hier raus
            If BS0prs(PrsIdx2).eptr = BSrollber(piIdxBer).iIdO Or
               (BS0prs(PrsIdx2).eptr < 1000 And (Asc_C(CSaftmerk.merkmal7) And 8) > 0) Then
                '                                                   ' Ende, pruefen, ob verbunden
                Unten_ok = True : Exit Do
            End If

            PrsIdx1 = 0

            For PrsIdx1k = 1 To BS0z.PRS

                ' suchen, ob anderer Eckpunkt
                If pbSperre(PrsIdx1k) = False Then

                    ' Downward mirror of the walk above: the next post's aptr must equal the
                    ' current eptr.
                    If BS0prs(PrsIdx1k).koord.ax = BS0prs(PrsIdx2).koord.ax And
                       BS0prs(PrsIdx1k).aptr = BS0prs(PrsIdx2).eptr Then

                        ' gefunden
                        pbSperre(PrsIdx1k) = True
                        PrsIdx1 = PrsIdx1k : PrsIdx2 = PrsIdx1k

                        PrsHaeufigkeit = PrsHaeufigkeit + 1

                        ReDim Preserve PrsIdx2k(PrsHaeufigkeit)
                        PrsIdx2k(PrsHaeufigkeit) = PrsIdx1k

                        Exit For ' Loop
                    End If
                End If

            Next PrsIdx1k
            ' bis nichts mehr gefunden
        Loop Until PrsIdx1 = 0

        If Unten_ok = True Then

            Dim PrsHaeufigkeit1, PrsHaeufigkeit2 As Boolean
            PrsHaeufigkeit1 = False : PrsHaeufigkeit2 = False

            For PrsIdx1k = 1 To PrsHaeufigkeit

                ' Example: one chain post with kz bit 4 and one without sets both flags, and the
                ' chain is refused.
                If (Asc_C(BS0prs(PrsIdx2k(PrsIdx1k)).kz) And 4) = 4 Then
                    PrsHaeufigkeit2 = True
                Else
                    ' alle durchs Fenster, Fehler
                    PrsHaeufigkeit1 = True
                End If
            Next PrsIdx1k

            ' Fehler
            If PrsHaeufigkeit1 = True And PrsHaeufigkeit2 = True Then

                csFehlerzeile = ErrLine : Exit Function
            End If

            ' The chain is appended as one block at the end of BSrollid.
            BSrollz(1).iAnzId = BSrollz(1).iAnzId + PrsHaeufigkeit

            ReDim Preserve BSrollid(BSrollz(1).iAnzId)
            Call Initialize(BSrollid)

            For PrsIdx1k = 1 To PrsHaeufigkeit

                BSrollid(BSrollz(1).iAnzId - PrsHaeufigkeit + PrsIdx1k).iIdLR = 1000 + piPfNr

                BSrollid(BSrollz(1).iAnzId - PrsHaeufigkeit + PrsIdx1k).iPfNr = PrsIdx2k(PrsIdx1k)
            Next PrsIdx1k

            '                                                   ' Ok von oben nach unten durch
            MBRO_PfostenVonObenBisUnten = True
        End If
        '                                                   ' Ende
        csFehlerzeile = ErrLine
    End Function

    ' Zweck    Berechnung durchfuehrungsbereite Rolladenbereiche
    Public Sub MBRO_Rolladenbereiche(ByRef BS0z As Tzaehler,
                                     ByRef BS0zwbld() As Tzwblendrahmen,
                                     ByRef BS0bld() As Tblendrahmen,
                                     ByRef BS0aufdf() As Int16, ByRef BS0aufd() As Taufdopplung,
                                     ByRef BS0prs() As Tprs,
                                     ByRef BS0iverb() As Tiverbindung, ByRef BS0zkverb() As Tzkverbindung,
                                     ByRef BS0kz As Tkpzaehler, ByRef BS0koppueb() As Tkopplungueberblick, ByRef BS0koppteil() As Tkopplungteil, ByRef BS0koppkoord() As Tkopplungkoordinaten,
                                     ByRef BS0pfueb() As Tkopplungueberblick, ByRef BS0pfteil() As Tkopplungteil, ByRef BS0pfdat() As Tkopplungkoordinaten)

        ' Entry point of the roller-shutter area calculation, run only while merkmal5 bit 4 is
        ' set; otherwise MBRO_Init(1) clears the area state. It saves the previous areas and
        ' attachments, rebuilds them, assigns posts, profiles and measures, and hands the saved
        ' copies to MBRO_ZuordnungSystemdaten so earlier values can be matched back. Error paths
        ' clear merkmal5 bit 4 and/or call MBRO_Init(1), which also drops BSrollsonst.
        Dim ErrLine As Int32 '                              ' Fehlerbehandlung
        Dim BereichIdx As Int16
        Dim PfostenIdx As Int16
        Dim RolladenIdx As Int16
        Dim AnsatzOben As Int16
        Dim AnsatzUnten As Int16
        Dim FehlerCode As Int16
        Dim sI44_Kz As Boolean
        Dim PassiveFehl As Int16

        ErrLine = csFehlerzeile : csFehlerzeile = klModulID + 36

        ' Copies are 1-based and start with size 1, so they can be passed on even when nothing was
        ' saved.
        Dim MerkRolladenBereich(1) As RolladenBereichKopie
        Call Initialize(MerkRolladenBereich)

        ' Ansaetze
        Dim MerkAnsatzUnten(1) As TROLLansunten
        Call Initialize(MerkAnsatzUnten)
        Dim MerkAnsatzOben(1) As TROLLansoben
        Call Initialize(MerkAnsatzOben)

        '                                                   ' nur durchfuehren, wenn gewuenscht
        If (Asc_C(CSaftmerk.merkmal5) And 4) = 4 Then


            ' With a foreign roller shutter split on posts, MBRO_Fremdanbaute_Pfosten marks the
            ' chosen posts with iz bit 16, which later becomes sKz bit 1 in BSrollpf.
            If gtFremdRol.bAktiv Then
                '                                           ' Anbau rechts bzw. links
                If gtFremdRol.bTeilungAufPfosten Then

                    ' kann aufgrund der rieseigen Rollaedenvariabilitaet auch jeden Pfosten teilen;

                    ' Entscheidung bei Leitumsetzung vertagen
                    MBRO_Fremdanbaute_Pfosten()
                End If
            End If


            'Nur bei holz oder mix: sI44_Kz = True stellen
            If CSaftmerk.material.IsWoodOrWoodAluminum Then
                ' sI44_Kz is passed on as pbHolz.
                sI44_Kz = True
            End If

            ' Sicherung von Bereichen und Ansätzen
            If BSrollz(1).iAnzBer > 0 Then
                ' Sicherung von Bereichen
                RolladenIdx = BSrollz(1).iAnzBer
                ' RolladenIdx stays 0 when there were no areas, so the matching loops in
                ' MBRO_ZuordnungSystemdaten find nothing to copy.
                ReDim MerkRolladenBereich(RolladenIdx)
                Call Initialize(MerkRolladenBereich)

                For BereichIdx = 1 To RolladenIdx
                    MerkRolladenBereich(BereichIdx).iUrNr = BSrollber(BereichIdx).iUrNr
                    MerkRolladenBereich(BereichIdx).iIdL = BSrollber(BereichIdx).iIdL
                    MerkRolladenBereich(BereichIdx).iIdR = BSrollber(BereichIdx).iIdR
                    For PfostenIdx = 1 To 10
                        MerkRolladenBereich(BereichIdx).eMasse(PfostenIdx) = BSrollber(BereichIdx).eMasse(PfostenIdx)
                    Next PfostenIdx
                    MerkRolladenBereich(BereichIdx).iBedienGruppe = BSrollber(BereichIdx).iBedienGruppe
                    MerkRolladenBereich(BereichIdx).iBedienBereich = BSrollber(BereichIdx).iBedienBereich
                    MerkRolladenBereich(BereichIdx).iPtrPanzer = BSrollber(BereichIdx).iPtrPanzer
                    MerkRolladenBereich(BereichIdx).iLieferArtPanzer = BSrollber(BereichIdx).iLieferArtPanzer
                Next BereichIdx

                ' Ansaetze oben
                AnsatzOben = BSrollz(1).iAnzAnsO
                ' At least one slot is allocated, even with zero attachments.
                If AnsatzOben = 0 Then
                    ReDim MerkAnsatzOben(1)
                Else
                    ReDim MerkAnsatzOben(AnsatzOben)
                End If
                Call Initialize(MerkAnsatzOben)

                For PfostenIdx = 1 To AnsatzOben
                    ' Clone stores independent copies, since MBRO_Init rebuilds BSrollansO right
                    ' after.
                    MerkAnsatzOben(PfostenIdx) = BSrollansO(PfostenIdx).Clone
                Next PfostenIdx

                ' Ansaetze Unten
                AnsatzUnten = BSrollz(1).iAnzAnsU
                If AnsatzUnten = 0 Then
                    ReDim MerkAnsatzUnten(1)
                Else
                    ReDim MerkAnsatzUnten(AnsatzUnten)
                End If
                Call Initialize(MerkAnsatzUnten)

                For PfostenIdx = 1 To AnsatzUnten
                    MerkAnsatzUnten(PfostenIdx) = BSrollansU(PfostenIdx).Clone
                Next PfostenIdx
            End If
            '                                               ' erkennen Ansatz oben/unten
            ' und Merkmal "Massbasis", nur wenn kein Mauerwerkbereich und nur ohne Zugabe.
            MBRO_Init(0)
            ' Must follow MBRO_Init(0), because it appends to the cleared counts.
            MBRO_BestimmeAnsObenUnten(BS0z, BS0zwbld, FehlerCode)

            ' A negative code means more than one top attachment; the calculation is switched off
            ' and everything is reset.
            If FehlerCode < 0 Then
                ' Start
                ' Fehler zu ungenau
                ALLG_SetzeBit(CSaftmerk.merkmal5, 4, 0)
                ' Ende
                MBRO_Init(1)

            Else
                ' Start
                If BSrollz(1).iAnzAnsO > 1 AndAlso CSaftmerk.sRolladenMassBasis = "1"c Then
                    CSaftmerk.sRolladenMassBasis = "3"c
                    ALLG_SetzeBit(CSaftmerk.merkmal9, 8, 1)
                End If
                '                                           ' rundbogen
                If Asc_C(CSaftmerk.merkmal7) And 8 Then

                    ' Round arch: the single fixed area replaces the corner-point search.
                    MBRO_BestimmeUrBereich_Sonder()
                Else

                    '                                       ' alle Pfosten der Liste durchlaufen und
                    '                                       ' in Zeichnnung testen, obe ob oberhalb des Ansatzes

                    MBRO_BestimmeUrBereiche(sI44_Kz, BS0z, BS0zwbld, BS0prs, BS0kz, BS0koppueb, FehlerCode)
                End If

                ' Any nonzero code from the area search ends here. Positive codes, when a system
                ' is chosen, are reported as error 400 with the code attached; negative codes
                ' reset without a message.
                If FehlerCode <> 0 Then


                    ' Start
                    If FehlerCode > 0 And CSaftmerk.iPtrRolladensystem > 0 Then

                        Call ALLG_FEHL_aufnehmen(2, 400, 0, String.Empty, FehlerCode, False)
                        ' With bNachrichtDoppelt, the error list is evaluated once more with
                        ' bNachrichtInBerechnung set. xiFehlanz and a copy of xtFehler are saved
                        ' before and restored after, so the final evaluation below sees the same
                        ' list.
                        If gtSchalter.bNachrichtDoppelt Then
                            gtSchalter.bNachrichtInBerechnung = True
                            PassiveFehl = xiFehlanz
                            Dim PassiveFehlData() As Fehlersatz = AllgClassCopy(xtFehler)
                            Call ALLG_FEHL_auswerten(0)
                            xiFehlanz = PassiveFehl
                            xtFehler = AllgClassCopy(PassiveFehlData)
                        End If
                        Call ALLG_FEHL_auswerten(0)
                    End If
                    MBRO_Init(1)
                Else
                    'Warnmel. brauchen wir nicht in der RSV Preiskomponenten
                    '                                       ' mehrere Bereiche, aber nicht nach Automatik,
                    '                                       ' dann ohne Vorbelegung, wenn nicht gelizensted
                    If BSrollz(1).iAnzBer > 1 And
                       Not LicenseData.Instance.RollerShutterDetailProfile And
                       Not LicenseData.Instance.RollerShutter Then
                        ' Several areas without either roller-shutter licence force mass basis "3"
                        ' and set merkmal9 bit 8, which MBRO_ZuordnungSystemdaten then reads.
                        CSaftmerk.sRolladenMassBasis = "3"c
                        ALLG_SetzeBit(CSaftmerk.merkmal9, 8, 1)
                    End If

                    '                                       ' Pfosten bestimmen,
                    '                                       ' die sich im Urbereich befinden
                    If BS0z.PRS > 0 Then

                        ' Posts are examined only when the drawing has some.
                        MBRO_BestimmePfostenimUrBereich(BS0z, BS0prs)
                        ' Must follow MBRO_BestimmePfostenimUrBereich, whose sorted BSrollpf it
                        ' reads.
                        MBRO_AuswertenGesetztePfosten(BS0prs) ' eindeutige Festlegungen
                    End If
                    '                                       ' Bereich gefunden, kein Ansatz gefunden
                    ' Bereich mit Profilen belegen

                    MBRO_BestimmeBereiche_Profile(0, BS0z, BS0zwbld, BS0bld,
                                                  BS0aufdf, BS0aufd, BS0prs, BS0iverb, BS0zkverb, BS0kz,
                                                  BS0koppueb, BS0koppteil, BS0koppkoord,
                                                  BS0pfueb, BS0pfteil, BS0pfdat, FehlerCode)
                    '                                       ' Fehler unstetige Bereichsgrenzen
                    If FehlerCode > 0 Then

                        ' A positive code, such as 100 from the profile measures, switches the
                        ' calculation off.
                        ALLG_SetzeBit(CSaftmerk.merkmal5, 4, 0)
                        '                                   ' Ende
                        MBRO_Init(1)

                    Else
                        ' Grundbedienung initialisieren; Totalumfang
                        MBRO_InitialisierungBedienung(2, RolladenIdx, MerkRolladenBereich, BS0prs)
                        ' RolladenIdx, AnsatzOben and AnsatzUnten are the saved counts. The copies
                        ' are matched by side ids and frame numbers, not by position.
                        MBRO_ZuordnungSystemdaten(sI44_Kz, RolladenIdx, MerkRolladenBereich, AnsatzOben, MerkAnsatzOben, AnsatzUnten, MerkAnsatzUnten, BS0prs)
                        If (LicenseData.Instance.RollerShutterDetailProfile Or LicenseData.Instance.RollerShutter) And
                           CSaftmerk.iPtrRolladensystem > 0 Then

                            ' The status callback runs only with a licence and a chosen system.
                            Callbacks.HSRO_Status_Systemdaten.Invoke(BS0prs)

                        End If

                        If CSaftmerk.iPtrRolladensystem > 0 Then

                            MBRO_BerechnungMasse(0, BS0prs)
                        End If
                    End If
                End If
            End If

            ' After all paths, error 550 with 780 is recorded when gtDaten67.iVorhAnbaute has bit
            ' 1, merkmal3 bit 4 is clear, and the calculation has ended switched off.
            If (gtDaten67.iVorhAnbaute And 1) > 0 And
               (Asc_C(CSaftmerk.merkmal3) And 4) = 0 AndAlso
               (Asc_C(CSaftmerk.merkmal5) And 4) = 0 Then

                ' Fehler
                Call ALLG_FEHL_aufnehmen(2, 550, 0, String.Empty, 780, False)
                Call ALLG_FEHL_auswerten(0)
            End If

            If gtFremdRol.bAktiv Then
                For BereichIdx = 1 To BSrollz(1).iAnzBer
                    ' Example: tBld.ay 100 and ey 1500 give ePanzerHoehe 1400. After MBRO_Init(1)
                    ' the count is 0 and nothing is set.
                    BSrollber(BereichIdx).ePanzerHoehe = BSrollber(BereichIdx).tBld.ey - BSrollber(BereichIdx).tBld.ay
                Next
            End If
        Else

            MBRO_Init(1)
        End If
        '                                                    ' Ende
        csFehlerzeile = ErrLine
    End Sub

    'Zweck : Istmaße der Blendrahmen eintragen
    Public Sub MBRO_SucheBlendrahmen(ByRef piZwNr As Int16,
                                     ByRef psKurs As String,
                                     ByRef peAy As Single,
                                     ByRef peEy As Single,
                                     ByRef piAnz As Int16,
                                     ByRef ptProfile() As TROLLprofile,
                                     ByRef BS0z As Tzaehler,
                                     ByRef BS0bld() As Tblendrahmen)

        ' Appends each frame part not marked "F" whose snr equals piZwNr and whose kurs equals
        ' psKurs. iIdx is the part index, and the edges come from aussen.ax and innen.ax in either
        ' order; MBRO_SucheRahmenteile orders them later. When piZwNr is a post id (above 1000),
        ' kurs "1" sets sKz bit 4 and other values set bit 2, the bits MBRO_HolePfostenteil gives
        ' a post's last and first part.
        Dim ErrLine As Int32 '                              ' Fehlerbehandlung
        Dim BldIdx As Int16

        ErrLine = csFehlerzeile : csFehlerzeile = klModulID + 38
        '                                                   ' Start
        For BldIdx = 1 To BS0z.bld

            If BS0bld(BldIdx).fz <> "F" Then
                '                                               ' gesuchten Zwischenrahmen finden
                If BS0bld(BldIdx).snr = piZwNr And
                   BS0bld(BldIdx).kurs = psKurs Then

                    piAnz = piAnz + 1

                    ReDim Preserve ptProfile(piAnz)
                    Call Initialize(ptProfile)

                    '                                               ' und Zwischenrahmen zuschlagen
                    ptProfile(piAnz).iIdx = BldIdx

                    ptProfile(piAnz).ePx(1) = BS0bld(BldIdx).aussen.ax

                    ptProfile(piAnz).ePx(2) = BS0bld(BldIdx).innen.ax

                    If piZwNr > 1000 Then

                        If psKurs = "1" Then

                            ALLG_SetzeBit(ptProfile(piAnz).sKz, 4, 1)
                        Else

                            ALLG_SetzeBit(ptProfile(piAnz).sKz, 2, 1)
                        End If

                    End If
                End If
            End If
        Next BldIdx
        '                                                   ' Ende
        csFehlerzeile = ErrLine
    End Sub

    ' ptaufd% Zeiger auf Aufdoppelung
    ' 1 = links X1  2 = rechts X2
    '--------------------------------------------------------------------------------
    Public Sub MBRO_SucheRahmenteile(ByRef piIdxBer As Int16,
                                     ByRef piLage As Int16,
                                     ByRef BS0z As Tzaehler,
                                     ByRef BS0zwbld() As Tzwblendrahmen,
                                     ByRef BS0bld() As Tblendrahmen,
                                     ByRef BS0aufdf() As Int16,
                                     ByRef BS0aufd() As Taufdopplung,
                                     ByRef BS0prs() As Tprs,
                                     ByRef BS0iverb() As Tiverbindung,
                                     ByRef BS0zkverb() As Tzkverbindung,
                                     ByRef BS0kz As Tkpzaehler,
                                     ByRef BS0koppueb() As Tkopplungueberblick,
                                     ByRef BS0koppteil() As Tkopplungteil,
                                     ByRef BS0koppkoord() As Tkopplungkoordinaten,
                                     ByRef BS0pfueb() As Tkopplungueberblick,
                                     ByRef BS0pfteil() As Tkopplungteil,
                                     ByRef BS0pfdat() As Tkopplungkoordinaten)

        ' Collects the profiles on one side of an area into ParadoxPr and stores them in
        ' BSrollprof with iId equal to the side id. The side id selects the source: above 5000 a
        ' special frame; 1001 to 5000 the post chain registered in BSrollid; otherwise the frame's
        ' doublings followed by its frame parts, via MBRO_SucheBlendrahmen. Each profile is
        ' ordered so ePx(1) is not greater than ePx(2), and the list is sorted by ePx(1).
        Dim ErrLine As Int32 '                              ' Fehlerbehandlung

        Dim PrBoHo, PrBoVe As Int16
        Dim BldNr As Int16
        Dim Aufdop As Int16
        Dim ZwischenIdx As Int16
        Dim IdSonder As Int16, IdSonder2 As Int16, IdxProfile As Int16
        Dim BldProfilH, BldProfilV, IdbpIdx, PrsIdx, PrsIdx2 As Int16, MittelPunktX As Single
        Dim Schleife As Boolean
        Dim ReihenFolge As Int16
        Dim PrbAufdX1, PrbAufdX2, BvM As Single
        Dim Bvg1, Bvg2 As Int16

        Dim ImHolz, AufdLiegend As Boolean

        ErrLine = csFehlerzeile : csFehlerzeile = klModulID + 40
        '                                                   ' Start

        Dim SuchBlendrahmen As String = String.Empty

        ' in ParadoxPr arbeiten wir die gefundenen Profile ab
        ' vielleicht lassen sich welche zusammenschlagen
        Dim ParadoxPr(1) As TROLLprofile
        Call Initialize(ParadoxPr)

        If piLage = 32 Then

            ' Left side (Lage 32): direction +1, iIdL, frame kurs "1".
            ReihenFolge = 1 : BldNr = BSrollber(piIdxBer).iIdL : SuchBlendrahmen = "1"
        Else

            ' Right side (Lage 128): direction -1, iIdR, frame kurs "5".
            ReihenFolge = -1 : BldNr = BSrollber(piIdxBer).iIdR : SuchBlendrahmen = "5"
        End If
        '                                                   ' Liste der Profilenden fuellen
        PrbAufdX1 = BSrollber(piIdxBer).tBld.ay : PrbAufdX2 = BSrollber(piIdxBer).tBld.ey

        If BldNr > 5000 Then
            ' Sonderblendrahmen
            IdSonder = BldNr - 5000
            ' rechts- und linksanschluesse
            If CSaftmerk.material.IsWoodOrWoodAluminum Then

                ' AufdLiegend follows steuaufdH for wood or wood-aluminium and steuaufdK
                ' otherwise, set when the relevant value is "I".
                ImHolz = True
            End If

            If (ImHolz And CSaftmerk.steuaufdH = "I") Or
               (Not ImHolz And CSaftmerk.steuaufdK = "I") Then

                AufdLiegend = True
            End If

            ZwischenIdx = ZwischenIdx + 1

            ReDim Preserve ParadoxPr(ZwischenIdx)
            Call Initialize(ParadoxPr)

            ' sKz bit 1 marks a special frame with doublings when AufdLiegend is set.
            If AufdLiegend And BSrollsonder(IdSonder).anzaufd > 0 Then
                ALLG_SetzeBit(ParadoxPr(ZwischenIdx).sKz, 1, 1)
            End If

            ParadoxPr(ZwischenIdx).iIdx = BldNr
            ' pruefen auf Sonderblendrahmen
            If BSrollsonder(IdSonder).anzaufd > 0 Then
                ' With doublings the start edge is aufdp.ax; otherwise it is aussen.ax.
                ParadoxPr(ZwischenIdx).ePx(1) = BSrollsonder(IdSonder).aufdp.ax
            Else
                ParadoxPr(ZwischenIdx).ePx(1) = BSrollsonder(IdSonder).aussen.ax
            End If

            ' Example: start 50 and breite 70 give 50..120 on the left side and 50..-20 on the
            ' right side, which the normalisation below turns into -20..50.
            ParadoxPr(ZwischenIdx).ePx(2) = ParadoxPr(ZwischenIdx).ePx(1) +
                                            ReihenFolge * BSrollsonder(IdSonder).breite

        ElseIf BldNr > 1000 Then
            '                                               ' Pfosten, Rahmen oder Oberfaellungen
            ' Zwischenrahmen, Muntons, ...

            For PrsIdx = 1 To BSrollz(1).iAnzId

                ' Visits each post registered for this side id, i.e. the whole collinear chain.
                If BSrollid(PrsIdx).iIdLR = BldNr Then

                    ' IdSonder2 is the post id under which frame parts of that post are filed.
                    PrsIdx2 = BSrollid(PrsIdx).iPfNr : IdSonder2 = PrsIdx2 + 1000

                    ' Fall 1 Stulptrenner
                    If (Asc_C(BS0prs(PrsIdx2).kz) And 4) = 4 Then

                        ' gefunden, Kopplung, nun anteilig teilen
                        For IdbpIdx = 1 To BS0kz.kpu

                            ' The first coupling overview entry for the post gives its run of
                            ' coupling parts.
                            If BS0koppueb(IdbpIdx).pnr = PrsIdx2 Then
                                BldProfilV = IdbpIdx : Exit For
                            End If
                        Next IdbpIdx

                        Bvg1 = BS0koppueb(BldProfilV).tptr
                        Bvg2 = (BS0koppueb(BldProfilV).tptr + BS0koppueb(BldProfilV).anzt - 1)

                        For IdbpIdx = Bvg1 To Bvg2
                            ' Parts whose stdptr is 0 or less add nothing.
                            If BS0koppteil(IdbpIdx).stdptr <= 0 Then Continue For

                            ' The first part is represented by the post's frame parts of kurs "5",
                            ' the last by those of kurs "1", and parts in between by their
                            ' coupling profile.
                            If IdbpIdx = Bvg1 Then
                                MBRO_SucheBlendrahmen(IdSonder2, "5", PrbAufdX1, PrbAufdX2, ZwischenIdx, ParadoxPr, BS0z, BS0bld)
                            ElseIf IdbpIdx = Bvg2 Then
                                MBRO_SucheBlendrahmen(IdSonder2, "1", PrbAufdX1, PrbAufdX2, ZwischenIdx, ParadoxPr, BS0z, BS0bld)
                            Else
                                MBRO_HoleKopplungsteil(IdbpIdx, ZwischenIdx, ParadoxPr, BS0koppteil, BS0koppkoord)
                            End If
                        Next IdbpIdx

                    ElseIf BS0prs(PrsIdx2).stdptr > 5000 Then
                        ' Pfosten, aufgesplittet im KopplungsBlock
                        MBRO_HolePfostenteil(PrsIdx2, ZwischenIdx, ParadoxPr, BS0z, BS0pfueb, BS0pfteil, BS0pfdat)

                    Else
                        ' Pfosten
                        ZwischenIdx = ZwischenIdx + 1
                        ' A plain post adds one profile with id 1000 plus its number, flagged by
                        ' ALLG_SetzeBit with value 6.
                        ReDim Preserve ParadoxPr(ZwischenIdx)
                        Call Initialize(ParadoxPr)

                        ParadoxPr(ZwischenIdx).iIdx = 1000 + PrsIdx2
                        ALLG_SetzeBit(ParadoxPr(ZwischenIdx).sKz, 6, 1)

                        ' Stulptrenner mit Fluegelfalz bzw. Anbauprofil

                        If Asc_C(BS0prs(PrsIdx2).kz) And 32 Then

                            ' 08.09.2014 Bug 44380 Rev. 44441 --------------------------------
                            IdxProfile = MBRO_SucheRahmenteile_Fluegel(ParadoxPr(ZwischenIdx).iIdx)

                            ' For kz bit 32, a sash part found by MBRO_SucheRahmenteile_Fluegel
                            ' replaces the post, with id 1000 plus the sash part index and sKz bit
                            ' 8.
                            If IdxProfile > 0 Then

                                ParadoxPr(ZwischenIdx).iIdx = 1000 + IdxProfile
                                ALLG_SetzeBit(ParadoxPr(ZwischenIdx).sKz, 8, 1)

                                ' 25.07.2017 Bug 61498/61856/61850 --------------------------------
                                If CSaftmerk.bRolladenStulpAufAchse Then
                                    '                              ' Stulpanschlag an Achse; normal liegender Anbau
                                    ParadoxPr(ZwischenIdx).ePx(1) = BS1prs(PrsIdx2).koord.ax -
                                                                    BS1felds(IdxProfile).breite / 2

                                    ' Example: axis 600 and a BS1felds breite of 40 give 580..620.
                                    ParadoxPr(ZwischenIdx).ePx(2) = BS1prs(PrsIdx2).koord.ax +
                                                                    BS1felds(IdxProfile).breite / 2


                                Else
                                    ' Otherwise the profile spans between the sash part's
                                    ' aussen.ax and einlg.ax.
                                    ParadoxPr(ZwischenIdx).ePx(1) = Minimum(BS1felds(IdxProfile).aussen.ax, BS1felds(IdxProfile).einlg.ax)

                                    ParadoxPr(ZwischenIdx).ePx(2) = Maximum(BS1felds(IdxProfile).aussen.ax, BS1felds(IdxProfile).einlg.ax)
                                End If
                            Else

                                ' Without a sash part and with BSz.feldueb 0, aktion bit 4 is set.
                                ' The profile then has zero width at the post's ax.
                                If BSz.feldueb = 0 Then

                                    '                                       ' wohl angebaut. Datei aktualisieren
                                    ALLG_SetzeBit(CSaftmerk.aktion, 4, 1)
                                End If
                                ' 25.07.2017 Bug 61498/61856/61850 --------------------------------
                                ParadoxPr(ZwischenIdx).ePx(1) = BS0prs(PrsIdx2).koord.ax
                                ParadoxPr(ZwischenIdx).ePx(2) = BS0prs(PrsIdx2).koord.ax
                            End If
                        ElseIf (Asc_C(BS0prs(PrsIdx2).kz) And 8) = 8 Then
                            ' von Rechts angestellt, linkes Ende ist ax
                            ParadoxPr(ZwischenIdx).ePx(1) = BS0prs(PrsIdx2).koord.ax
                            ' kz bit 8 extends right from ax, e.g. ax 600 and breite 60 give
                            ' 600..660; kz bit 16 gives 540..600 instead.
                            ParadoxPr(ZwischenIdx).ePx(2) = BS0prs(PrsIdx2).koord.ax + BS0prs(PrsIdx2).breite

                        ElseIf (Asc_C(BS0prs(PrsIdx2).kz) And 16) = 16 Then
                            ' von Links angestellt, rechtes Ende ist (rechts) angebundenes ende
                            ParadoxPr(ZwischenIdx).ePx(1) = BS0prs(PrsIdx2).koord.ax - BS0prs(PrsIdx2).breite
                            ParadoxPr(ZwischenIdx).ePx(2) = BS0prs(PrsIdx2).koord.ax
                        Else
                            ' normaler Pfosten
                            MittelPunktX = BS0prs(PrsIdx2).breite / 2
                            ' A normal post is centred, e.g. ax 600 and breite 60 give 570..630.
                            ParadoxPr(ZwischenIdx).ePx(1) = BS0prs(PrsIdx2).koord.ax - MittelPunktX
                            ParadoxPr(ZwischenIdx).ePx(2) = BS0prs(PrsIdx2).koord.ax + MittelPunktX
                        End If

                    End If

                End If

            Next PrsIdx

        Else
            ' Blendrahmen, Leitungskasten, Ansaetze und so weiter
            If BS0zwbld(BldNr).anzaufd > 0 Then
                '                                               ' pruefen auf Holz
                If CSaftmerk.material.IsWoodOrWoodAluminum Then
                    ' Same material rule as for special frames.
                    ImHolz = True
                End If

                '                                               ' liegender Anschlag muss berücksichtigt werden
                If (ImHolz And CSaftmerk.steuaufdH = "I") Or
                    (Not ImHolz And CSaftmerk.steuaufdK = "I") Then

                    AufdLiegend = True
                End If

                ' Scans the doubling table backwards. Empty slots and doublings with kz bit 8 are
                ' ignored, and a doubling whose snr is this frame becomes a profile with id 2000
                ' plus its table index.
                For IdbpIdx = BS0z.aufdf To 1 Step -1
                    '                                           ' Es kann mehr als ein Eintrag vorhanden sein,
                    '                                           ' nur solange merken, Links oder Rechts
                    If BS0aufdf(IdbpIdx) > 0 Then

                        If (Asc_C(BS0aufd(BS0aufdf(IdbpIdx)).kz) And 8) = 0 Then
                            If BS0aufd(BS0aufdf(IdbpIdx)).snr = BldNr Then

                                ZwischenIdx = ZwischenIdx + 1

                                ReDim Preserve ParadoxPr(ZwischenIdx)
                                Call Initialize(ParadoxPr)

                                ' sKz bit 1 is set when the doubling's hz bit 1 disagrees with
                                ' AufdLiegend: lying with the hz bit clear, or not lying with the
                                ' hz bit set.
                                If (AufdLiegend And (Asc_C(BS0aufd(BS0aufdf(IdbpIdx)).hz) And 1) = 0) Or
                                    (Not AufdLiegend And (Asc_C(BS0aufd(BS0aufdf(IdbpIdx)).hz) And 1) = 1) Then
                                    ALLG_SetzeBit(ParadoxPr(ZwischenIdx).sKz, 1, 1)
                                End If

                                ParadoxPr(ZwischenIdx).iIdx = 2000 + BS0aufdf(IdbpIdx)

                                ' kz bit 1 takes the x values from the BS0zkverb record, otherwise
                                ' from BS0iverb, both through vbptr(1).
                                If Asc_C(BS0aufd(BS0aufdf(IdbpIdx)).kz) And 1 Then

                                    ParadoxPr(ZwischenIdx).ePx(1) = BS0zkverb(BS0aufd(BS0aufdf(IdbpIdx)).vbptr(1)).x(1)
                                    ParadoxPr(ZwischenIdx).ePx(2) = BS0zkverb(BS0aufd(BS0aufdf(IdbpIdx)).vbptr(1)).x(2)
                                Else

                                    ParadoxPr(ZwischenIdx).ePx(1) = BS0iverb(BS0aufd(BS0aufdf(IdbpIdx)).vbptr(1)).x(1)
                                    ParadoxPr(ZwischenIdx).ePx(2) = BS0iverb(BS0aufd(BS0aufdf(IdbpIdx)).vbptr(1)).x(2)
                                End If

                            End If
                        End If
                    End If

                Next IdbpIdx
            End If

            '   Blendrahmen suchen
            MBRO_SucheBlendrahmen(BldNr, SuchBlendrahmen, PrbAufdX1, PrbAufdX2, ZwischenIdx, ParadoxPr, BS0z, BS0bld)
        End If
        '                                                   ' Liste erstellt, jetzt seitenrichtig
        For BldProfilH = 1 To ZwischenIdx

            ' Normalisation, so that ePx(1) is the smaller edge.
            If ParadoxPr(BldProfilH).ePx(1) > ParadoxPr(BldProfilH).ePx(2) Then

                Call Swap(ParadoxPr(BldProfilH).ePx(1), ParadoxPr(BldProfilH).ePx(2))
            End If
        Next BldProfilH
        '                                                   ' Liste nach links sortieren
        For BldProfilH = 1 To ZwischenIdx - 1

            For BldProfilV = BldProfilH + 1 To ZwischenIdx

                ' Exchange sort by ascending ePx(1).
                If ParadoxPr(BldProfilV).ePx(1) < ParadoxPr(BldProfilH).ePx(1) Then

                    Call Swap(ParadoxPr(BldProfilV), ParadoxPr(BldProfilH))
                End If
            Next BldProfilV
        Next BldProfilH
        '                                                   ' Profile eintragen
        For BldProfilH = 1 To ZwischenIdx

            ' SuchinType_BSrollprof decides the slot: a result of 0 appends a new entry; otherwise
            ' the returned entry is overwritten.
            BldProfilV = SuchinType_BSrollprof()

            If BldProfilV = 0 Then
                BSrollz(1).iAnzProf = BSrollz(1).iAnzProf + 1

                ReDim Preserve BSrollprof(BSrollz(1).iAnzProf)
                Call Initialize(BSrollprof)

                BldProfilV = BSrollz(1).iAnzProf
            Else
                BSrollprof(BldProfilV) = New TROLLprofile
            End If

            BSrollprof(BldProfilV) = ParadoxPr(BldProfilH).Clone

            ' Each profile of this side carries the side id as iId.
            BSrollprof(BldProfilV).iId = BldNr
        Next BldProfilH
        '                                                   ' Ende
        csFehlerzeile = ErrLine
    End Sub

    ''' <summary>
    ''' Looks for a sash part filed under post id piSuch. It walks the sash overviews with hz bit 1
    ''' or 2 and follows each ring of parts with Nachfolgerflg from fptr(1), first advancing once
    ''' past a starting part with kz bit 4; the walk stops when it returns to its start. A part
    ''' whose BSurfelds(snr).snr equals piSuch, and for which ALLG_StulpAufgang returns 2, is
    ''' returned. Otherwise the result is 0.
    ''' </summary>
    Public Function MBRO_SucheRahmenteile_Fluegel(ByVal piSuch As Int16) As Int16

        Dim ErrLine As Int32 '                              ' Fehlerbehandlung
        Dim Obenzaehler As Int16
        Dim Hauptzaehler As Int16
        Dim Unterzaehler As Int16

        ErrLine = csFehlerzeile : csFehlerzeile = klModulID + 41

        MBRO_SucheRahmenteile_Fluegel = 0

        For Obenzaehler = 1 To BSz.feldueb
            If Asc_C(BSfeldueb(Obenzaehler).hz) And 3 Then

                Hauptzaehler = BSfeldueb(Obenzaehler).fptr(1)
                Unterzaehler = Hauptzaehler
                If (Asc_C(BS1felds(Unterzaehler).kz) And 4) = 4 Then
                    Unterzaehler = Nachfolgerflg(Unterzaehler, 4, BS1felds, False)
                    Hauptzaehler = Unterzaehler
                End If
                Do
                    If BSurfelds(BS1felds(Unterzaehler).snr).snr = piSuch Then
                        If ALLG_StulpAufgang(Obenzaehler, BSfeldueb(Obenzaehler).iStulpfolge, BS1felds(Unterzaehler).snr) = 2 Then

                            MBRO_SucheRahmenteile_Fluegel = Unterzaehler
                            ' Exit For leaves the outer For over the overviews, since the Do loop
                            ' is not a For; the first hit wins.
                            Exit For
                        End If
                    End If

                    Unterzaehler = Nachfolgerflg(Unterzaehler, 4, BS1felds, False)
                Loop While Unterzaehler <> Hauptzaehler
            End If
        Next Obenzaehler
        '                                                   ' Ende
        csFehlerzeile = ErrLine
    End Function

#End Region

#Region "Zuordnungen"

    ' Zweck    Kopien der Bedienung in die RollladenArrays
    '          und Originale zuruecksichern

    Public Sub MBRO_ZuordnungSystemdaten(ByRef pbHolz As Boolean,
                                         ByRef piAnzKopBer As Int16, ByRef ptKopieBereich() As RolladenBereichKopie,
                                         ByRef piAnzKopO As Int16, ByRef ptKopieAnsO() As TROLLansoben,
                                         ByRef piAnzKopU As Int16, ByRef ptKopieAnsU() As TROLLansunten,
                                         ByRef BS0prs() As Tprs)

        ' Merges the rebuilt areas and attachments with the saved copies and master data, steered
        ' by bits of BSrollallg(1).iRolladenKz. Bits 32 and 64 copy the saved top and bottom
        ' attachments, 128 all ten area measures, 4096 and 8192 only measures 1 and 2, and 16 the
        ' measures plus operation data. Without those bits, master records from SRSoben, SRSunten
        ' and SRSsys fill the values. Attachments are matched by iZwNr and areas by the pair iIdL
        ' and iIdR.
        Dim ErrLine As Int32 '                              ' Fehlerbehandlung
        Dim AnsatzIdx, BereichIdx, MasseIdx As Int16
        Dim ButtonIdx As Int16
        Dim Ansatz As TRSanschlussOben
        Dim Dummy As Int16
        Dim Hin_Da_Kz As Boolean
        Dim Rechts As Boolean
        Dim Links As Boolean

        ErrLine = csFehlerzeile : csFehlerzeile = klModulID + 42

        ' Kopierten Daten berücksichtigen -------------------------------------------------------------
        '                                                   ' Ansaetze oben kopieren
        If BSrollallg(1).iRolladenKz And 32 Then

            ' Dummy-Schleife
            ButtonIdx = BSrollz(1).iAnzAnsO

            ' The For bound is evaluated once, so reusing ButtonIdx as the inner index does not
            ' change the number of passes.
            For Dummy = 1 To ButtonIdx

                ' Start (Kopie der Ansätze oben)

                For ButtonIdx = 1 To piAnzKopO

                    If BSrollansO(Dummy).iZwNr = ptKopieAnsO(ButtonIdx).iZwNr Then

                        BSrollansO(Dummy) = ptKopieAnsO(ButtonIdx).Clone

                        Exit For 'Next ButtonIdx
                    End If
                Next ButtonIdx

            Next
            '                                           ' Ende (Kopie der Ansätze oben)
        ElseIf CSaftmerk.iPtrAnsOben > 0 Then
            ' Fuehrungsmasse aus Stammdaten
            ' Start (Tabelle abrollen Fainllich)
            ButtonIdx = BSrollz(1).iAnzAnsO

            For AnsatzIdx = 1 To ButtonIdx

                ' Each top attachment gets the same master record, CSaftmerk.iPtrAnsOben.
                BSrollansO(AnsatzIdx).iPtrAnsOben = CSaftmerk.iPtrAnsOben
                BSrollansO(AnsatzIdx).sFormel = SRSoben(CSaftmerk.iPtrAnsOben).sFuehrMass
                BSrollansO(AnsatzIdx).eKorrektur = SRSoben(CSaftmerk.iPtrAnsOben).eFuehrMass
                '                                           ' oberer Anschlag, Abrollung
                ' Start (03.09.2015)
                If SRSoben(CSaftmerk.iPtrAnsOben).iPtrAbroll > 0 Then

                    ' Sonstiges categories 4 and 5 are filed under iZwNr plus 2000. The pointer is
                    ' written first and the delivery type iLieferArt(7) second. Without a pointer,
                    ' the entry is deleted and the formula cleared.
                    MBRO_Sonstiges_Update(4, 0, BSrollansO(AnsatzIdx).iZwNr + 2000, SRSoben(CSaftmerk.iPtrAnsOben).iPtrAbroll, False)
                    BSrollansO(AnsatzIdx).sFormelAb = SRSoben(CSaftmerk.iPtrAnsOben).sAbrollMass
                    BSrollansO(AnsatzIdx).eKorrAb = SRSoben(CSaftmerk.iPtrAnsOben).eAbrollMass

                    MBRO_Sonstiges_Update(4, 0, BSrollansO(AnsatzIdx).iZwNr + 2000, CSaftmerk.iLieferArt(7), True)

                Else

                    MBRO_Sonstiges_Loeschen(4, 0, BSrollansO(AnsatzIdx).iZwNr + 2000)
                    BSrollansO(AnsatzIdx).sFormelAb = String.Empty
                    BSrollansO(AnsatzIdx).eKorrAb = 0
                End If

                If SRSoben(CSaftmerk.iPtrAnsOben).iPtrFlatter > 0 Then

                    MBRO_Sonstiges_Update(5, 0, BSrollansO(AnsatzIdx).iZwNr + 2000, SRSoben(CSaftmerk.iPtrAnsOben).iPtrFlatter, False)
                    BSrollansO(AnsatzIdx).sFormelFl = SRSoben(CSaftmerk.iPtrAnsOben).sFlatterMass
                    BSrollansO(AnsatzIdx).eKorrFl = SRSoben(CSaftmerk.iPtrAnsOben).eFlatterMass

                    MBRO_Sonstiges_Update(5, 0, BSrollansO(AnsatzIdx).iZwNr + 2000, CSaftmerk.iLieferArt(7), True)

                Else

                    MBRO_Sonstiges_Loeschen(5, 0, BSrollansO(AnsatzIdx).iZwNr + 2000)
                    BSrollansO(AnsatzIdx).sFormelFl = String.Empty
                    BSrollansO(AnsatzIdx).eKorrFl = 0
                End If
                ' Ende (03.09.2015)
            Next AnsatzIdx
            '                                           ' Ende (Tabelle abrollen Fainllich)
        End If
        ' Ansaetze unten kopieren
        If BSrollallg(1).iRolladenKz And 64 Then

            ' Start
            ButtonIdx = BSrollz(1).iAnzAnsU

            ' Same inner reuse of ButtonIdx as for the top attachments.
            For AnsatzIdx = 1 To ButtonIdx

                For ButtonIdx = 1 To piAnzKopU

                    If BSrollansU(AnsatzIdx).iZwNr = ptKopieAnsU(ButtonIdx).iZwNr Then

                        BSrollansU(AnsatzIdx) = ptKopieAnsU(ButtonIdx).Clone
                        Exit For
                    End If
                Next ButtonIdx
            Next AnsatzIdx
            '                                               ' Ende
        ElseIf CSaftmerk.iPtrAnsUnten > 0 Then
            '                                               ' Start
            ButtonIdx = BSrollz(1).iAnzAnsU

            For AnsatzIdx = 1 To ButtonIdx

                ' Bottom attachments take formula, correction and cut angle from the record
                ' CSaftmerk.iPtrAnsUnten.
                BSrollansU(AnsatzIdx).iPtrAnsUnten = CSaftmerk.iPtrAnsUnten
                BSrollansU(AnsatzIdx).sFormel = SRSunten(CSaftmerk.iPtrAnsUnten).sFuehrMass
                BSrollansU(AnsatzIdx).eKorrektur = SRSunten(CSaftmerk.iPtrAnsUnten).eFuehrMass
                '                                           ' unterer Anschlag, Schnittwinkel
                BSrollansU(AnsatzIdx).eSchnittwink = SRSunten(CSaftmerk.iPtrAnsUnten).eSchnittwinkel
            Next AnsatzIdx
            '                                               ' Ende
        End If
        'Fuehrung Gruppenudn Seite einstellen
        If BSrollallg(1).iRolladenKz And 128 Then
            ' Start
            ButtonIdx = BSrollz(1).iAnzBer

            For BereichIdx = 1 To ButtonIdx

                If BSrollber(BereichIdx).sKz <> "F" Then

                    For AnsatzIdx = 1 To piAnzKopBer

                        If BSrollber(BereichIdx).iIdL = ptKopieBereich(AnsatzIdx).iIdL And
                           BSrollber(BereichIdx).iIdR = ptKopieBereich(AnsatzIdx).iIdR Then
                            '                                       ' Stammdaten übernehmen.
                            ' Die Begrenzung auf gültige Werte erfolgt anschließend.
                            For MasseIdx = 1 To 10
                                ' Copies all ten measures of the matching saved area; only the
                                ' first match is used.
                                BSrollber(BereichIdx).eMasse(MasseIdx) = ptKopieBereich(AnsatzIdx).eMasse(MasseIdx)
                            Next MasseIdx

                            Exit For 'Next AnsatzIdx
                        End If
                    Next AnsatzIdx
                End If
            Next BereichIdx

        ElseIf BSrollallg(1).iRolladenKz And (4096 + 8192) Then
            ' Start
            ButtonIdx = BSrollz(1).iAnzBer

            ' Bits 4096 and 8192 copy measure 1 and measure 2 independently.
            For BereichIdx = 1 To ButtonIdx

                If BSrollber(BereichIdx).sKz <> "F" Then

                    For AnsatzIdx = 1 To piAnzKopBer

                        If BSrollber(BereichIdx).iIdL = ptKopieBereich(AnsatzIdx).iIdL And
                           BSrollber(BereichIdx).iIdR = ptKopieBereich(AnsatzIdx).iIdR Then
                            '                                       ' Stammdaten übernehmen.
                            ' Die Begrenzung auf gültige Werte erfolgt anschließend.

                            If BSrollallg(1).iRolladenKz And 4096 Then
                                BSrollber(BereichIdx).eMasse(1) = ptKopieBereich(AnsatzIdx).eMasse(1)
                            End If

                            If BSrollallg(1).iRolladenKz And 8192 Then
                                BSrollber(BereichIdx).eMasse(2) = ptKopieBereich(AnsatzIdx).eMasse(2)
                            End If

                            Exit For 'Next AnsatzIdx
                        End If

                    Next AnsatzIdx

                End If
            Next BereichIdx
        End If
        ' Start 14.05.2015
        ' Systeminfo durchschleifen - Massverrechnung sollte dann um Abzüge korrigieren
        ButtonIdx = BSrollz(1).iAnzBer

        ' Measures 5 and 6 are set from rollfuehrseitl for each non-"F" area, after and over the
        ' values copied above.
        For BereichIdx = 1 To ButtonIdx

            If BSrollber(BereichIdx).sKz <> "F" Then
                'setzen in Lagerichtung neutral
                BSrollber(BereichIdx).eMasse(5) = CSaftmerk.rollfuehrseitl
                BSrollber(BereichIdx).eMasse(6) = CSaftmerk.rollfuehrseitl

            End If

        Next BereichIdx
        ' Ende 14.05.2015

        ' keine kopierten Inhalte
        If BSrollallg(1).iRolladenKz And 16 Then

            ' Start (alle Bereiche)
            ButtonIdx = BSrollz(1).iAnzBer

            For BereichIdx = 1 To ButtonIdx

                If BSrollber(BereichIdx).sKz <> "F" Then

                    For AnsatzIdx = 1 To piAnzKopBer

                        If BSrollber(BereichIdx).iIdL = ptKopieBereich(AnsatzIdx).iIdL And
                           BSrollber(BereichIdx).iIdR = ptKopieBereich(AnsatzIdx).iIdR Then
                            '                                       ' Stammdaten übernehmen.
                            ' Die Begrenzung auf gültige Werte erfolgt anschließend.

                            For MasseIdx = 1 To 10
                                ' With bit 16 the measures are copied. The operation data is
                                ' copied as well only when the saved and rebuilt area counts are
                                ' equal; otherwise iPtrPanzer is reset to 0.
                                BSrollber(BereichIdx).eMasse(MasseIdx) = ptKopieBereich(AnsatzIdx).eMasse(MasseIdx)
                            Next MasseIdx
                            ' Stabparameter
                            If piAnzKopBer = BSrollz(1).iAnzBer Then
                                ' vorgewaehlt
                                BSrollber(BereichIdx).iBedienGruppe = ptKopieBereich(AnsatzIdx).iBedienGruppe
                                BSrollber(BereichIdx).iBedienBereich = ptKopieBereich(AnsatzIdx).iBedienBereich
                                BSrollber(BereichIdx).iPtrPanzer = ptKopieBereich(AnsatzIdx).iPtrPanzer
                                BSrollber(BereichIdx).iLieferArtPanzer = ptKopieBereich(AnsatzIdx).iLieferArtPanzer
                            Else
                                ' neu, einzeln
                                BSrollber(BereichIdx).iPtrPanzer = 0

                                ' Geht nicht bei Mauerwerk !!!!!!!!!

                            End If
                            '                                   ' Ende Stabparameter
                            Exit For 'Next AnsatzIdx
                        End If

                    Next AnsatzIdx

                    ' MBRO_ZuordnungMauerwerkslichtmass runs for each non-"F" area, matched or
                    ' not.
                    MBRO_ZuordnungMauerwerkslichtmass(BereichIdx)

                End If

            Next BereichIdx

            ' Behandlung Bedienung
            If (Asc_C(CSaftmerk.aktion3) And 4) = 4 Then
                ' aktion3 bit 4 is consumed here: it is cleared, and the strip entries are rebuilt
                ' once.
                ALLG_SetzeBit(CSaftmerk.aktion3, 4, 0)
                ButtonIdx = BSrollz(1).iAnzBer

                For BereichIdx = 1 To ButtonIdx
                    ' A frame or special-frame left side is filed with Lage 128, and a post left
                    ' side goes through the post routine. A right side is filed with Lage 32 only
                    ' when it is a frame or special frame.
                    If BSrollber(BereichIdx).sKz <> "F" And (Asc_C(BSrollber(BereichIdx).sKz) And 2) = 0 Then
                        If (BSrollber(BereichIdx).iIdL < 1000 Or BSrollber(BereichIdx).iIdL > 5000) Then
                            MBRO_ZuordnungSystemLeisten_Bld(128, BSrollber(BereichIdx).iIdL)
                        Else
                            MBRO_ZuordnungSystemLeisten_Pf(BSrollber(BereichIdx).iIdL, BS0prs)
                        End If

                        If BSrollber(BereichIdx).iIdR < 1000 Or BSrollber(BereichIdx).iIdR > 5000 Then
                            MBRO_ZuordnungSystemLeisten_Bld(32, BSrollber(BereichIdx).iIdR)
                        End If
                    End If
                Next BereichIdx
            End If
            '                                           ' Ende (alle Bereiche)
        ElseIf CSaftmerk.iPtrRolladensystem > 0 Then
            '                                           ' Start
            ButtonIdx = BSrollz(1).iAnzBer

            For BereichIdx = 1 To ButtonIdx

                If BSrollber(BereichIdx).sKz <> "F" Then

                    ' Without bit 16 but with a system, each area gets the system's delivery type
                    ' for the shutter and, for frame sides, the default measures 7 and 8.
                    BSrollber(BereichIdx).iLieferArtPanzer = CSaftmerk.iLieferArt(9)

                    If BSrollber(BereichIdx).iIdL < 1000 Or
                       BSrollber(BereichIdx).iIdL > 5000 Then

                        BSrollber(BereichIdx).eMasse(7) = CSaftmerk.rollmasse(4)
                    End If

                    If BSrollber(BereichIdx).iIdR < 1000 Or
                       BSrollber(BereichIdx).iIdR > 5000 Then

                        BSrollber(BereichIdx).eMasse(8) = CSaftmerk.rollmasse(5)
                    End If

                    MBRO_ZuordnungMauerwerkslichtmass(BereichIdx)
                    '                                       ' links Bedienteile zuordnen
                    If (Asc_C(BSrollber(BereichIdx).sKz) And 2) = 0 Then

                        If BSrollber(BereichIdx).iIdL < 1000 Or
                           BSrollber(BereichIdx).iIdL > 5000 Then

                            MBRO_ZuordnungSystemLeisten_Bld(128, BSrollber(BereichIdx).iIdL)
                        Else
                            MBRO_ZuordnungSystemLeisten_Pf(BSrollber(BereichIdx).iIdL, BS0prs)
                        End If

                        '                                   ' rechts Bedienteile zuordnen
                        If BSrollber(BereichIdx).iIdR < 1000 Or
                           BSrollber(BereichIdx).iIdR > 5000 Then

                            MBRO_ZuordnungSystemLeisten_Bld(32, BSrollber(BereichIdx).iIdR)
                        End If

                    End If
                End If
            Next BereichIdx

            ' Sets default measures for areas without sKz bit 2, and only when bit 128 did not
            ' copy them, chosen by sRolladenMassBasis.
            For BereichIdx = 1 To BSrollz(1).iAnzBer

                If BSrollber(BereichIdx).sKz <> "F" And
                   (Asc_C(BSrollber(BereichIdx).sKz) And 2) = 0 And
                   (BSrollallg(1).iRolladenKz And 128) = 0 Then

                    Select Case CSaftmerk.sRolladenMassBasis
                        Case "0"c
                            '                                       ' Ansätze vorhanden und noch kein Massverhältnis besteht....

                            If (BSrollallg(1).iRolladenKz And 4096) = 0 Then
                                ' Basis "0" uses Montagemass for frame sides: measure 1 unless bit
                                ' 4096 kept it, measure 2 unless bit 8192 kept it.
                                If BSrollber(BereichIdx).iIdL < 1000 OrElse BSrollber(BereichIdx).iIdL > 5000 Then
                                    BSrollber(BereichIdx).eMasse(1) = MBRO_InitMontagemass(Not pbHolz, 32, BereichIdx)
                                End If
                            End If

                            ' Continue For skips the right-side default for this area.
                            If BSrollallg(1).iRolladenKz And 8192 Then Continue For

                            If BSrollber(BereichIdx).iIdR < 1000 OrElse BSrollber(BereichIdx).iIdR > 5000 Then
                                BSrollber(BereichIdx).eMasse(2) = MBRO_InitMontagemass(Not pbHolz, 128, BereichIdx)
                            End If

                        Case "2"c
                            'vorhanden und noch kein Massverhältnis besteht....

                            If BSrollz(1).iAnzBer = 1 AndAlso CSaftmerk.rollmasse(1) > 0 Then
                                ' Basis "2": a single area with a positive rollmasse(1) takes that
                                ' value; otherwise MBRO_Nutmass_Vorbelegung supplies it.
                                BSrollber(BereichIdx).eMasse(9) = CSaftmerk.rollmasse(1)
                            Else
                                BSrollber(BereichIdx).eMasse(9) = MBRO_Nutmass_Vorbelegung(BereichIdx, BS0prs)
                            End If

                        Case "3"c  ' jetzt immer Grundmassbasis ELM
                            'vorhanden und noch kein Massverhältnis besteht....

                            If CSaftmerk.rollmasse(1) > 0 And
                               (Asc_C(CSaftmerk.merkmal9) And 8) = 0 Then
                                ' Basis "3" uses rollmasse(1) when it is positive and merkmal9 bit
                                ' 8 is clear (the bit set when the basis was forced to "3"), and
                                ' also writes it back to eLichteRahmen. Otherwise the system's
                                ' eMinLichte is used. Example: rollmasse(1) 1200 gives measures 3
                                ' and 4 of 1200.
                                BSrollber(BereichIdx).eMasse(3) = CSaftmerk.rollmasse(1)
                                CSaftmerk.eLichteRahmen = CSaftmerk.rollmasse(1)      ' Rückschreibung bei mehreren Feldern
                            Else
                                BSrollber(BereichIdx).eMasse(3) = SRSsys(CSaftmerk.iPtrRolladensystem).eMinLichte
                            End If

                            BSrollber(BereichIdx).eMasse(4) = BSrollber(BereichIdx).eMasse(3)
                    End Select

                End If
            Next BereichIdx
            '                                           ' Ende
        End If
        '                                               ' Ende
        csFehlerzeile = ErrLine
    End Sub

    ' Zweck    Anlegen Leisten des gesetzten Pfostens
    '          in der Datei Sonstiges
    Public Sub MBRO_ZuordnungSystemLeisten_Bld(ByRef piLage As Int16,
                                                ByRef piId As Int16)

        ' Files the strip entries of one frame side piId on side piLage from the current system
        ' record. Category 6 gets delivery type iLieferArt(5), categories 1 and 2 get
        ' iLieferArt(6), and category 3 gets no delivery type. A category whose pointer is 0 or
        ' less is deleted instead.
        Dim ErrLine As Int32 '                              ' Fehlerbehandlung
        Dim Fuehrung, Zusatz, Aufsatz, Zub As Int16
        Dim FDummy, ZDummy, ADummy, ZuDummy, Dummy1 As Int16
        Dim lPtr As Int32, lPtr1 As Int32
        Dim System As TRSsystem
        Dim Kopplung As Boolean
        Dim Dummy As Boolean


        Dim feldueb4, feldueb5, feldueb6, feldueb7 As Int16

        ErrLine = csFehlerzeile : csFehlerzeile = klModulID + 44

        With SRSsys(CSaftmerk.iPtrRolladensystem)
            '                                               ' Leisten Fuehrung
            If .iPtrFuehr > 0 Then

                MBRO_Sonstiges_Update(6, piLage, piId, .iPtrFuehr, False)

                MBRO_Sonstiges_Update(6, piLage, piId, CSaftmerk.iLieferArt(5), True)

            Else

                MBRO_Sonstiges_Loeschen(6, piLage, piId)
            End If

            '                                               ' Leisten Zusatzschiene
            If .iPtrZusatz > 0 Then

                MBRO_Sonstiges_Update(1, piLage, piId, .iPtrZusatz, False)

                MBRO_Sonstiges_Update(1, piLage, piId, CSaftmerk.iLieferArt(6), True)
                '                                           ' 30.10.2014

            Else
                MBRO_Sonstiges_Loeschen(1, piLage, piId)
            End If
            '                                               ' Leisten Aufsatzschiene
            If .iPtrAufsatz > 0 Then

                MBRO_Sonstiges_Update(2, piLage, piId, .iPtrAufsatz, False)

                MBRO_Sonstiges_Update(2, piLage, piId, CSaftmerk.iLieferArt(6), True)

            Else
                MBRO_Sonstiges_Loeschen(2, piLage, piId)
            End If
            '                                               ' Leisten zubehoer
            If .iPtrZub > 0 Then

                MBRO_Sonstiges_Update(3, piLage, piId, .iPtrZub, False)
            Else
                MBRO_Sonstiges_Loeschen(3, piLage, piId)
            End If
        End With
        '                                               ' Ende
        csFehlerzeile = ErrLine
    End Sub

    ' ZWECK: Anlegen Leisten der Geraeteprofile in der Datei Sonstiges
    Public Sub MBRO_ZuordnungSystemLeisten_Pf(ByRef piId As Int16, ByRef BS0prs() As Tprs)

        ' Files the strip entries of a post side piId (1000 plus the post index) through
        ' MBRO_LeistenAusStammdaten, for categories 6, 1, 2 and 3. Posts with kz bit 4 use the
        ' system's Kp pointer pairs, other posts the Pf pairs. Element 1 of each pair goes to side
        ' 32 and element 2 to side 128.
        Dim ErrLine As Int32 '                              ' Fehlerbehandlung
        Dim PrsIdx As Int16
        Dim LageKz As Int16

        ErrLine = csFehlerzeile : csFehlerzeile = klModulID + 46

        PrsIdx = piId - 1000
        '                                               ' Profile Kopplung
        If (Asc_C(BS0prs(PrsIdx).kz) And 4) = 4 Then

            ' Fuerungsschiene
            LageKz = 6

            MBRO_LeistenAusStammdaten(LageKz, SRSsys(CSaftmerk.iPtrRolladensystem).iPtrFuehrKp(1),
                                      SRSsys(CSaftmerk.iPtrRolladensystem).iPtrFuehrKp(2), piId)
            ' Zusatzschiene
            LageKz = 1

            MBRO_LeistenAusStammdaten(LageKz, SRSsys(CSaftmerk.iPtrRolladensystem).iPtrZusatzKp(1),
                                      SRSsys(CSaftmerk.iPtrRolladensystem).iPtrZusatzKp(2), piId)

            LageKz = 2

            MBRO_LeistenAusStammdaten(LageKz, SRSsys(CSaftmerk.iPtrRolladensystem).iPtrAufsatzKp(1),
                                      SRSsys(CSaftmerk.iPtrRolladensystem).iPtrAufsatzKp(2), piId)

            LageKz = 3

            MBRO_LeistenAusStammdaten(LageKz, SRSsys(CSaftmerk.iPtrRolladensystem).iPtrZubKp(1),
                                      SRSsys(CSaftmerk.iPtrRolladensystem).iPtrZubKp(2), piId)
        Else
            '                                           ' Profile Pfostenlage
            ' Fuerungsschiene
            LageKz = 6

            MBRO_LeistenAusStammdaten(LageKz, SRSsys(CSaftmerk.iPtrRolladensystem).iPtrFuehrPf(1),
                                      SRSsys(CSaftmerk.iPtrRolladensystem).iPtrFuehrPf(2), piId)

            ' Zusatzschiene
            LageKz = 1

            MBRO_LeistenAusStammdaten(LageKz, SRSsys(CSaftmerk.iPtrRolladensystem).iPtrZusatzPf(1),
                                      SRSsys(CSaftmerk.iPtrRolladensystem).iPtrZusatzPf(2), piId)

            LageKz = 2

            MBRO_LeistenAusStammdaten(LageKz, SRSsys(CSaftmerk.iPtrRolladensystem).iPtrAufsatzPf(1),
                                      SRSsys(CSaftmerk.iPtrRolladensystem).iPtrAufsatzPf(2), piId)

            LageKz = 3

            MBRO_LeistenAusStammdaten(LageKz, SRSsys(CSaftmerk.iPtrRolladensystem).iPtrZubPf(1),
                                      SRSsys(CSaftmerk.iPtrRolladensystem).iPtrZubPf(2), piId)
        End If
        '                                               ' Ende
        csFehlerzeile = ErrLine
    End Sub

    'Nut für Rollladenführung berechnen
    Public Sub MBRO_ZuordnungMauerwerkslichtmass(ByVal piIdx As Int16)

        ' Fills measure 10 of area piIdx only for mass basis "1", with sKz bit 1 set and measure
        ' 10 still 0, so a value already present is kept. A single area with a positive
        ' rollmasse(1) takes that value; bldr 2 and 4 take eMassVerm from MBRO_BestimmeUrBereiche.
        ' Otherwise the clear width between the left side's second profile and the right side's
        ' first profile is widened by twice eMinLichte and twice rollfuehrseitl.
        Dim ErrLine As Int32 '                              ' Fehlerbehandlung
        Dim lp As Single
        Dim rp As Single
        Dim Relation As Int16
        Dim PfProfilPtr() As Int16

        ErrLine = csFehlerzeile : csFehlerzeile = klModulID + 48

        'Nut für Rollladenführung berechnen
        If (Asc_C(BSrollber(piIdx).sKz) And 1) = 1 And
            CSaftmerk.sRolladenMassBasis = "1"c AndAlso BSrollber(piIdx).eMasse(10) = 0 Then

            BSrollber(piIdx).eMasse(5) = CSaftmerk.rollfuehrseitl
            BSrollber(piIdx).eMasse(6) = CSaftmerk.rollfuehrseitl

            If BSrollz(1).iAnzBer = 1 And CSaftmerk.rollmasse(1) > 0 Then
                BSrollber(piIdx).eMasse(10) = CSaftmerk.rollmasse(1)
            Else

                If CSaftmerk.bldr = 4 Or CSaftmerk.bldr = 2 Then
                    BSrollber(piIdx).eMasse(10) = BSrollber(piIdx).eMassVerm
                Else
                    Relation = 0
                    ReDim PfProfilPtr(1)
                    Call MBRO_HoleIndizesProfile(BSrollber(piIdx).iIdL, Relation, PfProfilPtr)
                    Call MBRO_WerteProfileAus(BSrollber(piIdx).iIdL, 32, Relation, PfProfilPtr, False)
                    lp = BSrollprof(PfProfilPtr(2)).ePx(2)

                    Relation = 0
                    ReDim PfProfilPtr(1)
                    Call MBRO_HoleIndizesProfile(BSrollber(piIdx).iIdR, Relation, PfProfilPtr)
                    Call MBRO_WerteProfileAus(BSrollber(piIdx).iIdR, 128, Relation, PfProfilPtr, False)

                    rp = BSrollprof(PfProfilPtr(1)).ePx(1)

                    BSrollber(piIdx).eLichtmass = (rp - lp)
                    ' Example: lp 80 and rp 1080 give eLichtmass 1000. With eMinLichte 10 and
                    ' rollfuehrseitl 25, measure 10 becomes 1000 + 20 + 50 = 1070.
                    BSrollber(piIdx).eMasse(10) = BSrollber(piIdx).eLichtmass + (2 * SRSsys(CSaftmerk.iPtrRolladensystem).eMinLichte) _
                                                        + (2 * CSaftmerk.rollfuehrseitl)
                End If
            End If
        End If
        '                                               ' Ende
        csFehlerzeile = ErrLine
    End Sub

    'Nut für Rollladenführung berechnen Lage fremdanbaute
    Public Sub MBRO_Fremdanbaute_Pfosten()

        ' Marks posts in BS1prs for splitting a foreign roller shutter. Candidates are posts
        ' without kz bits 1 and 64, whose ax and ex differ by less than 0.01, and that reach
        ' pointers below 1000 at both ends alone or with collinear posts. Chain members are
        ' blocked, so a chain is counted once. The candidates are sorted by ax and then selected
        ' by gtFremdRol.sFeldaufteilung, and each selected post gets iz bit 16.
        Dim ErrLine As Int32 '                              ' Fehlerbehandlung
        Dim PrsIdx, PrsIdx2 As Int16
        Dim PrsSperre() As Boolean
        Dim PrsIdxsortier() As Int16
        Dim PrsHaeufigkeit, Idx As Int16
        Dim steller As String()

        ErrLine = csFehlerzeile : csFehlerzeile = klModulID + 50
        '                                               ' Start

        Dim TeilungsText As String = String.Empty

        ' PrsSperre covers posts 0 to BS1z.PRS.
        ReDim PrsSperre(0 To BS1z.PRS)
        ReDim PrsIdxsortier(1)

        PrsHaeufigkeit = 0

        ' alle Pfosten suchen, welche linke und rechte Nachbarschaft haben

        For PrsIdx = 1 To BS1z.PRS

            If PrsSperre(PrsIdx) = False Then
                If (Asc_C(BS1prs(PrsIdx).kz) And 65) = 0 Then
                    If Math.Abs(BS1prs(PrsIdx).koord.ax - BS1prs(PrsIdx).koord.ex) < 0.01 Then
                        ' komplett von oben nach unten
                        If MBRO_Fremdanbaute_Pfosten_VonObenBisUnten(PrsIdx, PrsSperre) = True Then
                            PrsHaeufigkeit = PrsHaeufigkeit + 1
                            ReDim Preserve PrsIdxsortier(PrsHaeufigkeit)
                            PrsIdxsortier(PrsHaeufigkeit) = PrsIdx
                        End If
                    End If
                End If
            End If

        Next PrsIdx
        ' nach links von links nach rechts sortieren 
        For PrsIdx = 1 To PrsHaeufigkeit - 1

            For PrsIdx2 = PrsIdx + 1 To PrsHaeufigkeit

                If BS1prs(PrsIdxsortier(PrsIdx2)).koord.ax < BS1prs(PrsIdxsortier(PrsIdx)).koord.ax Then
                    Call Swap(PrsIdxsortier(PrsIdx2), PrsIdxsortier(PrsIdx))
                End If

            Next PrsIdx2

        Next PrsIdx

        ' The text from character 14 on is split at "_". Example: "2_1_3" there marks sorted posts
        ' 2 and 3, the running sums of all elements but the last. "ALL" as the first element marks
        ' every candidate.
        steller = Split(Mid(gtFremdRol.sFeldaufteilung, 14), "_")

        If Not steller(0) = "ALL" Then

            Dim Idx1 As Int16 = 0

            For Idx = 0 To UBound(steller) - 1
                Idx1 += StringTools.Val(steller(Idx))
                ' Sums outside 1..PrsHaeufigkeit are ignored.
                If Idx1 > 0 AndAlso Idx1 <= PrsHaeufigkeit Then
                    ALLG_SetzeBit(BS1prs(PrsIdxsortier(Idx1)).iz, 16, 1)
                End If
            Next

        Else
            ' alle Pfosten teilen, dann nur mit Zwischenrahmen
            For PrsIdx = 1 To PrsHaeufigkeit
                ALLG_SetzeBit(BS1prs(PrsIdxsortier(PrsIdx)).iz, 16, 1)
            Next

        End If

        csFehlerzeile = ErrLine
        '                                               ' Ende
    End Sub

    ' Zweck    Pfosten suchen
    '          der den Ur-Bereich teilt
    Public Function MBRO_Fremdanbaute_Pfosten_VonObenBisUnten(ByVal piPnr As Int16, ByRef pbSperre() As Boolean) As Boolean

        ' Works like MBRO_PfostenVonObenBisUnten, with three differences: the chain only has to
        ' reach any pointer below 1000 at each end, candidates are filtered by kz bit 64 instead
        ' of pbSperre, and nothing is registered in BSrollid. Continuing posts are marked in
        ' pbSperre, so MBRO_Fremdanbaute_Pfosten does not start from them again. A walk that finds
        ' no continuing post before reaching a pointer below 1000 leaves its flag False. The
        ' result is True only when both ends succeed.
        Dim ErrLine As Int32 '                              ' Fehlerbehandlung
        Dim PrsIdx1, PrsIdx2 As Int16
        Dim Suchergebnis As Boolean

        ErrLine = csFehlerzeile : csFehlerzeile = klModulID + 52
        '                                               ' Start

        MBRO_Fremdanbaute_Pfosten_VonObenBisUnten = False

        Dim Oben_ok As Boolean = False
        Dim Unten_ok As Boolean

        ' nach Oben, rueckwaerts die gesammelten pfosten sperren
        ' aufwaerts nachven identischen Pfosten suchen
        If BS1prs(piPnr).aptr < 1000 Then

            ' A post whose aptr is already below 1000 needs no upward walk.
            Oben_ok = True
        Else

            PrsIdx2 = piPnr
            Do
                ' bei Abbruch hier raus
                If BS1prs(PrsIdx2).aptr < 1000 Then
                    Oben_ok = True : Exit Do
                End If

                Suchergebnis = False

                For PrsIdx1 = 1 To BS1z.PRS

                    If (Asc_C(BS1prs(PrsIdx1).kz) And 64) = 0 Then
                        ' suchen, ob anderer Eckpunkt
                        If BS1prs(PrsIdx1).koord.ax = BS1prs(PrsIdx2).koord.ax And
                          BS1prs(PrsIdx1).eptr = BS1prs(PrsIdx2).aptr Then

                            ' Reached only on exact ax equality, unlike the 0.01 tolerance the
                            ' caller applies to the start post.
                            Suchergebnis = True
                            pbSperre(PrsIdx1) = True
                            PrsIdx2 = PrsIdx1 : Exit For
                        End If
                    End If

                Next PrsIdx1
            Loop While Suchergebnis = True
        End If
        ' nach unten durch, rueckwaerts die gesammelten pfosten sperren
        '                                               ' abwaerts nachven identischen Pfosten suchen
        If Oben_ok = True Then
            ' The downward walk runs only after the upward walk succeeded.
            Unten_ok = False
            If BS1prs(piPnr).eptr < 1000 Then

                Unten_ok = True
            Else

                PrsIdx2 = piPnr
                Do
                    ' bei Abbruch hier raus
                    If BS1prs(PrsIdx2).eptr < 1000 Then
                        Unten_ok = True : Exit Do
                    End If

                    Suchergebnis = False

                    For PrsIdx1 = 1 To BS1z.PRS

                        If (Asc_C(BS1prs(PrsIdx1).kz) And 64) = 0 Then
                            ' suchen, ob anderer Eckpunkt
                            If BS1prs(PrsIdx1).koord.ax = BS1prs(PrsIdx2).koord.ax And
                            BS1prs(PrsIdx1).aptr = BS1prs(PrsIdx2).eptr Then

                                Suchergebnis = True
                                pbSperre(PrsIdx1) = True
                                PrsIdx2 = PrsIdx1 : Exit For
                            End If
                        End If

                    Next PrsIdx1
                Loop While Suchergebnis = True
            End If
        End If


        If Oben_ok = True AndAlso Unten_ok = True Then

            MBRO_Fremdanbaute_Pfosten_VonObenBisUnten = True
        End If
        '                                               ' Ende
        csFehlerzeile = ErrLine
    End Function

#End Region


End Module
