' Checks finished profile widths of the current construction against each profile's lower and
' upper limits (eBrMinMax(0) and eBrMinMax(1)), and records one error entry with code 8065 under a
' single error class for every part outside its range. The first pass walks each BS1zwbld entry.
' It gathers the matching BS1bld or BS1prs profiles and the BS1aufd sash profiles into pruefListe,
' stacks their outer and inner distances, fetches fold heights through
' PLSB_FertigbreiteMinMax_HoleFalzHoehen and then checks each entry with its dependent deductions.
' Later passes check coupling parts, BS1prs parts, infill strips, fields, glazing bars and VSSC
' field sides in turn. Where iBrCheck is 2, the lower limit is compared with the width less fold
' or set-back deductions, while the upper limit always sees the full width.
Option Explicit On
Imports Telbetra.Construction.Types

Partial Module erf050

  '----------------------------------------------------------------------------
  'Fertigbreiten tlw. nutfalzabhängig
  Public Sub PLSB_FertigbreiteMinMax()
    ' The previous csFehlerzeile value is put back at the very end, so callers see their own value
    ' again after this routine returns normally.
    Dim iAltFehlerzeile As Integer = csFehlerzeile
    csFehlerzeile = 6015132
    Dim i, i1, i3 As Short
    Dim kl_Bs, kl_A As Short
    Dim iAussenProfil As Short
    Dim bl_klappe, bl_feldKlappe As Boolean
    Dim ptrQs(1) As Short
    Dim rl_Nutfalzhoehe2(1) As Single
    Dim psBs_prfq As Short
    Dim klfehlnr, i2, i4, i5, i6, i7, i8, pi1 As Short
    Dim pruefBreite, eBreite, pallg_alt As Single
    Dim az As String
    Dim pb_istdurchdacht As Boolean

    Dim pruefListe(1) As ProfilPruefListe
    Utility.Initialize(pruefListe)
    Dim Profilnummer As String = ""
    '
    'Fehlererzeugung. Aufruf mit 0,0 macht Gehäuse
    klfehlnr = ALLG_FEHL_KlassNr(11, 109)  'Variante
    ALLG_FEHL_loeschen(1, klfehlnr, klfehlnr, 0, 0)
    '
    If BSrollallg(1).iPtrKasten > 0 Then
      ' The outer profile pointer is looked up again only when gbAussenProfilKastenNeuLesen is
      ' set, and clearing the flag lets later calls reuse the stored iStdPtr.
      If gbAussenProfilKastenNeuLesen Then
        SRSkasten(SRSz.iKasten).iStdPtr = STDH_Laengsprofil(21, SRSkasten(SRSz.iKasten).sAussenProfil)
        gbAussenProfilKastenNeuLesen = False
      End If
      ' iAussenProfil stays 0 when no box pointer is set, which keeps pb_istdurchdacht False
      ' further down.
      iAussenProfil = SRSkasten(BSrollallg(1).iPtrKasten).iStdPtr
    End If
    '
    For kl_Bs = 1 To BS1z.zwbld
      ' pruefListe is rebuilt from scratch for each entry, and i3 counts its used slots starting
      ' at 1, so slot 0 stays unused.
      pb_istdurchdacht = False
      i3 = 0
      ReDim pruefListe(1)
      Utility.Initialize(pruefListe)
      If gtSonder.bNutFalzAktiv OrElse (BS1zwbld(kl_Bs).typ & BS1zwbld(kl_Bs).kurs) = "l7" Then

        ' "l3" can never equal "l7", so this test only passes when gtSonder.bNutFalzAktiv is set,
        ' and pb_istdurchdacht then also needs a known outer profile.
        If (BS1zwbld(kl_Bs).typ & BS1zwbld(kl_Bs).kurs) = "l3" Then 'Durchgangsholmfenster Nutfalzhöhe ermitteln
          If iAussenProfil > 0 Then
            pb_istdurchdacht = True
          End If
        End If
      End If

      ' kl_A is the owner number matched against BS1bld(..).snr. It stays the entry's own number
      ' unless bit 16 of its kz links it to a BS1prs profile; in that case the first BSidbp entry
      ' with this bldnr gives 1000 plus its pnr.
      kl_A = kl_Bs 'Ersatz A
      If (Asc_C(BS1zwbld(kl_Bs).kz) And 16) > 0 Then
        For i = 1 To BSiz.idbp
          If BSidbp(i).bldnr = kl_Bs Then
            psBs_prfq = BSidbp(i).pnr
            kl_A = 1000 + psBs_prfq
            If (Asc_C(BS1prs(psBs_prfq).kz) And 4) > 0 Then
              Exit For
            End If
            Exit For
          End If
        Next                                       'Aussenstrecken prüfen
      End If
      ' When kl_A is 0, the BS1prs profile is added as a single list entry. The code then looks
      ' for the BS1bld segment whose outer edge contains the midpoint of this entry's outer edge,
      ' and its index goes into iIdxA.
      If kl_A = 0 Then
        If BS1prs(psBs_prfq).stdptr < 5000 Then
          i3 = i3 + 1
          ReDim Preserve pruefListe(i3)
          Utility.Initialize(pruefListe)
          pruefListe(i3).iIdx = 1000 + psBs_prfq 'physischer Index im Array BS1prs
          pruefListe(i3).eBreite = BS1prs(psBs_prfq).breite
          pruefListe(i3).bBasisProfil = SSHbldq(BS1prs(psBs_prfq).stdptr).bBasisProfil
          ' Midpoint of the outer edge, e.g. an edge from (0,0) to (800,0) gives (400,0).
          Dim px As Single = (BS1zwbld(kl_Bs).aussen.ax + BS1zwbld(kl_Bs).aussen.ex) / 2
          Dim py As Single = (BS1zwbld(kl_Bs).aussen.ay + BS1zwbld(kl_Bs).aussen.ey) / 2

          For i = 1 To BS1z.bld
            If BS1bld(i).fz <> "F" AndAlso
              (Asc_C(BS1bld(i).kz) And 1) = 0 Then
              If BS1bld(i).snr = kl_A Then
                If BS1bld(i).breite > 0 AndAlso BS1bld(i).stdptr < 1000 Then
                  'Strecke
                  If PunktinStrecke(BS1bld(i).aussen.ax, BS1bld(i).aussen.ay, BS1bld(i).aussen.ex, BS1bld(i).aussen.ey, px, py, False, 0, False) Then
                    pruefListe(i3).iIdxA = i
                    Exit For
                  End If
                End If
              End If
            End If
          Next
        End If
      Else
        ' Collects every non-fill BS1bld profile with kz bit 1 clear, owned by kl_A, with a
        ' positive width and a stdptr below 1000, in array order.
        For i = 1 To BS1z.bld
          If BS1bld(i).fz <> "F" AndAlso 'keine Füllung
            (Asc_C(BS1bld(i).kz) And 1) = 0 Then 'nur unten, kein Überschlag
            If BS1bld(i).snr = kl_A Then
              If BS1bld(i).breite > 0 AndAlso BS1bld(i).stdptr < 1000 Then
                i3 = i3 + 1
                ReDim Preserve pruefListe(i3)
                Utility.Initialize(pruefListe)
                ' Stored raw. BS1prs entries carry 1000 plus their index and BS1aufd entries 2000
                ' plus theirs, and the check loop tests above 2000, then above 1000, then above 0
                ' to tell the three sources apart.
                pruefListe(i3).iIdx = i 'physischer Index im Array BS1bld
                pruefListe(i3).eBreite = BS1bld(i).breite
                pruefListe(i3).bBasisProfil = SSHbldq(BS1bld(i).stdptr).bBasisProfil
              End If
            End If
          End If
        Next
      End If
      ' Sash profiles are appended after the frame entries, so every BS1bld or BS1prs entry sits
      ' before every BS1aufd entry in the list; the distance loop below relies on that order.
      If BS1zwbld(kl_Bs).anzaufd > 0 Then   'Profile am Flügelrand kontrollieren
        For i = 1 To BS1z.aufdf
          If BS1aufdf(i) > 0 Then
            If (Asc_C(BS1aufd(BS1aufdf(i)).kz) And 8) = 0 Then 'nicht Rotlock Ausstellsystem 39
              If BS1aufd(BS1aufdf(i)).snr = kl_Bs Then
                i3 = i3 + 1
                ReDim Preserve pruefListe(i3)
                Utility.Initialize(pruefListe)
                pruefListe(i3).iIdx = 2000 + BS1aufdf(i) 'physischer Index im Array BS1aufd
                pruefListe(i3).eBreite = BS1aufd(BS1aufdf(i)).breite
                ' eKoppl comes from the detail record that the profile's SSHaufd entry points to,
                ' and it is subtracted when the next inner profile is stacked.
                pruefListe(i3).eKoppl = SSHaufdi(SSHaufd(BS1aufd(BS1aufdf(i)).stdptr).iPtr).eKoppl
                pruefListe(i3).bBasisProfil = SSHaufd(BS1aufd(BS1aufdf(i)).stdptr).bBasisProfil
              End If
            End If
          End If
        Next
      End If
      ' Flügelindizes aufbauen
      'Abstände berechnen
      'Basisprofil suchen - von oben falzrichtungsbedingt von unten suchen
      i1 = 0 'Flügelindex
      ' i1 ends as the list position of the first sash entry, or 0 when there is none.
      For i = 1 To i3
        If pruefListe(i).iIdx > 2000 Then
          i1 = i
          Exit For
        End If
      Next
      ' With an empty list i3 is 0, so these writes go to the unused slot 0 and the check loop
      ' below runs zero times.
      pruefListe(i3).eAbstAussen = 0 'Letzter Index ist Aussenmaß 
      pruefListe(i3).eAbstInnen = pruefListe(i3).eBreite
      ' Walking inward, each sash entry starts where the next outer one ends, less that one's
      ' coupling overlap, and all frame entries start from the first sash entry the same way.
      ' Example: bld 70, sash 50 with eKoppl 8, sash 60 with eKoppl 10 give slot 3 as 0..60, slot
      ' 2 as 50..100 and slot 1 as 92..162. Because the loop runs downward and frame entries sit
      ' below i1, slot i1 is final before they read it.
      For i = i3 - 1 To 1 Step -1
        ' vom Aussenmass zu innst
        If pruefListe(i).iIdx > 2000 Then 'Fensterflügelprofil
          pruefListe(i).eAbstAussen = pruefListe(i + 1).eAbstInnen - pruefListe(i + 1).eKoppl
          pruefListe(i).eAbstInnen = pruefListe(i).eAbstAussen + pruefListe(i).eBreite
        Else '              sonst der erste am Flügel
          If i1 > 0 Then
            pruefListe(i).eAbstAussen = pruefListe(i1).eAbstInnen - pruefListe(i1).eKoppl
          Else
            pruefListe(i).eAbstAussen = 0
          End If
          pruefListe(i).eAbstInnen = pruefListe(i).eAbstAussen + pruefListe(i).eBreite
        End If
      Next

      ' i8 keeps the full entry count for the check loop, because i3 is narrowed to the
      ' base-profile position next.
      i8 = i3
      i2 = i3
      'Suche in Flügelprofilen ab idx2001
      For i = i3 To 1 Step -1
        If pruefListe(i).iIdx > 2000 Then
          If pruefListe(i).bBasisProfil Then
            i2 = i
            Exit For
          End If
        End If
      Next
      i3 = i2

      'Prüfindex
      If pruefListe(i3).iIdxA > 0 Then
        i2 = pruefListe(i3).iIdxA
      Else
        i2 = pruefListe(i3).iIdx
      End If

      ' i6 and rl_Nutfalzhoehe2 are handed on to every PLSB_FertigbreiteMinMax_NutFalzHoehe call
      ' in the loop below.
      PLSB_FertigbreiteMinMax_HoleFalzHoehen(pb_istdurchdacht, iAussenProfil, i2, i6, rl_Nutfalzhoehe2)

      For i = 1 To i8 'Anzahl über Index
        Profilnummer = ""
        ' pallg_alt holds the full width for the upper-limit test, and pruefBreite holds the
        ' reduced width for the lower-limit test.
        pallg_alt = pruefListe(i).eBreite
        i5 = pruefListe(i).iIdx

        If i5 > 2000 Then 'Fensterflügelprofil
          i2 = pruefListe(i).iIdx - 2000

          If SSHaufd(BS1aufd(i2).stdptr).iBrCheck <> 0 Then
            pruefBreite = pruefListe(i).eBreite
            If SSHaufd(BS1aufd(i2).stdptr).iBrCheck = 2 Then 'abhängig kontrollieren
              ' Sash entries listed after the base-profile position get no fold deduction, so
              ' among sash profiles only the base profile and those before it are checked with the
              ' reduced width.
              If i <= i3 Then 'FlüProfil sollte nur einmal mit Einstand prüfen
                pruefBreite = pruefBreite - PLSB_FertigbreiteMinMax_NutFalzHoehe(i, pruefListe, i6, rl_Nutfalzhoehe2)
              End If
            End If
            ' Only one message is built per entry: a lower-limit failure is reported first, and
            ' the upper limit is reported only when the lower one passes. Example: width 80, fold
            ' deduction 18, limits 65 and 90 give pruefBreite 62, so "<" is reported with 62 and
            ' 65.
            If SSHaufd(BS1aufd(i2).stdptr).eBrMinMax(0) > pruefBreite OrElse SSHaufd(BS1aufd(i2).stdptr).eBrMinMax(1) < pallg_alt Then
              Profilnummer = SSHaufd(BS1aufd(i2).stdptr).profnr.Value
              If SSHaufd(BS1aufd(i2).stdptr).eBrMinMax(0) > pruefBreite Then
                az = "<"
                ALLG_FuelleFehlerwerte(pruefBreite, az, SSHaufd(BS1aufd(i2).stdptr).eBrMinMax(0))
              ElseIf SSHaufd(BS1aufd(i2).stdptr).eBrMinMax(1) < pallg_alt Then
                az = ">"
                ALLG_FuelleFehlerwerte(pallg_alt, az, SSHaufd(BS1aufd(i2).stdptr).eBrMinMax(1))
              End If
              ' Prepends the profile-kind text and the profile number to the current csanzeige.
              csanzeige = gsFertigbreitenProfilart(0) + " " + Profilnummer + " " + csanzeige
              ' The error entry refers to the BS1aufd index with the 2000 offset removed.
              ALLG_FEHL_aufnehmen(1, klfehlnr, i2, csanzeige, 8065, False)
            End If
          End If
        ElseIf i5 > 1000 Then 'Strecke 1000
          i2 = pruefListe(i).iIdx - 1000
          If SSHbldq(BS1prs(i2).stdptr).iBrCheck <> 0 Then
            'Falzhöhe der Strecke abziehen , Einstand abziehen 
            pruefBreite = pruefListe(i).eBreite
            If SSHbldq(BS1prs(i2).stdptr).iBrCheck = 2 Then 'abhängig kontrollieren
              pruefBreite = pruefBreite - PLSB_FertigbreiteMinMax_NutFalzHoehe(i, pruefListe, i6, rl_Nutfalzhoehe2)
              ' Bit 8 of the profile's kz selects 2 instead of 1 as the first argument for the
              ' set-back lookup, which gets the encoded index with the 1000 offset kept.
              If (Asc_C(BS1prs(i2).kz) And 8) > 0 Then 'AStreckenprofil
                i7 = 2
              Else
                i7 = 1
              End If
              pruefBreite = pruefBreite - PLSB_FertigbreiteMinMax_EinstandMasskette(i7, pruefListe(i).iIdx)
            End If
            If SSHbldq(BS1prs(i2).stdptr).eBrMinMax(0) > pruefBreite OrElse SSHbldq(BS1prs(i2).stdptr).eBrMinMax(1) < pallg_alt Then
              Profilnummer = SSHbldq(BS1prs(i2).stdptr).profnr.Value
              If SSHbldq(BS1prs(i2).stdptr).eBrMinMax(0) > pruefBreite Then
                az = "<"
                ALLG_FuelleFehlerwerte(pruefBreite, az, SSHbldq(BS1prs(i2).stdptr).eBrMinMax(0))
              ElseIf SSHbldq(BS1prs(i2).stdptr).eBrMinMax(1) < pallg_alt Then
                az = ">"
                ALLG_FuelleFehlerwerte(pallg_alt, az, SSHbldq(BS1prs(i2).stdptr).eBrMinMax(1))
              End If
              ' Bit 64 of kz picks profile-kind text 8 instead of 7; the BS1prs pass further down
              ' makes the same choice.
              If (Asc_C(BS1prs(i2).kz) And 64) > 0 Then
                csanzeige = gsFertigbreitenProfilart(8) + " " + Profilnummer + " " + csanzeige
              Else
                csanzeige = gsFertigbreitenProfilart(7) + " " + Profilnummer + " " + csanzeige
              End If
              ALLG_FEHL_aufnehmen(1, klfehlnr, i2, csanzeige, 8065, False)
            End If
          End If
        ElseIf i5 > 0 Then 'Sprosse 0=hier bekommt die Sprosse die physische Nummer vorn drangehängt
          i2 = pruefListe(i).iIdx
          If SSHbldq(BS1bld(i2).stdptr).iBrCheck <> 0 Then
            'Falzhöhe der Strecke abziehen , Einstand abziehen 
            pruefBreite = pruefListe(i).eBreite
            If SSHbldq(BS1bld(i2).stdptr).iBrCheck = 2 Then 'abhängig kontrollieren
              pruefBreite = pruefBreite - PLSB_FertigbreiteMinMax_NutFalzHoehe(i, pruefListe, i6, rl_Nutfalzhoehe2)
              ' For BS1bld entries the set-back lookup gets 0 and the raw array index.
              pruefBreite = pruefBreite - PLSB_FertigbreiteMinMax_EinstandMasskette(0, i2)
            End If
            If SSHbldq(BS1bld(i2).stdptr).eBrMinMax(0) > pruefBreite OrElse SSHbldq(BS1bld(i2).stdptr).eBrMinMax(1) < pallg_alt Then
              Profilnummer = SSHbldq(BS1bld(i2).stdptr).profnr.Value
              If SSHbldq(BS1bld(i2).stdptr).eBrMinMax(0) > pruefBreite Then
                az = "<"
                ALLG_FuelleFehlerwerte(pruefBreite, az, SSHbldq(BS1bld(i2).stdptr).eBrMinMax(0))
              ElseIf SSHbldq(BS1bld(i2).stdptr).eBrMinMax(1) < pallg_alt Then
                az = ">"
                ALLG_FuelleFehlerwerte(pallg_alt, az, SSHbldq(BS1bld(i2).stdptr).eBrMinMax(1))
              End If

              csanzeige = gsFertigbreitenProfilart(1) + " " + Profilnummer + " " + csanzeige
              ALLG_FEHL_aufnehmen(1, klfehlnr, i2, csanzeige, 8065, False)
            End If
          End If
        End If
      Next
    Next

    '***********************************************************************
    'nun noch die Koppelteile prüfen
    For i = 1 To BS1kz.kpu
      ' Only coupling records with more than two parts are checked.
      If BS1koppueb(i).anzt > 2 Then '2-Echte Koppelteile nur diese prüfen

        ' Checks indexes tptr+1 through tptr+anzt-2, e.g. tptr 10 and anzt 4 check parts 11 and
        ' 12.
        For i1 = BS1koppueb(i).tptr + 1 To BS1koppueb(i).tptr + (BS1koppueb(i).anzt) - 2
          'innere Rohrkoppelteile kontrollieren
          If SSHevq(BS1koppteil(i1).stdptr).iBrCheck <> 0 Then
            ' No deduction here, so both limits are tested against the same stored width.
            eBreite = BS1koppteil(i1).breite
            pallg_alt = BS1koppteil(i1).breite
            If SSHevq(BS1koppteil(i1).stdptr).eBrMinMax(0) > pallg_alt OrElse SSHevq(BS1koppteil(i1).stdptr).eBrMinMax(1) < eBreite Then
              Profilnummer = SSHevq(BS1koppteil(i1).stdptr).profnr.Value
              If SSHevq(BS1koppteil(i1).stdptr).eBrMinMax(0) > pallg_alt Then
                az = "<"
                ALLG_FuelleFehlerwerte(pallg_alt, az, SSHevq(BS1koppteil(i1).stdptr).eBrMinMax(0))
              ElseIf SSHevq(BS1koppteil(i1).stdptr).eBrMinMax(1) < eBreite Then
                az = ">"
                ALLG_FuelleFehlerwerte(eBreite, az, SSHevq(BS1koppteil(i1).stdptr).eBrMinMax(1))
              End If
              csanzeige = gsFertigbreitenProfilart(6) + " " + Profilnummer + " " + csanzeige
              ALLG_FEHL_aufnehmen(1, klfehlnr, i1, csanzeige, 8065, False)
            End If
          End If
        Next
      End If
    Next

    '***********************************************************************
    'dann nur noch die gebastelten Streckenteile der Flügel prüfen
    'mit Füllungsleiste nur möglich auf der Index der Unterkante
    For i = 1 To BS1z.PRS

      ' Requires bits 1, 4 and 32 of kz all clear, a positive width and a stdptr below 5000.
      If (Asc_C(BS1prs(i).kz) And 37) = 0 AndAlso
          BS1prs(i).breite > 0 AndAlso
          BS1prs(i).stdptr < 5000 Then
        If SSHbldq(BS1prs(i).stdptr).iBrCheck <> 0 Then
          pallg_alt = BS1prs(i).breite
          eBreite = BS1prs(i).breite
          ' Here eBreite is the reduced width for the lower limit and pallg_alt the full one for
          ' the upper limit; the infill and field passes below use the two names the other way
          ' round. Set-backs for both sides, 1 and 2, are subtracted.
          If SSHbldq(BS1prs(i).stdptr).iBrCheck = 2 Then 'abhängig kontrollieren
            For i1 = 1 To 2 'Innenmaaß Aussenmaaß
              eBreite = eBreite - PLSB_FertigbreiteMinMax_EinstandMasskette(i1, 1000 + i)
            Next i1
          End If
          If SSHbldq(BS1prs(i).stdptr).eBrMinMax(0) > eBreite OrElse SSHbldq(BS1prs(i).stdptr).eBrMinMax(1) < pallg_alt Then
            Profilnummer = SSHbldq(BS1prs(i).stdptr).profnr.Value
            If SSHbldq(BS1prs(i).stdptr).eBrMinMax(0) > eBreite Then
              az = "<"
              ALLG_FuelleFehlerwerte(eBreite, az, SSHbldq(BS1prs(i).stdptr).eBrMinMax(0))
            ElseIf SSHbldq(BS1prs(i).stdptr).eBrMinMax(1) < pallg_alt Then
              az = ">"
              ALLG_FuelleFehlerwerte(pallg_alt, az, SSHbldq(BS1prs(i).stdptr).eBrMinMax(1))
            End If
            If (Asc_C(BS1prs(i).kz) And 64) > 0 Then
              csanzeige = gsFertigbreitenProfilart(8) + " " + Profilnummer + " " + csanzeige
            Else
              csanzeige = gsFertigbreitenProfilart(7) + " " + Profilnummer + " " + csanzeige
            End If
            ' The error index is the BS1prs index itself, without the 1000 offset used in the
            ' first pass.
            ALLG_FEHL_aufnehmen(1, klfehlnr, i, csanzeige, 8065, False)
          End If
        End If
      End If
    Next

    'Füllungsleiste prüfen

    For i = 1 To BS1fz.einlf
      ' BS1einlf lists BS1einl indexes; zero slots and entries with kz bit 8 are skipped.
      If BS1einlf(i) > 0 Then
        If (Asc_C(BS1einl(BS1einlf(i)).kz) And 8) = 0 Then
          If SSHflgq(BS1einl(BS1einlf(i)).stdptr).iBrCheck <> 0 Then
            'Ebene und Rang analog Public41 567 Eingabeeinlegerfelder
            pi1 = ALLG_FeldAusEbeneRang(BS1einl(BS1einlf(i)).ebene, BS1einl(BS1einlf(i)).rang)
            ' bl_feldKlappe is bit 64 of the owning field's hz, with the field found through ebene
            ' and rang.
            bl_feldKlappe = (Asc_C(BSfeldueb(pi1).hz) And 64) > 0
            eBreite = BS1einl(BS1einlf(i)).breite
            pallg_alt = BS1einl(BS1einlf(i)).breite
            If SSHflgq(BS1einl(BS1einlf(i)).stdptr).iBrCheck = 2 Then 'abhängig kontrollieren
              ' The reduced width subtracts the coupling set-back and then a fold value. i8 is
              ' reused as the side argument: 2 for entries with kz bit 1 or in a flap field, 1
              ' otherwise.
              pallg_alt = pallg_alt - STDH_HoleEinstandKopplungEinleger(BS1einlf(i), BS1einl)
              bl_klappe = (Asc_C(BS1einl(BS1einlf(i)).kz) And 128) > 0
              If (Asc_C(BS1einl(BS1einlf(i)).kz) And 1) = 1 Then 'unten
                i8 = 2
              ElseIf bl_feldKlappe Then
                i8 = 2
              Else
                i8 = 1
              End If
              'Erweiterung Falzen der Klappe solange verneint aus PublicA3 erf122
              pallg_alt = pallg_alt - STDH_HoleFalzWert(5, i8, pi1, bl_klappe, BS1einl(BS1einlf(i)).iStdI, -BS1einlf(i), 0, 0, False, 0)
            End If

            If SSHflgq(BS1einl(BS1einlf(i)).stdptr).eBrMinMax(0) > pallg_alt OrElse SSHflgq(BS1einl(BS1einlf(i)).stdptr).eBrMinMax(1) < eBreite Then
              Profilnummer = SSHflgq(BS1einl(BS1einlf(i)).stdptr).profnr.Value
              If SSHflgq(BS1einl(BS1einlf(i)).stdptr).eBrMinMax(0) > pallg_alt Then
                az = "<"
                ALLG_FuelleFehlerwerte(pallg_alt, az, SSHflgq(BS1einl(BS1einlf(i)).stdptr).eBrMinMax(0))
              ElseIf SSHflgq(BS1einl(BS1einlf(i)).stdptr).eBrMinMax(1) < eBreite Then
                az = ">"
                ALLG_FuelleFehlerwerte(eBreite, az, SSHflgq(BS1einl(BS1einlf(i)).stdptr).eBrMinMax(1))
              End If
              ' This is the same test as the side choice above, so side-2 entries get profile-kind
              ' text 3 and the others text 2.
              If (Asc_C(BS1einl(BS1einlf(i)).kz) And 1) = 1 OrElse bl_feldKlappe Then
                csanzeige = gsFertigbreitenProfilart(3) + " " + Profilnummer + " " + csanzeige
              Else
                csanzeige = gsFertigbreitenProfilart(2) + " " + Profilnummer + " " + csanzeige
              End If
              ALLG_FEHL_aufnehmen(1, klfehlnr, BS1einlf(i), csanzeige, 8065, False)
            End If
          End If
        End If
      End If
    Next
    '***********************************************************************

    'nun noch die Normalfelder prüfen - Sprosseneingabefelder kommen später
    For i = 1 To BSz.feldueb
      ' Fields with bit 64 of hz are skipped here; the infill-strip pass reads that same bit as a
      ' flap field.
      If (Asc_C(BSfeldueb(i).hz) And 64) = 0 Then 'keine Klappe
        ' Fields whose kz character code is above 90 are walked twice, through fptr(1) and then
        ' fptr(2) with bl_klappe True on the second pass, and use profile-kind text 5 instead of
        ' 4. i3 and i1 are reused as pass count and text index.
        If Asc_C(BSfeldueb(i).kz) > 90 Then
          i3 = 2
          i1 = 5
        Else
          i3 = 1
          i1 = 4
        End If
        For i4 = 1 To i3
          bl_klappe = (i4 = 2)
          i5 = BSfeldueb(i).fptr(i4)
          i2 = i5
          ' If the start entry has kz bit 4, the walk starts at its successor, and i5 then marks
          ' the ring start.
          If (Asc_C(BS1felds(i2).kz) And 4) = 4 Then
            i2 = Nachfolgerflg(i2, 4, BS1felds, False)
            i5 = i2
          End If
          ' Walks the ring of BS1felds entries through Nachfolgerflg until it returns to i5; the
          ' loop only ends when the successor chain leads back to that start.
          Do
            If SSHflgq(BS1felds(i2).stdptr).iBrCheck <> 0 Then
              eBreite = BS1felds(i2).breite
              pallg_alt = BS1felds(i2).breite
              If SSHflgq(BS1felds(i2).stdptr).iBrCheck = 2 Then 'abhängig kontrollieren
                ' Fields without infills subtract a fold value, and fields with infills subtract
                ' the emkette of their detail record.
                If BS1felds(i2).anzeinl = 0 Then 'Feld hat keinen Einstand, es geht aber auch um die Klappe (anzeinl=2 und bl_klappe=true)
                  pallg_alt = pallg_alt - STDH_HoleFalzWert(5, 1, i, bl_klappe, BS1felds(i2).iStdI, i2, 0, 0, False, 0)
                Else
                  pallg_alt = pallg_alt - SSHflgi(BS1felds(i2).iStdI).emkette
                End If
              End If
              If SSHflgq(BS1felds(i2).stdptr).eBrMinMax(0) > pallg_alt OrElse SSHflgq(BS1felds(i2).stdptr).eBrMinMax(1) < eBreite Then
                Profilnummer = SSHflgq(BS1felds(i2).stdptr).profnr.Value
                If SSHflgq(BS1felds(i2).stdptr).eBrMinMax(0) > pallg_alt Then
                  az = "<"
                  ALLG_FuelleFehlerwerte(pallg_alt, az, SSHflgq(BS1felds(i2).stdptr).eBrMinMax(0))
                ElseIf SSHflgq(BS1felds(i2).stdptr).eBrMinMax(1) < eBreite Then
                  az = ">"
                  ALLG_FuelleFehlerwerte(eBreite, az, SSHflgq(BS1felds(i2).stdptr).eBrMinMax(1))
                End If
                csanzeige = gsFertigbreitenProfilart(i1) + " " + Profilnummer + " " + csanzeige
                ALLG_FEHL_aufnehmen(1, klfehlnr, i2, csanzeige, 8065, False)
              End If
            End If
            i2 = Nachfolgerflg(i2, 4, BS1felds, False)
          Loop Until i2 = i5
        Next
      End If
    Next

    ' Glazing bars with kz "F" or bar type 6 are skipped, and other types outside 1 to 5 match no
    ' case and are not checked.
    For i = 1 To BSz.sprosse
      '*******************************************************************************
      'Alte Prüfung der Sprosse und Sprossenleiste
      '*******************************************************************************

      If BSspr(i).kz <> "F" Then 'Die Flächen wurden schon oben geprüft
        eBreite = BSspr(i).breite
        pallg_alt = BSspr(i).breite
        Dim iSprossentyp As Short = ALLG_SprossenTyp(i)

        'prüfen ob Sprosse Leistenbreite ergibt
        'Sprossenquerschnitt verschiebt sich aber innen
        If iSprossentyp <> 6 Then
          Dim i10, i9, iSprVar As Short
          ' i8 is reused as the variant side, 2 when bit 128 of kztyp is set. It selects one of
          ' the two variants of the bar's user record, and with it that variant's two
          ' cross-section pointers.
          i8 = 1
          If (Asc_C(BSspr(i).kztyp) And 128) = 128 Then
            i8 = 2
          End If
          i9 = SPR_IndexBenutzerAusBSspr(i)
          iSprVar = BSsprbenutzer(i9).daten.variante(i8)
          ptrQs(0) = SSHsprvar(iSprVar).qptr1
          ptrQs(1) = SSHsprvar(iSprVar).qptr2

          Select Case iSprossentyp
            Case 1 ' Sprossenleiste
              'Prüfung ist gleich mit Fläche

              If ptrQs(0) > 0 Then
                If SSHsprgq(ptrQs(0)).iBrCheck <> 0 Then
                  If SSHsprgq(ptrQs(0)).iBrCheck = 2 Then
                    ' i2 is the character code of the first character of feldnr and goes to
                    ' STDH_HoleFalzWert as the field argument.
                    i2 = Asc_C(Mid(BSspr(i).feldnr.Value, 1, 1))
                    bl_klappe = (Asc_C(BSspr(i).kz) And 32) > 0

                    ' Each positive iStdI entry for this side subtracts its own fold value, so
                    ' when both are set two deductions apply.
                    If BSsprbenutzer(i9).iStdI(i8, 1) > 0 Then
                      'Klappenfalz wird von der Funktion STDH_HoleFalzWert() berücksichtigt
                      pallg_alt = pallg_alt - STDH_HoleFalzWert(5, 1, i2, bl_klappe, BSsprbenutzer(i9).iStdI(i8, 1), 5001, i8, i9, False, 0)
                    End If
                    If BSsprbenutzer(i9).iStdI(i8, 2) > 0 Then
                      pallg_alt = pallg_alt - STDH_HoleFalzWert(5, 1, i2, bl_klappe, BSsprbenutzer(i9).iStdI(i8, 2), 5001, i8, i9, False, 0)
                    End If

                  End If
                  'vergleichen
                  If SSHsprgq(ptrQs(0)).eBrMinMax(0) > pallg_alt OrElse SSHsprgq(ptrQs(0)).eBrMinMax(1) < eBreite Then
                    Profilnummer = SSHsprgq(ptrQs(0)).profnr.Value
                    If SSHsprgq(ptrQs(0)).eBrMinMax(0) > pallg_alt Then
                      az = "<"
                      ALLG_FuelleFehlerwerte(pallg_alt, az, SSHsprgq(ptrQs(0)).eBrMinMax(0))
                    ElseIf SSHsprgq(ptrQs(0)).eBrMinMax(1) < eBreite Then
                      az = ">"
                      ALLG_FuelleFehlerwerte(eBreite, az, SSHsprgq(ptrQs(0)).eBrMinMax(1))
                    End If
                    csanzeige = gsFertigbreitenProfilart(11) + " " + Profilnummer + " " + csanzeige
                    ALLG_FEHL_aufnehmen(1, klfehlnr, i, csanzeige, 8065, False)
                  End If
                End If
              End If

            ' Both cross-sections are checked against the undeducted width, each with its own
            ' message.
            Case 2 ' Sprossenleiste doppelt
              'Prüfung ist gleich mit Fläche
              For i10 = 0 To 1
                If ptrQs(i10) > 0 Then
                  If SSHsprgq(ptrQs(i10)).iBrCheck <> 0 Then
                    'vergleichen
                    If SSHsprgq(ptrQs(i10)).eBrMinMax(0) > pallg_alt OrElse SSHsprgq(ptrQs(i10)).eBrMinMax(1) < eBreite Then
                      Profilnummer = SSHsprgq(ptrQs(i10)).profnr.Value
                      If SSHsprgq(ptrQs(i10)).eBrMinMax(0) > pallg_alt Then
                        az = "<"
                        ALLG_FuelleFehlerwerte(pallg_alt, az, SSHsprgq(ptrQs(i10)).eBrMinMax(0))
                      ElseIf SSHsprgq(ptrQs(i10)).eBrMinMax(1) < eBreite Then
                        az = ">"
                        ALLG_FuelleFehlerwerte(eBreite, az, SSHsprgq(ptrQs(i10)).eBrMinMax(1))
                      End If
                      csanzeige = gsFertigbreitenProfilart(10) + " " + Profilnummer + " " + csanzeige
                      ALLG_FEHL_aufnehmen(1, klfehlnr, i, csanzeige, 8065, False)
                    End If
                  End If
                End If
              Next

            ' Types 3 to 5 use the SSHsprq table instead of SSHsprgq and never deduct.
            Case 3 ' Aluzierleiste
              If ptrQs(0) > 0 Then
                If SSHsprq(ptrQs(0)).iBrCheck <> 0 Then
                  'vergleichen
                  If SSHsprq(ptrQs(0)).eBrMinMax(0) > pallg_alt OrElse SSHsprq(ptrQs(0)).eBrMinMax(1) < eBreite Then
                    Profilnummer = SSHsprq(ptrQs(0)).profnr.Value
                    If SSHsprq(ptrQs(0)).eBrMinMax(0) > pallg_alt Then
                      az = "<"
                      ALLG_FuelleFehlerwerte(pallg_alt, az, SSHsprq(ptrQs(0)).eBrMinMax(0))
                    ElseIf SSHsprq(ptrQs(0)).eBrMinMax(1) < eBreite Then
                      az = ">"
                      ALLG_FuelleFehlerwerte(eBreite, az, SSHsprq(ptrQs(0)).eBrMinMax(1))
                    End If
                    csanzeige = gsFertigbreitenProfilart(12) + " " + Profilnummer + " " + csanzeige
                    ALLG_FEHL_aufnehmen(1, klfehlnr, i, csanzeige, 8065, False)
                  End If
                End If
              End If

            Case 4, 5 ' Gitter und Kreuzsprossen, Bogensprossen
              For i10 = 0 To 1
                If ptrQs(i10) > 0 Then
                  If SSHsprq(ptrQs(i10)).iBrCheck <> 0 Then
                    'vergleichen
                    If SSHsprq(ptrQs(i10)).eBrMinMax(0) > pallg_alt OrElse SSHsprq(ptrQs(i10)).eBrMinMax(1) < eBreite Then
                      Profilnummer = SSHsprq(ptrQs(i10)).profnr.Value
                      If SSHsprq(ptrQs(i10)).eBrMinMax(0) > pallg_alt Then
                        az = "<"
                        ALLG_FuelleFehlerwerte(pallg_alt, az, SSHsprq(ptrQs(i10)).eBrMinMax(0))
                      ElseIf SSHsprq(ptrQs(i10)).eBrMinMax(1) < eBreite Then
                        az = ">"
                        ALLG_FuelleFehlerwerte(eBreite, az, SSHsprq(ptrQs(i10)).eBrMinMax(1))
                      End If
                      csanzeige = gsFertigbreitenProfilart(9) + " " + Profilnummer + " " + csanzeige
                      ALLG_FEHL_aufnehmen(1, klfehlnr, i, csanzeige, 8065, False)
                    End If
                  End If
                End If
              Next

          End Select
        End If
      End If
    Next

    ' Each VSSC field's sides form a ring through wptr starting at fptr. A field with fptr 0 is
    ' skipped, and the walk ends when wptr leads back to the start.
    For i = 1 To BSz.vssprueb
      '*******************************************************************************
      'Alte Prüfung der Sprossenleiste für den VSSC
      '*******************************************************************************
      i2 = BSvssprfeld(i).fptr
      If i2 > 0 Then
        i1 = i2
        Do
          If BSvssprfeldseite(i1).stdptr > 0 Then
            If SSHsprrq(BSvssprfeldseite(i1).stdptr).iBrCheck <> 0 Then
              eBreite = BSvssprfeldseite(i1).breite
              pallg_alt = BSvssprfeldseite(i1).breite
              If SSHsprrq(BSvssprfeldseite(i1).stdptr).eBrMinMax(0) > pallg_alt OrElse SSHsprrq(BSvssprfeldseite(i1).stdptr).eBrMinMax(1) < eBreite Then
                Profilnummer = SSHsprrq(BSvssprfeldseite(i1).stdptr).profnr.Value
                If SSHsprrq(BSvssprfeldseite(i1).stdptr).eBrMinMax(0) > pallg_alt Then
                  az = "<"
                  ALLG_FuelleFehlerwerte(pallg_alt, az, SSHsprrq(BSvssprfeldseite(i1).stdptr).eBrMinMax(0))
                ElseIf SSHsprrq(BSvssprfeldseite(i1).stdptr).eBrMinMax(1) < eBreite Then
                  az = ">"
                  ALLG_FuelleFehlerwerte(eBreite, az, SSHsprrq(BSvssprfeldseite(i1).stdptr).eBrMinMax(1))
                End If
                csanzeige = gsFertigbreitenProfilart(13) + " " + Profilnummer + " " + csanzeige
                ' The error entry carries the side index, not the field index.
                ALLG_FEHL_aufnehmen(1, klfehlnr, i1, csanzeige, 8065, False)
              End If
            End If
          End If
          i1 = BSvssprfeldseite(i1).wptr
        Loop Until i1 = i2
      End If
    Next

    csFehlerzeile = iAltFehlerzeile
  End Sub

End Module
