' Helpers that work on frame rings, profiles and frame-update records. Frames are linked in
' circular lists through wptr, and each ring starts at the ptr of an overview entry. Every routine
' saves the global csFehlerzeile, sets it to its own location constant, and restores it on each
' exit path. MBRA_AluAussenBzglHolzInnen does this in four passes over the BS2 frame set: it
' offsets each outer edge by a computed deduction and re-intersects neighbours, moves arc radii,
' repairs edges whose direction flipped, and finally writes per-profile deductions into peAbzug.
Imports Telbetra.Construction.Types
Imports Telbetra.Construction.Text

Partial Public Module erf258


    ''' <summary>
    ''' Returns "X" for a slanted bar of type "l" and " " for everything else. A direction code of
    ''' "7" counts as slanted directly. Codes "6" and "0" count only when the horizontal extent
    ''' exceeds 0.1 and the absolute slope, rounded to three places, is below 1. Example: ax=0,
    ''' ay=0, ex=100, ey=5 gives slope 0.05, so the result is "X". With ex-ax of 0.05 the test is
    ''' skipped, which also avoids a division by zero.
    ''' </summary>
    Function MBRA_pruefeobunten(ByVal psTyp As String, ByRef ptKoord As echtkoord) As String
        Const csFehlerOrt As Integer = 6088052 ' 24.11.2014: ggf. Fehlerposition waagrechte Bilderrahmenprofilierung
        ' Remember the caller's error location so it can be restored before returning; the same
        ' pattern runs through every routine here.
        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = csFehlerOrt
        Dim skontrollrichtung As String = String.Empty
        Dim sSchraegeLeiste As String = String.Empty

        sSchraegeLeiste = " "
        If psTyp = "l" Then
            ' Teil der oberen/unteren Bilderrahmenleiste   27.05.2014
            skontrollrichtung = _
              Richtung(ptKoord.ax, ptKoord.ay, ptKoord.ex, ptKoord.ey, 0)
            If skontrollrichtung = "7" Then
                sSchraegeLeiste = "X"     ' 27.05.2014
            ElseIf skontrollrichtung = "6" OrElse skontrollrichtung = "0" Then
                ' waagrechte Leiste, kann aber auch eine zentimetergenau gerundete
                ' schräge Leiste sein. Auf Steigung prüfen
                If Math.Abs(ptKoord.ex - ptKoord.ax) > 0.1 AndAlso _
                    ALLG_Runden(Math.Abs((ptKoord.ey - ptKoord.ay) / (ptKoord.ex - ptKoord.ax)), 3) < 1.0F Then
                    ' schräge Leiste mit zwischen Null und 45° Steigung
                    sSchraegeLeiste = "X"     ' 27.05.2014
                End If
            End If
        End If
        ' sSchraegeLeiste keeps its initial " " unless one of the slant tests above set it to "X".
        MBRA_pruefeobunten = sSchraegeLeiste
        csFehlerzeile = iFehlerzeileAlt
    End Function


    ''' <summary>
    ''' Narrows or widens piVglWert to the index of the level (ptEbene entry) that the reference
    ''' piSnr points at. With "A" it keeps the smaller index, otherwise the larger one. piVglWert is
    ''' updated in place and also returned.
    ''' </summary>
    Function MBRA_querverweisEbene(ByRef piVglWert As Short, ByRef piSnr As Short, _
          ByRef psSenkWaag As String, ByRef psAnfEnde As String, ByRef piAnzEb As Short, _
          ByRef ptEbene() As VermEbene, ByRef BS0z As Tzaehler, ByRef BS0kz As Tkpzaehler, _
          ByRef BS0koppkopie() As Tkopplungkopie) As Short
        Const csFehlerOrt As Integer = 6088054
        ' 20.11.2014: neue Konstanten 6088
        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        Dim iZaehler As Short
        Dim iVergleich As Short
        Dim iPfnr As Short, iEbnr As Short

        ' When there is only one level, no lookup is done and iEbnr stays 0, so piVglWert comes
        ' back unchanged.
        csFehlerzeile = csFehlerOrt
        ' Verweis im Bon auf eine andere Ebene
        ' ------------------------------------
        If piAnzEb > 1 Then
            ' " If pi_Anz_Eb > 1 then sind mehrere Ebenen vorhanden
            If piSnr > 1000 Then
                ' Verweis auf ein Profil
                iPfnr = piSnr - 1000
                ' Die Profilnummer kann auch in die Kopie verwiesen sein
                If iPfnr > BS0z.PRS Then
                    ' Profile numbers above BS0z.PRS refer to a copy, so they are mapped through
                    ' MBRA_OriginalzurKopie, and the 1000 offset is removed again.
                    iPfnr = MBRA_OriginalzurKopie(iPfnr, BS0kz, BS0koppkopie) - 1000
                End If
                ' "S" compares the ax coordinate and any other value compares ay, both taken from
                ' the referenced profile.
                If psSenkWaag = "S" Then
                    iVergleich = prstab(iPfnr).ax
                Else
                    iVergleich = prstab(iPfnr).ay
                End If
            ElseIf piSnr <= btz Then
                ' Verweis auf Blendrahmen, der in bldraster abgelegt ist
                If psSenkWaag = "S" Then
                    ' References between btz and 1000 match neither branch, so iVergleich keeps
                    ' its default 0 and the search below can only match a level whose bound is 0.
                    iVergleich = bldraster(piSnr).ax
                Else
                    iVergleich = bldraster(piSnr).ay
                End If
            End If
            ' ---------------
            If psAnfEnde = "A" Then
                ' Only the first level whose lower bound lugr equals the comparison value is
                ' taken; the GoTo skips the remaining entries.
                For iZaehler = 1 To piAnzEb
                    If iVergleich = ptEbene(iZaehler).lugr Then
                        iEbnr = iZaehler
                        GoTo EndeEbeneSuchen
                    End If
                Next iZaehler
            Else
                ' End references ("A" not given) are matched against the upper bound rogr instead,
                ' again taking the first hit.
                For iZaehler = 1 To piAnzEb
                    If iVergleich = ptEbene(iZaehler).rogr Then
                        iEbnr = iZaehler
                        GoTo EndeEbeneSuchen
                    End If
                Next iZaehler
            End If
        End If
' Reached either after a match or after a search that failed or was skipped; in the latter cases
' iEbnr is 0 and is ignored below.
EndeEbeneSuchen:
        If psAnfEnde = "A" Then
            ' Example: piVglWert=3 and a match at level 2 gives 2, while a match at level 5 leaves
            ' 3.
            If iEbnr > 0 And iEbnr < piVglWert Then
                piVglWert = iEbnr
            End If
        Else
            ' Example: piVglWert=3 and a match at level 5 gives 5, while a match at level 2 leaves
            ' 3.
            If iEbnr > 0 And iEbnr > piVglWert Then
                piVglWert = iEbnr
            End If
        End If
        MBRA_querverweisEbene = piVglWert
        csFehlerzeile = iFehlerzeileAlt
    End Function


    ' Ist wahrscheinlich nie aufgerufen worden, da Treppen in gemcko_2 abgelehnt
    ' im Material, daher auch Ersatzrahmen immer von Typ e sind.
    Sub MBRA_umsetzenTypKreis(ByRef BS0z As Tzaehler, _
               ByRef BS0bld() As Tblendrahmen, ByRef BS0bldueb() As Tbldueberblick)
        ' Walks every ring with more than one frame and turns type "k" frames into type "i";
        ' single-frame rings are left untouched.
        Const csFehlerOrt As Integer = 6088056
        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        Dim intbldueb As Short, bnr As Short
        Dim nRgfpnr As Short

        csFehlerzeile = csFehlerOrt
        ' ** nach Umsetzen: 1 Rahmen / 1 Profil!

        For intbldueb = 1 To BS0z.bldueb
            If BS0bldueb(intbldueb).anz > 1 Then
                nRgfpnr = BS0bldueb(intbldueb).ptr
                bnr = nRgfpnr
                ' The loop ends only when wptr leads back to the ring's start frame, so each ring
                ' must be closed.
                Do
                    If BS0bld(bnr).typ = "k" Then
                        BS0bld(bnr).typ = "i"c
                    End If
                    bnr = BS0bld(bnr).wptr
                Loop Until bnr = nRgfpnr
            End If
        Next intbldueb
        csFehlerzeile = iFehlerzeileAlt
    End Sub


    ''' <summary>
    ''' Returns True unless the first BSidpe entry for profile pnr already records corner ecknr on a
    ''' "B" side, in either its first or its second slot.
    ''' </summary>
    Public Function MBRA_zverbindung(ByRef pnr As Short, ByRef ecknr As Short) As Boolean
        Const csFehlerOrt As Integer = 6088058
        '-----------------------------------------------------------
        '  Funktion zur Suche von zverbindungen
        '-----------------------------------------------------------
        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        Dim bnr As Short

        csFehlerzeile = csFehlerOrt
        ' The default True means "not yet processed"; it is also the result when no entry for pnr
        ' exists.
        MBRA_zverbindung = True    ' keine zverbindung gefunden

        ' Suche ob die Verbindung schon verarbeitet wurde
        For bnr = 1 To BSiz.idpe
            If (BSidpe(bnr).pnr = pnr) Then
                If (BSidpe(bnr).typ1 = "B" And BSidpe(bnr).enr1 = ecknr) _
                   Or (BSidpe(bnr).typ2 = "B" And BSidpe(bnr).enr2 = ecknr) Then
                    MBRA_zverbindung = False    ' Verbindung schon verarbeitet
                End If
                ' Only the first entry with a matching pnr is examined; later entries for the same
                ' profile are never looked at.
                Exit For
            End If
        Next bnr

        csFehlerzeile = iFehlerzeileAlt
    End Function

    'Für jeden Rahmen überprüfen, ob der erste Zwischenblendrahmen rechtwinklig
    'oder schräg am Herauskragen ist.


    '--------------------------------------------------------------------------------
    ' 24.11.2014
    Sub MBRA_zwbldnachbld(ByRef BS0z As Tzaehler, ByRef BS0bldueb() As Tbldueberblick, _
                          ByRef BS0bld() As Tblendrahmen, ByRef BS0zwnb() As Tzwbldnachbld)
        ' Rebuilds BS0zwnb with one record per frame in every ring. Each record holds the frame's
        ' snr, its index, the ring number and, when the successor's snr is above 1000, that
        ' successor's profile number.
        Const csFehlerOrt As Integer = 6088060
        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        Dim nbld As Short, knr As Short, bnr, iNachfolger As Short

        csFehlerzeile = csFehlerOrt
        ' Für jeden Rahmen den ersten Zwischenblendrahmen prüfen (nachfolger:=1)
        ReDim BS0zwnb(BS0z.bld)
        ' The table is sized by BS0z.bld, and BS0z.zwnb counts the records filled, so the rings
        ' together must hold at most BS0z.bld frames.
        Initialize(BS0zwnb)

        BS0z.zwnb = 0
        For knr = 1 To BS0z.bldueb
            ' Each ring is walked from its start frame through wptr until the walk returns to that
            ' frame.
            nbld = BS0bldueb(knr).ptr
            bnr = nbld
            Do
                BS0z.zwnb = BS0z.zwnb + 1
                BS0zwnb(BS0z.zwnb).zwnr = BS0bld(bnr).snr
                BS0zwnb(BS0z.zwnb).bnr = bnr
                BS0zwnb(BS0z.zwnb).unr = knr
                ' Nachfolgerbld with step 1 gives the next frame; pfnr stores that neighbour's
                ' profile number, or 0 when it is not a profile reference.
                iNachfolger = Nachfolgerbld(bnr, 1, BS0bld) ' der nachfolger
                If BS0bld(iNachfolger).snr > 1000 Then
                    ' Der erste Zwischenblendrahmen ist Herauskragender
                    BS0zwnb(BS0z.zwnb).pfnr = BS0bld(iNachfolger).snr - 1000
                Else
                    BS0zwnb(BS0z.zwnb).pfnr = 0
                End If
                ' Herauskragender, sichtbarer Blendrahmen --> Winkel erforderlich
                If BS0bld(bnr).snr > 1000 And (Asc_C(BS0bld(bnr).fz) And 1) = 0 Then
                    ' herausgefunden werden, ob es sich um einen Rechtwinkligen Kasten handelt
                    Select Case BS0bld(bnr).typ.ToString & BS0bld(bnr).kurs.ToString
                        ' A profile-backed frame whose fz has bit 1 clear, with type "l" and
                        ' course 1 to 4, gets 1000 added to zwnr. Example: snr 1003 becomes zwnr
                        ' 2003.
                        Case "l1", "l3", "l2", "l4"
                            BS0zwnb(BS0z.zwnb).zwnr = BS0zwnb(BS0z.zwnb).zwnr + 1000
                        Case Else
                            ' nix
                    End Select
                End If
                ' Nächster Blendrahmen/Zwischenblendrahmen
                bnr = BS0bld(bnr).wptr
            Loop Until bnr = nbld
        Next knr

        csFehlerzeile = iFehlerzeileAlt
    End Sub ' "MBRA_zwbldnachbld"


    ''' <summary>
    ''' For profiles bound to frames, finds each frame (snr = 1000 + profile) whose outer-edge
    ''' midpoint lies on one of the profile's intermediate frames. It then rewrites that frame's
    ''' corner ids from the intermediate frame's position, and may append a matching update record.
    ''' </summary>
    Sub MBRA_SucheIdentischeNormierungen(ByRef BS0z As Tzaehler, _
          ByRef BS0zwbld() As Tzwblendrahmen, ByRef BS0prs() As Tprs, _
          ByRef BS0bld() As Tblendrahmen, ByRef BS0bldupd() As Trahmenupdate)
        Const csFehlerOrt As Integer = 6088062
        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        Dim prsTab As Short, iNachbarBld As Short
        Dim x_mitte As Single, y_mitte As Single
        Dim bldnr As Short, rnr As Short
        Dim j As Short, k As Short, zz As Short
        Dim Rahmtyp As String
        Dim merk3(1) As Short
        Dim sMerkErsatz1 As String = String.Empty, sMerkErsatz2 As String = String.Empty
        Dim zwbld As Short

        csFehlerzeile = csFehlerOrt
        ' Dieses Sub wird aufgerufen, nachdem die Bildrahmen prs mit bld "verheiratet" wurden.
        ' Hier erfolgt die Korrektur der ECKEN bei spitzem Winkel von Profil zu Bildrahmen.
        '     Hier werden die Identischen Normierungen auch an Zwblds vorgenommen.
        '     Alle Blds werden vom Anfang bis zum Ende durchlaufen. Bei jeden Bld wird ein mittlerer Punkt ermittelt.
        '     anhand des mittleren Punktes wird geprüft, an welchem Zwbld das rohr vorbeiläuft.
        For prsTab = 1 To BS0z.PRS
            ' Profiles qualify only with bit 4 set in kz and at least one of bits 8 or 16 set.
            If _
                (Asc_C(BS0prs(prsTab).kz) And 4) > 0 And _
                (Asc_C(BS0prs(prsTab).kz) And 24) > 0 _
                Then  'Keine Neugrad, Kreis, Ungrad
                ' Bei nur einem Rahmen kann kein Bildrahmen verheiratet sein.
                rnr = 0 : ReDim merk3(1)
                ' merk3 collects, 1-based, the intermediate-frame numbers that BSidbp links to
                ' this profile; rnr ends as their count, and 0 means no match is possible.
                For bldnr = 1 To BSiz.idbp
                    If BSidbp(bldnr).pnr = prsTab Then
                        rnr = rnr + 1
                        ReDim Preserve merk3(rnr)
                        merk3(rnr) = BSidbp(bldnr).bldnr
                    End If
                Next bldnr
                For bldnr = 1 To BS0z.bld
                    If BS0bld(bldnr).snr = 1000 + prsTab Then
                        'Mittleren Punkt des Blds ermitteln
                        x_mitte = (BS0bld(bldnr).aussen.ax + BS0bld(bldnr).aussen.ex) / 2.0F : y_mitte = (BS0bld(bldnr).aussen.ay + BS0bld(bldnr).aussen.ey) / 2.0F
                        For zwbld = 1 To rnr
                            If PunktinStrecke(BS0zwbld(merk3(zwbld)).aussen.ax, BS0zwbld(merk3(zwbld)).aussen.ay, BS0zwbld(merk3(zwbld)).aussen.ex, BS0zwbld(merk3(zwbld)).aussen.ey, x_mitte, y_mitte, False, 0, False) = True Then
                                'Der Mittlere Punkt bildet die Schranke entweder über oder nach dem ZWBLD
                                sMerkErsatz1 = StringTools.Chr(merk3(zwbld) - 1) : sMerkErsatz2 = StringTools.Chr(merk3(zwbld))
                                ' With bit 64 of merkmal8 clear, an existing update record is
                                ' looked up and duplicated with the new ids. With bit 64 set, the
                                ' ids may instead come from neighbouring frames.
                                If (Asc_C(CSaftmerk.merkmal8) And 64) = 0 Then
                                    ' Ist die Normierung verändert worden
                                    ' Der Punkt zwischen Bld und Zwbld wird von drinnen nach draussen verändert.
                                    '    -1 -> IDNR2 ausrichten
                                    '    -2 -> IDNR3 ausrichten
                                    If InStr("1234", BS0bld(bldnr).kurs.ToString) > 0 Then ' Schiebeblatt oder Endoffen-Schacht
                                        ' For course 1 to 4 the key gets another 1000 added to the
                                        ' frame's snr; other courses use snr as is.
                                        k = BS0bld(bldnr).snr + 1000 'Prüfung nach außen
                                    Else
                                        k = BS0bld(bldnr).snr 'Prüfung nach innen
                                    End If
                                    zz = 7 : Rahmtyp = "B"
                                    ' A positive j is the index of an existing update record of
                                    ' kind 7/"B" for this key and these corners; zero or less
                                    ' means nothing is appended.
                                    j = Rahmenaenderungvorhanden(zz, Rahmtyp, k, BS0bld(bldnr).anfecke.ToString, BS0bld(bldnr).endecke.ToString, BS0z.rahmupd, BS0bldupd)
                                    If j > 0 Then
                                        ' The new record is appended at the end of BS0bldupd as a
                                        ' clone of record j, then gets the two corner ids stored
                                        ' in idnr2 and idnr3.
                                        BS0z.rahmupd = BS0z.rahmupd + 1 : ReDim Preserve BS0bldupd(BS0z.rahmupd) : Initialize(BS0bldupd)
                                        BS0bldupd(BS0z.rahmupd) = BS0bldupd(j).Clone
                                        ' IDNR2 ist die Nummer des Ersatzes 1
                                        BS0bldupd(BS0z.rahmupd).idnr2 = StringTools.GetChar(sMerkErsatz1)
                                        ' IDNR3 ist die Nummer des Ersatzes 2
                                        BS0bldupd(BS0z.rahmupd).idnr3 = StringTools.GetChar(sMerkErsatz2)
                                    End If
                                Else
                                    ' Only with bit 2 of merkmal8 set are the ids replaced by the
                                    ' predecessor's end corner and the successor's start corner,
                                    ' and each only if that neighbour has snr above 1000.
                                    If (Asc_C(CSaftmerk.merkmal8) And 2) > 0 Then
                                        ' ANFECKE des Vorgängers
                                        iNachbarBld = Vorgaengerbld(bldnr, 1, BS0bld)
                                        If BS0bld(iNachbarBld).snr > 1000 Then
                                            sMerkErsatz1 = BS0bld(iNachbarBld).endecke
                                        End If
                                        ' ENDECKE des Nachfolgers
                                        iNachbarBld = Nachfolgerbld(bldnr, 1, BS0bld)
                                        If BS0bld(iNachbarBld).snr > 1000 Then
                                            sMerkErsatz2 = BS0bld(iNachbarBld).anfecke
                                        End If
                                    End If
                                End If
                                ' The frame's corners are overwritten in every matching case,
                                ' including when no update record was found.
                                BS0bld(bldnr).anfecke = StringTools.GetChar(sMerkErsatz1) : BS0bld(bldnr).endecke = StringTools.GetChar(sMerkErsatz2)
                            End If
                        Next zwbld
                    End If
                Next bldnr
            End If
        Next prsTab
        csFehlerzeile = iFehlerzeileAlt
    End Sub

    ' 02.02.2016: Function aus SSD_r13 hierhin verschoben
    Function MBRA_PRteiltRahmen(ByVal piDurchlauf As Short, piK As Short, piW As Short, _
           ByRef BS0z As Tzaehler, ByRef BS0bld() As Tblendrahmen, _
           ByRef BS0prs() As Tprs, ByRef BS0bldupd() As Trahmenupdate) As Short

        '    ' In diesem Teil wird die '7' im Bildrahmen festgestellt.
        Const csFehlerOrt As Integer = 6088064
        ' Returns 8200 as soon as a related profile has a slot component of type "7", and 208 when
        ' none is found.
        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        Dim dlkoerper As Short, durchlauf As Short
        Dim bTh As Boolean

        csFehlerzeile = csFehlerOrt
        ' The wood table SSHeckvb is consulted only for wood or wood-aluminium material on the
        ' first pass (piDurchlauf = 1); every other case uses SSKeckvb.
        If CSaftmerk.material.IsWoodOrWoodAluminum And piDurchlauf = 1 Then
            bTh = True
        End If
        For dlkoerper = 1 To BS0z.PRS
            ' A profile is related when its start or end pointer equals the snr of either frame
            ' piK or frame piW.
            If BS0prs(dlkoerper).aptr = BS0bld(piK).snr Or _
            BS0prs(dlkoerper).aptr = BS0bld(piW).snr Or _
            BS0prs(dlkoerper).eptr = BS0bld(piK).snr Or _
            BS0prs(dlkoerper).eptr = BS0bld(piW).snr Then
                ' A fresh record per profile with both slot pointers reset to 0, so results from a
                ' previous profile cannot leak into this check.
                Dim tNutsystem As New Datenausbldupdate
                tNutsystem.ptr(3) = 0 : tNutsystem.ptr(4) = 0
                Call Rahmenaenderungensuchen(tNutsystem, 1, 24, -1, "P", dlkoerper, _
                    " ", " ", 0, BS0z.rahmupd, BS0bldupd, False, False)
                ' Slots 3 and 4 hold up to two components; 0 means the slot is empty.
                For durchlauf = 3 To 4    ' Schleife über die Komponenten eines Nutsystems, 2 Möglichkeiten
                    If tNutsystem.ptr(durchlauf) > 0 Then
                        If bTh Then
                            If SSHeckvb(tNutsystem.ptr(durchlauf)).typ = "7" Then
                                MBRA_PRteiltRahmen = 8200
                                csFehlerzeile = iFehlerzeileAlt
                                Exit Function
                            End If
                        ElseIf SSKeckvb(tNutsystem.ptr(durchlauf)).sTyp = "7" Then
                            MBRA_PRteiltRahmen = 8200
                            csFehlerzeile = iFehlerzeileAlt
                            Exit Function
                        End If
                    End If
                Next durchlauf
            End If
        Next dlkoerper

        ' keine '7' gefunden
        MBRA_PRteiltRahmen = 208
        csFehlerzeile = iFehlerzeileAlt
    End Function

    ''' <summary>
    ''' Looks up a design-drawing name by short name in SSentwdueb. piWas 0 selects the range
    ''' iDbVon..iDbBis, and any other value selects iEwVon..iEwBis.
    ''' </summary>
    Function MBRA_HoleBezEntwDuebelsystem(ByVal piWas As Short, ByVal psKbez As String, ByRef pbFehler As Boolean) As String
        '----------------------------------------------------------------------------------------
        ' Liefert in Abhängigkeit von der Kurzbezeichnung eine Dübelsystem-Entwurfszeichn.-Bez.
        ' Rückgabewert = Entwurfszeichnungsbezeichner, Err.-Flag = Bezeichnung nicht vorhanden
        '----------------------------------------------------------------------------------------
        Const csFehlerOrt As Integer = 6088066
        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        Dim i As Short, iVon As Short, iBis As Short
        Dim skbez As String = String.Empty
        csFehlerzeile = csFehlerOrt
        ' The defaults are "" and no error; they stay that way when the selected range is empty.
        pbFehler = False
        MBRA_HoleBezEntwDuebelsystem = ""
        skbez = Trim(psKbez)
        If piWas = 0 Then
            ' .sEntwDueb wurde gewünscht
            iVon = SSewdbz.iDbVon
            iBis = SSewdbz.iDbBis
        Else
            ' .sEW wurde gewünscht
            iVon = SSewdbz.iEwVon
            iBis = SSewdbz.iEwBis
        End If
        ' A start index of 0 means there is no table range, so nothing is searched and no error is
        ' flagged.
        If iVon = 0 Then
        Else
            For i = iVon To iBis
                ' Only the caller's key is trimmed, so table entries must match exactly; the first
                ' match wins.
                If skbez = SSentwdueb(i).sKbez Then
                    MBRA_HoleBezEntwDuebelsystem = SSentwdueb(i).sBez
                    csFehlerzeile = iFehlerzeileAlt
                    Exit Function
                End If
            Next i
            ' Bezeich. im Dübelsystem-Tabellenbereich nicht gefunden
            pbFehler = True
        End If

        csFehlerzeile = iFehlerzeileAlt
    End Function

    ''' <summary>
    ''' Returns the replacement outer profile when an update record of kind 7/"B" exists for piIdNr1
    ''' and the corners of frame piIdx, and otherwise returns piAptr unchanged.
    ''' </summary>
    Function MBRA_HoleAussenProfil(ByVal piAptr As Short, ByVal piIdx As Short, ByVal piIdNr1 As Short, _
           ByRef pbAussenProfilGeaendert As Boolean, ByRef BS0z As Tzaehler, _
           ByRef BS0bld() As Tblendrahmen, ByRef BS0bldupd() As Trahmenupdate) As Short
        ' Liefert bei geändertem Aussenprofil das neue, ansonsten das originale zurück

        Const csFehlerOrt As Integer = 6088068
        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = csFehlerOrt
        Dim tbduO As New Datenausbldupdate

        pbAussenProfilGeaendert = False
        MBRA_HoleAussenProfil = piAptr

        ' The lookup sets pbAussenProfilGeaendert and, when a record exists, fills tbduO.ptr(2)
        ' with the new profile.
        Call Rahmenaenderungensuchen(tbduO, 7, _
          4, -1, "B", piIdNr1, _
          BS0bld(piIdx).anfecke, BS0bld(piIdx).endecke, 0, _
          BS0z.rahmupd, BS0bldupd, pbAussenProfilGeaendert, False)

        If pbAussenProfilGeaendert Then
            ' wenn ja ---> hole neues Aussenprofil
            MBRA_HoleAussenProfil = tbduO.ptr(2)
        End If

        csFehlerzeile = iFehlerzeileAlt
    End Function


    ''' <summary>
    ''' Works on the global frame set BS2 and writes a deduction for each affected profile into
    ''' peAbzug, which must be indexable by every profile number reached through snr-1000.
    ''' </summary>
    Sub MBRA_AluAussenBzglHolzInnen(ByRef peAbzug() As Single)
        Const csFehlerOrt As Integer = 6088070
        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = csFehlerOrt
        Dim knr As Short, bnr As Short, iVbldNr As Short, iNBldNr As Short
        Dim bs1Bld As Short, iProfilNr As Short, rgfpnr As Short, iToDo As Short
        Dim bogen_z As Short, iUmst As Short
        Dim bUmst(2) As Short
        Dim bIst As Boolean
        Dim x1Sp(3) As Single, y1Sp(3) As Single
        Dim a1 As Single, b1 As Single
        Dim eVorgBerechnet() As Single
        ' The deduction per frame index is filled in pass one and reused when radii are moved in
        ' pass two.
        ReDim eVorgBerechnet(BS2z.bld)
        Dim strMerkAussenECke(BS2z.bld) As echtkoord
        Initialize(strMerkAussenECke)
        Dim iBld As Short
        Dim iKurs1 As Short, iKurs2 As Short

        ' Keeps the untouched outer edges, which serve as the reference for the direction check in
        ' pass three and for the distances in pass four.
        For iBld = 1 To BS2z.bld
            strMerkAussenECke(iBld) = BS2bld(iBld).aussen.Clone
        Next iBld

        For knr = 1 To BS2z.bldueb
            ' Durchlauf durch alle Profile
            rgfpnr = BS2bldueb(knr).ptr : bnr = rgfpnr
            ' When bit 1 of the first frame's kz is set, the walk starts and ends at its successor
            ' instead.
            If (Asc_C(BS2bld(bnr).kz) And 1) = 1 Then
                ' Beim ersten Blendrahmen mitten anfangen
                bnr = Nachfolgerbld(bnr, 1, BS2bld)
                rgfpnr = bnr
            End If
            Do
                iVbldNr = Nachfolgerbld(bnr, 1, BS2bld)
                ' Deduction of the current frame; its successor's deduction is computed below with
                ' -bnr and is computed again when that successor becomes the current frame.
                iKurs1 = MBRA_AluAussenBzglHolzInnen_SucheHolzSeite(bnr, iVbldNr, False, True, 0)
                eVorgBerechnet(bnr) = MBRA_AluAussenBzglHolzInnen_Abzug(bnr, iKurs1)

                ' A lone frame has no neighbour to intersect with, so its start is moved by +e and
                ' its end by -e along x.
                If BS2z.bld = 1 Then
                    ' Kasten!
                    BS2bld(bnr).aussen.ax = BS2bld(bnr).aussen.ax + eVorgBerechnet(bnr)
                    BS2bld(bnr).aussen.ex = BS2bld(bnr).aussen.ex - eVorgBerechnet(bnr)
                    Exit Do
                End If

                iKurs2 = MBRA_AluAussenBzglHolzInnen_SucheHolzSeite(iVbldNr, -bnr, False, True, 0)
                eVorgBerechnet(iVbldNr) = MBRA_AluAussenBzglHolzInnen_Abzug(iVbldNr, iKurs2)

                ' X-Richtung versetzen
                iToDo = Verschiebungsschnitt(" ", BS2bld(bnr).sTypER, BS2bld(bnr).kurs, _
                   BS2bld(bnr).tAussenER, CInt(BS2bld(bnr).ptr), eVorgBerechnet(bnr), _
                   BS2bld(iVbldNr).sTypER, BS2bld(iVbldNr).kurs, BS2bld(iVbldNr).tAussenER, _
                   CInt(BS2bld(iVbldNr).ptr), eVorgBerechnet(iVbldNr), 0, _
                   x1Sp, y1Sp, iUmst, bUmst)

                ' The intersection is rounded to three places, and this same point becomes both
                ' the end of the current frame and the start of its successor, so the ring stays
                ' closed.
                x1Sp(1) = ALLG_Runden(x1Sp(1), 3) : y1Sp(1) = ALLG_Runden(y1Sp(1), 3)

                If iToDo = 1 Then
                    BS2bld(bnr).aussen.ex = x1Sp(1) : BS2bld(bnr).aussen.ey = y1Sp(1)
                    BS2bld(iVbldNr).aussen.ax = x1Sp(1) : BS2bld(iVbldNr).aussen.ay = y1Sp(1)
                Else
                    ' If either edge pair cannot be intersected, error 8037 is recorded and the
                    ' remaining passes are skipped.
                    ALLG_FEHL_aufnehmen(2, 400, 0, "", 8037, False)
                    csFehlerzeile = iFehlerzeileAlt
                    Exit Sub
                End If
                bnr = iVbldNr
            Loop Until bnr = rgfpnr
        Next knr

        ' Pass two makes the shifted edge the new reference copy tAussenER and moves curved frames
        ' by their deduction.
        For knr = 1 To BS2z.bldueb
            rgfpnr = BS2bldueb(knr).ptr : bnr = rgfpnr
            Do
                ' Zwischenblendrahmen-ER kopieren
                BS2bld(bnr).tAussenER = BS2bld(bnr).aussen.Clone

                ' Radien versetzen
                If BS2bld(bnr).typ <> "l" Then
                    ' Each curved frame gets its own copy of the arc record in a new slot, so the
                    ' change does not alter the shared original. Type "a" grows its radius by e
                    ' and all other curved types shrink it.
                    bs1Bld = 0 : bogen_z = BOG_zeigerholen(bs1Bld)
                    BSbogen(bogen_z) = BSbogen(BS2bld(bnr).ptr).Clone
                    BS2bld(bnr).ptr = bogen_z
                    If BS2bld(bnr).typ = "a" Then
                        BSbogen(bogen_z).radius = BSbogen(bogen_z).radius + eVorgBerechnet(bnr)
                    Else
                        BSbogen(bogen_z).radius = BSbogen(bogen_z).radius - eVorgBerechnet(bnr)
                    End If
                End If

                bnr = BS2bld(bnr).wptr
            Loop Until bnr = rgfpnr
        Next knr

        ' bei vorhandenen Teilungen, wird ersten benachbarten Zwischenblendrahmen (ueber Schraeglage) auf kompl. Richtw. eingenordet
        If BS2z.bld = 1 Then
            ' A single frame has no neighbours, so the repair and deduction passes are skipped.
            csFehlerzeile = iFehlerzeileAlt
            Exit Sub
        End If

        For knr = 1 To BS2z.bldueb
            rgfpnr = BS2bldueb(knr).ptr : bnr = rgfpnr
            If (Asc_C(BS2bld(bnr).kz) And 1) = 1 Then
                ' Beim ersten Blendrahmen mitten anfangen
                bnr = Nachfolgerbld(bnr, 1, BS2bld)
                rgfpnr = bnr
            End If
            Do
                ' Rescans the ring until a full pass finds no reversed frame; each repaired frame
                ' is marked, so the outer loop finishes.
                bIst = True

                bnr = rgfpnr
                Do
                    ' Nicht Endeckeneingenordet?
                    If (Asc_C(BS2bld(bnr).kz) And 65) = 0 Then
                        ' A frame whose shifted edge points opposite to its saved original, within
                        ' a tolerance of 1.0, has been squeezed out by its neighbours.
                        If Richtungumgekehrt(BS2bld(bnr).aussen, strMerkAussenECke(bnr), 1.0F) Then
                            bIst = False
                            ' Sets bit 1 of kz, the bit tested by the And 65 check above, so this
                            ' frame is not handled again.
                            ALLG_SetzeBit(BS2bld(bnr).kz, 1, 1)
                            iVbldNr = Nachfolgerbld(bnr, 1, BS2bld)
                            iNBldNr = Vorgaengerbld(bnr, 1, BS2bld)
                            ' The flipped frame is bridged by intersecting its predecessor and
                            ' successor directly, with no further offset.
                            iToDo = Verschiebungsschnitt(" ", BS2bld(iNBldNr).typ, BS2bld(iNBldNr).kurs, _
                               BS2bld(iNBldNr).aussen, CInt(BS2bld(iNBldNr).ptr), 0, _
                               BS2bld(iVbldNr).typ, BS2bld(iVbldNr).kurs, _
                               BS2bld(iVbldNr).aussen, CInt(BS2bld(iVbldNr).ptr), 0, 0, _
                               x1Sp, y1Sp, iUmst, bUmst)

                            ' Both neighbours share the rounded intersection point; on failure
                            ' error 209 is recorded and the routine ends.
                            If iToDo = 1 Then
                                BS2bld(iNBldNr).aussen.ex = ALLG_Runden(x1Sp(1), 3)
                                BS2bld(iNBldNr).aussen.ey = ALLG_Runden(y1Sp(1), 3)
                                BS2bld(iVbldNr).aussen.ax = BS2bld(iNBldNr).aussen.ex
                                BS2bld(iVbldNr).aussen.ay = BS2bld(iNBldNr).aussen.ey
                            Else
                                ALLG_FEHL_aufnehmen(2, 400, 0, "", 209, False)
                                csFehlerzeile = iFehlerzeileAlt
                                Exit Sub
                            End If
                            ' After a repair the scan restarts from the ring start, because the
                            ' neighbours' edges have changed.
                            Exit Do
                        End If
                    End If
                    bnr = BS2bld(bnr).wptr
                Loop Until bnr = rgfpnr

            Loop Until bIst
        Next knr

        For knr = 1 To BS2z.bldueb
            ' Nur für Kastenfenster
            rgfpnr = BS2bldueb(knr).ptr : bnr = rgfpnr
            Do
                ' Only profile-backed frames with course 5, 6, 7 or 0 get a deduction.
                If BS2bld(bnr).snr > 1000 AndAlso InStr("5670", BS2bld(bnr).kurs) > 0 Then
                    ' X-Profilnummer
                    iProfilNr = BS2bld(bnr).snr - 1000
                    ' Projects the frame's new start point onto the line of its original outer
                    ' edge, giving the foot point a1, b1.
                    Lot(CDbl(strMerkAussenECke(bnr).ax), CDbl(strMerkAussenECke(bnr).ay), _
                      CDbl(strMerkAussenECke(bnr).ex), _
                      CDbl(strMerkAussenECke(bnr).ey), _
                      CDbl(BS2bld(bnr).aussen.ax), CDbl(BS2bld(bnr).aussen.ay), _
                      a1, b1)
                    ' The deduction is the distance from the new start point to that foot point.
                    ' Example: start (10,5) with foot (10,2) gives 3.
                    peAbzug(iProfilNr) = AbstandAnachB(BS2bld(bnr).aussen.ax, BS2bld(bnr).aussen.ay, a1, b1)
                    ' The sign is negated when Vonrechtsoderlinks places the new start point on
                    ' side 1 of the original edge.
                    If Vonrechtsoderlinks("O", 0, strMerkAussenECke(bnr).ax, strMerkAussenECke(bnr).ay, strMerkAussenECke(bnr).ex, strMerkAussenECke(bnr).ey, _
                                            BS2bld(bnr).aussen.ax, BS2bld(bnr).aussen.ay) = 1 Then
                        peAbzug(iProfilNr) = -peAbzug(iProfilNr)
                    End If
                End If
                bnr = BS2bld(bnr).wptr
            Loop Until bnr = rgfpnr
        Next knr

        csFehlerzeile = iFehlerzeileAlt
    End Sub


End Module
