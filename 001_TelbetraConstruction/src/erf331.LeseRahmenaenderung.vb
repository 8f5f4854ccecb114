Imports Telbetra.Construction.Text

Partial Public Module erf331

    ''' <summary>
    ''' Gibt den Verbindungssatz vptr frei, so dass REV_tabindex_2 ihn wieder vergeben kann:
    ''' piVerbTeil (Blendrahmen-kz And 6 am Anfang, And 24 am Ende) wählt die Tabelle wie dort
    ''' (0 Außenverbindung, 4/16 Außenkopfverbindung, 6/24 Zwischenverbindung).
    ''' </summary>
    Public Sub REV_bldaufheben(ByVal vptr As Short, ByVal piVerbTeil As Integer, _
                               ByRef BS0averb() As Types.Taverbindung, _
                               ByRef BS0akverb() As Types.Takverbindung, _
                               ByRef BS0zverb() As Types.Tzverbindung)
        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6110040

        If vptr > 0 Then
            Select Case piVerbTeil
                Case 0
                    If vptr <= UBound(BS0averb) Then BS0averb(vptr).kz = "F"c
                Case 4, 16
                    If vptr <= UBound(BS0akverb) Then BS0akverb(vptr).kz = "F"c
                Case 6, 24
                    If vptr <= UBound(BS0zverb) Then BS0zverb(vptr).kz = "F"c
            End Select
        End If

        csFehlerzeile = iFehlerzeileAlt
    End Sub

    ''' <summary>
    ''' True, wenn der Punkt pdX/pdY auf der Seite ptKoord liegt: bei einer Linie ("l") innerhalb
    ''' der Strecke, bei einem Bogen (Mittelpunkt aus BSbogen(piPtr)) innerhalb der Bogengrenzen.
    ''' </summary>
    Public Function REV_inBldseite(ByVal psTyp As String, ByVal piPtr As Short, ByVal ptKoord As Types.echtkoord, _
                                   ByVal pdX As Double, ByVal pdY As Double) As Boolean
        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6110042

        If psTyp = "l" OrElse piPtr <= 0 Then
            REV_inBldseite = PunktinStrecke(ptKoord.ax, ptKoord.ay, ptKoord.ex, ptKoord.ey, pdX, pdY, False, 0.01)
        Else
            REV_inBldseite = PunktinBogen("O", psTyp, BSbogen(piPtr).mpx, BSbogen(piPtr).mpy, _
                                          ptKoord.ax, ptKoord.ay, ptKoord.ex, ptKoord.ey, pdX, pdY)
        End If

        csFehlerzeile = iFehlerzeileAlt
    End Function

    ''' <summary>
    ''' Übernimmt die gespeicherte Rahmenänderung (BS0bldupd) des Blendrahmenteils piBnr:
    ''' eine geänderte Breite (chbyte Bit 1) setzt pbGeaendert; mit "V" in psLage auch die am
    ''' Anfang ("A", chbyte Bit 8, vptr(3)) oder Ende ("E", Bit 16, vptr(4)) gewählte
    ''' Eckverbindung. pbAlu: im Alu-/Kunststofflauf gilt die Breite nur, wenn sie angegeben ist.
    ''' </summary>
    Public Sub REV_leseRahmenaenderung(ByVal pbAlu As Boolean, ByVal psLage As String, ByVal piBnr As Short, _
                                       ByRef pbGeaendert As Boolean, _
                                       ByRef BS0bld() As Types.Tblendrahmen, _
                                       ByRef BS0iverb() As Types.Tiverbindung, _
                                       ByRef BS0averb() As Types.Taverbindung, _
                                       ByRef BS0akverb() As Types.Takverbindung, _
                                       ByRef BS0zverb() As Types.Tzverbindung, _
                                       ByRef BS0zrahmupd As Short, _
                                       ByRef BS0bldupd() As Types.Trahmenupdate)
        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6110044

        pbGeaendert = False

        Dim iSnr As Short = BS0bld(piBnr).snr
        ' Wie REV_UebernahmeRahmenaenderungen: Pfostenteile mit Kurs 1 bis 4 suchen unter snr+1000.
        If iSnr > 1000 AndAlso InStr("1234", BS0bld(piBnr).kurs.ToString) > 0 Then iSnr = CShort(iSnr + 1000)
        Dim iIdx As Short = Rahmenaenderungvorhanden(7, "B", iSnr, BS0bld(piBnr).anfecke.ToString, BS0bld(piBnr).endecke.ToString, BS0zrahmupd, BS0bldupd)
        If iIdx = 0 Then
            csFehlerzeile = iFehlerzeileAlt
            Exit Sub
        End If

        Dim iCh As Integer = Asc_C(BS0bldupd(iIdx).chbyte)
        If (iCh And 1) > 0 AndAlso BS0bldupd(iIdx).breite > 0 Then
            If BS0bld(piBnr).breite <> BS0bldupd(iIdx).breite Then
                BS0bld(piBnr).breite = BS0bldupd(iIdx).breite
                pbGeaendert = True
            End If
        ElseIf Not pbAlu AndAlso BS0bldupd(iIdx).vbreite > 0 AndAlso BS0bld(piBnr).breite <> BS0bldupd(iIdx).vbreite Then
            BS0bld(piBnr).breite = BS0bldupd(iIdx).vbreite
            pbGeaendert = True
        End If

        If InStr(psLage, "V") > 0 Then
            Dim iEnde As Short = 1
            Dim iBit As Integer = 8
            Dim iVerbTeil As Integer = Asc_C(BS0bld(piBnr).kz) And 6
            If Left(psLage, 1) = "E" Then
                iEnde = 2
                iBit = 16
                iVerbTeil = Asc_C(BS0bld(piBnr).kz) And 24
            End If
            Dim iEckVb As Short = BS0bldupd(iIdx).vptr(iEnde + 2)
            Dim iVptr As Short = BS0bld(piBnr).vbptr(iEnde)
            If (iCh And iBit) > 0 AndAlso iEckVb > 0 AndAlso iVptr > 0 Then
                Select Case iVerbTeil
                    Case 0
                        BS0averb(iVptr).ptr = iEckVb
                    Case 4, 16
                        BS0akverb(iVptr).ptr = iEckVb
                    Case 6, 24
                        BS0zverb(iVptr).ptr = iEckVb
                End Select
                pbGeaendert = True
            End If
        End If

        csFehlerzeile = iFehlerzeileAlt
    End Sub

End Module
