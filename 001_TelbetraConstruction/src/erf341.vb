' Works out, for each post coupling entry in BS0pfueb, where the left and right edge lines of its
' coupling parts meet a neighbouring frame element or connecting profile, and stores those points
' in BS0pfdat. RPQB_PFsystemauswerten runs RPQB_PFteilbestimmen once per side (lage 1, then lage
' 2) for each entry. That routine shifts the profile line and picks the neighbour numbers. For
' each part edge it then calls RPQB_PFteilkoord, which reads the neighbour geometry (through
' RPQB_PFkoordausVerb for numbers above 1000) and intersects it using RPQB_SchnittmitAnschluss.
' Side 1 fills the start fields (ax, ay) and side 2 the end fields (ex, ey) of one shared BS0pfdat
' record per part, so a record is complete only after both sides have run. Every routine saves
' csFehlerzeile, sets its own marker from klModulID and restores the saved value on each exit.
Imports Telbetra.Construction.Text
Imports Telbetra.Construction.Types

Public Module erf341
    '-------------------------------------------------------------------------
    ' Beschreibung:   Retrofit Pfostenkopplungen bei nicht orthogonalen PRS
    '-------------------------------------------------------------------------
    Private Const klModul As Short = 6116
    ''' <summary>
    ''' Base for the csFehlerzeile markers: each routine adds its own even offset, e.g. 6116000 + 6
    ''' = 6116006 while RPQB_PFteilbestimmen runs.
    ''' </summary>
    Private Const klModulID As Integer = 6116000


    ''' <summary>
    ''' Fills zkoord.ax/ay from the connection on side 1 and zkoord.ex/ey from side 2, choosing
    ''' connection end 1 or 2 from the side code of (zx, zy) against the profile line; a side whose
    ''' vbptr is 0 leaves its zkoord fields as they were.
    ''' </summary>
    Public Sub RPQB_PFkoordausVerb(ByRef pnr As Short,
                                    ByRef zx As Single,
                                    ByRef zy As Single,
                                    ByRef zkoord As echtkoord,
                                    ByRef BS0prs() As Tprs,
                                    ByRef BS0iverb() As Tiverbindung,
                                    ByRef BS0averb() As Taverbindung,
                                    ByRef BS0akverb() As Takverbindung)
        ' Ermitteln der Anschlusskoordinaten aus der Verbindung zur Ausrichtung
        ' Für das Ermitteln der Pfostenkopplungsteillage
        Dim csFehlerMerk As Integer
        ' The caller's marker is saved here and put back before returning, so the calling routine
        ' gets its own value back afterwards.
        csFehlerMerk = csFehlerzeile
        csFehlerzeile = klModulID + 2

        Dim j As Short
        Dim lage As Short

        Dim ax As Single
        Dim ay As Single
        Dim enr As Short
        Dim aLage As String

        aLage = ""

        ' The side code of (zx, zy) relative to the profile line from ax/ay to ex/ey becomes a
        ' one-character string; only "R" is tested below.
        aLage = StringTools.Chr(erfz13.Vonrechtsoderlinks("O", &H20S, BS0prs(pnr).koord.ax, BS0prs(pnr).koord.ay, BS0prs(pnr).koord.ex, BS0prs(pnr).koord.ey, zx, zy))

        ' "R" selects connection end 2; any other result selects end 1.
        enr = 1
        If aLage = "R" Then
            enr = 2
        End If

        For lage = 1 To 2
            If BS0prs(pnr).vbptr(lage) > 0 Then
                ' Side 1 reads the two low bits of hz (values 0 to 3) and side 2 reads bits 2 and
                ' 3 (values 0, 4, 8, 12), so each side carries its own connection type code.
                j = Asc_C(BS0prs(pnr).hz) And 3
                If lage = 2 Then
                    j = Asc_C(BS0prs(pnr).hz) And 12
                End If
                ' A code that matches no case (3 on side 1, 12 on side 2) leaves ax and ay at
                ' their previous values, which for side 2 are the ones found on side 1.
                Select Case j
                    Case 0 '  Isostift
                        ax = BS0iverb(BS0prs(pnr).vbptr(lage)).x(enr)
                        ay = BS0iverb(BS0prs(pnr).vbptr(lage)).y(enr)
                    Case 1, 4 'Abstandhalter nur an iverb ausrichten
                        ' With kz bit &H8 set the opposite end is taken: Math.Abs(enr - 3) turns 1
                        ' into 2 and 2 into 1.
                        If (Asc_C(BS0prs(pnr).kz) And &H8S) = &H8S Then
                            ax = BS0averb(BS0prs(pnr).vbptr(lage)).x(Math.Abs(enr - 3))
                            ay = BS0averb(BS0prs(pnr).vbptr(lage)).y(Math.Abs(enr - 3))
                        Else
                            ax = BS0averb(BS0prs(pnr).vbptr(lage)).x(enr)
                            ay = BS0averb(BS0prs(pnr).vbptr(lage)).y(enr)
                        End If
                    Case 2, 8  ' AKstift oder Henkelstift
                        If (Asc_C(BS0prs(pnr).kz) And &H8S) = &H8S Then
                            ax = BS0akverb(BS0prs(pnr).vbptr(lage)).x(Math.Abs(enr - 3))
                            ay = BS0akverb(BS0prs(pnr).vbptr(lage)).y(Math.Abs(enr - 3))
                        Else
                            ax = BS0akverb(BS0prs(pnr).vbptr(lage)).x(enr)
                            ay = BS0akverb(BS0prs(pnr).vbptr(lage)).y(enr)
                        End If
                End Select

                ' Side 1 writes the start point and side 2 the end point, so one call can fill a
                ' whole line for RPQB_SchnittmitAnschluss.
                If lage = 1 Then
                    zkoord.ax = ax
                    zkoord.ay = ay
                Else
                    zkoord.ex = ax
                    zkoord.ey = ay
                End If

            End If
        Next lage
        csFehlerzeile = csFehlerMerk
    End Sub

    ''' <summary>
    ''' For each of the BS0z.pfu overview entries, the side 1 call runs before the side 2 call.
    ''' Whichever call first meets a part allocates its BS0pfdat record; the other call writes into
    ''' the same record through kptr, and BS0z.pfd grows along the way.
    ''' </summary>
    Public Sub RPQB_PFsystemauswerten(ByRef durchlauf As Short,
                                      ByRef BS0z As Tzaehler,
                                      ByRef BS0bld() As Tblendrahmen,
                                      ByRef BS0prs() As Tprs,
                                      ByRef BS0pfueb() As Tkopplungueberblick,
                                      ByRef BS0pfteil() As Tkopplungteil,
                                      ByRef BS0pfdat() As Tkopplungkoordinaten,
                                      ByRef BS0iverb() As Tiverbindung,
                                      ByRef BS0averb() As Taverbindung,
                                      ByRef BS0akverb() As Takverbindung)
        ' Verarbeiten des Pfostenkopplungsoberblickes und der Teile
        ' Dazu Anschlüsse ermitteln (aus der Verbindung, Profilsystem)
        ' Teilekoordinaten einsetzen

        Dim csFehlerMerk As Integer
        csFehlerMerk = csFehlerzeile
        csFehlerzeile = klModulID + 4

        Dim pf As Short

        For pf = 1 To BS0z.pfu
            ' Anschluss vom vertikalen Profil
            RPQB_PFteilbestimmen(durchlauf, BS0pfueb(pf).pnr, 1, BS0z, BS0bld, BS0prs, BS0pfueb,
                                 BS0pfteil, BS0pfdat, BS0iverb, BS0averb, BS0akverb)
            ' Anschluss vom horizontalen Profil
            RPQB_PFteilbestimmen(durchlauf, BS0pfueb(pf).pnr, 2, BS0z, BS0bld, BS0prs, BS0pfueb,
                                 BS0pfteil, BS0pfdat, BS0iverb, BS0averb, BS0akverb)
        Next pf

        csFehlerzeile = csFehlerMerk

    End Sub

    ''' <summary>
    ''' Shifts the line of profile pnr by the corner offset and determines which frame element or
    ''' profile it joins on side lage (tnr, plus hz for iso connections). It then walks the coupling
    ''' parts of the matching overview entry and stores the intersection of each part's left and
    ''' right edge with that neighbour in BS0pfdat.
    ''' </summary>
    Public Sub RPQB_PFteilbestimmen(ByRef durchlauf As Short,
                                    ByRef pnr As Short,
                                    ByRef lage As Short,
                                    ByRef BS0z As Tzaehler,
                                    ByRef BS0bld() As Tblendrahmen,
                                    ByRef BS0prs() As Tprs,
                                    ByRef BS0pfueb() As Tkopplungueberblick,
                                    ByRef BS0pfteil() As Tkopplungteil,
                                    ByRef BS0pfdat() As Tkopplungkoordinaten,
                                    ByRef BS0iverb() As Tiverbindung,
                                    ByRef BS0averb() As Taverbindung,
                                    ByRef BS0akverb() As Takverbindung)
        ' Ziel:  Auswerten der Verbindung Sonderkopplung bei gedrehten PRS (230.2209 weicht ab 16)
        ' Ermitteln der Koordinaten bei nicht orthogonalen Prs und allen normalen Prs (4,8 auch bei gedrehten)

        Dim csFehlerMerk As Integer
        csFehlerMerk = csFehlerzeile
        csFehlerzeile = klModulID + 6

        Dim t As Short
        Dim i As Short

        Dim hz As String
        Dim eheck As String
        Dim vbptr As Short
        Dim tnr(2) As Short
        Dim snr As Short
        Dim zptr As Short
        Dim evptr As Short

        Dim x01 As Single
        Dim y01 As Single
        Dim xu As Single
        Dim yu As Single
        Dim ausluecke As Single

        Dim pfsonder As Boolean

        Dim schatten As echtkoord
        Dim vkoord As echtkoord

        hz = String.Empty
        eheck = String.Empty
        pfsonder = False
        schatten = New echtkoord
        vkoord = New echtkoord

        vkoord = BS0prs(pnr).koord.Clone

        ' Richtung bestimmen
        eheck = erfz22.Richtung(vkoord.ax, vkoord.ay, vkoord.ex, vkoord.ey)

        ' kz bit &H8 is tested first and wins over &H10. Bit &H8 leaves the line in place, &H10
        ' shifts it by the full width, and neither bit shifts it by half, e.g. breite 60 gives a
        ' shift of -30.
        If (Asc_C(BS0prs(pnr).kz) And &H8S) = &H8S Then
            ausluecke = 0.0!   ' Anlageprofil
        ElseIf (Asc_C(BS0prs(pnr).kz) And &H10S) = &H10S Then
            ausluecke = -BS0prs(pnr).breite ' überschlagenes Anlageprofil, VAO Dreieck!
        Else
            ausluecke = -BS0prs(pnr).breite / 2.0!  ' normaler Presschenkel
        End If


        If ausluecke <> 0.0! Then
            ' Parallelverschiebung zur Eckberücksichtigung
            erfz05.ParallelPunkt(eheck, vkoord, ausluecke, x01, y01)
            ' ParallelPunkt returned the offset vector x01, y01 for the distance along direction
            ' eheck; adding it to both ends keeps the line parallel.
            vkoord.ax = vkoord.ax + x01
            vkoord.ay = vkoord.ay + y01
            vkoord.ex = vkoord.ex + x01
            vkoord.ey = vkoord.ey + y01
        End If

        ' Same bit masks as in RPQB_PFkoordausVerb: the two low bits of hz for side 1, bits 2 and
        ' 3 for side 2.
        vbptr = BS0prs(pnr).vbptr(lage)
        If lage = 1 Then
            t = Asc_C(BS0prs(pnr).hz) And 3
        Else
            t = Asc_C(BS0prs(pnr).hz) And 12
        End If

        ' Zuordnen des Profilsystem zu den Kopplungsteilen für Anschlusskoordinaten
        For evptr = 1 To BS0z.pfu
            ' The first overview entry with this pnr supplies the part list; with no match zptr
            ' stays 0 and entry 0 is used.
            If BS0pfueb(evptr).pnr = pnr Then
                zptr = evptr
                Exit For
            End If
        Next evptr

        ' Bestimmen des Profilsystems der Elemente
        If t = 0 Then   ' normale Iso-Vollverbindung
            ' tnr receives both part numbers of the iso connection. hz takes the connection type
            ' from SSHeckvb only in the first pass for wood or wood-aluminium material, otherwise
            ' from SSKeckvb; RPQB_PFteilkoord compares it with "6" to choose inner or outer frame
            ' coordinates.
            For snr = 1 To 2
                tnr(snr) = BS0iverb(vbptr).tnr(snr)
            Next snr
            If CSaftmerk.material.IsWoodOrWoodAluminum And durchlauf = 1 Then
                hz = SSHeckvb(BS0iverb(vbptr).ptr).typ.ToString
            Else
                hz = SSKeckvb(BS0iverb(vbptr).ptr).sTyp.ToString
            End If

        ElseIf (Asc_C(BS0prs(pnr).hz) And &H40S * lage) > 0 Then ' Neue Sonderkopplung
            ' &H40 * lage tests bit &H40 for side 1 and &H80 for side 2. The matching BSsondprs
            ' entry pairs two profiles; the one that is not pnr, plus 1000, goes into both tnr,
            ' e.g. partner 17 gives 1017, which RPQB_PFteilkoord reads as a profile rather than a
            ' frame element.
            For i = 1 To BSzsondprs
                ' Only the first BSsondprs entry with this vbptr is examined; if pnr is not in its
                ' pair the search ends with tnr still at 0.
                If BSsondprs(i).vbptr = BS0prs(pnr).vbptr(lage) Then
                    For snr = 1 To 2
                        If BSsondprs(i).pnr(snr) = pnr Then
                            tnr(1) = 1000 + BSsondprs(i).pnr(3 - snr)
                            tnr(2) = tnr(1)
                            pfsonder = True
                            ' The jump skips the frame search; hz stays empty, so RPQB_PFteilkoord
                            ' uses outer coordinates for any frame neighbour.
                            GoTo suchewinkel

                        End If
                    Next snr
                    '   Meldung nicht ordentlich
                    Exit For
                End If
            Next i
        Else
            ' Bestimmen des Rahmenelementes, bei Ak-Stift oder Henkelstift
            ' an der Seite
            ' Such Nachbarn an normaler Seite
            Dim b As Short
            Dim j As Byte = 0
            Dim k As Byte = 0
            Dim ml As Byte
            Dim mr As Byte
            ' For type 2 or 8 the frame's side bits must equal 4 (kz And 6) or 16 (kz And 24); for
            ' any other type they must be 0.
            If t = 2 Or t = 8 Then
                j = 4 : k = 16
            End If
            ' The first frame element not marked "F" that uses this connection on its side 1 or
            ' side 2 with the required bits becomes both tnr; if none qualifies, tnr stays 0.
            For b = 1 To BS0z.bld
                If BS0bld(b).fz <> "F" Then
                    ml = Asc_C(BS0bld(b).kz) And 6
                    mr = Asc_C(BS0bld(b).kz) And 24
                    If (BS0bld(b).vbptr(1) = vbptr And
                        ml = j) Or
                       (BS0bld(b).vbptr(2) = vbptr And
                        mr = k) Then
                        tnr(1) = b
                        tnr(2) = b
                        Exit For
                    End If
                End If
            Next b
        End If

suchewinkel:

        ' Such Anschlag für Pfostenkopplungsteile
        Dim pk As Short

        Dim luecke As Single

        Dim anschlusstnr As Short
        Dim anschlusszwb As Short

        Dim X1 As Single   ' Koordinaten senkrechte Blendrahmen
        Dim Y1 As Single
        Dim X2 As Single
        Dim Y2 As Single

        ' luecke holds the offset of the previous part's right edge from vkoord; parts follow one
        ' another from tptr for anzt entries.
        luecke = 0.0!
        schatten = vkoord.Clone
        For pk = BS0pfueb(zptr).tptr To BS0pfueb(zptr).tptr + BS0pfueb(zptr).anzt - 1
            If pk = BS0pfueb(zptr).tptr Then
                x01 = 0.0!
            Else
                ' Each following part starts at the previous right edge minus the previous part's
                ' ekoppr and this part's eKoppl, e.g. luecke 50, ekoppr 2 and eKoppl 3 give x01 =
                ' 45.
                x01 = luecke - BS0pfteil(pk - 1).ekoppr - BS0pfteil(pk).eKoppl
            End If
            xu = 0.0! : yu = 0.0!
            If x01 <> 0.0! Then erfz05.ParallelPunkt(eheck, vkoord, x01, xu, yu)
            schatten.ax = vkoord.ax + xu
            schatten.ay = vkoord.ay + yu
            schatten.ex = vkoord.ex + xu
            schatten.ey = vkoord.ey + yu

            ' Left edge. X1, Y1 and anschlusstnr are not reset per part, so when no intersection
            ' is found they keep the values of the previous part.
            RPQB_PFteilkoord(pfsonder, pnr, schatten, lage, tnr, hz, X1, Y1, anschlusstnr, BS0bld, BS0prs, BS0iverb, BS0averb, BS0akverb)

            ' The right edge lies breite further out, e.g. x01 45 and breite 40 give 85, which is
            ' also the luecke used by the next part.
            luecke = x01 + BS0pfteil(pk).breite
            erfz05.ParallelPunkt(eheck, vkoord, luecke, xu, yu)
            schatten.ax = vkoord.ax + xu
            schatten.ay = vkoord.ay + yu
            schatten.ex = vkoord.ex + xu
            schatten.ey = vkoord.ey + yu
            RPQB_PFteilkoord(pfsonder, pnr, schatten, lage, tnr, hz, X2, Y2, anschlusszwb, BS0bld, BS0prs, BS0iverb, BS0averb, BS0akverb)

            ' The record index is kept in kptr so the call for the other side writes into the same
            ' BS0pfdat record; BS0z.pfd counts the records in use.
            If BS0pfteil(pk).kptr = 0 Then  ' Ansatz für Koordinatenplatz merken
                BS0z.pfd += 1
                ReDim Preserve BS0pfdat(BS0z.pfd)
                Utility.Initialize(BS0pfdat)
                BS0pfteil(pk).kptr = BS0z.pfd
            End If
            ' Side 1 sets the start points and side 2 the end points of the left and right edge
            ' lines.
            If lage = 1 Then
                BS0pfdat(BS0pfteil(pk).kptr).lkoord.ax = X1
                BS0pfdat(BS0pfteil(pk).kptr).lkoord.ay = Y1
                BS0pfdat(BS0pfteil(pk).kptr).rkoord.ax = X2
                BS0pfdat(BS0pfteil(pk).kptr).rkoord.ay = Y2
            Else
                BS0pfdat(BS0pfteil(pk).kptr).lkoord.ex = X1
                BS0pfdat(BS0pfteil(pk).kptr).lkoord.ey = Y1
                BS0pfdat(BS0pfteil(pk).kptr).rkoord.ex = X2
                BS0pfdat(BS0pfteil(pk).kptr).rkoord.ey = Y2
            End If

            ' Neighbour numbers found for the left and right edge, kept per side.
            BS0pfdat(BS0pfteil(pk).kptr).lsnr(lage) = anschlusstnr
            BS0pfdat(BS0pfteil(pk).kptr).rsnr(lage) = anschlusszwb

        Next pk
        csFehlerzeile = csFehlerMerk
    End Sub

    ''' <summary>
    ''' Finds where line koord meets neighbour tnr(1) or tnr(2) directly and, if neither hits, their
    ''' further neighbours; on success xs, ys and snr receive the point and neighbour number.
    ''' Numbers above 1000 are a profile number plus 1000 whose line comes from its connections;
    ''' other numbers index BS0bld.
    ''' </summary>
    Public Sub RPQB_PFteilkoord(ByRef pfsonder As Boolean,
                                ByRef pnr As Short,
                                ByRef koord As echtkoord,
                                ByRef lage As Short,
                                ByRef tnr() As Short,
                                ByRef evtyp As String,
                                ByRef xs As Single,
                                ByRef ys As Single,
                                ByRef snr As Short,
                                ByRef BS0bld() As Tblendrahmen,
                                ByRef BS0prs() As Tprs,
                                ByRef BS0iverb() As Tiverbindung,
                                ByRef BS0averb() As Taverbindung,
                                ByRef BS0akverb() As Takverbindung)
        ' Rückgabe: Anschlusskoordinaten und Anschlusssprofilnummer
        ' Parameter:    pnr     Profilnummer des horizontalen Profil im Kopplungstoberblick
        '               lage    Anschluss welcher Seite 1 = iverb.tnr(1) und iverb.Koord(1)=optisch links
        '               koord   Koordinaten des Profil von der Ecke zur Mitte
        '               tnr(1)  Teilenummer linke Seite, tnr(2) rechte Seite des Profils (Verbindungsspitzen!)
        '               evtyp   Unterscheidung Aussenkoordinaten, Innenkoordinaten des Bld für Nachbarbestimmung
        '                       6: Innenkoordinate vom Nachbarn 4: Außenkoordinate Nachbar
        '               xs,ys   Anschlusskoordinaten
        '               snr     gefunden Profilsystemnummer

        Dim csFehlerMerk As Integer
        csFehlerMerk = csFehlerzeile
        csFehlerzeile = klModulID + 8

        Dim s As Short
        Dim zptr As Short
        Dim zbreite As Single

        Dim nb(2) As Short
        Dim nnr As Short
        Dim j As Short
        Dim mptr As Short   ' Teile Nummern in nb, nnr
        Dim vptr As Short
        Dim testok As Boolean
        Dim ehp As Short
        Dim zwertvor As String

        ' Blendrahmen x,y Koordinaten von der Profilecke Blendrahmen
        Dim Lx As Single   ' Koordinaten
        Dim Ly As Single   ' senkrechtes Profil des Rahmens, nicht systemanbindung
        Dim Rx As Single
        Dim Ry As Single

        Dim X1(2), Y1(2) As Single
        Dim SNRfund(2) As Short

        ' Koordinaten für den Anschluss
        Dim koordn As echtkoord

        Dim ztyp As String = String.Empty

        koordn = New echtkoord

        ' Lx, Ly is the profile end opposite to the side (ex/ey for side 1, ax/ay for side 2) and
        ' serves as the side test point for connections; Rx, Ry is the other end, against which
        ' neighbour hits are ranked.
        If lage = 1 Then
            Lx = BS0prs(pnr).koord.ex
            Ly = BS0prs(pnr).koord.ey
            Rx = BS0prs(pnr).koord.ax
            Ry = BS0prs(pnr).koord.ay
        Else
            Lx = BS0prs(pnr).koord.ax
            Ly = BS0prs(pnr).koord.ay
            Rx = BS0prs(pnr).koord.ex
            Ry = BS0prs(pnr).koord.ey
        End If
        ' Zwecks externe Schnitte für äußere Verbindungsschenkel
        ' nur Bld-Rahmen bestimmen, wenn nicht Verbindungsart Isotype
        If tnr(1) < 1000 And
               tnr(2) < 1000 Then
            ' Frame neighbour: side 1 takes tnr(2) and side 2 takes tnr(1). With evtyp "6" the
            ' further neighbour comes from erfz06.Nachfolgerbld, otherwise from wptr, and j counts
            ' it only if it is positive.
            nnr = tnr(1)
            If lage = 1 Then
                nnr = tnr(2)
            End If
            If evtyp = "6" Then  ' Wenn Aussenkoordinate vorliegt, Innenkoord
                ' des Nachbarn nehmen. sonst Aussenkoordinate versehentlich
                ' Bloß 2.Nachbar bauen
                nb(1) = erfz06.Nachfolgerbld(nnr, 1, BS0bld)
            Else
                nb(1) = BS0bld(nnr).wptr
            End If
            If nb(1) > 0 Then j = 1
        ElseIf tnr(1) > 1000 Or
                tnr(2) > 1000 Then
            ' Profile neighbour: only the first tnr above 1000 is used. For each of its two
            ' connections whose hz bits are 0 and whose vbptr is set, the iverb part on the side
            ' of Lx, Ly is added to nb, so j ends at 0, 1 or 2.
            For s = 1 To 2
                If tnr(s) > 1000 Then
                    mptr = tnr(s) - 1000
                    zwertvor = StringTools.Chr(erfz13.Vonrechtsoderlinks("O", &H20S, BS0prs(mptr).koord.ax, BS0prs(mptr).koord.ay, BS0prs(mptr).koord.ex, BS0prs(mptr).koord.ey, Lx, Ly))
                    ehp = 1
                    If zwertvor = "R" Then
                        ehp = 2
                    End If
                    ' Verbindungselemente finden
                    If (Asc_C(BS0prs(mptr).hz) And &H3S) = 0 And
                            BS0prs(mptr).vbptr(1) > 0 Then
                        j += 1   ' Bei keine isokveb links
                        nb(j) = BS0iverb(BS0prs(mptr).vbptr(1)).tnr(ehp)
                    End If
                    If (Asc_C(BS0prs(mptr).hz) And &HCS) = 0 And
                            BS0prs(mptr).vbptr(2) > 0 Then
                        j += 1   ' Bei keine oben auch prüfen
                        nb(j) = BS0iverb(BS0prs(mptr).vbptr(2)).tnr(ehp)
                    End If
                    Exit For
                End If
            Next s
        End If

        ' Direct search. testok starts as pfsonder; outer frame coordinates set it True, so
        ' RPQB_SchnittmitAnschluss then skips its range check. Inner coordinates pass the frame
        ' width as zbreite for the arc radius.
        For s = 1 To 2
            testok = pfsonder
            If tnr(s) > 1000 Then
                mptr = CShort(tnr(s)) - 1000
                RPQB_PFkoordausVerb(mptr, Lx, Ly, koordn, BS0prs, BS0iverb, BS0averb, BS0akverb)
                ztyp = "l"
            Else
                ztyp = BS0bld(tnr(s)).typ.ToString
                zptr = BS0bld(tnr(s)).ptr

                If evtyp = "6" Then
                    koordn = BS0bld(tnr(s)).innen.Clone
                    zbreite = BS0bld(tnr(s)).breite
                Else
                    koordn = BS0bld(tnr(s)).aussen.Clone
                    zbreite = 0.0!
                    testok = True
                End If
            End If
            ' Schnitt Blendrahmen Element oder
            If RPQB_SchnittmitAnschluss(testok, lage, koordn, zptr, ztyp, zbreite, koord, xs, ys) Then
                ' The first direct hit wins: snr is set and the marker restored before the early
                ' exit.
                snr = tnr(s)
                csFehlerzeile = csFehlerMerk
                Exit Sub
            End If
        Next s

        '  Suche nach optischen  Nachbarn
        ' 2 Anschlussverbindungen
        Dim i As Short
        Dim az As Short

        ' 1. Durchlauf  zählen der Anschlüsse
        az = 0
        ' Neighbour search with the same rules as the direct search, but it collects up to j hits
        ' instead of stopping at the first.
        For i = 1 To j
            testok = pfsonder
            If nb(i) > 1000 Then
                vptr = CShort(nb(i)) - 1000
                RPQB_PFkoordausVerb(vptr, Lx, Ly, koordn, BS0prs, BS0iverb, BS0averb, BS0akverb)
                ztyp = "l"
            Else
                ztyp = BS0bld(nb(i)).typ.ToString
                zptr = BS0bld(nb(i)).ptr

                If evtyp = "6" Then
                    koordn = BS0bld(nb(i)).innen.Clone
                    zbreite = BS0bld(nb(i)).breite
                Else
                    koordn = BS0bld(nb(i)).aussen.Clone
                    zbreite = 0.0!
                    testok = True
                End If
            End If

            If (RPQB_SchnittmitAnschluss(testok, lage, koordn, zptr, ztyp, zbreite, koord, xs, ys)) Then
                az += 1  ' Nachbar ist orthogonaler BELRD-Rahmen oder Verbindung)
                X1(az) = xs
                Y1(az) = ys
                SNRfund(az) = nb(i)
            End If

        Next i

        ' Suche Koordinatenpunkt mit geringsten Abstand zum Pfosten
        ' Without any hit (az 0) xs, ys and snr keep what the caller passed in, as after a missed
        ' direct search.
        If az = 1 Then
            xs = X1(1)
            ys = Y1(1)
            snr = SNRfund(1)
        ElseIf AbstandAnachB(X1(1), Y1(1), Rx, Ry) < AbstandAnachB(X1(2), Y1(2), Rx, Ry) Then
            ' Bei der Abstandermittelung noch abfragen Koordinaten vorhanden
            xs = X1(1)
            ys = Y1(1)
            snr = SNRfund(1)
        ElseIf az = 2 Then
            xs = X1(2)
            ys = Y1(2)
            snr = SNRfund(2)
        End If


        csFehlerzeile = csFehlerMerk
    End Sub

    ''' <summary>
    ''' Intersects line vkoord with neighbour zkoord and returns True only when an accepted point
    ''' was written to xs, ys; otherwise xs and ys are unchanged. Type "l" is a straight line; any
    ''' other ztyp is treated as an arc taken from BSbogen(zptr).
    ''' </summary>
    Public Function RPQB_SchnittmitAnschluss(ByRef pfsonder As Boolean,
                                             ByRef lage As Short,
                                             ByRef zkoord As echtkoord,
                                             ByRef zptr As Short,
                                             ByRef ztyp As String,
                                             ByRef zbreite As Single,
                                             ByRef vkoord As echtkoord,
                                             ByRef xs As Single,
                                             ByRef ys As Single) As Boolean

        Dim csFehlerMerk As Integer
        csFehlerMerk = csFehlerzeile
        csFehlerzeile = klModulID + 10

        'Rückgabe Anschlussposition, wird ausgerichtet zu vkoord=Nachbar- Verbindungsprofilkoordinaten
        ' parameter:   zkoord = Koordinate Blendrahmen
        '              ztyp   = pb, belr, abgerundet(a, k), bogen (b)
        '              vkoord = Koordinate Anschluss-Verbindungsprofil zur Mitte (Pfostenkopplung: Nachbar)
        '              xs,ys  Schnittpunkt ermittelt


        Dim ax, ay As Single
        Dim ex, ey As Single
        Dim radius As Single
        Dim Xm, Ym As Single
        Dim m As Short

        Dim ok As Boolean

        Dim o, p As String   ' Hexpaar bpkz

        o = String.Empty
        p = String.Empty
        ok = False

        If ztyp = "l" Then
            ' Teile Koordinaten linear
            m = erfz13.Schnittlinielinie(vkoord.ax, vkoord.ay, vkoord.ex, vkoord.ey,
                                         zkoord.ax, zkoord.ay, zkoord.ex, zkoord.ey, ax, ay)
            ' Only the result m = 1 of Schnittlinielinie is accepted. The point must then lie
            ' within the neighbour's extent: in y when zkoord has equal x ends, otherwise in x.
            If m = 1 Then
                ' Anschlusskoordinaten gefunden bei Überprüfung mit der Verbindungsposition
                If zkoord.ax = zkoord.ex Then
                    ' And binds tighter than Or, so pfsonder True accepts the point without any
                    ' range check.
                    If pfsonder Or erfz22.Minimum(zkoord.ay, zkoord.ey) <= ay And ay <= erfz22.Maximum(zkoord.ay, zkoord.ey) Then
                        xs = ax
                        ys = ay
                        ok = True
                    End If
                ElseIf pfsonder Or erfz22.Minimum(zkoord.ax, zkoord.ex) <= ax And ax <= erfz22.Maximum(zkoord.ax, zkoord.ex) Then
                    xs = ax
                    ys = ay
                    ok = True
                End If
            End If
        Else
            Xm = BSbogen(zptr).mpx
            Ym = BSbogen(zptr).mpy
            ' Hier zu Beginn keine Rücksichtnahme von Überhöhung (da Schnittstellen des Blendrahmens
            ' beim Einlesen bereinigt)
            If ztyp = "a" Then ' abgerundet
                ' Type "a" widens the radius by zbreite and the other types narrow it, e.g. radius
                ' 500 and zbreite 60 give 560 or 440.
                radius = BSbogen(zptr).radius + zbreite ' + Fortluft des Profiles auf innerer Schnittlinie
            Else
                radius = BSbogen(zptr).radius - zbreite
            End If
            m = erfz13.Schnittkreislinie(vkoord.ax, vkoord.ay, vkoord.ex, vkoord.ey,
                                             Xm, Ym, radius,
                                             ax, ay, ex, ey)
            Select Case m
                Case 1
                    ' A single intersection counts only if PunktinBogen places it on the arc
                    ' between zkoord's ends.
                    If erfz22.PunktinBogen("O", ztyp, Xm, Ym, zkoord.ax, zkoord.ay, zkoord.ex, zkoord.ey, ax, ay) Then
                        xs = ax
                        ys = ay
                        ok = True
                    End If
                Case 2
                    ' o and p flag whether intersection 1 and intersection 2 lie on the arc; "k"
                    ' skips the test and is treated as if both do.
                    o = "0"
                    p = "0"
                    ' Teste, welcher Schnittpunkt innerhalb des Bogens liegt
                    If ztyp <> "k" Then 'Kreisbogen keine Prüfung notwendig
                        If erfz22.PunktinBogen("O", ztyp, Xm, Ym, zkoord.ax, zkoord.ay, zkoord.ex, zkoord.ey, ax, ay) Then
                            o = "1"  ' Punkt1, Schnittpunkt 1
                        End If
                        If erfz22.PunktinBogen("O", ztyp, Xm, Ym, zkoord.ax, zkoord.ay, zkoord.ex, zkoord.ey, ex, ey) Then
                            p = "1"  ' Punkt 2 Schnittpunkt 2
                        End If
                    End If
                    ' Anschluss Koordinaten finden
                    If ztyp = "k" Or o & p = "11" Then ' Wenn Kreisbogen 2 Anschlusskoordinaten
                        ok = True ' Es wird davon ausgegangen, es sind 2 Schnittpunkte
                        xs = ax
                        ys = ay
                        ' bestimmen   Typ, Lage und finde das äußere Kreuz
                        If vkoord.ax = vkoord.ex Then ' horizontal
                            ' With both points valid the outer one is chosen. When vkoord has
                            ' equal x ends the y values decide, otherwise the x values. Side 1
                            ' with "a", or side 2 with another type, takes the larger value; the
                            ' other combinations take the smaller.
                            If (lage = 1 And ztyp = "a") Or (lage = 2 And ztyp <> "a") Then
                                ' Verbindung bis zur größerten senkrechten x Koordinate links
                                ' Ermitteln vom linken Schnittpunkt
                                If ey > ay Then
                                    xs = ex
                                    ys = ey
                                End If
                            ElseIf (lage = 1 And ztyp <> "a") Or (lage = 2 And ztyp = "a") Then
                                If ey < ay Then
                                    xs = ex
                                    ys = ey
                                End If
                            End If
                        Else
                            If (lage = 1 And ztyp = "a") Or (lage = 2 And ztyp <> "a") Then
                                If ex > ax Then
                                    xs = ex
                                    ys = ey
                                End If
                            ElseIf (lage = 1 And ztyp <> "a") Or (lage = 2 And ztyp = "a") Then
                                If ex < ax Then
                                    xs = ex
                                    ys = ey
                                End If
                            End If
                        End If

                    ElseIf o & p = "10" Then
                        ' When exactly one point lies on the arc, that point is taken; with
                        ' neither point, or with m 0, ok stays False.
                        xs = ax
                        ys = ay
                        ok = True
                    ElseIf o & p = "01" Then
                        xs = ex
                        ys = ey
                        ok = True
                    End If
            End Select
        End If

        ' The result is True only when one of the branches above wrote xs and ys.
        RPQB_SchnittmitAnschluss = ok
        csFehlerzeile = csFehlerMerk
    End Function

End Module
