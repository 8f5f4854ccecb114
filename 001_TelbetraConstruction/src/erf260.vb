#Region "Imports"
Option Strict Off
Option Explicit On

Imports Telbetra.Construction.Database
Imports Telbetra.Construction.Text
#End Region

Partial Public Module erf260

    Private Const klModul As Short = 6093
    Private Const klModulID As Integer = 6093000

    Private Const kyRedGlasAuflaufend As Short = 1
    Private Const kyRedGlasGegenprofil As Short = 2

#Region "Function MBUF_Feldzutreffend(piFeldnr As short, piZaeKrit as short,ptKriterien() As Types.Vergleichskriterien, piZutrKrit As short,ByRef pbAlleKriterienOk As Boolean) As Boolean" 
    Public Function MBUF_Feldzutreffend(ByRef piFeldNr As Short, ByRef piZaeKrit As Short, ByRef ptKriterien() As Types.Vergleichskriterien, ByRef piZutrKrit As Short, ByRef pbAlleKriterienOk As Boolean) As Boolean
        Dim erg As Boolean

        ' csFehlerzeile holds the current routine id. It is saved here and restored on every exit
        ' path, so the caller's value is back when this returns.
        Dim SICHER4 As Integer = csFehlerzeile
        csFehlerzeile = 6093002

        '================================ Declare Statements ===========================

        '-------------------------- Declare short Variablen ------------------------------
        Dim ix, k As Short
        Dim iVglKrit As Short
        Dim ptPruefKrit(4) As Types.Vergleichskriterien
        Utility.Initialize(ptPruefKrit)
        Dim bPruefOk(4) As Boolean

        '========================== Anfang der Prozedur ================================

        erg = False

        pbAlleKriterienOk = False
        piZutrKrit = 0

        Call MBUF_holeVergleichsKriterien(iVglKrit, BSfeldupd(piFeldNr).sIdNr, BSfeldupd(piFeldNr).sIdWo, ptPruefKrit)

        '-------  Prüfen ob bei der Belegung Kriterien aus dem Update exsitieren

        For ix = 1 To piZaeKrit
            For k = 1 To iVglKrit
                ' Each update criterion counts at most once. An old criterion is not marked, so it
                ' can satisfy several update criteria in the same pass.
                If bPruefOk(k) = False Then                                                            'Kriterium schon gefunden dann keine weiterer Vergleich
                    If ptKriterien(ix).iPfNr = ptPruefKrit(k).iPfNr Then                               'Profilnummer der zu prüfenden Felder muss mit der Profilnummer der neuen Felder übereinstimmen
                        ' The profile number must match, and either the course digit or the
                        ' position bits must agree. When neither side has a position bit set,
                        ' iLage is 0 on both sides, so an equal profile number is enough.
                        If ptKriterien(ix).iKurs = ptPruefKrit(k).iKurs Or ptKriterien(ix).iLage = ptPruefKrit(k).iLage Then  'Kursrichtung der zu prüfenden Felder muss mit der Kursrichtung der neuen Felder übereinstimmen
                            piZutrKrit = piZutrKrit + 1
                            bPruefOk(k) = True 'Kriterium ok
                        End If
                    End If
                End If
            Next k
        Next ix

        If piZutrKrit > 0 Then
            ' All criteria are OK only when both sides have the same count and the match count
            ' equals it. A single match is enough for the function to return True.
            If piZaeKrit = iVglKrit And piZutrKrit = piZaeKrit Then
                pbAlleKriterienOk = True
            End If
            MBUF_Feldzutreffend = True
        Else
            MBUF_Feldzutreffend = False
        End If

        csFehlerzeile = SICHER4

    End Function
#End Region

#Region "<Sub MBUF_holeVergleichsKriterien(piZaeKrit as short, psIdNr() As Byte, psLage() As Byte, ptKriterien() As Types.Vergleichskriterien)" 
    Public Sub MBUF_holeVergleichsKriterien(ByRef piZaeKrit As Short, ByRef psIdNr() As Byte, ByRef psLage() As Byte, ByRef ptKriterien() As Types.Vergleichskriterien)
        Dim SICHER4 As Integer = csFehlerzeile
        csFehlerzeile = 6093004

        piZaeKrit = 0

        For i As Short = 1 To 4
            ' Slots are read in order and reading stops at the first zero id, so a criterion
            ' behind a gap is ignored.
            If psIdNr(i) > 0 Then
                piZaeKrit = piZaeKrit + 1
                ptKriterien(i).iPfNr = psIdNr(i)                             'Profilnummer der Vergleichskriterien
                ' The low nibble is the course digit and the high nibble holds the position bits.
                ' For example, a byte of &H23 gives iKurs 3 and iLage 32.
                ptKriterien(i).iKurs = (psLage(i) And &HF)                   'Kursrichtung für den Vergleich
                ptKriterien(i).iLage = (psLage(i) And &HF0)                  'aufsteigende "247" oder absteigende Kursrichtung "3561" prüfen
            Else
                Exit For
            End If
        Next i

        csFehlerzeile = SICHER4
    End Sub
#End Region

#Region "Sub MBUF_korrekturspitze(piDummy As short)"
    Public Sub MBUF_korrekturspitze(ByRef piDummy As Short) '900126/V8301/L3

        Dim SICHER4 As Integer = csFehlerzeile
        csFehlerzeile = 6093006

        '================================ Declare Statements ===========================

        '-------------------------- Declare short Variablen ------------------------------

        Dim fnr, n, lptr, nptr, urptr_sicher As Short

        Dim krit, sicher As Boolean
        Dim anstieg11 As Single
        Dim suchstring As String = ""


        '========================== Anfang der Prozedur ================================

        For fnr = 1 To BSz.feldueb    ' Alle Teilfelder 

            ' Continue For skips a field with a single element, and the following fields are
            ' still processed.
            If BSfeldueb(fnr).anz = 1 Then Continue For

            ' ----- Kandidaten für Spitzenelimination merken ----

            Do
                ' Every merge changes the links of the ring. The scan therefore restarts from the
                ' field's start after each one, and a field is finished only after a full pass
                ' without a merge.
                sicher = True
                urptr_sicher = BSfeldueb(fnr).urptr
                n = urptr_sicher

                ' The stop marker is taken after this shift, so the walk ends on the element it
                ' started from.
                If (Asc_C(BSurfelds(n).kz) And 6) > 0 Then
                    n = Nachfolgerurflg(n, 6)
                    urptr_sicher = n
                End If

                Do
                    If (Asc_C(BSurfelds(n).kz) And 1) = 1 Then  'nur äußere Felder untersuchen

                        'Suchstring speichert Typenart und Kursrichtung. Das Feld wird auf die
                        'Kursrichtungen "2468" untersucht. Wenn die Bedingung erfüllt ist, dann
                        'wird aus dem x- und y-Wert der Anstieg11 berechnet. Dieser wird bei Linienuntreue
                        'als Vergleichsgröße herangezogen.

                        krit = False
                        suchstring = (BSurfelds(n).typ.ToString() + BSurfelds(n).kurs.ToString())

                        If InStr("2468", BSurfelds(n).kurs.ToString()) > 0 Then
                            anstieg11 = (BSurfelds(n).aussen.ay - BSurfelds(n).aussen.ey) / _
                                            (BSurfelds(n).aussen.ax - BSurfelds(n).aussen.ex)
                        End If

                        lptr = Vorgaengerurflg(n, 6)

                        nptr = Nachfolgerurflg(n, 6)

                        'Überprüfung, ob die Typenart auf der Kursrichtung des Vorgängers (lptr)
                        'und des Feldes (n) gleich sind.

                        If (BSurfelds(lptr).typ.ToString() + BSurfelds(lptr).kurs.ToString() = suchstring) Then

                            'Prüfung, ob Anstieg11 überein stimmt. Wenn sie übereinstimmen,
                            ' spricht nichts gegen eine lineare Spitzenreduzierung.

                            If InStr("2468", BSurfelds(lptr).kurs.ToString()) > 0 Then
                                ' An equal suchstring means an equal course digit, so this slope
                                ' test only runs when anstieg11 was just computed for n. Slopes
                                ' within 0.01 of each other, e.g. 0.500 and 0.508, count as one
                                ' straight line.
                                If Math.Abs(((BSurfelds(lptr).aussen.ay - BSurfelds(lptr).aussen.ey) /
                                (BSurfelds(lptr).aussen.ax - BSurfelds(lptr).aussen.ex)) - anstieg11) < 0.01 Then
                                    krit = True
                                End If
                            Else
                                krit = True
                            End If

                            If krit = True Then

                                ' The predecessor takes over n's end point and n's links are
                                ' copied to its neighbours. n drops out of the chain and the
                                ' outline loses one corner.
                                BSurfelds(lptr).aussen.ex = BSurfelds(n).aussen.ex
                                BSurfelds(lptr).aussen.ey = BSurfelds(n).aussen.ey

                                BSurfelds(lptr).wptr = BSurfelds(n).wptr
                                BSurfelds(nptr).zptr = BSurfelds(n).zptr

                                BSfeldueb(fnr).anz = BSfeldueb(fnr).anz - 1

                                ' The field's start must not stay on the element just removed, so
                                ' it moves on to n's successor.
                                If n = urptr_sicher Then BSfeldueb(fnr).urptr = BSurfelds(n).wptr

                                sicher = False
                                ' The ring has changed, so leaving here makes the outer loop start
                                ' a fresh pass.
                                Exit Do
                            End If
                        End If

                        If BSurfelds(nptr).typ.ToString() + BSurfelds(nptr).kurs.ToString() = suchstring Then

                            'Prüfung, ob Anstieg11 überein stimmt. Wenn sie übereinstimmen,
                            ' spricht nichts gegen eine lineare Spitzenreduzierung.
                            If InStr("2468", BSurfelds(nptr).kurs.ToString()) > 0 Then
                                If Math.Abs(((BSurfelds(nptr).aussen.ay - BSurfelds(nptr).aussen.ey) /
                                (BSurfelds(nptr).aussen.ax - BSurfelds(nptr).aussen.ex)) - anstieg11) < 0.01 Then
                                    krit = True
                                End If
                            Else
                                krit = True
                            End If

                            If krit = True Then

                                ' In this mirror case the successor takes over n's start point
                                ' instead.
                                BSurfelds(nptr).aussen.ax = BSurfelds(n).aussen.ax
                                BSurfelds(nptr).aussen.ay = BSurfelds(n).aussen.ay

                                BSurfelds(nptr).zptr = BSurfelds(n).zptr
                                BSurfelds(lptr).wptr = BSurfelds(n).wptr

                                BSfeldueb(fnr).anz = BSfeldueb(fnr).anz - 1

                                If n = urptr_sicher Then BSfeldueb(fnr).urptr = BSurfelds(n).wptr

                                sicher = False
                                Exit Do

                            End If
                        End If
                    End If

                    n = Nachfolgerurflg(n, 6)

                Loop Until n = urptr_sicher
            Loop Until sicher = True
        Next fnr

        csFehlerzeile = SICHER4

    End Sub
#End Region

#Region "<Sub MBUF_stulpbelegung(piDummy As short)"
    Public Sub MBUF_stulpbelegung(ByRef piDummy As Short) '910317/V8200/L22
        Dim SICHER4 As Integer = csFehlerzeile
        csFehlerzeile = 6093008

        '================================ Declare Statements ===========================
        '------------------------------ Declare short ------------------------------------
        Dim i, j, n, k, nptr, urptr_sicher, m As Short
        Dim m1, m2 As Short
        Dim fotyp As Short

        '------------------------- Declare Boolean Variablen ----------------------------
        Dim slinks(), srechts() As Boolean

        '------------------------- Declare Dynamic Arrays -------------------------------
        Dim stulpfluegel(,) As Short
        Dim pbfield1, pbfield2 As Single

        '------------------------- Declare string Variablen -----------------------------
        Dim suchstring As String = ""

        '========================== Anfang der Prozedur ================================

        If BSz.feldueb = 0 Then
            ' This early exit restores csFehlerzeile just as the normal end does.
            csFehlerzeile = SICHER4
            Exit Sub
        End If

        ReDim stulpfluegel(2, BSz.feldueb)

        For i = 1 To BSz.feldueb

            '50.Bytes Elemente wurden bis auf das 2. und 3. Element auf binary 0 setzen (voher 7 Elemente)
            BSfeldueb(i).fflg(1) = CType(Chr(0), FixedString)
            ' fflg(j) holds the partner field number as one character, with 0 meaning no partner.
            ' Both slots are cleared before new links are made.
            BSfeldueb(i).fflg(2) = CType(Chr(0), FixedString)

            'urptr_sicher=Nachfolger/Vorgängerpuffer verfälschen sich //BORNEW ??

            urptr_sicher = BSfeldueb(i).urptr
            nptr = urptr_sicher

            If (Asc_C(BSurfelds(nptr).kz) And 1) = 1 Then  'nur äußere Felder untersuchen
                nptr = Nachfolgerurflg(nptr, 1)
                urptr_sicher = nptr
            End If

            Do
                If (Asc_C(BSurfelds(nptr).kz) And 128) = 128 Then   'Feld aussen, innen, davor
                    Select Case BSurfelds(nptr).kurs     'die Stulpfeldkz kommt von und_und
                        Case "1", "3" 'BORNEW A8.10
                            ' Bit 1 marks a sash element with course 1 or 3, bit 2 one with course
                            ' 5 or 7, and bit 4 that course 3 or 7 occurred. Rows 1 and 2 keep the
                            ' snr of the last such element on each side.
                            stulpfluegel(0, i) = stulpfluegel(0, i) Or 1 '000/001
                            stulpfluegel(1, i) = BSurfelds(nptr).snr
                            If BSurfelds(nptr).kurs = "3" Then
                                stulpfluegel(0, i) = stulpfluegel(0, i) Or 4 '100/001/004
                            End If

                        Case "5", "7"
                            stulpfluegel(0, i) = stulpfluegel(0, i) Or 2 '000/010
                            stulpfluegel(2, i) = BSurfelds(nptr).snr
                            If BSurfelds(nptr).kurs = "7" Then
                                stulpfluegel(0, i) = stulpfluegel(0, i) Or 4 '100/010/100=110
                            End If
                    End Select
                End If

                nptr = Nachfolgerurflg(nptr, 1)

            Loop Until nptr = urptr_sicher
        Next i

        ' Test, welche Stulpfelder es gibt

        For i = 1 To BSz.feldueb
            ' BORNEW A8.10
            ALLG_SetzeBit(BSfeldueb(i).hz, stulpfluegel(0, i), 1) '000/011
            ' ENDE BORNEW A8.10


            For j = 1 To 2 ' Für jeden Flügel

                ' Zugriff auf abhängigen Flügel

                If stulpfluegel(0, i) And j Then
                    ' m is the opposite side. Side j of field i pairs with side m of field n when
                    ' both carry the same snr, and the first such field is taken.
                    m = 3 - j
                    ' BORNEW A8.10
                    For n = 1 To BSz.feldueb
                        ' Abhängigen Flügel mit FeldID finden, aufnehmen
                        ' und Abhängigkeit aufnehmen und BR Flag setzen

                        If (n <> i) Then
                            If stulpfluegel(m, n) = stulpfluegel(j, i) Then
                                ' The field number is stored as a character, and Asc_C reads it
                                ' back when the chain is built.
                                BSfeldueb(i).fflg(j) = CType(Chr(n), FixedString)
                                Exit For
                            End If
                        End If
                    Next n
                End If
                ' ENDE BORNEW A8.10


            Next j
        Next i


        ReDim slinks(BSz.feldueb)
        ReDim srechts(BSz.feldueb)

        ' Alle Felder durchlaufen und bearbeiten

        For i = 1 To BSz.feldueb

            If srechts(i) = False And (Asc_C(BSfeldueb(i).hz) And 3) > 0 Then
                suchstring = GetString(i)

                ' dreifach, zweifach oder einfach Flügel Kz in und von Teilfeld
                ' abhängige Flügel Feldnummer in einen STring
                ' vom Feldende zum Anfang (ohne Feld i)

                For j = 1 To 2

                    n = i

                    ' BORNEW A8.10
                    If (Asc_C(BSfeldueb(i).hz) And j) = j Then

                        Do
                            ' Links are followed until a field has no partner on this side. Left
                            ' partners are put in front and right partners are appended, so
                            ' suchstring lists the fields from left to right, two characters each.
                            If Asc_C(BSfeldueb(n).fflg(j)) > 0 Then
                                n = Asc_C(BSfeldueb(n).fflg(j))  ' BR Flag
                                If j = 1 Then
                                    suchstring = GetString(n) & suchstring  'links Reihenfolge drehen
                                Else
                                    suchstring = suchstring & GetString(n)  'rechts normal
                                End If
                            Else
                                Exit Do
                            End If
                        Loop
                    End If
                    ' ENDE BORNEW A8.10


                Next j
                ' Each field takes two characters, so fotyp is the number of sashes. For example,
                ' three linked fields give 6 characters and fotyp 3.
                fotyp = Len(suchstring) \ 2

                If (Asc_C(BSfeldueb(i).hz) And 4) = 4 Then    'dreifach Flügel klappt immer

                    m = 0
                    ' The order alternates starting from the rightmost field: it gets 1, the next
                    ' one to the left gets 2, then 1 again.
                    For j = Len(suchstring) - 1 To 1 Step -2
                        m = (m + 1) Mod 2
                        k = GetInt16(Mid$(suchstring, j, 2))
                        BSfeldueb(k).iStulpfolge = 2 - m 'korrespondierenden Flügel mit Folge setzen
                        slinks(k) = True
                    Next j

                Else

                    If fotyp = 2 Then    'FTyp ist immer Feldanzahl+1

                        m1 = GetInt16(Mid$(suchstring, 1, 2))
                        pbfield1 = MBUF_Stulpfluegelbreite(BSfeldueb(m1).urptr)

                        m2 = GetInt16(Mid$(suchstring, 3, 2))
                        pbfield2 = MBUF_Stulpfluegelbreite(BSfeldueb(m2).urptr)

                        ' Of two sashes the narrower gets order 1. With equal widths the
                        ' right-hand one gets 1.
                        If pbfield1 < pbfield2 Then
                            BSfeldueb(m1).iStulpfolge = 1
                            BSfeldueb(m2).iStulpfolge = 2
                        Else
                            BSfeldueb(m1).iStulpfolge = 2
                            BSfeldueb(m2).iStulpfolge = 1
                        End If

                        slinks(m1) = True
                        slinks(m2) = True
                    Else
                        'drei oder vier FlügelH
                        m = 0
                        ' Three or four sashes alternate from the left: the leftmost gets 1, the
                        ' next 2, and so on.
                        For j = 1 To Len(suchstring) Step 2
                            m = (m + 1) Mod 2
                            k = GetInt16(Mid$(suchstring, j, 2))
                            BSfeldueb(k).iStulpfolge = 2 - m 'korrespondierenden Flügel mit Folge setzen
                            slinks(k) = True
                        Next j
                    End If
                End If
            End If
        Next i

        csFehlerzeile = SICHER4

    End Sub
#End Region

#Region "<Function MBUF_Stulpfluegelbreite(start As short) As Single" 
    Public Function MBUF_Stulpfluegelbreite(ByRef start As Short) As Single

        Dim SICHER4 As Integer = csFehlerzeile
        csFehlerzeile = 6093010

        '================================ Declare Statements ===========================

        Dim nptr As Short
        Dim fql, fbr, groessterWert As Single

        '========================== Anfang der Prozedur ================================

        MBUF_Stulpfluegelbreite = 0
        ' These start values assume x coordinates between 0 and 100000. An outline lying entirely
        ' at negative x keeps the maximum at 0.
        fql = 100000
        groessterWert = 0

        nptr = start

        If (Asc_C(BSurfelds(nptr).kz) And 1) = 1 Then  'nur äußere Felder untersuchen
            nptr = Nachfolgerurflg(nptr, 1)
            ' start is ByRef, so the caller's variable is moved to this element as well.
            start = nptr
        End If

        Do
            If BSurfelds(nptr).aussen.ax < fql Then fql = BSurfelds(nptr).aussen.ax
            If BSurfelds(nptr).aussen.ax > groessterWert Then groessterWert = BSurfelds(nptr).aussen.ax
            nptr = Nachfolgerurflg(nptr, 1)
        Loop Until nptr = start

        ' The width is the spread of start x values only, rounded to whole units. For example, x
        ' from 120.4 to 870.6 gives 750.
        fbr = groessterWert - fql
        fbr = ALLG_Runden(fbr, 0)
        MBUF_Stulpfluegelbreite = fbr

        csFehlerzeile = SICHER4
    End Function
#End Region

#Region "<Sub MBUF_ZuordnungFelder(psEinstieg As string)" 
    Public Sub MBUF_ZuordnungFelder(ByRef psEinstieg As String) '961202/V3000A/L18
        Dim SICHER4 As Integer = csFehlerzeile
        csFehlerzeile = 6093012

        '------------------------------ Variablen Deklaration -------------------------------------------------

        '---------------------- Declare Statements short -----------------------------------
        Dim fnr, nummer, k As Short
        Dim i, j, feldufr As Short
        Dim ix1, ix2, ix3, falsch, iVglKrit, iZutrKrit, iFaks As Short
        Dim elinkebene, ezentrierebene As Short
        Dim m, iCounter As Short

        '---------------------- Declare Statements Boolean ---------------------------------
        Dim sicherungsflag, sicherfehler, bBeliebig, bAlleKritOk As Boolean

        '---------------------- Declare Statements Record ----------------------------------
        Dim ptVergleichsKrit(4) As Types.Vergleichskriterien
        Utility.Initialize(ptVergleichsKrit)
        Dim ptZutrFelder() As Types.ZutreffendeFelder

        '---------------------- Declare Statements Single ----------------------------------
        Dim anstieg11 As Single

        '---------------------- Declare Statements string ----------------------------------

        Dim pscheck As String = String.Empty
        Dim FeldUpdate(), FeldUpWert(), GefFelder() As Short


        '====================== Anfang der Prozedur ============================================================

        '-----------------------------------------------------------------------------------------------------
        '1. Schritt Für jede Ecke die Wertetabelle durchlaufen und den Wert ermitteln
        '-----------------------------------------------------------------------------------------------------

        For fnr = 1 To anzeck
            For j = 1 To eckentab(fnr).anz
                If eckentab(fnr).zutr(j).sitz = "S" AndAlso eckentab(fnr).zutr(j).vb = "D" Then
                    ' Exit For only leaves the inner loop; the remaining corners are still
                    ' scanned, which does not change the result.
                    bBeliebig = True
                    Exit For
                End If
            Next j
        Next fnr


        'Feldanzahl bei beliebig neu Duchlauf
        If bBeliebig = False Then
            ' Unless some corner has sitz "S" with vb "D", the old layout must have exactly one
            ' field more than profiles, not counting special profiles. For example, 3 profiles and
            ' 1 special profile require 3 fields. Too many or too few fields is recorded as an
            ' error and nothing is changed.
            If BSz.feldueb > anzprs + 1 - BSzsondprs Then                            '970811/V4000H/L1
                Call ALLG_FEHL_aufnehmen(2, 500, 0, String.Empty, 230, False)             'Nicht alle Felder wurden gefunden
                csFehlerzeile = SICHER4                                                  'Sicherheitskonstante wiederherstellen
                Exit Sub                                                                 'ZuordnungFelder
            ElseIf BSz.feldueb < anzprs + 1 - BSzsondprs Then
                Call ALLG_FEHL_aufnehmen(2, 400, 0, String.Empty, 217, False)             'Nicht genügend Felder für Änderung vorhanden
                csFehlerzeile = SICHER4                                                  'Sicherheitskonstante wiederherstellen
                Exit Sub                                                                 'ZuordnungFelder
            End If
        End If       'alle dürfen als nicht betroffen/geändert deklariert sein


        'max. Levelanzahl aus alter/neuer Rahmenbelegung

        ezentrierebene = 0
        For fnr = 1 To BSz.feldupd
            If Asc_C(BSfeldupd(fnr).ebene) > ezentrierebene Then ezentrierebene = Asc_C(BSfeldupd(fnr).ebene)
        Next fnr

        elinkebene = 0
        For fnr = 1 To BSz.feldueb
            If Asc_C(BSfeldueb(fnr).ebene) > elinkebene Then elinkebene = Asc_C(BSfeldueb(fnr).ebene)
        Next fnr

        For fnr = 1 To BSz.feldueb


            feldufr = BSfeldueb(fnr).urptr       'Feldpointer zum Feldueberblick
            nummer = feldufr                     'Laufvariable setzen

            If (Asc_C(BSurfelds(nummer).kz) And 1) = 1 Then
                nummer = Nachfolgerurflg(nummer, 1)  'Nächstes äußers Feld suchen
                feldufr = nummer                     'Für zweiten Durchlauf
            End If

            ' Continue For skips a field with only one element, and the fields after it still
            ' get their criteria.
            If BSfeldueb(fnr).anz = 1 Then Continue For  'Kein äußeres Feld

            falsch = 0

            Do
                iVglKrit = 0                                           'Vergleichskriterien in den alten Werten
                ' Element numbers above 1000 carry a profile id, read either from the element
                ' itself or from its BS1bld entry; e.g. snr 1012 gives id 12. Elements shorter
                ' than 15 are then dropped.
                If BSurfelds(nummer).snr > 1000 Then
                    iVglKrit = BSurfelds(nummer).snr - 1000
                ElseIf BS1bld(BSurfelds(nummer).snr).snr > 1000 Then
                    iVglKrit = BS1bld(BSurfelds(nummer).snr).snr - 1000
                End If

                'wenn Feld beschrieben den nicht suchen
                If iVglKrit > 0 Then
                    'rheindachecke der Bleche nicht suchen
                    If AbstandAnachB(BSurfelds(nummer).aussen.ax, BSurfelds(nummer).aussen.ay,
                                     BSurfelds(nummer).aussen.ex, BSurfelds(nummer).aussen.ey) < 15 Then iVglKrit = 0
                    'netfertiges Feld mit Profilnummer gefunden
                End If
                If iVglKrit > 0 Then

                    ' Each field gets at most 4 criteria, and the loop ends once the fourth is
                    ' stored.
                    falsch = falsch + 1                  'max. 4 Felder zur Auswahl
                    BSfeldueb(fnr).sIdNr(falsch) = iVglKrit
                    'wichtig für die Abhängigkreitsstruktur !!!!!!!!!!!!!!!!!!!!!!!!!!
                    'Zuordnung der PunktNr. mit der Punktlage

                    ix2 = Val(BSurfelds(nummer).kurs)
                    ' Courses 1, 3, 5 and 7 map directly to the position bits 16, 32, 64 and 128.
                    ' Even courses pick one of their two neighbouring bits by slope, depending on
                    ' whether it is flatter than 1 or steeper.
                    Select Case ix2
                        Case 1
                            m = 16    'Kenner für 1
                        Case 3
                            m = 32    'Kenner für 3
                        Case 5
                            m = 64    'Kenner für 5
                        Case 7
                            m = 128   'Kenner für 7
                        Case Else
                            anstieg11 = (BSurfelds(nummer).aussen.ay - BSurfelds(nummer).aussen.ey) / (BSurfelds(nummer).aussen.ax - BSurfelds(nummer).aussen.ex)
                            ' The slope is rounded to 3 decimals first, so 0.9996 becomes 1 and
                            ' counts as steep. For example, course 2 with slope 0.5 gives 32, and
                            ' with slope 2 it gives 16.
                            anstieg11 = ALLG_Runden(Math.Abs(anstieg11), 3) 'rel. Ungenauigkeit

                            Select Case ix2
                                Case 0, 8
                                    If anstieg11 < 1 Then
                                        m = 128
                                    Else
                                        m = 16
                                    End If
                                Case 2
                                    If anstieg11 < 1 Then
                                        m = 32
                                    Else
                                        m = 16
                                    End If
                                Case 4
                                    If anstieg11 < 1 Then
                                        m = 32
                                    Else
                                        m = 64
                                    End If
                                Case 6
                                    If anstieg11 < 1 Then
                                        m = 128
                                    Else
                                        m = 64
                                    End If
                            End Select
                    End Select
                    Call ALLG_SetzeBitImByte(BSfeldueb(fnr).sIdWo(falsch), ix2 + m, 1)

                    If falsch = 4 Then Exit Do

                End If

                nummer = Nachfolgerurflg(nummer, 1)
            Loop Until nummer = feldufr
            ' A zero id ends the list for MBUF_holeVergleichsKriterien. With all four slots used,
            ' no terminator is needed.
            If falsch < 4 Then BSfeldueb(fnr).sIdNr(falsch + 1) = 0     'M 314
        Next fnr

        ' With "£" only the criteria are collected, and matching and renumbering are skipped.
        If psEinstieg = "£" Then
            csFehlerzeile = SICHER4                                                 'Sicherheitskonstante wiederherstellen
            Exit Sub
        End If


        '-----------------------------------------------------------------------------------------------------
        '3. Schritt:  Versuch, eine richtige Zuordnung für alle 5 Felder zu finden
        '-----------------------------------------------------------------------------------------------------
        ReDim GefFelder(BSz.feldueb)

        ' Matching only runs when the old and new layouts have the same number of fields.
        ' Otherwise ebene and rang stay unchanged.
        If BSz.feldupd = BSz.feldueb Then

            ReDim FeldUpdate(BSz.feldueb)
            ReDim FeldUpWert(BSz.feldupd)

            k = 0
            Do
                k = k + 1
                sicherungsflag = False

                ' FeldUpdate marks old fields already assigned, and FeldUpWert marks update fields
                ' already taken. A field assigned earlier in a pass is no longer offered to the
                ' fields after it.
                For ix1 = 1 To BSz.feldueb
                    'gute Felder ...
                    If FeldUpdate(ix1) = 0 Then

                        'prüfe für jedes Feld welche Vergleichskriterien zum Update passen
                        'Speichere die Vergleichskriterien in PruefKrit

                        nummer = 0                              'für alle unzugeordneten Felder
                        Dim FeldNummer(1) As Short

                        For ix2 = 1 To BSz.feldupd
                            If FeldUpWert(ix2) = 0 Then
                                nummer = nummer + 1
                                '------nCounter um 1 erhöhen und das Feld aufnehmen, das noch nicht zugeordnet
                                ReDim Preserve FeldNummer(nummer)
                                FeldNummer(nummer) = ix2
                            End If
                        Next ix2

                        Call MBUF_holeVergleichsKriterien(iVglKrit, BSfeldueb(ix1).sIdNr, BSfeldueb(ix1).sIdWo, ptVergleichsKrit)

                        'Variablen initialisieren
                        falsch = 0
                        ReDim ptZutrFelder(1)

                        For ix2 = 1 To nummer
                            If MBUF_Feldzutreffend(FeldNummer(ix2), iVglKrit, ptVergleichsKrit, iZutrKrit, bAlleKritOk) Then
                                'zutreffendes Feld gefunden
                                falsch = falsch + 1
                                ReDim Preserve ptZutrFelder(falsch)
                                Utility.Initialize(ptZutrFelder)
                                ptZutrFelder(falsch).iFeldNr = FeldNummer(ix2)          'Nummer der zutreffenden Update Bereiche
                                ptZutrFelder(falsch).iAnzKrit = iZutrKrit
                                ptZutrFelder(falsch).bAlleKriterienOk = bAlleKritOk
                            End If
                        Next ix2


                        '-------  kein zutreffendes Feld gefunden
                        If falsch = 0 Then

                        ElseIf falsch = 1 Then
                            GefFelder(ix1) = ptZutrFelder(1).iFeldNr              '--- ein zutreffendes Feld gefunden
                            FeldUpdate(ix1) = 1
                            FeldUpWert(ptZutrFelder(1).iFeldNr) = 1
                            sicherungsflag = True
                        ElseIf k = 1 Then
                            'Info: im ersten Durchlauf alle Felder mit allen Kriterien finden
                            For ix2 = 1 To falsch
                                ' In the first pass, a field with several candidates only takes
                                ' one that matches all its criteria. Later passes take the
                                ' candidate with the most matches, but only if that maximum is
                                ' unique.
                                If ptZutrFelder(ix2).bAlleKriterienOk = True Then
                                    GefFelder(ix1) = ptZutrFelder(ix2).iFeldNr              '--- ein zutreffendes Feld gefunden
                                    FeldUpdate(ix1) = 1
                                    FeldUpWert(ptZutrFelder(ix2).iFeldNr) = 1
                                    sicherungsflag = True
                                    Exit For
                                End If
                            Next ix2
                        Else
                            'mehere passende Felder gefunden
                            'a) prüfe ob das Update mehrere Kriterien hat die dem Feld zugewiesen werden können
                            'die Felder mit der höchsten Kriterienhäufigkeit suchen
                            ix2 = 0                             'Kriterienanzahl
                            iFaks = 0                           'Feldnr
                            iCounter = 0                        'Feldanzahl

                            For ix3 = 1 To falsch
                                If ptZutrFelder(ix3).iAnzKrit > ix2 Then
                                    ix2 = ptZutrFelder(ix3).iAnzKrit
                                    iFaks = ix3
                                    iCounter = 1
                                ElseIf ptZutrFelder(ix3).iAnzKrit = ix2 Then
                                    iCounter = iCounter + 1
                                End If
                            Next ix3
                            'Feld mit der größten Kriterienanzahl gefunden

                            If iCounter = 1 Then
                                GefFelder(ix1) = ptZutrFelder(iFaks).iFeldNr
                                FeldUpdate(ix1) = 1
                                FeldUpWert(ptZutrFelder(iFaks).iFeldNr) = 1
                                sicherungsflag = True
                            End If
                        End If

                    End If
                Next ix1

                'SICHERUNGSROUTINE
                If sicherungsflag = False And k > 1 Then
                    ' A later pass without any assignment ends matching, and ebene and rang are
                    ' then not copied.
                    sicherfehler = True
                    Exit Do
                End If

                ix2 = 0
                For ix1 = 1 To BSz.feldueb
                    ix2 = ix2 + FeldUpdate(ix1)
                Next ix1

                Select Case ix2
                    Case BSz.feldueb
                        Exit Do
                    ' With one old field left there is exactly one free update field, which is
                    ' taken without checking criteria.
                    Case BSz.feldueb - 1
                        For ix1 = 1 To BSz.feldueb
                            If FeldUpdate(ix1) = 0 Then

                                '--------- ix1 ist die zu korrigierende Feldnr.

                                For ix2 = 1 To BSz.feldupd
                                    If FeldUpWert(ix2) = 0 Then

                                        '----- Feld muss so oder verdreht sein
                                        GefFelder(ix1) = ix2

                                        Exit Do
                                    End If
                                Next ix2
                            End If
                        Next ix1

                End Select
            Loop

            If sicherfehler = False Then
                For fnr = 1 To BSz.feldueb
                    ' GefFelder maps each old field to its update field, whose ebene and rang it
                    ' takes over.
                    BSfeldueb(fnr).ebene = BSfeldupd(GefFelder(fnr)).ebene
                    BSfeldueb(fnr).rang = BSfeldupd(GefFelder(fnr)).rang
                Next fnr
            End If
        End If

        'Schritt 4: Endebene und Rang ermitteln

        For i = 1 To UBound(BSfeldupd)
            ' An etptr from -1 to -999 names an update field and is replaced by -(1000*ebene +
            ' rang) of that field. For example, field 3 with ebene 2 and rang 1 gives -2001.
            ' Values of -1000 or below are left alone.
            If BSfeldupd(i).etptr < 0 And BSfeldupd(i).etptr > -1000 Then
                j = Math.Abs(BSfeldupd(i).etptr)
                BSfeldupd(i).etptr = (-1000 * Asc_C(BSfeldupd(j).ebene)) - Asc_C(BSfeldupd(j).rang)
            End If
        Next i

        '----------------------------------------------------------- Einstieg ....

        If BSz.feldueb = 1 Then GefFelder(1) = 1

        '-------- jetzt sind alle Felder markiert ------------------- Feldnrn Ausrichten  
        'Ausrichtung der Felder ER
        For ix1 = 1 To BSz.iFlgER
            pscheck = ""
            ' sFeld holds update field numbers, two characters each, and each is replaced by the
            ' number of the old field mapped to it. Numbers with no mapped old field are dropped,
            ' so sFeld can become shorter.
            For ix2 = 1 To Len(BSflgER(ix1).sFeld) / 2
                k = GetInt16(Mid$(BSflgER(ix1).sFeld, 1 + (ix2 - 1) * 2, 2))
                'kein RB tauschen
                For ix3 = 1 To BSz.feldueb
                    If GefFelder(ix3) = k Then
                        pscheck = pscheck & GetString(ix3)
                        Exit For
                    End If
                Next ix3
            Next ix2

            BSflgER(ix1).sFeld = pscheck            '930809/V1200B/L2
        Next ix1
        'Ausrichtung der Felder EIN

        For ix1 = 1 To BSz.iEinlER
            pscheck = ""
            For ix2 = 1 To Len(BSeinlER(ix1).sFeld) / 2
                k = GetInt16(Mid$(BSeinlER(ix1).sFeld, 1 + (ix2 - 1) * 2, 2))
                For ix3 = 1 To BSz.feldueb
                    If GefFelder(ix3) = k Then
                        pscheck = pscheck & GetString(ix3)
                        Exit For
                    End If
                Next ix3
            Next ix2

            BSeinlER(ix1).sFeld = pscheck            '930809/V1200B/L2
        Next ix1

        csFehlerzeile = SICHER4                                                 'Sicherheitskonstantewiederherstellen
    End Sub
#End Region

End Module
