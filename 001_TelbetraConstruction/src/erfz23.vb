Imports Telbetra.Construction.Text
Imports Telbetra.Construction.Types
Imports Telbetra.Construction.Utility

Public Module erfz23

    Const klModul As Short = 6213 'SubModule-Kenner
    Const klModulID As Integer = 6213000   'Fehlerort: SubModul-Kenner + Unterprogramm-Kennung

    Public Sub ALLG_EckeausInnenteil(ByVal m As String, ByVal pfnr As Short, ByRef fbanz As Short, ByRef fbecke() As tEcke, ByRef fbanzs As Short, ByRef fbeckseite() As Teckseite, ByVal vsnr As Short, ByVal vx As Single, ByVal vy As Single, ByRef kz As FixedString, ByRef ecknr As Short, Optional ByVal pbAnkerpunkt As Boolean = False)
        Dim sKz As String = kz.ToString
        ALLG_EckeausInnenteil(m, pfnr, fbanz, fbecke, fbanzs, fbeckseite, vsnr, vx, vy, sKz, ecknr, pbAnkerpunkt)
        ' kz is rebuilt at its original length, so the "G" or " " from the String overload is
        ' stored without changing the FixedString size.
        kz = New FixedString(kz.Length, sKz)
    End Sub

    ''' <summary>
    ''' Registers side pfnr at corner (vx, vy). kz becomes "G" when an existing corner got a new
    ''' side entry and " " when a new corner was appended; ecknr is then that corner.
    ''' </summary>
    Public Sub ALLG_EckeausInnenteil(ByVal m As String, ByVal pfnr As Short, ByRef fbanz As Short, ByRef fbecke() As tEcke, ByRef fbanzs As Short, ByRef fbeckseite() As Teckseite, ByVal vsnr As Short, ByVal vx As Single, ByVal vy As Single, Optional ByRef kz As String = "", Optional ByRef ecknr As Short = 0, Optional ByVal pbAnkerpunkt As Boolean = False)
        Dim success As Integer
        success = csFehlerzeile
        ' Each routine sets csFehlerzeile to klModulID plus its own offset (here 6213002) and
        ' restores the caller's value on normal exit. If an exception escapes, the value stays at
        ' this routine's code.
        csFehlerzeile = klModulID + 2

        Dim i, z As Short

        ' Corners and sides are used from index 1, so index 0 is never read and the lookups can
        ' return 0 for "not found".
        i = 1
        Do While i <= fbanz
            ' Points within 0.1 on both axes count as the same corner, e.g. (100.05, 200) matches
            ' (100, 200.09).
            If (Math.Abs(fbecke(i).x - vx) < 0.1) And (Math.Abs(fbecke(i).y - vy) < 0.1) Then
                z = ALLG_innenteilbereitsinEcke(i, pfnr, fbanzs, fbeckseite)
                If z = 0 Then
                    fbecke(i).anz = fbecke(i).anz + 1
                    fbanzs += 1
                    ReDim Preserve fbeckseite(fbanzs)
                    Initialize(fbeckseite)
                    fbeckseite(fbanzs).enr = i
                    fbeckseite(fbanzs).snr = pfnr
                    fbeckseite(fbanzs).vb = StringTools.GetChar(m)
                    kz = "G"
                    ecknr = i
                    Exit Do
                Else
                    If m = "ES" Then
                        'Es darf keinen Keil an eine S geben, in die der Innenteil hineinläuft
                        'Wir machen daher eine D hinein
                        fbecke(i).anz = fbecke(i).anz + 1
                        fbanzs += 1
                        ReDim Preserve fbeckseite(fbanzs)
                        Initialize(fbeckseite)
                        fbeckseite(fbanzs).enr = i
                        fbeckseite(fbanzs).snr = vsnr
                        fbeckseite(fbanzs).vb = "D"c 'D
                        kz = "G"
                        ecknr = i
                        Exit Do
                    Else
                        ' A side entry for this corner and profile already exists, so only its vb
                        ' is overwritten. No side is added, and kz and ecknr keep the values the
                        ' caller passed in.
                        fbeckseite(z).vb = StringTools.GetChar(m)
                    End If
                    Exit Do
                End If
            End If
            i = i + 1
        Loop

        ' Every match leaves the loop early, so i passes fbanz only when no corner lay within 0.1
        ' of (vx, vy). Only then is a new corner appended.
        If i > fbanz Then
            fbanz += 1
            ReDim Preserve fbecke(fbanz)
            Initialize(fbecke)
            fbecke(fbanz).x = vx
            fbecke(fbanz).y = vy
            If pbAnkerpunkt Then
                fbecke(fbanz).anz = 1
                fbanzs += 1
                ReDim Preserve fbeckseite(fbanzs)
                Initialize(fbeckseite)
                fbeckseite(fbanzs).enr = fbanz
                fbeckseite(fbanzs).snr = pfnr
                fbeckseite(fbanzs).vb = StringTools.GetChar(m)
            Else
                ' A new corner without pbAnkerpunkt gets two sides: the "D" side for vsnr at
                ' fbanzs-1, then the side for pfnr at fbanzs. anz 2 counts these two entries.
                fbecke(fbanz).anz = 2
                fbanzs += 2
                ReDim Preserve fbeckseite(fbanzs)
                Initialize(fbeckseite)
                fbeckseite(fbanzs - 1).enr = fbanz
                fbeckseite(fbanzs - 1).snr = vsnr
                fbeckseite(fbanzs - 1).vb = "D"c  'D
                fbeckseite(fbanzs).enr = fbanz
                fbeckseite(fbanzs).snr = pfnr
                fbeckseite(fbanzs).vb = StringTools.GetChar(m)
            End If
            kz = " "
            ecknr = fbanz
        End If

        csFehlerzeile = success
    End Sub

    Public Function ALLG_indexausSeitentab(ByVal nr As Short, ByVal anztab As Short, ByRef seitentab() As Short) As Short
        Dim success As Integer
        success = csFehlerzeile
        csFehlerzeile = klModulID + 4

        Dim i As Short

        ' Returns 0 when nr is not in seitentab(1..anztab), and the first index when nr occurs
        ' more than once.
        For i = 1 To anztab
            If seitentab(i) = nr Then
                ALLG_indexausSeitentab = i
                Exit For
            End If
        Next i
        csFehlerzeile = success
    End Function

    'enr=21: innenteil an 3., 4. Seite läuft in das vorherige Element
    Public Function ALLG_innenteilbereitsinEcke(ByVal enr As Short, ByVal pnr As Short, ByVal fbanzs As Short, ByRef fbeckseite() As Teckseite) As Short
        Dim success As Integer
        success = csFehlerzeile
        csFehlerzeile = klModulID + 6

        Dim i As Short
        ' Returns 0 when no side entry exists for this corner and profile; with duplicates the
        ' first one wins.
        ALLG_innenteilbereitsinEcke = 0
        For i = 1 To fbanzs
            If (fbeckseite(i).enr = enr) And (fbeckseite(i).snr = pnr) Then
                ALLG_innenteilbereitsinEcke = i
                Exit For
            End If
        Next i
        csFehlerzeile = success
    End Function

    Public Sub PRF_Setzen(ByVal piWas As Short, ByRef piId() As Short, ByVal piWert As Short, Optional ByRef piIdx As Short = Nothing, Optional ByVal pbModellSetzen As Boolean = False)
        'Admin des Profilarrays BS0prfch().
        '
        'Der Union SzType gibt die für jedes Profil zu ändernden Eigenschaften an.
        'Im Schlüssel piId wird das Profil spezifiziert.

        'Aufruf:  CALL PRF_Setzen(<Union SzType>, piId(), <Eigenschaftenänderung (bei SzType=7 ungenutzt)>)

        Dim success As Integer
        ' On return piIdx holds the table index of the matched or newly filled entry.
        success = csFehlerzeile
        csFehlerzeile = klModulID + 8

        Dim i, j As Short
        Dim bExist As Boolean = False

        'j = suchen, ob Werte des Schlüssels piId in der Tabelle BS0prfch() bereits vorhanden sind.
        For i = 1 To BSz.iPrfCh
            If Not BSprfch(i).bFrei Then
                If piWas = BSprfch(i).iWas Then
                    bExist = True
                    ' Element-Index bei Bordere-Kanten-Abtsände nicht auswerten
                    For j = 0 To 5
                        ' For piWas 5, keys that differ only in iId(3) match the same entry. All
                        ' other types compare all six slots.
                        If (piWas = 5) And (j = 3) Then Continue For

                        If piId(j) <> BSprfch(i).iId(j) Then
                            bExist = False
                            Exit For
                        End If
                    Next j

                    If bExist Then
                        piIdx = i
                        Exit For
                    End If
                End If
            End If
        Next i

        If bExist Then
            'Profilarrayelement gefunden, Eigenschaft piWert(1..16) dazuaddieren
            BSprfch(piIdx).iChanged = BSprfch(piIdx).iChanged Or piWert

            'und Flag "Modell editieren" setzen, damit bei Modelleingabe
            'gesetzte globale Bearbeitung (DMBT) bzw. Modell-Profile löschen (ERFB)
            'erkannt wird
            If (piWas = 5) And (Not gtDaten67.bNeuePosition) And (pbModellSetzen) Then

                ' piWas 5 keys are matched without iId(3), so an entry keeps the iId(3) it was
                ' created with. A different iId(3) passed here adds bit 16 to iChanged and leaves
                ' the stored iId(3) unchanged.
                If piId(3) <> BSprfch(piIdx).iId(3) Then '-> aktuelles Modell wurde geändert/umgespeichert
                    BSprfch(piIdx).iChanged = BSprfch(piIdx).iChanged Or 16
                End If
            End If

        Else
            piIdx = 0
            'mindestens eine Profilverwendungsstelle zum Setzen eines
            'profils in BS0prfch in Abhängigkeit zum Profiltyp (pfek = 'v', 's', 'f' ...)
            'BS0prfch(profilnr)-> Profilname, tiefe, stbr und zusatzname

            For i = 1 To BSz.iPrfCh
                If BSprfch(i).bFrei Then
                    piIdx = i
                    Exit For
                End If
            Next i
            If piIdx = 0 Then
                'Neues Item
                BSz.iPrfCh = BSz.iPrfCh + 1
                ReDim Preserve BSprfch(BSz.iPrfCh)
                Initialize(BSprfch)
                piIdx = BSz.iPrfCh
            End If
            BSprfch(piIdx).bFrei = False
            BSprfch(piIdx).iWas = piWas
            ' A new entry takes piWert as it is, not ORed, and copies all six key slots including
            ' iId(3).
            BSprfch(piIdx).iChanged = piWert
            For j = 0 To 5
                BSprfch(piIdx).iId(j) = piId(j)
            Next
        End If

        csFehlerzeile = success
    End Sub

    Public Sub PRF_Loeschen(ByVal piWas As Short, ByVal piAnz As Short, ByRef piIdx() As Short, Optional ByVal piHolzAlu As Short = Nothing)

        'Löschen von Profilen im Profilarray BS0prfch().
        '
        'Aufruf:  CALL PRF_Loeschen(<Union SzType>, <Anzahl> piIdx(), <optional Holz/Alu>))

        Dim success As Integer
        success = csFehlerzeile
        csFehlerzeile = klModulID + 10

        Dim i, j, l As Integer
        Dim m() As Short

        ReDim m(1)

        If BSz.iPrfCh = 0 Then
            ' csFehlerzeile is restored before the early exit so it is not left at this routine's
            ' code.
            csFehlerzeile = success
            Exit Sub
        End If

        ' piWas 10 covers types 11 to 15 and piWas 20 covers types 21 and 22. Any other value
        ' frees only its own type.
        Select Case piWas
            Case 10
                l = 5
                ReDim m(5)
                m(1) = 11
                m(2) = 12
                m(3) = 13
                m(4) = 14
                m(5) = 15
            Case 20
                l = 2
                ReDim m(2)
                m(1) = 21
                m(2) = 22
            Case Else
                l = 1
                m(1) = piWas
        End Select

        Dim GefundenInProfCh As Boolean()

        ' Each piIdx(i) above 0 must be at most BSz.iPrfCh; those entries are kept. Entries are
        ' only marked free, so the table length and the indices of the other entries do not
        ' change.
        ReDim GefundenInProfCh(BSz.iPrfCh)
        For i = 1 To piAnz
            If piIdx(i) > 0 Then
                'wenn in BS0prfch() die Elemente nur auf 'frei gestellt' werden sollen,
                'so wird in GefundenInProfCh() markiert, welche Profile nicht gelöscht bzw.
                'freigestellt werden sollen
                GefundenInProfCh(piIdx(i)) = True
            End If
        Next i

        For i = 1 To BSz.iPrfCh
            If (Not BSprfch(i).bFrei) And (Not GefundenInProfCh(i)) Then
                For j = 1 To l
                    If (BSprfch(i).iWas = m(j)) Then
                        ' piHolzAlu 0, also the default, frees regardless of iId(5). A positive
                        ' value frees only entries whose iId(5) equals it, and a negative value
                        ' frees nothing.
                        If ((piHolzAlu > 0) And (BSprfch(i).iId(5) = piHolzAlu)) Or piHolzAlu = 0 Then
                            BSprfch(i).bFrei = True
                            Exit For
                        End If
                    End If
                Next j
            End If
        Next i
        csFehlerzeile = success
    End Sub

    ' *** PRF_ID-Nummer in piIdNr() für das Glas piGlasNr bei Modell piModellNr ***
    Public Sub PRF_IdNr_Glas(ByVal piGlasNr As Short, ByVal piModellNr As Short, ByRef piIdNr() As Short)

        ' Only slots 0 to 3, and slot 5 when the kz bit is set, are written. Matching compares all
        ' six slots, so the caller must clear piIdNr first or stale values become part of the key.
        Dim success As Integer
        success = csFehlerzeile
        csFehlerzeile = klModulID + 12

        Dim i, j, n, m As Short

        n = BSglas(piGlasNr).feldnr
        piIdNr(0) = Asc_C(BSfeldueb(n).ebene)
        piIdNr(1) = Asc_C(BSfeldueb(n).rang)

        ' Bit 64 of the kz code selects the second glass list gptr(2) and marks the key with
        ' piIdNr(5) = 1.
        If (Asc_C(BSglas(piGlasNr).kz) And 64) > 0 Then 'Projektion getroffen?
            m = 2
            piIdNr(5) = 1
        Else
            m = 1
        End If

        j = 0

        i = BSfeldueb(n).gptr(m)
        ' m is reused as the cursor that walks the ring of glasses through wptr, from the list
        ' head i back to i.
        m = i
        If m > 0 Then
            Do
                j += 1
                If m = piGlasNr Then
                    ' Positions are counted from 1 at the list head, so the third glass reached
                    ' gives 3. If the list is empty or piGlasNr is not in the ring, piIdNr(2)
                    ' keeps the value passed in.
                    piIdNr(2) = j 'Glasnummer im Feld mit eindeutiger IdNr bestimmen
                    Exit Do
                End If
                m = BSglas(m).wptr
            Loop While m <> i
        End If

        piIdNr(3) = piModellNr

        csFehlerzeile = success
    End Sub

    ' *** PRF_ID-Nummer in piIdNr() für das Feld piFeldNr ***
    Public Sub PRF_IdNr_Feld(ByVal piFeldNr As Short, ByVal pbVerbund As Boolean, ByRef piIdNr() As Short)

        Dim success As Integer
        success = csFehlerzeile
        csFehlerzeile = klModulID + 14

        piIdNr(0) = Asc_C(BSfeldueb(piFeldNr).ebene)
        piIdNr(1) = Asc_C(BSfeldueb(piFeldNr).rang)
        If pbVerbund Then
            piIdNr(5) = 1
        End If

        csFehlerzeile = success
    End Sub

    ' *** PRF_ID-Nummer in piIdNr() für den Rolladenbereich piIdx ***
    Public Sub PRF_IdNr_Rolladenbereich(ByVal piIdx As Short, ByRef piIdNr() As Short)

        Dim success As Integer
        success = csFehlerzeile
        csFehlerzeile = klModulID + 16

        piIdNr(0) = BSrollber(piIdx).iIdL
        piIdNr(1) = BSrollber(piIdx).iIdR

        csFehlerzeile = success
    End Sub

    ' *** PRF_ID-Nummer in piIdNr() für den Jalousie-Bereich piIdx ***
    Public Sub PRF_IdNr_Jalousie(ByVal piIdx As Short, ByRef piIdNr() As Short)

        Dim success As Integer
        success = csFehlerzeile
        csFehlerzeile = klModulID + 18

        Dim w As Short
        ' Only slots 0 to 3 are copied; slots 4 and 5 keep the caller's values.
        For w = 0 To 3
            piIdNr(w) = BSbereichJ(piIdx).iIdNr(w)
        Next
        csFehlerzeile = success
    End Sub

    ' *** PRF_ID-Nummer in piIdNr() für den Fliegengitter-Bereich piIdx ***
    Public Sub PRF_IdNr_Fliegengitter(ByVal piIdx As Short, ByRef piIdNr() As Short)

        Dim success As Integer
        success = csFehlerzeile
        csFehlerzeile = klModulID + 20

        Dim w As Short
        For w = 0 To 3
            piIdNr(w) = BSbereichF(piIdx).iIdNr(w)
        Next
        csFehlerzeile = success
    End Sub

    ' *** PRF_ID-Nummer aus Rahmen-Verbundfeldseite piIdx von Feld portien() in piIdNr() ***
    Public Sub PRF_IdNr_FluegelProf(ByVal piDurchlauf As Short, ByVal piFeldNr As Short, ByVal pbVerbund As Boolean, ByVal piIdx As Short, ByRef piIdNr() As Short, ByRef BS0felds() As Tfeldseite)

        Dim success As Integer
        success = csFehlerzeile
        csFehlerzeile = klModulID + 22

        piIdNr(0) = Asc_C(BSfeldueb(piFeldNr).ebene)
        piIdNr(1) = Asc_C(BSfeldueb(piFeldNr).rang)
        ' Slot 2 takes the snr stored in BSurfelds at the side's snr, not the side's own snr.
        piIdNr(2) = BSurfelds(BS0felds(piIdx).snr).snr
        piIdNr(3) = Asc_C(BS0felds(piIdx).anfecke)
        piIdNr(4) = Asc_C(BS0felds(piIdx).endecke)

        ' piIdNr(5) = 1 for a compound field or the second pass keeps these keys apart from
        ' first-pass keys, since slot 5 is part of every comparison.
        If pbVerbund Or piDurchlauf = 2 Then
            piIdNr(5) = 1
        End If

        csFehlerzeile = success
    End Sub

    ' *** PRF_ID-Nummer aus Flügel-Stulpseite piPnr in piIdNr() ***
    Public Sub PRF_IdNr_FluegelStulp(ByVal piDurchlauf As Short, ByVal piPnr As Short, ByRef piIdNr() As Short)

        Dim success As Integer
        success = csFehlerzeile
        csFehlerzeile = klModulID + 24

        piIdNr(0) = piPnr
        If piDurchlauf = 2 Then
            piIdNr(5) = 1
        End If

        csFehlerzeile = success
    End Sub

    ' *** PRF_ID-Nummer aus Blendrahmen-Seite piIdx von Feld blaustlg() in piIdNr() ***
    Public Sub PRF_IdNr_RahmenBld(ByVal piDurchlauf As Short, ByVal piIdx As Short, ByRef piIdNr() As Short, ByRef BS0bld() As Tblendrahmen)

        Dim success As Integer
        success = csFehlerzeile
        csFehlerzeile = klModulID + 26

        piIdNr(0) = BS0bld(piIdx).snr
        piIdNr(1) = Asc_C(BS0bld(piIdx).anfecke)
        piIdNr(2) = Asc_C(BS0bld(piIdx).endecke)
        If piDurchlauf = 2 Then
            piIdNr(5) = 1
        End If

        csFehlerzeile = success
    End Sub

    ' *** PRF_ID-Nummer aus Blendrahmen-Seite piIdx von Feld blaustlg() in piIdNr() ***
    Public Sub PRF_IdNr_RahmenBldW(ByVal piIdx As Short, ByRef piIdNr() As Short)

        '00'Wichtig ist, dass bei der Ausgabe, wie hier nin RHN_Holztuer, jede Seite der BS0bld() des Flügels
        '00'ausgegeben wird, da in piIdNr() sonst nicht die eindeutige Indexnummer (von bis) bezogen wird.
        '00'Gleiches gilt für PRF_IdNr_RahmenPfRi(piDurchlauf, piIdx, piIdNr) und PRF_IdNr_RahmenEv()

        Dim success As Integer
        success = csFehlerzeile
        csFehlerzeile = klModulID + 28

        ' Unlike PRF_IdNr_RahmenBld, slot 5 is never set here, so the pass number plays no part in
        ' this key.
        piIdNr(0) = BSblaustlg(piIdx).snr
        piIdNr(1) = Asc_C(BSblaustlg(piIdx).anfecke)
        piIdNr(2) = Asc_C(BSblaustlg(piIdx).endecke)
        '-> 'w' im RHN_Holztuer soll für die Profilzerspanung gewertet werden

        csFehlerzeile = success
    End Sub

    'Blendrahmen PFAUSTLG Flaches Profil
    ' *** PRF_ID-Nummer aus Blendrahmen Riegel des Feldes piIdx von pfaustlg() in piIdNr() ***
    Public Sub PRF_IdNr_RahmenPfRi(ByVal piDurchlauf As Short, ByVal piIdx As Short, ByRef piIdNr() As Short)
        Dim success As Integer
        success = csFehlerzeile
        csFehlerzeile = klModulID + 30

        piIdNr(0) = piIdx
        If piDurchlauf = 2 Then
            piIdNr(5) = 1
        End If

        csFehlerzeile = success
    End Sub

    Public Sub PRF_IdNr_RahmenPfRiW(ByVal piIdx As Short, ByRef piIdNr() As Short)

        Dim success As Integer
        success = csFehlerzeile
        csFehlerzeile = klModulID + 32

        ' ebene, aptr and eptr are taken as stored, without Asc_C, and slot 5 is not set.
        piIdNr(0) = BSpfaustlg(piIdx).ebene
        piIdNr(1) = BSpfaustlg(piIdx).aptr
        piIdNr(2) = BSpfaustlg(piIdx).eptr

        csFehlerzeile = success
    End Sub


    Public Sub PRF_IdNr_RahmenEv(ByVal piDurchlauf As Short, ByVal piIdxUeb As Short, ByVal piIdx As Short, ByRef piIdNr() As Short, ByRef BS0koppueb() As Tkopplungueberblick, ByRef BS0koppteil() As Tkopplungteil)
        '00'Wichtig: Siehe Bemerkung in PRF_IdNr_RahmenBldW(piIdx, piIdNr)

        Dim success As Integer
        success = csFehlerzeile
        csFehlerzeile = klModulID + 34

        Dim i, j, k As Short
        k = 0
        piIdNr(0) = BS0koppueb(piIdxUeb).pnr
        ' Counts indices from tptr+1 to tptr+anzt-2. With tptr 10 and anzt 5, indices 11 to 13 are
        ' checked and piIdx 12 gives part number 2. Any piIdx outside this range leaves piIdNr(1)
        ' unchanged.
        j = BS0koppueb(piIdxUeb).tptr + 1
        For i = j To (BS0koppueb(piIdxUeb).tptr + BS0koppueb(piIdxUeb).anzt - 2)
            k += 1
            If i = piIdx Then
                piIdNr(1) = k 'Teilenummer bestimmen
                Exit For
            End If
        Next
        If piDurchlauf = 2 Then
            piIdNr(5) = 1
        End If

        csFehlerzeile = success
    End Sub

    'Fall- Executer
    ' *** PRF_ID-Nummer für sonstiges Element piElemNr ***
    Public Sub PRF_IdNr_Element(ByVal piDurchlauf As Short, ByVal piElemNr As Short, ByRef piIdNr() As Short)

        Dim success As Integer
        success = csFehlerzeile
        csFehlerzeile = klModulID + 36

        piIdNr(0) = piElemNr
        If piDurchlauf = 2 Then
            piIdNr(5) = 1
        End If

        csFehlerzeile = success
    End Sub


    Public Sub PRF_ZurueckSetzen(ByVal piWas As Short, ByRef piId() As Short, ByVal piWert As Short)

        Dim success As Integer
        success = csFehlerzeile
        csFehlerzeile = klModulID + 38

        Dim i, j, k As Short
        Dim bExist As Boolean = False

        'j = suchen, ob Werte des Schlüssels piId in der Tabelle BS0prfch() bereits vorhanden sind.
        For i = 1 To BSz.iPrfCh
            If Not BSprfch(i).bFrei Then
                If piWas = BSprfch(i).iWas Then
                    bExist = True
                    'für piWas=5: ungleich, wenn BS0prfch().iId bis auf Element-Index (iId(3)) ungleich sind
                    For j = 0 To 5
                        If (piWas = 5) And (j = 3) Then Continue For
                        If piId(j) <> BSprfch(i).iId(j) Then
                            'kein Treffer
                            bExist = False
                            Exit For
                        End If
                    Next j

                    If bExist Then
                        k = i
                        Exit For
                    End If
                End If
            End If
        Next i

        If bExist Then
            'Profilarrayelement gefunden, Eigenschaft piWert(1..16) zurücknehmen
            BSprfch(k).iChanged = BSprfch(k).iChanged And Not piWert
        End If

        csFehlerzeile = success
    End Sub

    'liefert die Aenderungs/Bearbeitungsmerker, wie von PRF_ZurueckSetzen intern benötigt
    Public Function PRF_HoleAendModus(ByVal piWas As Short, ByRef piId() As Short) As Short

        Dim success As Integer
        success = csFehlerzeile
        csFehlerzeile = klModulID + 40

        Dim i, j, k As Short
        Dim bExist As Boolean = False
        PRF_HoleAendModus = 0
        'j = suchen, ob Werte des Schlüssels piId in der Tabelle BS0prfch() bereits vorhanden sind.
        For i = 1 To BSz.iPrfCh
            If Not BSprfch(i).bFrei Then
                If piWas = BSprfch(i).iWas Then
                    bExist = True
                    'für piWas=5: ungleich, wenn BS0prfch().iId bis auf Element-Index (iId(3)) ungleich sind
                    For j = 0 To 5
                        If (piWas = 5) And (j = 3) Then Continue For
                        If piId(j) <> BSprfch(i).iId(j) Then
                            'kein Treffer
                            bExist = False
                            Exit For
                        End If
                    Next j

                    If bExist Then
                        k = i
                        Exit For
                    End If
                End If
            End If
        Next i

        If bExist Then
            ' A key with no entry returns 0, the same as an entry with no bits set.
            PRF_HoleAendModus = BSprfch(k).iChanged
        End If
        csFehlerzeile = success
    End Function

End Module
