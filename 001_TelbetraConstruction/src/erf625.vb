' Builds glazing bars for a glass field: candidate lines are placed (evenly spaced vertical or
' horizontal bars, or one given bar), intersected with the field's sides and with bars already
' stored, and the sorted cut points are split into segments that become entries of the shared bar
' table HSspr. SPR_B_KombinationGlas and SPR_B_SetzeEinzelGlas drive the flow; the first runs
' vertical and horizontal generation in a flag-chosen order, the second stores one bar and then
' cuts it against each matching stored bar. Cut points travel in a schnitteglas array whose
' entries 1 and 2 hold the line's ends or its side cuts, with further entries for cuts with bars.
' Each routine saves the global csFehlerzeile, sets its own code and restores the saved value
' before it returns. Short results are error codes where 0 means success.
Option Strict Off
Option Explicit On

Imports Telbetra.Construction.Text
Imports Telbetra.Construction.Types
Imports Telbetra.Construction.Utility

''' <summary>
''' The routines keep no state of their own; they share the global tables HSspr, HSsprfeldseite,
''' BSsprfeld, BSsprfeldseite, BSspr and BSbogen and the csFehlerzeile marker.
''' </summary>
Public Module erf625
    ' Bits von kz (KzBit1 bis KzBit8) und vom zweiten Kennzeichen jz (Kz2Bit2).
    Private Const KzBit1 As Short = 1
    Private Const KzBit2 As Short = 2
    Private Const KzBit3 As Short = 4
    Private Const KzBit4 As Short = 8
    Private Const KzBit5 As Short = 16
    Private Const KzBit6 As Short = 32
    ''' <summary>
    ''' KzBit8 (128) is written only on horizontal bars by SPR_B_AufnehmenGlas.
    ''' </summary>
    Private Const KzBit8 As Short = 128
    ''' <summary>
    ''' Tested on the second flag jz; when set, per-bar offsets enter the spacing of vertical and
    ''' horizontal bars.
    ''' </summary>
    Private Const Kz2Bit2 As Short = 2
    Private Const klModul As Short = 6174I
    ''' <summary>
    ''' The csFehlerzeile codes set below lie in this range, e.g. 6174002 for SPR_B_AufnehmenGlas.
    ''' </summary>
    Private Const klModulID As Integer = 6174000I ' Oberer und unterer Wert für Fehlerausgaben in dieser Datei (* 1000)

    ''' <summary>
    ''' Turns anzschn sorted cut points into anzschn-1 HSspr entries, one per consecutive pair; 4
    ''' points give segments 1-2, 2-3 and 3-4, and fewer than 2 points store nothing. index is 1 for
    ''' vertical and 2 for horizontal input and picks width, variant and flag bit. altglas &gt; 0
    ''' makes the first segment overwrite that entry; neuspr returns the entry allocated last, or 0
    ''' if none was allocated.
    ''' </summary>
    Public Sub SPR_B_AufnehmenGlas(ByRef index As Short, ByRef feldnr As Short, ByRef eingabe As SprossenEingabe, ByRef ptSchnitteGlas() As schnitteglas, ByRef anzschn As Short, ByRef koord As neukoord, ByRef altglas As Short, ByRef neuspr As Short)
        'Aufnehmen der übergebenen Schnittpunkte in die Glasliste.
        Dim csFehlerMerk As Integer = csFehlerzeile : csFehlerzeile = 6174002

        Dim lauf, lauf1, lauf3, glas, zgptr, zeiger, homwert, index_HP, index_HS, index_Feldseite, ausschnt, artf As Short
        ' korsprtf and innerhalbseite are only ever set to True inside the loop, so once set for
        ' one segment they stay set for the remaining segments.
        Dim korsprtf, korsprtb, einzelfeldseite, innerhalbseite, verkehrt, senkrecht, fallend As Boolean
        Dim bogenmpx, bogenmpy, bogenradius As Single

        ' A field with a single side changes how a bar lying inside one side gets its arc type
        ' further down.
        If SPR_feldseitenanz(feldnr) = 1 Then einzelfeldseite = True
        zgptr = 0 : neuspr = 0
        'Boxkennzeichen:
        If (Asc_C(BSsprfeld(feldnr).kz) And 4) = 4 Then
            homwert = 32S
        Else
            homwert = 0S
        End If

        For lauf = 1 To anzschn - 1
            zgptr = zgptr + 1
            ' Only the first segment may reuse altglas; each further segment gets a fresh entry
            ' from SPR_B_gtSprossenpointer, called with -1.
            If zgptr = 1 And altglas > 0 Then
                glas = altglas
            Else
                zeiger = -1S
                glas = SPR_B_gtSprossenpointer(zeiger)
                neuspr = glas
            End If
            ' The bar keeps the field's uf value; the cut routines compare its first five
            ' characters to pick bars of the same field.
            HSspr(glas).feldnr = BSsprfeld(feldnr).uf

            'Sprosse dem Deckenrahmen zugeordnet
            HSspr(glas).kz = StringTools.Chr(0)
            ' index doubles as the bit mask: 1 tests KzBit1 and 2 tests KzBit2 of the input flags.
            If (Asc_C(eingabe.kz) And index) = index Then Call ALLG_SetzeBit(HSspr(glas).kz, KzBit1, 1S)
            If eingabe.typeingabe <> 500 Then Call ALLG_SetzeBit(HSspr(glas).kz, KzBit2, 1S)
            ' For a box field this writes value 32, the bit that SPR_B_SchnittGlasSprosse and
            ' SPR_B_SetzeEinzelGlas compare with the field's own box value.
            Call ALLG_SetzeBit(HSspr(glas).kz, homwert, 1S)
            'Gondelgruppennr nur für die Kurz eingefügt
            If index = 2 Then Call ALLG_SetzeBit(HSspr(glas).kz, KzBit8, 1S)

            HSspr(glas).typ = koord.typ
            HSspr(glas).ptrben = CSaftmerk.uniint
            ' Segment lauf runs from cut point lauf to cut point lauf+1, so the array must hold
            ' anzschn entries counted from index 1.
            HSspr(glas).seite.ax = ptSchnitteGlas(lauf).seite.xs
            HSspr(glas).seite.ay = ptSchnitteGlas(lauf).seite.ys
            HSspr(glas).seite.ex = ptSchnitteGlas(lauf + 1S).seite.xs
            HSspr(glas).seite.ey = ptSchnitteGlas(lauf + 1S).seite.ys

            ' The input width is the default; a variant replaces it only when its type is "2".
            HSspr(glas).breite = eingabe.breite(index)
            If eingabe.variante(index) > 0 Then
                If CSaftmerk.material.IsWood Then
                    'Sprossenstegbreite muss nur bei Flügel_unten oder _oben !!! -Sprossen überschrieben werden
                    If CStr(SSHsprvar(eingabe.variante(index)).typ) = "2" Then
                        HSspr(glas).breite = SSHsprvar(eingabe.variante(index)).stegbreite
                    End If
                ElseIf CSaftmerk.material.IsAluminumOrPlasticsOrAluPlus Then
                    'Sprossenstegbreite muss nur bei Flügel_unten oder _oben !!! -Sprossen überschrieben werden
                    If CStr(SSKsprvar(eingabe.variante(index)).sTyp) = "2" Then
                        ' For aluminium or plastics the width comes from the manufacturing
                        ' parameters reached through the variant's third standard pointer; a
                        ' pointer of 0 keeps the input width.
                        If SSKsprvar(eingabe.variante(index)).iStdPtr(3) > 0 Then
                            'PVC-Herstellparameter ermitteln
                            index_HP = SSKhpv(SSKsprvar(eingabe.variante(index)).iStdPtr(3)).iPtrHP
                            HSspr(glas).breite = SSKhp(index_HP).eBreite
                        End If
                    End If
                End If
            End If

            'Bogen auf Sprosse 
            If CStr(koord.typ) <> "l" Then
                bogenmpx = koord.mpx : bogenmpy = koord.mpy : bogenradius = koord.radius : zeiger = 0
                lauf3 = BOG_zeigerholen(zeiger)
                BSbogen(lauf3).mpx = bogenmpx
                BSbogen(lauf3).mpy = bogenmpy
                BSbogen(lauf3).radius = bogenradius
                HSspr(glas).ptrbogen = lauf3
            End If

            ' Connections come from the cut points: a field-side cut carries the side's urseite, a
            ' bar cut 5000 plus the bar number.
            HSspr(glas).verbindung(1S) = ptSchnitteGlas(lauf).seite.vb
            HSspr(glas).verbindung(2S) = ptSchnitteGlas(lauf + 1S).seite.vb
            ' Direction is taken only when the ends differ; mod 4 folds it to 1..4, e.g. 6 gives 2
            ' and 8 gives 0, which is stored as 4. This kurs is replaced after the ends are
            ' normalised below.
            If HSspr(glas).seite.ax <> HSspr(glas).seite.ex Or HSspr(glas).seite.ay <> HSspr(glas).seite.ey Then
                ausschnt = Richtung(HSspr(glas).seite.ax, HSspr(glas).seite.ay, HSspr(glas).seite.ex, HSspr(glas).seite.ey, 0.0)
            End If
            artf = ausschnt Mod 4S : If artf = 0S Then artf = 4S
            HSspr(glas).kurs = CChar(CStr(CInt(artf)))

            ' für spätere Festlegung des Sprossentyps
            verkehrt = (HSspr(glas).seite.ax - HSspr(glas).seite.ex >= 0.1)
            senkrecht = Math.Abs(HSspr(glas).seite.ax - HSspr(glas).seite.ex) < 0.1
            fallend = 0.1 < HSspr(glas).seite.ay - HSspr(glas).seite.ey

            ' VB binds And tighter than Or, so this reads verkehrt Or (senkrecht And fallend); the
            ' connections are swapped with the ends so each stays attached to its point.
            If verkehrt Or senkrecht And fallend Then
                Swap(HSspr(glas).seite.ax, HSspr(glas).seite.ex)
                Swap(HSspr(glas).seite.ay, HSspr(glas).seite.ey)
                Swap(HSspr(glas).verbindung(1S), HSspr(glas).verbindung(2S))
            End If
            'Beachtung der schrägen Linien
            ausschnt = Richtung(HSspr(glas).seite.ax, HSspr(glas).seite.ay, HSspr(glas).seite.ex, HSspr(glas).seite.ey, 0.0).GetDiagonal
            HSspr(glas).kurs = CChar(CStr(CInt(ausschnt)))

            ' korsprtb marks steep segments: vertical ones, or those with |dy/dx| > 2, e.g. dx 10
            ' and dy 25 gives 2.5.
            If Math.Abs(HSspr(glas).seite.ax - HSspr(glas).seite.ex) < 0.1 Then
                korsprtb = True
            Else
                korsprtb = Math.Abs(((HSspr(glas).seite.ay - HSspr(glas).seite.ey) / (HSspr(glas).seite.ax - HSspr(glas).seite.ex))) > 2.0F
            End If
            ' Fehlende Sprossentypen berichtigen
            If Not CStr(koord.typ) = "l" And korsprtb AndAlso (Not (koord.urrichtung = 4S) And ausschnt = 4S Or koord.urrichtung = 4S And Not (ausschnt = 4S)) Then
                If CStr(HSspr(glas).typ) = "i" Then
                    HSspr(glas).typ = "a"c
                ElseIf CStr(HSspr(glas).typ) = "a" Then
                    HSspr(glas).typ = "i"c
                End If
            End If

            'Ecksprosse
            If CStr(HSspr(glas).typ) <> "l" Then
                ' Walks the field's side ring via wptr from fptr until it returns, looking for a
                ' straight side that is ecke1 followed by ecke2 or ecke2 followed by ecke1; the
                ' chain must lead back to fptr for the loop to end.
                If eingabe.ezlage.ecke1 > 0 AndAlso eingabe.ezlage.ecke2 > 0 Then
                    'Ecke an Sprossengrenze / Verbindungsreihe
                    index_HS = BSsprfeld(feldnr).fptr
                    lauf1 = index_HS
                    Do
                        If CStr(BSsprfeldseite(lauf1).typ) = "l" Then
                            If lauf1 = eingabe.ezlage.ecke1 AndAlso BSsprfeldseite(lauf1).wptr = eingabe.ezlage.ecke2 Then
                                korsprtf = True
                                index_Feldseite = lauf1
                                Exit Do
                            ElseIf lauf1 = eingabe.ezlage.ecke2 AndAlso BSsprfeldseite(lauf1).wptr = eingabe.ezlage.ecke1 Then
                                korsprtf = True
                                index_Feldseite = lauf1
                                Exit Do
                            End If
                        End If
                        lauf1 = BSsprfeldseite(lauf1).wptr
                    Loop While Not lauf1 = index_HS
                End If

                ' The bar lies within one side when both input side numbers name the same straight
                ' side and both segment ends share the same connection.
                If eingabe.ezlage.seite1 > 0 AndAlso eingabe.ezlage.seite1 = eingabe.ezlage.seite2 AndAlso
                    HSspr(glas).verbindung(1S) = HSspr(glas).verbindung(2S) AndAlso
                    CStr(BSsprfeldseite(eingabe.ezlage.seite1).typ) = "l" Then
                    'Sprosse innerhalb einer Seite
                    innerhalbseite = True
                End If

                If innerhalbseite AndAlso eingabe.ezlage.seite1 > 0 AndAlso eingabe.ezlage.seite1 = eingabe.ezlage.seite2 AndAlso HSspr(glas).verbindung(1S) = HSspr(glas).verbindung(2S) Then
                    'Ecke innerhalb einer Seite
                    If einzelfeldseite Then
                        If CStr(eingabe.ezlage.stich) = "L" Then
                            HSspr(glas).typ = "i"c
                        Else
                            HSspr(glas).typ = "a"c
                        End If
                    Else
                        If BSsprfeldseite(eingabe.ezlage.seite1).kurs = HSspr(glas).kurs Then
                            HSspr(glas).typ = "a"c
                        Else
                            HSspr(glas).typ = "i"c
                        End If
                    End If
                ElseIf korsprtf Then
                    'Ecke an Sprossengrenze / Verbindungsreihe
                    If BSsprfeldseite(index_Feldseite).kurs = HSspr(glas).kurs Then
                        HSspr(glas).typ = "a"c
                    Else
                        If Richtungumgekehrt(BSsprfeldseite(index_Feldseite).tLicht, HSspr(glas).seite, 1.0) Then
                            HSspr(glas).typ = "i"c
                        Else
                            HSspr(glas).typ = "a"c
                        End If
                    End If
                Else
                    ' Otherwise the side of the chord on which the arc centre lies decides:
                    ' Vonrechtsoderlinks returning -1 gives 'a', any other value 'i'. ptrbogen is
                    ' valid here because every non-straight segment got an arc record above.
                    If Vonrechtsoderlinks("O", 0S, HSspr(glas).seite.ax, HSspr(glas).seite.ay, HSspr(glas).seite.ex, HSspr(glas).seite.ey, BSbogen(HSspr(glas).ptrbogen).mpx, BSbogen(HSspr(glas).ptrbogen).mpy) = -1S Then
                        HSspr(glas).typ = "a"c
                    Else
                        HSspr(glas).typ = "i"c
                    End If
                End If
            End If
        Next
        csFehlerzeile = csFehlerMerk
    End Sub

    ''' <summary>
    ''' Reads one field side: type and course as strings, its start, and its end taken from the
    ''' start of the next side (wptr). Arc data are written only when the side has an arc pointer
    ''' (ptr &gt; 0); otherwise peMpx, peMpy and peRadius keep what the caller passed in.
    ''' </summary>
    Public Sub SPR_B_holeglasfeldwerte(ByRef piFeldNr As Short,
                                       ByRef psTyp As String, ByRef psKurs As String, ByRef peAX1 As Single,
                                       ByRef peAY1 As Single, ByRef peEX1 As Single, ByRef peEY1 As Single, ByRef peMpx As Single,
                                       ByRef peMpy As Single, ByRef peRadius As Single)
        '****************************************************************
        'Beschreibung:  Holt der Feldseitewerte
        '               Übernahme von Grobgliederung
        '               Setzen des Kurses
        '****************************************************************
        Dim csFehlerMerk As Integer = csFehlerzeile : csFehlerzeile = 6174004
        Dim lPtr As Short

        psTyp = HSsprfeldseite(piFeldNr).typ.ToString
        psKurs = HSsprfeldseite(piFeldNr).kurs.ToString
        peAX1 = HSsprfeldseite(piFeldNr).ax
        peAY1 = HSsprfeldseite(piFeldNr).ay
        ' A side stores only its start point, so the ring links must be in place for the end to be
        ' found.
        lPtr = HSsprfeldseite(piFeldNr).wptr
        peEX1 = HSsprfeldseite(lPtr).ax
        peEY1 = HSsprfeldseite(lPtr).ay

        If HSsprfeldseite(piFeldNr).ptr > 0 Then
            peMpx = BSbogen(HSsprfeldseite(piFeldNr).ptr).mpx
            peMpy = BSbogen(HSsprfeldseite(piFeldNr).ptr).mpy
            peRadius = BSbogen(HSsprfeldseite(piFeldNr).ptr).radius
        End If
        csFehlerzeile = csFehlerMerk
    End Sub 'holeglasfeldwerte

    ''' <summary>
    ''' Same for a stored bar: ends from seite, arc data only when ptrbogen &gt; 0, else the
    ''' caller's values remain.
    ''' </summary>
    Public Sub SPR_B_holeglassprossenwerte(ByRef piIdx As Short, ByRef peX1 As Single, ByRef peY1 As Single, ByRef peX2 As Single,
                                           ByRef peY2 As Single, ByRef peMpx As Single, ByRef peMpy As Single, ByRef peRadius As Single)
        '****************************************************************
        'Beschreibung:  Holt die Sprossenwerte
        '               (Anfangs- und Endpunkt, Bogen)
        '****************************************************************
        Dim csFehlerMerk As Integer = csFehlerzeile : csFehlerzeile = 6174006

        peX1 = HSspr(piIdx).seite.ax
        peY1 = HSspr(piIdx).seite.ay
        peX2 = HSspr(piIdx).seite.ex
        peY2 = HSspr(piIdx).seite.ey

        If HSspr(piIdx).ptrbogen > 0 Then
            peMpx = BSbogen(HSspr(piIdx).ptrbogen).mpx
            peMpy = BSbogen(HSspr(piIdx).ptrbogen).mpy
            peRadius = BSbogen(HSspr(piIdx).ptrbogen).radius
        End If
        csFehlerzeile = csFehlerMerk
    End Sub 'holeglassprossenwerte

    ''' <summary>
    ''' Runs the vertical and horizontal generation requested in glastl (Short values read as
    ''' Booleans, nonzero means run) and returns the first nonzero error. With KzBit1 set vertical
    ''' bars come first, otherwise horizontal. When both pass and KzBit3 or KzBit4 is set,
    ''' SPR_B_Glasfelder splits the fields; a positive result is reduced by 900, e.g. 907 returns 7.
    ''' </summary>
    Public Function SPR_B_KombinationGlas(ByRef glastl() As Short, ByRef feldnr As Short, ByRef eingabe As SprossenEingabe, ByRef koord As echtkoord) As Short
        'Prüfung, welche verschiedenen Glastrennungen benötigt werden.
        'Ausführung der ersten Trennung. Die Funktion arbeitet rekursiv.
        'glastl(x)  0 -> keine Trennung  >0 -> Trennung in glastl x Glesern (z.Zt. max. 2 Strg. m/w, Gitter usw.)
        Dim schntiefe, feldnr1, qprfg As Short
        Dim csFehlerMerk As Integer = csFehlerzeile : csFehlerzeile = 6174008

        qprfg = 0S
        'Trenner senkrecht  ->  Gitter
        If (Asc_C(eingabe.kz) And KzBit1) = KzBit1 Then
            If glastl(1S) Then
                schntiefe = SPR_GlasSenkrecht(feldnr, eingabe, koord.ax, koord.ex)
                If schntiefe > 0S Then
                    qprfg = schntiefe
                    csFehlerzeile = csFehlerMerk
                    Return qprfg
                End If
            End If

            If glastl(2S) Then
                schntiefe = SPR_GlasWaagerecht(feldnr, eingabe, koord.ay, koord.ey)
                If schntiefe > 0S Then
                    qprfg = schntiefe
                    csFehlerzeile = csFehlerMerk
                    Return qprfg
                End If
            End If
        Else
            If glastl(2S) Then
                schntiefe = SPR_GlasWaagerecht(feldnr, eingabe, koord.ay, koord.ey)
                If schntiefe > 0S Then
                    qprfg = schntiefe
                    csFehlerzeile = csFehlerMerk
                    Return qprfg
                End If
            End If

            If glastl(1S) Then
                schntiefe = SPR_GlasSenkrecht(feldnr, eingabe, koord.ax, koord.ex)
                If schntiefe > 0S Then
                    qprfg = schntiefe
                    csFehlerzeile = csFehlerMerk
                    Return qprfg
                End If
            End If
        End If

        'Glasaufteilung
        If (Asc_C(eingabe.kz) And (KzBit3 Or KzBit4)) > 0S Then
            Call SPR_B_Glasfelder(feldnr, feldnr1, False, 0)
            If feldnr1 > 0S Then
                qprfg = CShort(feldnr1 - 900S)
            End If
        End If
        csFehlerzeile = csFehlerMerk
        Return qprfg
    End Function

    ''' <summary>
    ''' Reports whether cut entry 3 lies within 0.1 in both x and y of entry 1 or entry 2; e.g.
    ''' (100.05, 50) against (100, 50.08) counts as present. The array must hold at least three
    ''' entries.
    ''' </summary>
    Public Function SPR_B_schnittepruefglas(ByRef anz As Short, ByRef ptSchnitteGlas() As schnitteglas) As Boolean
        'Prüft, ob anz-te Punkt in Array schon mal vorhanden. Genauigkeit 1 mm ,TRUE->Bereits vorhand.
        Dim csFehlerMerk As Integer = csFehlerzeile : csFehlerzeile = 6174010
        Dim lauf As Short

        SPR_B_schnittepruefglas = False
        lauf = 1S
        Do While lauf <= 2S
            If Math.Abs(ptSchnitteGlas(3S).seite.xs - ptSchnitteGlas(lauf).seite.xs) < 0.1 And Math.Abs(ptSchnitteGlas(3S).seite.ys - ptSchnitteGlas(lauf).seite.ys) < 0.1 Then
                SPR_B_schnittepruefglas = True
                Exit Do
            End If
            lauf += 1S
        Loop

        csFehlerzeile = csFehlerMerk
    End Function

    ''' <summary>
    ''' Orders the cut points of an arc bar by their angle about the arc centre, measured from the
    ''' ray towards +x, then rotates the list so it begins at the bar's start: point 2 for an inner
    ''' ('i') bar, point 1 otherwise.
    ''' </summary>
    Public Sub SPR_B_schnittesortbogenglas(ByVal typ As String, ByVal anzschn As Integer, ByRef ptSchnitteGlas() As schnitteglas, ByVal koord As neukoord)
        'Sortieren der Schnittepunkte bei Glaselementen mit Bögen nach einer Linie 
        Dim csFehlerMerk As Integer = csFehlerzeile : csFehlerzeile = 6174012
        Dim lauf1, lauf, lauf2, sprnr As Integer
        Dim affp, winkel, winkel1 As Single
        Dim ptz1 As New schnitteglas
        Dim arwinkel(anzschn) As Single
        If typ = "i" Then
            lauf = 2 'Liegt innen immer bei 2
            sprnr = 1 'Liegt aussen immer bei 1
        Else
            lauf = 1 'Liegt aussen immer bei 1
            sprnr = 2 'Liegt innen immer bei 2
        End If

        'Richtungen ermitteln:
        winkel = ALLG_Winkel("O", koord.mpx, koord.mpy, koord.mpx + 100.0F, koord.mpy, ptSchnitteGlas(lauf).seite.xs, ptSchnitteGlas(lauf).seite.ys, 3.141593)
        winkel1 = ALLG_Winkel("O", koord.mpx, koord.mpy, koord.mpx + 100.0F, koord.mpy, ptSchnitteGlas(sprnr).seite.xs, ptSchnitteGlas(sprnr).seite.ys, 3.141593)

        For lauf1 = 1S To anzschn
            arwinkel(lauf1) = ALLG_Winkel("O", koord.mpx, koord.mpy, koord.mpx + 100.0F, koord.mpy, ptSchnitteGlas(lauf1).seite.xs, ptSchnitteGlas(lauf1).seite.ys, 3.141593)
        Next
        ' Exchange sort by ascending angle; only the seite objects and the angles move, the outer
        ' schnitteglas entries stay where they are.
        For lauf1 = 1S To anzschn - 1S
            For lauf2 = lauf1 + 1S To anzschn
                If arwinkel(lauf1) > arwinkel(lauf2) Then
                    Swap(ptSchnitteGlas(lauf1).seite, ptSchnitteGlas(lauf2).seite)
                    Swap(arwinkel(lauf1), arwinkel(lauf2))
                End If
            Next
        Next

        ' Rotates left by one until the reference point is first, e.g. angles 30, 120, 250 with
        ' reference 120 become 120, 250, 30, keeping the cyclic order around the arc.
        Do Until arwinkel(1S) = winkel
            affp = arwinkel(1S)
            ' The first point is cloned before the shift overwrites entry 1, then placed last.
            ptz1.seite = ptSchnitteGlas(1S).seite.Clone
            For lauf2 = 2S To anzschn
                arwinkel(lauf2 - 1S) = arwinkel(lauf2)

                ptSchnitteGlas(lauf2 - 1S).seite.xs = ptSchnitteGlas(lauf2).seite.xs
                ptSchnitteGlas(lauf2 - 1S).seite.ys = ptSchnitteGlas(lauf2).seite.ys
                ptSchnitteGlas(lauf2 - 1S).seite.vb = ptSchnitteGlas(lauf2).seite.vb
            Next
            arwinkel(anzschn) = affp
            ptSchnitteGlas(anzschn).seite = ptz1.seite.Clone
        Loop

        csFehlerzeile = csFehlerMerk
    End Sub

    ''' <summary>
    ''' Ascending x, ties on exactly equal x broken by ascending y; e.g. (10,5), (10,2), (3,9)
    ''' becomes (3,9), (10,2), (10,5). Whole entries are swapped. On a straight line this order runs
    ''' left to right, or bottom to top when vertical.
    ''' </summary>
    Public Sub SPR_B_schnittesortglas(ByVal anzschn As Integer, ByRef ptSchnitteGlas() As schnitteglas)
        'Sortierung der Schnittpunkte  0 -> x1<x2, Bei gleichem x1 -> y Anstieg.  Bubblesort.
        Dim csFehlerMerk As Integer = csFehlerzeile : csFehlerzeile = 6174014
        Dim amts1, amts2 As Integer

        For amts1 = 1S To anzschn - 1S
            For amts2 = amts1 + 1S To anzschn
                If ptSchnitteGlas(amts1).seite.xs > ptSchnitteGlas(amts2).seite.xs Or ((ptSchnitteGlas(amts1).seite.xs = ptSchnitteGlas(amts2).seite.xs) And (ptSchnitteGlas(amts1).seite.ys > ptSchnitteGlas(amts2).seite.ys)) Then
                    Swap(ptSchnitteGlas(amts1), ptSchnitteGlas(amts2))
                End If
            Next
        Next
        csFehlerzeile = csFehlerMerk
    End Sub 'schnittesortglas

    ''' <summary>
    ''' Appends one cut with a bar: the count grows by one, the array is resized keeping its
    ''' entries, and the connection is 5000 plus the bar number, e.g. bar 12 gives 5012.
    ''' </summary>
    Public Sub SPR_B_SchnittGlasaufnehmen(ByRef x As Single, ByRef y As Single, ByRef sprnr As Short, ByRef schnanz As Short, ByRef ptSchnitteGlas() As schnitteglas)
        'Speichern eines Sprossen- Feldseiten- Schnittpunkts als Schnittpunkt
        Dim csFehlerMerk As Integer = csFehlerzeile : csFehlerzeile = 6174016

        schnanz = schnanz + 1S
        ReDim Preserve ptSchnitteGlas(schnanz)
        'Initialisierungen besonderer Variablen
        Initialize(ptSchnitteGlas)

        ptSchnitteGlas(schnanz).seite.xs = x
        ptSchnitteGlas(schnanz).seite.ys = y
        ptSchnitteGlas(schnanz).seite.vb = 5000S + sprnr

        csFehlerzeile = csFehlerMerk
    End Sub

    ''' <summary>
    ''' Collects the cuts of the line ptNeuKoord with the field sides from index 1, resetting
    ''' piAnzSchn first. With pbAlleSeiten the whole side ring from fptr is walked; otherwise only
    ''' piSeite1 and, if different, piSeite2. A full array stops the search with error 1; pbIstBogen
    ''' raises the room from 2 to 6 cuts. Afterwards 0 cuts give 7, exactly 1 gives 9, more give 0.
    ''' </summary>
    Public Function SPR_B_SchnittGlasseite(ByRef pbIstBogen As Boolean, ByRef pbAlleSeiten As Boolean, ByRef piSeite1 As Short, ByRef piSeite2 As Short, ByRef piFeldNr As Short, _
                                            ByRef ptNeuKoord As neukoord, ByRef ptSchnitteGlas() As schnitteglas, ByRef piAnzSchn As Short) _
                                            As Short
        'Ermittelt alle möglichen Schnittpunkte der aktuellen Sprosse mit den Feldseiten
        Dim piFehler As Short
        Dim csFehlerMerk As Integer = csFehlerzeile : csFehlerzeile = 6174018

        SPR_B_SchnittGlasseite = 0S
        piAnzSchn = 0S

        Dim piIdx As Short
        ' The ring walk ends only when the wptr chain leads back to the field's fptr.
        If pbAlleSeiten Then
            piIdx = HSsprfeld(piFeldNr).fptr
            Do
                If SPR_B_SchnittGlasseite_FehlerSchnitt(pbIstBogen, piIdx, piAnzSchn, ptSchnitteGlas, ptNeuKoord, piFehler) Then
                    SPR_B_SchnittGlasseite = piFehler
                    csFehlerzeile = csFehlerMerk
                    Exit Function
                End If
                piIdx = HSsprfeldseite(piIdx).wptr
            Loop Until piIdx = HSsprfeld(piFeldNr).fptr
        Else
            piIdx = piSeite1
            If SPR_B_SchnittGlasseite_FehlerSchnitt(pbIstBogen, piIdx, piAnzSchn, ptSchnitteGlas, ptNeuKoord, piFehler) Then
                SPR_B_SchnittGlasseite = piFehler
                csFehlerzeile = csFehlerMerk
                Exit Function
            End If
            If piSeite2 <> piSeite1 Then
                piIdx = piSeite2
                If SPR_B_SchnittGlasseite_FehlerSchnitt(pbIstBogen, piIdx, piAnzSchn, ptSchnitteGlas, ptNeuKoord, piFehler) Then
                    SPR_B_SchnittGlasseite = piFehler
                    csFehlerzeile = csFehlerMerk
                    Exit Function
                End If
            End If
        End If
        ' Rückgabewert erst mit Ende der Funktion belegen, sonst würde in der Routine SPR_B_SchnittGlasSprosse() 
        ' die Berechnung der Schnittpunkte abgebrochen
        Dim iErgFehler As Short
        If piAnzSchn = 0 Then
            iErgFehler = 7S
        ElseIf piAnzSchn = 1S Then
            'Sprosse liegt auf der Feldseite
            iErgFehler = 9S
        End If
        SPR_B_SchnittGlasseite = iErgFehler

        csFehlerzeile = csFehlerMerk
    End Function

    ''' <summary>
    ''' Adds one field-side cut unless a stored cut lies within 0.1 in both axes. The count is
    ''' raised before the capacity test: the third distinct cut without arc or the seventh with arc
    ''' returns True with piFehler = 1 and is not stored, leaving the count one above the stored
    ''' entries. The array needs indices up to 2, or 6 with pbIstBogen.
    ''' </summary>
    Public Function SPR_B_SchnittGlasseite_FehlerBeiHinzu(ByRef pbIstBogen As Boolean, ByRef piIdx As Short, ByRef piAnzSchn As Short, ByRef ptSchnitteGlas() As schnitteglas, _
                                                          ByRef peXs As Single, ByRef peYs As Single, ByRef piFehler As Short) As Boolean
        '****************************************************************
        'Beschreibung:  Prüft, ob der Punkt pxs/pys schon mal existiert.
        '               Wenn ja, dann keine Aufnahme in PTScheitGlas
        '               Prüft, ob noch freier Platz im Array vorhanden ist.
        '               Wenn ja, Aufnahme in PTScheitGlas.
        '               Wenn nein, dann piFehler=1
        '****************************************************************
        Dim csFehlerMerk As Integer = csFehlerzeile : csFehlerzeile = 6174018
        Dim lauf As Short
        Dim pschntf As Boolean

        pschntf = False
        For lauf = 1S To piAnzSchn
            If Math.Abs(ptSchnitteGlas(lauf).seite.xs - peXs) < 0.1 And Math.Abs(ptSchnitteGlas(lauf).seite.ys - peYs) < 0.1 Then
                pschntf = True
                Exit For
            End If
        Next lauf
        ' PTScheitArr um gefundenen Punkt ergänzen 
        If Not pschntf Then
            piAnzSchn += 1S
            ' And binds tighter than Or: (count 3 and no arc) or (count 7 and arc).
            If piAnzSchn = 3S And pbIstBogen = False Or piAnzSchn = 7S And pbIstBogen = True Then
                'FehlerSchnittglas
                SPR_B_SchnittGlasseite_FehlerBeiHinzu = True
                piFehler = 1
                csFehlerzeile = csFehlerMerk
                Exit Function
            End If
            ptSchnitteGlas(piAnzSchn).seite.xs = peXs
            ptSchnitteGlas(piAnzSchn).seite.ys = peYs
            ' The connection is the side's urseite, which SPR_B_AufnehmenGlas later copies into
            ' verbindung.
            ptSchnitteGlas(piAnzSchn).seite.vb = HSsprfeldseite(piIdx).urseite
        End If

        SPR_B_SchnittGlasseite_FehlerBeiHinzu = False

        csFehlerzeile = csFehlerMerk
    End Function

    ''' <summary>
    ''' Adds the one or two circle intersections (piErg) that lie on the side's actual arc, as
    ''' PunktinBogen judges from the side type and ends; pbKeinCheck accepts them without that test.
    ''' Returns True only when SPR_B_SchnittGlasseite_FehlerBeiHinzu reports a full array.
    ''' </summary>
    Public Function SPR_B_SchnittGlasseite_FehlerCheckBogen(ByRef piErg As Short, ByRef pbKeinCheck As Boolean, ByRef pbIstBogen As Boolean, ByRef piIdx As Short, ByRef piAnzSchn As Short, ByRef ptSchnitteGlas() As schnitteglas, _
                                                            ByRef psTyp As String, ByRef peMpx As Single, ByRef peMpy As Single, ByRef peAX As Single, ByRef peAy As Single, ByRef peEx As Single, ByRef peEy As Single, ByRef peXS1 As Single, ByRef peYS1 As Single, ByRef peXS2 As Single, ByRef peYS2 As Single, _
                                                            ByRef piFehler As Short) As Boolean
        '****************************************************************
        'Beschreibung:  Prüft, ob der Schnittpunkt/ Schnittpunktbaar auf dem Bogen der Feldseite 
        '               liegt. 
        '****************************************************************
        Dim csFehlerMerk As Integer = csFehlerzeile : csFehlerzeile = 6174020
        Dim FPXS, FPYS As Single
        Dim pschnt1, pschnt2 As Boolean

        ' Starts as True so each early exit reports the error; set False only at the end.
        SPR_B_SchnittGlasseite_FehlerCheckBogen = True
        pschnt2 = False
        If pbKeinCheck Then
            pschnt2 = True
        Else
            If PunktinBogen("O", psTyp, peMpx, peMpy, peAX, peAy, peEx, peEy, peXS1, peYS1) Then
                pschnt2 = True
            End If
        End If
        If pschnt2 Then
            FPXS = peXS1 : FPYS = peYS1
            If SPR_B_SchnittGlasseite_FehlerBeiHinzu(pbIstBogen, piIdx, piAnzSchn, ptSchnitteGlas, FPXS, FPYS, piFehler) Then
                csFehlerzeile = csFehlerMerk : Exit Function
            End If
        End If
        'Prüfung Schnittpunkt 2
        If piErg = 2S Then
            pschnt1 = False
            If pbKeinCheck Then
                pschnt1 = True
            Else
                If PunktinBogen("O", psTyp, peMpx, peMpy, peAX, peAy, peEx, peEy, peXS2, peYS2) Then
                    pschnt1 = True
                End If
            End If
            If pschnt1 Then
                FPXS = peXS2 : FPYS = peYS2
                If SPR_B_SchnittGlasseite_FehlerBeiHinzu(pbIstBogen, piIdx, piAnzSchn, ptSchnitteGlas, FPXS, FPYS, piFehler) Then
                    csFehlerzeile = csFehlerMerk : Exit Function
                End If
            End If
        End If
        SPR_B_SchnittGlasseite_FehlerCheckBogen = False

        csFehlerzeile = csFehlerMerk
    End Function

    ''' <summary>
    ''' Intersects one field side with the line, choosing the formula by the key side type &amp;
    ''' line type, where 'l' is straight and 'i'/'a' arcs. In every case only the field side's
    ''' extent is tested, so the line or arc being placed acts as unbounded. Returns True only on a
    ''' full array; keys not listed add nothing.
    ''' </summary>
    Public Function SPR_B_SchnittGlasseite_FehlerSchnitt(ByRef pbIstBogen As Boolean, ByRef piIdx As Short, ByRef piAnzSchn As Short, ByRef ptSchnitteGlas() As schnitteglas, _
                                                         ByRef ptNeuKoord As neukoord, ByRef piFehler As Short) As Boolean
        '****************************************************************
        'Beschreibung:  Berechnet Schnittpunkte zwischen Sprosse und Feldseite und
        '               ordnet sie in PTScheitArr ein.
        '               Ermittelt, ob Sprosse auf Feldseite liegt
        '               Übernahme von Grobgliederung
        '****************************************************************
        Dim csFehlerMerk As Integer = csFehlerzeile : csFehlerzeile = 6174024
        Dim sFeldTyp As String = String.Empty
        Dim sFeldKurs As String = String.Empty
        Dim affp1, affp2 As Single

        'Init der Rückgabewerte
        SPR_B_SchnittGlasseite_FehlerSchnitt = True

        'Feldseitenwerte holen
        Dim xx, yy, xx1, yy1, feldx1, feldy1, feldx2, feldy2, mpx, mpy, radius As Single
        SPR_B_holeglasfeldwerte(piIdx, sFeldTyp, sFeldKurs, feldx1, feldy1, feldx2, feldy2, mpx, mpy, radius)

        Dim istStarShape As Boolean
        'Übernahme Grobgliederung StarShape auf Glas
        If sFeldTyp = "k" Then
            sFeldTyp = "i"
            istStarShape = False
            If sFeldKurs = "9" Then istStarShape = True
        End If

        'Prüfung auf einzeln Feldliniensegmente
        Dim erg As Short
        Select Case sFeldTyp & ptNeuKoord.typ
            'Feldseite gerade

            Case "ll"
                erg = Schnittlinielinie(ptNeuKoord.ax, ptNeuKoord.ay, ptNeuKoord.ex, ptNeuKoord.ey, feldx1, feldy1, feldx2, feldy2, xx, yy, False)
                If erg = 1S AndAlso PunktinStrecke(feldx1, feldy1, feldx2, feldy2, xx, yy, False, 0.0, False) Then
                    If SPR_B_SchnittGlasseite_FehlerBeiHinzu(pbIstBogen, piIdx, piAnzSchn, ptSchnitteGlas, xx, yy, piFehler) Then
                        csFehlerzeile = csFehlerMerk : Exit Function
                    End If
                End If

            Case "il", "al"
                'Feldseite Bogen
                sFeldTyp = HSsprfeldseite(piIdx).typ.ToString 'Es wird immer der Stich der Sprosse genommen !!!!!
                ' The line is cut with the side's full circle; erg > 0 means a first point in
                ' xx/yy, erg = 2 a second one in xx1/yy1.
                erg = Schnittkreislinie(ptNeuKoord.ax, ptNeuKoord.ay, ptNeuKoord.ex, ptNeuKoord.ey, mpx, mpy, radius, xx, yy, xx1, yy1, 1.0F, 0.0, 0.0, 0.0, 0.0, False, 0.01F)
                If erg > 0S Then
                    If SPR_B_SchnittGlasseite_FehlerCheckBogen(erg, istStarShape, pbIstBogen, piIdx, piAnzSchn, ptSchnitteGlas, _
                         sFeldTyp, mpx, mpy, feldx1, feldy1, feldx2, feldy2, xx, yy, xx1, yy1, piFehler) Then
                        csFehlerzeile = csFehlerMerk : Exit Function
                    End If
                End If
                'Sprosse Bogen
            Case "li", "la"
                sFeldTyp = ptNeuKoord.typ.ToString
                ' A bar arc against a straight side: each intersection is kept only if it lies on
                ' the side's segment; its position on the bar's arc is not tested.
                erg = Schnittkreislinie(feldx1, feldy1, feldx2, feldy2, ptNeuKoord.mpx, ptNeuKoord.mpy, ptNeuKoord.radius, xx, yy, xx1, yy1, 1.0F, 0.0, 0.0, 0.0, 0.0, False, 0.01F)
                If erg > 0S Then
                    If PunktinStrecke(feldx1, feldy1, feldx2, feldy2, xx, yy, False, 0.0, False) Then
                        affp1 = xx
                        affp2 = yy
                        If SPR_B_SchnittGlasseite_FehlerBeiHinzu(pbIstBogen, piIdx, piAnzSchn, ptSchnitteGlas, affp1, affp2, piFehler) Then
                            csFehlerzeile = csFehlerMerk : Exit Function
                        End If
                    End If
                End If
                If erg = 2S Then
                    If PunktinStrecke(feldx1, feldy1, feldx2, feldy2, xx1, yy1, False, 0.0, False) Then
                        affp1 = xx1
                        affp2 = yy1
                        If SPR_B_SchnittGlasseite_FehlerBeiHinzu(pbIstBogen, piIdx, piAnzSchn, ptSchnitteGlas, affp1, affp2, piFehler) Then
                            csFehlerzeile = csFehlerMerk : Exit Function
                        End If
                    End If
                End If

            Case "ii", "aa", "ia", "ai"
                'Feldseite Bogen
                sFeldTyp = HSsprfeldseite(piIdx).typ.ToString
                ' Both full circles are intersected; the points are then tested only against the
                ' side's arc.
                erg = Schnittkreiskreis(mpx, mpy, radius, ptNeuKoord.mpx, ptNeuKoord.mpy, ptNeuKoord.radius, xx, yy, xx1, yy1, 1.0, False, 0.5F)
                If erg > 0S Then
                    If SPR_B_SchnittGlasseite_FehlerCheckBogen(erg, istStarShape, pbIstBogen, piIdx, piAnzSchn, ptSchnitteGlas, _
                        sFeldTyp, mpx, mpy, feldx1, feldy1, feldx2, feldy2, xx, yy, xx1, yy1, piFehler) Then
                        csFehlerzeile = csFehlerMerk : Exit Function
                    End If
                End If

        End Select

        SPR_B_SchnittGlasseite_FehlerSchnitt = False
        csFehlerzeile = csFehlerMerk
    End Function

    ''' <summary>
    ''' Appends the cuts of the line ptKoord with stored bars piVon..piAnzSpr from index 3:
    ''' piSchnAnz is reset to 2, keeping entries 1 and 2 for the line's ends or side cuts. A bar
    ''' counts only if its flag is not "F", the first five characters of its field number match the
    ''' field's uf, and its box bit 32 equals the field's. With psKennung "K" only the bar's extent
    ''' is tested. Cuts are not deduplicated; the result is set to 0 and not changed.
    ''' </summary>
    Public Function SPR_B_SchnittGlasSprosse(ByRef psKennung As String, ByRef piFeldNr As Short, ByRef ptKoord As neukoord, _
                                              ByRef ptSchnitteGlas() As schnitteglas, ByRef piVon As Short, ByRef piAnzSpr As Short, ByRef piSchnAnz As Short) As Short
        'Ermittelt die Schnittpunkte zwischen der vorgegebenen Linie (Parameter) und allen Sprossen, die 2 Schnittpunkte 
        'der gleichen Linie aufweisen
        Dim schnt, schnt1, hom As Short
        Dim csFehlerMerk As Integer = csFehlerzeile : csFehlerzeile = 6174020
        Dim pschnt1, pschnt2 As Boolean
        Dim peXS1, peYS1, peXS2, peYS2 As Single
        Dim ffpx, ffpy, ffpx2, ffpy2, peMpx, peMpy, peRadius As Single

        'Boxkennzeichen:
        If (Asc_C(BSsprfeld(piFeldNr).kz) And 4) = 4 Then hom = 32S Else hom = 0S

        SPR_B_SchnittGlasSprosse = 0S
        piSchnAnz = 2S

        For schnt = piVon To piAnzSpr
            If CStr(HSspr(schnt).kz) <> "F" And Left$(HSspr(schnt).feldnr.ToString, 5) = Left$(BSsprfeld(piFeldNr).uf.ToString, 5) And ((Asc_C(HSspr(schnt).kz) And 32) = hom) Then 'Bearbeitung aller Sprossen, die Schnittpunkte an der FeldLinie haben
                Call SPR_B_holeglassprossenwerte(schnt, peXS1, peYS1, peXS2, peYS2, peMpx, peMpy, peRadius)
                ' The case key is the stored bar's type followed by the line's type.
                Select Case CStr(HSspr(schnt).typ) & CStr(ptKoord.typ)
                    Case "ll"
                        If Schnittlinielinie(ptKoord.ax, ptKoord.ay, ptKoord.ex, ptKoord.ey, peXS1, peYS1, peXS2, peYS2, ffpx, ffpy, False) = 1S Then
                            If psKennung = "K" Then
                                pschnt1 = PunktinStrecke(peXS1, peYS1, peXS2, peYS2, ffpx, ffpy, False, 0.0, False)
                                pschnt2 = True
                            Else
                                pschnt1 = PunktinStrecke(peXS1, peYS1, peXS2, peYS2, ffpx, ffpy, False, 0.0, False)
                                pschnt2 = PunktinStrecke(ptKoord.ax, ptKoord.ay, ptKoord.ex, ptKoord.ey, ffpx, ffpy, False, 0.0, False)
                            End If
                            If pschnt1 And pschnt2 Then SPR_B_SchnittGlasaufnehmen(ffpx, ffpy, schnt, piSchnAnz, ptSchnitteGlas) 'Vorgegebene Linie Grösser als Line/Bogen
                        End If

                    Case "il", "al", "la", "li"
                        If CStr(HSspr(schnt).typ) = "l" Then
                            ' The circle comes from whichever of the two is an arc; the other
                            ' supplies the straight line.
                            schnt1 = Schnittkreislinie(peXS1, peYS1, peXS2, peYS2, ptKoord.mpx, ptKoord.mpy, ptKoord.radius, ffpx, ffpy, ffpx2, ffpy2, 1.0F, 0.0, 0.0, 0.0, 0.0, False, 0.01F)
                        Else
                            schnt1 = Schnittkreislinie(ptKoord.ax, ptKoord.ay, ptKoord.ex, ptKoord.ey, peMpx, peMpy, peRadius, ffpx, ffpy, ffpx2, ffpy2, 1.0F, 0.0, 0.0, 0.0, 0.0, False, 0.01F)
                        End If
                        If schnt1 > 0S Then
                            If psKennung = "K" Then
                                If CStr(HSspr(schnt).typ) = "l" Then
                                    pschnt1 = PunktinStrecke(peXS1, peYS1, peXS2, peYS2, ffpx, ffpy, False, 0.0, False)
                                Else
                                    pschnt1 = PunktinBogen("O", CStr(HSspr(schnt).typ), peMpx, peMpy, peXS1, peYS1, peXS2, peYS2, ffpx, ffpy)
                                End If
                                pschnt2 = True
                            Else
                                If CStr(HSspr(schnt).typ) = "l" Then
                                    pschnt1 = PunktinStrecke(peXS1, peYS1, peXS2, peYS2, ffpx, ffpy, False, 0.0, False)
                                Else
                                    pschnt1 = PunktinBogen("O", CStr(HSspr(schnt).typ), peMpx, peMpy, peXS1, peYS1, peXS2, peYS2, ffpx, ffpy)
                                End If
                                If CStr(ptKoord.typ) = "l" Then
                                    pschnt2 = PunktinStrecke(ptKoord.ax, ptKoord.ay, ptKoord.ex, ptKoord.ey, ffpx, ffpy, False, 0.0, False)
                                Else
                                    pschnt2 = PunktinBogen("O", CStr(ptKoord.typ), ptKoord.mpx, ptKoord.mpy, ptKoord.ax, ptKoord.ay, ptKoord.ex, ptKoord.ey, ffpx, ffpy)
                                End If
                            End If
                            If pschnt1 And pschnt2 Then
                                SPR_B_SchnittGlasaufnehmen(ffpx, ffpy, schnt, piSchnAnz, ptSchnitteGlas)
                            End If
                        End If
                        ' The second intersection is checked and appended the same way as the
                        ' first.
                        If schnt1 = 2S Then
                            If psKennung = "K" Then
                                If CStr(HSspr(schnt).typ) = "l" Then
                                    pschnt1 = PunktinStrecke(peXS1, peYS1, peXS2, peYS2, ffpx2, ffpy2, False, 0.0, False)
                                Else
                                    pschnt1 = PunktinBogen("O", CStr(HSspr(schnt).typ), peMpx, peMpy, peXS1, peYS1, peXS2, peYS2, ffpx2, ffpy2)
                                End If
                                pschnt2 = True
                            Else
                                If CStr(HSspr(schnt).typ) = "l" Then
                                    pschnt1 = PunktinStrecke(peXS1, peYS1, peXS2, peYS2, ffpx2, ffpy2, False, 0.0, False)
                                Else
                                    pschnt1 = PunktinBogen("O", CStr(HSspr(schnt).typ), peMpx, peMpy, peXS1, peYS1, peXS2, peYS2, ffpx2, ffpy2)
                                End If
                                If CStr(ptKoord.typ) = "l" Then
                                    pschnt2 = PunktinStrecke(ptKoord.ax, ptKoord.ay, ptKoord.ex, ptKoord.ey, ffpx2, ffpy2, False, 0.0, False)
                                Else
                                    pschnt2 = PunktinBogen("O", CStr(ptKoord.typ), ptKoord.mpx, ptKoord.mpy, ptKoord.ax, ptKoord.ay, ptKoord.ex, ptKoord.ey, ffpx2, ffpy2)
                                End If
                            End If
                            If pschnt1 And pschnt2 Then
                                SPR_B_SchnittGlasaufnehmen(ffpx2, ffpy2, schnt, piSchnAnz, ptSchnitteGlas)
                            End If
                        End If

                    Case "ii", "aa", "ai", "ia"
                        schnt1 = Schnittkreiskreis(peMpx, peMpy, peRadius, ptKoord.mpx, ptKoord.mpy, ptKoord.radius, ffpx, ffpy, ffpx2, ffpy2, 1.0, False, 0.5F)
                        If schnt1 > 0S Then
                            If psKennung = "K" Then
                                pschnt1 = PunktinBogen("O", CStr(HSspr(schnt).typ), peMpx, peMpy, peXS1, peYS1, peXS2, peYS2, ffpx, ffpy)
                                pschnt2 = True
                            Else
                                pschnt1 = PunktinBogen("O", CStr(HSspr(schnt).typ), peMpx, peMpy, peXS1, peYS1, peXS2, peYS2, ffpx, ffpy)
                                pschnt2 = PunktinBogen("O", CStr(ptKoord.typ), ptKoord.mpx, ptKoord.mpy, ptKoord.ax, ptKoord.ay, ptKoord.ex, ptKoord.ey, ffpx, ffpy)
                            End If
                            If pschnt1 And pschnt2 Then
                                SPR_B_SchnittGlasaufnehmen(ffpx, ffpy, schnt, piSchnAnz, ptSchnitteGlas)
                            End If
                        End If
                        If schnt1 = 2S Then
                            If psKennung = "K" Then
                                pschnt1 = PunktinBogen("O", CStr(HSspr(schnt).typ), peMpx, peMpy, peXS1, peYS1, peXS2, peYS2, ffpx2, ffpy2)
                                pschnt2 = True
                            Else
                                pschnt1 = PunktinBogen("O", CStr(HSspr(schnt).typ), peMpx, peMpy, peXS1, peYS1, peXS2, peYS2, ffpx2, ffpy2)
                                pschnt2 = PunktinBogen("O", CStr(ptKoord.typ), ptKoord.mpx, ptKoord.mpy, ptKoord.ax, ptKoord.ay, ptKoord.ex, ptKoord.ey, ffpx2, ffpy2)
                            End If
                            If pschnt1 And pschnt2 Then
                                SPR_B_SchnittGlasaufnehmen(ffpx2, ffpy2, schnt, piSchnAnz, ptSchnitteGlas)
                            End If
                        End If
                End Select
            End If
        Next schnt

        csFehlerzeile = csFehlerMerk
    End Function

    ''' <summary>
    ''' Stores one given bar in a glass field, then cuts every stored bar of the same field and box
    ''' state against it and against each piece created so far. Returns a side-cut error (1, 7, 9),
    ''' error 7 from SPR_B_SuSchnbeiBogenGlas, a split result minus 900, or 0; sprnr receives the
    ''' last entry allocated for the given bar.
    ''' </summary>
    Public Function SPR_B_SetzeEinzelGlas(ByRef feldnr As Short, ByRef eingabe As SprossenEingabe, ByRef glaskoord As neukoord, _
                                          ByRef vorgabe As echtkoord, ByRef sprnr As Short) As Short
        Dim queranzsch, queranzsch1, queranzsch2, lauf, lauf1, lauf2, schnt, homwert, sprptr, obgptr, obppb1, index_HP As Short
        Dim csFehlerMerk As Integer = csFehlerzeile : csFehlerzeile = 6174022
        Dim glastr As Boolean
        Dim schnttiefe, q41 As Short
        Dim knetmat(1S) As Short
        ' Room for indices up to 6, the most SPR_B_SchnittGlasseite_FehlerBeiHinzu accepts for an
        ' arc.
        Dim ptSchnitteGlas(6) As schnitteglas

        Initialize(ptSchnitteGlas)
        'Boxkennzeichen:
        If (Asc_C(BSsprfeld(feldnr).kz) And 4) = 4 Then homwert = 32S

        'Setzen der Sprosse
        SPR_B_SetzeEinzelGlas = 0S
        ' The bar count is read before the new bar is stored; the loop below covers only the bars
        ' counted here.
        queranzsch2 = BSz.Hsprosse
        'Wenn Zugabenberechnung bei Sprossen, in Spross_Merker stehen, welche Sprosse in Bogen neu berechnet werden soll.
        'Die Berechnung findet in Feldneuber statt.
        glastr = False
        ' Input types 90 to 92 run with the arc capacity of six side cuts and are then reduced to
        ' two by SPR_B_SuSchnbeiBogenGlas.
        If eingabe.typeingabe >= 90S And eingabe.typeingabe <= 92S Then
            'kein Schnitt auf Laufschienenhöhe, da neuber nicht rechtzeitig Flügel+-1 berechnet.
            glastr = True
        End If
        ' All field sides are searched; in this mode the ezlage side numbers passed along are
        ' ignored.
        schnttiefe = SPR_B_SchnittGlasseite(glastr, True, eingabe.ezlage.seite1, eingabe.ezlage.seite2, feldnr, glaskoord, ptSchnitteGlas, schnt)
        If schnttiefe > 0S Then
            SPR_B_SetzeEinzelGlas = schnttiefe
            csFehlerzeile = csFehlerMerk
            Exit Function
        End If
        'Bogensprosse darf nicht in erste Bahn reichen:

        If glastr Then
            'Glastrennung auf Bogen mit nur einem Schnitt ist nicht möglich. Pos anpassen und ablegen.
            schnttiefe = SPR_B_SuSchnbeiBogenGlas(schnt, ptSchnitteGlas, vorgabe)
            If schnttiefe > 0S Then
                SPR_B_SetzeEinzelGlas = schnttiefe
                csFehlerzeile = csFehlerMerk
                Exit Function
            End If
        End If
        'Aufnehmen aller Schnittpunkte von erster Sprosse
        lauf1 = 1S
        ' Index 1 tests KzBit1 and takes width 1; obppb1 is 0, so each segment gets a new entry
        ' and sprnr the last one.
        SPR_B_AufnehmenGlas(lauf1, feldnr, eingabe, ptSchnitteGlas, schnt, glaskoord, obppb1, sprnr)
        ' knetmat lists the bar pieces created so far, starting with the new bar; obgptr is their
        ' count.
        obgptr = 1S : knetmat(1S) = sprnr
        'Bearbeiten aller Sprossen-Schnittpunkte
        queranzsch1 = queranzsch2
        'für alle Sprossen
        For queranzsch = 1S To queranzsch1
            'Boxkennzeichen von der Prüfsprosse bewerten nur oberer Boxkz vergleichen!!!!!
            If CStr(HSspr(queranzsch).kz) <> "F" And Left$(HSspr(queranzsch).feldnr.ToString(), 5S) = Left$(BSsprfeld(feldnr).uf.ToString(), 5S) And (Asc_C(HSspr(queranzsch).kz) And 32) = homwert Then 'Bearbeitung aller Sprossen, die Schnittpunkte an LinieFS haben
                ' The piece count is frozen for each outer pass, so pieces added within a pass are
                ' cut only by later bars.
                lauf2 = obgptr
                For lauf = 1S To lauf2
                    'Zu vergleichende Koord
                    glaskoord.ax = HSspr(knetmat(lauf)).seite.ax
                    glaskoord.ex = HSspr(knetmat(lauf)).seite.ex
                    glaskoord.ay = HSspr(knetmat(lauf)).seite.ay
                    glaskoord.ey = HSspr(knetmat(lauf)).seite.ey
                    glaskoord.typ = HSspr(knetmat(lauf)).typ
                    index_HP = HSspr(knetmat(lauf)).ptrbogen
                    If index_HP > 0 Then
                        glaskoord.mpx = BSbogen(index_HP).mpx
                        glaskoord.mpy = BSbogen(index_HP).mpy
                        glaskoord.radius = BSbogen(index_HP).radius
                    End If

                    ' Entries 1 and 2 take the piece's ends and connections, so cuts appended from
                    ' index 3 lie between them.
                    ptSchnitteGlas(1S).seite.xs = HSspr(knetmat(lauf)).seite.ax
                    ptSchnitteGlas(1S).seite.ys = HSspr(knetmat(lauf)).seite.ay
                    ptSchnitteGlas(2S).seite.xs = HSspr(knetmat(lauf)).seite.ex
                    ptSchnitteGlas(2S).seite.ys = HSspr(knetmat(lauf)).seite.ey
                    ptSchnitteGlas(1S).seite.vb = HSspr(knetmat(lauf)).verbindung(1S)
                    ptSchnitteGlas(2S).seite.vb = HSspr(knetmat(lauf)).verbindung(2S)

                    'Schnittpunkte zwischen der Prüfsprosse und der Linie ermitteln und aufnehmen
                    schnttiefe = SPR_B_SchnittGlasSprosse("", feldnr, glaskoord, ptSchnitteGlas, queranzsch, queranzsch, schnt)
                    'Prüfung auf Doppeleinträge wird bereits in Feldneub gemacht.
                    'Enthält die Schnittpunkteliste die gleiche Senkrechte mehrfach ?
                    'Geht auf Laufenlassen zurück. Dort ist es richtig so.
                    'Prüfung enfällt bei Glastrennen im Rahmen !!!!!
                    If Not SPR_B_schnittepruefglas(schnt, ptSchnitteGlas) Then

                        'Nachbearbeitung der Sprossenschnittepunkts
                        If CStr(glaskoord.typ) = "l" Then
                            ' Straight pieces sort by x then y; arc pieces by angle starting from
                            ' their start point.
                            SPR_B_schnittesortglas(schnt, ptSchnitteGlas)
                        Else
                            SPR_B_schnittesortbogenglas(HSspr(knetmat(lauf)).typ.ToString(), schnt, ptSchnitteGlas, glaskoord)
                        End If

                        'Aufnahme der Daten in die Glasliste
                        SPR_B_AufnehmenGlas(1S, feldnr, eingabe, ptSchnitteGlas, schnt, glaskoord, knetmat(lauf), sprptr)
                        If sprptr > 0S Then
                            obgptr = obgptr + 1S : ReDim Preserve knetmat(obgptr) : knetmat(obgptr) = sprptr
                        End If
                    End If
                Next
            End If
        Next 'queranzsch

        ' Aufteilung Felder
        If (Asc_C(eingabe.kz) And KzBit3) = KzBit3 Then
            Call SPR_B_Glasfelder(feldnr, q41, True, 0)
            If q41 > 0S Then
                SPR_B_SetzeEinzelGlas = CShort(q41 - 900S)
            End If
        End If

        csFehlerzeile = csFehlerMerk
    End Function

    ''' <summary>
    ''' Places anzahl(1) evenly spaced vertical bars of width breite(1) between peLinks and
    ''' peRechts. Each is a vertical line cut with all field sides, then with stored bars in "K"
    ''' mode, sorted bottom to top and stored through SPR_B_AufnehmenGlas. The first nonzero cut
    ''' error is returned at once; bars stored before it remain.
    ''' </summary>
    Public Function SPR_GlasSenkrecht(ByRef piSprFeldNr As Short, ByRef ptEingabe As SprossenEingabe, ByRef peLinks As Single, ByRef peRechts As Single) As Short
        'Erzeugt Senkrechte Sprosse innerhalb einer Grundfläche
        Dim lauf As Short
        Dim csFehlerMerk As Integer = csFehlerzeile : csFehlerzeile = 6174024
        Dim huerderabst As String = String.Empty
        Dim gesamtzug, summe1 As Single
        Dim anzschn, anzschngesamt, homwert, sprptr, spreiz, schnttiefe As Short
        ' Per bar, Zugabzug is the offset added before it and Zugabzug1 the offset added after it;
        ' both stay 0 unless Kz2Bit2 is set in jz.
        Dim Zugabzug(ptEingabe.anzahl(1S)), Zugabzug1(ptEingabe.anzahl(1S)) As Single
        Dim ffpos As New neukoord
        Dim ptSchnitteGlas(1S) As schnitteglas

        Initialize(ptSchnitteGlas)
        SPR_GlasSenkrecht = 0S
        summe1 = 0S

        'Zugabzug bei Senkrechter Sprosse:
        If (Asc_C(ptEingabe.jz) And Kz2Bit2) > 0S Then

            For lauf = 1S To ptEingabe.anzahl(1)
                Call SPR_BezugSprGll_HoleEinstand(CSaftmerk.uniint, 1S, lauf, Zugabzug(lauf), Zugabzug1(lauf))
                'Gesamtzug in X-Richtung:
                summe1 = summe1 + Zugabzug(lauf) + Zugabzug1(lauf)
            Next 'lauf
        End If

        homwert = BSz.Hsprosse : huerderabst = ptEingabe.mitfeld.ToString
        ffpos.typ = "l"c

        'Sprossenabstand berechnen
        gesamtzug = peRechts - peLinks - ptEingabe.anzahl(1) * ptEingabe.breite(1) - summe1
        gesamtzug = gesamtzug / (ptEingabe.anzahl(1) + 1S)
        'Bei gleichen Seiten Sprossen Höhengleiche Seiten-Feld bestimmen
        Dim knetmat(0) As Short
        ' With KzBit5 the centres come from the height-equal bars that SPR_Hoehengleicheseiten
        ' finds ("S"), each the midpoint of its two sides, and the even spacing is not used.
        If (Asc_C(ptEingabe.kz) And KzBit5) = KzBit5 Then
            ReDim knetmat(ptEingabe.anzahl(1S))
            SPR_Hoehengleicheseiten(piSprFeldNr, huerderabst, "S", knetmat)
        End If


        For lauf = 1S To ptEingabe.anzahl(1)
            'SPR_B_schnittesortglas: In jedem Fall Platz für alle Schnittpunkte und Sprossen
            ReDim ptSchnitteGlas(2S)
            Initialize(ptSchnitteGlas)
            'Ermittlung senkrechte Sprosse
            If (Asc_C(ptEingabe.kz) And KzBit5) = KzBit5 Then
                ffpos.ax = (BSspr(knetmat(lauf)).seiteLiRe(1S).ax + BSspr(knetmat(lauf)).seiteLiRe(2S).ax) / 2S
            ElseIf lauf = 1S Then
                ' The first centre sits one gap plus half a width right of peLinks; each next one
                ' adds the previous bar's after-offset, a gap, its own before-offset and a full
                ' width.
                ffpos.ax = peLinks + gesamtzug + Zugabzug(lauf) + ptEingabe.breite(1) / 2S
            Else
                ffpos.ax = ffpos.ax + Zugabzug1(lauf - 1S) + gesamtzug + Zugabzug(lauf) + ptEingabe.breite(1S)
            End If

            ' Only the direction matters: side cuts are bounded by the sides, and the "K" bar
            ' search does not test this line's extent, so 0 to 1000 need not cover the field.
            ffpos.ex = ffpos.ax : ffpos.ay = 0S : ffpos.ey = 1000.0F

            'Schnittpunkte zwischen der Prüfsprosse und den Feldseiten ermitteln und aufnehmen
            schnttiefe = SPR_B_SchnittGlasseite(False, True, 0S, 0S, piSprFeldNr, ffpos, ptSchnitteGlas, anzschn)
            If schnttiefe > 0S Then
                SPR_GlasSenkrecht = schnttiefe
                csFehlerzeile = csFehlerMerk
                Exit Function
            End If

            'Schnittpunkte zwischen der Prüfsprosse und den Sprossen ermitteln und aufnehmen
            schnttiefe = SPR_B_SchnittGlasSprosse("K", piSprFeldNr, ffpos, ptSchnitteGlas, 1S, homwert, anzschngesamt)
            If schnttiefe > 0S Then
                SPR_GlasSenkrecht = schnttiefe
                csFehlerzeile = csFehlerMerk
                Exit Function
            End If
            ' Sortierung der Schnittpunkte
            SPR_B_schnittesortglas(anzschngesamt, ptSchnitteGlas)

            'Aufnehmen aller Schnittpunkte
            SPR_B_AufnehmenGlas(1S, piSprFeldNr, ptEingabe, ptSchnitteGlas, anzschngesamt, ffpos, spreiz, sprptr)
        Next
        csFehlerzeile = csFehlerMerk
    End Function

    ''' <summary>
    ''' Horizontal counterpart of SPR_GlasSenkrecht: anzahl(2) bars of width breite(2) spaced along
    ''' y between peUnten and peOben, with KzBit6 and "W" for height-equal positions. Bars are
    ''' stored with index 2, which also sets KzBit8.
    ''' </summary>
    Public Function SPR_GlasWaagerecht(ByRef piSprFeldNr As Short, ByRef ptEingabe As SprossenEingabe, ByRef peUnten As Single, ByRef peOben As Single) As Short
        'Erzeugt Waagerechte Sprosse innerhalb einer Grundfläche
        Dim lauf As Short
        Dim csFehlerMerk As Integer = csFehlerzeile : csFehlerzeile = 6174026
        Dim huerderabst As String = String.Empty
        Dim gesamtzug, summe1 As Single
        Dim anzschn, anzschngesamt, homwert, sprptr, spreiz, schnttiefe As Short
        Dim Zugabzug(ptEingabe.anzahl(2S)), Zugabzug1(ptEingabe.anzahl(2S)) As Single
        Dim ffpos As New neukoord
        Dim ptSchnitteGlas(1S) As schnitteglas

        Initialize(ptSchnitteGlas)
        SPR_GlasWaagerecht = 0S
        summe1 = 0S

        'Zugabzug bei Waagerechter Sprosse:
        If (Asc_C(ptEingabe.jz) And Kz2Bit2) > 0S Then
            For lauf = 1S To ptEingabe.anzahl(2)
                Call SPR_BezugSprGll_HoleEinstand(CSaftmerk.uniint, 2S, lauf, Zugabzug(lauf), Zugabzug1(lauf))
                'Gesamtzug in Y-Richtung:
                summe1 = summe1 + Zugabzug(lauf) + Zugabzug1(lauf)
            Next 'lauf
        End If

        homwert = BSz.Hsprosse : huerderabst = ptEingabe.mitfeld.ToString
        ffpos.typ = "l"c

        'Sprossenabstand berechnen
        gesamtzug = peOben - peUnten - ptEingabe.anzahl(2) * ptEingabe.breite(2) - summe1
        ' Same spacing rule as the vertical case: free height after bars and offsets divided by
        ' n+1.
        gesamtzug = gesamtzug / (ptEingabe.anzahl(2) + 1S)

        'Bei gleichen Seiten Sprossen Höhengleiche Seiten-Feld bestimmen
        Dim knetmat(0) As Short
        If (Asc_C(ptEingabe.kz) And KzBit6) = KzBit6 Then
            ReDim knetmat(ptEingabe.anzahl(2S))
            SPR_Hoehengleicheseiten(piSprFeldNr, huerderabst, "W", knetmat)
        End If

        For lauf = 1S To ptEingabe.anzahl(2)
            ReDim ptSchnitteGlas(2S)
            Initialize(ptSchnitteGlas)
            'Ermittlung waagerechte Sprosse
            If (Asc_C(ptEingabe.kz) And KzBit6) = KzBit6 Then
                ffpos.ay = (BSspr(knetmat(lauf)).seiteLiRe(1S).ay + BSspr(knetmat(lauf)).seiteLiRe(2S).ay) / 2S
            ElseIf lauf = 1S Then
                ffpos.ay = peUnten + gesamtzug + Zugabzug(lauf) + ptEingabe.breite(2S) / 2S
            Else
                ffpos.ay = ffpos.ay + Zugabzug1(lauf - 1S) + gesamtzug + Zugabzug(lauf) + ptEingabe.breite(2S)
            End If

            ' A horizontal line from x 0 to 1000; as in the vertical case only its direction
            ' matters.
            ffpos.ey = ffpos.ay : ffpos.ax = 0S : ffpos.ex = 1000.0F

            'Schnittpunkte zwischen der Prüfsprosse und den Feldseiten ermitteln und aufnehmen
            schnttiefe = SPR_B_SchnittGlasseite(False, True, 0S, 0S, piSprFeldNr, ffpos, ptSchnitteGlas, anzschn)
            If schnttiefe > 0S Then
                SPR_GlasWaagerecht = schnttiefe
                csFehlerzeile = csFehlerMerk
                Exit Function
            End If

            'Schnittpunkte zwischen der Prüfsprosse und den Sprossen ermitteln und aufnehmen
            schnttiefe = SPR_B_SchnittGlasSprosse("K", piSprFeldNr, ffpos, ptSchnitteGlas, 1S, homwert, anzschngesamt)
            If schnttiefe > 0S Then
                SPR_GlasWaagerecht = schnttiefe
                csFehlerzeile = csFehlerMerk
                Exit Function
            End If
            ' Sortierung der Schnittpunkte
            SPR_B_schnittesortglas(anzschngesamt, ptSchnitteGlas)

            'Aufnehmen aller Schnittpunkte und Kombination mit senkrechter Sprosse
            SPR_B_AufnehmenGlas(2S, piSprFeldNr, ptEingabe, ptSchnitteGlas, anzschngesamt, ffpos, sprptr, spreiz)
        Next
        csFehlerzeile = csFehlerMerk
    End Function
    ''' <summary>
    ''' Glass counterpart of SPR_B_SucheSchnittbeiBogen: an arc bar that divides the glass needs
    ''' two cuts; with fewer the glass cannot be split (error 7). With more, the cut nearest the
    ''' start of vorgabe goes to entry 1 and the other cut nearest its end to entry 2; anz
    ''' becomes 2.
    ''' </summary>
    Public Function SPR_B_SuSchnbeiBogenGlas(ByRef anz As Short, ByRef ptSchnitteGlas() As schnitteglas, ByRef vorgabe As echtkoord) As Short
        Dim csFehlerMerk As Integer = csFehlerzeile : csFehlerzeile = 6174030
        Dim i, a, b As Short
        Dim dMin, d As Single

        SPR_B_SuSchnbeiBogenGlas = 0
        If anz < 2 Then
            SPR_B_SuSchnbeiBogenGlas = 7
            csFehlerzeile = csFehlerMerk
            Exit Function
        End If
        If anz = 2 Then
            csFehlerzeile = csFehlerMerk
            Exit Function
        End If
        ' Two passes: first the cut nearest vorgabe's start, then, excluding it, the cut nearest
        ' its end; e.g. cuts (0,0), (50,0), (100,0) with vorgabe from (10,0) to (90,0) keep (0,0)
        ' and (100,0).
        dMin = Single.MaxValue
        For i = 1 To anz
            d = AbstandAnachB(ptSchnitteGlas(i).seite.xs, ptSchnitteGlas(i).seite.ys, vorgabe.ax, vorgabe.ay)
            If d < dMin Then dMin = d : a = i
        Next i
        dMin = Single.MaxValue
        For i = 1 To anz
            If i <> a Then
                d = AbstandAnachB(ptSchnitteGlas(i).seite.xs, ptSchnitteGlas(i).seite.ys, vorgabe.ex, vorgabe.ey)
                If d < dMin Then dMin = d : b = i
            End If
        Next i
        ' Entry b is cloned before entry 1 is written, because b may be 1, e.g. a = 3 and b = 1.
        Dim zweite = ptSchnitteGlas(b).seite.Clone
        ptSchnitteGlas(1).seite = ptSchnitteGlas(a).seite.Clone
        ptSchnitteGlas(2).seite = zweite
        anz = 2

        csFehlerzeile = csFehlerMerk
    End Function
End Module
