' Computes the widths and the inlay aluminium values of a profile and carries profile direction,
' width and position over from the wood layer (BS1) onto the visible layer (BS2). Breitebestimmen
' reads one profile from coupling, post-division or profile data and returns its width; it also
' fills the total width, the top and bottom part widths, the two aluminium values and the region A
' and B widths. PfostenRichtungausHolz can first refresh the top and bottom coupling parts of both
' layers from frame updates. It then calls Breitebestimmen once with "H" on BS1 data and once with
' "K" on BS2 data for each profile. From the two results it derives a width difference and a
' shift, writes them into BS2 and moves the linked intermediate frame elements.
' BreitePfostenteilUpdaten passes a changed post part width on to the frame update list. Each
' method saves csFehlerzeile on entry and restores it before it returns.
Option Explicit On
Option Strict On

Imports Telbetra.Construction.Text
Imports Telbetra.Construction.Types

Public Module erf25a

    ''' <summary>
    ''' Module number; klModulID is this number times 1000, and the error line values set below
    ''' (6090002, 6090004, 6090006) are klModulID plus 2, 4 and 6.
    ''' </summary>
    Private Const klModul As Short = 6090
    Private Const klModulID As Integer = 6090000


    ''' <summary>
    ''' Funktionsbeschreibung der Public Function Breitebestimmen, die die
    ''' Gesamtbreite und den Einlagealu ermittelt, die untereinander im Objekt liegen.
    ''' </summary>
    ''' <param name="psKz">Bezugskennzeichen Sichtflaeche K oder Holz H</param>
    ''' <param name="pbMitEinleger">Gibt an, ob Einleger mit una/aua gerechnet werden sollen.</param>
    ''' <param name="piPnr">Profilnummer</param>
    ''' <param name="BS0prs">Profilliste</param>
    ''' <param name="BS0zbld">Zaehler fuer Blendrahmen</param>
    ''' <param name="BS0bld">Blendrahmen</param>
    ''' <param name="BS0kzkpu">Kopplungszaehler fuer Laengsteilungen</param>
    ''' <param name="BS0koppueb">Kopplung fuer Teilungen</param>
    ''' <param name="BS0koppteil">Einzelne Teilungen</param>
    ''' <param name="BS0zpfu">Pfostenteilungen</param>
    ''' <param name="BS0pfueb">Pfostenteilungen</param>
    ''' <param name="BS0pfteil">Pfosten-Blöcke, Pfosten-Teile</param>
    ''' <param name="peEinAlu">Ergebnis: Einlageraluminium</param>
    ''' <param name="peGesamtBreite">Ergebnis: Gesamtbreite</param>
    ''' <param name="piIdxVarProfil">Wird nur gefuellt und verwendet wenn Hoehe bekannt ist</param>
    ''' <param name="piIdxVarUeb">Wird nur gefuellt und verwendet wenn Breite bekannt ist</param>
    ''' <param name="peBreiteLO">Breite, die oben abgezogen wird</param>
    ''' <param name="peBreiteRU">Breite, die unten abgezogen wird</param>
    ''' <param name="peBreiteEinl">Breite inkl. Einleger. Werte 1 und 2 für Bereiche A und B</param>
    ''' <returns>Berechnete Profilbreite</returns>
    Public Function Breitebestimmen(ByRef psKz As String, _
                                    ByVal pbMitEinleger As Boolean, _
                                    ByRef piPnr As Short, _
                                    ByRef BS0prs As Tprs, _
                                    ByRef BS0zbld As Short, _
                                    ByRef BS0bld() As Tblendrahmen, _
                                    ByRef BS0kzkpu As Short, _
                                    ByRef BS0koppueb() As Tkopplungueberblick, _
                                    ByRef BS0koppteil() As Tkopplungteil, _
                                    ByRef BS0zpfu As Short, _
                                    ByRef BS0pfueb() As Tkopplungueberblick, _
                                    ByRef BS0pfteil() As Tkopplungteil, _
                                    ByRef peEinAlu() As Single, _
                                    ByRef peGesamtBreite As Single, _
                                    ByRef piIdxVarProfil As Short, _
                                    ByRef piIdxVarUeb As Short, _
                                    ByRef peBreiteLO As Single, _
                                    ByRef peBreiteRU As Single, _
                                    ByRef peBreiteEinl() As Single) _
               As Single

        Dim iElement As Short
        Dim s As Short
        Dim z1 As Short, z2 As Short, z3 As Short
        Dim liNr As Short
        Dim lnZulfeldAnz As Short
        Dim lnSnr1 As Short, lnSnr2 As Short
        Dim lnFehlzeile_zwschsp As Integer
        ' Index 0 belongs to the first checked region (iElement 1) and index 1 to the second. Both
        ' stay False when the check below is skipped (psKz is not "K" or no field entries exist),
        ' and then eSoAlu is chosen instead of eSoAluFib.
        Dim lbCheckAluEinl(1) As Boolean
        ' Starts at zero, is passed as the last argument of the ZulFelder calls and is added to
        ' both peEinAlu entries at the end, in both the inlay and the no-inlay path.
        Dim lEinstbaualu(1) As Single
        Dim leBreiteRu As Single
        Dim leBreiteEinlHolz As Single
        Dim leBreiteEinlSicht As Single
        Dim leEinAlu As Single
        ' Two entries are initialised here and reused by every ZulFelder and BreiteEinlegerBereich
        ' call below.
        Dim lZulfeld(1) As AnliegendeFelderErf
        Utility.Initialize(lZulfeld)

        ' Fehlerzeile vom Programmaufruf merken zur Rückgabe
        lnFehlzeile_zwschsp = csFehlerzeile

        ' The caller's error line was saved just before this and is written back at the end, so
        ' the caller sees its own value again after the call.
        csFehlerzeile = 6090002

        'Abfrage ob Staende oder Pfostenteilung
        ' Einlegeraluminium bei automatischer Plausibilisierung pruefen
        If (psKz = "K") AndAlso (BS2z.iAnzAnlfPf > 0) Then
            ' Each profile owns two consecutive entries in BS2AnlfIdxPf at (piPnr - 1) * 2 +
            ' iElement, so profile 3 uses entries 5 and 6. The flag starts True and is cleared
            ' only by a field that fails the test.
            For iElement = 1 To 2
                'testen ob Einlageraluminiumanschluss durch den Einleger abgedeckt ist
                lbCheckAluEinl(iElement - 1) = True
                ' iPtrDaten is the first position of this entry's fields in BS2AnlfPf and iAnzFeld
                ' is their count. With a count of 0 the loop does not run and the flag stays True.
                For s = 1 To BS2AnlfIdxPf(((piPnr - 1) * 2) + iElement).iAnzFeld
                    liNr = BS2AnlfPf(BS2AnlfIdxPf(((piPnr - 1) * 2) + iElement).iPtrDaten + s - 1).iFeldNr 'Feldnummer
                    ' The flag stays True only if every listed field has bit 64 set in the first
                    ' character of its hz. The first field without it ends the scan.
                    If (Asc_C(BSfeldueb(liNr).hz) And 64) = 0 Then lbCheckAluEinl(iElement - 1) = False : Exit For
                Next s
            Next iElement
        End If


        ' Ermittlung Einlageraluminium
        piIdxVarProfil = 0
        ' Both indices are reset, so a caller sees 0 unless a variable-width part or a matching
        ' overview entry is found below.
        piIdxVarUeb = 0
        ' Bit 4 of the profile's kz selects the Staende branch (coupling data). Otherwise the
        ' profile is handled as an outer profile or a post division.
        If (Asc_C(BS0prs.kz) And 4) = 4 Then 'Staende
            ' s keeps the index of the first overview entry whose pnr matches. All later coupling
            ' lookups in this branch index through BS0koppueb(s).
            For s = 1 To BS0kzkpu
                If BS0koppueb(s).pnr = piPnr Then
                    peGesamtBreite = BS0koppueb(s).breite
                    piIdxVarUeb = s
                    Exit For
                End If
            Next s
            ' Frame entries for this profile carry snr 1000 + profile number, for example 1007 for
            ' profile 7. Both frame searches use this value and tell top from bottom by kurs.
            z3 = CShort(1000 + piPnr)
            For iElement = 1 To BS0zbld
                ' The first non-"F" entry with this snr and kurs in "5670" is taken as the top
                ' frame hole. z2 stays 0 if none matches.
                If (CStr(BS0bld(iElement).fz) <> "F") AndAlso (BS0bld(iElement).snr = z3) AndAlso (InStr("5670", CStr(BS0bld(iElement).kurs)) > 0) Then  'Blendrahmenloch
                    z2 = iElement
                    peBreiteLO = BS0bld(iElement).breite
                    Exit For 'with actual element of Strukt BS0bld
                End If
            Next iElement
            For iElement = 1 To BS0zbld
                ' Same search with kurs in "1234" for the bottom frame hole. z1 stays 0 if none
                ' matches.
                If (CStr(BS0bld(iElement).fz) <> "F") AndAlso (BS0bld(iElement).snr = z3) AndAlso (InStr("1234", CStr(BS0bld(iElement).kurs)) > 0) Then  'Blendrahmenloch
                    z1 = iElement
                    peBreiteRU = BS0bld(iElement).breite
                    Exit For 'with actual element of Strukt BS0bld
                End If
            Next iElement

            ' With a top frame, its width replaces the width of the first coupling part in the
            ' total: a total of 120 with a first part of 20 and a frame of 25 gives 125. Without
            ' one, the first part's width becomes peBreiteLO.
            If z2 > 0 Then
                peGesamtBreite = peGesamtBreite - BS0koppteil(BS0koppueb(s).tptr).breite + BS0bld(z2).breite
            Else
                peBreiteLO = BS0koppteil(BS0koppueb(s).tptr).breite
            End If
            If z1 > 0 Then
                ' The last coupling part sits at tptr + anzt - 1, for example part 12 for tptr 10
                ' and anzt 3. Its width is swapped for the bottom frame width in the same way.
                peGesamtBreite = peGesamtBreite - BS0koppteil(BS0koppueb(s).tptr + BS0koppueb(s).anzt - 1).breite + BS0bld(z1).breite
            Else
                peBreiteRU = BS0koppteil(BS0koppueb(s).tptr + BS0koppueb(s).anzt - 1).breite
            End If

            ' The returned width is the bottom width for bit 8, the top width for bit 16 and the
            ' total width otherwise. Bit 8 is tested first, so it wins when both bits are set.
            If (Asc_C(BS0prs.kz) And 8) = 8 Then    'untere Aussteifung
                If z1 > 0 Then
                    leBreiteRu = BS0bld(z1).breite
                Else
                    leBreiteRu = BS0koppteil(BS0koppueb(s).tptr + BS0koppueb(s).anzt - 1).breite
                End If
            ElseIf (Asc_C(BS0prs.kz) And 16) = 16 Then ' obere Aussteifung
                If z2 > 0 Then
                    leBreiteRu = BS0bld(z2).breite
                Else
                    leBreiteRu = BS0koppteil(BS0koppueb(s).tptr).breite
                End If
            Else
                leBreiteRu = peGesamtBreite
            End If

            ' Only the visible side ("K") determines the variable-width part and the inlay
            ' aluminium. A "H" call leaves peEinAlu untouched here.
            If psKz = "K" Then

                ' Abfrage auf VarBreite
                If SSKevsys(BS0koppueb(s).sptr).bVarBreite Then
                    ' Only inner elements of the system are searched: the first and last are
                    ' skipped. The hit is turned into a coupling part index, for example tptr 10
                    ' and element 2 give 11.
                    For iElement = 2 To CShort(SSKevsys(BS0koppueb(s).sptr).iAnz - 1)
                        If SSKevsys(BS0koppueb(s).sptr).tStk(iElement).bVarBreite Then
                            piIdxVarProfil = CShort(BS0koppueb(s).tptr + iElement - 1)
                            Exit For
                        End If
                    Next iElement
                End If

                'Kopplungsteil oben
                'Pruefen ob Einlageraluminiumanschluss durch den Einleger abgedeckt ist
                If z2 > 0 Then
                    ' Bit 128 in the frame's iChange means the frame's own eSoAlu is used.
                    ' Otherwise the value comes from the falz entry reached through stdptr, iPtrHP
                    ' and iPtrFalzKz(1), as eSoAluFib when the region check passed and as eSoAlu
                    ' when it did not.
                    If (BS0bld(z2).iChange And 128) > 0 Then
                        peEinAlu(0) = BS0bld(z2).eSoAlu
                    Else
                        If lbCheckAluEinl(0) Then
                            peEinAlu(0) = SSKhpfakz(SSKhp(SSKhpv(BS0bld(z2).stdptr).iPtrHP).iPtrFalzKz(1)).eSoAluFib
                        Else ' immer aubbauen, wenn Einlageraluminiumanschluss
                            peEinAlu(0) = SSKhpfakz(SSKhp(SSKhpv(BS0bld(z2).stdptr).iPtrHP).iPtrFalzKz(1)).eSoAlu
                        End If
                    End If
                Else
                    ' For coupling parts, bit 1 of iChange plays the role that bit 128 plays for
                    ' frames.
                    If (BS0koppteil(BS0koppueb(s).tptr).iChange And 1) > 0 Then
                        peEinAlu(0) = BS0koppteil(BS0koppueb(s).tptr).eSoAlu
                    Else
                        If lbCheckAluEinl(0) Then
                            peEinAlu(0) = SSKhpfakz(SSKhp(SSKhpv(BS0koppteil(BS0koppueb(s).tptr).stdptr).iPtrHP).iPtrFalzKz(1)).eSoAluFib
                        Else ' immer aubbauen, wenn Einlageraluminiumanschluss
                            peEinAlu(0) = SSKhpfakz(SSKhp(SSKhpv(BS0koppteil(BS0koppueb(s).tptr).stdptr).iPtrHP).iPtrFalzKz(1)).eSoAlu
                        End If
                    End If
                End If

                ' Kopplungsteil unten
                If z1 > 0 Then
                    ' Bottom frame: same selection as for the top, using region flag 1 and writing
                    ' peEinAlu(1).
                    If (BS0bld(z1).iChange And 128) > 0 Then
                        peEinAlu(1) = BS0bld(z1).eSoAlu
                    Else

                        'Pruefen ob Einlageraluminiumanschluss durch den Einleger abgedeckt ist
                        If lbCheckAluEinl(1) Then
                            peEinAlu(1) = SSKhpfakz(SSKhp(SSKhpv(BS0bld(z1).stdptr).iPtrHP).iPtrFalzKz(1)).eSoAluFib
                        Else ' immer aubbauen, wenn Einlageraluminiumanschluss
                            peEinAlu(1) = SSKhpfakz(SSKhp(SSKhpv(BS0bld(z1).stdptr).iPtrHP).iPtrFalzKz(1)).eSoAlu
                        End If

                    End If
                Else
                    ' No bottom frame, so the last coupling part (tptr + anzt - 1) supplies the
                    ' bottom value.
                    If (BS0koppteil(BS0koppueb(s).tptr + BS0koppueb(s).anzt - 1).iChange And 1) > 0 Then
                        peEinAlu(1) = BS0koppteil(BS0koppueb(s).tptr + BS0koppueb(s).anzt - 1).eSoAlu
                    Else

                        'Pruefen ob Einlageraluminiumanschluss durch den Einleger abgedeckt ist
                        If lbCheckAluEinl(1) Then
                            peEinAlu(1) = SSKhpfakz(SSKhp(SSKhpv(BS0koppteil(BS0koppueb(s).tptr + BS0koppueb(s).anzt - 1).stdptr).iPtrHP).iPtrFalzKz(1)).eSoAluFib
                        Else ' immer aubbauen, wenn Einlageraluminiumanschluss
                            peEinAlu(1) = SSKhpfakz(SSKhp(SSKhpv(BS0koppteil(BS0koppueb(s).tptr + BS0koppueb(s).anzt - 1).stdptr).iPtrHP).iPtrFalzKz(1)).eSoAlu
                        End If

                    End If
                End If 'if Blendrahmen unten
            End If

        Else ' Aussenprofil
            ' Outer profiles and post divisions return their own profile width and also use it as
            ' the total width.
            peGesamtBreite = BS0prs.breite
            leBreiteRu = BS0prs.breite

            If psKz = "K" Then
                z2 = CShort(1000 + piPnr)
                z1 = CShort(2000 + piPnr)
                ' stdptr values from 5000 upward are handled as post divisions in the Else branch.
                If BS0prs.stdptr < 5000 Then 'Nicht für Pfostenteilung
                    ' Bit 32 of iz selects the stored top value and bit 64 the stored bottom
                    ' value. Unlike coupling parts, the falz entry is chosen per side through
                    ' yIdxFaKz(1) and yIdxFaKz(2).
                    If (Asc_C(BS0prs.iz) And 32) > 0 Then
                        peEinAlu(0) = BS0prs.eSoAlu(0)
                    Else
                        If lbCheckAluEinl(0) Then
                            peEinAlu(0) = SSKhpfakz(SSKhp(SSKhpv(BS0prs.stdptr).iPtrHP).iPtrFalzKz(BS0prs.yIdxFaKz(1))).eSoAluFib
                        Else
                            peEinAlu(0) = SSKhpfakz(SSKhp(SSKhpv(BS0prs.stdptr).iPtrHP).iPtrFalzKz(BS0prs.yIdxFaKz(1))).eSoAlu
                        End If
                    End If
                    If (Asc_C(BS0prs.iz) And 64) > 0 Then
                        peEinAlu(1) = BS0prs.eSoAlu(1)
                    Else
                        If lbCheckAluEinl(1) Then
                            peEinAlu(1) = SSKhpfakz(SSKhp(SSKhpv(BS0prs.stdptr).iPtrHP).iPtrFalzKz(BS0prs.yIdxFaKz(2))).eSoAluFib
                        Else
                            peEinAlu(1) = SSKhpfakz(SSKhp(SSKhpv(BS0prs.stdptr).iPtrHP).iPtrFalzKz(BS0prs.yIdxFaKz(2))).eSoAlu
                        End If
                    End If

                Else 'Pfostenteilung

                    ' Only the first post overview entry with this profile number is used. When
                    ' none matches, peEinAlu and piIdxVarProfil keep their earlier values.
                    For s = 1 To BS0zpfu
                        If BS0pfueb(s).pnr = piPnr Then
                            ' The caller later uses this index to enlarge the overview width of
                            ' the post division.
                            piIdxVarUeb = s 'Kopplungselemente Index eintragen
                            ' Top and bottom values come from the first and last post part (tptr
                            ' and tptr + anzt - 1), each with its own bit 1 override.
                            If (BS0pfteil(BS0pfueb(s).tptr).iChange And 1) > 0 Then
                                peEinAlu(0) = BS0pfteil(BS0pfueb(s).tptr).eSoAlu
                            Else
                                If lbCheckAluEinl(0) Then
                                    peEinAlu(0) = SSKhpfakz(SSKhp(SSKhpv(BS0pfteil(BS0pfueb(s).tptr).stdptr).iPtrHP).iPtrFalzKz(1)).eSoAluFib
                                Else
                                    peEinAlu(0) = SSKhpfakz(SSKhp(SSKhpv(BS0pfteil(BS0pfueb(s).tptr).stdptr).iPtrHP).iPtrFalzKz(1)).eSoAlu
                                End If
                            End If
                            If (BS0pfteil(BS0pfueb(s).tptr + BS0pfueb(s).anzt - 1).iChange And 1) > 0 Then
                                peEinAlu(1) = BS0pfteil(BS0pfueb(s).tptr + BS0pfueb(s).anzt - 1).eSoAlu
                            Else
                                If lbCheckAluEinl(1) Then
                                    peEinAlu(1) = SSKhpfakz(SSKhp(SSKhpv(BS0pfteil(BS0pfueb(s).tptr + BS0pfueb(s).anzt - 1).stdptr).iPtrHP).iPtrFalzKz(1)).eSoAluFib
                                Else
                                    peEinAlu(1) = SSKhpfakz(SSKhp(SSKhpv(BS0pfteil(BS0pfueb(s).tptr + BS0pfueb(s).anzt - 1).stdptr).iPtrHP).iPtrFalzKz(1)).eSoAlu
                                End If
                            End If
                            ' The post part index is offset by 1000 so the caller can tell a post
                            ' division (> 1000) from a coupling (1 to 1000) and strip the offset
                            ' again. Unlike the coupling branch, the system's own bVarBreite is
                            ' not tested first.
                            For iElement = 2 To CShort(SSKevsys(BS0pfueb(s).sptr).iAnz - 1)
                                If SSKevsys(BS0pfueb(s).sptr).tStk(iElement).bVarBreite Then
                                    piIdxVarProfil = CShort(1000 + BS0pfueb(s).tptr + iElement - 1)
                                    Exit For
                                End If
                            Next iElement
                            Exit For 'Schleife abbrechen
                        End If
                    Next s
                End If
            End If
        End If

        '----------------------------
        ' Einleger

        If pbMitEinleger Then

            ' Bereich A
            lnSnr1 = CShort(1000 + piPnr)
            ' Region A uses snr 1000 + profile number and region B uses 2000 + profile number,
            ' matching the numbering of the frame entries.
            lnSnr2 = lnSnr1
            ' The wood-side call (True, BS1 arrays) runs for both sides. For "H" its result
            ' becomes the region width directly.
            MBRA_AluAussenBzglHolzInnen_Abzug_ZulFelder(True, lnSnr1, lnSnr2, lnZulfeldAnz, lZulfeld, False, lEinstbaualu(0))
            leBreiteEinlHolz = MBRA_AluAussenBzglHolzInnen_Abzug_BreiteEinlegerBereich(True, lnSnr2, lnZulfeldAnz, lZulfeld, _
                                                                                       BS1felds, BS1fz, BS1bldfelds, BS1bldfeldsteil, _
                                                                                       0, liNr, 0)
            If psKz = "H" Then
                peBreiteEinl(0) = leBreiteEinlHolz
            Else
                ' The current aluminium value is passed into the visible-side width calculation
                ' and written back to peEinAlu afterwards, so any change the call makes to it
                ' reaches the caller.
                leEinAlu = peEinAlu(0)
                MBRA_AluAussenBzglHolzInnen_Abzug_ZulFelder(False, lnSnr1, lnSnr2, lnZulfeldAnz, lZulfeld, False, 0)
                leBreiteEinlSicht = MBRA_AluAussenBzglHolzInnen_Abzug_BreiteEinlegerBereich(False, lnSnr1, lnZulfeldAnz, lZulfeld, _
                                                                                            BS2felds, BS2fz, BS2bldfelds, BS2bldfeldsteil, _
                                                                                            leEinAlu, liNr, 0)
                peBreiteEinl(0) = leBreiteEinlSicht
                peEinAlu(0) = leEinAlu
            End If

            ' Bereich B
            lnSnr1 = CShort(2000 + piPnr)
            lnSnr2 = lnSnr1
            ' Region B repeats region A with snr 2000 + profile number and index 1 of every result
            ' array.
            MBRA_AluAussenBzglHolzInnen_Abzug_ZulFelder(True, lnSnr1, lnSnr2, lnZulfeldAnz, lZulfeld, False, lEinstbaualu(1))
            leBreiteEinlHolz = MBRA_AluAussenBzglHolzInnen_Abzug_BreiteEinlegerBereich(True, lnSnr2, lnZulfeldAnz, lZulfeld, _
                                                                                       BS1felds, BS1fz, BS1bldfelds, BS1bldfeldsteil, _
                                                                                       0, liNr, 0)
            If psKz = "H" Then
                peBreiteEinl(1) = leBreiteEinlHolz
            Else
                leEinAlu = peEinAlu(1)
                MBRA_AluAussenBzglHolzInnen_Abzug_ZulFelder(False, lnSnr1, lnSnr2, lnZulfeldAnz, lZulfeld, False, 0)
                leBreiteEinlSicht = MBRA_AluAussenBzglHolzInnen_Abzug_BreiteEinlegerBereich(False, lnSnr1, lnZulfeldAnz, lZulfeld, _
                                                                                            BS2felds, BS2fz, BS2bldfelds, BS2bldfeldsteil, _
                                                                                            leEinAlu, liNr, 0)
                peBreiteEinl(1) = leBreiteEinlSicht
                peEinAlu(1) = leEinAlu
            End If

        Else

            ' Berechnung der Einlageraluminiumsgesamtstaerke
            lnSnr1 = CShort(1000 + piPnr)
            ' Without inlays only the installation aluminium of both regions is collected.
            ' peBreiteEinl is left unchanged.
            lnSnr2 = lnSnr1
            MBRA_AluAussenBzglHolzInnen_Abzug_ZulFelder(True, lnSnr1, lnSnr2, lnZulfeldAnz, lZulfeld, False, lEinstbaualu(0))
            lnSnr1 = CShort(2000 + piPnr)
            lnSnr2 = lnSnr1
            MBRA_AluAussenBzglHolzInnen_Abzug_ZulFelder(True, lnSnr1, lnSnr2, lnZulfeldAnz, lZulfeld, False, lEinstbaualu(1))

        End If 'Mit Einleger

        ' The installation aluminium is added in every path, also for "H" calls, where peEinAlu
        ' otherwise keeps its incoming values.
        peEinAlu(0) = CSng(peEinAlu(0) + lEinstbaualu(0))
        peEinAlu(1) = CSng(peEinAlu(1) + lEinstbaualu(1))

        ' The result is the width chosen by the stiffening bits, not peGesamtBreite.
        Breitebestimmen = leBreiteRu

        ' Rückgabe des letzten bearbeiteten Fehlermoduls
        csFehlerzeile = lnFehlzeile_zwschsp

    End Function 'Breitebestimmen

    ''' <summary>
    ''' Runs over all profiles of the wood layer and rebuilds width and coordinates of the profile
    ''' with the same index in the visible layer. BS1 and BS2 profile lists are therefore expected
    ''' to share indices.
    ''' </summary>
    Public Sub PfostenRichtungausHolz(ByRef BS1zprs As Short, _
                                      ByRef BS1prs() As Tprs, _
                                      ByRef BS2zprs As Short, _
                                      ByRef BS2prs() As Tprs, _
                                      ByRef BS2zwbld() As Tzwblendrahmen, _
                                      ByRef BS2zpfu As Short, _
                                      ByRef BS2pfueb() As Tkopplungueberblick, _
                                      ByRef BS2pfteil() As Tkopplungteil)

        Dim lnFehlzeile_zwschsp As Integer
        Dim ln1 As Short, ln2 As Short
        Dim s3 As Short
        Dim s4 As Short
        Dim lnSeite As Short
        Dim lnVorgaenger, lnnachfolger As Short
        Dim lnZwbldIndex As Short
        Dim lnVerschiebSchnittAnz As Short
        Dim lnPfostenteilPtr As Short
        Dim lnUebPtr As Short
        Dim lnFeldNr(2) As Short

        Dim lbRichtungrechts, lbrichtungoben, lbZeigtAussen As Boolean

        ' Abfrage, ob Profil oder Pfostenteilung-Holz oder Glas.
        Dim lbHolzBreite, lbSichtBreite As Boolean
        Dim lbUpdateBlendrahmen As Boolean

        ' These receive the intersection points from Verschiebungsschnitt. Only index 1 is read.
        Dim leStegVorgaengerEx(3) As Single
        Dim leStegVorgaengerEy(3) As Single

        Dim leGesamtBreiteRa As Single
        Dim leBreiteBerechnet As Single
        Dim leAllgerZuwaschbreite As Single
        Dim leBreiteLORa As Single
        Dim leBreiteRURa As Single
        Dim leVerschiebsteg As Single

        ' Index 0 holds the wood total width and index 1 the visible total width, both set by the
        ' two Breitebestimmen calls.
        Dim laZuDiff(1) As Single
        ' Passed as peEinAlu to both calls, so the values read later are those the "K" call
        ' leaves.
        Dim laZuWerteAlu(1) As Single
        ' Region A and B widths from the wood ("H") call.
        Dim laAnWerteAlu(1) As Single
        ' Region A and B widths from the visible ("K") call.
        Dim laAnDiff(1) As Single

        Dim leAchse1 As Single
        Dim leAchse2 As Single

        Dim leEchtkoordSchnittpunkt As New echtkoord
        Dim leDeltax As Single, leDeltay As Single 'Parameter für Lot

        Dim lsRichtung As String = String.Empty

        Dim UpdBldZeileNeuaendern As New Datenausbldupdate

        ' Varibale fuer Koppelfehler.
        Dim lnFehlerModulID, lnFehlerParameter As Short

        ' Fehlerzeile vom Programmaufruf merken zur Rückgabe vor dem Exit Sub
        lnFehlzeile_zwschsp = csFehlerzeile

        ' Fehlerzeile schreiben.
        csFehlerzeile = 6090004

        ' Definieren der Fehlervariablen.
        lnFehlerModulID = 4

        ' Fehlerdatei loeschen.
        lnFehlerParameter = ALLG_FEHL_KlassNr(CShort(20 + lnFehlerModulID), 99)
        ' Clears the stored errors for this error class before the loop logs new ones under the
        ' same lnFehlerParameter.
        ALLG_FEHL_loeschen(5, lnFehlerParameter, lnFehlerParameter, 0, 8140)


        '########################################
        '##      Update Teilende
        '########################################

        If gbKopplungUanHanpassen Then
            ' When gbKopplungUanHanpassen is set, every coupling in both layers has its first and
            ' last part re-read from the frame update list before any width is calculated.
            For ln1 = 1 To BS1kz.kpu
                For ln2 = 1 To BS1koppueb(ln1).anzt

                    'Breite der Teilungen Update
                    Select Case ln2

                        ' Select Case takes the first matching case, so a coupling with anzt = 1
                        ' only gets the top (1000 + pnr) update and never the bottom one.
                        Case 1  'Blendrahmen oben
                            ' The record is preset with the current width. Whatever breite holds
                            ' after the search becomes the part's new width.
                            UpdBldZeileNeuaendern.breite = BS1koppteil(BS1koppueb(ln1).tptr).breite
                            UpdBldZeileNeuaendern.ptr(1) = 0
                            Rahmenaenderungensuchen(UpdBldZeileNeuaendern, 1, _
                                                    35, -1, "B", _
                                                    1000 + BS1koppueb(ln1).pnr, " ", " ", 0, _
                                                    BS1z.rahmupd, BS1bldupd, False, False)

                            ' The overview width changes by the same difference as the part: 120
                            ' with a part going from 20 to 25 gives 125. This must run before the
                            ' next line overwrites the old part width.
                            BS1koppueb(ln1).breite = BS1koppueb(ln1).breite - BS1koppteil(BS1koppueb(ln1).tptr).breite + UpdBldZeileNeuaendern.breite
                            BS1koppteil(BS1koppueb(ln1).tptr).breite = UpdBldZeileNeuaendern.breite

                        ' The bottom part is updated through snr 2000 + pnr, mirroring the top
                        ' part.
                        Case BS1koppueb(ln1).anzt   'Blendrahmen unten
                            UpdBldZeileNeuaendern.breite = BS1koppteil(BS1koppueb(ln1).tptr + BS1koppueb(ln1).anzt - 1).breite
                            UpdBldZeileNeuaendern.ptr(1) = 0
                            Rahmenaenderungensuchen(UpdBldZeileNeuaendern, 1, _
                                                    35, -1, "B", _
                                                    2000 + BS1koppueb(ln1).pnr, " ", " ", 0, _
                                                    BS1z.rahmupd, BS1bldupd, False, False)

                            BS1koppueb(ln1).breite = BS1koppueb(ln1).breite - BS1koppteil(BS1koppueb(ln1).tptr + BS1koppueb(ln1).anzt - 1).breite + UpdBldZeileNeuaendern.breite
                            BS1koppteil(BS1koppueb(ln1).tptr + BS1koppueb(ln1).anzt - 1).breite = UpdBldZeileNeuaendern.breite

                    End Select

                Next ln2
            Next ln1

            ' Same refresh for the visible layer, using BS2 update records.
            For ln1 = 1 To BS2kz.kpu
                For ln2 = 1 To BS2koppueb(ln1).anzt

                    'Breite der Teilungen Update
                    Select Case ln2

                        Case 1  'Blendrahmen oben
                            UpdBldZeileNeuaendern.breite = BS2koppteil(BS2koppueb(ln1).tptr).breite
                            UpdBldZeileNeuaendern.ptr(1) = 0
                            Rahmenaenderungensuchen(UpdBldZeileNeuaendern, 1, _
                                                    35, -1, "B", _
                                                    1000 + BS2koppueb(ln1).pnr, " ", " ", 0, _
                                                    BS2z.rahmupd, BS2bldupd, False, False)

                            BS2koppueb(ln1).breite = BS2koppueb(ln1).breite - BS2koppteil(BS2koppueb(ln1).tptr).breite + UpdBldZeileNeuaendern.breite
                            BS2koppteil(BS2koppueb(ln1).tptr).breite = UpdBldZeileNeuaendern.breite

                        Case BS2koppueb(ln1).anzt   'Blendrahmen unten
                            UpdBldZeileNeuaendern.breite = BS2koppteil(BS2koppueb(ln1).tptr + BS2koppueb(ln1).anzt - 1).breite
                            UpdBldZeileNeuaendern.ptr(1) = 0
                            Rahmenaenderungensuchen(UpdBldZeileNeuaendern, 1, _
                                                    35, -1, "B", _
                                                    2000 + BS2koppueb(ln1).pnr, " ", " ", 0, _
                                                    BS2z.rahmupd, BS2bldupd, False, False)

                            BS2koppueb(ln1).breite = BS2koppueb(ln1).breite - BS2koppteil(BS2koppueb(ln1).tptr + BS2koppueb(ln1).anzt - 1).breite + UpdBldZeileNeuaendern.breite
                            BS2koppteil(BS2koppueb(ln1).tptr + BS2koppueb(ln1).anzt - 1).breite = UpdBldZeileNeuaendern.breite

                    End Select

                Next ln2
            Next ln1
        End If

        '########################################
        '##      Berechnen der Breiten von Holz und Sicht

        For ln1 = 1 To BS1zprs
            ' Resets aluminium and region values of both regions for each profile. laZuDiff is not
            ' reset because both calls assign it.
            ln2 = 0
            Do
                laZuWerteAlu(ln2) = 0
                laAnWerteAlu(ln2) = 0
                laAnDiff(ln2) = 0
                ln2 += 1S
            Loop Until ln2 > 1

            ' The visible width is treated as Sicht width only when the visible profile lacks bit
            ' 4, which Breitebestimmen treats as Staende.
            lbSichtBreite = ((Asc_C(BS2prs(ln1).kz) And 4) = 0)

            ' Always True, so both Breitebestimmen calls below run with inlays and fill the region
            ' widths.
            lbHolzBreite = True

            'Pfostenrichtung aus Holz uebernehmen
            s3 = CShort(Asc_C(BS1prs(ln1).kz) And 91)
            ' Clears the bits of mask 91 (1, 2, 8, 16 and 64) in the visible kz and then copies
            ' the same bits from the wood kz, so direction and side flags follow the wood layer.
            ALLG_SetzeBit(BS2prs(ln1).kz, 91, 0)
            ALLG_SetzeBit(BS2prs(ln1).kz, s3, 1)

            ' Profiles with bit 1 set in the wood kz are skipped completely and keep their visible
            ' width and coordinates.
            If (Asc_C(BS1prs(ln1).kz) And 1) <> 1 Then

                'Gesamtbreiteberechnung
                leGesamtBreiteRa = Breitebestimmen("H", lbHolzBreite, ln1, BS1prs(ln1), _
                                                   BS1z.bld, BS1bld, BS1kz.kpu, BS1koppueb, BS1koppteil, _
                                                   BS2zpfu, BS2pfueb, BS2pfteil, _
                                                   laZuWerteAlu, laZuDiff(0), _
                                                   0, 0, leBreiteLORa, leBreiteRURa, laAnWerteAlu)

                ' This call resets and then fills lnPfostenteilPtr and lnUebPtr, so the checks
                ' below only see values found for this profile. It also overwrites leBreiteLORa
                ' and leBreiteRURa with the visible part widths.
                leBreiteBerechnet = Breitebestimmen("K", lbHolzBreite, ln1, BS2prs(ln1), _
                                                    BS2z.bld, BS2bld, BS2kz.kpu, BS2koppueb, BS2koppteil, _
                                                    BS2zpfu, BS2pfueb, BS2pfteil, _
                                                    laZuWerteAlu, laZuDiff(1), _
                                                    lnPfostenteilPtr, lnUebPtr, leBreiteLORa, leBreiteRURa, laAnDiff)

                ' Width difference between the layers, for example a wood total of 100, aluminium
                ' 2 + 2, wood regions 3 + 3, visible total 90 and visible regions 4 + 4 give 100 +
                ' 4 + 6 - 90 - 8 = 12.
                leAllgerZuwaschbreite = laZuDiff(0) + laZuWerteAlu(0) + laZuWerteAlu(1) + laAnWerteAlu(0) + laAnWerteAlu(1) - laZuDiff(1) - laAnDiff(0) - laAnDiff(1)

                'Richtung eines Profils ist immer noch von Holz Richtung Sicht (steht noch vor der Wende)
                lsRichtung = CType(Richtung(BS1prs(ln1).koord.ax, BS1prs(ln1).koord.ay, _
                                                 BS1prs(ln1).koord.ex, BS1prs(ln1).koord.ey, 0.0), String)
                ' Bits 8, 16 and 64 were just copied into the visible kz, so both layers agree on
                ' them.
                lbRichtungrechts = (Asc_C(BS1prs(ln1).kz) And 8) = 8
                lbrichtungoben = (Asc_C(BS1prs(ln1).kz) And 16) = 16
                lbZeigtAussen = (Asc_C(BS1prs(ln1).kz) And 64) = 0

                ' The shift keeps one side of the profile in place. Right uses index 1 values, up
                ' uses index 0 values negated, and otherwise the profile is centred on half of
                ' each width.
                If lbRichtungrechts Then
                    If lbSichtBreite Then
                        ' Example: wood 100, region 3, aluminium 2, visible region 4, visible
                        ' width 90 give a shift of 100 + 3 + 2 - 4 - 90 = 11.
                        leVerschiebsteg = leGesamtBreiteRa + laAnWerteAlu(1) + laZuWerteAlu(1) - laAnDiff(1) - leBreiteBerechnet
                    Else
                        leVerschiebsteg = leGesamtBreiteRa + laZuWerteAlu(1) - leBreiteBerechnet
                    End If
                ElseIf lbrichtungoben Then
                    If lbSichtBreite Then
                        leVerschiebsteg = -leGesamtBreiteRa - laAnWerteAlu(0) - laZuWerteAlu(0) + laAnDiff(0) + leBreiteBerechnet
                    Else
                        leVerschiebsteg = -leGesamtBreiteRa - laZuWerteAlu(0) + leBreiteBerechnet
                    End If
                Else
                    'Mitte
                    leVerschiebsteg = -(leGesamtBreiteRa / 2) - laAnWerteAlu(0) - laZuWerteAlu(0) + (leBreiteBerechnet / 2) + laAnDiff(0)
                    ' In the centred case, half of the width difference is added only when a
                    ' variable-width part was found.
                    If lnPfostenteilPtr > 0 Then
                        leVerschiebsteg = leVerschiebsteg + (leAllgerZuwaschbreite / 2)
                    End If
                End If

                'neue Breite
                If lnPfostenteilPtr > 1000 Then
                    'Pfostenteilung
                    BS2prs(ln1).breite = BS2prs(ln1).breite + leAllgerZuwaschbreite
                    ' Profile, post overview and post part all grow by the same difference so
                    ' their widths stay consistent. The 1000 offset added by Breitebestimmen is
                    ' removed before the part array is indexed.
                    BS2pfueb(lnUebPtr).breite = BS2pfueb(lnUebPtr).breite + leAllgerZuwaschbreite
                    lnPfostenteilPtr -= 1000S
                    BS2pfteil(lnPfostenteilPtr).breite = BS2pfteil(lnPfostenteilPtr).breite + leAllgerZuwaschbreite
                    ' A part narrower than 0.5 is logged as an error, but the new width is kept
                    ' and processing goes on.
                    If BS2pfteil(lnPfostenteilPtr).breite < 0.5 Then
                        ALLG_FEHL_aufnehmen(1, lnFehlerParameter, lnPfostenteilPtr, CStr(BS2pfteil(lnPfostenteilPtr).breite), 8140, False)
                        ALLG_FEHL_aufnehmen(2, 400, 0, "", 8140, False)
                        ALLG_FEHL_auswerten(0)
                    End If
                    BS2pfteil(lnPfostenteilPtr).eAnsBreite = BS2pfteil(lnPfostenteilPtr).eAnsBreite + leAllgerZuwaschbreite
                    ' Runs after breite was changed, so the frame update receives the new part
                    ' width.
                    BreitePfostenteilUpdaten(lnUebPtr, lnPfostenteilPtr)
                ElseIf lnPfostenteilPtr > 0 Then
                    'Kopplung
                    BS2koppueb(lnUebPtr).breite = laZuDiff(1) + leAllgerZuwaschbreite
                    ' dmml and dmmr are half the new total width minus the top or bottom part
                    ' width: a total of 130 with a top part of 20 gives 45.
                    BS2koppueb(lnUebPtr).dmml = BS2koppueb(lnUebPtr).breite / 2 - leBreiteLORa
                    BS2koppueb(lnUebPtr).dmmr = BS2koppueb(lnUebPtr).breite / 2 - leBreiteRURa
                    BS2koppteil(lnPfostenteilPtr).breite = BS2koppteil(lnPfostenteilPtr).breite + leAllgerZuwaschbreite
                    ' For couplings the width error is only logged when the visible layer has
                    ' frame entries.
                    If BS2koppteil(lnPfostenteilPtr).breite < 0.5 AndAlso BS2z.bld > 0 Then
                        ALLG_FEHL_aufnehmen(1, lnFehlerParameter, lnPfostenteilPtr, CStr(BS2koppteil(lnPfostenteilPtr).breite), 8140, False)
                        ALLG_FEHL_aufnehmen(2, 400, 0, "", 8140, False)
                        ALLG_FEHL_auswerten(0)
                    End If
                    BS2koppteil(lnPfostenteilPtr).eAnsBreite = BS2koppteil(lnPfostenteilPtr).eAnsBreite + leAllgerZuwaschbreite
                End If

                'bei Richtung nach links den Verschiebungsvektor umkehren
                If lbZeigtAussen And (lsRichtung = "4") Then
                    ' An outward-pointing profile with direction "4" gets the opposite shift.
                    leVerschiebsteg = -leVerschiebsteg
                End If

                'Verschiebung der Achsen
                leAchse1 = 0
                ' With a shift of zero both axis offsets stay 0, and the visible coordinates are
                ' plain copies of the wood coordinates.
                leAchse2 = 0
                If leVerschiebsteg <> 0 Then ParallelPunkt(lsRichtung, BS1prs(ln1).koord, leVerschiebsteg, leAchse1, leAchse2, False)

                'Neue Koordinaten in BS2
                BS2prs(ln1).koord.ax = BS1prs(ln1).koord.ax + leAchse1
                BS2prs(ln1).koord.ex = BS1prs(ln1).koord.ex + leAchse1
                BS2prs(ln1).koord.ay = BS1prs(ln1).koord.ay + leAchse2
                BS2prs(ln1).koord.ey = BS1prs(ln1).koord.ey + leAchse2

                'Update Zwischenblendrahmen
                If (lbRichtungrechts) Or (lbrichtungoben) Then

                    ' Once set, the flag stays set for all later profiles, and the frame update
                    ' after the loop runs once.
                    lbUpdateBlendrahmen = True

                    '--------------------------------------------
                    'Koordinaten des Profils auf den Vorgänger bzw.
                    'Nachfolger Zwischenblendrahmen ermitteln

                    For ln2 = 1 To BSiz.idbp
                        ' Every entry linking this profile to an intermediate frame element is
                        ' processed, not only the first one.
                        If BSidbp(ln2).pnr = ln1 Then
                            lnZwbldIndex = BSidbp(ln2).bldnr

                            ' Drops a perpendicular from the frame element's start point onto the
                            ' new profile axis. leDeltax and leDeltay receive the foot point.
                            Lot(BS2prs(ln1).koord.ax, BS2prs(ln1).koord.ay, _
                                BS2prs(ln1).koord.ex, BS2prs(ln1).koord.ey, _
                                BS2zwbld(lnZwbldIndex).aussen.ax, BS2zwbld(lnZwbldIndex).aussen.ay, _
                                leDeltax, leDeltay)

                            'Abstand und Seite des Lotpunktes zum Zwischenblendrahmen
                            lnSeite = Vonrechtsoderlinks("O", 0, BS2zwbld(lnZwbldIndex).aussen.ax, BS2zwbld(lnZwbldIndex).aussen.ay, _
                                                         BS2zwbld(lnZwbldIndex).aussen.ex, BS2zwbld(lnZwbldIndex).aussen.ey, _
                                                         leDeltax, leDeltay)
                            ' leVerschiebsteg is reused for the frame shift. This works because
                            ' the profile coordinates have already been written.
                            leVerschiebsteg = AbstandAnachB(BS2zwbld(lnZwbldIndex).aussen.ax, BS2zwbld(lnZwbldIndex).aussen.ay, leDeltax, leDeltay)
                            ' The side result -1 turns the distance into a shift in the opposite
                            ' direction.
                            If lnSeite = -1 Then
                                leVerschiebsteg = -leVerschiebsteg
                            End If

                            '--------------------------------------------
                            'Master und Slavelinien des Zwischenblendrahmen
                            'ParallelVerschieben

                            'Vorgaenger bestimmen
                            lnVorgaenger = Vorgaengerzwbld(lnZwbldIndex, 2, BS2zwbld)
                            ' Intersects the unshifted predecessor with the shifted current
                            ' element. A single valid point (s4 = 1) becomes the new start of the
                            ' element.
                            s4 = Verschiebungsschnitt(String.Empty, CStr(BS2zwbld(lnVorgaenger).typ), CStr(BS2zwbld(lnVorgaenger).kurs), _
                                                      BS2zwbld(lnVorgaenger).aussen, BS2zwbld(lnVorgaenger).ptr, _
                                                      0, CStr(BS2zwbld(lnZwbldIndex).typ), CStr(BS2zwbld(lnZwbldIndex).kurs), _
                                                      BS2zwbld(lnZwbldIndex).aussen, BS2zwbld(lnZwbldIndex).ptr, _
                                                      leVerschiebsteg, 0, _
                                                      leStegVorgaengerEx, leStegVorgaengerEy, lnVerschiebSchnittAnz, _
                                                      lnFeldNr)

                            If s4 = 1 Then
                                'Punkt 1 passt
                                leEchtkoordSchnittpunkt.ax = ALLG_Runden(leStegVorgaengerEx(1), 3)
                                leEchtkoordSchnittpunkt.ay = ALLG_Runden(leStegVorgaengerEy(1), 3)
                            End If

                            'Nachfolgendes Zwischenblendrahmenelement bestimmen
                            lnnachfolger = Nachfolgerzwbld(lnZwbldIndex, 2, BS2zwbld)

                            'Nachfolgerzwischenblendrahmenelement verschieben.
                            s4 = Verschiebungsschnitt(String.Empty, CStr(BS2zwbld(lnZwbldIndex).typ), CStr(BS2zwbld(lnZwbldIndex).kurs), _
                                                      BS2zwbld(lnZwbldIndex).aussen, BS2zwbld(lnZwbldIndex).ptr, _
                                                      leVerschiebsteg, CStr(BS2zwbld(lnnachfolger).typ), CStr(BS2zwbld(lnnachfolger).kurs), _
                                                      BS2zwbld(lnnachfolger).aussen, BS2zwbld(lnnachfolger).ptr, _
                                                      0, 0, _
                                                      leStegVorgaengerEx, leStegVorgaengerEy, lnVerschiebSchnittAnz, _
                                                      lnFeldNr)

                            ' Shifted current element against the unshifted successor. Here the
                            ' single valid point becomes the new end.
                            If s4 = 1 Then
                                'Punkt 1 passt
                                leEchtkoordSchnittpunkt.ex = ALLG_Runden(leStegVorgaengerEx(1), 3)
                                leEchtkoordSchnittpunkt.ey = ALLG_Runden(leStegVorgaengerEy(1), 3)
                            End If

                            'Neue Koordinaten in Struct BS2zwbld eintragen
                            BS2zwbld(lnZwbldIndex).aussen = leEchtkoordSchnittpunkt.Clone()

                            'Verschiebung Vorgaenger
                            BS2zwbld(lnVorgaenger).aussen.ex = leEchtkoordSchnittpunkt.ax
                            ' Predecessor end and successor start are moved onto the new ends, so
                            ' the chain of intermediate frame elements stays connected.
                            BS2zwbld(lnVorgaenger).aussen.ey = leEchtkoordSchnittpunkt.ay

                            'Verschiebung Nachfolger
                            BS2zwbld(lnnachfolger).aussen.ax = leEchtkoordSchnittpunkt.ex
                            BS2zwbld(lnnachfolger).aussen.ay = leEchtkoordSchnittpunkt.ey

                        End If
                    Next ln2

                End If

            End If 'Holzbreite

        Next ln1 '  Next Profil


        ' Called once after all profiles, and only if at least one profile pointed right or up.
        If lbUpdateBlendrahmen Then
            'Zwischenblendrahmenupdate aufrufen.
            'Ueberpruefen ob Verknuepfung passt und evtl. anpassen.
            MBAD_blendrahmen(2, BS2z, BS2zwbld, BS2aufdf, BS2aufd, BS2iverb, _
                             BS2zkverb, BS2bldupd, True)

        End If

        'Fehlerzeile zurueckschreiben.
        csFehlerzeile = lnFehlzeile_zwschsp

    End Sub 'PfostenRichtungausHolz


    ''' <summary>
    ''' Writes the current width of post part piIdx into the frame update list as a "T" entry that
    ''' belongs to overview entry piIdxUeb.
    ''' </summary>
    Public Sub BreitePfostenteilUpdaten(ByVal piIdxUeb As Short, ByVal piIdx As Short)

        Dim lnFehlzeile_zwschsp As Integer

        Dim lsBedienFeldnr As String
        Dim ltDatenausbldupdateNeu As Datenausbldupdate
        Dim ltDatenausbldupdate As Datenausbldupdate

        'Fehlerzeile vom Programmaufruf merken zur Rückgabe vor dem Exit Sub
        lnFehlzeile_zwschsp = csFehlerzeile

        'Fehlerzeile schreiben.
        csFehlerzeile = 6090006

        lsBedienFeldnr = String.Empty

        ltDatenausbldupdateNeu = New Datenausbldupdate
        ' The old record carries stdptr, both corner characters and the width. Since the caller
        ' has already changed the width, old and new records hold the same breite.
        ltDatenausbldupdate = New Datenausbldupdate With {.breite = BS2pfteil(piIdx).breite}
        ltDatenausbldupdate.ptr(1) = BS2pfteil(piIdx).stdptr
        ltDatenausbldupdate.ptr(3) = (Asc_C(BS2pfteil(piIdx).eckptr(1)))
        ltDatenausbldupdate.ptr(4) = (Asc_C(BS2pfteil(piIdx).eckptr(2)))

        ' The part's running number becomes a one-character field number for the update entry.
        lsBedienFeldnr = CStr(StringTools.Chr(BS2pfteil(piIdx).lfdnr))

        ltDatenausbldupdateNeu.breite = BS2pfteil(piIdx).breite
        ' Only breite is set in the new record. All reference data comes from the old record.
        Rahmenaenderungupdate(ltDatenausbldupdate, ltDatenausbldupdateNeu, 3, 1, "T", _
                              piIdxUeb, lsBedienFeldnr, "", _
                              BS2z.rahmupd, BS2bldupd, 0)

        'Fehlerzeile schreiben.
        csFehlerzeile = lnFehlzeile_zwschsp

    End Sub

End Module
