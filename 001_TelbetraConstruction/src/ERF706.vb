' Keeps the shared fill records in BSfuellDaten, together with their occupancy flags in
' BSfuellbeleg, and works out three-point arc geometry for fills. Glass and field entries refer to
' fills by index through their fuptr values. FLLG_FuellungsBelegung rebuilds the occupancy flags
' from those references, and FLLG_holepointer relies on those flags to hand out a free or newly
' appended slot. The read and write routines copy standard or sandwich data between BSfuellDaten
' and a caller structure, but only while the fill file is open. For arcs other than code "O",
' FLLG_Dreipunktbogen must fill ptBogen first, and FLLG_Bogenberechnung then reads it. Every
' routine saves csFehlerzeile, sets its own code, and restores the saved value on each exit path.
Imports Telbetra.Construction.Types

Partial Public Module erf706
    ' Dateinummer der Füllungs-/Glasdatei (CSoffen, CSblk 11).
    Private Const outfll As Short = 11

#Region "Deklarationen"
    Const klModul As Short = 6186
    ''' <summary>
    ''' Base for the error codes: each routine sets csFehlerzeile to klModulID plus its own even
    ''' offset (2 to 18) while it runs.
    ''' </summary>
    Const klModulID As Integer = 6186000

    ''' <summary>
    ''' Edge codes 0 to 3; kiLageLinks is passed to Vonrechtsoderlinks, and kiLageRechts (2) is used
    ''' as a fuptr index below.
    ''' </summary>
    Const kiLageLinks As Short = 0
    Const kiLageOben As Short = 1
    Const kiLageRechts As Short = 2
    Const kiLageUnten As Short = 3
    Const kiInnen As Short = 1
    Const kiAussen As Short = 2


#End Region

#Region "Deklarationen"
    ''' <summary>
    ''' Points glass piGlasNr at the fill of field piFeldNr (slot piIndex) when both fills are set,
    ''' they differ, and they are compatible; otherwise it leaves the glass alone.
    ''' </summary>
    Public Sub FLLG_ABGLEICH_GlasmitFeld(ByRef piGlasNr As Short, ByRef piFeldNr As Short, ByRef piIndex As Short)
        Dim iFuell As Short

        Const KlFehler As Integer = klModulID + 2
        Dim iZeile As Integer = csFehlerzeile
        ' The previous code is kept in iZeile and put back at the end, so callers see their own
        ' code again after this returns.
        csFehlerzeile = KlFehler

        Dim iFuellFeld As Short = BSfeldupd(piFeldNr).fuptr(piIndex)
        iFuell = BSglasupd(piGlasNr).fuptr
        ' A zero on either side means no fill, so no redirect happens.
        If iFuell <> iFuellFeld And iFuellFeld > 0 And iFuell > 0 Then
            Dim iInnen As Short = 0
            Dim iAussen As Short = 0
            ' Bit 2 of the fill code character marks an inner fill and bit 8 an outer one; the
            ' field adds 1 and the glass adds 2, so the sum shows which side carries which mark.
            If (erfz25.Asc_C(BSfuellDaten(iFuellFeld).sFuellkz) And 2) > 0 Then
                iInnen += 1
            ElseIf (erfz25.Asc_C(BSfuellDaten(iFuellFeld).sFuellkz) And 8) > 0 Then
                iAussen += 1
            End If
            If (erfz25.Asc_C(BSfuellDaten(iFuell).sFuellkz) And 2) > 0 Then
                iInnen += 2
            ElseIf (erfz25.Asc_C(BSfuellDaten(iFuell).sFuellkz) And 8) > 0 Then
                iAussen += 2
            End If
            ' Only two cases redirect: both inner (1+2=3) with identical product panes, or neither
            ' marked with matching types. For example, field inner and glass outer gives iInnen=1
            ' and iAussen=2, so nothing changes.
            If iInnen = 3 Then
                If FLLG_IdentischeProduktScheiben(iFuellFeld, iFuell) Then BSglasupd(piGlasNr).fuptr = iFuellFeld
            Else
                If iInnen = 0 And iAussen = 0 Then
                    If TypeCompare_BSfuellDaten(iFuell, iFuellFeld) Then BSglasupd(piGlasNr).fuptr = iFuellFeld
                End If
            End If
        End If

        csFehlerzeile = iZeile
    End Sub

    ''' <summary>
    ''' Rebuilds BSfuellbeleg so that -1 marks every fill index referenced by a glass or by field
    ''' slot 1 or 2, and 0 marks the rest. It then sets the occupied flag of glass products.
    ''' </summary>
    Public Sub FLLG_FuellungsBelegung(ByRef piDummy As Short)
        Dim iIdx As Short

        Const KlFehler As Integer = klModulID + 4
        Dim iZeile As Integer = csFehlerzeile
        csFehlerzeile = KlFehler
        '
        If BSz.fuell = 0 Then
            csFehlerzeile = iZeile
            Exit Sub
        End If

        ' ReDim without Preserve clears every flag back to 0 before the marking starts; the array
        ' runs 0 to BSz.fuell.
        ReDim BSfuellbeleg(BSz.fuell)
        For iIdx = 1 To BSz.glas
            If BSglasupd(iIdx).fuptr > 0 And BSglasupd(iIdx).fuptr <= BSz.fuell Then
                BSfuellbeleg(BSglasupd(iIdx).fuptr) = -1
            End If
        Next
        '
        For iIdx = 1 To BSz.feldupd
            ' The range check keeps out-of-range or zero pointers from indexing past the array.
            If BSfeldupd(iIdx).fuptr(1) > 0 And BSfeldupd(iIdx).fuptr(1) <= BSz.fuell Then
                BSfuellbeleg(BSfeldupd(iIdx).fuptr(1)) = -1
            End If
            If BSfeldupd(iIdx).fuptr(2) > 0 And BSfeldupd(iIdx).fuptr(2) <= BSz.fuell Then
                BSfuellbeleg(BSfeldupd(iIdx).fuptr(kiLageRechts)) = -1
            End If
        Next
        ' Product occupancy is taken only from fills used by glasses, through both the entry and
        ' the current product pointers.
        If gtGPz.iProdukt > 0 Then
            Dim bGPBelegt(gtGPz.iProdukt) As Boolean         'Bool. Feld mit Datensatz Zhlnis wird abgelegt wenn Glasprodukt beleget ist
            For iIdx = 1 To BSz.glas
                If BSglasupd(iIdx).fuptr > 0 And BSglasupd(iIdx).fuptr <= BSz.fuell Then
                    bGPBelegt(BSfuellDaten(BSglasupd(iIdx).fuptr).iPtrGPein) = True
                    bGPBelegt(BSfuellDaten(BSglasupd(iIdx).fuptr).iPtrGPakt) = True
                End If
            Next
            For iIdx = 1 To gtGPz.iProdukt
                ' Only products with eVglGroesse(0) above 1 get their bBelegt updated; the others
                ' keep their previous value.
                If gtGlasProdukt(iIdx).eVglGroesse(0) > 1 Then
                    gtGlasProdukt(iIdx).bBelegt = bGPBelegt(iIdx)
                End If
            Next
        End If
        csFehlerzeile = iZeile
    End Sub

    ''' <summary>
    ''' Returns a fill index and marks it occupied (-1). It reuses the first free slot after the
    ''' standard glass types, or else appends one. It relies on BSfuellbeleg being current from
    ''' FLLG_FuellungsBelegung.
    ''' </summary>
    Public Function FLLG_holepointer(ByRef piDummy As Short) As Short
        Dim iIdx As Short                                   'Lokale Idex-Variable
        Dim iFrIdx As Short                                 'Lokale Index-Variable fr freie Fllung

        Const KlFehler As Integer = klModulID + 6
        Dim iZeile As Integer = csFehlerzeile
        csFehlerzeile = KlFehler

        ' While mirroring is on, free slots are not reused, so a new slot is always appended. For
        ' example, with giAnzStdGlasArten=3, BSz.fuell=5 and only slot 4 free, the result is 4
        ' when not mirroring and 6 when mirroring.
        If Not gtSchalter.bSpiegeln Then
            For iIdx = giAnzStdGlasArten + 1 To BSz.fuell
                If BSfuellbeleg(iIdx) = 0 Then
                    iFrIdx = iIdx
                    Exit For
                End If
            Next
        End If
        ' iFrIdx stays 0 when the search found nothing or was skipped.
        If iFrIdx = 0 Then                                  'keine Leerstelle vorhanden
            BSz.fuell += 1
            iFrIdx = BSz.fuell

            ' Both arrays grow together so that occupancy and data indices stay aligned.
            ReDim Preserve BSfuellbeleg(BSz.fuell)
            '
            ReDim Preserve BSfuellDaten(BSz.fuell)
            Initialize(BSfuellDaten)
        End If
        '
        BSfuellbeleg(iFrIdx) = -1
        FLLG_holepointer = iFrIdx

        csFehlerzeile = iZeile
        Exit Function
    End Function

    ''' <summary>
    ''' Copies the standard and special glass fields of fill piIdx into ptStandard, using Clone for
    ''' the nested structures. When neither the fill file is open nor gbGlasProdukt is set,
    ''' ptStandard is left unchanged.
    ''' </summary>
    Public Sub FLLG_LeseStandardAusFuellDaten(ByRef piIdx As Short, ByRef ptStandard As StandardundSonderGlas)
        Dim iIdx As Short

        Const KlFehler As Integer = klModulID + 8
        Dim iZeile As Integer = csFehlerzeile
        csFehlerzeile = KlFehler

        If CSoffen(outfll) Or gbGlasProdukt Then
            '
            ptStandard.sFuellkz = BSfuellDaten(piIdx).sFuellkz
            ptStandard.tFuEin = BSfuellDaten(piIdx).tFuEin.Clone
            ptStandard.sBermodjn = BSfuellDaten(piIdx).sBermodjn
            ptStandard.sSortkz = BSfuellDaten(piIdx).sSortkz
            ptStandard.iAnzDicke = BSfuellDaten(piIdx).iAnzDicke
            ' There are fixed counts: five thickness entries and two special and structure
            ' entries, each starting at index 1.
            For iIdx = 1 To 5
                ptStandard.iDicke(iIdx) = BSfuellDaten(piIdx).iDicke(iIdx)
            Next
            For iIdx = 1 To 2
                ptStandard.sSonder(iIdx) = BSfuellDaten(piIdx).sSonder(iIdx)
                ptStandard.tSond(iIdx) = BSfuellDaten(piIdx).tSond(iIdx).Clone
                ptStandard.sStrukSch(iIdx) = BSfuellDaten(piIdx).sStrukSch(iIdx)
            Next
            ptStandard.tStd = BSfuellDaten(piIdx).tStd.Clone
            ptStandard.tVergleich = BSfuellDaten(piIdx).tVergleich.Clone
            ptStandard.tSprosse = BSfuellDaten(piIdx).tSprosse.Clone
        End If
        csFehlerzeile = iZeile
    End Sub

    ''' <summary>
    ''' Copies the sandwich fields of fill piIdx into ptSandwich, only while file 11 is open; the
    ''' comparison data comes from tVergleichS.
    ''' </summary>
    Public Sub FLLG_LeseSandwichAusFuellDaten(ByRef piIdx As Short, ByRef ptSandwich As Sandwichdaten)
        Const KlFehler As Integer = klModulID + 10
        Dim iZeile As Integer = csFehlerzeile
        csFehlerzeile = KlFehler

        If CSoffen(11) Then
            ptSandwich.sFuellkz = BSfuellDaten(piIdx).sFuellkz
            ptSandwich.tFuEin = BSfuellDaten(piIdx).tFuEin.Clone
            ptSandwich.sBermodjn = BSfuellDaten(piIdx).sBermodjn
            ptSandwich.sSortkz = BSfuellDaten(piIdx).sSortkz
            ptSandwich.tVergleich = BSfuellDaten(piIdx).tVergleichS.Clone
            ptSandwich.eUgWert = BSfuellDaten(piIdx).eUgWert
            ptSandwich.ePsiWert = BSfuellDaten(piIdx).ePsiwert
            ptSandwich.iRabstufe = BSfuellDaten(piIdx).iRabstufe
            ptSandwich.iGesDicke = BSfuellDaten(piIdx).iGesDicke
            ptSandwich.iAnzTab = BSfuellDaten(piIdx).iAnzTab
            For iIdx As Int16 = 1 To 10
                ptSandwich.tTabelle(iIdx) = BSfuellDaten(piIdx).tTabelle(iIdx).Clone
            Next
        End If
        csFehlerzeile = iZeile
    End Sub

    ''' <summary>
    ''' Reverse of FLLG_LeseStandardAusFuellDaten. It writes only when the fill file is open;
    ''' gbGlasProdukt alone does not allow the write.
    ''' </summary>
    Public Sub FLLG_SchreibeStandardInFuellDaten(ByRef piIdx As Short, ByRef ptStandard As StandardundSonderGlas)
        Const KlFehler As Integer = klModulID + 12
        Dim iZeile As Integer = csFehlerzeile
        csFehlerzeile = KlFehler

        Dim iIdx As Short
        If CSoffen(outfll) Then
            '
            BSfuellDaten(piIdx).sFuellkz = ptStandard.sFuellkz
            BSfuellDaten(piIdx).tFuEin = ptStandard.tFuEin.Clone
            BSfuellDaten(piIdx).sBermodjn = ptStandard.sBermodjn
            BSfuellDaten(piIdx).sSortkz = ptStandard.sSortkz
            BSfuellDaten(piIdx).iAnzDicke = ptStandard.iAnzDicke
            For iIdx = 1 To 5
                BSfuellDaten(piIdx).iDicke(iIdx) = ptStandard.iDicke(iIdx)
            Next
            For iIdx = 1 To 2
                BSfuellDaten(piIdx).sSonder(iIdx) = ptStandard.sSonder(iIdx)
                BSfuellDaten(piIdx).tSond(iIdx) = ptStandard.tSond(iIdx).Clone
                BSfuellDaten(piIdx).sStrukSch(iIdx) = ptStandard.sStrukSch(iIdx)
            Next
            BSfuellDaten(piIdx).tStd = ptStandard.tStd.Clone
            BSfuellDaten(piIdx).tVergleich = ptStandard.tVergleich.Clone
            BSfuellDaten(piIdx).tSprosse = ptStandard.tSprosse.Clone
        End If

        csFehlerzeile = iZeile
    End Sub


    ''' <summary>
    ''' Writes the sandwich data into fill piIdx. It then packs the ten table rows so that the rows
    ''' with an article number come first.
    ''' </summary>
    Public Sub FLLG_SchreibeSandwichInFuellDaten(ByRef piIdx As Short, ByRef ptSandwich As Sandwichdaten)
        Dim iIdx As Int16
        Dim sArtikelNr As String = String.Empty

        Const KlFehler As Integer = klModulID + 14
        Dim iZeile As Integer = csFehlerzeile
        csFehlerzeile = KlFehler
        '
        '
        If CSoffen(11) Then
            '
            BSfuellDaten(piIdx).sFuellkz = ptSandwich.sFuellkz
            BSfuellDaten(piIdx).tFuEin = ptSandwich.tFuEin.Clone
            BSfuellDaten(piIdx).sBermodjn = ptSandwich.sBermodjn
            BSfuellDaten(piIdx).sSortkz = ptSandwich.sSortkz
            BSfuellDaten(piIdx).tVergleichS = ptSandwich.tVergleich.Clone
            BSfuellDaten(piIdx).eUgWert = ptSandwich.eUgWert
            BSfuellDaten(piIdx).ePsiwert = ptSandwich.ePsiWert
            BSfuellDaten(piIdx).iRabstufe = ptSandwich.iRabstufe
            BSfuellDaten(piIdx).iGesDicke = ptSandwich.iGesDicke
            BSfuellDaten(piIdx).iAnzTab = ptSandwich.iAnzTab
            For iIdx = 1 To 10
                BSfuellDaten(piIdx).tTabelle(iIdx) = ptSandwich.tTabelle(iIdx).Clone
            Next


            ' A row counts as empty when its left-trimmed article number does not sort above a
            ' string of spaces of the same length. Each empty row is swapped with the next
            ' non-empty row, which keeps the order of the non-empty rows. For example, rows
            ' A,_,_,B,C become A,B,_,_,C and then A,B,C,_,_.
            For iIdx = 1 To 10 - 1
                sArtikelNr = LTrim(BSfuellDaten(piIdx).tTabelle(iIdx).sArtikelNr.ToString)
                If sArtikelNr <= Space(Len(sArtikelNr)) Then
                    Dim i As Int16
                    Dim bTausch As Boolean = False
                    For i = iIdx + 1 To 10
                        sArtikelNr = LTrim(BSfuellDaten(piIdx).tTabelle(i).sArtikelNr.ToString)
                        If sArtikelNr > Space(Len(sArtikelNr)) Then
                            Swap(Of Sandwichzeile)(BSfuellDaten(piIdx).tTabelle(iIdx), BSfuellDaten(piIdx).tTabelle(i))
                            bTausch = True
                            Exit For
                        End If
                    Next i
                    ' If no non-empty row follows, all the remaining rows are empty and the
                    ' packing stops.
                    If bTausch = False Then
                        Exit For
                    End If
                End If
            Next iIdx

        End If
        csFehlerzeile = iZeile
    End Sub

    ' Dreipunktbogen berechnen
    Public Sub FLLG_Bogenberechnung(ByRef psKz As String, ByRef piNachKomma As Short, ByRef peFeld() As Single, ByRef ptBogen As punktbogen, Optional ByRef pbKeinKreis As Boolean = False)
        ' Fills peFeld(7..8) with the centre, peFeld(9) with the radius, and peFeld(10..11) with
        ' the start and end angles. Points are taken from peFeld(1..2), (3..4) and (5..6), where
        ' (5..6) is the arc apex.
        Dim eX As Single, eY As Single, eR As Single, eWi As Single, eWi2 As Single
        Const KlFehler As Integer = klModulID + 16
        Dim iZeile As Integer = csFehlerzeile
        csFehlerzeile = KlFehler
        '
        If psKz = "O" Then                                  ' Oktadenfllung
            ' Code "O" computes the circle directly from the three points and does not use
            ' ptBogen. A negative peFeld(9) after Kreisaus3Punkten is taken to mean no circle,
            ' reported through pbKeinKreis.
            pbKeinKreis = False
            Kreisaus3Punkten(peFeld(1), peFeld(2), peFeld(3), peFeld(4), peFeld(5), peFeld(6), peFeld(7), peFeld(8), peFeld(9))
            If peFeld(9) < 0 Then
                pbKeinKreis = True
                csFehlerzeile = iZeile
                Exit Sub
            End If
            ' Angles of points 1 and 3 are measured at the centre against a horizontal ray to the
            ' right (x+500).
            eWi = ALLG_Winkel("P", peFeld(7), peFeld(8), peFeld(7) + 500, peFeld(8), peFeld(1), peFeld(2), 3.141593)
            eWi2 = ALLG_Winkel("P", peFeld(7), peFeld(8), peFeld(7) + 500, peFeld(8), peFeld(3), peFeld(4), 3.141593)
            ' The side of the apex relative to the chord decides which angle becomes the start and
            ' which the end.
            If Vonrechtsoderlinks("P", kiLageLinks, peFeld(1), peFeld(2), peFeld(3), peFeld(4), peFeld(5), peFeld(6)) = -1 Then
                peFeld(10) = eWi2
                peFeld(11) = eWi
            Else
                peFeld(10) = eWi
                peFeld(11) = eWi2
            End If
            csFehlerzeile = iZeile
            Exit Sub
        End If

        ' rh is the distance from the apex to the chord midpoint (gx,gy) that FLLG_Dreipunktbogen
        ' stored, which is the arc height.
        ptBogen.rh = erfz01.AbstandAnachB(peFeld(5), peFeld(6), ptBogen.gx, ptBogen.gy)
        ' An apex on the chord midpoint gives no arc, so the radius is set to 0.
        If ptBogen.rh < 0.0001 Then
            peFeld(9) = 0
            csFehlerzeile = iZeile
            Exit Sub
        End If
        ' Radius from chord rs and height rh: r = rs²/(8·rh) + rh/2. For example, a chord of 100
        ' and a height of 25 give 50 + 12.5 = 62.5.
        eY = ptBogen.rs * ptBogen.rs / 8 / ptBogen.rh + ptBogen.rh / 2
        peFeld(9) = ALLG_Runden(eY, piNachKomma)
        ' The centre lies one radius from the apex along the perpendicular at angle wi, moving
        ' toward the chord. When apex x equals gx, Sign(0) is 0 and x is unchanged.
        If peFeld(5) < ptBogen.gx Then
            eX = CSng(peFeld(5) + eY * Math.Cos(ptBogen.wi * 3.141593 / 180))
        ElseIf peFeld(5) > ptBogen.gx Then
            eX = CSng(peFeld(5) - eY * Math.Cos(ptBogen.wi * 3.141593 / 180))
        Else
            eX = peFeld(5) - Math.Sign(peFeld(5) - ptBogen.gx) * eY
        End If
        peFeld(7) = ALLG_Runden(eX, piNachKomma)
        ' eWi2 is reused here to hold the unrounded centre y; an apex y equal to gy takes the
        ' first branch.
        If peFeld(6) <= ptBogen.gy Then
            eWi2 = CSng(peFeld(6) + eY * Math.Sin(ptBogen.wi * 3.141593 / 180))
        ElseIf peFeld(6) > ptBogen.gy Then
            eWi2 = CSng(peFeld(6) - eY * Math.Sin(ptBogen.wi * 3.141593 / 180))
        End If
        peFeld(8) = ALLG_Runden(eWi2, piNachKomma)
        ' The angles use the unrounded centre, while peFeld(7) and peFeld(8) hold the rounded
        ' values.
        eR = ALLG_Winkel(psKz, eX, eWi2, eX + 500, eWi2, peFeld(1), peFeld(2), 3.141593)
        eY = ALLG_Winkel(psKz, eX, eWi2, eX + 500, eWi2, peFeld(3), peFeld(4), 3.141593)
        ' For code "P", a full 360 is clamped to 359.99; for other codes, an angle is mirrored to
        ' 360 minus itself when its point lies above the centre y.
        If psKz = "P" Then
            If eR = 360 Then eR = 359.99
            If eY = 360 Then eY = 359.99
        Else
            If peFeld(2) > eWi2 Then
                eR = 360 - eR
            End If
            If peFeld(4) > eWi2 Then
                eY = 360 - eY
            End If
        End If

        ' Start and end are ordered by where point 1 lies relative to the chord midpoint and by
        ' the apex position. A point 1 level with gy is decided by its x and the apex y.
        If peFeld(2) < ptBogen.gy Then
            If peFeld(5) > ptBogen.gx Then
                peFeld(10) = eY
                peFeld(11) = eR
            Else
                peFeld(10) = eR
                peFeld(11) = eY
            End If
        ElseIf peFeld(2) > ptBogen.gy Then
            If peFeld(5) >= ptBogen.gx Then
                peFeld(10) = eR
                peFeld(11) = eY
            Else
                peFeld(10) = eY
                peFeld(11) = eR
            End If
        Else                                                ' Y1 = gy
            If peFeld(1) <= ptBogen.gx Then
                If peFeld(6) > ptBogen.gy Then
                    peFeld(10) = eR
                    peFeld(11) = eY
                Else
                    peFeld(10) = eY
                    peFeld(11) = eR
                End If
            Else                                            ' X1 > gx
                If peFeld(6) > ptBogen.gy Then
                    peFeld(10) = eY
                    peFeld(11) = eR
                Else
                    peFeld(10) = eR
                    peFeld(11) = eY
                End If
            End If                                          ' X1 > gx
        End If
        csFehlerzeile = iZeile
    End Sub

    ' Dreipunktbogen berechnen Parameter vorgeben
    Public Sub FLLG_Dreipunktbogen(psKz As String, ByRef peFeld() As Single, ByRef ptBogen As punktbogen)
        ' Prepares ptBogen from chord points (1..2) and (3..4): chord length rs, midpoint gx/gy,
        ' the slope st of the perpendicular bisector, and its angle wi in degrees.
        Const KlFehler As Integer = klModulID + 18
        Dim iZeile As Integer = csFehlerzeile
        csFehlerzeile = KlFehler

        ptBogen.rs = erfz01.AbstandAnachB(peFeld(1), peFeld(2), peFeld(3), peFeld(4))
        ptBogen.gx = peFeld(1) + (peFeld(3) - peFeld(1)) / 2
        ptBogen.gy = peFeld(2) + (peFeld(4) - peFeld(2)) / 2

        ' A horizontal chord has a vertical bisector, so kz "*" and wi=90 are set, which also
        ' avoids dividing by zero.
        If peFeld(2) = peFeld(4) Then
            ptBogen.st = 0
            ptBogen.kz = "*"c
            ptBogen.wi = 90
        Else
            ' st = -(x1-x3)/(y1-y3). For example, (0,0) and (100,100) give st=-1 and wi=45.
            ptBogen.st = -((peFeld(1) - peFeld(3)) / (peFeld(2) - peFeld(4)))
            ptBogen.kz = " "c
            ptBogen.wi = CSng(Math.Abs((Math.Atan(ptBogen.st)) * 180 / 3.141593))
        End If

        ' Unless the code is "W", the apex is set to the chord midpoint, so calling
        ' FLLG_Bogenberechnung directly afterwards would give a height of 0.
        If psKz <> "W" Then
            peFeld(5) = ptBogen.gx
            peFeld(6) = ptBogen.gy
        End If
        csFehlerzeile = iZeile
    End Sub

#End Region
End Module
