' Moves one frame segment outward by a doubling width and records the corner joints this creates
' with its neighbouring segments. MBAD_einzel reads the doubling entry, locates the segment and
' its predecessor and successor in BS0zwbld, and intersects the shifted lines with
' Verschiebungsschnitt. It rewrites the shared aufdp endpoints of all three segments, then stores
' each corner either in the BS0zkverb list (lead-frame corner) or in the BS0iverb list.
' MBAD_updateVerbindung is then called for the start side ("E") and the end side ("A"). Any failed
' intersection or reversed result ends the method with pbFehler set.
Imports Telbetra.Construction.Types
Imports Telbetra.Construction.Utility
Imports Telbetra.Construction.Gateways

Imports System.Runtime.InteropServices.Marshal


Partial Public Module erf253

#Region "Einzelaufdopplung"
    ''' <summary>
    ''' Doubles the segment at BS0aufdf(index) on the pass given by durchlauf; growing the
    ''' connection arrays also raises their counters BS0zzkverb and BS0ziverb, so callers must pass
    ''' both together.
    ''' </summary>
    Public Sub MBAD_einzel(ByRef durchlauf As Int16, ByRef index As Int16,
                         ByRef BS0zaufdf As Int16, ByRef BS0aufdf() As Int16,
                         ByRef BS0aufd() As Taufdopplung, ByRef BS0zwbld() As Tzwblendrahmen,
                         ByRef BS0ziverb As Int16, ByRef BS0iverb() As Tiverbindung,
                         ByRef BS0zzkverb As Int16, ByRef BS0zkverb() As Tzkverbindung,
                         ByRef pbFehler As Boolean)

        ' Zeiger is the doubled segment; ZeigerVorgaenger and ZeigerNachfolger are its neighbours.
        ' ZVerschnitt and WVerschnitt are the cut partners read from its zptr and wptr.
        Dim Zeiger As Int16
        Dim ZeigerVorgaenger As Int16
        Dim ZeigerNachfolger As Int16
        Dim ZVerschnitt As Int16
        Dim WVerschnitt As Int16
        Dim VbZeiger As Int16
        Dim iTemp As Int16
        Dim iCounter As Int16
        Dim big As Boolean
        Dim kleinmerk As Boolean
        ' Output buffers for Verschiebungsschnitt; only the first intersection, x(1)/y(1), is ever
        ' read.
        Dim x(3) As Single
        Dim y(3) As Single
        Dim xN(2) As Single
        Dim yN(2) As Single
        Dim tnrN(2) As Int16
        Dim tnr(2) As Int16
        ' Corner points at the predecessor (xO) and successor (xN): index 1 is taken at the
        ' -Richtung offset and index 2 at the full -dy1 offset. tnr holds the negated neighbour
        ' index.
        Dim xO(2) As Single
        Dim yO(2) As Single
        Dim tnrO(2) As Int16
        Dim dy1 As Single
        Dim Richtung As Single
        Dim steigung As Single
        ' erster and ersterAussen are working copies used to give a zero-length neighbour a
        ' direction; the ...Punnkb... points hold lead-frame corner cut lines, from start (ax/ay)
        ' to end (ex/ey).
        Dim erster As New echtkoord
        Dim ersterAussen As New echtkoord
        Dim ErsterPunnkbOne As New echtkoord
        Dim ZweiterPunnkbOne As New echtkoord
        Dim ZweiterPunnkbNull As New echtkoord

        Dim anzahl As Int16
        ' csFehlerzeile is saved here and restored on every exit path, including each error
        ' return.
        Dim fehlerzeile As Integer = csFehlerzeile

        csFehlerzeile = 6083014

        ' pbFehler is the only failure signal; changes already written to BS0zwbld before a
        ' failure are not undone.
        pbFehler = False

        '*** Merkfeldverschiebung Aufdopplung
        Zeiger = BS0aufd(BS0aufdf(index)).snr

        ' A segment whose kz character has bit 2 set is refused at once.
        If (Asc_C(BS0zwbld(Zeiger).kz) And 2) = 2 Then
            pbFehler = True
            csFehlerzeile = fehlerzeile
            Exit Sub
        End If

        '*** Verschiebungswerte ermitteln
        If durchlauf = 1 AndAlso CSaftmerk.material.IsWoodOrWoodAluminum Then
            ' dy1 is the doubling width less the coupling offset, and Richtung is the negated
            ' coupling offset. Example: breite 80 and eKoppl 20 give dy1 = 60 and Richtung = -20,
            ' so the later cuts use offsets 20 and -60. The coupling value is read from the
            ' SSHaufdi table only on pass 1 with wood or wood-aluminium; otherwise it comes from
            ' the first Falz entry of the SSKhp chain.
            dy1 = BS0aufd(BS0aufdf(index)).breite - SSHaufdi(SSHaufd(BS0aufd(BS0aufdf(index)).stdptr).iPtr).eKoppl
            Richtung = -SSHaufdi(SSHaufd(BS0aufd(BS0aufdf(index)).stdptr).iPtr).eKoppl
        Else
            dy1 = BS0aufd(BS0aufdf(index)).breite - SSKhpfakz(SSKhp(SSKhpv(BS0aufd(BS0aufdf(index)).stdptr).iPtrHP).iPtrFalzKz(1)).eKpEkoppl
            Richtung = -SSKhpfakz(SSKhp(SSKhpv(BS0aufd(BS0aufdf(index)).stdptr).iPtrHP).iPtrFalzKz(1)).eKpEkoppl
        End If

        '*** Aufgedoppelten Blendrahmentyp ermitteln
        ZeigerVorgaenger = Vorgaengerzwbld(Zeiger, 8, BS0zwbld)
        ' Both neighbours are found with the same selector value 8, so the three segments form a
        ' chain predecessor → Zeiger → successor.
        ZeigerNachfolger = Nachfolgerzwbld(Zeiger, 8, BS0zwbld)

        '*** neuen Scheitelpunkt für ZeigerVorgaenger festlegen
        erster = BS0zwbld(ZeigerVorgaenger).aufdp.Clone
        ersterAussen = BS0zwbld(ZeigerVorgaenger).aussen.Clone

        ' Ersten Punkte des Scheitelpunktes bestimmen
        If BS0zwbld(ZeigerVorgaenger).typ = "l" AndAlso (BS0zwbld(ZeigerVorgaenger).aufdp.ax = BS0zwbld(ZeigerVorgaenger).aufdp.ex And _
            BS0zwbld(ZeigerVorgaenger).aufdp.ay = BS0zwbld(ZeigerVorgaenger).aufdp.ey) Then
            ' A straight predecessor whose aufdp has start equal to end has no direction, so the
            ' intersection could not be found. Its end is pushed 100 units along the course code
            ' kurs: "1"/"5" move y by +100/-100 and "3"/"7" move x by +100/-100.
            Select Case BS0zwbld(ZeigerVorgaenger).kurs
                Case "1"c
                    erster.ey = erster.ay + 100
                    ersterAussen.ey = ersterAussen.ay + 100
                Case "5"c
                    erster.ey = erster.ay - 100
                    ersterAussen.ey = ersterAussen.ay - 100
                Case "3"c
                    erster.ex = erster.ax + 100
                    ersterAussen.ex = ersterAussen.ax + 100
                Case "7"c
                    erster.ex = erster.ax - 100
                    ersterAussen.ex = ersterAussen.ax - 100
                Case Else
                    ' For diagonal courses the slope comes from the luft line. Example: ax 10, ay
                    ' 20 and slope 0.5 under kurs "2" give end point (110, 70); under "0" or "6"
                    ' the step goes the opposite way.
                    steigung = (BS0zwbld(ZeigerVorgaenger).luft.ay - BS0zwbld(ZeigerVorgaenger).luft.ey) / (BS0zwbld(ZeigerVorgaenger).luft.ax - BS0zwbld(ZeigerVorgaenger).luft.ex)
                    Select Case BS0zwbld(ZeigerVorgaenger).kurs
                        Case "2"c, "4"c
                            erster.ex = erster.ax + 100
                            erster.ey = 100 * steigung + erster.ay
                            ersterAussen.ex = ersterAussen.ax + 100
                            ersterAussen.ey = 100 * steigung + ersterAussen.ay
                        Case "0"c, "6"c
                            erster.ex = erster.ax - 100
                            erster.ey = -100 * steigung + erster.ay
                            ersterAussen.ex = ersterAussen.ax - 100
                            ersterAussen.ey = -100 * steigung + ersterAussen.ay
                    End Select
            End Select
            ' The extended end is written back to aufdp so that the following Verschiebungsschnitt
            ' calls see a real line.
            BS0zwbld(ZeigerVorgaenger).aufdp.ex = erster.ex
            BS0zwbld(ZeigerVorgaenger).aufdp.ey = erster.ey
            ' The outer line is given the same extension only when kz bit 4 is set.
            If (Asc_C(BS0zwbld(ZeigerVorgaenger).kz) And 4) = 4 Then
                'Aussen einstellen
                BS0zwbld(ZeigerVorgaenger).aussen.ex = ersterAussen.ex
                BS0zwbld(ZeigerVorgaenger).aussen.ey = ersterAussen.ey
            End If
        End If

        '*** Verschiebungsschnitt für ZeigerVorgaenger ermitteln
        anzahl = Verschiebungsschnitt(" ", BS0zwbld(ZeigerVorgaenger).typ, BS0zwbld(ZeigerVorgaenger).kurs, BS0zwbld(ZeigerVorgaenger).aufdp, BS0zwbld(ZeigerVorgaenger).lptr, 0, BS0zwbld(Zeiger).typ, BS0zwbld(Zeiger).kurs, BS0zwbld(Zeiger).aufdp, BS0zwbld(Zeiger).lptr, -Richtung, 0, x, y, iTemp, tnr)
        ' The first cut is the predecessor against Zeiger shifted by -Richtung. Exactly one
        ' intersection is required; zero or several intersections abort. Coordinates are rounded
        ' to 3 places.
        If anzahl = 1 Then
            xO(1) = ALLG_Runden(x(1), 3)
            yO(1) = ALLG_Runden(y(1), 3)
            tnrO(1) = -ZeigerVorgaenger
        Else
            pbFehler = True
            csFehlerzeile = fehlerzeile
            Exit Sub
        End If

        ' The second cut uses the full -dy1 offset; this point becomes the new start of the
        ' doubled segment.
        anzahl = Verschiebungsschnitt(" ", BS0zwbld(ZeigerVorgaenger).typ, BS0zwbld(ZeigerVorgaenger).kurs, BS0zwbld(ZeigerVorgaenger).aufdp, BS0zwbld(ZeigerVorgaenger).lptr, 0, BS0zwbld(Zeiger).typ, BS0zwbld(Zeiger).kurs, BS0zwbld(Zeiger).aufdp, BS0zwbld(Zeiger).lptr, -dy1, 0, x, y, iTemp, tnr)
        If anzahl = 1 Then
            xO(2) = ALLG_Runden(x(1), 3)
            yO(2) = ALLG_Runden(y(1), 3)
            tnrO(2) = -ZeigerVorgaenger
        Else
            pbFehler = True
            csFehlerzeile = fehlerzeile
            Exit Sub
        End If

        '----- Bleirahmen ------------------------------------------------------
        '*** in einem 2. Schritt den Teilungstrennschnitt des anderen Rahmen zum ersten rechnen
        big = False

        '*** Ptrfeld-Zeiger suchen (bei Bleirahmenecke)
        ZVerschnitt = BS0zwbld(Zeiger).zptr

        ' Mask 12 tests bits 4 and 8 of the cut partner: bit 8 takes its outer line from BSurbld
        ' ("Teilungsverschnitt"), and bit 4 alone takes its luft line from BS0zwbld
        ' ("Fluegelverschnitt").
        If (Asc_C(BS0zwbld(ZVerschnitt).kz) And 12) > 0 Then

            big = False

            ' The first corner point is where the predecessor's aufdp meets the partner line with
            ' no offset.
            If (Asc_C(BS0zwbld(ZVerschnitt).kz) And 8) = 8 Then
                ' "Teilungsverschnitt"
                anzahl = Verschiebungsschnitt(" ", BS0zwbld(ZeigerVorgaenger).typ, BS0zwbld(ZeigerVorgaenger).kurs, BS0zwbld(ZeigerVorgaenger).aufdp, BS0zwbld(ZeigerVorgaenger).lptr, 0, BSurbld(ZVerschnitt).typ, BSurbld(ZVerschnitt).kurs, BSurbld(ZVerschnitt).aussen, BSurbld(ZVerschnitt).ptr, 0, 0, x, y, iTemp, tnr)
            Else
                ' "Fluegelverschnitt"
                anzahl = Verschiebungsschnitt(" ", BS0zwbld(ZeigerVorgaenger).typ, BS0zwbld(ZeigerVorgaenger).kurs, BS0zwbld(ZeigerVorgaenger).aufdp, BS0zwbld(ZeigerVorgaenger).lptr, 0, BS0zwbld(ZVerschnitt).typ, BS0zwbld(ZVerschnitt).kurs, BS0zwbld(ZVerschnitt).luft, BS0zwbld(ZVerschnitt).lptr, 0, 0, x, y, iTemp, tnr)
            End If

            ' A failed cut here does not abort; big simply stays False and the plain connection is
            ' used instead.
            If anzahl = 1 Then
                ErsterPunnkbOne.ax = ALLG_Runden(x(1), 3)
                ErsterPunnkbOne.ay = ALLG_Runden(y(1), 3)
                '*** zweiten Trennschnitt
                If (Asc_C(BS0zwbld(ZVerschnitt).kz) And 8) = 8 Then
                    ' "Teilungsverschnitt"
                    anzahl = Verschiebungsschnitt(" ", BSurbld(ZVerschnitt).typ, BSurbld(ZVerschnitt).kurs, BSurbld(ZVerschnitt).aussen, BSurbld(ZVerschnitt).ptr, 0, BS0zwbld(Zeiger).typ, BS0zwbld(Zeiger).kurs, BS0zwbld(Zeiger).aufdp, BS0zwbld(Zeiger).lptr, -dy1, 0, x, y, iTemp, tnr)
                Else
                    ' "Fluegelverschnitt"
                    anzahl = Verschiebungsschnitt(" ", BS0zwbld(ZVerschnitt).typ, BS0zwbld(ZVerschnitt).kurs, BS0zwbld(ZVerschnitt).luft, BS0zwbld(ZVerschnitt).lptr, 0, BS0zwbld(Zeiger).typ, BS0zwbld(Zeiger).kurs, BS0zwbld(Zeiger).aufdp, BS0zwbld(Zeiger).lptr, -dy1, 0, x, y, iTemp, tnr)
                End If

                ' The second corner point is where the partner line meets Zeiger shifted by -dy1,
                ' so ErsterPunnkbOne runs from the predecessor across the partner to the shifted
                ' segment.
                If anzahl = 1 Then
                    ErsterPunnkbOne.ex = ALLG_Runden(x(1), 3)
                    ErsterPunnkbOne.ey = ALLG_Runden(y(1), 3)

                    '*** Punktkorrektur Bleirahmen: wenn Berandungsrichtung nach dem Trennschnitt nicht umgekehrt,
                    'dann Bleirahmenecke verwenden
                    If (Asc_C(BS0zwbld(ZVerschnitt).kz) And 8) = 8 Then
                        ' big is set only when this corner line keeps the direction of the partner
                        ' line. A reversed line means the shifted segment passes beyond the
                        ' partner, and the plain joint is kept.
                        If Not Richtungumgekehrt(ErsterPunnkbOne, BSurbld(ZVerschnitt).aussen, 1) Then
                            big = True
                        End If
                    Else
                        If Not Richtungumgekehrt(ErsterPunnkbOne, BS0zwbld(ZVerschnitt).luft, 1) Then
                            big = True
                        End If

                    End If
                End If
            End If
        End If

        '*** neuen Scheitelpunkt für ZeigerNachfolger festlegen
        erster = BS0zwbld(ZeigerNachfolger).aufdp.Clone
        ersterAussen = BS0zwbld(ZeigerNachfolger).aussen.Clone

        ' Same zero-length extension as for the predecessor, applied to the successor before it is
        ' cut.
        If BS0zwbld(ZeigerNachfolger).typ = "l" AndAlso (BS0zwbld(ZeigerNachfolger).aufdp.ax = BS0zwbld(ZeigerNachfolger).aufdp.ex And _
            BS0zwbld(ZeigerNachfolger).aufdp.ay = BS0zwbld(ZeigerNachfolger).aufdp.ey) Then
            Select Case BS0zwbld(ZeigerNachfolger).kurs
                Case "1"c
                    erster.ey = erster.ay + 100
                    ersterAussen.ey = ersterAussen.ay + 100
                Case "5"c
                    erster.ey = erster.ay - 100
                    ersterAussen.ey = ersterAussen.ay - 100
                Case "3"c
                    erster.ex = erster.ax + 100
                    ersterAussen.ex = ersterAussen.ax + 100
                Case "7"c
                    erster.ex = erster.ax - 100
                    ersterAussen.ex = ersterAussen.ax - 100
                Case Else
                    steigung = (BS0zwbld(ZeigerNachfolger).luft.ay - BS0zwbld(ZeigerNachfolger).luft.ey) / (BS0zwbld(ZeigerNachfolger).luft.ax - BS0zwbld(ZeigerNachfolger).luft.ex)
                    Select Case BS0zwbld(ZeigerNachfolger).kurs
                        Case "2"c, "4"c
                            erster.ex = erster.ax + 100
                            erster.ey = 100 * steigung + erster.ay
                            ersterAussen.ex = ersterAussen.ax + 100
                            ersterAussen.ey = 100 * steigung + ersterAussen.ay
                        Case "0"c, "6"c
                            erster.ex = erster.ax - 100
                            erster.ey = -100 * steigung + erster.ay
                            ersterAussen.ex = ersterAussen.ax - 100
                            ersterAussen.ey = -100 * steigung + ersterAussen.ay
                    End Select
            End Select
            BS0zwbld(ZeigerNachfolger).aufdp.ex = erster.ex
            BS0zwbld(ZeigerNachfolger).aufdp.ey = erster.ey
            If (Asc_C(BS0zwbld(ZeigerNachfolger).kz) And 4) = 4 Then
                'Aussen einstellen
                BS0zwbld(ZeigerNachfolger).aussen.ex = ersterAussen.ex
                BS0zwbld(ZeigerNachfolger).aussen.ey = ersterAussen.ey
            End If
        End If

        '*** Verschiebungsschnitt für ZeigerNachfolger ermitteln
        anzahl = Verschiebungsschnitt(" ", BS0zwbld(Zeiger).typ, BS0zwbld(Zeiger).kurs, BS0zwbld(Zeiger).aufdp, BS0zwbld(Zeiger).lptr, -Richtung, BS0zwbld(ZeigerNachfolger).typ, BS0zwbld(ZeigerNachfolger).kurs, BS0zwbld(ZeigerNachfolger).aufdp, BS0zwbld(ZeigerNachfolger).lptr, 0, 0, x, y, iTemp, tnr)

        ' At the successor the order is swapped: Zeiger, shifted by -Richtung, is the first line
        ' and the successor is the second. Each point is again required to be unique.
        If anzahl = 1 Then
            xN(1) = ALLG_Runden(x(1), 3)
            yN(1) = ALLG_Runden(y(1), 3)
            tnrN(1) = -ZeigerNachfolger
        Else
            pbFehler = True
            csFehlerzeile = fehlerzeile
            Exit Sub
        End If

        ' The full -dy1 cut gives the new end of the doubled segment.
        anzahl = Verschiebungsschnitt(" ", BS0zwbld(Zeiger).typ, BS0zwbld(Zeiger).kurs, BS0zwbld(Zeiger).aufdp, BS0zwbld(Zeiger).lptr, -dy1, BS0zwbld(ZeigerNachfolger).typ, BS0zwbld(ZeigerNachfolger).kurs, BS0zwbld(ZeigerNachfolger).aufdp, BS0zwbld(ZeigerNachfolger).lptr, 0, 0, x, y, iTemp, tnr)

        If anzahl = 1 Then
            xN(2) = ALLG_Runden(x(1), 3)
            yN(2) = ALLG_Runden(y(1), 3)
            tnrN(2) = -ZeigerNachfolger

        Else
            pbFehler = True
            csFehlerzeile = fehlerzeile
            Exit Sub
        End If


        '*** in einem 2. Schritt den Teilungstrennschnitt des anderen Rahmen zum ersten rechnen
        kleinmerk = False

        '*** Ptrfeld-Zeiger suchen (bei Bleirahmenecke)
        WVerschnitt = BS0zwbld(Zeiger).wptr

        ' The wptr partner is handled the same way as zptr, but here Zeiger carries the -dy1
        ' offset in the first cut and the successor is the target of the second cut; the result
        ' sets kleinmerk.
        If (Asc_C(BS0zwbld(WVerschnitt).kz) And 12) > 0 Then

            kleinmerk = False

            If (Asc_C(BS0zwbld(WVerschnitt).kz) And 8) = 8 Then
                ' "Teilungsverschnitt"
                anzahl = Verschiebungsschnitt(" ", BS0zwbld(Zeiger).typ, BS0zwbld(Zeiger).kurs, BS0zwbld(Zeiger).aufdp, BS0zwbld(Zeiger).lptr, -dy1, BSurbld(WVerschnitt).typ, BSurbld(WVerschnitt).kurs, BSurbld(WVerschnitt).aussen, BSurbld(WVerschnitt).ptr, 0, 0, x, y, iTemp, tnr)
            Else
                ' "Fluegelverschnitt"
                anzahl = Verschiebungsschnitt(" ", BS0zwbld(Zeiger).typ, BS0zwbld(Zeiger).kurs, BS0zwbld(Zeiger).aufdp, BS0zwbld(Zeiger).lptr, -dy1, BS0zwbld(WVerschnitt).typ, BS0zwbld(WVerschnitt).kurs, BS0zwbld(WVerschnitt).luft, BS0zwbld(WVerschnitt).lptr, 0, 0, x, y, iTemp, tnr)
            End If

            If anzahl = 1 Then
                ZweiterPunnkbOne.ax = ALLG_Runden(x(1), 3)
                ZweiterPunnkbOne.ay = ALLG_Runden(y(1), 3)
                '*** zweiten Trennschnitt
                If (Asc_C(BS0zwbld(WVerschnitt).kz) And 8) = 8 Then
                    ' "Teilungsverschnitt"
                    anzahl = Verschiebungsschnitt(" ", BSurbld(WVerschnitt).typ, BSurbld(WVerschnitt).kurs, BSurbld(WVerschnitt).aussen, BSurbld(WVerschnitt).ptr, 0, BS0zwbld(ZeigerNachfolger).typ, BS0zwbld(ZeigerNachfolger).kurs, BS0zwbld(ZeigerNachfolger).aufdp, BS0zwbld(ZeigerNachfolger).lptr, 0, 0, x, y, iTemp, tnr)
                Else
                    ' "Fluegelverschnitt"
                    anzahl = Verschiebungsschnitt(" ", BS0zwbld(WVerschnitt).typ, BS0zwbld(WVerschnitt).kurs, BS0zwbld(WVerschnitt).luft, BS0zwbld(WVerschnitt).lptr, 0, BS0zwbld(ZeigerNachfolger).typ, BS0zwbld(ZeigerNachfolger).kurs, BS0zwbld(ZeigerNachfolger).aufdp, BS0zwbld(ZeigerNachfolger).lptr, 0, 0, x, y, iTemp, tnr)
                End If

                If anzahl = 1 Then
                    ZweiterPunnkbOne.ex = ALLG_Runden(x(1), 3)
                    ZweiterPunnkbOne.ey = ALLG_Runden(y(1), 3)

                    '*** Punktkorrektur Bleirahmen: wenn Berandungsrichtung nach dem Trennschnitt nicht umgekehrt,
                    'dann Bleirahmenecke verwenden
                    If (Asc_C(BS0zwbld(WVerschnitt).kz) And 8) = 8 Then
                        ' As at the start corner, kleinmerk is set only when the corner line does
                        ' not reverse the partner's direction.
                        If Not Richtungumgekehrt(ZweiterPunnkbOne, BSurbld(WVerschnitt).aussen, 1) Then
                            kleinmerk = True
                        End If
                    Else
                        If Not Richtungumgekehrt(ZweiterPunnkbOne, BS0zwbld(WVerschnitt).luft, 1) Then
                            kleinmerk = True
                        End If

                    End If
                End If
            End If
        End If

        '*** Berandungsgleichheit von Zeiger sicherstellen
        ZweiterPunnkbNull.ax = xO(2)
        ' The new line from xO(2) to xN(2) must run the same way as Zeiger's outer line. If the
        ' shift is so large that the two corners swap places, the direction reverses and the
        ' method fails before anything is committed.
        ZweiterPunnkbNull.ay = yO(2)
        ZweiterPunnkbNull.ex = xN(2)
        ZweiterPunnkbNull.ey = yN(2)
        If Richtungumgekehrt(ZweiterPunnkbNull, BS0zwbld(Zeiger).aussen, 1) Then
            pbFehler = True
            csFehlerzeile = fehlerzeile
            Exit Sub
        End If


        '*** updaten Zeiger (aufgedoppelter Rahmen)

        With BS0zwbld(Zeiger)
            ' aufdbr collects the applied widths, so repeated passes add up rather than replace.
            .aufdbr = .aufdbr + dy1
            .aufdp.ax = xO(2)
            .aufdp.ay = yO(2)
            .aufdp.ex = xN(2)
            .aufdp.ey = yN(2)
        End With

        ' The neighbours' shared endpoints are moved to the new corners so that the chain stays
        ' closed.
        BS0zwbld(ZeigerVorgaenger).aufdp.ex = xO(2)
        BS0zwbld(ZeigerVorgaenger).aufdp.ey = yO(2)

        BS0zwbld(ZeigerNachfolger).aufdp.ax = xN(2)
        BS0zwbld(ZeigerNachfolger).aufdp.ay = yN(2)

        ' In a lead-frame corner the plain corner points are replaced by the cut points. The
        ' predecessor then ends on the partner line and Zeiger starts on it; this is why this
        ' block must run after the assignments above.
        If big Then
            '*** Bleirahmen
            'Bleirahmenecken Punkte setzen
            Call ALLG_SetzeBit(BS0aufd(BS0aufdf(index)).kz, 1, 1)
            ' Bit 1 of the doubling's kz records which kind of start joint was made; the else
            ' branch clears it.
            BS0zwbld(ZeigerVorgaenger).aufdp.ex = ErsterPunnkbOne.ax
            BS0zwbld(ZeigerVorgaenger).aufdp.ey = ErsterPunnkbOne.ay

            BS0zwbld(Zeiger).aufdp.ax = ErsterPunnkbOne.ex
            BS0zwbld(Zeiger).aufdp.ay = ErsterPunnkbOne.ey

            ' A free slot reported by the search is reset with TypeInit and reused; a result of 0
            ' appends a slot, raises the counter and applies Initialize to the enlarged array.
            VbZeiger = SuchinType_BSzkverb(BS0zkverb, BS0zzkverb)
            If VbZeiger = 0 Then
                BS0zzkverb = BS0zzkverb + 1
                ReDim Preserve BS0zkverb(BS0zzkverb)
                Initialize(BS0zkverb)
                VbZeiger = BS0zzkverb
            Else
                TypeInit(VbZeiger, BS0zkverb)
            End If

            With BS0zkverb(VbZeiger)
                .kz = " "
                For iCounter = 1 To 2
                    .x(iCounter) = xO(iCounter)
                    .y(iCounter) = yO(iCounter)
                    .tnr(iCounter) = tnrO(iCounter)
                Next iCounter
                ' The connection stores the plain corner points (xO/tnrO) even though the segments
                ' were moved to the cut points; knr links it to the cut partner.
                .knr = ZVerschnitt
                ' The corner reference from eck(1) is copied only on pass 2 or for aluminium,
                ' plastic or alu-plus material, and only when its character code is nonzero.
                If durchlauf = 2 OrElse CSaftmerk.material.IsAluminumOrPlasticsOrAluPlus Then
                    If Asc_C(BS0aufd(BS0aufdf(index)).eck(1)) > 0 Then
                        .ptr = Asc_C(BS0aufd(BS0aufdf(index)).eck(1))
                    End If
                End If
            End With
            '*** Index-Feld updaten
            BS0aufd(BS0aufdf(index)).vbptr(1) = VbZeiger

            ' Both branches register the start joint with "E", passing the predecessor; vbptr(1)
            ' must already hold the slot.
            MBAD_updateVerbindung("E", index, Zeiger, ZeigerVorgaenger, BS0zaufdf, BS0aufdf, BS0aufd, BS0iverb, BS0zkverb, BS0zwbld)
        Else
            '*** Flügelzeichen
            '*** Verbindungen updaten
            Call ALLG_SetzeBit(BS0aufd(BS0aufdf(index)).kz, 1, 0)

            ' The plain joint goes to BS0iverb, using the same find-or-append scheme, and has no
            ' knr partner.
            VbZeiger = SuchinType_BSiverb(BS0iverb, BS0ziverb)
            If VbZeiger = 0 Then
                BS0ziverb = BS0ziverb + 1
                ReDim Preserve BS0iverb(BS0ziverb)
                Initialize(BS0iverb)
                VbZeiger = BS0ziverb
            Else
                TypeInit(VbZeiger, BS0iverb)
            End If
            With BS0iverb(VbZeiger)
                .kz = " "
                For iCounter = 1 To 2
                    .x(iCounter) = xO(iCounter)
                    .y(iCounter) = yO(iCounter)
                    .tnr(iCounter) = tnrO(iCounter)
                Next iCounter
                If durchlauf = 2 OrElse CSaftmerk.material.IsAluminumOrPlasticsOrAluPlus Then
                    If Asc_C(BS0aufd(BS0aufdf(index)).eck(1)) > 0 Then
                        .ptr = Asc_C(BS0aufd(BS0aufdf(index)).eck(1))
                    End If
                End If
            End With
            BS0aufd(BS0aufdf(index)).vbptr(1) = VbZeiger

            MBAD_updateVerbindung("E", index, Zeiger, ZeigerVorgaenger, BS0zaufdf, BS0aufdf, BS0aufd, BS0iverb, BS0zkverb, BS0zwbld)

        End If


        ' End corner: bit 128 of kz is used, eck(2) and vbptr(2) are filled, and
        ' MBAD_updateVerbindung is called with "A" and the successor.
        If kleinmerk = True Then
            '*** Bleirahmen
            'Bleirahmenecken Punkte setzen
            Call ALLG_SetzeBit(BS0aufd(BS0aufdf(index)).kz, 128, 1)

            ' The doubled segment now ends on the wptr partner line, and the successor starts
            ' where that line meets it.
            BS0zwbld(Zeiger).aufdp.ex = ZweiterPunnkbOne.ax
            BS0zwbld(Zeiger).aufdp.ey = ZweiterPunnkbOne.ay

            BS0zwbld(ZeigerNachfolger).aufdp.ax = ZweiterPunnkbOne.ex
            BS0zwbld(ZeigerNachfolger).aufdp.ay = ZweiterPunnkbOne.ey

            ' The slot is searched for again, so the start and end joints can take separate
            ' entries, each filled with the successor-side points xN/tnrN.
            VbZeiger = SuchinType_BSzkverb(BS0zkverb, BS0zzkverb)
            If VbZeiger = 0 Then
                BS0zzkverb = BS0zzkverb + 1
                ReDim Preserve BS0zkverb(BS0zzkverb)
                Initialize(BS0zkverb)
                VbZeiger = BS0zzkverb
            Else
                TypeInit(VbZeiger, BS0zkverb)
            End If

            With BS0zkverb(VbZeiger)
                .kz = " "
                For iCounter = 1 To 2
                    .x(iCounter) = xN(iCounter)
                    .y(iCounter) = yN(iCounter)
                    .tnr(iCounter) = tnrN(iCounter)
                Next iCounter
                .knr = WVerschnitt
                If durchlauf = 2 OrElse CSaftmerk.material.IsAluminumOrPlasticsOrAluPlus Then
                    If Asc_C(BS0aufd(BS0aufdf(index)).eck(2)) > 0 Then
                        .ptr = Asc_C(BS0aufd(BS0aufdf(index)).eck(2))
                    End If
                End If
            End With
            BS0aufd(BS0aufdf(index)).vbptr(2) = VbZeiger

            MBAD_updateVerbindung("A", index, Zeiger, ZeigerNachfolger, BS0zaufdf, BS0aufdf, BS0aufd, BS0iverb, BS0zkverb, BS0zwbld)

        Else
            '*** Flügelzeichen
            '*** Verbindungen updaten
            Call ALLG_SetzeBit(BS0aufd(BS0aufdf(index)).kz, 128, 0)
            ' Plain end joint in BS0iverb; it mirrors the plain start-joint branch above but uses
            ' the successor-side data.
            VbZeiger = SuchinType_BSiverb(BS0iverb, BS0ziverb)
            If VbZeiger = 0 Then
                BS0ziverb = BS0ziverb + 1
                ReDim Preserve BS0iverb(BS0ziverb)
                Initialize(BS0iverb)
                VbZeiger = BS0ziverb
            Else
                TypeInit(VbZeiger, BS0iverb)
            End If


            With BS0iverb(VbZeiger)
                .kz = " "
                For iCounter = 1 To 2
                    .x(iCounter) = xN(iCounter)
                    .y(iCounter) = yN(iCounter)
                    .tnr(iCounter) = tnrN(iCounter)
                Next iCounter
                If durchlauf = 2 OrElse CSaftmerk.material.IsAluminumOrPlasticsOrAluPlus Then
                    If Asc_C(BS0aufd(BS0aufdf(index)).eck(2)) > 0 Then
                        .ptr = Asc_C(BS0aufd(BS0aufdf(index)).eck(2))
                    End If
                End If
            End With

            BS0aufd(BS0aufdf(index)).vbptr(2) = VbZeiger

            MBAD_updateVerbindung("A", index, Zeiger, ZeigerNachfolger, BS0zaufdf, BS0aufdf, BS0aufd, BS0iverb, BS0zkverb, BS0zwbld)
        End If

        ' Normal completion restores the caller's csFehlerzeile.
        csFehlerzeile = fehlerzeile

    End Sub

#End Region


End Module
