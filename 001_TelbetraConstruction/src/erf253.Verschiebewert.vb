Imports Telbetra.Construction.Types

Partial Public Module erf253

    ''' <summary>
    ''' Copies the groove and rebate set of position pyLage into a window-sill record and returns
    ''' that record's index. An existing slot is reused, otherwise the array grows by one.
    ''' </summary>
    Function GRD_FbWerte(ByRef pyLage As Byte) As Short

        Dim zFehler As Integer = csFehlerzeile
        ' csFehlerzeile holds the marker of the running routine. The caller's value is kept in
        ' zFehler and put back before every return.
        csFehlerzeile = 6083076

        'zur Fensterbank mit dem Index pyLage werden die Nut- und Falzwerte uebernommen

        ' Fensterbanksaetze, ganz oder geteilt, analog zur Laibung behandeln

        Dim i As Short

        Dim pz As Short

        ' A zero from the search means no slot to reuse. The array then grows by one and the new
        ' last index is used.
        pz = SuchinType_BSfbank()
        If pz = 0 Then
            BSzfbank = BSzfbank + 1
            ReDim Preserve BSfbank(BSzfbank)
            Utility.Initialize(BSfbank)
            pz = BSzfbank
        Else
            ' A reused slot gets a fresh record, so no values from its earlier use remain.
            BSfbank(pz) = New Tfensterbankwerte
        End If

        ' Entries are 1-based. A count of zero skips the loop and leaves iAnzNF at 0.
        For i = 1 To gtVarAllg.iAnzNF(pyLage)
            BSfbank(pz).tNutFalz(i) = gtVarAllg.tNF(pyLage, i).Clone()
        Next

        BSfbank(pz).iAnzNF = gtVarAllg.iAnzNF(pyLage)

        GRD_FbWerte = pz

        csFehlerzeile = zFehler

    End Function

    ''' <summary>
    ''' Returns the outer frame element of side piZwNr that borders post piPnr and is chosen by
    ''' distance to the coupling line's midpoint. Returns 0 unless two such elements are found.
    ''' </summary>
    Function MBEV_AluAussenKopplungslinien_Rahmenseite(ByVal piLage As Short, ByVal piZwNr As Short, ByVal piPnr As Short, ByVal piIdx As Short, ByRef BS0z As Tzaehler, ByRef BS0bldueb() As Tbldueberblick, ByRef BS0bld() As Tblendrahmen, ByRef BS0koppkoord() As Tkopplungkoordinaten) As Short

        Dim retVal As Short

        Dim zFehler As Integer = csFehlerzeile
        csFehlerzeile = 6083080
        ' Prüfen, ob symmetrischer Alurahmen,
        ' bei kurze Kadertiefe stehen Koppl.linien gegeneinander,
        ' nächsten Pfosten suchen (Zwischenpfosten nicht berücksichtigen)
        Dim q As Short
        Dim k As Short
        Dim pz As Short
        Dim pvz As Short
        Dim pnz As Short
        Dim r As Short
        Dim iRsw As Short
        ' Index 0 of pa, pze and pzea is unused; r counts hits 1 and 2.
        Dim pa(2) As Short
        Dim pze(2) As Single
        Dim pzea(2) As Single
        Dim pi As Single
        Dim pj As Single

        retVal = 0 'kein Rahmenelement gefunden
        r = 0
        For q = 1 To BS0z.bldueb
            iRsw = BS0bldueb(q).ptr
            k = iRsw
            ' When the low bit of kz is set, the walk starts and stops at the successor instead of
            ' the overview entry.
            If (Asc_C(BS0bld(k).kz) And 1) = 1 Then
                pz = 1
                k = Nachfolgerbld(k, pz, BS0bld)
                iRsw = k
            End If
            ' Walks the ring of elements until it is back at iRsw, so each element is visited once
            ' per overview entry.
            Do
                If BS0bld(k).snr = piZwNr Then
                    pz = 1
                    pvz = Vorgaengerbld(k, pz, BS0bld)
                    pz = 1
                    pnz = Nachfolgerbld(k, pz, BS0bld)
                    ' An element counts only if its predecessor or successor belongs to post
                    ' piPnr.
                    If BS0bld(pvz).snr = piPnr OrElse BS0bld(pnz).snr = piPnr Then
                        r = r + 1
                        pa(r) = k
                        ' Exit For leaves both loops on the second hit, so later matches are
                        ' ignored and the overview order decides which two are kept.
                        If r = 2 Then Exit For
                    End If
                End If
                pz = 1
                k = Nachfolgerbld(k, pz, BS0bld)
            Loop Until k = iRsw
        Next q

        If r = 2 Then
            If piLage = 1 Then
                ' piLage 1 uses the end points of both coupling lines, any other value the start
                ' points. For example, ex 100 and 140 give pi 120.
                pi = (BS0koppkoord(piIdx).lkoord.ex + BS0koppkoord(piIdx).rkoord.ex) / 2
                pj = (BS0koppkoord(piIdx).lkoord.ey + BS0koppkoord(piIdx).rkoord.ey) / 2
            Else
                pi = (BS0koppkoord(piIdx).lkoord.ax + BS0koppkoord(piIdx).rkoord.ax) / 2
                pj = (BS0koppkoord(piIdx).lkoord.ay + BS0koppkoord(piIdx).rkoord.ay) / 2
            End If
            ' Arcs take centre and radius from BSbogen through the element's ptr.
            If BS0bld(pa(1)).typ = "l" Then
                ' reine Gerade
                For q = 1 To 2
                    Lot(BS0bld(pa(q)).aussen.ax, BS0bld(pa(q)).aussen.ay, BS0bld(pa(q)).aussen.ex, BS0bld(pa(q)).aussen.ey, pi, pj, pze(q), pzea(q))
                Next
            Else

                For q = 1 To 2
                    LotBogen(BS0bld(pa(q)).typ, _
                              BS0bld(pa(q)).aussen.ax, BS0bld(pa(q)).aussen.ay, _
                              BS0bld(pa(q)).aussen.ex, BS0bld(pa(q)).aussen.ey, _
                              BSbogen(BS0bld(pa(q)).ptr).mpx, BSbogen(BS0bld(pa(q)).ptr).mpy, BSbogen(BS0bld(pa(q)).ptr).radius, 0, _
                              pi, pj, pze(q), pzea(q), _
                              False, 0, 0)
                Next
            End If
            ' The element whose outer edge lies farther from the midpoint is returned. On equal
            ' distance pa(2) wins.
            If AbstandAnachB(pi, pj, pze(1), pzea(1)) > AbstandAnachB(pi, pj, pze(2), pzea(2)) Then
                retVal = pa(1)
            Else
                retVal = pa(2)
            End If
        End If

        csFehlerzeile = zFehler

        Return retVal

    End Function

    ''' <summary>
    ''' Returns the signed distance of a screw between a frame side and post piPnr, measured along
    ''' the post axis. Returns 0 when no matching element is found.
    ''' </summary>
    Function MBEV_Laenge_Verschiebewert(ByVal psKurs As String, ByVal piLageAE As Short, ByVal piZwNr As Short, ByVal piPnr As Short, ByRef BS0z As Tzaehler, ByRef BS0zwbld() As Tzwblendrahmen, ByRef BS0bldueb() As Tbldueberblick, ByRef BS0bld() As Tblendrahmen, ByRef BS0prs() As Tprs) As Single

        Dim retVal As Single

        Dim zFehler As Integer = csFehlerzeile
        csFehlerzeile = 6083082

        'zu einer Schraube zwischen Blendrahmenseite einer Zarge bzw. Winkelverstärkung
        'und Pfosten wird die Entfernung ermittelt
        'Hat der Pfosten einen seitlichen Versatz zur Zwischenrahmenaxenachse
        'ist zur Entf. der Versatz zu addieren bzw. zu subtrahieren
        'piLageAE  1) ä.B. wie Schrauben im Pfosten 2) ä.B wie Schrauben im Flügel
        '    V                                                                                            i
        '    o                 of              1                 oe           2    i   < Abstand Blendrahmenaxe
        '    r    (Pfosten)    3   (Pfosten)   4  (Pfosten)   5  (Pfosten)     6    ?   < Abstand achse
        '    o                                                                   a
        '    f    f           Nut        n     Nut     e       f        n         ?
        '   -...................................................................

        Dim q As Short
        Dim pu As Short
        Dim obf As Short
        Dim pv As Short
        Dim pw As Short
        Dim sw As String
        Dim sDreh As String
        Dim sKurse As String
        Dim k As Short
        Dim pi As Single
        Dim pj As Single
        Dim postypeingabe As Boolean
        Dim o As Single
        Dim Richtung As Short

        sDreh = String.Empty
        sw = String.Empty
        sKurse = String.Empty

        sDreh = BS0zwbld(piZwNr).kurs

        If piLageAE = 1 Then
            postypeingabe = True
            sw = "A"
        Else
            postypeingabe = False
            sw = "E"
        End If

        ' The letter is A for piLageAE 1, else E, followed by the side's kurs. For example, kurs
        ' "2" with piLageAE 1 gives "A2".
        sw = sw & sDreh

        ' An E key with kurs d uses the same row as an A key with kurs (d+4) mod 8. Combinations
        ' not listed leave sKurse empty, so no element matches and 0 is returned.
        Select Case sw
            Case "A1", "E5"
                Select Case psKurs
                    Case "2"
                        sKurse = "6"
                    Case "3"
                        sKurse = "7"
                    Case "4"
                        sKurse = "0"
                End Select

            Case "E1", "A5"
                Select Case psKurs
                    Case "2"
                        sKurse = "2"
                    Case "3"
                        sKurse = "3"
                    Case "4"
                        sKurse = "4"
                End Select

            Case "A2", "E6"
                Select Case psKurs
                    Case "1"
                        sKurse = "1"
                    Case "2"
                        ' A two-character entry such as "26" accepts element kurs "2" or "6",
                        ' because the match below uses InStr.
                        sKurse = "26"
                    Case "3"
                        sKurse = "7"
                    Case "4"
                        sKurse = "0"
                End Select

            Case "E2", "A6"
                Select Case psKurs
                    Case "1"
                        sKurse = "5"
                    Case "2"
                        sKurse = "26"
                    Case "3"
                        sKurse = "3"
                    Case "4"
                        sKurse = "4"
                End Select

            Case "A3", "E7"
                Select Case psKurs
                    Case "1"
                        sKurse = "1"
                    Case "2"
                        sKurse = "2"
                    Case "4"
                        sKurse = "0"
                End Select

            Case "E3", "A7"
                Select Case psKurs
                    Case "1"
                        sKurse = "5"
                    Case "2"
                        sKurse = "6"
                    Case "4"
                        sKurse = "4"
                End Select

            Case "A4", "E0"
                Select Case psKurs
                    Case "1"
                        sKurse = "1"
                    Case "2"
                        sKurse = "2"
                    Case "3"
                        sKurse = "3"
                    Case "4"
                        sKurse = "40"
                End Select

            Case "E4", "A0"
                Select Case psKurs
                    Case "1"
                        sKurse = "5"
                    Case "2"
                        sKurse = "6"
                    Case "3"
                        sKurse = "7"
                    Case "4"
                        sKurse = "40"
                End Select

        End Select

        ' Sucht den Eintrag Buendig(Zwi < Pf) bzw. Versgesetzt(Zwi > Pf)
        ' der Pfostennummer, bzw. links Pfosten+1000, aus dem Tbldueberblick
        ' zu nächsten Pfosten der Winkelverstärkung ( bzw. alternativ Blendrahmen )
        ' und wenn die Schraube auf 1 oder 26 steht
        ' als bündig oder zurückgesetzt klassifiziert. dazu obf .ptr der übersprungenen
        ' Schraubenposition vorgelegt.

        pu = (piPnr + 1000)

        ' Only elements whose snr is the post number plus 1000 are searched, not the post number
        ' itself.
        For q = 1 To BS0z.bldueb
            obf = (BS0bldueb(q).ptr)
            pv = obf
            If (Asc_C(BS0bld(pv).kz) And 1) = 1 Then
                'WinkelVerstaerkungLinks
                k = 1
                pv = Nachfolgerbld(pv, k, BS0bld)
                obf = pv
            End If
            Do

                'BS0bld(pv).snr Pfostennummer mit Versatz
                If BS0bld(pv).snr = pu AndAlso InStr(sKurse, BS0bld(pv).kurs) > 0 Then

                    ' For A the successor, for E the predecessor must belong to side piZwNr.
                    If postypeingabe = True Then
                        k = 1
                        pw = Nachfolgerbld(pv, k, BS0bld)
                    Else
                        k = 1
                        pw = Vorgaengerbld(pv, k, BS0bld)
                    End If

                    If BS0bld(pw).snr = piZwNr Then

                        ' Drops a perpendicular from the outer start point of pv onto the post
                        ' axis. The distance to its foot becomes the offset.
                        Lot(BS0prs(piPnr).koord.ax, BS0prs(piPnr).koord.ay, BS0prs(piPnr).koord.ex, BS0prs(piPnr).koord.ey, BS0bld(pv).aussen.ax, BS0bld(pv).aussen.ay, pi, pj)
                        Richtung = Vonrechtsoderlinks("O", 0, BS0prs(piPnr).koord.ax, BS0prs(piPnr).koord.ay, BS0prs(piPnr).koord.ex, BS0prs(piPnr).koord.ey, BS0bld(pv).aussen.ax, BS0bld(pv).aussen.ay)
                        o = AbstandAnachB(BS0bld(pv).aussen.ax, BS0bld(pv).aussen.ay, pi, pj)
                        ' A result of -1 from the side test makes the offset negative.
                        If Richtung = -1 Then
                            o = -o
                        End If
                        retVal = o

                        ' GoTo leaves both loops; M_Ende still restores the marker.
                        GoTo M_Ende ' weil aus do schleife

                    End If


                End If

                k = 1
                pv = Nachfolgerbld(pv, k, BS0bld)
            Loop Until pv = obf

        Next q

M_Ende:

        csFehlerzeile = zFehler

        Return retVal

    End Function

    ''' <summary>
    ''' Returns the coupling offset, signed by which side of the post axis the frame side lies on.
    ''' The left branch reads the coupling part after tptr, so tptr+1 must exist in BS0koppteil.
    ''' </summary>
    Function MBEV_Laenge_VerschiebewertAchse(ByVal piLageAE As Short, ByVal piIdxUeb As Short, ByVal piZwNr As Short, ByVal piPnr As Short, ByRef BS0zwbld() As Tzwblendrahmen, ByRef BS0prs() As Tprs, ByRef BS0koppueb() As Tkopplungueberblick, ByVal BS0koppteil() As Tkopplungteil) As Single

        Dim retVal As Single

        'zu einer Schraube zwischen Blendrahmenseite einer Zarge bzw. Winkelverstärkung
        'und Pfosten wird die Entfernung ermittelt
        'Hat der Pfosten einen seitlichen Versatz zur Zwischenrahmenaxenachse
        'ist zur Entf. der Versatz zu addieren bzw. zu subtrahieren
        'piLageAE  1) ä.B. wie Schrauben im Pfosten 2) ä.B wie Schrauben im Flügel
        '    V                                                                                            i
        '    o                 of              1                 oe           2    i   < Abstand Blendrahmenaxe
        '    r    (Pfosten)    3   (Pfosten)   4  (Pfosten)   5  (Pfosten)     6    ?   < Abstand achse
        '    o                                                                   a
        '    f    f           Nut        n     Nut     e       f        n         ?
        '   -...................................................................

        Dim zFehler As Integer = csFehlerzeile
        csFehlerzeile = 6083084

        Dim pi As Single
        Dim pj As Single

        ' piLageAE 1 tests the end point of the side's outer line, any other value its start
        ' point.
        If piLageAE = 1 Then
            pi = BS0zwbld(piZwNr).aussen.ex
            pj = BS0zwbld(piZwNr).aussen.ey
        Else
            pi = BS0zwbld(piZwNr).aussen.ax
            pj = BS0zwbld(piZwNr).aussen.ay
        End If

        ' Feststellen ob Pfosten rechts oder links von der Zwischenblendrahmenaxe liegt
        If Vonrechtsoderlinks("O", 0, BS0prs(piPnr).koord.ax, BS0prs(piPnr).koord.ay, BS0prs(piPnr).koord.ex, BS0prs(piPnr).koord.ey, pi, pj) = -1 Then
            ' Kopplungsseite objektmässig rechts von Rahmenseite
            retVal = BS0koppteil(BS0koppueb(piIdxUeb).tptr).ekoppr
        Else
            ' Kopplungsseite objektmässig links von Rahmenseite, wegen Vonrechtsoderlinks = -1
            ' muss jetzt der Verschiebewert verkehrtes vorzeichen erhalten (deshalb braucht keine
            ' neue Lotdistanz jetzt ermittelt werden )
            retVal = -BS0koppteil(BS0koppueb(piIdxUeb).tptr + 1).eKoppl
        End If

        csFehlerzeile = zFehler

        Return retVal

    End Function

End Module
