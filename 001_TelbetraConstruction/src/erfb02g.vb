' Builds the closed outline of one coupling part as a list of sides in ptUmriss, and can then
' adjust it by the coupling widths for display. UMRI_Kopplung drives the work: UMRI_Kopplung_Daten
' reads the two connection levels, and UMRI_Kopplung_IndexInKoppfeld finds the fields they join.
' For each non-straight field, UMRI_Kopplung_AnschlussBogen supplies the side type, arc pointer
' and offset, and in the second pass UMRI_Kopplung_BogenPtr replaces that pointer. Each routine
' saves the shared csFehlerzeile, sets it to klModulID plus its own even offset, and restores it
' before returning normally.
Imports System.Math
Imports Telbetra.Construction.Text
Imports Telbetra.Construction.Types

Public Module erfb02g
    Private Const klModul As Short = 6316
    ''' <summary>
    ''' klModul times 1000; each routine adds its own offset (2 to 14) to form its error marker.
    ''' </summary>
    Private Const klModulID As Integer = 6316000

#Region "Kopplung"
    ''' <summary>
    ''' Walks level 2 from its left connection field to its right one, then walks level 1 back to
    ''' its left point. This gives one closed outline. piWas = 1 additionally applies the coupling
    ''' widths, and piDurchlauf = 2 takes arc pointers from BS2bld instead of BS0zwbld.
    ''' </summary>
    Public Sub UMRI_Kopplung(ByRef piWas As Short, ByRef piDurchlauf As Short, _
                             ByRef piIdxUeb As Short, ByRef piIdx As Short, _
                             ByRef BS0z As Tzaehler, _
                             ByRef BS0zwbld() As Tzwblendrahmen, _
                             ByRef BS0bldupd() As Trahmenupdate, _
                             ByRef BS0koppueb() As Tkopplungueberblick, _
                             ByRef BS0koppteil() As Tkopplungteil, _
                             ByRef BS0koppkoord() As Tkopplungkoordinaten, _
                             ByRef BS0koppfeld() As Tkopplungfeld, _
                             ByRef piAnz As Short, _
                             ByRef ptUmriss() As UmrissSeite)

        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = klModulID + 2

        Dim iAnfIdx, iEndIdx, iIdx As Short
        Dim iBogPtr As Short
        Dim iPnr As Short
        Dim iTeilNr As Short
        Dim peY As Single
        Dim peZugabe As Single
        Dim psTyp As String = String.Empty
        ' Only elements 1 and 2 are used, one per connection level.
        Dim ptDaten(2) As Kopplungsdaten
        Initialize(ptDaten)

        iPnr = BS0koppueb(piIdxUeb).pnr
        iTeilNr = BS0koppteil(piIdx).lfdnr

        ' The outline is rebuilt from empty, and it starts at the level-2 left point.
        piAnz = 0
        UMRI_Kopplung_Daten(piIdx, ptDaten, BS0koppteil, BS0koppkoord)
        UMRI_SeiteAufnehmen(ptDaten(2).ePx(1), ptDaten(2).ePy(1), True, "l", 0, piAnz, ptUmriss, 0, 0, True, False) ' 1.Punkt

        UMRI_Kopplung_IndexInKoppfeld(iAnfIdx, iEndIdx, 2, piIdxUeb, ptDaten, BS0koppueb, BS0koppfeld)
        ' iAnfIdx starts at 0 and the search writes it only on a match, so 0 means no field
        ' carries the level-2 left snr; the outline then keeps just its first point.
        If iAnfIdx = 0 Then
            csFehlerzeile = iFehlerzeileAlt
            Return
        End If
        iIdx = iAnfIdx
        Do
            psTyp = "l"
            iBogPtr = 0
            peZugabe = 0
            ' Fields numbered 1000 or above are not looked up in BS0zwbld and stay straight sides
            ' with no offset.
            If BS0koppfeld(iIdx).snr < 1000 Then
                If BS0zwbld(BS0koppfeld(iIdx).snr).typ <> "l" Then
                    peY = Maximum(BS0koppfeld(iIdx).koord.ay, BS0koppfeld(iIdx).koord.ey)
                    UMRI_Kopplung_AnschlussBogen(peY, psTyp, iBogPtr, peZugabe, 2, iPnr, BS0koppfeld(iIdx).snr, iTeilNr, BS0z, BS0zwbld, BS0bldupd)
                    ' In the second pass, the pointer comes from a BS2bld element whose neighbour
                    ' has the snr iPnr + 1000. If none is found, the pointer becomes 0.
                    If piDurchlauf = 2 Then
                        iBogPtr = UMRI_Kopplung_BogenPtr(BS0koppfeld(iIdx).snr, iPnr + 1000)
                    End If
                End If
            End If
            If iIdx = iEndIdx Then
                ' The negated offset is passed, so for typ "a" the sign flip in
                ' UMRI_Kopplung_AnschlussBogen cancels out here.
                UMRI_SeiteAufnehmen(ptDaten(2).ePx(2), ptDaten(2).ePy(2), False, psTyp, iBogPtr, piAnz, ptUmriss, 0, -peZugabe, True, False) ' Sprungbemassung nach rechts
                Exit Do
            Else
                UMRI_SeiteAufnehmen(BS0koppfeld(iIdx).koord.ex, BS0koppfeld(iIdx).koord.ey, False, psTyp, iBogPtr, piAnz, ptUmriss, 0, -peZugabe, True, False) ' Sprungbemassung nach rechts
                iIdx = iIdx + 1
                ' The walk stays inside this overview's field range fptr to fptr + anzf - 1 and
                ' wraps from the last field to the first.
                If iIdx > BS0koppueb(piIdxUeb).fptr + BS0koppueb(piIdxUeb).anzf - 1 Then iIdx = BS0koppueb(piIdxUeb).fptr
            End If
        Loop
        UMRI_SeiteAufnehmen(ptDaten(1).ePx(2), ptDaten(1).ePy(2), True, "l", 0, piAnz, ptUmriss, 0, 0, True, False) ' vorletzter Punkt

        UMRI_Kopplung_IndexInKoppfeld(iAnfIdx, iEndIdx, 1, piIdxUeb, ptDaten, BS0koppueb, BS0koppfeld)
        ' Starts at the level-1 right field and steps forward with wrap-around until it reaches
        ' the level-1 left field, so the outline runs from the right side back to the start.
        iIdx = iEndIdx
        Do 'Leibung in umgekehrter Richtung aufnehmen
            psTyp = "l"
            iBogPtr = 0
            peZugabe = 0
            If BS0koppfeld(iIdx).snr < 1000 Then
                If BS0zwbld(BS0koppfeld(iIdx).snr).typ <> "l" Then
                    peY = Maximum(BS0koppfeld(iIdx).koord.ay, BS0koppfeld(iIdx).koord.ey)
                    UMRI_Kopplung_AnschlussBogen(peY, psTyp, iBogPtr, peZugabe, 1, iPnr, BS0koppfeld(iIdx).snr, iTeilNr, BS0z, BS0zwbld, BS0bldupd)
                    If piDurchlauf = 2 Then
                        iBogPtr = UMRI_Kopplung_BogenPtr(BS0koppfeld(iIdx).snr, iPnr + 1000)
                    End If
                End If
            End If
            If iIdx = iAnfIdx Then
                UMRI_SeiteAufnehmen(ptDaten(1).ePx(1), ptDaten(1).ePy(1), False, psTyp, iBogPtr, piAnz, ptUmriss, 0, -peZugabe, True, False) ' Sprungbemassung nach rechts
                Exit Do
            Else
                UMRI_SeiteAufnehmen(BS0koppfeld(iIdx).koord.ex, BS0koppfeld(iIdx).koord.ey, False, psTyp, iBogPtr, piAnz, ptUmriss, 0, -peZugabe, True, False) ' Sprungbemassung nach rechts
                iIdx = iIdx + 1
                If iIdx > BS0koppueb(piIdxUeb).fptr + BS0koppueb(piIdxUeb).anzf - 1 Then iIdx = BS0koppueb(piIdxUeb).fptr
                ' Once both the next field's end point and the level-1 left point are already in
                ' the outline, it is closed and the walk stops.
                If UMRI_Kopplung_PunktVorhanden(BS0koppfeld(iIdx).koord.ex, BS0koppfeld(iIdx).koord.ey, piAnz, ptUmriss) AndAlso _
                        UMRI_Kopplung_PunktVorhanden(ptDaten(1).ePx(1), ptDaten(1).ePy(1), piAnz, ptUmriss) Then
                    'letzter Punkt der 2.Verbindungsleibung schon vorhanden
                    Exit Do
                End If
            End If
        Loop

        Dim bBreiteLaut As Boolean = False
        'Doppelpunkte der Ebene 1 müssen raus (Bogen und Gerade).
        'Kopplungsbezogene Punkte und nicht mehr benötigte Bogenmittelpunkte müssen raus.
        UMRI_ALLG_VorgKurs(bBreiteLaut, piAnz, ptUmriss)

        ' Only piWas = 1 applies the coupling widths; other values return the outline as built.
        If piWas = 1 Then
            UMRI_Kopplung_AnzeigeBerechnung(piIdxUeb, piIdx, piAnz, ptUmriss, BS0koppueb, BS0koppteil)
        End If

        csFehlerzeile = iFehlerzeileAlt

    End Sub
    ''' <summary>
    ''' Returns the side type, arc pointer and signed extra offset for a non-straight field. piLage
    ''' 1 takes part number nr1 of prstab(piPnr), any other value takes nr2.
    ''' </summary>
    Public Sub UMRI_Kopplung_AnschlussBogen(ByRef peY As Single, _
                                            ByRef psTyp As String, _
                                            ByRef piBogPtr As Short, _
                                            ByRef peZugabe As Single, _
                                            ByRef piLage As Short, _
                                            ByRef piPnr As Short, _
                                            ByRef piZwNr As Short, _
                                            ByRef piTeilNr As Short, _
                                            ByRef BS0z As Tzaehler, _
                                            ByRef BS0zwbld() As Tzwblendrahmen, _
                                            ByRef BS0bldupd() As Trahmenupdate)
        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = klModulID + 4

        Dim iTNR1 As Short
        Dim iTkz As Short
        Dim sTNR1, sTNR2 As String
        Dim BS5bld As New Datenausbldupdate

        If piLage = 1 Then 'links
            iTNR1 = prstab(piPnr).nr1
        Else      'rechts
            iTNR1 = prstab(piPnr).nr2
        End If
        piBogPtr = BS0zwbld(piZwNr).ptr

        psTyp = BS0zwbld(piZwNr).typ.ToString
        iTkz = 1
        ' The factor is decided before "i" and "k" are mapped to "a", so only a field that is
        ' already "a" gets -1.
        If psTyp = "a" Then iTkz = -1        ' wegen Zugabe durch Breitenveränderung
        If psTyp = "i" Or psTyp = "k" Then psTyp = "a"

        ' The part numbers are turned into one-character codes for the frame-change search.
        sTNR1 = Chr(piTeilNr)      ' Rahmenteil auf dem es normiert wird
        sTNR2 = Chr(iTNR1)

        BS5bld.breite = 0
        BS5bld.ptr(1) = 0
        Rahmenaenderungensuchen(BS5bld, 7, 3, -1, "L", piPnr, sTNR1, sTNR2, 0, BS0z.rahmupd, BS0bldupd, False, False) 'UMRAHMENVERÄNDERUNG
        ' Only a search result with ptr(1) = 8 sets the offset. Example: tAufd.ey = 120, peY = 100
        ' and a visible box height of 15 give 35. Otherwise the incoming value (0 from
        ' UMRI_Kopplung) is kept.
        If BS5bld.ptr(1) = 8 Then
            peZugabe = BSrollber(1).tAufd.ey - peY
            peZugabe = peZugabe + MBRO_sichtbareKastenhoehe(0)
        End If
        If gtSchalter.bLgAufdEvMitZugabe Then peZugabe = peZugabe + BS5bld.breite
        ' Example: 35 becomes -35 for typ "a" and stays 35 for all other types.
        peZugabe = iTkz * peZugabe

        csFehlerzeile = iFehlerzeileAlt

    End Sub
    ''' <summary>
    ''' Works out the total left and right coupling widths of part piIdx. It shifts the outline from
    ''' its right-side index by these widths, marking the affected sides in bPfadEinbez, and then
    ''' tidies the outline.
    ''' </summary>
    Public Sub UMRI_Kopplung_AnzeigeBerechnung(ByRef piIdxUeb As Short, ByRef piIdx As Short, ByRef piAnz As Short, ByRef ptUmriss() As UmrissSeite, ByRef BS0koppueb() As Tkopplungueberblick, ByRef BS0koppteil() As Tkopplungteil)
        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = klModulID + 6

        Dim i As Short
        Dim eKopplL, eKopplR As Single
        Dim bPfadEinbez(piAnz) As Boolean

        eKopplL = BS0koppteil(piIdx).eKoppl
        ' For the second part of the group, the first part's right width is added to the left
        ' width. This hands the first part's width on to its neighbour.
        If piIdx = BS0koppueb(piIdxUeb).tptr + 1 Then
            eKopplL = eKopplL + BS0koppteil(piIdx - 1).ekoppr
        End If
        eKopplR = BS0koppteil(piIdx).ekoppr
        ' Likewise, for the second-to-last part, the last part's left width is added to the right
        ' width.
        If piIdx = BS0koppueb(piIdxUeb).tptr + BS0koppueb(piIdxUeb).anzt - 2 Then
            eKopplR = eKopplR + BS0koppteil(piIdx + 1).eKoppl
        End If

        i = UMRI_ALLG_IndexRechteSeite(piAnz, ptUmriss, 1)
        ' A width of 0 leaves that side untouched.
        If eKopplL <> 0 Then UMRI_ALLG_LinksAusKopplung(i, bPfadEinbez, eKopplL, piAnz, ptUmriss)
        If eKopplR <> 0 Then UMRI_ALLG_RechtsAusKopplung(i, bPfadEinbez, eKopplR, piAnz, ptUmriss)
        UMRI_ALLG_Straffen(bPfadEinbez, piAnz, ptUmriss)

        csFehlerzeile = iFehlerzeileAlt

    End Sub
    ''' <summary>
    ''' Copies the connection coordinates into ptDaten. Level 1 takes the start (ax, ay) of the left
    ''' and right coordinates, and level 2 takes their end (ex, ey), each with the matching lsnr or
    ''' rsnr.
    ''' </summary>
    Public Sub UMRI_Kopplung_Daten(ByRef piIdx As Short, ByRef ptDaten() As Kopplungsdaten, ByRef BS0koppteil() As Tkopplungteil, ByRef BS0koppkoord() As Tkopplungkoordinaten)
        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = klModulID + 8

        Dim iPtr As Short

        iPtr = BS0koppteil(piIdx).kptr
        ' With no coordinate pointer, ptDaten keeps whatever the caller initialised.
        If iPtr = 0 Then
            csFehlerzeile = iFehlerzeileAlt
            Exit Sub
        End If
        'Ebene 1
        ptDaten(1).ePx(1) = BS0koppkoord(iPtr).lkoord.ax
        ptDaten(1).ePy(1) = BS0koppkoord(iPtr).lkoord.ay
        ptDaten(1).ePx(2) = BS0koppkoord(iPtr).rkoord.ax
        ptDaten(1).ePy(2) = BS0koppkoord(iPtr).rkoord.ay
        ptDaten(1).iVerbSnr(1) = BS0koppkoord(iPtr).lsnr(1)
        ptDaten(1).iVerbSnr(2) = BS0koppkoord(iPtr).rsnr(1)
        'Ebene 2
        ptDaten(2).ePx(1) = BS0koppkoord(iPtr).lkoord.ex
        ptDaten(2).ePy(1) = BS0koppkoord(iPtr).lkoord.ey
        ptDaten(2).ePx(2) = BS0koppkoord(iPtr).rkoord.ex
        ptDaten(2).ePy(2) = BS0koppkoord(iPtr).rkoord.ey
        ptDaten(2).iVerbSnr(1) = BS0koppkoord(iPtr).lsnr(2)
        ptDaten(2).iVerbSnr(2) = BS0koppkoord(iPtr).rsnr(2)

        csFehlerzeile = iFehlerzeileAlt
    End Sub
    ''' <summary>
    ''' Finds the first fields in the overview's range whose snr equals the level's left and right
    ''' connection numbers. If there is no match, the output is left unchanged.
    ''' </summary>
    Public Sub UMRI_Kopplung_IndexInKoppfeld(ByRef piIdxL As Short, ByRef piIdxR As Short, ByRef piLage As Short, _
                                             ByRef piIdxUeb As Short, ByRef ptDaten() As Kopplungsdaten, _
                                             ByRef BS0koppueb() As Tkopplungueberblick, ByRef BS0koppfeld() As Tkopplungfeld)

        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = klModulID + 10

        Dim iIdx As Short

        For iIdx = BS0koppueb(piIdxUeb).fptr To BS0koppueb(piIdxUeb).fptr + BS0koppueb(piIdxUeb).anzf - 1
            If ptDaten(piLage).iVerbSnr(1) = BS0koppfeld(iIdx).snr Then
                piIdxL = iIdx
                Exit For
            End If
        Next

        ' When both sides join the same field, the second search is skipped and both indices are
        ' equal.
        If ptDaten(piLage).iVerbSnr(1) = ptDaten(piLage).iVerbSnr(2) Then
            piIdxR = piIdxL
        Else
            For iIdx = BS0koppueb(piIdxUeb).fptr To BS0koppueb(piIdxUeb).fptr + BS0koppueb(piIdxUeb).anzf - 1
                If ptDaten(piLage).iVerbSnr(2) = BS0koppfeld(iIdx).snr Then
                    piIdxR = iIdx
                    Exit For
                End If
            Next
        End If

        csFehlerzeile = iFehlerzeileAlt
    End Sub
    ''' <summary>
    ''' Returns True if any of the first piAnz outline sides has exactly this point.
    ''' </summary>
    Public Function UMRI_Kopplung_PunktVorhanden(ByRef peX As Single, ByRef peY As Single, ByRef piAnz As Short, ByRef ptUmriss() As UmrissSeite) As Boolean

        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = klModulID + 12

        Dim iSeite As Short

        UMRI_Kopplung_PunktVorhanden = False

        For iSeite = 1 To piAnz
            ' Uses exact Single equality, so a point that differs by any rounding counts as
            ' absent.
            If ptUmriss(iSeite).ePx = peX And ptUmriss(iSeite).ePy = peY Then
                UMRI_Kopplung_PunktVorhanden = True
                Exit For
            End If
        Next

        csFehlerzeile = iFehlerzeileAlt
    End Function
    ''' <summary>
    ''' Scans every contour in BS2bldueb for elements with snr piZwNr next to an element with snr
    ''' piPnr. It stops at the second hit.
    ''' </summary>
    Public Function UMRI_Kopplung_BogenPtr(ByVal piZwNr As Short, ByVal piPnr As Short) As Short

        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = klModulID + 14

        Dim iAnzVor, iIdx, iIdxAlt, iAnz As Short
        Dim iVor, iNach As Short
        Dim iIdxVor(2) As Short

        iAnzVor = 0
        For iIdx = 1 To BS2z.bldueb
            iIdxAlt = BS2bldueb(iIdx).ptr
            iAnz = iIdxAlt
            ' If the start element has bit 1 set in its kz code, the walk starts at its successor
            ' instead.
            If (Asc_C(BS2bld(iAnz).kz) And 1) = 1 Then
                iAnz = Nachfolgerbld(iAnz, 1, BS2bld)
                iIdxAlt = iAnz
            End If
            Do
                If BS2bld(iAnz).snr = piZwNr Then
                    iVor = Vorgaengerbld(iAnz, 1, BS2bld)
                    iNach = Nachfolgerbld(iAnz, 1, BS2bld)
                    ' A hit needs piPnr on either neighbour, so the ring order of the contour does
                    ' not matter.
                    If BS2bld(iVor).snr = piPnr OrElse BS2bld(iNach).snr = piPnr Then
                        iAnzVor = iAnzVor + 1
                        iIdxVor(iAnzVor) = iAnz
                        ' Leaves both loops at once, so at most two hits are kept and iIdxVor(2)
                        ' cannot overflow.
                        If iAnzVor = 2 Then GoTo GEFUNDEN
                    End If
                End If
                iAnz = Nachfolgerbld(iAnz, 1, BS2bld)
            Loop Until iAnz = iIdxAlt
        Next

GEFUNDEN:
        UMRI_Kopplung_BogenPtr = 0
        If iAnzVor = 2 Then
            ' If the first hit has typ "a", the arc with the smaller radius is chosen; otherwise
            ' the larger one is. On equal radii the second hit wins, and no hit gives 0.
            If BS2bld(iIdxVor(1)).typ = "a" Then
                If BSbogen(BS2bld(iIdxVor(1)).ptr).radius < BSbogen(BS2bld(iIdxVor(2)).ptr).radius Then
                    UMRI_Kopplung_BogenPtr = BS2bld(iIdxVor(1)).ptr
                Else
                    UMRI_Kopplung_BogenPtr = BS2bld(iIdxVor(2)).ptr
                End If
            Else
                If BSbogen(BS2bld(iIdxVor(1)).ptr).radius > BSbogen(BS2bld(iIdxVor(2)).ptr).radius Then
                    UMRI_Kopplung_BogenPtr = BS2bld(iIdxVor(1)).ptr
                Else
                    UMRI_Kopplung_BogenPtr = BS2bld(iIdxVor(2)).ptr
                End If
            End If
        ElseIf iAnzVor = 1 Then
            UMRI_Kopplung_BogenPtr = BS2bld(iIdxVor(1)).ptr
        End If

        csFehlerzeile = iFehlerzeileAlt
    End Function

#End Region

End Module
