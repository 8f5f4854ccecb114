' Computes the guide-rail data for one roller-shutter area: the axis position of each guide, its
' upper and lower bounding areas and connections, its base length, its two corner connections and
' the resulting curtain height. MBRO_FuehrDaten_LeistenLR_Panzerhoehe is the entry point. It
' builds a left guide (index 1) and a right guide (index 2) in ptDatenFuehr and hands them to
' AWRO_Rolladenbereich_Fuehrung. That routine looks up connection records through
' MBRO_HoleIndexAnschlussOben/Unten, gets a third lower edge from the Mass3unten functions and
' fills corner data through AWRO_Rolladenbereich_AnschlussOU. The side strips are then collected
' with AWRO_Rolladenbereich_HoleLeistenLR, and AWRO_Rolladenbereich_Panzerhoehe writes the height
' back into BSrollber. Every routine reads shared global tables and indexes them from 1. Every
' routine also saves csFehlerzeile, sets it to klModulID plus its own getsubid while running, and
' restores it on each normal exit.
Imports Telbetra.Construction.Gateways
Imports Telbetra.Construction.Text
Imports Telbetra.Construction.Types

Public Module erf181

#Region "Konstanten"

  Private Const klModul As Short = 6260
  ''' <summary>
  ''' Base for the running-routine marker: each routine stores klModulID + getsubid in
  ''' csFehlerzeile, e.g. 6260000 + 2 = 6260002 while AWRO_Rolladenbereich_Fuehrung runs.
  ''' </summary>
  Private Const klModulID As Integer = 6260000

  ''' <summary>
  ''' Small integer constants used as the first index of 1-based loops, as the lower/upper selector
  ''' in AWRO_Rolladenbereich_AnschlussOU (1 = lower, 2 = upper) and as the piBerArt values 1 to 4
  ''' compared there.
  ''' </summary>
  Private Const kiHAM1 As Short = 1
  Private Const kiHAM2 As Short = 2
  Private Const kiHAM3 As Short = 3
  Private Const kiHAM4 As Short = 4

#End Region

  ''' <summary>
  ''' Expects ptDatenFuehr(1..piAnzFuehr) to already hold tFuehrStd and iIdLR, and treats index 1 as
  ''' the left guide and every other index as the right one. It works in two passes: the first sets
  ''' each axis and the upper/lower bounding areas, the second derives connections, heights, base
  ''' length and corner data. piFehler is set to 0 first. If a connection is missing, it is set to
  ''' 769 or 770 and the routine returns at once, leaving the guides already processed filled in.
  ''' </summary>
  Public Sub AWRO_Rolladenbereich_Fuehrung(ByRef pbHolz As Boolean, _
                                                  ByRef piBereichNr As Short, _
                                                  ByRef piAnzFuehr As Short, _
                        ByRef ptDatenFuehr() As DatenFuehrungsleiste, _
                                                  ByRef piFehler As Short, _
                                                  ByRef BS0z As Tzaehler, _
                                ByRef BS0zwbld() As Tzwblendrahmen, _
                                   ByRef BS0bld() As Tblendrahmen, _
                                         ByRef BS0aufdf() As Short, _
                                   ByRef BS0aufd() As Taufdopplung, _
                                     ByVal piAnzAufd As Short, _
                                     ByVal piKastenNr As Short)

    Const getsubid = 2
    Dim lZeile As Integer
    Dim iBereichO(), iBereichU() As Short

    ' Keep the caller's marker so it can be put back on each exit path below, including the two
    ' early error exits.
    lZeile = csFehlerzeile
    csFehlerzeile = klModulID + getsubid

    'local variables
    Dim i, iAnzsort As Short
    Dim iIndz As Short
    Dim iIndu As Short
    Dim iIndxO As Short
    Dim iIndxU As Short

    Dim eNeu3unten As Single

    Dim eAnsO As Single
    Dim eAnsU As Single

    Dim tEcke(1) As TKKeckverbindung

    ' Berechnung der Führungslängen
    ReDim iBereichO(piAnzFuehr)
    ' Both arrays get indices 0..piAnzFuehr and start at 0, so the "= 0" tests in the first loop
    ' mean that no bounding area has been chosen yet for that guide.
    ReDim iBereichU(piAnzFuehr)

    ' Bereichsgrenzen bestimmen
    piFehler = 0
    iAnzsort = piAnzFuehr

    For i = kiHAM1 To iAnzsort

      ' Bereichsgrenzen bestimmen
      If ptDatenFuehr(i).tFuehrStd.bDoppelteFuehrung Then

        ' Bereichsgrenzen bestimmen Diff zu MBRO_RolladenbereichFuehrung
        If (i = 1) Then

          ' A double guide takes its axis from the profile referenced by the area's left id, moved
          ' inward by eMasse(1). The right-side branch uses the right id and subtracts eMasse(2).
          eAnsU = AWRO_Rolladenbereich_Fuehrung_Achse(BSrollber(piBereichNr).iIdL)
          ptDatenFuehr(i).eAchseFuehrung = eAnsU + BSrollber(piBereichNr).eMasse(1)

        Else

          eAnsU = AWRO_Rolladenbereich_Fuehrung_Achse(BSrollber(piBereichNr).iIdR)
          ptDatenFuehr(i).eAchseFuehrung = eAnsU - BSrollber(piBereichNr).eMasse(2)

        End If

        'Bestimmung der Bereichsgrenzen für Führung eines Bereichs
        For iIndz = kiHAM1 To BSrollz(kiHAM1).iAnzBer

          ' Areas marked "F" are skipped; only areas whose left or right id equals this guide's
          ' iIdLR can bound it. Because each match is compared with the current area and not with
          ' the previous pick, the last qualifying area in table order becomes the bound.
          If (BSrollber(iIndz).sKz <> "F") And (BSrollber(iIndz).iIdR = ptDatenFuehr(i).iIdLR Or BSrollber(iIndz).iIdL = ptDatenFuehr(i).iIdLR) Then
            If (BSrollber(iIndz).tAufd.ey > BSrollber(piBereichNr).tAufd.ey) Then

              ' Example: the current area has tAufd.ey 2000 and area 5 shares the guide id with ey
              ' 2500, so area 5 becomes the upper bound unless a later area also exceeds 2000.
              iBereichO(i) = iIndz

            ElseIf (iBereichO(i) = 0) Then
              ' A matching area that is not higher leaves the current area as the upper bound only
              ' if nothing has been picked yet.
              iBereichO(i) = piBereichNr

            End If

            ' Same rule for the lower bound, using tAufd.ay and a smaller value.
            If (BSrollber(iIndz).tAufd.ay < BSrollber(piBereichNr).tAufd.ay) Then
              iBereichU(i) = iIndz

            ElseIf (iBereichU(i) = 0) Then
              iBereichU(i) = piBereichNr

            End If

          End If

        Next iIndz

      Else

        'Leisten, die von den Kopfteilen nach oben bzw. unten geführt werden

        If (i = 1) Then
          ' A single guide sits inside its own area: left x plus eMasse(1) plus half the guide
          ' width. Example: ePx(1)=0, eMasse(1)=10, eBreite=30 gives axis 25. The right side
          ' mirrors this from ePx(2).
          ptDatenFuehr(i).eAchseFuehrung = BSrollber(piBereichNr).ePx(1) + BSrollber(piBereichNr).eMasse(1) _
           + ptDatenFuehr(i).tFuehrStd.eBreite / 2

        Else
          ptDatenFuehr(i).eAchseFuehrung = BSrollber(piBereichNr).ePx(2) - BSrollber(piBereichNr).eMasse(2) _
           - ptDatenFuehr(i).tFuehrStd.eBreite / 2

        End If

        ' A single guide runs only over its own area, so both bounds are the current area.
        iBereichO(i) = piBereichNr
        iBereichU(i) = piBereichNr

      End If

    Next i

    ' oberen und unteren Anschluss des Bereichs bestimmen
    For i = kiHAM1 To piAnzFuehr

      ptDatenFuehr(i).iBereichOben = iBereichO(i)

      ' The upper connection is found by the iIdO of the upper bounding area; 0 means no record in
      ' BSrollansO matched.
      iIndxO = MBRO_HoleIndexAnschlussOben(BSrollber(iBereichO(i)).iIdO)

      If iIndxO = 0 Then
        ' default
        piFehler = 769 ' Der OanschlNr-Anschluss im BSrollbereich wurde nicht gefunden
        csFehlerzeile = lZeile
        Exit Sub
      End If

      ' The lower connection is looked up through the iIdU of the lower bounding area; a result of
      ' 0 ends the routine with error 770.
      iIndxU = MBRO_HoleIndexAnschlussUnten(BSrollber(iBereichU(i)).iIdU)

      If iIndxU = 0 Then
        'default
        piFehler = 770 ' Der UanschlNr-Anschluss im BSrollbereich wurde nicht gefunden
        csFehlerzeile = lZeile
        Exit Sub
      End If

      ' The numeric value of the connection's sFormel selects which eOben slot is the top edge; a
      ' result of 0 is replaced by 1, so eOben(1) is then used.
      iIndz = CShort(StringTools.Val(BSrollansO(iIndxO).sFormel))

      If iIndz = 0 Then
        iIndz = 1
      End If

      ptDatenFuehr(i).iBereichUnten = iBereichU(i)

      ' Same selection for the bottom edge; eUnten slots 1, 2 and 3 are filled below.
      iIndu = CShort(StringTools.Val(BSrollansU(iIndxU).sFormel))

      If iIndu = 0 Then
        iIndu = 1
      End If

      ' The third lower edge is computed for the lower bounding area, not necessarily the current
      ' area.
      eNeu3unten = AWRO_Rolladenbereich_Fuehrung_Mass3unten(pbHolz, iBereichU(i), BS0z, BS0zwbld, BS0bld, BS0aufdf, BS0aufd, piAnzAufd)

      ptDatenFuehr(i).iIdxOben = iIndz
      ptDatenFuehr(i).eMassOben = BSrollansO(iIndxO).eKorrektur
      ptDatenFuehr(i).eOben(1) = BSrollber(iBereichO(i)).tAufd.ey
      ptDatenFuehr(i).eOben(2) = BSrollber(iBereichO(i)).tBld.ey
      ' Slot 4 starts as the doubling top and, when a box pointer exists, is shifted by visible
      ' box height minus the box table height. Example: ey 2400, visible 180, eHoehe 200 gives
      ' 2380.
      ptDatenFuehr(i).eOben(4) = ptDatenFuehr(i).eOben(1)

      If BSrollallg(kiHAM1).iPtrKasten > 0 Then

        eAnsO = MBRO_sichtbareKastenhoehe(0)
        ptDatenFuehr(i).eOben(4) = ptDatenFuehr(i).eOben(4) + eAnsO - SRSkasten(BSrollallg(kiHAM1).iPtrKasten).eHoehe

      End If

      ptDatenFuehr(i).iPtrUnten = iIndxU
      ptDatenFuehr(i).eMassUnten = BSrollansU(iIndxU).eKorrektur
      ptDatenFuehr(i).iIdxUnten = iIndu
      ptDatenFuehr(i).eUnten(1) = BSrollber(iBereichU(i)).tAufd.ay
      ptDatenFuehr(i).eUnten(2) = BSrollber(iBereichU(i)).tBld.ay
      ptDatenFuehr(i).eUnten(3) = eNeu3unten

      ' Example: iIndz=1 with eOben(1)=2400, iIndu=2 with eUnten(2)=100, corrections 5 and 10 give
      ' base length 2400 - 100 + 5 + 10 = 2315.
      ptDatenFuehr(i).eGrundlaenge = ptDatenFuehr(i).eOben(iIndz) - ptDatenFuehr(i).eUnten(iIndu) _
                                     + ptDatenFuehr(i).eMassOben + ptDatenFuehr(i).eMassUnten

      ' Each guide starts with a new two-element array, so the entries copied for the previous
      ' guide are not written over by the calls below.
      ReDim tEcke(1)

      ' Anschluss unten bestimmen
      AWRO_Rolladenbereich_AnschlussOU((i = kiHAM1), iIndu, iBereichU(i), kiHAM1, tEcke, BS0z, BS0zwbld, BS0aufdf, BS0aufd, BS0bld, piAnzAufd, piKastenNr, _
                                       BSrollansU(iIndxU).eSchnittwink)

      ' Anschluss oben bestimmen
      AWRO_Rolladenbereich_AnschlussOU((i = kiHAM1), iIndz, iBereichO(i), kiHAM2, tEcke, BS0z, BS0zwbld, BS0aufdf, BS0aufd, BS0bld, piAnzAufd, piKastenNr, 0)

      ' The lower call uses lage 1 and so fills tEcke(0) with the lower connection's cut angle.
      ' The upper call uses lage 2, fills tEcke(1) and passes angle 0. pbLinks is true only for
      ' guide 1.
      ptDatenFuehr(i).tEckVb(0) = tEcke(0)
      ptDatenFuehr(i).tEckVb(1) = tEcke(1)
      ' After copying, eStdWert of each corner is replaced by the matching connection correction.
      ptDatenFuehr(i).tEckVb(0).eStdWert = BSrollansU(iIndxU).eKorrektur
      ptDatenFuehr(i).tEckVb(1).eStdWert = BSrollansO(iIndxO).eKorrektur

    Next i

    csFehlerzeile = lZeile

  End Sub


  ''' <summary>
  ''' Returns a lower reference height for area piBereichNr. In the wood case it takes a frame or
  ''' doubling bottom edge and adds the deepest matching groove. Otherwise it takes the frame
  ''' bottom, or a doubling's bottom plus width minus its coupling value. It returns 0 when the
  ''' lower id is above 5000 or when no frame or doubling matches, since etu starts at 0.
  ''' </summary>
  Public Function AWRO_Rolladenbereich_Fuehrung_Mass3unten(ByRef pbHolz As Boolean, _
                                                           ByRef piBereichNr As Short, _
                                                 ByRef BS0z As Tzaehler, _
                                       ByRef BS0zwbld() As Tzwblendrahmen, _
                                          ByRef BS0bld() As Tblendrahmen, _
                                                ByRef BS0aufdf() As Short, _
                                          ByRef BS0aufd() As Taufdopplung, _
                                            ByVal piAnzAufd As Short) As Single

    Const getsubid = 4
    Dim lZeile As Integer
    lZeile = csFehlerzeile
    csFehlerzeile = klModulID + getsubid

    'local variables
    Dim i, j, iAnzNF, iAnzsort As Short
    ' The area's lower id is the key compared with the snr of frames and doublings below.
    Dim isnr As Short

    Dim etu As Single

    Dim ntyp(4) As TNutFalzDefinition
    Dim ZaehlerWert As Short

    ' Änderung 29.07.97
    ' die Routine ist wie die Vorlage in erf090 herausgenommen worden,
    ' da sie zu einem physischen Laufzeitfeheler geführt hat
    ' das Ausgangsproblem hatte sich im ausuertest OTL befunden
    ' und ergab sich bei geöffnetem Bereich "Rolladenkasten" 
    ' bei aktiviertem Kasten

    isnr = BSrollber(piBereichNr).iIdU

    'Holen der richtigen Unterkante

    '' 31.05.2000:  bei isnr > 5000 haben wir einen Leistenanschluss,
    '' an dem es keine Wanddopplung geben kann,
    ''Funktion hierfür verlassen
    If isnr > 5000 Then
      AWRO_Rolladenbereich_Fuehrung_Mass3unten = 0
      csFehlerzeile = lZeile
      Exit Function
    End If

    ' The number of doubling slots to scan is piAnzAufd when positive, else the global count in
    ' BS0z.aufdf.
    If piAnzAufd > 0 Then
      ZaehlerWert = piAnzAufd
    Else
      ZaehlerWert = BS0z.aufdf
    End If

    If pbHolz Then

      ' With no doublings recorded for the lower id, the frame table is searched; otherwise the
      ' doubling table.
      If BS0zwbld(BSrollber(piBereichNr).iIdU).anzaufd = 0 Then

        For i = kiHAM1 To BS0z.bld

          ' Only the first non-"F" frame with the lower id is used; the Exit For below ends the
          ' search after it.
          If BS0bld(i).fz <> "F" AndAlso BS0bld(i).snr = isnr Then

            etu = BSrollber(piBereichNr).tBld.ay

            ' The groove list source is tried in order: the fbank entry (its own SSHnfvar
            ' reference if set, else the fbank's own list), then the frame's iPtrNF, then the aptr
            ' table. Entries are cloned into ntyp, which has slots 1 to 4.
            If BS0bld(i).fbptr > 0 Then
              j = BSfbank(BS0bld(i).fbptr).iPtrNF

              If j > 0 Then
                iAnzNF = SSHnfvar(j).iAnzNF

                ' Holen der NF Liste
                For iAnzsort = kiHAM1 To iAnzNF
                  ntyp(iAnzsort) = SSHnfvar(j).tNutFalz(iAnzsort).Clone
                Next iAnzsort
              Else

                iAnzNF = BSfbank(BS0bld(i).fbptr).iAnzNF

                ' Holen der NF Liste
                For iAnzsort = kiHAM1 To iAnzNF
                  ntyp(iAnzsort) = BSfbank(BS0bld(i).fbptr).tNutFalz(iAnzsort).Clone
                Next iAnzsort

              End If

            ElseIf BS0bld(i).iPtrNF > 0 Then
              iAnzNF = SSHnfvar(BS0bld(i).iPtrNF).iAnzNF

              ' Holen der NF Liste
              For iAnzsort = kiHAM1 To iAnzNF
                ntyp(iAnzsort) = SSHnfvar(BS0bld(i).iPtrNF).tNutFalz(iAnzsort).Clone
              Next iAnzsort
            ElseIf BS0bld(i).aptr > 0 Then
              iAnzNF = SSHblda(BS0bld(i).aptr).iAnzNF

              ' Holen der NF Liste
              For iAnzsort = kiHAM1 To iAnzNF
                ntyp(iAnzsort) = SSHblda(BS0bld(i).aptr).tNutFalz(iAnzsort).Clone
              Next iAnzsort
            End If

            ' Adds the deepest qualifying groove from
            ' AWRO_Rolladenbereich_Fuehrung_Mass3unten_Holz to the frame's bottom edge.
            etu = etu + AWRO_Rolladenbereich_Fuehrung_Mass3unten_Holz(iAnzNF, ntyp)

            Exit For

          End If

        Next i

      Else

        ' Slots are scanned from the highest number down, so the highest-numbered matching
        ' doubling is used; a slot value of 0 holds no doubling.
        For i = ZaehlerWert To kiHAM1 Step -1

          If BS0aufdf(i) > 0 Then

            ' nur Aufdopplungen
            If (Asc_C(BS0aufd(BS0aufdf(i)).kz) And 8) = 0 Then

              If BS0aufd(BS0aufdf(i)).snr = isnr Then

                ' Starting from the doubling area's bottom edge, the groove list is fetched in the
                ' same priority order as in the frame branch.
                etu = BSrollber(piBereichNr).tAufd.ay

                If BS0aufd(BS0aufdf(i)).fbptr > 0 Then
                  j = BSfbank(BS0aufd(BS0aufdf(i)).fbptr).iPtrNF

                  If j > 0 Then
                    iAnzNF = SSHnfvar(j).iAnzNF

                    ' Holen der NF Liste
                    For iAnzsort = kiHAM1 To iAnzNF
                      ntyp(iAnzsort) = SSHnfvar(j).tNutFalz(iAnzsort).Clone
                    Next iAnzsort
                  Else
                    iAnzNF = BSfbank(BS0aufd(BS0aufdf(i)).fbptr).iAnzNF

                    ' Holen der NF Liste
                    For iAnzsort = kiHAM1 To iAnzNF
                      ntyp(iAnzsort) = BSfbank(BS0aufd(BS0aufdf(i)).fbptr).tNutFalz(iAnzsort).Clone
                    Next iAnzsort

                  End If

                ElseIf BS0aufd(BS0aufdf(i)).iPtrNF > 0 Then
                  iAnzNF = SSHnfvar(BS0aufd(BS0aufdf(i)).iPtrNF).iAnzNF

                  ' Holen der NF Liste
                  For iAnzsort = kiHAM1 To iAnzNF
                    ntyp(iAnzsort) = SSHnfvar(BS0aufd(BS0aufdf(i)).iPtrNF).tNutFalz(iAnzsort).Clone
                  Next iAnzsort
                ElseIf BS0aufd(BS0aufdf(i)).aptr > 0 Then
                  iAnzNF = SSHblda(BS0aufd(BS0aufdf(i)).aptr).iAnzNF

                  ' Holen der NF Liste
                  For iAnzsort = kiHAM1 To iAnzNF
                    ntyp(iAnzsort) = SSHblda(BS0aufd(BS0aufdf(i)).aptr).tNutFalz(iAnzsort).Clone
                  Next iAnzsort
                End If

                etu = etu + AWRO_Rolladenbereich_Fuehrung_Mass3unten_Holz(iAnzNF, ntyp)

                Exit For

              End If

            End If

          End If

        Next i

      End If

    Else
      ' For a lower id without doublings, the frame bottom edge of the area is taken directly.
      If BS0zwbld(BSrollber(piBereichNr).iIdU).anzaufd = 0 Then

        ' Aluminiumprofil oder Leistung auf Rohbaurahmen

        etu = BSrollber(piBereichNr).tBld.ay

      Else

        ' Aufdopplung gesucht

        For i = ZaehlerWert To kiHAM1 Step -1

          If BS0aufdf(i) > 0 Then

            ' nur Aufdopplungen
            If (Asc_C(BS0aufd(BS0aufdf(i)).kz) And 8) = 0 Then

              If BS0aufd(BS0aufdf(i)).snr = isnr Then

                ' Example: tAufd.ay 50, doubling width 70, eKpEkoppl 20 (reached through stdptr,
                ' SSKhpv, SSKhp and its first falz pointer) give 100.
                etu = BSrollber(piBereichNr).tAufd.ay + BS0aufd(BS0aufdf(i)).breite _
                      - SSKhpfakz(SSKhp(SSKhpv(BS0aufd(BS0aufdf(i)).stdptr).iPtrHP).iPtrFalzKz(kiHAM1)).eKpEkoppl
                Exit For

              End If

            End If

          End If

        Next i

        ' The second pass repeats the search with the extra profile condition and, if it finds a
        ' doubling, replaces the value from the first pass; otherwise the first result stays.
        For i = ZaehlerWert To kiHAM1 Step -1

          If BS0aufdf(i) > 0 Then

            'Nur Aufdopplungen,die eine Führungsrinne haben
            If (Asc_C(BS0aufd(BS0aufdf(i)).kz) And 8) = 0 Then

              If BS0aufd(BS0aufdf(i)).snr = isnr Then

                If (SSKhp(SSKhpv(BS0aufd(BS0aufdf(i)).stdptr).iPtrHP).yVerw(kiHAM1) And 16) > 0 Then

                  etu = BSrollber(piBereichNr).tAufd.ay + BS0aufd(BS0aufdf(i)).breite _
                        - SSKhpfakz(SSKhp(SSKhpv(BS0aufd(BS0aufdf(i)).stdptr).iPtrHP).iPtrFalzKz(kiHAM1)).eKpEkoppl
                  Exit For

                End If

              End If

            End If

          End If

        Next i

      End If

    End If

    ' Wert zuweisen
    AWRO_Rolladenbereich_Fuehrung_Mass3unten = etu
    csFehlerzeile = lZeile

  End Function


  ''' <summary>
  ''' Returns the largest eMass(1) among entries 1..piAnzNF whose yLage and yArt are both 2, or 0 if
  ''' none qualify or piAnzNF is 0. Example: entries (2,2,12), (1,2,20), (2,2,15) give 15.
  ''' </summary>
  Public Function AWRO_Rolladenbereich_Fuehrung_Mass3unten_Holz(ByRef piAnzNF As Short, ByRef ptNF() As TNutFalzDefinition) As Single

    Const getsubid = 6
    Dim lZeile As Integer
    lZeile = csFehlerzeile
    csFehlerzeile = klModulID + getsubid

    'local variables
    Dim i As Short
    Dim eH As Single

    'Höhe des größten Nut-/Falzmaßes bei der Wand ist dann auch auf der
    'Fensterseite vorhanden

    eH = 0

    For i = kiHAM1 To piAnzNF

      If ptNF(i).yLage = kiHAM2 And ptNF(i).yArt = kiHAM2 Then
        If ptNF(i).eMass(1) > eH Then
          eH = ptNF(i).eMass(1)

        End If

      End If

    Next i

    AWRO_Rolladenbereich_Fuehrung_Mass3unten_Holz = eH
    csFehlerzeile = lZeile

  End Function


  ''' <summary>
  ''' Appends strips of BSrollsonst with id piId to one of three arrays, chosen by the low three
  ''' bits of the sKz character code: 1 adds to ptZusatz, 2 to ptAufsatz, 3 to ptZubehoer. The
  ''' counters are only incremented, never reset, and each array grows by one with ReDim Preserve.
  ''' peDickeZusatz is reset to 0 and accumulates only the Zusatz strips.
  ''' </summary>
  Public Sub AWRO_Rolladenbereich_HoleLeistenLR(ByRef piLage As Short, _
                                                ByRef piId As Short, _
                                                ByRef piAnzZusatz As Short, _
                              ByRef ptZusatz() As TleisteLR, _
                                                ByRef piAnzAufsatz As Short, _
                              ByRef ptAufsatz() As TleisteLR, _
                                               ByRef piAnzZubehoer As Short, _
                             ByRef ptZubehoer() As TleisteLR, _
                                                ByRef peDickeZusatz As Single)

    Const getsubid = 8
    Dim lZeile As Integer

    lZeile = csFehlerzeile
    csFehlerzeile = klModulID + getsubid

    'local variables
    Dim i As Short
    Dim iLage As Short

    peDickeZusatz = 0

    ' Leisten Links
    For i = kiHAM1 To BSrollz(kiHAM1).iAnzSonst
      ' Leiste zur Führung
      If BSrollsonst(i).sKz <> "F" And BSrollsonst(i).iId = piId Then
        ' Bits 32 and 128 of the code are compared with piLage, and strips with the same side bits
        ' are skipped. Example: for piLage 32, a strip with 128 or with neither bit is taken, a
        ' strip with 32 is not.
        iLage = Asc_C(BSrollsonst(i).sKz) And 160
        If iLage <> piLage Then
          ' Leiste ist einer bestimmten Seite zugeordnet
          ' Leiste als Zusatzleiste
          Select Case (Asc_C(BSrollsonst(i).sKz) And 7)
            Case 1
              piAnzZusatz = piAnzZusatz + 1
              ReDim Preserve ptZusatz(piAnzZusatz)

              ' Zuweisen
              ptZusatz(piAnzZusatz).iIdx = i
              ptZusatz(piAnzZusatz).iIdLR = piId
              ptZusatz(piAnzZusatz).iLage = piLage  ' links = 32
              ptZusatz(piAnzZusatz).iLageFuehrung = iLage

              ' The thickness source depends on SRSsys(1).sInfo: bit 8 reads SRSleisteH, bit 64
              ' reads SSArollprof, otherwise SRSleisteK. eEinstZusatz is assigned only in the last
              ' two cases.
              If (Asc_C(SRSsys(kiHAM1).sInfo) And 8) > 0 Then
                ptZusatz(piAnzZusatz).eDicke = SRSleisteH(BSrollsonst(i).iPtr).eDicke(1)

                ' neue SRS
              ElseIf (Asc_C(SRSsys(kiHAM1).sInfo) And 64) > 0 Then
                ptZusatz(piAnzZusatz).eDicke = SSArollprof(BSrollsonst(i).iPtr).eDicke
                ptZusatz(piAnzZusatz).eEinstZusatz = SSArollprof(BSrollsonst(i).iPtr).eEinstZusatz

              Else
                ptZusatz(piAnzZusatz).eDicke = SRSleisteK(BSrollsonst(i).iPtr).eDicke
                ptZusatz(piAnzZusatz).eEinstZusatz = SRSleisteK(BSrollsonst(i).iPtr).eEinstZusatz

              End If

              ' Aufkantung Leiste beidseitig
              peDickeZusatz = peDickeZusatz + ptZusatz(piAnzZusatz).eDicke - ptZusatz(piAnzZusatz).eEinstZusatz

            ' Aufsatz strips record a thickness but do not add to peDickeZusatz.
            Case 2

              piAnzAufsatz = piAnzAufsatz + 1

              ReDim Preserve ptAufsatz(piAnzAufsatz)
              ' Zuweisen
              ptAufsatz(piAnzAufsatz).iIdx = i
              ptAufsatz(piAnzAufsatz).iIdLR = piId
              ptAufsatz(piAnzAufsatz).iLage = piLage
              ptAufsatz(piAnzAufsatz).iLageFuehrung = iLage

              If (Asc_C(SRSsys(kiHAM1).sInfo) And 8) > 0 Then
                ptAufsatz(piAnzAufsatz).eDicke = SRSleisteH(BSrollsonst(i).iPtr).eDicke(1)

                ' neue SRS
              ElseIf (Asc_C(SRSsys(kiHAM1).sInfo) And 64) > 0 Then
                ptAufsatz(piAnzAufsatz).eDicke = SSArollprof(BSrollsonst(i).iPtr).eDicke

              Else
                ptAufsatz(piAnzAufsatz).eDicke = SRSleisteK(BSrollsonst(i).iPtr).eDicke

              End If

              ' Aufkantung Leiste nur eine Seite
            Case 3

              ' Zubehör strips record only their position data, without any thickness.
              piAnzZubehoer = piAnzZubehoer + 1
              ReDim Preserve ptZubehoer(piAnzZubehoer)

              ' Zuweisen
              ptZubehoer(piAnzZubehoer).iIdx = i
              ptZubehoer(piAnzZubehoer).iIdLR = piId
              ptZubehoer(piAnzZubehoer).iLage = piLage
              ptZubehoer(piAnzZubehoer).iLageFuehrung = iLage

          End Select

        End If ' piLage

      End If ' führung leiste

    Next i

    csFehlerzeile = lZeile

  End Sub


  ''' <summary>
  ''' Height = top - bottom + top correction + bottom correction + ePanzerZugabe253 + peDickeZusatz
  ''' × tan(lower cut angle). Top and bottom come from the left guide if its bounding area is this
  ''' area, else from the last guide, else from the area's own doubling edges with zero correction.
  ''' As a side effect it stores the lower guide edge in eUnterkanteFuehr.
  ''' </summary>
  Public Function AWRO_Rolladenbereich_Panzerhoehe(ByRef piBereichNr As Short, _
                                                                ByRef piAnzFuehr As Short, _
           ByRef ptDatenFuehr() As DatenFuehrungsleiste, _
                                                      ByRef peDickeZusatz As Single) As Single


    Const getsubid As Integer = 10
    Dim lZeile As Integer
    lZeile = csFehlerzeile
    csFehlerzeile = klModulID + getsubid

    Dim iIndxU As Short

    Dim ePanzerO As Single
    Dim ePanzerU As Single
    Dim eMassO As Single
    Dim eMassU As Single
    Dim eZusatz As Single

    If (ptDatenFuehr(kiHAM1).iBereichOben = piBereichNr) Then
      ePanzerO = ptDatenFuehr(kiHAM1).eOben(ptDatenFuehr(kiHAM1).iIdxOben)
      eMassO = ptDatenFuehr(kiHAM1).eMassOben

    ElseIf (ptDatenFuehr(piAnzFuehr).iBereichOben = piBereichNr) Then
      ePanzerO = ptDatenFuehr(piAnzFuehr).eOben(ptDatenFuehr(piAnzFuehr).iIdxOben)
      eMassO = ptDatenFuehr(piAnzFuehr).eMassOben

    Else

      ePanzerO = BSrollber(piBereichNr).tAufd.ey
      eMassO = 0.0

    End If


    If (ptDatenFuehr(kiHAM1).iBereichUnten = piBereichNr) Then

      ePanzerU = ptDatenFuehr(kiHAM1).eUnten(ptDatenFuehr(kiHAM1).iIdxUnten)
      eMassU = ptDatenFuehr(kiHAM1).eMassUnten


    ElseIf (ptDatenFuehr(piAnzFuehr).iBereichUnten = piBereichNr) Then

      ePanzerU = ptDatenFuehr(piAnzFuehr).eUnten(ptDatenFuehr(piAnzFuehr).iIdxUnten)
      eMassU = ptDatenFuehr(piAnzFuehr).eMassUnten

    Else

      ePanzerU = BSrollber(piBereichNr).tAufd.ay
      eMassU = 0.0

    End If

    iIndxU = MBRO_HoleIndexAnschlussUnten(BSrollber(piBereichNr).iIdU)

    eZusatz = 0
    ' The lower guide edge is the chosen bottom minus its correction, e.g. 100 - 10 = 90.
    BSrollber(piBereichNr).eUnterkanteFuehr = ePanzerU - eMassU

    'Die Panzerbezugshoehe ist gleich oberer Anschlag des Dämmkastens
    '25.06.98
    ' Wenn kein Kasten vorhanden, dann diesen Wert wieder abziehen
    eZusatz = BSrollallg(kiHAM1).ePanzerZugabe253 ' Gesamtrolladenprgramm beachten

    ' The cut angle is converted from degrees to radians. Example: top 2400, bottom 100,
    ' corrections 5 and 10, zero addition, thickness 20 and angle 0 give 2315; at 45 degrees tan
    ' is 1, giving 2335.
    AWRO_Rolladenbereich_Panzerhoehe = CSng(ePanzerO - ePanzerU + eMassO + eMassU + eZusatz + peDickeZusatz * Math.Tan(BSrollansU(iIndxU).eSchnittwink * 3.141593 / 180.0))

    csFehlerzeile = lZeile
  End Function

  ''' <summary>
  ''' Entry routine. It resets all counters, builds guide 1 from the area's left id (side 32) and
  ''' guide 2 from its right id (side 128), and computes their data. On a piFehler above 0 it stops
  ''' early. Otherwise it collects the side strips, raises warning 5074 when the left and right
  ''' strip thicknesses differ, and stores the curtain height in BSrollber.
  ''' </summary>
  Public Sub MBRO_FuehrDaten_LeistenLR_Panzerhoehe(ByRef pbHolz As Boolean, _
                                                   ByRef piIdx As Short, _
                                                   ByRef piBereichNr As Short, _
                                                   ByRef piAnzFuehr As Short, _
                                         ByRef ptDatenFuehr() As DatenFuehrungsleiste, _
                                                   ByRef piAnzZusatz As Short, _
                                               ByRef ptZusatz() As TleisteLR, _
                                                   ByRef piAnzAufsatz As Short, _
                                             ByRef ptAufsatz() As TleisteLR, _
                                                  ByRef piAnzZubehoer As Short, _
                                                ByRef ptZubehoer() As TleisteLR, _
                                                         ByRef piFehler As Short, _
                                                 ByRef BS0z As Tzaehler, _
                                  ByRef BS0zwbld() As Tzwblendrahmen, _
                                            ByRef BS0aufdf() As Short, _
                                      ByRef BS0aufd() As Taufdopplung, _
                                         ByRef BS0bld() As Tblendrahmen, _
                                         ByRef BS0prs() As Tprs, _
                                           Optional ByVal piAnzAufd As Short = 0, _
                                           Optional ByVal piKastenNr As Short = 0)


    Const getsubid = 12
    Dim lZeile As Integer
    lZeile = csFehlerzeile
    csFehlerzeile = klModulID + getsubid

    Dim iIndexWin As Short
    Dim iIndex As Short
    Dim ePanzerhoehe1 As Single
    Dim ePanzerhoehe2 As Single

    piAnzFuehr = 0
    piAnzZusatz = 0
    piAnzAufsatz = 0
    piAnzZubehoer = 0

    ' Holen der Führungswerte des Bereichs
    Dim FH(1) As FuehrungsDaten
    ' -----------------------------
    ' links
    MBRO_HoleFuehrungsdaten(BSrollber(piBereichNr).iIdL, 32, FH, BS0prs)
    ' ptDatenFuehr is grown to index 1 here and to index 2 below, so after these steps piAnzFuehr
    ' is always 2; only FH(1) of the fetched data is used.
    piAnzFuehr = piAnzFuehr + 1

    ReDim Preserve ptDatenFuehr(piAnzFuehr)
    ptDatenFuehr(piAnzFuehr).tFuehrStd = FH(1).Clone
    ptDatenFuehr(piAnzFuehr).iIdLR = BSrollber(piBereichNr).iIdL


    ' A new FH array keeps the right side's data from being mixed with what was fetched for the
    ' left side.
    ReDim FH(1)
    ' rechts
    MBRO_HoleFuehrungsdaten(BSrollber(piBereichNr).iIdR, 128, FH, BS0prs)

    piAnzFuehr = piAnzFuehr + 1
    ReDim Preserve ptDatenFuehr(piAnzFuehr)
    ptDatenFuehr(piAnzFuehr).tFuehrStd = FH(1).Clone
    ptDatenFuehr(piAnzFuehr).iIdLR = BSrollber(piBereichNr).iIdR

    AWRO_Rolladenbereich_Fuehrung(pbHolz, piBereichNr, piAnzFuehr, ptDatenFuehr, piFehler, BS0z, BS0zwbld, BS0bld, BS0aufdf, BS0aufd, piAnzAufd, piKastenNr)


    ' When no connection was found, the strip and height steps are skipped and the area's stored
    ' height is left unchanged.
    If piFehler > 0 Then

      csFehlerzeile = lZeile
      Exit Sub

    End If

    ' Suche nach umlaufenden Anschlüssen
    iIndexWin = ALLG_FEHL_KlassNr(51, 36)
    ' The same index is passed to ALLG_FEHL_loeschen here and to ALLG_FEHL_aufnehmen for both
    ' warnings below.
    iIndex = iIndexWin

    ALLG_FEHL_loeschen(3, iIndexWin, iIndex, piIdx, 0)

    ' Leisten links und rechts ermitteln
    For iIndex = kiHAM1 To piAnzFuehr

      ' Doppelte Führung, andere Übergabe der Anschlussdaten der Leisten
      If ptDatenFuehr(iIndex).tFuehrStd.bDoppelteFuehrung Then
        ' links
        If iIndex = kiHAM1 Then

          ' With a double guide, only the left guide collects strips: those of its id for side 128
          ' go into ePanzerhoehe1, for side 32 into ePanzerhoehe2. A difference raises the warning
          ' only when the second value is positive.
          AWRO_Rolladenbereich_HoleLeistenLR(128, ptDatenFuehr(iIndex).iIdLR, piAnzZusatz, ptZusatz, piAnzAufsatz, ptAufsatz, piAnzZubehoer, ptZubehoer, ePanzerhoehe1)
          AWRO_Rolladenbereich_HoleLeistenLR(32, ptDatenFuehr(iIndex).iIdLR, piAnzZusatz, ptZusatz, piAnzAufsatz, ptAufsatz, piAnzZubehoer, ptZubehoer, ePanzerhoehe2)

          ' Fehlermeldung, wenn unterschiedliche Panzerhöhen links/rechts neben Wand
          If ePanzerhoehe1 <> ePanzerhoehe2 And ePanzerhoehe2 > 0.0 Then

            ALLG_FuelleFehlerwerte(ePanzerhoehe1, "<>", ePanzerhoehe2)
            ALLG_FEHL_aufnehmen(1, iIndexWin, piIdx, csanzeige, 5074, False)

          End If
        End If

      Else

        ' Single guides add the left id's strips for side 32 into ePanzerhoehe1 and the right id's
        ' strips for side 128 into ePanzerhoehe2.
        If iIndex = kiHAM1 Then
          ' links
          AWRO_Rolladenbereich_HoleLeistenLR(32, ptDatenFuehr(iIndex).iIdLR, piAnzZusatz, ptZusatz, piAnzAufsatz, ptAufsatz, piAnzZubehoer, ptZubehoer, ePanzerhoehe1)

        Else
          ' rechts
          AWRO_Rolladenbereich_HoleLeistenLR(128, ptDatenFuehr(iIndex).iIdLR, piAnzZusatz, ptZusatz, piAnzAufsatz, ptAufsatz, piAnzZubehoer, ptZubehoer, ePanzerhoehe2)

        End If

      End If

    Next iIndex

    ' A double right guide collects no strips in the loop, so its thickness is recomputed here
    ' from the right id without appending any strips.
    If ptDatenFuehr(kiHAM2).tFuehrStd.bDoppelteFuehrung = True Then
      ''' Info. da bei zweifacher Schienenführung rechts eine weitere Leiste fehlt ???
      ePanzerhoehe2 = MBRO_Zusatzleistendicke(BSrollber(piBereichNr).iIdR, 128)
    End If

    ' A mismatch is only recorded as a warning; the height is still computed from the left-side
    ' value.
    If ePanzerhoehe1 <> ePanzerhoehe2 Then
      ALLG_FuelleFehlerwerte(ePanzerhoehe1, "<>", ePanzerhoehe2)
      ALLG_FEHL_aufnehmen(1, iIndexWin, piIdx, csanzeige, 5074, False) ' Ausgabe als Warnung
    End If

    ' The left thickness ePanzerhoehe1 is the one that enters the tangent term of the height.
    BSrollber(piBereichNr).ePanzerHoehe = AWRO_Rolladenbereich_Panzerhoehe(piBereichNr, piAnzFuehr, ptDatenFuehr, ePanzerhoehe1)

    csFehlerzeile = lZeile
  End Sub

  ''' <summary>
  ''' Linear search over BSrollansO for the first record with the given iZwNr; returns its index or
  ''' 0 when none matches, which the callers treat as a missing connection.
  ''' </summary>
  Public Function MBRO_HoleIndexAnschlussOben(ByRef piZwNr As Short) As Short

    Const getsubid As Integer = 14
    Dim lZeile As Integer
    lZeile = csFehlerzeile
    csFehlerzeile = klModulID + getsubid

    ' local variables
    Dim i As Short

    MBRO_HoleIndexAnschlussOben = 0

    For i = kiHAM1 To BSrollz(kiHAM1).iAnzAnsO
      If BSrollansO(i).iZwNr = piZwNr Then
        MBRO_HoleIndexAnschlussOben = i
        Exit For
      End If
    Next i

    csFehlerzeile = lZeile
  End Function

  ''' <summary>
  ''' Same search over BSrollansU, again returning the first matching index or 0.
  ''' </summary>
  Public Function MBRO_HoleIndexAnschlussUnten(ByRef piZwNr As Short) As Short

    Const getsubid As Integer = 16
    Dim lZeile As Integer
    lZeile = csFehlerzeile
    csFehlerzeile = klModulID + getsubid

    ' local variables
    Dim i As Short

    MBRO_HoleIndexAnschlussUnten = 0

    For i = kiHAM1 To BSrollz(kiHAM1).iAnzAnsU
      If BSrollansU(i).iZwNr = piZwNr Then
        MBRO_HoleIndexAnschlussUnten = i
        Exit For
      End If
    Next i

    csFehlerzeile = lZeile
  End Function

  ''' <summary>
  ''' Sums the thickness of the Zusatz strips of piId (low three bits equal 1) whose side bits
  ''' differ from piLage, using the same three sources as AWRO_Rolladenbereich_HoleLeistenLR.
  ''' Example: two strips of thickness 20 with insertion 5 give 30; the SRSleisteH source adds
  ''' thickness without subtraction.
  ''' </summary>
  Public Function MBRO_Zusatzleistendicke(ByRef piId As Short, ByRef piLage As Short) As Single

    Const getsubid As Integer = 18

    Dim lZeile As Integer
    lZeile = csFehlerzeile
    csFehlerzeile = klModulID + getsubid

    ' local variables
    Dim i As Short

    MBRO_Zusatzleistendicke = 0

    For i = kiHAM1 To BSrollz(kiHAM1).iAnzSonst

      ' Leiste zur Führung
      If BSrollsonst(i).sKz <> "F" And BSrollsonst(i).iId = piId _
       And (Asc_C(BSrollsonst(i).sKz) And 7) = kiHAM1 _
       And (Asc_C(BSrollsonst(i).sKz) And 160) <> piLage Then
        ' Leiste ist einer bestimmten Seite zugeordnet
        ' Leiste als Zusatzleiste

        If (Asc_C(SRSsys(kiHAM1).sInfo) And 8) > 0 Then
          MBRO_Zusatzleistendicke = MBRO_Zusatzleistendicke + SRSleisteH(BSrollsonst(i).iPtr).eDicke(1)

          ' neue SRS
        ElseIf (Asc_C(SRSsys(kiHAM1).sInfo) And 64) > 0 Then
          MBRO_Zusatzleistendicke = MBRO_Zusatzleistendicke + SSArollprof(BSrollsonst(i).iPtr).eDicke _
                                    - SSArollprof(BSrollsonst(i).iPtr).eEinstZusatz '10.03.97  1.10.97

        Else
          MBRO_Zusatzleistendicke = MBRO_Zusatzleistendicke + SRSleisteK(BSrollsonst(i).iPtr).eDicke _
                                    - SRSleisteK(BSrollsonst(i).iPtr).eEinstZusatz
        End If
      End If
    Next i

    csFehlerzeile = lZeile
  End Function

  ''' <summary>
  ''' Fills entry piLage - 1 of ptEckVb (0 for the lower, 1 for the upper connection) with the stirn
  ''' count, formula 20 + piBerArt, cut angle and the element connected to, stored in iId(0, ...)
  ''' and sKbez. If the selected id is above 5000, nothing is written. piBerArt is the sFormel value
  ''' chosen by the caller.
  ''' </summary>
  Public Sub AWRO_Rolladenbereich_AnschlussOU(ByVal pbLinks As Boolean, _
                                                    ByVal piBerArt As Short, _
                                                    ByVal piBereichNr As Short, _
                                                    ByVal piLage As Short, _
                                                    ByRef ptEckVb() As TKKeckverbindung, _
                                                    ByRef BS0z As Tzaehler, _
                                    ByRef BS0zwbld() As Tzwblendrahmen, _
                                           ByRef BS0aufdf() As Short, _
                                     ByRef BS0aufd() As Taufdopplung, _
                                      ByRef BS0bld() As Tblendrahmen, _
                                       ByVal piAnzAufd As Short,
                                       ByVal piKastenNr As Short, _
                                         ByVal peSchnittwinkel As Single)


    Const getsubid As Integer = 20

    Dim lZeile As Integer
    lZeile = csFehlerzeile
    csFehlerzeile = klModulID + getsubid

    Dim pbHolz As Boolean

    ' local variables
    Dim iIndu, iIndex, i, iAufdSchicht, iAnzAufd As Short
    Dim ePosEck, eZwabst, eAbstand As Single

    ' Bereichsgrenzen bestimmen

    Dim tAufd(2) As Aufdopplungsdaten

    'link oder rechte Seite
    If (pbLinks) Then
      ' ePosEck, the area's left or right x, is the reference for every nearest-element search
      ' below.
      ePosEck = BSrollber(piBereichNr).ePx(1)
    Else
      ePosEck = BSrollber(piBereichNr).ePx(2)
    End If


    ' Anschluss oben oder unten?
    If piLage = kiHAM1 Then
      iIndu = BSrollber(piBereichNr).iIdU
    Else
      iIndu = BSrollber(piBereichNr).iIdO
    End If


    If iIndu > 5000 Then
      'Kein Anschluss an die Wand sondern an eine Leiste
      csFehlerzeile = lZeile
      Exit Sub
    End If


    ' Wandopplung da
    If piAnzAufd > 0 Then
      iAnzAufd = piAnzAufd
    Else
      iAnzAufd = BS0z.aufdf
    End If

    ' Bereichskoordinaten
    ptEckVb(piLage - kiHAM1).iAnzStirn = kiHAM1

    ' Example: piBerArt 3 for the lower connection gives ptEckVb(0).iFormel = 23.
    ptEckVb(piLage - kiHAM1).iFormel = 20 + piBerArt

    '21.04.2001
    ptEckVb(piLage - kiHAM1).eSchnittwink = peSchnittwinkel

    iIndex = 0

    ' The first match always replaces this value through the iIndex = 0 branch, so it never
    ' decides a comparison by itself.
    eAbstand = 100000.0 ' große Zahl (!!)

    ' Type 4 needs no search: it always links to counter 1 with the box number and sets "SZ".
    If piBerArt = kiHAM4 Then
      '07.08.98
      ' innerer Anschluss am Stock Zaehler immer
      ptEckVb(piLage - kiHAM1).iId(0, 0) = kiHAM1
      ptEckVb(piLage - kiHAM1).iId(0, 1) = piKastenNr
      ptEckVb(piLage - kiHAM1).iId(0, 2) = 0
      ptEckVb(piLage - kiHAM1).sKbez = "SZ"

    Else

      ' Anschluss innen oder außen
      If (piBerArt = kiHAM1 OrElse piBerArt = kiHAM3) AndAlso BS0zwbld(iIndu).anzaufd > 0 Then

        ' Abstand Aufdopplung von Bereichsgrenze suchen

        For i = iAnzAufd To kiHAM1 Step -1

          ' Doublings with the connection id are scanned from the highest slot down. Their
          ' geometry comes from UMRI_Aufdopplung_DatenAusVerbindung, and the one whose edge lies
          ' nearest ePosEck is kept.
          If BS0aufdf(i) > 0 Then

            ' nur Aufdopplungen
            If (Asc_C(BS0aufd(BS0aufdf(i)).kz) And 8) = 0 Then

              If BS0aufd(BS0aufdf(i)).snr = iIndu Then

                pbHolz = True
                Call UMRI_Aufdopplung_DatenAusVerbindung(pbHolz, BS0aufdf(i), tAufd, BS0aufd, BS1iverb, BS1zkverb)

                If (pbLinks) Then
                  ' The left side uses the smaller of the two ePx(1) values, the right side the
                  ' larger. Example: 120 and 150 on the left with ePosEck 100 give edge 120 and
                  ' distance 20.
                  eZwabst = Minimum(tAufd(kiHAM1).ePx(1), tAufd(2).ePx(1))
                Else
                  eZwabst = Maximum(tAufd(kiHAM1).ePx(1), tAufd(2).ePx(1))
                End If

                If iIndex = 0 Then
                  iIndex = BS0aufdf(i)
                  iAufdSchicht = BS0aufd(BS0aufdf(i)).iSchicht

                  eAbstand = Math.Abs(ePosEck - eZwabst)

                Else
                  ' Only doublings in the same layer as the first match compete; the scan stops at
                  ' the first doubling of another layer.
                  If iAufdSchicht <> BS0aufd(BS0aufdf(i)).iSchicht Then
                    Exit For
                  ElseIf (Math.Abs(ePosEck - eZwabst) < eAbstand) Then
                    iIndex = BS0aufdf(i)
                    eAbstand = Math.Abs(ePosEck - eZwabst)
                  End If
                End If
              End If
            End If
          End If
        Next i

        ' The nearest doubling is stored as type 2 with mark "SD"; if none matched, the entry
        ' keeps only the formula and angle.
        If iIndex > 0 Then
          ptEckVb(piLage - kiHAM1).iId(0, 0) = kiHAM2
          ptEckVb(piLage - kiHAM1).iId(0, 1) = iIndex
          ptEckVb(piLage - kiHAM1).sKbez = "SD"
        End If

        ' Type 3 runs a second search for an inner connection and, if found, overwrites type,
        ' index and mark with "SZ". For wood or wood-aluminium a doubling qualifies through
        ' bBasisProfil of its standard profile; otherwise through bit 16 of its profile usage.
        If piBerArt = kiHAM3 Then

          ' innerer Anschluss
          iIndex = 0

          eAbstand = 100000.0 ' große Zahl (!!)

          ' Abstand Aufdopplung von Bereichsgrenze suchen

          Dim bFound As Boolean = False

          For i = iAnzAufd To kiHAM1 Step -1

            If BS0aufdf(i) > 0 Then

              ' nur Aufdopplungen
              If (Asc_C(BS0aufd(BS0aufdf(i)).kz) And 8) = 0 Then
                If BS0aufd(BS0aufdf(i)).snr = iIndu Then

                  ' bFound is cleared for each candidate so an earlier match cannot let a later
                  ' doubling through.
                  bFound = False

                  If CSaftmerk.material.IsWoodOrWoodAluminum Then

                    ' Überprüfung, ob es eine STdaufd Profil mit Eigenschaft Führung gibt

                    '27.08.98
                    'StdA hier holz (keine Frage der Wand)

                    If SSHaufd(BS0aufd(BS0aufdf(i)).stdptr).bBasisProfil Then 'Skelettprofil
                      bFound = True
                    End If

                  ElseIf (SSKhp(SSKhpv(BS0aufd(BS0aufdf(i)).stdptr).iPtrHP).yVerw(kiHAM1) And 16) > 0 Then
                    bFound = True
                  End If

                  If bFound Then

                    'Holz oder Kunsstoff

                    pbHolz = True
                    Call UMRI_Aufdopplung_DatenAusVerbindung(pbHolz, BS0aufdf(i), tAufd, BS0aufd, BS1iverb, BS1zkverb)

                    If (pbLinks) Then
                      eZwabst = Minimum(tAufd(kiHAM1).ePx(1), tAufd(2).ePx(1))

                    Else
                      eZwabst = Maximum(tAufd(kiHAM1).ePx(1), tAufd(2).ePx(1))

                    End If

                    If iIndex = 0 Then

                      iIndex = BS0aufdf(i)
                      iAufdSchicht = BS0aufd(BS0aufdf(i)).iSchicht

                      eAbstand = Math.Abs(ePosEck - eZwabst)

                    Else

                      If iAufdSchicht <> BS0aufd(BS0aufdf(i)).iSchicht Then
                        Exit For
                      ElseIf (Math.Abs(ePosEck - eZwabst) < eAbstand) Then
                        iIndex = BS0aufdf(i)
                        eAbstand = Math.Abs(ePosEck - eZwabst)

                      End If

                    End If

                  End If

                End If

              End If

            End If

          Next i

          ' If no inner doubling qualifies, the "SD" result of the first search remains.
          If iIndex > 0 Then
            ptEckVb(piLage - kiHAM1).iId(0, 0) = kiHAM2
            ptEckVb(piLage - kiHAM1).iId(0, 1) = iIndex
            ptEckVb(piLage - kiHAM1).sKbez = "SZ"
          End If

        End If

      Else

        ' Anschluss am Bauöffnungsrahmen - Laibung
        For i = kiHAM1 To BS0z.bld
          ' This branch serves types other than 4 when no doubling is recorded for the id, and
          ' type 2 always: the nearest non-"F" frame with the id is found by its inner ax/ex
          ' edges.
          If BS0bld(i).fz <> "F" Then

            If BS0bld(i).snr = iIndu Then

              If (pbLinks) Then
                eZwabst = Minimum(BS0bld(i).innen.ax, BS0bld(i).innen.ex)

              Else
                eZwabst = Maximum(BS0bld(i).innen.ax, BS0bld(i).innen.ex)

              End If

              If iIndex = 0 Then
                iIndex = i
                eAbstand = Math.Abs(ePosEck - eZwabst)

              ElseIf (Math.Abs(ePosEck - eZwabst) < eAbstand) Then
                iIndex = i
                eAbstand = Math.Abs(ePosEck - eZwabst)

              End If
            End If
          End If
        Next i

        If iIndex > 0 Then

          ' jz bit 1 marks a block frame, and its replacement parts are searched instead; the
          ' nearest one is stored as type 5. Otherwise the frame element itself is stored as type 4.
          If (Asc_C(BS0bld(iIndex).jz) And 1) > 0 Then

            ' kein Blendrahmen basierte - Blockrahmen
            ' evtl. Wechselteil suchen
            Dim iZaehler As Short = 0
            Dim iBlaufstlgNr(1) As Short

            ' STDK_Wechselteile returns the count and numbers of replacement parts; the nearest of
            ' them by inner edge is chosen. With a count of 0, type 5 is stored with index 0.
            STDK_Wechselteile(iIndex, iZaehler, iBlaufstlgNr, BSstpz(kiHAM1).iAnzTbl, BSteiltbl)

            ' Suche nach Anschluss
            iIndex = 0
            eAbstand = 100000.0 ' große Zahl (!!)

            For i = kiHAM1 To iZaehler

              If (pbLinks) Then
                eZwabst = Minimum(BSblaustlg(iBlaufstlgNr(i)).innen.ax, BSblaustlg(iBlaufstlgNr(i)).innen.ex)


              Else
                eZwabst = Maximum(BSblaustlg(iBlaufstlgNr(i)).innen.ax, BSblaustlg(iBlaufstlgNr(i)).innen.ex)

              End If

              If iIndex = 0 Then
                iIndex = iBlaufstlgNr(i)
                eAbstand = Math.Abs(ePosEck - eZwabst)

              ElseIf (Math.Abs(ePosEck - eZwabst) < eAbstand) Then
                iIndex = iBlaufstlgNr(i)
                eAbstand = Math.Abs(ePosEck - eZwabst)

              End If

            Next i

            ptEckVb(piLage - kiHAM1).iId(0, 0) = 5 ' Anschluss am Wechselteil

            ptEckVb(piLage - kiHAM1).iId(0, 1) = iIndex

          Else
            ' Blendrahmen basierte Bauöffnung
            ptEckVb(piLage - kiHAM1).iId(0, 0) = 4 ' Anschluss am Blendrahmen

            ptEckVb(piLage - kiHAM1).iId(0, 1) = iIndex

          End If

          ' Both the frame and the replacement-part case are marked "SD".
          ptEckVb(piLage - kiHAM1).sKbez = "SD"

        End If

      End If

    End If

    csFehlerzeile = lZeile

  End Sub


  ''' <summary>
  ''' Subtracts 1000 from the id to index BS1prs. When the kz code has bit 8 or 16 set: bit 4 gives
  ''' koord.ax, bit 16 gives ax minus half the width, otherwise ax plus half the width. Without bits
  ''' 8 and 16, ax is used. Example: ax 500, width 40 with bit 16 gives 480, with only bit 8 gives
  ''' 520.
  ''' </summary>
  Public Function AWRO_Rolladenbereich_Fuehrung_Achse(ByVal piId As Short) As Single

    Const getsubid As Integer = 22
    Dim idw As Short
    Dim eWert As Single
    Dim lZeile As Integer

    lZeile = csFehlerzeile
    csFehlerzeile = klModulID + getsubid
    idw = piId - 1000

    If (Asc_C(BS1prs(idw).kz) And 24) > 0 Then

      If (Asc_C(BS1prs(idw).kz) And 4) > 0 Then

        eWert = BS1prs(idw).koord.ax

      ElseIf (Asc_C(BS1prs(idw).kz) And 16) > 0 Then

        eWert = BS1prs(idw).koord.ax - BS1prs(idw).breite / 2

      Else

        eWert = BS1prs(idw).koord.ax + BS1prs(idw).breite / 2

      End If
    Else

      eWert = BS1prs(idw).koord.ax

    End If

    AWRO_Rolladenbereich_Fuehrung_Achse = eWert

    csFehlerzeile = lZeile

  End Function


End Module
