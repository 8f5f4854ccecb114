' Builds the add-on frames for bars of sprossen type 3 and links their corners.
' SPR_VorsatzrahmenFeld first frees every frame whose level and rank match a changed field, then
' creates one overview record per qualifying field and calls SPR_Vorsatzrahmenseiten to turn the
' field's side ring into a ring of frame-side records with their own arcs, offsets and inner
' corner points. SPR_VSR_Eckverbindung then walks each frame twice: SPR_VSR_verbart computes
' corner intersection points and stores them as connection records through SPR_VSR_verbGeruest and
' SPR_VSR_verbsetzen, and SPR_VSR_verbausSystem looks up a corner connection from system data per
' corner and records it with SPR_VSR_updateVerb. Records are freed by setting kz to "F", and the
' SuchinType lookups hand such slots back for reuse. Errors are counted in the global xiFehlanz,
' which callers compare against a saved count.
Option Strict Off
Option Explicit On

Imports Telbetra.Construction.Types
Imports Telbetra.Construction.Text
Imports Telbetra.Construction.Utility
''' <summary>
''' Keeps no state of its own beyond the constants below; every routine reads and writes the shared
''' BS, BS1, SSH and SSK arrays and the csFehlerzeile marker.
''' </summary>
Public Module erf660
    '*****************************************************************************
    ' ERF660.BAS
    ' Erfassungsroutinen (Funktionen und Ds) für Vorsatzrahmen und Sprossen
    '
    '
    '   Routinenübersicht                              Status Version  Datum
    '   SPR_feldseitenptraufheben                          E   1.00.0 05.03.94
    '   SPR_keineSeiteVorsatzsprosse                       E   1.00.0 06.04.94
    '   SPR_vonAenderungbetroffen                          E   1.00.0 05.03.94
    '   SPR_VorsatzrahmenFeld                              E   1.00.0 05.03.94
    '   SPR_Vorsatzrahmenseiten                            E   1.00.0 05.03.94
    '   SPR_VSR_Eckverbindung                              E   1.00.0 05.03.94
    '   SPR_VSR_inSeite                                    E   1.00.0 05.03.94
    '   SPR_VSR_tabindex                                   E   1.00.0 05.03.94
    '   SPR_VSR_updateVerb                                 E   1.00.0 05.03.94
    '   SPR_VSR_verbart                                    E   1.00.0 05.03.94
    '   SPR_VSR_verbaufheben                               E   1.00.0 05.03.94
    '   SPR_VSR_verbausSystem                              E   1.00.0 05.03.94
    '   SPR_VSR_verbGeruest                                E   1.00.0 05.03.94
    '   SPR_VSR_verbholen                                  E   1.00.0 05.03.94
    '   SPR_VSR_verbseiteausSystem                         E   1.00.0 05.03.94
    '   SPR_VSR_verbsetzen                                 E   1.00.0 05.03.94
    '*****************************************************************************
    'Modul-Nr:  6181
    Private Const klModul As Short = 6181
    'ModulID: 6/18/1/000
    Private Const klModulID As Integer = 6181000

    '    SPR_feldseitenptraufheben
    '*****************************************************************************
    ' FUNKTIONSBESCHREIBUNG:
    ' Hebt alle Verbindungen und Bogenzeiger einer Vorsatzrahmenseite auf.
    '
    '<EhHeader>
    Public Sub SPR_feldseitenptraufheben(ByRef piIdx As Short)
        '</EhHeader>
        Dim aktprog As Integer
        'FEHLERBEHANDLUNG
        aktprog = csFehlerzeile
        ' Each routine keeps the caller's marker in aktprog and sets its own code while it runs;
        ' the marker is restored on every exit path, including early exits, so the caller's code
        ' is current again afterwards.
        csFehlerzeile = 6181002

        'BODY
        ' Clearing ptr keeps a second call from freeing an arc slot that has since been reused.
        If BSvssprfeldseite(piIdx).ptr > 0 Then
            BSbogen(BSvssprfeldseite(piIdx).ptr).kz = "F" ' Bogen löschen
            BSvssprfeldseite(piIdx).ptr = 0 ' Zeiger löschen
        End If

        Dim i1 As Short
        For i1 = 1 To 2
            ' vbptr(2) of a side and vbptr(1) of its successor hold the same connection record
            ' (see SPR_VSR_verbGeruest), so freeing a whole ring marks each shared record twice;
            ' marking it "F" a second time changes nothing further.
            If BSvssprfeldseite(piIdx).vbptr(i1) > 0 Then ' Verbindungen löschen
                ' The mask is 8 for the start pointer and 16 for the end pointer. A set bit means
                ' the record lives in BS1akverb and a clear bit means BS1averb, matching the bits
                ' that SPR_VSR_verbGeruest and SPR_VSR_verbsetzen set on the side flag.
                If (Asc_C(BSvssprfeldseite(piIdx).kz) And 8 * i1) = 0 Then
                    BS1averb(BSvssprfeldseite(piIdx).vbptr(i1)).kz = "F"
                Else
                    BS1akverb(BSvssprfeldseite(piIdx).vbptr(i1)).kz = "F"
                End If
                ' Clearing the pointer keeps a later call on the same side from freeing a
                ' connection slot that has since been handed out again.
                BSvssprfeldseite(piIdx).vbptr(i1) = 0
            End If
        Next i1
        ' Only kz changes here; wptr stays intact, so SPR_VorsatzrahmenFeld can still follow the
        ' ring to the next side after this call.
        BSvssprfeldseite(piIdx).kz = "F" ' Vorsatzrahmenseite löschen

        'EXIT
        csFehlerzeile = aktprog
    End Sub

#Region "SPR_keineSeiteVorsatzsprosse"

    '    SPR_keineSeiteVorsatzsprosse (Funktion)
    '*****************************************************************************
    ' FUNKTIONSBESCHREIBUNG:
    ' Prüft, ob alle Seite des übergebenen Feldes keine Vorsatzsprosse ist.
    '
    Public Function SPR_keineSeiteVorsatzsprosse(ByRef piFeldNr As Short) As Boolean
        '</EhHeader>
        Dim aktprog As Integer
        'FEHLERBEHANDLUNG
        aktprog = csFehlerzeile
        csFehlerzeile = 6181004

        'BODY
        SPR_keineSeiteVorsatzsprosse = True

        Dim cursei, startsei As Short
        ' Walks the field's closed side ring from fptr along wptr until it is back at the start;
        ' the ring must be closed or the loop does not end.
        startsei = BSsprfeld(piFeldNr).fptr
        cursei = startsei
        Do
            ' Side numbers above 5000 in magnitude refer to a bar; the sign is dropped and 5000
            ' subtracted, so urseite -5012 leads to bar 12 being checked.
            If System.Math.Abs(BSsprfeldseite(cursei).urseite) > 5000 Then
                If ALLG_SprossenTyp(System.Math.Abs(BSsprfeldseite(cursei).urseite) - 5000) = 3 Then
                    ' Stops at the first side that comes from a type-3 bar; if no side does, the
                    ' result stays True.
                    SPR_keineSeiteVorsatzsprosse = False
                    Exit Do
                End If
            End If
            cursei = BSsprfeldseite(cursei).wptr
        Loop Until (cursei = startsei)

        'EXIT
        csFehlerzeile = aktprog
    End Function
#End Region

#Region "SPR_vonAenderungbetroffen"

    '    SPR_vonAenderungbetroffen (Funktion)
    '*****************************************************************************
    ' FUNKTIONSBESCHREIBUNG:
    ' Prüft übergebenen Vergleich auf Übereinstimmung mit Feldebene und -rang
    ' eines der Felder in der übergebenen Feldliste.
    '
    Public Function SPR_vonAenderungbetroffen(ByRef psVgl As [String], ByRef piAnzind As Short, ByRef piFlgIndex() As Short) As Boolean
        '</EhHeader>
        Dim aktprog As Integer
        'FEHLERBEHANDLUNG
        aktprog = csFehlerzeile
        csFehlerzeile = 6181006

        'BODY
        SPR_vonAenderungbetroffen = False
        Dim i1 As Short
        ' With piAnzind 0 the loop does not run and the result stays False. piFlgIndex is read
        ' from index 1 up to piAnzind.
        For i1 = 1 To piAnzind
            ' Level and rank are joined as strings before comparing, so ebene 2 and rang 3 give
            ' "23"; callers build psVgl the same way.
            If psVgl = CStr(BSfeldueb(piFlgIndex(i1)).ebene) & CStr(BSfeldueb(piFlgIndex(i1)).rang) Then
                SPR_vonAenderungbetroffen = True
                Exit For
            End If
        Next i1

        'EXIT
        csFehlerzeile = aktprog
    End Function
#End Region

#Region "SPR_VorsatzrahmenFeld"

    '    SPR_VorsatzrahmenFeld
    '*****************************************************************************
    ' FUNKTIONSBESCHREIBUNG:
    ' Die Routine erzeugt einen oder mehrere Vorsatzrahmen.
    ' Dazu werden die in der Liste BSfeld enthaltenen Felder als
    ' Vorgabewerte übernommen und in die Struktur BSvssprfeld eingetragen.
    ' Anschließend werden die Vorsatzrahmen generiert.
    '
    '<EhHeader>
    Public Sub SPR_VorsatzrahmenFeld(ByRef piAnzind As Short, ByRef piFlgIndex() As Short)
        '</EhHeader>
        Dim aktprog As Integer
        'FEHLERBEHANDLUNG
        aktprog = csFehlerzeile
        csFehlerzeile = 6181008

        'LOKALE DEKLARATIONEN
        Dim i1, i2, i3, i4, i5, i6, i8 As Short
        ' Indexed by the field index from SPR_indexfeldnummer; a 1 marks a field that already got
        ' a frame in this run, so several type-3 bars in one field yield only one frame.
        Dim flgsprind(BSz.sprueb) As Short 'der geprüften Sprossen
        ' Counts frames per overview field so each new frame gets the next running number rnr,
        ' starting at 1.
        Dim uebzahl(BSz.feldueb) As Short 'der Vorsatzsprossen von Feld
        Dim vgl As [String]

        'BODY
        If CSaftmerk.material.IsWoodAluminum Then
            csFehlerzeile = aktprog
            Exit Sub
        End If
        ' Error count at entry; only errors added during this run trigger the evaluation at the
        ' end.
        i8 = xiFehlanz
        Dim holz As Boolean = CSaftmerk.material.IsWood
        ' Bestehende Rahmen löschen (nur Aenderungsopts)
        For i1 = 1 To BSz.vssprueb
            If BSvssprfeld(i1).kz <> "F" Then
                vgl = CStr(BSvssprfeld(i1).ebene) & CStr(BSvssprfeld(i1).rang)
                ' Only frames whose level and rank belong to one of the changed fields are
                ' deleted; all others stay linked.
                If SPR_vonAenderungbetroffen(vgl, piAnzind, piFlgIndex) Then
                    BSvssprfeld(i1).kz = "F"
                    ' Seitenzeiger löschen
                    If BSvssprfeld(i1).fptr > 0 Then
                        ' Frees every side of the frame's ring with its arc and connections. This
                        ' works only because SPR_feldseitenptraufheben leaves wptr intact.
                        i4 = BSvssprfeld(i1).fptr
                        i3 = i4
                        Do
                            SPR_feldseitenptraufheben(i3)
                            i3 = BSvssprfeldseite(i3).wptr
                        Loop Until (i3 = i4)
                    End If
                End If
            End If
        Next i1

        ' When every overview field is affected, the frame and side arrays are rebuilt from
        ' scratch after the freeing loop above, so the arcs and connections they pointed at were
        ' already released.
        If piAnzind = BSz.feldueb Then
            BSz.vssprueb = 0
            ReDim BSvssprfeld(1)
            Initialize(BSvssprfeld)
            BSz.vssprfeld = 0
            ReDim BSvssprfeldseite(1)
            Initialize(BSvssprfeldseite)
        End If

        For i1 = 1 To BSz.sprosse
            ' Vorsatzrahmen für Vorsatzsprosse erforderlich?
            If BSspr(i1).kz <> "F" Then
                If ALLG_SprossenTyp(i1) = 3 Then
                    ' The character code of the first character of the bar's field number serves
                    ' as the index into BSfeldueb.
                    i2 = Asc_C(Left(CStr(BSspr(i1).feldnr), 1))
                    vgl = CStr(BSfeldueb(i2).ebene) & CStr(BSfeldueb(i2).rang)
                    If SPR_vonAenderungbetroffen(vgl, piAnzind, piFlgIndex) Then
                        ' Bit 32 of the bar's flag is passed as the second argument of the field
                        ' lookup.
                        i4 = SPR_indexfeldnummer(CStr(BSspr(i1).feldnr), Not ((Asc_C(BSspr(i1).kz) And 32) = 0), False)
                        ' Fields already bounded by a type-3 side get no frame.
                        If SPR_keineSeiteVorsatzsprosse(i4) Then
                            ' ueberlauf auschliessen
                            If flgsprind(i4) = 0 Then
                                ' A nonzero index is a free slot that gets a fresh record; zero
                                ' means the overview array grows by one and the new last index is
                                ' used.
                                i5 = SuchinType_BSvssprfeld()
                                If i5 = 0 Then
                                    BSz.vssprueb = BSz.vssprueb + 1
                                    ReDim Preserve BSvssprfeld(BSz.vssprueb)
                                    BSvssprfeld(BSz.vssprueb) = New Types.Tvorsatzrahmenueberblick()
                                    i5 = BSz.vssprueb
                                Else
                                    BSvssprfeld(i5) = New Types.Tvorsatzrahmenueberblick()
                                End If
                                BSvssprfeld(i5).ebene = BSfeldueb(i2).ebene
                                BSvssprfeld(i5).rang = BSfeldueb(i2).rang
                                uebzahl(i2) = uebzahl(i2) + 1
                                BSvssprfeld(i5).rnr = uebzahl(i2)
                                BSvssprfeld(i5).feldnr = i4
                                i6 = 1
                                ' Bit 128 of the bar type selects variant slot 2 instead of slot
                                ' 1.
                                If (Asc_C(BSspr(i1).kztyp) And 128) = 128 Then ' Glasleiste ?
                                    i6 = 2
                                    'Für Glasleisten variante[2]; ansonsten variante[1]
                                End If

                                BSvssprfeld(i5).varnr = BSsprbenutzer(SPR_IndexBenutzerAusBSspr(i1)).daten.variante(i6) ' Variante
                                ' A missing variant records an error and Exit For abandons all
                                ' remaining bars; the rise in xiFehlanz then keeps corner
                                ' connections from being built below.
                                If BSvssprfeld(i5).varnr = 0 Then
                                    ALLG_FEHL_aufnehmen(2, 400, 0, "", 650, False)
                                    Exit For
                                Else
                                    If holz Then
                                        ' Wood maps the variant to its system through qptr2, and a
                                        ' zero system is an error. Other materials use the variant
                                        ' number itself as the SSKsprvar index.
                                        BSvssprfeld(i5).sysptr = SSHsprvar(BSvssprfeld(i5).varnr).qptr2 ' Systempointer
                                        If BSvssprfeld(i5).sysptr = 0 Then
                                            ALLG_FEHL_aufnehmen(2, 400, 0, "", 650, False)
                                            Exit For
                                        End If
                                    Else
                                        BSvssprfeld(i5).sysptr = BSvssprfeld(i5).varnr
                                    End If
                                End If
                                ' Set before the sides are generated, so a second type-3 bar in
                                ' the same field is skipped even if generation reports an error.
                                flgsprind(i4) = 1
                                '
                                SPR_Vorsatzrahmenseiten(holz, i4, i5)
                            End If
                        End If
                    End If
                End If
            End If
        Next i1

        ' Any new error adds a summary error and evaluates the list. Otherwise corners are built
        ' for every live frame, including frames this run did not touch.
        If xiFehlanz > i8 Then
            ALLG_FEHL_aufnehmen(2, 400, 0, "", 578, False)
            ALLG_FEHL_auswerten(0)
        Else
            SPR_VSR_Eckverbindung(-1)
        End If
        ' Catches errors raised while corner connections were being built.
        If xiFehlanz > i8 Then
            ALLG_FEHL_auswerten(0)
        End If

        'EXIT
        csFehlerzeile = aktprog
    End Sub
#End Region

#Region "SPR_Vorsatzrahmenseiten"

    '    SPR_Vorsatzrahmenseiten
    '*****************************************************************************
    ' FUNKTIONSBESCHREIBUNG:
    ' Die Routine generiert einen Vorsatzrahmen.
    '
    '<EhHeader>
    Public Sub SPR_Vorsatzrahmenseiten(ByRef pbHolz As Boolean, ByRef piFeldNr As Short, ByRef piIdx As Short)
        '</EhHeader>
        Dim aktprog As Integer
        'FEHLERBEHANDLUNG
        aktprog = csFehlerzeile
        csFehlerzeile = 6181010

        'LOKALE DEKLARATIONEN
        Dim i1, i3, i4, i5, i7 As Short
        Dim ptr As Short
        Dim bogptr As Short
        Dim lageholz As Short
        Dim kb(1) As koordinatenfeld

        'BODY
        Initialize(kb)

        ' The system pointer drives the offsets below; with 0, all offsets stay 0 and widths are
        ' not set.
        ptr = BSvssprfeld(piIdx).sysptr
        i4 = 0
        i5 = BSsprfeld(piFeldNr).fptr
        i3 = i5
        ' Copies the field's side ring into kb(1..i4). Each entry runs from its side's start point
        ' to the start point of the successor, so the end of one entry equals the start of the
        ' next.
        Do
            i4 = i4 + 1
            ReDim Preserve kb(i4)
            Initialize(kb)
            i1 = BSsprfeldseite(i3).wptr
            kb(i4).kz = Chr(0)
            kb(i4).koord.ax = BSsprfeldseite(i3).ax
            kb(i4).koord.ay = BSsprfeldseite(i3).ay
            kb(i4).koord.ex = BSsprfeldseite(i1).ax
            kb(i4).koord.ey = BSsprfeldseite(i1).ay
            ' The direction code from Richtung is stored as a character.
            kb(i4).kurs = ChrW(Richtung(kb(i4).koord.ax, kb(i4).koord.ay, kb(i4).koord.ex, kb(i4).koord.ey, 0))
            kb(i4).typ = BSsprfeldseite(i3).typ
            kb(i4).ptr = BSsprfeldseite(i3).ptr
            kb(i4).abzug = 0
            ' Keeps the original side number, which becomes iSnr of the frame side.
            kb(i4).snr = BSsprfeldseite(i3).urseite
            i3 = i1
        Loop Until (i3 = i5)

        ' Dummerad-Kreis, Seltsame Verbinder bei Kreis.
        If i4 = 1 And kb(i4).typ = "k" Then
            kb(i4).kurs = "9"
            kb(i4).koord.ax = BSbogen(kb(i4).ptr).mpx - BSbogen(kb(i4).ptr).radius
            kb(i4).koord.ay = BSbogen(kb(i4).ptr).mpy
            kb(i4).koord.ex = BSbogen(kb(i4).ptr).mpx + BSbogen(kb(i4).ptr).radius
            kb(i4).koord.ey = BSbogen(kb(i4).ptr).mpy
        End If

        For i3 = 1 To i4
            ' Cyclic successor and predecessor. For i4 = 4, side 4 gets wptr 1 and zptr 3, and
            ' side 1 gets zptr (1+2) Mod 4 + 1 = 4.
            i1 = (i3 Mod i4) + 1
            i5 = ((i3 + i4 - 2) Mod i4) + 1

            ' VORSATZROSETTE
            kb(i3).wptr = i1
            kb(i3).zptr = i5
            kb(i3).abzug = 0


            ' Nach FrontPrinzip zu betrachten
            If ptr > 0 Then
                ' The offset is negative. For wood it is the eflg value reached from the system's
                ' profile for the side's position (qptr, then aptr). For plastic it is eMass plus
                ' the width of the standard profile in slot 3.
                If pbHolz Then
                    ' HOLZ
                    lageholz = ALLG_BestimmeLageHolz(CStr(kb(i3).kurs), kb(i3).koord)
                    If SSHvssys(ptr).qptr(lageholz) > 0 Then
                        If SSHsprrq(SSHvssys(ptr).qptr(lageholz)).aptr > 0 Then
                            kb(i3).abzug = -SSHsprra(SSHsprrq(SSHvssys(ptr).qptr(lageholz)).aptr).eflg
                        End If
                    End If
                Else
                    ' KUNSTSTOFF
                    If SSKsprvar(ptr).iStdPtr(3) > 0 Then
                        kb(i3).abzug = -SSKsprvar(ptr).eMass - SSKhp(SSKhpv(SSKsprvar(ptr).iStdPtr(3)).iPtrHP).eBreite
                    End If
                End If
                ' Vorsatzleiste Minus Systemeigener Anschlag vom ueberschlagrand
                '                ist schon in ; abzeiger; enthalten
            End If

        Next i3

        ' The side count includes every kb entry, including those later skipped by bit 1.
        BSvssprfeld(piIdx).anz = i4

        ' The first corner pass works on the field's own outline with the offsets in abzug; it
        ' fills berech and may set bit 1 in kz for sides that get no record.
        ALLG_koord(i4, kb, False, False, False)
        ' Tests the total error count, so an error left over from earlier calls also suppresses
        ' side creation.
        If xiFehlanz = 0 Then
            ' Maps each kb index to the side record created for it; entries skipped by bit 1 keep
            ' 0.
            Dim iSeite1(i4) As Short
            For i3 = 1 To i4

                If (Asc_C(kb(i3).kz) And 1) = 0 Then
                    ' Same slot reuse rule as for overview records: 0 grows BSvssprfeldseite by
                    ' one, and a nonzero index gets a fresh record.
                    i7 = SuchinType_BSvssprfeldseite()

                    If i7 = 0 Then
                        BSz.vssprfeld = BSz.vssprfeld + 1
                        ReDim Preserve BSvssprfeldseite(BSz.vssprfeld)
                        Initialize(BSvssprfeldseite)
                        i7 = BSz.vssprfeld
                    Else
                        BSvssprfeldseite(i7) = New Types.Tvorsatzrahmenseite()
                    End If
                    iSeite1(i3) = i7
                    ' The frame's ring starts at the record made for kb side 1.
                    If i3 = 1 Then
                        BSvssprfeld(piIdx).fptr = i7
                    End If

                    With BSvssprfeldseite(i7) ' Werte eintragen
                        .kz = " "
                        .iSnr = kb(i3).snr ' Urseiten-Nummer
                        .typ = kb(i3).typ
                        .kurs = kb(i3).kurs
                        .ax = kb(i3).berech.ax
                        .ay = kb(i3).berech.ay
                    End With

                    ' Arc sides get their own arc record from BOG_zeigerholen rather than sharing
                    ' the field's arc, because SPR_feldseitenptraufheben frees the frame side's
                    ' arc.
                    If kb(i3).ptr > 0 Then
                        i5 = 0
                        bogptr = BOG_zeigerholen(i5)
                        BSbogen(bogptr).kz = BSbogen(kb(i3).ptr).kz
                        BSbogen(bogptr).vorrang = BSbogen(kb(i3).ptr).vorrang
                        BSbogen(bogptr).mpx = BSbogen(kb(i3).ptr).mpx
                        BSbogen(bogptr).mpy = BSbogen(kb(i3).ptr).mpy
                        ' Because abzug is negative, type "a" arcs shrink and other arcs grow.
                        ' With radius 400 and abzug -20, "a" gives 380 and the other types give
                        ' 420.
                        If BSvssprfeldseite(i7).typ = "a" Then
                            BSbogen(bogptr).radius = BSbogen(kb(i3).ptr).radius + kb(i3).abzug
                        Else
                            BSbogen(bogptr).radius = BSbogen(kb(i3).ptr).radius - kb(i3).abzug
                        End If
                        BSvssprfeldseite(i7).ptr = bogptr
                    End If

                    If ptr > 0 Then
                        If pbHolz Then
                            ' HOLZ
                            lageholz = ALLG_BestimmeLageHolz(CStr(kb(i3).kurs), kb(i3).koord)
                            ' Wood takes the profile pointer and width for the side's position
                            ' from the system. Plastic uses the slot-3 standard profile, and its
                            ' width only when that slot is set.
                            BSvssprfeldseite(i7).stdptr = SSHvssys(ptr).qptr(lageholz)
                            BSvssprfeldseite(i7).breite = SSHvssys(ptr).breite(lageholz)
                        Else
                            ' KUNSTSTOFF
                            BSvssprfeldseite(i7).stdptr = SSKsprvar(ptr).iStdPtr(3)
                            If SSKsprvar(ptr).iStdPtr(3) > 0 Then
                                BSvssprfeldseite(i7).breite = SSKhp(SSKhpv(SSKsprvar(ptr).iStdPtr(3)).iPtrHP).eBreite
                            End If
                        End If
                    End If

                End If

            Next i3

            ' Ins Sechserkoord umlegen
            For i3 = 1 To i4
                ' The second pass takes the computed points as the new outline, the frame's own
                ' arcs, and the profile width as the offset, so the results give the frame's inner
                ' edge.
                kb(i3).koord = kb(i3).berech.Clone()
                kb(i3).ptr = BSvssprfeldseite(iSeite1(i3)).ptr
                kb(i3).abzug = BSvssprfeldseite(iSeite1(i3)).breite
            Next i3

            ' Koord-Ecken-Bestimmung
            ALLG_koord(i4, kb, False, False, False)
            ' Polygonkorrektur
            ALLG_koordkorrektur(i4, kb, 1, False, False, False)

            ' Zurücktransformieren ins Vorsatzrahmenseitenarray BSvssprfeldseite
            For i3 = 1 To i4
                ' Relinks the ring with the successor order left in kb by the corner routines,
                ' translated to record indices through iSeite1.
                BSvssprfeldseite(iSeite1(i3)).wptr = iSeite1(kb(i3).wptr)
                If (Asc_C(kb(i3).kz) And 1) = 0 Then
                    ' Inner corner points ix and iy are what SPR_VSR_verbGeruest uses as the
                    ' frame's inner edge.
                    BSvssprfeldseite(iSeite1(i3)).ix = kb(i3).berech.ax
                    BSvssprfeldseite(iSeite1(i3)).iy = kb(i3).berech.ay
                Else
                    ALLG_SetzeBit(BSvssprfeldseite(iSeite1(i3)).kz, 1, 1)
                End If
            Next i3

        End If

        'EXIT
        csFehlerzeile = aktprog
    End Sub
#End Region

#Region "SPR_VSR_Eckverbindung"

    '    SPR_VSR_Eckverbindung
    '*****************************************************************************
    ' FUNKTIONSBESCHREIBUNG:
    ' Die Routine verbindet alle vorhandenen Seiten.
    '
    '<EhHeader>
    Public Sub SPR_VSR_Eckverbindung(ByRef piDummy As Short)
        '</EhHeader>
        Dim aktprog As Integer
        'FEHLERBEHANDLUNG
        aktprog = csFehlerzeile
        csFehlerzeile = 6181012

        'LOKALE DEKLARATIONEN
        Dim i1 As Short

        'BODY
        For i1 = 1 To BSz.vssprueb
            ' Verbindung aller vorhandenen Seitensätze eines VSR-Feldes
            If BSvssprfeld(i1).kz <> "F" Then
                ' Geometry comes first for each frame. The test uses the total error count, so any
                ' error stops all remaining frames and skips their system lookup.
                SPR_VSR_verbart(BSvssprfeld(i1).anz, BSvssprfeld(i1).fptr)
                If xiFehlanz > 0 Then
                    csFehlerzeile = aktprog
                    Exit Sub
                End If
                ' System lookup needs the connection records that SPR_VSR_verbart just created,
                ' since it reads vbptr(2) and the table bit of each side.
                SPR_VSR_verbausSystem(BSvssprfeld(i1).sysptr, BSvssprfeld(i1).anz, BSvssprfeld(i1).fptr)
            End If
        Next i1

        'EXIT
        csFehlerzeile = aktprog
    End Sub
#End Region

#Region "SPR_VSR_inSeite"

    '    SPR_VSR_inSeite (Funktion)
    '*****************************************************************************
    ' FUNKTIONSBESCHREIBUNG:
    '   Die Funktion stellt fest, ob ein Punkt auf einer Seite bzw. einem Kreis/Bogen liegt.
    '
    '<EhHeader>
    Public Function SPR_VSR_inSeite(ByVal psTyp As [String], ByVal piBogPtr As Integer, ByVal ptKoord As echtkoord, ByVal peX As Double, ByVal peY As Double) As Boolean
        '</EhHeader>
        Dim aktprog As Integer
        'FEHLERBEHANDLUNG
        aktprog = csFehlerzeile
        csFehlerzeile = 6181014

        'LOKALE DEKLARATIONEN
        'BODY
        SPR_VSR_inSeite = False
        ' A straight side is checked only along one axis: the y range if the side is vertical,
        ' else the x range. The point is taken to lie on the line already, as when it comes from
        ' an intersection with that side.
        If psTyp = "l" Then
            If ptKoord.ax = ptKoord.ex Then
                If Minimum(ptKoord.ay, ptKoord.ey) <= peY And peY <= Maximum(ptKoord.ay, ptKoord.ey) Then
                    SPR_VSR_inSeite = True
                End If
            Else
                If Minimum(ptKoord.ax, ptKoord.ex) <= peX And peX <= Maximum(ptKoord.ax, ptKoord.ex) Then
                    SPR_VSR_inSeite = True
                End If
            End If
        Else
            ' Arc sides are tested against the arc's centre from BSbogen and the side's end
            ' points.
            If PunktinBogen("O", psTyp, CDbl(BSbogen(piBogPtr).mpx), CDbl(BSbogen(piBogPtr).mpy), CDbl(ptKoord.ax), CDbl(ptKoord.ay), CDbl(ptKoord.ex), CDbl(ptKoord.ey), peX, peY) Then
                SPR_VSR_inSeite = True
            End If
        End If

        'EXIT
        csFehlerzeile = aktprog
    End Function
#End Region

#Region "SPR_VSR_tabindex"

    '    SPR_VSR_tabindex (Funktion)
    '*****************************************************************************
    ' FUNKTIONSBESCHREIBUNG:
    ' die funktion erzeugt einen neuen verbindungsblock und liefert den zeiger zurueck
    '
    '<EhHeader>
    Public Function SPR_VSR_tabindex(ByRef piWas As Short) As Short
        '</EhHeader>
        Dim aktprog As Integer
        'FEHLERBEHANDLUNG
        aktprog = csFehlerzeile
        csFehlerzeile = 6181016

        'LOKALE DEKLARATIONEN
        Dim index As Short

        'BODY
        Select Case piWas
            ' Kind 1 returns a slot in BS1averb and kind 2 a slot in BS1akverb; any other value
            ' returns 0. A free slot is reinitialised, otherwise the table grows. For example,
            ' with BS1z.averb = 5 and no free slot, the table grows to 6 and 6 is returned.
            Case 1 ' Eckverbindung
                index = SuchinType_BSaverb(BS1averb, BS1z.averb)
                If index = 0 Then
                    BS1z.averb = BS1z.averb + 1
                    ReDim Preserve BS1averb(BS1z.averb)
                    Initialize(BS1averb)
                    index = BS1z.averb
                Else
                    TypeInit(index, BS1averb)
                End If

            Case 2 ' Winkelhalter
                index = SuchinType_BSakverb(BS1akverb, BS1z.akverb)
                If index = 0 Then
                    BS1z.akverb = BS1z.akverb + 1
                    ReDim Preserve BS1akverb(BS1z.akverb)
                    Initialize(BS1akverb)
                    index = BS1z.akverb
                Else
                    TypeInit(index, BS1akverb)
                End If
        End Select

        SPR_VSR_tabindex = index

        'EXIT
        csFehlerzeile = aktprog
    End Function
#End Region

#Region "SPR_VSR_updateVerb"

    '    SPR_VSR_updateVerb
    '*****************************************************************************
    ' FUNKTIONSBESCHREIBUNG:
    ' Die Routine testet die Verbindungsart und ordnet diese der Verbindungsstruktur zu.
    '
    '<EhHeader>
    Public Sub SPR_VSR_updateVerb(ByRef pbPruefeVerbSegment As [Boolean], ByRef piVbptr As Short, ByRef piBitwert As Short, ByRef piEckVbPtr As Short)
        '</EhHeader>
        Dim aktprog As Integer
        'FEHLERBEHANDLUNG
        aktprog = csFehlerzeile
        csFehlerzeile = 6181018

        'LOKALE DEKLARATIONEN
        Dim vbtyp As Short
        Dim PruefVerbSeg As [Boolean]

        'BODY
        If piEckVbPtr = 0 Then
            ' Einfach loeschen
            Select Case piBitwert
                Case 0
                    BS1averb(piVbptr).ptr = 0
                Case 16
                    BS1akverb(piVbptr).ptr = 0
            End Select
            csFehlerzeile = aktprog
            Exit Sub
        End If
        ' Only wood enables the check against the allowed mask; for plastic PruefVerbSeg stays
        ' False and the system connection is always taken.
        If CSaftmerk.material.IsWood Then
            vbtyp = Val(SSHfeckvb(piEckVbPtr).typ)
            PruefVerbSeg = True
        Else
            vbtyp = Val(SSKeckvb(piEckVbPtr).sTyp)
        End If

        Select Case piBitwert
            Case 0
                ' The allowed mask has bit (vbtyp - 1) for each permitted connection type. For
                ' vbtyp 3 the bit is 4, and if it is clear the connection falls back to
                ' segmans(3).
                If (BS1averb(piVbptr).erlaubt And (2 ^ (vbtyp - 1))) = 0 And PruefVerbSeg = True Then
                    BS1averb(piVbptr).ptr = CSaftmerk.segmans(3) ' Kleb
                Else
                    BS1averb(piVbptr).ptr = piEckVbPtr
                End If
            Case 8, 16
                If (BS1akverb(piVbptr).erlaubt And (2 ^ (vbtyp - 1))) = 0 And PruefVerbSeg = True Then
                    BS1akverb(piVbptr).ptr = CSaftmerk.segmans(3) ' Kleb
                Else
                    BS1akverb(piVbptr).ptr = piEckVbPtr
                End If
        End Select

        'EXIT
        csFehlerzeile = aktprog
    End Sub
#End Region

#Region "SPR_VSR_verbart"

    '    SPR_VSR_verbart
    '*****************************************************************************
    ' FUNKTIONSBESCHREIBUNG:
    ' Die Verbindungsart wird bestimmt und
    ' die Verbindungslange werden ueberprueft.
    '
    '<EhHeader>
    Public Sub SPR_VSR_verbart(ByRef piFanz As Short, ByVal piStart As Short)
        '</EhHeader>
        Dim aktprog As Integer
        'FEHLERBEHANDLUNG
        aktprog = csFehlerzeile
        csFehlerzeile = 6181020

        'LOKALE DEKLARATIONEN
        Dim i2, i3, i4, i5 As Short

        'BODY
        If piStart = 0 Then
            csFehlerzeile = aktprog
            Exit Sub
        End If

        i3 = piStart
        ' A start side flagged with bit 1 is replaced by the next unflagged side. The loop below
        ' stops when it comes back to that side; piStart is passed by value, so the caller's value
        ' stays as it was.
        If Asc_C(BSvssprfeldseite(i3).kz) And 1 Then ' Bogen
            i5 = 1
            i3 = ALLG_NachfolgerSprRahmen(i3, i5, BSvssprfeldseite)
            piStart = i3
        End If

        Dim i6 As Short
        Do
            ' A one-sided frame has no corners.
            If piFanz = 1 Then
                Exit Do
            End If
            i5 = 1
            ' i4 is the next side and i2 the one after it, both taken with
            ' ALLG_NachfolgerSprRahmen. i6 is the raw ring successor; when it differs from i4, a
            ' side lies between them and SPR_VSR_verbGeruest builds a bracket connection instead
            ' of a plain corner.
            i4 = ALLG_NachfolgerSprRahmen(i3, i5, BSvssprfeldseite)
            i5 = 1
            i2 = ALLG_NachfolgerSprRahmen(i4, i5, BSvssprfeldseite)
            i6 = BSvssprfeldseite(i3).wptr
            SPR_VSR_verbGeruest(i3, i4, i6, i2) ' Verbindungsgeruest
            If xiFehlanz > 0 Then
                csFehlerzeile = aktprog
                Exit Sub
            End If
            i3 = i4
        Loop Until (i3 = piStart)

        'EXIT
        csFehlerzeile = aktprog
    End Sub
#End Region

#Region "SPR_VSR_verbaufheben"

    '    SPR_VSR_verbaufheben
    '*****************************************************************************
    ' FUNKTIONSBESCHREIBUNG:
    ' die Funktion loescht eine Verbindung
    '
    '<EhHeader>
    Public Sub SPR_VSR_verbaufheben(ByVal piVbptr As Integer, ByVal piVbArt As Integer)
        '</EhHeader>
        Dim aktprog As Integer
        'FEHLERBEHANDLUNG
        aktprog = csFehlerzeile
        csFehlerzeile = 6181022

        'BODY
        Select Case piVbArt
            ' Art 0 frees a corner record and 8 or 16 frees a bracket record; any other value
            ' frees nothing.
            Case 0 ' Eckverbindung
                BS1averb(piVbptr).kz = "F"

            Case 8, 16
                BS1akverb(piVbptr).kz = "F"
        End Select

        'EXIT
        csFehlerzeile = aktprog
    End Sub
#End Region

#Region "SPR_VSR_verbausSystem"

    '    SPR_VSR_verbausSystem
    '*****************************************************************************
    ' FUNKTIONSBESCHREIBUNG:
    ' Die Verbindungen werden aus den Systemdaten geholt.
    '
    '<EhHeader>
    Public Sub SPR_VSR_verbausSystem(ByRef piSysPtr As Short, ByRef piFanz As Short, ByVal piStart As Short) 'sind am Abschluss nicht dran.
        '</EhHeader>
        Dim aktprog As Integer
        'FEHLERBEHANDLUNG
        aktprog = csFehlerzeile
        csFehlerzeile = 6181024

        'LOKALE DEKLARATIONEN
        Dim i1, i2, i3, i5 As Short

        'BODY
        i2 = piStart
        ' Same start-side adjustment and corner walk as in SPR_VSR_verbart, so each corner visited
        ' there gets its system connection here. This loop does not stop on errors.
        If Asc_C(BSvssprfeldseite(i2).kz) And 1 Then
            i5 = 1
            i2 = ALLG_NachfolgerSprRahmen(i2, i5, BSvssprfeldseite)
            piStart = i2
        End If
        Do
            If piFanz = 1 Then
                Exit Do
            End If
            i5 = 1
            i1 = ALLG_NachfolgerSprRahmen(i2, i5, BSvssprfeldseite)
            i5 = 1
            i3 = ALLG_NachfolgerSprRahmen(i1, i5, BSvssprfeldseite)
            SPR_VSR_verbseiteausSystem(piSysPtr, i2, i1, i3)
            i2 = i1
        Loop Until (i2 = piStart)

        'EXIT
        csFehlerzeile = aktprog
    End Sub
#End Region

#Region "SPR_VSR_verbGeruest"

    '    SPR_VSR_verbGeruest
    '*****************************************************************************
    ' FUNKTIONSBESCHREIBUNG:
    '   Routine setzt das Verbindungsgeruest bei der Eckverbindung fest.
    '
    ' PARAMETERÜBERGABE:   k  = Index von BSvssprfeldseite
    '   n  = Index von BSvssprfeldseite (k = Start, n = erster Rahmen)
    '   w  = Index von BSvssprfeldseite (n = Start, w = ?)
    '   nn = Index von BSvssprfeldseite (w = Start, Endseite)
    '<EhHeader>
    Public Sub SPR_VSR_verbGeruest(ByRef k As Short, ByRef n As Short, ByRef w As Short, ByRef nn As Short)
        '</EhHeader>
        Dim aktprog As Integer
        'FEHLERBEHANDLUNG
        aktprog = csFehlerzeile
        csFehlerzeile = 6181026

        'LOKALE DEKLARATIONEN
        Dim rz As Short
        Dim pexn(2) As Short
        Dim ikborist, nnborist As [Boolean]
        Dim xpunkt(3), ypunkt(3) As Single
        Dim xpunkt1(6), ypunkt1(6) As Single
        Dim klbrpk As New Types.echtkoord
        Dim vsrpk As New Types.echtkoord
        Dim klbrpk1 As New Types.echtkoord
        Dim vsrpk1 As New Types.echtkoord
        Dim rf As New Types.echtkoord
        Dim klbr As Single
        Dim pexn1(10) As Short

        'BODY
        With CSaftmerk
            ' Bit 32 of merkmal10 is set only around the intersection calls where one side is
            ' straight and the other an arc, and it is cleared after each of them so the setting
            ' never reaches the next call.
            ALLG_SetzeBit(.merkmal10, CInt(2 ^ 5), 0)
        End With


        ' ikborist: k straight and n an arc of type i or k. nnborist: the reverse.
        ikborist = (BSvssprfeldseite(k).typ = "l" And InStr("ik", CStr(BSvssprfeldseite(n).typ)) > 0)
        nnborist = False
        If InStr("ik", CStr(BSvssprfeldseite(k).typ)) > 0 And BSvssprfeldseite(n).typ = "l" Then nnborist = True

        ' klbrpk and klbrpk1 are the outer edges of k and n taken from the ax and ay corner
        ' points; vsrpk and vsrpk1 are the matching inner edges from ix and iy.
        With klbrpk
            .ax = BSvssprfeldseite(k).ax
            .ay = BSvssprfeldseite(k).ay
            .ex = BSvssprfeldseite(n).ax
            .ey = BSvssprfeldseite(n).ay
        End With

        With vsrpk
            .ax = BSvssprfeldseite(k).ix       ' LB zu LB
            .ay = BSvssprfeldseite(k).iy
            .ex = BSvssprfeldseite(n).ix
            .ey = BSvssprfeldseite(n).iy
        End With

        With klbrpk1
            .ax = BSvssprfeldseite(n).ax
            .ay = BSvssprfeldseite(n).ay
            .ex = BSvssprfeldseite(nn).ax
            .ey = BSvssprfeldseite(nn).ay
        End With
        With vsrpk1
            .ax = BSvssprfeldseite(n).ix     ' LB zu LB in VSR
            .ay = BSvssprfeldseite(n).iy
            .ex = BSvssprfeldseite(nn).ix
            .ey = BSvssprfeldseite(nn).iy
        End With
        ' Point 1 is the inner corner where k meets n.
        xpunkt1(1) = vsrpk.ex
        ypunkt1(1) = vsrpk.ey

        ' Result of the perpendicular test between k and n; it becomes bit 128 of the record flag
        ' in SPR_VSR_verbsetzen and affects the allowed mask there.
        pexn1(8) = CShort(ALLG_SeiteSenkrechtbzglSeite(CStr(BSvssprfeldseite(k).typ), CStr(BSvssprfeldseite(k).kurs), klbrpk, CStr(BSvssprfeldseite(n).typ), CStr(BSvssprfeldseite(n).kurs), klbrpk1))

        ' With a side between k and n, point 2 is the intersection of their outer edges. Without
        ' one, point 2 is simply n's outer start point.
        If w <> n Then
            If Verschiebungsschnitt(" ", BSvssprfeldseite(k).typ, BSvssprfeldseite(k).kurs, klbrpk, BSvssprfeldseite(k).ptr, 0, BSvssprfeldseite(n).typ, BSvssprfeldseite(n).kurs, klbrpk1, BSvssprfeldseite(n).ptr, 0, 0, xpunkt, ypunkt, rz, pexn) = 1 Then
                xpunkt1(2) = ALLG_Runden(xpunkt(1), 3)
                ypunkt1(2) = ALLG_Runden(ypunkt(1), 3)
            Else
                pexn1(1) = -1
            End If
        Else
            xpunkt1(2) = klbrpk1.ax
            ypunkt1(2) = klbrpk1.ay
        End If

        ' The arc width is passed as an offset only when n is an arc; for straight n it is 0.
        klbr = 0
        If BSvssprfeldseite(n).typ <> "l" Then
            klbr = BSvssprfeldseite(n).breite
        End If
        If nnborist Then
            With CSaftmerk
                ALLG_SetzeBit(.merkmal10, CInt(2 ^ 5), 1)
            End With
        End If

        ' Point 3 is the intersection of k's outer edge with n's inner edge; a failure sets flag
        ' 2.
        If Verschiebungsschnitt(" ", BSvssprfeldseite(k).typ, BSvssprfeldseite(k).kurs, klbrpk, BSvssprfeldseite(k).ptr, 0, BSvssprfeldseite(n).typ, BSvssprfeldseite(n).kurs, vsrpk1, BSvssprfeldseite(n).ptr, klbr, 0, xpunkt, ypunkt, rz, pexn) = 1 Then
            xpunkt1(3) = ALLG_Runden(xpunkt(1), 3)
            ypunkt1(3) = ALLG_Runden(ypunkt(1), 3)
        Else
            pexn1(2) = -1
        End If

        With CSaftmerk
            ALLG_SetzeBit(.merkmal10, CInt(2 ^ 5), 0)
        End With

        klbr = 0
        If BSvssprfeldseite(k).typ <> "l" Then
            klbr = BSvssprfeldseite(k).breite
        End If
        If ikborist Then
            With CSaftmerk
                ALLG_SetzeBit(.merkmal10, CInt(2 ^ 5), 1)
            End With
        End If
        ' Point 4 is the intersection of k's inner edge with n's outer edge, offset by k's width
        ' when k is an arc; a failure sets flag 3.
        If Verschiebungsschnitt(" ", BSvssprfeldseite(k).typ, BSvssprfeldseite(k).kurs, vsrpk, BSvssprfeldseite(k).ptr, klbr, BSvssprfeldseite(n).typ, BSvssprfeldseite(n).kurs, klbrpk1, BSvssprfeldseite(n).ptr, 0, 0, xpunkt, ypunkt, rz, pexn) = 1 Then
            xpunkt1(4) = ALLG_Runden(xpunkt(1), 3)
            ypunkt1(4) = ALLG_Runden(ypunkt(1), 3)
        Else
            pexn1(3) = -1
        End If

        With CSaftmerk
            ALLG_SetzeBit(.merkmal10, CInt(2 ^ 5), 0)
        End With

        '  ENDE DER VORSATZ-ROSETTE
        '  Korrekturabfragen
        If pexn1(1) <> False Then
            If pexn1(2) <> False Then
                If pexn1(3) <> False Then
                    ALLG_FEHL_aufnehmen(2, 400, 0, "", 650, False)
                    csFehlerzeile = aktprog
                    Exit Sub
                End If
            End If
        End If

        ' Checks on which side point 3, or point 4 if point 3 failed, lies relative to the line
        ' from the inner corner to point 2. Flag 10 becomes bit 16 of a corner record or bit 2 of
        ' a bracket record's fz.
        If pexn1(2) = False Then
            If Chr(Vonrechtsoderlinks("O", Asc(" "), vsrpk.ex, vsrpk.ey, xpunkt1(2), ypunkt1(2), xpunkt1(3), ypunkt1(3))) <> "L" Then
                pexn1(10) = -1
            End If
        Else
            If pexn1(3) = False Then
                If Chr(Vonrechtsoderlinks("O", Asc(" "), vsrpk.ex, vsrpk.ey, xpunkt1(2), ypunkt1(2), xpunkt1(4), ypunkt1(4))) = "L" Then
                    pexn1(10) = -1
                End If
            End If
        End If

        ' Plain corner: a BS1averb record is stored on k's end pointer and shared as n's start
        ' pointer.
        If w = n Then
            SPR_VSR_verbsetzen("E", BSvssprfeldseite(k).kz, BSvssprfeldseite(k).vbptr(2), 0, xpunkt1, ypunkt1, 0, pexn1) ' Eckverbindung
            BSvssprfeldseite(n).vbptr(1) = BSvssprfeldseite(k).vbptr(2)
        Else
            ' rf is the outer edge of the intermediate side w, from its start to its ring
            ' successor.
            rf.ax = BSvssprfeldseite(w).ax
            rf.ay = BSvssprfeldseite(w).ay
            rf.ex = BSvssprfeldseite(BSvssprfeldseite(w).wptr).ax
            rf.ey = BSvssprfeldseite(BSvssprfeldseite(w).wptr).ay
            klbr = 0
            ' Point 5 lies where w meets n's inner edge. Flag 6 stays -1 unless the point lies on
            ' w, and flag 4 marks a failed intersection.
            If Verschiebungsschnitt(" ", BSvssprfeldseite(w).typ, BSvssprfeldseite(w).kurs, rf, BSvssprfeldseite(w).ptr, 0, BSvssprfeldseite(n).typ, BSvssprfeldseite(n).kurs, vsrpk1, BSvssprfeldseite(n).ptr, klbr, 0, xpunkt, ypunkt, rz, pexn) = 1 Then
                xpunkt1(5) = ALLG_Runden(xpunkt(1), 3)
                ypunkt1(5) = ALLG_Runden(ypunkt(1), 3)
                pexn1(6) = -1
                If SPR_VSR_inSeite(CStr(BSvssprfeldseite(w).typ), CInt(BSvssprfeldseite(w).ptr), rf, xpunkt1(5), ypunkt1(5)) Then
                    pexn1(6) = 0
                End If
            Else
                pexn1(4) = -1
            End If

            klbr = 0
            ' Point 6 lies where k's inner edge meets w. Flag 7 stays -1 unless the point lies on
            ' w; a failed intersection leaves point 6 unset.
            If Verschiebungsschnitt(" ", BSvssprfeldseite(k).typ, BSvssprfeldseite(k).kurs, vsrpk, BSvssprfeldseite(k).ptr, klbr, BSvssprfeldseite(w).typ, BSvssprfeldseite(w).kurs, rf, BSvssprfeldseite(w).ptr, 0, 0, xpunkt, ypunkt, rz, pexn) = 1 Then
                xpunkt1(6) = ALLG_Runden(xpunkt(1), 3)
                ypunkt1(6) = ALLG_Runden(ypunkt(1), 3)
                pexn1(7) = -1
                If SPR_VSR_inSeite(CStr(BSvssprfeldseite(w).typ), CInt(BSvssprfeldseite(w).ptr), rf, xpunkt1(6), ypunkt1(6)) Then
                    pexn1(7) = 0
                End If
            End If

            ' Bracket connection: a BS1akverb record with six points and w as its side number. Bit
            ' 8 on n tells SPR_feldseitenptraufheben that n's start pointer refers to BS1akverb.
            SPR_VSR_verbsetzen("E", BSvssprfeldseite(k).kz, BSvssprfeldseite(k).vbptr(2), CInt(2 ^ 4), xpunkt1, ypunkt1, w, pexn1)
            BSvssprfeldseite(n).vbptr(1) = BSvssprfeldseite(k).vbptr(2)
            ALLG_SetzeBit(BSvssprfeldseite(n).kz, CInt(2 ^ 3), 1)
        End If

        'EXIT
        csFehlerzeile = aktprog
    End Sub
#End Region

#Region "SPR_VSR_verbholen"

    '    SPR_VSR_verbholen
    '*****************************************************************************
    ' FUNKTIONSBESCHREIBUNG:
    ' die routine vergleicht zulässige typen mit dem tatsächlich möglichen kunststoffeckverbindungen
    ' Holz: Gesucht wird das Eckverbindungsergebnisfeld (1,LB-LB; 2, KB-KB; 3, LB-KB; 4, keine Verbindung)
    ' und mgl. True geprueft. Bei der Eckverbindung werden stets die 'True' geprueft,
    ' bei Winkelverbindung werden die ersten 3 nicht geprueft!
    ' Kunststoff: Gesucht wird der verbindungspointer fuer Geruestbauer auf ein Ergebnisfeld
    '<EhHeader>
    Public Sub SPR_VSR_verbholen(ByRef piSysPtr As Short, ByRef piLage As Short, ByRef piEckVbPtr As Short, ByRef piIdx90 As Short, ByRef pbKsenkrecht As [Boolean])
        '</EhHeader>
        Dim aktprog As Integer
        'FEHLERBEHANDLUNG
        aktprog = csFehlerzeile
        csFehlerzeile = 6181028

        'LOKALE DEKLARATIONEN
        Dim lagetyp As Short
        Dim bez1, bez2 As [String]

        'BODY
        If CSaftmerk.material.IsWood Then
            ' Wood: position 0 uses result slot 4 and positions 1 to 3 use their own slot. Any
            ' other position, or a zero system, gives no connection.
            Select Case piLage
                Case 0
                    lagetyp = 4
                Case 1, 2, 3
                    'unveraendert
                    lagetyp = piLage
            End Select
            If lagetyp > 0 And piSysPtr > 0 Then
                piEckVbPtr = SSHvssys(piSysPtr).eckptr(lagetyp)
            Else
                piEckVbPtr = 0
            End If
        Else
            Select Case piLage
                Case 6, 7
                    ' Plastic positions 6 and 7 come from the preset table. All others build the
                    ' lookup name "bez1/bez2" from the system's slot-3 entries at index piIdx90,
                    ' and pbKsenkrecht decides which entry comes first.
                    piEckVbPtr = SSKvorbeleg(1).yEckPtr(piLage)
                Case Else
                    If pbKsenkrecht Then
                        bez1 = STDK_Eckverb_Get(SSKsprvar(piSysPtr).yEckPtr(3, piIdx90, 1, 1), 1)
                        bez2 = STDK_Eckverb_Get(SSKsprvar(piSysPtr).yEckPtr(3, piIdx90, 2, 1), 1)
                    Else
                        bez1 = STDK_Eckverb_Get(SSKsprvar(piSysPtr).yEckPtr(3, piIdx90, 2, 1), 1)
                        bez2 = STDK_Eckverb_Get(SSKsprvar(piSysPtr).yEckPtr(3, piIdx90, 1, 1), 1)
                    End If
                    piEckVbPtr = STDK_Eckverb(False, bez1 & "/" & bez2)
            End Select
        End If

        'EXIT
        csFehlerzeile = aktprog
    End Sub
#End Region

#Region "SPR_VSR_verbseiteausSystem"

    '    SPR_VSR_verbseiteausSystem
    '******************************************************************************
    ' FUNKTIONSBESCHREIBUNG:
    '  Beschaffung der EckVerbindung fuer die Rahmenschiene nach Typ und Lage
    '  Parameter: Zeiger auf die Rahmenschiene  (Start, aktuelle Seite)
    '             Zeiger auf aktuelle Seite (Ende der aktuellen Seite, Start des Folgeteils)
    '             FolgeZeiger auf Aktuell+1    (Start des Folgeteils, Ende des Folgeteils)
    '
    '<EhHeader>
    Public Sub SPR_VSR_verbseiteausSystem(ByRef piSysPtr As Short, ByRef piK As Short, ByRef piN As Short, ByRef piNN As Short)
        '</EhHeader>
        Dim aktprog As Integer
        'FEHLERBEHANDLUNG
        aktprog = csFehlerzeile
        csFehlerzeile = 6181030

        'LOKALE DEKLARATIONEN
        Dim winkel As Single
        Dim lageholz, vbptr, anzvb, verbtype As Short
        Dim eckvbptr As Short
        Dim bogn, holzblknt As Boolean

        'BODY
        holzblknt = False
        'FALSCHE BEHAUPTUNG wird richtiggestellt
        bogn = (BSvssprfeldseite(piK).typ <> "l") Or (BSvssprfeldseite(piN).typ <> "l")
        If bogn Then
            bogn = (Asc_C(CSaftmerk.merkmal7) And 64) > 0
        End If

        If CSaftmerk.material.IsWood Then
            '  Holz
            If InStr("1357", BSvssprfeldseite(piK).kurs.ToString) > 0 Or System.Math.Abs(BSvssprfeldseite(piK).ax - BSvssprfeldseite(piN).ax) < 0.01 Then
                ' Diagonal directions map to positions 0 to 3: kurs 1 gives 1, 3 gives 2, 5 gives
                ' 3, and 7 gives (3 + 1) Mod 4 = 0.
                lageholz = ((CInt(Val(BSvssprfeldseite(piK).kurs.ToString)) - 1) \ 2 + 1) Mod 4
            Else
                If InStr("1357", BSvssprfeldseite(piN).kurs.ToString) > 0 Or System.Math.Abs(BSvssprfeldseite(piN).ax - BSvssprfeldseite(piNN).ax) < 0.01 Then
                    ' Taken when n is diagonal or nearly vertical; from k's direction, kurs 2
                    ' gives 0, 4 gives 1 and 6 gives 2.
                    lageholz = CInt(Val(BSvssprfeldseite(piK).kurs.ToString) - 1) \ 2
                Else
                    Dim diff As Single
                    Dim kn As Single
                    ' Both earlier tests have ruled out x differences below 0.01 for k to n and
                    ' for n to nn, so both slopes have nonzero denominators. The steeper side
                    ' decides whether the joint counts as vertical or horizontal.
                    kn = (BSvssprfeldseite(piK).ay - BSvssprfeldseite(piN).ay) / (BSvssprfeldseite(piK).ax - BSvssprfeldseite(piN).ax)
                    winkel = (BSvssprfeldseite(piN).ay - BSvssprfeldseite(piNN).ay) / (BSvssprfeldseite(piN).ax - BSvssprfeldseite(piNN).ax)
                    diff = System.Math.Abs(kn) - System.Math.Abs(winkel)
                    If diff > 0 Then
                        'senkrecht
                        If InStr("02", BSvssprfeldseite(piK).kurs.ToString) > 0 Then
                            lageholz = 1
                        Else
                            lageholz = 3
                        End If
                    ElseIf diff = 0 Then
                        lageholz = CInt(Val(BSvssprfeldseite(piK).kurs.ToString)) \ 2
                    ElseIf diff < 0 Then
                        'waagerecht
                        If InStr("06", BSvssprfeldseite(piK).kurs.ToString) > 0 Then
                            lageholz = 0
                        Else
                            lageholz = 2
                        End If
                    End If
                End If
            End If
        Else
            '  Kunststoff
            If InStr("1357", BSvssprfeldseite(piK).kurs.ToString) = 0 Or InStr("1357", BSvssprfeldseite(piN).kurs.ToString) = 0 Then
                ' anzvb is passed to SPR_VSR_verbholen as the slot-3 index: 2 if either side has a
                ' non-diagonal direction, else 1.
                anzvb = 2 'nur sprossen Typ 3 zulaessig!
            Else      ' ordinaere Sprosse
                anzvb = 1 'nur gerader Schnitt zulaessig
            End If
            vbptr = BSvssprfeldseite(piK).vbptr(2)
            ' Bit 16 of the side flag tells which table vbptr(2) points into; bit 128 of that
            ' record's flag is passed on as pbKsenkrecht.
            verbtype = Asc_C(BSvssprfeldseite(piK).kz) And (2 ^ 4)
            If verbtype = (2 ^ 4) Then
                holzblknt = (Asc_C(BS1akverb(vbptr).kz) And 128) <> 0
            Else
                holzblknt = (Asc_C(BS1averb(vbptr).kz) And 128) <> 0
            End If
            ' With the licence option, an arc-to-arc joint switches to preset position 7, and an
            ' arc-to-straight joint to position 6, but only when the preset has an entry there.
            ' Otherwise lageholz keeps its initial 0.
            If LicenseData.Instance.ConstructionSafety Then
                If BSvssprfeldseite(piK).typ <> "l" And BSvssprfeldseite(piN).typ <> "l" Then
                    ' Holz ecken sind nur bei lb-lb zulaessig
                    If SSKvorbeleg(1).yEckPtr(7) > 0 Then lageholz = 7
                Else
                    ' bei bogen/geradem anschluss nur VR-Ebene als GR-Ebene
                    If BSvssprfeldseite(piK).typ <> "l" Or BSvssprfeldseite(piN).typ <> "l" Then
                        If SSKvorbeleg(1).yEckPtr(6) > 0 Then lageholz = 6
                    End If
                End If

            End If
        End If

        Call SPR_VSR_verbholen(piSysPtr, lageholz, eckvbptr, anzvb, holzblknt) ' Verbinderbereitung
        vbptr = BSvssprfeldseite(piK).vbptr(2)
        verbtype = Asc_C(BSvssprfeldseite(piK).kz) And (2 ^ 4)
        ' The table bit, 0 or 16, lets SPR_VSR_updateVerb write the result into the record created
        ' for this corner by SPR_VSR_verbsetzen.
        Call SPR_VSR_updateVerb(bogn, vbptr, verbtype, eckvbptr) ' Update der Verbindungsinformationen

        'EXIT
        csFehlerzeile = aktprog
    End Sub
#End Region

#Region "SPR_VSR_verbsetzen"

    '    SPR_VSR_verbsetzen
    '*****************************************************************************
    ' FUNKTIONSBESCHREIBUNG:
    ' Die Routine ist zuständig für Verbindungen im Systemobjekt SPR_VSR
    '
    '
    '<EhHeader>
    Public Sub SPR_VSR_verbsetzen(ByVal psLage As String, ByRef psSprKz As Char, ByRef piVbptr As Short, ByVal piVerb As Integer, ByRef peX() As Single, ByRef peY() As Single, ByVal piSnr As Integer, ByRef piPexn() As Short)
        ' Converts the Char flag to a string, runs the string version and writes the first
        ' character back, so the bit changes made there reach the caller.
        Dim converter As String = psSprKz.ToString

        SPR_VSR_verbsetzen(psLage, converter, piVbptr, piVerb, peX, peY, piSnr, piPexn)

        psSprKz = GetChar(converter)
    End Sub
    '<EhHeader>
    Public Sub SPR_VSR_verbsetzen(ByVal psLage As String, ByRef psSprKz As Text.FixedString, ByRef piVbptr As Short, ByVal piVerb As Integer, ByRef peX() As Single, ByRef peY() As Single, ByVal piSnr As Integer, ByRef piPexn() As Short)
        ' Same round trip for a fixed-length flag; the length of the new value matches the
        ' original.
        Dim converter As String = psSprKz.ToString

        SPR_VSR_verbsetzen(psLage, converter, piVbptr, piVerb, peX, peY, piSnr, piPexn)

        psSprKz = New FixedString(psSprKz.Length, converter)
    End Sub
    '<EhHeader>
    Public Sub SPR_VSR_verbsetzen(ByVal psLage As String, ByRef psSprKz As String, ByRef piVbptr As Short, ByVal piVerb As Integer, ByRef peX() As Single, ByRef peY() As Single, ByVal piSnr As Integer, ByRef piPexn() As Short)
        '</EhHeader>
        Dim aktprog As Integer
        'FEHLERBEHANDLUNG
        aktprog = csFehlerzeile
        csFehlerzeile = 6181032

        ' DATENKOPFTEIL
        Dim i1 As Short
        Dim verbtype As Short

        'LOKALE DEKLARATIONEN
        Dim bitcd As New FixedString(1)

        'BODY
        If psLage = "A" Then
            ' Lage "A" reads the table bit 8 from the side flag, and any other lage reads bit 16.
            verbtype = Asc_C(psSprKz) And (2 ^ 3)
        Else
            verbtype = Asc_C(psSprKz) And (2 ^ 4)
        End If
        ' A new record is needed when the side has none yet or the requested kind differs from the
        ' current one. For example, a side holding a corner record that now asks for 16 frees that
        ' corner record and gets a bracket slot.
        If piVerb <> verbtype Or piVbptr = 0 Then
            If piVbptr > 0 Then
                SPR_VSR_verbaufheben(piVbptr, verbtype)
            End If
            Select Case piVerb
                Case 0
                    piVbptr = SPR_VSR_tabindex(1)
                Case 2 ^ 3, 2 ^ 4
                    piVbptr = SPR_VSR_tabindex(2)
            End Select
        End If
        ' Flags 1 to 8 become bits 1 to 128 of the record flag. With flags 1 and 3 set the value
        ' is 5, and flag 8 gives the 128 bit used for the allowed masks below.
        bitcd = Chr(0)
        For i1 = 1 To 8
            If piPexn(i1) Then
                ALLG_SetzeBit(bitcd, CInt(2 ^ (i1 - 1)), 1)
            End If
        Next i1

        Select Case piVerb
            Case 0 ' Eckverbindung
                ' For corner records, flags 9 and 10 become bits 8 and 16 of the same flag byte.
                BS1averb(piVbptr).kz = GetChar(bitcd)
                If piPexn(9) Then
                    ALLG_SetzeBit(BS1averb(piVbptr).kz, CInt(2 ^ 3), 1)
                End If
                If piPexn(10) Then
                    ALLG_SetzeBit(BS1averb(piVbptr).kz, CInt(2 ^ 4), 1)
                End If
                ' The allowed mask follows the failed intersections 2 and 3. For example, only
                ' flag 2 failed gives 1 + 16 = 17, or 1 + 8 = 9 when bit 128 is set; both failed
                ' leave only type 1.
                Select Case Asc_C(BS1averb(piVbptr).kz) And (2 ^ 1 + 2 ^ 2)
                    Case 0
                        BS1averb(piVbptr).erlaubt = 2 ^ 0 + 2 ^ 1 + 2 ^ 2 + 2 ^ 3 + 2 ^ 4
                    Case 2 ^ 1
                        BS1averb(piVbptr).erlaubt = 2 ^ 0 + 2 ^ 4
                        If Asc_C(BS1averb(piVbptr).kz) And 128 Then
                            BS1averb(piVbptr).erlaubt = 2 ^ 0 + 2 ^ 3
                        End If
                    Case 2 ^ 2
                        BS1averb(piVbptr).erlaubt = 2 ^ 0 + 2 ^ 3
                        If Asc_C(BS1averb(piVbptr).kz) And 128 Then
                            BS1averb(piVbptr).erlaubt = 2 ^ 0 + 2 ^ 4
                        End If
                    Case 2 ^ 1 + 2 ^ 2
                        BS1averb(piVbptr).erlaubt = 2 ^ 0
                End Select


                ' Corner records keep points 1 to 4.
                For i1 = 1 To 4
                    BS1averb(piVbptr).x(i1) = peX(i1)
                    BS1averb(piVbptr).y(i1) = peY(i1)
                Next i1

            Case 2 ^ 2, 2 ^ 4 ' WHK
                BS1akverb(piVbptr).kz = GetChar(bitcd)
                ' For bracket records, flags 9 and 10 go to fz instead, because the kz bits up to
                ' 4 carry intersection results read by the allowed-mask selection below.
                If piPexn(9) Then
                    ALLG_SetzeBit(BS1akverb(piVbptr).fz, CInt(2 ^ 0), 1)
                End If
                If piPexn(10) Then
                    ALLG_SetzeBit(BS1akverb(piVbptr).fz, CInt(2 ^ 1), 1)
                End If
                ' Bracket masks also depend on flag 1, the failed outer-edge intersection. For
                ' example, flags 1 and 3 failed give only type 8, or 16 when bit 128 is set.
                Select Case Asc_C(BS1akverb(piVbptr).kz) And (2 ^ 0 + 2 ^ 1 + 2 ^ 2)
                    Case 0
                        BS1akverb(piVbptr).erlaubt = 2 ^ 0 + 2 ^ 1 + 2 ^ 2 + 2 ^ 3 + 2 ^ 4
                    Case 2 ^ 0
                        BS1akverb(piVbptr).erlaubt = 2 ^ 3 + 2 ^ 4
                    Case 2 ^ 1
                        BS1akverb(piVbptr).erlaubt = 2 ^ 0 + 2 ^ 4
                        If Asc_C(BS1akverb(piVbptr).kz) And (2 ^ 7) Then
                            BS1akverb(piVbptr).erlaubt = 2 ^ 0 + 2 ^ 3
                        End If
                    Case 2 ^ 1 + 2 ^ 0
                        BS1akverb(piVbptr).erlaubt = 2 ^ 4
                        If Asc_C(BS1akverb(piVbptr).kz) And 128 Then
                            BS1akverb(piVbptr).erlaubt = 2 ^ 3
                        End If
                    Case 2 ^ 2
                        BS1akverb(piVbptr).erlaubt = 2 ^ 0 + 2 ^ 3
                        If Asc_C(BS1akverb(piVbptr).kz) And 128 Then
                            BS1akverb(piVbptr).erlaubt = 2 ^ 0 + 2 ^ 4
                        End If
                    Case 2 ^ 0 + 2 ^ 2
                        BS1akverb(piVbptr).erlaubt = 2 ^ 3
                        If Asc_C(BS1akverb(piVbptr).kz) And 128 Then
                            BS1akverb(piVbptr).erlaubt = 2 ^ 4
                        End If
                    Case 2 ^ 1 + 2 ^ 2
                        BS1akverb(piVbptr).erlaubt = 2 ^ 0
                End Select

                ' Bracket records keep all six points plus the number of the intermediate side.
                For i1 = 1 To 6
                    BS1akverb(piVbptr).x(i1) = peX(i1)
                    BS1akverb(piVbptr).y(i1) = peY(i1)
                Next i1
                BS1akverb(piVbptr).knr = piSnr

        End Select
        ' Replaces the old table bit with the new one, so the side flag records which table vbptr
        ' now points into, as read by SPR_feldseitenptraufheben and SPR_VSR_verbseiteausSystem.
        ALLG_SetzeBit(psSprKz, verbtype, 0)
        ALLG_SetzeBit(psSprKz, piVerb, 1)

        'EXIT
        csFehlerzeile = aktprog
    End Sub
#End Region
End Module
