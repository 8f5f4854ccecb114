Imports Telbetra.Construction.Text
Imports Telbetra.Construction.Types

''' <summary>
''' Builds the contour of add-on and additional cladding strips: front edges, end views, mitred
''' joints and coupling cut-backs, appended point by point to ptUmriss.
''' </summary>
Public Module erfb01g

    Private Const klModul As Short = 6315 'Nr. entspricht dem Anfang des Namens des Moduls
    Private Const klModulID As Integer = 6315000
    '
    '-----Kapitelname:
    '     Aufdopplung
    '-----Unterprogrammname:
    '     UMRI_Aufdopplung
    '-----Ein-/Ausgabeparameter:
    '     pbZusAufd = wenn True , ist Index der zusaufd. Index Bearbeitung Struktur zusaufd
    '                 wenn False, ist Index der aufd.     Index Bearbeitung Struktur aufd
    '     piWas     = 1 Berechnen
    '               = 2 Umriss
    '     piDurchlauf = 1 für ersten Durchlauf
    '                 = 2 für zweiten Durchlauf
    '     piIdx     = Index der Aufdopplungsposition
    '     BS0aufd() = E  : Aufdopplung
    '-----Beschreibung:
    '      Umrißberechnung Aufdopplung
    '      Zuerst wird die Frontalansicht berechnet
    '-----Ruft auf:
    '     UMRI_Aufdopplung_DatenAusVerbindung
    '     UMRI_ALLG_VorgKurs
    '     UMRI_Aufdopplung_AnzeigeBerechnung
    '     UMRI_SeiteAufnehmen
    '     UMRI_Aufdopplung_Stirn
    '-----Bemerkungen:
    '      keine
    '-----Historie:
    '     Fr 15.07.05 Erstversion
    Public Sub UMRI_Aufdopplung _
    (ByRef pbZusAufd As Boolean, _
     ByRef piWas As Short, _
     ByRef piDurchlauf As Short, _
     ByRef piIdx As Short, _
     ByRef BS0z As Types.Tzaehler, _
     ByRef BS0aufd() As Types.Taufdopplung, _
     ByRef BS0zusaufd() As Types.Taufdopplung, _
     ByRef BS0kpmaufd() As Types.TKopplungMachtAufdopplung, _
     ByRef BS0zwbld() As Types.Tzwblendrahmen, _
     ByRef BS0iverb() As Types.Tiverbindung, _
     ByRef BS0zkverb() As Types.Tzkverbindung, _
     ByRef BS0aufdgehr() As Types.TzuordnungGehrung, _
     ByRef BS0bldupd() As Types.Trahmenupdate, _
     ByRef piAnz As Short, _
     ByRef ptUmriss() As Types.UmrissSeite)
        Const subName As String = "UMRI_Aufdopplung"
        Const selectionName As String = ""

        Dim i As Short
        Dim snr As Short
        Dim iSeiteU As Short
        Dim bHolz As Boolean
        Dim ptAufdopplungsdatenLage(2) As Types.Aufdopplungsdaten
        Dim csFehlerRelativ As Integer

        ' Each routine saves the caller's csFehlerzeile and restores it on every exit path,
        ' including the early exits. Its own code is klModulID plus an even offset, here 6315000 +
        ' 2.
        csFehlerRelativ = csFehlerzeile
        csFehlerzeile = 6315002

        ' Felder löschen
        Call Utility.Initialize(ptAufdopplungsdatenLage)

        ' Anzahl Punkte Umriss zurücksetzen
        piAnz = 0

        ' bHolz is True only for wood or wood-aluminium in the first pass. In the second pass even
        ' wood strips take the metal data path, including the coupling lookup in
        ' UMRI_Aufdopplung_AnzeigeBerechnung.
        If (CSaftmerk.material.IsWoodOrWoodAluminum) And (piDurchlauf = 1) Then
            bHolz = True
        Else
            bHolz = False
        End If

        ' Bearbeitungsdaten aus Verbindung ermitteln
        If pbZusAufd Then
            ' snr is read from the array selected by pbZusAufd, and the same array is passed on.
            ' BS0zwbld(snr) below must exist for that strip.
            snr = BS0zusaufd(piIdx).snr
            Call UMRI_Aufdopplung_DatenAusVerbindung _
            (bHolz, _
             piIdx, _
             ptAufdopplungsdatenLage, _
             BS0zusaufd, _
             BS0iverb, _
             BS0zkverb)
        Else
            ' The plain strip array is used here. The index meaning of piIdx depends on pbZusAufd.
            snr = BS0aufd(piIdx).snr
            Call UMRI_Aufdopplung_DatenAusVerbindung _
            (bHolz, _
             piIdx, _
             ptAufdopplungsdatenLage, _
             BS0aufd, _
             BS0iverb, _
             BS0zkverb)
        End If

        ' Only sides 1 and 2 are used. Element 0 of ptAufdopplungsdatenLage stays as initialized.
        For i = 1 To 2
            ' bOfwGr180 der Gusseisenkennung übertragen
            ptAufdopplungsdatenLage(i).bOfwGr180 = BS0zwbld(snr).bOfwGr180(i)
            ' Kurs der Gusseisenkennung übertragen
            ptAufdopplungsdatenLage(i).sKurs = BS0zwbld(snr).kurs
        Next i

        ' In outline mode (piWas = 2) mitres are switched off, so UMRI_Aufdopplung_Stirn always
        ' draws plain end edges.
        If piWas = 2 Then
            ptAufdopplungsdatenLage(1).bGehrung = False
            ptAufdopplungsdatenLage(2).bGehrung = False
        End If

        ' Start der Stirnansicht bestimmen
        iSeiteU = 2

        ' Kante Frontalansicht vorwaertsrichtung
        ' -------------------------------------------------
        Call UMRI_SeiteAufnehmen _
        (ptAufdopplungsdatenLage(iSeiteU).ePx(1), _
            ptAufdopplungsdatenLage(iSeiteU).ePy(1), _
            True, "l", 0, _
            piAnz, ptUmriss, 0, 0.0, True, False)

        ' Stirnansicht der Aufdopplung
        ' -------------------------------------------------
        Call UMRI_Aufdopplung_Stirn _
        (pbZusAufd, bHolz, piIdx, _
         iSeiteU, ptAufdopplungsdatenLage, BS0z, BS0aufd, BS0zusaufd, BS0kpmaufd, _
         BS0zwbld, BS0iverb, BS0zkverb, BS0aufdgehr, BS0bldupd, _
         piAnz, ptUmriss)

        ' Kante Frontalansicht rückwaertsrichtung
        ' -------------------------------------------------
        ' iSeiteU = Seite unten
        Call UMRI_SeiteAufnehmen _
        (ptAufdopplungsdatenLage(3 - iSeiteU).ePx(2), _
            ptAufdopplungsdatenLage(3 - iSeiteU).ePy(2), _
            True, "l", 0, _
            piAnz, ptUmriss, 0, 0.0, True, False)

        ' Stirnansicht der Aufdopplung
        ' -------------------------------------------------
        Call UMRI_Aufdopplung_Stirn _
        (pbZusAufd, bHolz, piIdx, _
         3 - iSeiteU, ptAufdopplungsdatenLage, BS0z, BS0aufd, BS0zusaufd, BS0kpmaufd, _
         BS0zwbld, BS0iverb, BS0zkverb, BS0aufdgehr, BS0bldupd, _
         piAnz, ptUmriss)

        ' Voraugskursinfo auf false setzen
        Call UMRI_ALLG_VorgKurs(False, piAnz, ptUmriss)

        'wenn Berechnung, dann Anzeige der Kopplung
        ' -------------------------------------------------
        If piWas = 1 Then
            ' The coupling cut-back applies only in calculation mode. It runs after
            ' UMRI_ALLG_VorgKurs, on the finished outline.
            If pbZusAufd Then
                Call UMRI_Aufdopplung_AnzeigeBerechnung(bHolz, piIdx, piAnz, ptUmriss, BS0zusaufd)
            Else
                Call UMRI_Aufdopplung_AnzeigeBerechnung(bHolz, piIdx, piAnz, ptUmriss, BS0aufd)
            End If
        End If

        ' Restores the caller's error line code.
        csFehlerzeile = csFehlerRelativ
    End Sub
    '
    '-----Kapitelname:
    '     Aufdopplung
    '-----Unterprogrammname:
    '     UMRI_Aufdopplung_AnzeigeBerechnung
    '-----Ein-/Ausgabeparameter:
    '     pbHolz    = True = Aufdopplung bei Holz
    '                        bei Metall wird RblKopplung Kd ausgewertet
    '     piIdx     = Index der Aufdopplungsposition
    '     piAnz     = E/A: 1. freie Position im Umrißfeld
    '     ptUmriss()= E/A: Profilumriß
    '     BS0aufd() = E  : Aufdopplung
    '-----Beschreibung:
    '      Umrißberechnung Ansicht Aufdopplung.
    '-----Aufrufe:
    '     von UMRI_Aufdopplung
    '-----Ruft auf:
    '     UMRI_ALLG_IndexRechteSeite
    '     UMRI_ALLG_RechtsAusKopplung
    '     UMRI_ALLG_Straffen
    '-----Bemerkungen:
    '      keine
    '-----Historie:
    '     Fr 15.07.05 Erstversion
    Public Sub UMRI_Aufdopplung_AnzeigeBerechnung _
    (ByRef pbHolz As Boolean, _
     ByRef piIdx As Short, _
     ByRef piAnz As Short, _
     ByRef ptUmriss() As Types.UmrissSeite, _
     ByRef BS0aufd() As Types.Taufdopplung)
        Const subName As String = "UMRI_Aufdopplung_AnzeigeBerechnung"
        Const selectionName As String = ""

        Dim ebr As Single
        Dim b As Boolean()
        Dim iSeiteRe As Short
        Dim csFehlerRelativ As Integer

        csFehlerRelativ = csFehlerzeile
        csFehlerzeile = 6315004

        ' Prüfen, ob Index noch daten im Pruefpuffer sind
        ' -------------------------------------------------
        If piIdx > UBound(BS0aufd) Then
            ' An index beyond the array leaves the outline untouched.
            csFehlerzeile = csFehlerRelativ
            Exit Sub
        End If

        ' Kopplung holen
        ' -------------------------------------------------
        If pbHolz Then
            ' Wood takes the coupling width from the strip's standard data. Metal takes it from
            ' the rebate code of the frame profile.
            ebr = SSHaufdi(SSHaufd(BS0aufd(piIdx).stdptr).iPtr).eKoppl
        Else
            ebr = SSKhpfakz(SSKhp(SSKhpv(BS0aufd(piIdx).stdptr).iPtrHP).iPtrFalzKz(1)).eKpEkoppl
        End If

        ' Kein Weiterbearbeiten wenn Kopplung Null oder kleiner
        ' -------------------------------------------------
        If ebr <= 0 Then
            ' No coupling, or a negative one, leaves the outline unchanged.
            csFehlerzeile = csFehlerRelativ
            Exit Sub
        End If

        ' Falzbreite Kd größer oder gleich Aufdopplungsbreite wird nicht bearbeitet
        ' -------------------------------------------------
        If ebr >= BS0aufd(piIdx).breite Then
            ' A coupling at least as wide as the strip leaves the outline unchanged. Example:
            ' breite 40 and ebr 40 keeps the outline as computed.
            csFehlerzeile = csFehlerRelativ
            Exit Sub
        End If

        ' One flag per point, indices 0 to piAnz. UMRI_ALLG_RechtsAusKopplung fills them and
        ' UMRI_ALLG_Straffen reads them, so that order is required.
        ReDim b(piAnz)

        ' Index der Rechten Seite des Umrissfeld
        ' -------------------------------------------------
        iSeiteRe = UMRI_ALLG_IndexRechteSeite(piAnz, ptUmriss, 1)

        ' Pruefung rechter Rand
        ' -------------------------------------------------
        Call UMRI_ALLG_RechtsAusKopplung _
    (iSeiteRe, b, ebr, piAnz, ptUmriss)

        ' Umriss straffen
        ' -------------------------------------------------
        Call UMRI_ALLG_Straffen(b, piAnz, ptUmriss)

        csFehlerzeile = csFehlerRelativ
    End Sub
    '
    '-----Kapitelname:
    '     Aufdopplung
    '-----Unterprogrammname:
    '     UMRI_Aufdopplung_Stirn
    '-----Ein-/Ausgabeparameter:
    '     pbZusAufd = wenn True , ist Index der zusaufd. Index Bearbeitung Struktur zusaufd
    '                 wenn False, ist Index der aufd.     Index Bearbeitung Struktur aufd
    '     pbHolz    = True = Aufdopplung bei Holz
    '                        bei Metall wird RblKopplung Kd ausgewertet
    '     piIdx     = Index der Aufdopplungsposition
    '     ptDaten() = E/A: Struktur mit Umrißinfo des Profils
    '     BS0aufd() = E  : Aufdopplung
    '-----Beschreibung:
    '      Stirnansicht einer Aufdopplung
    '-----Aufrufe:
    '     von UMRI_Aufdopplung
    '-----Ruft auf:
    '     MBEV_Laenge_UrIdx
    '     UMRI_Aufdopplung_DatenAusVerbindung
    '     UMRI_Aufdopplung_GehrungAnsicht
    '     UMRI_SeiteAufnehmen
    '     Swap
    '     Rahmenaenderungensuchen
    '-----Bemerkungen:
    '      keine
    '-----Historie:
    '     Fr 15.07.05 Erstversion
    Public Sub UMRI_Aufdopplung_Stirn _
    (ByRef pbZusAufd As Boolean, _
     ByRef pbHolz As Boolean, _
     ByRef piIdx As Short, _
     ByRef piLageAE As Short, _
     ByRef ptDaten() As Types.Aufdopplungsdaten, _
     ByRef BS0z As Types.Tzaehler, _
     ByRef BS0aufd() As Types.Taufdopplung, _
     ByRef BS0zusaufd() As Types.Taufdopplung, _
     ByRef BS0kpmaufd() As Types.TKopplungMachtAufdopplung, _
     ByRef BS0zwbld() As Types.Tzwblendrahmen, _
     ByRef BS0iverb() As Types.Tiverbindung, _
     ByRef BS0zkverb() As Types.Tzkverbindung, _
     ByRef BS0aufdgehr() As Types.TzuordnungGehrung, _
     ByRef BS0bldupd() As Types.Trahmenupdate, _
     ByRef piAnz As Short, _
     ByRef ptUmriss() As Types.UmrissSeite)
        Const subName As String = "UMRI_Aufdopplung_Stirn"
        Const selectionName As String = ""

        Dim i As Integer
        Dim iIdxVerb As Short
        Dim snr As Short
        Dim iIdxZge As Short
        Dim iDir As Short
        Dim iLagle2 As Short
        Dim dLage As Short
        Dim eLg1 As Single
        Dim eLg2 As Single
        Dim eX1 As Single
        Dim eY1 As Single
        Dim eX2 As Single
        Dim eY2 As Single
        Dim mLg As Single
        Dim SQquerschnitt As String = String.Empty
        Dim SQaufdrichtung As String
        Dim SQlage As String
        Dim i_Bldblatt As Short

        Dim aufdUpdate As New Types.Datenausbldupdate
        Dim csFehlerRelativ As Integer

        csFehlerRelativ = csFehlerzeile
        ' The end view is drawn for one side only, piLageAE 1 or 2. The caller invokes it once per
        ' side.
        csFehlerzeile = 6315006

        ' Gehrung gesetzt
        ' -------------------------------------------------
        If ptDaten(piLageAE).bGehrung Then

            ' Zuordnung der Gehrungsseiten
            ' -------------------------------------------------
            If pbZusAufd Then
                ' For an additional strip the mitre table is searched with the index returned by
                ' MBEV_Laenge_UrIdx, not with piIdx. From here on iIdxZge is used as an index into
                ' BS0aufd.
                iIdxZge = MBEV_Laenge_UrIdx(piIdx, BS0z, BS0kpmaufd)
            Else
                iIdxZge = piIdx
            End If
            Call UMRI_Aufdopplung_Zuordnung _
    (iIdxVerb, iIdxZge, piLageAE, BS0z, BS0aufdgehr)

        End If

        ' iIdxVerb is nonzero only when the side is mitred and UMRI_Aufdopplung_Zuordnung found a
        ' partner. Otherwise it keeps its default of 0 and the simple end edge below is drawn.
        If iIdxVerb > 0 Then

            ' Rahmen hat verbundene Aufdopplung
            ' -------------------------------------------------
            Dim ptAufdopplungsdatenVerb(2) As Types.Aufdopplungsdaten
            ' The partner strip's edge data is built the same way as this strip's, always from
            ' BS0aufd.
            Call Utility.Initialize(ptAufdopplungsdatenVerb)
            Call UMRI_Aufdopplung_DatenAusVerbindung _
    (pbHolz, _
     iIdxVerb, _
     ptAufdopplungsdatenVerb, _
     BS0aufd, _
     BS0iverb, _
     BS0zkverb)

            ' snr and the widths below are read from BS0aufd even when an additional strip is
            ' drawn.
            snr = BS0aufd(iIdxVerb).snr
            ' Only the course is copied for the partner. Its bOfwGr180 is not read in the mitre
            ' view.
            For i = 1 To 2
                ' Kurs der Gusseisenkennung übertragen
                ptAufdopplungsdatenVerb(i).sKurs = BS0zwbld(snr).kurs
            Next i

            ' Strips of different width need the stepped mitre view. Equal widths meet in one
            ' intersection of the two strips' edge lines, taken at point 1 or point 2 depending on
            ' bOfwGr180.
            If BS0aufd(iIdxZge).breite <> BS0aufd(iIdxVerb).breite Then

                ' nicht gleicher Breite
                ' -------------------------------------------------
                Call UMRI_Aufdopplung_GehrungAnsicht _
    (BS0aufd(iIdxZge).breite > BS0aufd(iIdxVerb).breite, _
     piLageAE, ptDaten, ptAufdopplungsdatenVerb, piAnz, ptUmriss)

            Else

                ' gleicher Breite
                ' -------------------------------------------------
                If ptDaten(piLageAE).bOfwGr180 Then
                    ' Schnitt bestimmen
                    ' -------------------------------------------------
                    Call Schnittlinielinie _
     (ptDaten(1).ePx(1), ptDaten(1).ePy(1), _
     ptDaten(2).ePx(1), ptDaten(2).ePy(1), _
     ptAufdopplungsdatenVerb(1).ePx(1), _
     ptAufdopplungsdatenVerb(1).ePy(1), _
     ptAufdopplungsdatenVerb(2).ePx(1), _
     ptAufdopplungsdatenVerb(2).ePy(1), eLg1, eLg2, False)
                Else
                    ' Schnitt bestimmen
                    ' -------------------------------------------------
                    Call Schnittlinielinie _
     (ptDaten(1).ePx(2), ptDaten(1).ePy(2), _
     ptDaten(2).ePx(2), ptDaten(2).ePy(2), _
     ptAufdopplungsdatenVerb(1).ePx(2), _
     ptAufdopplungsdatenVerb(1).ePy(2), _
     ptAufdopplungsdatenVerb(2).ePx(2), _
     ptAufdopplungsdatenVerb(2).ePy(2), eLg1, eLg2, False)
                End If
                ' Punkt1 puffern
                ' -------------------------------------------------
                eX1 = eLg1
                eY1 = eLg2

                ' Punkt2 bestimmen
                ' -------------------------------------------------
                iLagle2 = 3 - piLageAE
                ' The second point comes from the partner strip's opposite side only when this
                ' side is linked to that partner. Otherwise it is this strip's own end point.
                If ptDaten(piLageAE).iVerbSnr = iIdxVerb Then
                    ' verbundene Aufdopplung
                    ' -------------------------------------------------
                    If ptDaten(piLageAE).bOfwGr180 Then
                        eX2 = ptAufdopplungsdatenVerb(iLagle2).ePx(2)
                        eY2 = ptAufdopplungsdatenVerb(iLagle2).ePy(2)
                    Else
                        eX2 = ptAufdopplungsdatenVerb(iLagle2).ePx(1)
                        eY2 = ptAufdopplungsdatenVerb(iLagle2).ePy(1)
                    End If
                Else
                    ' eigene Aufdopplung
                    ' -------------------------------------------------
                    If ptDaten(piLageAE).bOfwGr180 Then
                        eX2 = ptDaten(piLageAE).ePx(2)
                        eY2 = ptDaten(piLageAE).ePy(2)
                    Else
                        eX2 = ptDaten(piLageAE).ePx(1)
                        eY2 = ptDaten(piLageAE).ePy(1)
                    End If
                End If
                ' With bOfwGr180 the two points are exchanged, so the intersection becomes the
                ' second point and the traversal direction stays consistent.
                If ptDaten(piLageAE).bOfwGr180 Then
                    ' umdrehen
                    ' -------------------------------------------------
                    Call Swap(eX2, eX1)
                    Call Swap(eY2, eY1)
                End If

                ' ptUmriss(piAnz) is written directly and then UMRI_SeiteAufnehmen adds the second
                ' point. Side 1 starts at the first point and side 2 at the second, so the order
                ' reverses with the side.
                If piLageAE = 1 Then
                    ptUmriss(piAnz).ePx = eX1
                    ptUmriss(piAnz).ePy = eY1
                    Call UMRI_SeiteAufnehmen(eX2, eY2, False, "l", 0, piAnz, ptUmriss, 0, 0.0, True, False)
                Else
                    ptUmriss(piAnz).ePx = eX2
                    ptUmriss(piAnz).ePy = eY2
                    Call UMRI_SeiteAufnehmen(eX1, eY1, False, "l", 0, piAnz, ptUmriss, 0, 0.0, True, False)
                End If

            End If

        Else

            ' einfache Endkante
            ' -------------------------------------------------
            mLg = 0
            ' dLage equals piLageAE, so side 1 closes at its point 1 and side 2 at its point 2.
            dLage = piLageAE
            ' A negative iVerbSnr marks an end with a transition cut. Its absolute value is the
            ' BS0zwbld index of the adjoining frame.
            If ptDaten(piLageAE).iVerbSnr < 0 Then

                ' mit Uebergangschnitt
                ' -------------------------------------------------
                iIdxZge = System.Math.Abs(ptDaten(piLageAE).iVerbSnr)
                SQquerschnitt = BS0zwbld(iIdxZge).typ.ToString
                iDir = 1
                ' An "a" section reverses the sign of the allowance. An "i" section is drawn as
                ' "a" but keeps iDir = 1.
                If SQquerschnitt = "a" Then
                    iDir = -1
                ElseIf SQquerschnitt = "i" Then
                    SQquerschnitt = "a"
                End If
                i_Bldblatt = BS0zwbld(iIdxZge).ptr
                ' snr and the layer letter come from the array selected by pbZusAufd, while the
                ' section data above comes from BS0zwbld.
                If pbZusAufd Then
                    snr = BS0zusaufd(piIdx).snr
                    SQaufdrichtung = StringTools.Chr(BS0zusaufd(piIdx).iSchicht)
                Else
                    snr = BS0aufd(piIdx).snr
                    SQaufdrichtung = StringTools.Chr(BS0aufd(piIdx).iSchicht)
                End If

                SQlage = StringTools.Chr(piLageAE)

                aufdUpdate.breite = 0
                aufdUpdate.ptr(1) = 0

                ' aufdUpdate is zeroed first so the checks on ptr(1) and breite below start from
                ' zero rather than from values left by an earlier run.
                Call Rahmenaenderungensuchen _
    (aufdUpdate, _
     7, _
     3, _
     -1, _
     "M", _
     snr, _
     SQaufdrichtung, _
     SQlage, _
     0, _
     BS0z.rahmupd, _
     BS0bldupd, _
     False, _
     False)

                ' When the frame update search reports 8 in ptr(1), the end is drawn as a plain
                ' line with no blade, whatever section was set above.
                If aufdUpdate.ptr(1) = 8 Then
                    SQquerschnitt = "l"
                    i_Bldblatt = 0
                End If
                If gtSchalter.bLgAufdEvMitZugabe Then
                    ' The length allowance is signed by the cross-section and applied only when
                    ' the bLgAufdEvMitZugabe switch is set. Example: breite 12 on an "a" section
                    ' gives mLg = -12, so 12 is passed on below because the call negates mLg.
                    mLg = iDir * aufdUpdate.breite
                End If
            Else
                ' ohne Übergangsschnitt
                ' -------------------------------------------------
                SQquerschnitt = "l"
                i_Bldblatt = 0
            End If

            ' The end point is added with the chosen section and blade, and -mLg is passed as the
            ' length allowance.
            Call UMRI_SeiteAufnehmen _
    (ptDaten(piLageAE).ePx(dLage), _
     ptDaten(piLageAE).ePy(dLage), _
     False, SQquerschnitt, i_Bldblatt, _
     piAnz, ptUmriss, _
     0, -mLg, True, False)

        End If

        csFehlerzeile = csFehlerRelativ
    End Sub
    '
    '-----Kapitelname:
    '     Aufdopplung
    '-----Unterprogrammname:
    '     UMRI_Aufdopplung_Zuordnung
    '-----Ein-/Ausgabeparameter:
    '     piIdxVerb = Index der verbundenen Aufdopplung (bei Gehrung 45)
    '     piIdx     = Index der zu bearbeitenden Aufdopplung
    '     piLage    = Lage der zu bearbeitnenden Seite der Aufdopplung
    '     BS0z      = E  : Struktur Zähler
    '     BS0aufdgehr()= E  : Struktur Rahmen-Element Gehrung
    '-----Beschreibung:
    '      Wenn Position piIdx eine Gehrung hat wird der Wert piIdxVerb auf die
    '      verbundene Aufdopplung gesetzt.
    '-----Aufrufe:
    '     von UMRI_Aufdopplung_Stirn
    '-----Ruft auf:
    '     keine
    '-----Bemerkungen:
    '      keine
    '-----Historie:
    '     Fr 15.07.05 Erstversion
    Public Sub UMRI_Aufdopplung_Zuordnung _
    (ByRef piIdxVerb As Short, _
     ByRef piIdx As Short, _
     ByRef piLage As Short, _
     ByRef BS0z As Types.Tzaehler, _
     ByRef BS0aufdgehr() As Types.TzuordnungGehrung)
        Const subName As String = "UMRI_Aufdopplung_Zuordnung"
        Const selectionName As String = ""

        Dim i As Short
        Dim csFehlerRelativ As Integer

        csFehlerRelativ = csFehlerzeile
        csFehlerzeile = 6315008

        ' 0 means no partner was found. This is also the result when BS0z.aufdgehr is 0 and the
        ' loop does not run.
        piIdxVerb = 0

        For i = 1 To BS0z.aufdgehr

            ' A mitre pair may be stored either way round, so both ends of each entry are checked.
            ' The first match wins.
            If BS0aufdgehr(i).iIdx1 = piIdx And BS0aufdgehr(i).iLage1 = piLage Then
                piIdxVerb = BS0aufdgehr(i).iIdx2
                Exit For
            End If
            If BS0aufdgehr(i).iIdx2 = piIdx And BS0aufdgehr(i).iLage2 = piLage Then
                piIdxVerb = BS0aufdgehr(i).iIdx1
                Exit For
            End If

        Next i

        csFehlerzeile = csFehlerRelativ
    End Sub
    '
    '-----Kapitelname:
    '     Aufdopplung
    '-----Unterprogrammname:
    '     UMRI_Aufdopplung_GehrungAnsicht
    '-----Ein-/Ausgabeparameter:
    '     pbIdxBreiter  = True  Index der Aufdopplung in Stirnansicht breiter als Index der verbundenen Aufdopplung
    '                   = False Index der Aufdopplung in Stirnansicht schmaler als Index der verbundenen Aufdopplung
    '     piLage    = 1 f. Umriß vorn
    '               = 2 f. Umriß hinten
    '     ptDaten() = E/A: Struktur mit Umrißinfo des Profils
    '-----Beschreibung:
    '      Gehrungsansicht Aufdopplung.
    '-----Aufrufe:
    '     von UMRI_Aufdopplung_Stirn
    '-----Ruft auf:
    '     Schnittlinielinie
    '     UMRI_SeiteAufnehmen
    '     UMRI_Aufdopplung_GehrungAnsicht_Gerade
    '     ALLG_Winkelhalbierende
    '-----Bemerkungen:
    '      keine
    '-----Historie:
    '     Fr 15.07.05 Erstversion
    Public Sub UMRI_Aufdopplung_GehrungAnsicht _
    (ByVal pbIdxBreiter As Boolean, _
     ByVal piLage As Short, _
     ByRef ptDaten() As Types.Aufdopplungsdaten, _
     ByRef ptDatenVerb() As Types.Aufdopplungsdaten, _
     ByRef piAnz As Short, _
     ByRef ptUmriss() As Types.UmrissSeite)
        Const subName As String = "UMRI_Aufdopplung_GehrungAnsicht"
        Const selectionName As String = ""

        ' pbMitte = True wenn Kurs 1,2 / 7,0
        ' pbMitte = False wenn Kurs 3,4 / 5,6
        Dim pbMitte As Boolean

        ' pbvorn selects which edge is taken straight. The other edge is built from the angle
        ' bisector.
        Dim pbvorn As Boolean

        Dim iLageLi As Short

        ' Mitte Kreisbögen Stirnansicht
        ' Linien U-Profil Stirnansicht
        Dim eAbstVorne1 As Single
        Dim eAbstVorne2 As Single
        Dim eAbstHint1 As Single
        Dim eAbstHint2 As Single

        Dim eAbstTrenn1 As Single
        Dim eAbstTrenn2 As Single

        Dim eSchpAbstVorne1 As Single
        Dim eSchpAbstVorne2 As Single

        Dim eSchpAbstHint1 As Single
        Dim eSchpAbstHint2 As Single

        ' erechtkoord and eGeradeProfil are the two legs whose bisector gives the mitre line in
        ' eWinkelHalbierende.
        Dim erechtkoord As New Types.echtkoord
        Dim eGeradeProfil As New Types.echtkoord
        Dim eWinkelHalbierende As New Types.echtkoord
        Dim csFehlerRelativ As Integer

        csFehlerRelativ = csFehlerzeile
        csFehlerzeile = 6315010

        ' Schnitt Mitte bestimmen
        ' -------------------------------------------------
        Call Schnittlinielinie _
    (ptDaten(1).ePx(1), ptDaten(1).ePy(1), _
     ptDaten(2).ePx(1), ptDaten(2).ePy(1), _
     ptDatenVerb(1).ePx(1), ptDatenVerb(1).ePy(1), _
     ptDatenVerb(2).ePx(1), ptDatenVerb(2).ePy(1), eAbstVorne1, eAbstVorne2, False)
        ' eAbstVorne is where the two strips' point-1 edge lines cross, and eAbstHint is where
        ' their point-2 edge lines cross.
        Call Schnittlinielinie _
    (ptDaten(1).ePx(2), ptDaten(1).ePy(2), _
     ptDaten(2).ePx(2), ptDaten(2).ePy(2), _
     ptDatenVerb(1).ePx(2), ptDatenVerb(1).ePy(2), _
     ptDatenVerb(2).ePx(2), ptDatenVerb(2).ePy(2), eAbstHint1, eAbstHint2, False)

        ' Pruefen wo die längere Seite des Schnitts ist
        ' -------------------------------------------------
        pbMitte = False

        ' erste Schnittseite
        ' -------------------------------------------------
        If (ptDaten(piLage).bOfwGr180 AndAlso pbMitte = False) OrElse (Not ptDaten(piLage).bOfwGr180 AndAlso pbMitte = True) Then

            ' vorn soll gerade aufgenommen werden
            pbvorn = False

            ' Schnitt an Trennkante vorn/hinten bestimmen
            Call Schnittlinielinie _
    (ptDaten(1).ePx(1), ptDaten(1).ePy(1), _
     ptDaten(2).ePx(1), ptDaten(2).ePy(1), _
     ptDatenVerb(1).ePx(1), ptDatenVerb(1).ePy(1), _
     ptDatenVerb(2).ePx(1), ptDatenVerb(2).ePy(1), eAbstTrenn1, eAbstTrenn2, False)

            ' pbMitte is False here, so the branch depends on bOfwGr180 alone. iLageLi names the
            ' point index opposite to the one used for eAbstTrenn.
            iLageLi = 2

        Else

            ' hinten soll gerade aufgenommen werden
            pbvorn = True

            ' Schnitt an Trennkante vorn/hinten bestimmen
            Call Schnittlinielinie _
    (ptDaten(1).ePx(2), ptDaten(1).ePy(2), _
     ptDaten(2).ePx(2), ptDaten(2).ePy(2), _
    ptDatenVerb(1).ePx(2), ptDatenVerb(1).ePy(2), _
    ptDatenVerb(2).ePx(2), ptDatenVerb(2).ePy(2), eAbstTrenn1, eAbstTrenn2, False)

            ' Without bOfwGr180 the separating intersection is taken at point 2, and the auxiliary
            ' lines start from point 1.
            iLageLi = 1

        End If

        ' Gerade durch die anliegende Seite aufruehren
        ' Parameter piLage, Mittelpunkt, Kurs der nicht anliegenden Seite
        ' -------------------------------------------------
        If piLage = 1 Then

            ' Mitte Vorne Ansicht Stirnblatt Profil
            erechtkoord = UMRI_Aufdopplung_GehrungAnsicht_Gerade _
    (2, eAbstTrenn1, eAbstTrenn2, ptDatenVerb)

            ' Stirnansicht (Linie oder kreisbogen) Punkt vorne
            eGeradeProfil = UMRI_Aufdopplung_GehrungAnsicht_Gerade _
    (1, eAbstTrenn1, eAbstTrenn2, ptDaten)

        Else

            ' Mitte Vorne Ansicht Stirnblatt Profil
            erechtkoord = UMRI_Aufdopplung_GehrungAnsicht_Gerade _
    (2, eAbstTrenn1, eAbstTrenn2, ptDaten)

            ' Stirnansicht (Linie oder kreisbogen) Punkt vorne
            eGeradeProfil = UMRI_Aufdopplung_GehrungAnsicht_Gerade _
    (1, eAbstTrenn1, eAbstTrenn2, ptDatenVerb)

        End If

        ' Winkelhalbierende aufruehren

        ' Bestimmen der Hilfslinie vorne
        ' -------------------------------------------------
        Call ALLG_Winkelhalbierende _
    (eWinkelHalbierende, erechtkoord, eGeradeProfil, False, 0.0, 0.0)

        ' In both branches the auxiliary lines are intersected with the bisector, giving
        ' eSchpAbstVorne and eSchpAbstHint. Which corners follow depends on piLage and on which
        ' strip is wider.
        If pbvorn Then

            ' an geradem Rand hoch in Vertiefung der Aufdopplung

            ' Hilfslinie hinten
            ' ------------------------------------------------------------------

            ' Bestimmen der Gerade am Umfang, welche am Kreisbogen endet
            erechtkoord = UMRI_Aufdopplung_GehrungAnsicht_Gerade _
    (2, ptDaten(piLage).ePx(iLageLi), ptDaten(piLage).ePy(iLageLi), ptDaten)

            ' Schnitt Hilfslinie mit Winkelhalbierende
            ' -------------------------------------------------
            Call Schnittlinielinie _
    (erechtkoord.ax, erechtkoord.ay, _
     erechtkoord.ex, erechtkoord.ey, _
     eWinkelHalbierende.ax, eWinkelHalbierende.ay, _
     eWinkelHalbierende.ex, eWinkelHalbierende.ey, eSchpAbstVorne1, eSchpAbstVorne2, False)

            ' Bestimmen der Gerade am Umfang, welche am Kreisbogen endet
            erechtkoord = UMRI_Aufdopplung_GehrungAnsicht_Gerade _
    (2, ptDatenVerb(piLage).ePx(iLageLi), ptDatenVerb(piLage).ePy(iLageLi), ptDatenVerb)

            ' Schnitt Hilfslinie Hinten mit Winkelhalbierende
            ' -------------------------------------------------
            Call Schnittlinielinie _
    (erechtkoord.ax, erechtkoord.ay, _
     erechtkoord.ex, erechtkoord.ey, _
     eWinkelHalbierende.ax, eWinkelHalbierende.ay, _
     eWinkelHalbierende.ex, eWinkelHalbierende.ey, eSchpAbstHint1, eSchpAbstHint2, False)

            ' Side 2 writes its corners in the reverse order of side 1.
            If piLage = 2 Then

                ' Panel Hinten, anders schreiben
                ' -------------------------------------------------

                If pbIdxBreiter Then

                    ' Ecke Mitte 1 aufnehmen
                    ' ------------------------------------------------------------------

                    ptUmriss(piAnz).ePx = eAbstVorne1
                    ptUmriss(piAnz).ePy = eAbstVorne2

                    ' Ecke Mitte 2 aufnehmen
                    ' ------------------------------------------------------------------
                    Call UMRI_SeiteAufnehmen _
    (eSchpAbstHint1, eSchpAbstHint2, _
     False, "l", 0, piAnz, ptUmriss, 0, 0.0, True, False)

                Else

                    ' Ecke Mitte 1 aufnehmen
                    ' ------------------------------------------------------------------
                    ptUmriss(piAnz).ePx = eSchpAbstVorne1
                    ptUmriss(piAnz).ePy = eSchpAbstVorne2

                End If

                ' Ecke Mitte 2 aufnehmen
                ' ------------------------------------------------------------------
                Call UMRI_SeiteAufnehmen _
    (eAbstTrenn1, eAbstTrenn2, _
     False, "l", 0, piAnz, ptUmriss, 0, 0.0, True, False)

            Else

                ' Panel Vorne, anders schreiben
                ' -------------------------------------------------
                ptUmriss(piAnz).ePx = eAbstTrenn1
                ptUmriss(piAnz).ePy = eAbstTrenn2

                ' Only the wider strip adds the step corner at eSchpAbstHint before reaching
                ' eAbstVorne. The narrower one ends at eSchpAbstVorne.
                If pbIdxBreiter Then

                    ' Ecke Mitte 2 aufnehmen
                    ' ------------------------------------------------------------------
                    Call UMRI_SeiteAufnehmen _
    (eSchpAbstHint1, eSchpAbstHint2, _
     False, "l", 0, piAnz, ptUmriss, 0, 0.0, True, False)

                    ' Ecke Mitte 1 aufnehmen
                    ' ------------------------------------------------------------------
                    Call UMRI_SeiteAufnehmen _
    (eAbstVorne1, eAbstVorne2, _
      False, "l", 0, piAnz, ptUmriss, 0, 0.0, True, False)

                Else

                    ' Ecke Mitte 1 aufnehmen
                    ' ------------------------------------------------------------------
                    Call UMRI_SeiteAufnehmen _
    (eSchpAbstVorne1, eSchpAbstVorne2, _
      False, "l", 0, piAnz, ptUmriss, 0, 0.0, True, False)

                End If

            End If

        Else

            ' Hilfslinie vorne immer vorhanden
            ' Bestimmen der Gerade am Umfang, welche am Kreisbogen endet
            erechtkoord = UMRI_Aufdopplung_GehrungAnsicht_Gerade _
    (2, ptDaten(piLage).ePx(iLageLi), ptDaten(piLage).ePy(iLageLi), ptDaten)

            ' Schnitt Mitte Vorne mit Winkelhalbierende
            Call Schnittlinielinie _
    (erechtkoord.ax, erechtkoord.ay, _
     erechtkoord.ex, erechtkoord.ey, _
    eWinkelHalbierende.ax, eWinkelHalbierende.ay, _
    eWinkelHalbierende.ex, eWinkelHalbierende.ey, eSchpAbstVorne1, eSchpAbstVorne2, False)

            ' Bestimmen der Gerade am Umfang, welche am Kreisbogen endet
            If pbIdxBreiter Then
                ' When this strip is wider, the second auxiliary line runs along the partner's
                ' edge, otherwise along its own.
                erechtkoord = UMRI_Aufdopplung_GehrungAnsicht_Gerade _
    (2, ptDatenVerb(piLage).ePx(iLageLi), ptDatenVerb(piLage).ePy(iLageLi), ptDatenVerb)
            Else
                erechtkoord = UMRI_Aufdopplung_GehrungAnsicht_Gerade _
    (2, ptDaten(piLage).ePx(iLageLi), ptDaten(piLage).ePy(iLageLi), ptDaten)
            End If

            ' Schnitt Hilfslinie Vorne mit Winkelhalbierende
            Call Schnittlinielinie _
    (erechtkoord.ax, erechtkoord.ay, _
     erechtkoord.ex, erechtkoord.ey, _
    eWinkelHalbierende.ax, eWinkelHalbierende.ay, _
    eWinkelHalbierende.ex, eWinkelHalbierende.ey, eSchpAbstHint1, eSchpAbstHint2, False)

            ' pbMitte is always False at this point, so this block always runs.
            If pbMitte = False Then
                If piLage = 2 Then

                    ' Ecke Mitte 1 aufnehmen
                    ' ------------------------------------------------------------------
                    ptUmriss(piAnz).ePx = eAbstTrenn1
                    ptUmriss(piAnz).ePy = eAbstTrenn2

                    ' Ecke Mitte 2 aufnehmen
                    ' ------------------------------------------------------------------
                    Call UMRI_SeiteAufnehmen _
    (eSchpAbstHint1, eSchpAbstHint2, _
     False, "l", 0, piAnz, ptUmriss, 0, 0.0, True, False)

                    ' Only the wider strip adds the extra corner at eAbstHint after the bisector
                    ' point.
                    If pbIdxBreiter Then

                        ' neuer Punkt
                        ' ------------------------------------------------------------------
                        Call UMRI_SeiteAufnehmen _
    (eAbstHint1, eAbstHint2, _
     False, "l", 0, piAnz, ptUmriss, 0, 0.0, True, False)

                    End If

                Else


                    ' On side 1 the order is reversed, and the separating intersection eAbstTrenn
                    ' comes last.
                    If pbIdxBreiter Then

                        ' neuer Punkt
                        ' ------------------------------------------------------------------
                        ptUmriss(piAnz).ePx = eAbstHint1
                        ptUmriss(piAnz).ePy = eAbstHint2

                        Call UMRI_SeiteAufnehmen _
    (eSchpAbstHint1, eSchpAbstHint2, _
     False, "l", 0, piAnz, ptUmriss, 0, 0.0, True, False)

                    Else

                        ' Ecke Mitte 2 aufnehmen
                        ' ------------------------------------------------------------------

                        ptUmriss(piAnz).ePx = eSchpAbstVorne1
                        ptUmriss(piAnz).ePy = eSchpAbstVorne2

                    End If

                    ' Ecke Mitte 1 aufnehmen
                    ' ------------------------------------------------------------------
                    Call UMRI_SeiteAufnehmen _
    (eAbstTrenn1, eAbstTrenn2, _
     False, "l", 0, piAnz, ptUmriss, 0, 0.0, True, False)

                End If
            End If

        End If

        csFehlerzeile = csFehlerRelativ
    End Sub
    '
    '-----Kapitelname:
    '     Aufdopplung
    '-----Unterprogrammname:
    '     UMRI_Aufdopplung_GehrungAnsicht_Gerade
    '-----Ein-/Ausgabeparameter:
    '     piLage    = Lage der gerade
    '     peX/Y     = Punkt hinter der  auf vorderer Kante Gerade aufgezeichnet wird
    '     ptDaten() = Punkte der Aufdopplung
    '-----Beschreibung:
    '      Gerade.
    '-----Aufrufe:
    '     von UMRI_Aufdopplung_GehrungAnsicht
    '-----Ruft auf:
    '     keine
    '-----Bemerkungen:
    '      keine
    '-----Historie:
    '     Fr 15.07.05 Erstversion
    Public Function UMRI_Aufdopplung_GehrungAnsicht_Gerade _
    (ByVal piLage As Short, _
     ByVal peX As Single, _
     ByVal peY As Single, _
     ByRef ptDaten() As Types.Aufdopplungsdaten) As Types.echtkoord
        ' Returns a 100-unit segment along the strip's course. For piLage 1 the segment starts at
        ' (peX, peY), otherwise it ends there.
        Const subName As String = "UMRI_Aufdopplung_GehrungAnsicht_Gerade"
        Const selectionName As String = ""

        Dim csFehlerRelativ As Integer

        csFehlerRelativ = csFehlerzeile
        csFehlerzeile = 6315012

        Dim eSteigung As Single
        Dim erechtkoord As New Types.echtkoord

        ' Herausfinden ob Bogen an Stirnansicht
        ' Bei gerade entsprechend der Richtung des Kurses Platz schreiben
        ' ------------------------------------------------------------------
        Select Case piLage
            Case 1

                ' Kurs ausrichten und auf Koordinatenfeld schreiben
                ' ------------------------------------------------------------------
                erechtkoord.ax = peX
                erechtkoord.ay = peY
                ' Course "1" points in +y, "5" in -y, "3" in +x and "7" in -x. Any other course
                ' leaves ex and ey as New created them.
                Select Case ptDaten(1).sKurs
                    Case "1"
                        erechtkoord.ex = erechtkoord.ax
                        erechtkoord.ey = erechtkoord.ay + 100

                    Case "5"
                        erechtkoord.ex = erechtkoord.ax
                        erechtkoord.ey = erechtkoord.ay - 100

                    Case "3"
                        erechtkoord.ex = erechtkoord.ax + 100
                        erechtkoord.ey = erechtkoord.ay

                    Case "7"
                        erechtkoord.ex = erechtkoord.ax - 100
                        erechtkoord.ey = erechtkoord.ay

                    ' Slanted courses take their slope from the point-1 positions of sides 1 and
                    ' 2. Example: slope 0.5 and start (10, 20) give end (110, 70).
                    Case "2", "4"
                        ' Steigung ermitteln
                        eSteigung = (ptDaten(1).ePy(1) - ptDaten(2).ePy(1)) / (ptDaten(1).ePx(1) - ptDaten(2).ePx(1))

                        erechtkoord.ex = erechtkoord.ax + 100
                        erechtkoord.ey = (100 * eSteigung) + erechtkoord.ay

                    Case "0", "6"
                        ' Steigung ermitteln
                        eSteigung = (ptDaten(1).ePy(1) - ptDaten(2).ePy(1)) / (ptDaten(1).ePx(1) - ptDaten(2).ePx(1))

                        erechtkoord.ex = erechtkoord.ax - 100
                        erechtkoord.ey = (-100 * eSteigung) + erechtkoord.ay
                End Select

            ' This mirrors case 1 with the given point as the end. Example for course "2" with
            ' slope 0.5 and end (10, 20): start (-90, -30).
            Case Else

                ' Kurs ausrichten und auf Koordinatenfeld schreiben
                ' ------------------------------------------------------------------
                erechtkoord.ex = peX
                erechtkoord.ey = peY
                Select Case ptDaten(1).sKurs
                    Case "1"
                        erechtkoord.ax = erechtkoord.ex
                        erechtkoord.ay = erechtkoord.ey - 100

                    Case "5"
                        erechtkoord.ax = erechtkoord.ex
                        erechtkoord.ay = erechtkoord.ey + 100

                    Case "3"
                        erechtkoord.ax = erechtkoord.ex - 100
                        erechtkoord.ay = erechtkoord.ey

                    Case "7"
                        erechtkoord.ax = erechtkoord.ex + 100
                        erechtkoord.ay = erechtkoord.ey

                    Case "2", "4"
                        ' Steigung ermitteln
                        eSteigung = (ptDaten(1).ePy(1) - ptDaten(2).ePy(1)) / (ptDaten(1).ePx(1) - ptDaten(2).ePx(1))

                        erechtkoord.ax = erechtkoord.ex - 100
                        erechtkoord.ay = (-100 * eSteigung) + erechtkoord.ey

                    Case "0", "6"
                        ' Steigung ermitteln
                        eSteigung = (ptDaten(1).ePy(1) - ptDaten(2).ePy(1)) / (ptDaten(1).ePx(1) - ptDaten(2).ePx(1))

                        erechtkoord.ax = erechtkoord.ex + 100
                        erechtkoord.ay = (100 * eSteigung) + erechtkoord.ey

                End Select
        End Select

        ' Returnwert
        ' ------------------------------------------------------------------
        UMRI_Aufdopplung_GehrungAnsicht_Gerade = erechtkoord

        ' Restores the caller's error line code after the result is set.
        csFehlerzeile = csFehlerRelativ
    End Function
End Module
