' Keeps the shared error table xtFehler (entries 1 to xiFehlges) and the counters and flags that
' go with it. ALLG_FEHL_aufnehmen records an entry unless an equal one already exists, reusing a
' slot when it can, and updates the count or callback for its kind. The delete routines do not
' shrink the array; they set sKz to "F", and every other routine treats "F" entries as free.
' ALLG_FEHL_gesetzt and ALLG_FEHL_loeschen filter analysis entries by the condition bits they are
' given, and the KlassNr helpers build the two-byte class numbers those filters take apart. Every
' routine that sets csFehlerzeile saves the caller's value first and restores it before returning.
Imports Telbetra.Construction.Text
Imports Telbetra.Construction.Callbacks
Imports Telbetra.Construction.Utility
Imports Telbetra.Framework.Exchange

Public Module Erfz28
    Private Const klModul As Int16 = 6218 ' Nr. für Fehlerbehandlung
    ''' <summary>
    ''' Base for the position markers: each routine writes klModulID plus its own offset into
    ''' csFehlerzeile.
    ''' </summary>
    Private Const klModulID As Int32 = 6218000 ' inkl. der ersten drei Stellen der Versionsnr.

    ' Fehlerarten (Zeichencode von xtFehler().sKz), wie Fehlerart.
    Private Const Fehlerart_Analyse As Int32 = Fehlerart.Analyse
    Private Const Fehlerart_Direktmeldung As Int32 = Fehlerart.Direktmeldung
    Private Const Fehlerart_Datei As Int32 = Fehlerart.Datei
    ''' <summary>
    ''' A literal bit value, unlike its neighbours; in ALLG_FEHL_aufnehmen it is used only to set
    ''' gtSpezDat.bErfErrVorhanden.
    ''' </summary>
    Private Const Fehlerart_ErfassungErrorVorhanden As Int32 = 16
    Private Const Fehlerart_ErfassungHinweisbehandelt As Int32 = Fehlerart.Hinweis
    ' Stufe, auf die ALLG_FEHL_gesetzt die Id umrechnet.
    Private Const Stufe_PLV As Int32 = 1
    Private Const Stufe_Feld As Int32 = 2
    Private Const Stufe_Glas As Int32 = 3
    ' xiProgramm: 1 Erfassen, 2 Auswerten, 3 Prüflauf der Waage.
    Private Const Programm_Erfassung As Int16 = 1
    Private Const Programm_Waage As Int16 = 3
    Private Const Aus As Int16 = 0
    ''' <summary>
    ''' -1 is the integer value of True in VB, written into glAbbruchFehler.
    ''' </summary>
    Private Const gcbOn As Integer = -1

    ''' <summary>
    ''' Short form with no error code or type: forwards with piErrorKode 0 and piErrorTyp 0. The
    ''' full overload saves and restores csFehlerzeile itself.
    ''' </summary>
    Public Sub ALLG_FEHL_aufnehmen(ByVal piFehlerart As Int32, ByVal piKlassNr As Int32, ByVal piIdNr As Int32, ByVal psSuchbegriff As String, ByVal piFehlerNr As Int32, Optional ByVal pbNichtLoeschen As Boolean = False)
        Dim lError As Int32 = csFehlerzeile
        csFehlerzeile = klModulID + 2
        ALLG_FEHL_aufnehmen(piFehlerart, piKlassNr, piIdNr, psSuchbegriff, piFehlerNr, 0, 0, pbNichtLoeschen) ' mit pruefeFehlerNr
        csFehlerzeile = lError
    End Sub

    ''' <summary>
    ''' Forwards with piErrorTyp 0.
    ''' </summary>
    Public Sub ALLG_FEHL_aufnehmen(ByVal piFehlerart As Int32, ByVal piKlassNr As Int32, ByVal piIdNr As Int32, ByVal psSuchbegriff As String, ByVal piFehlerNr As Int32, ByVal piErrorKode As Int32, Optional ByVal pbNichtLoeschen As Boolean = False)
        Dim lError As Int32 = csFehlerzeile
        csFehlerzeile = klModulID + 2
        ALLG_FEHL_aufnehmen(piFehlerart, piKlassNr, piIdNr, psSuchbegriff, piFehlerNr, piErrorKode, 0, pbNichtLoeschen) ' mit pruefeFehlerNr
        csFehlerzeile = lError
    End Sub

    ''' <summary>
    ''' Records one error. In the capture program only direct messages and hints get through. An
    ''' equal existing entry stops the recording; otherwise a slot found by SuchinType_xtFehler is
    ''' reused or the array grows by one. The kind is stored as the character code of sKz, and
    ''' further marker bits are set on that code.
    ''' </summary>
    Public Sub ALLG_FEHL_aufnehmen(ByVal piFehlerart As Int32, ByVal piKlassNr As Int32, ByVal piIdNr As Int32, ByVal psSuchbegriff As String, ByVal piFehlerNr As Int32, ByVal piErrorKode As Int32, ByVal piErrorTyp As Int32, Optional ByVal pbNichtLoeschen As Boolean = False)
        Dim lError As Int32 = csFehlerzeile
        csFehlerzeile = klModulID + 2
        Dim lbNewEntry, lbUebernehmen, lbExisting As Boolean ' NewEntry-> soll neu aufgenommen werden?
        Dim lsSuchbegriff As String = String.Empty
        Dim lsText As String = String.Empty
        Dim liIndex As Int16

        ' Str puts a leading space before non-negative numbers, and the search term follows the
        ' saved line value with no separator.
        Loggen("z28 art akt dat x$ fehl fehlzeil" & Str(piFehlerart) & "/" & Str(piKlassNr) & "/" & Str(piIdNr) & "/" & Str(piFehlerNr) & "/" & Str(lError) & psSuchbegriff)

        ' In the capture program (xiProgramm 1), every kind other than direct message and hint
        ' returns here without changing the table, the flags or the abort check.
        If Not piFehlerart = Fehlerart_Direktmeldung And Not piFehlerart = Fehlerart_ErfassungHinweisbehandelt And xiProgramm = Programm_Erfassung Then
            csFehlerzeile = lError
            Exit Sub
        End If

        ' Runs before the duplicate check, so glAbbruchFehler can be set even when the error is
        ' already listed.
        If xiProgramm = Programm_Erfassung And gbKommeAusErfassung = True Then
            ALLG_FEHL_PruefeFehlerNr(piFehlerNr)
        End If

        ' These flags are set even if the entry later turns out to be a duplicate.
        If piFehlerart = Fehlerart_Direktmeldung Then
            xbDirektfehler = True
        ElseIf piFehlerart = Fehlerart_Datei Then
            xbDateifehler = True
            If gtSchalter.bFormErfassungGeladen Then
                Callbacks.ALLG_StatusDateiEnablen.Invoke()
            End If
        End If

        ' Nur beim Prüflauf der Waage (wenn keine Prüfung ausgewählt wurde) werden die Direktmeldungen wegen
        ' STRUKTURPRUEFUNG von 'X' auf 'F' gesetzt.
        If piFehlerart = Fehlerart_Direktmeldung And Public50.xiFehlanz = Aus Then
            If xiProgramm = Programm_Waage Then
                For liIndex = 1 To xiFehlges
                    If xtFehler(liIndex).sKz = "X"c Then
                        xtFehler(liIndex).sKz = "F"c
                        xtFehler(liIndex).iAnz = Aus
                    End If
                Next liIndex
            End If
        End If

        ' Duplicate search. Without gbKommeAusErfassung, "X" entries are skipped. With it, every
        ' entry is a candidate, and "X" entries also set lbUebernehmen, which bypasses the kind
        ' test below.
        lbNewEntry = True
        lsSuchbegriff = Trim(psSuchbegriff)
        For liIndex = 1 To xiFehlges
            lbExisting = False
            lbUebernehmen = False
            If gbKommeAusErfassung = True Then
                ' w6148: es sollen alle Fehler 'X' (Obsolet) gelöscht werden.
                If xtFehler(liIndex).sKz = "X" Then
                    lbExisting = True
                    lbUebernehmen = True
                ElseIf xtFehler(liIndex).sKz <> "X" Then
                    lbExisting = True
                End If
            Else
                If xtFehler(liIndex).sKz <> "X" Then
                    lbExisting = True
                End If
            End If

            ' "F" entries are free slots and never count as duplicates.
            If xtFehler(liIndex).sKz <> "F" Then ' Denn diese sind NICHT vorhanden.
                If lbExisting Then
                    ' All bits of piFehlerart must be set in the stored code. An entry stored as
                    ' the kind plus the search-text bit 128 therefore still matches its kind.
                    If (Asc_C(xtFehler(liIndex).sKz) And piFehlerart) = piFehlerart _
                       Or lbUebernehmen = True Then

                        ' A duplicate needs the same class, id and error number.
                        If xtFehler(liIndex).iKlassNr = piKlassNr And xtFehler(liIndex).iIdNr = piIdNr _
                           And xtFehler(liIndex).iFehlerNr = piFehlerNr Then

                            ' VB binds And tighter than Or. When the entry carries bit 128 (or it
                            ' is an "X" entry and a direct message is being recorded), the stored
                            ' text must also equal the trimmed search term. Otherwise the three
                            ' numbers alone decide.
                            If (Asc_C(xtFehler(liIndex).sKz) And 128) = 128 Or _
                               piFehlerart = Fehlerart_Direktmeldung And xtFehler(liIndex).sKz = "X" Then
                                If Trim(xtFehler(liIndex).sText) = lsSuchbegriff Then
                                    lbNewEntry = False
                                    ' A repeated "article not found" error marks the existing
                                    ' entry with iAnz 2.
                                    If piFehlerNr = Fehlernummern.Artikel_nicht_gefunden Then
                                        xtFehler(liIndex).iAnz = 2
                                    End If
                                    Exit For
                                End If
                            Else
                                ' The loop keeps running, but nothing sets lbNewEntry back to
                                ' True.
                                lbNewEntry = False
                            End If
                        End If ' If xtFehler(liIndex).iKlassNr...
                    End If ' If (Asc_C(xtFehler(liIndex).sKz)...
                End If ' If lbExisting
            End If ' If xtFehler(liIndex).sKz <> "F" Then
        Next liIndex

        If lbNewEntry = True Then
            ' An empty table always appends. Otherwise a result of 0 from SuchinType_xtFehler also
            ' appends, and any other result names the slot that is overwritten.
            If xiFehlges = Aus Then
                liIndex = Aus
            Else
                liIndex = SuchinType_xtFehler() ' Array nach Suchkriterien durchsuchen
            End If
            If liIndex = Aus Then
                xiFehlges = xiFehlges + 1
                ' The array is sized to the count, so index 0 stays unused and entries run from 1
                ' to xiFehlges.
                ReDim Preserve xtFehler(xiFehlges)
                Initialize(xtFehler)
                liIndex = xiFehlges
            End If
            ' Every field is written here, so a reused slot keeps nothing from its old entry
            ' except iAnz when pbNichtLoeschen is off.
            xtFehler(liIndex).sKz = Chr(piFehlerart)
            xtFehler(liIndex).iKlassNr = piKlassNr
            xtFehler(liIndex).iIdNr = piIdNr
            xtFehler(liIndex).iFehlerNr = piFehlerNr
            xtFehler(liIndex).iErrorKode = piErrorKode
            xtFehler(liIndex).iErrorTyp = piErrorTyp ' WA02
            ' Marks the entry with Markierung.Loeschen_nach_Speichern and sets iAnz to 1.
            If pbNichtLoeschen Then
                ALLG_SetzeBit(xtFehler(liIndex).sKz, Markierung.Loeschen_nach_Speichern, 1)
                xtFehler(liIndex).iAnz = 1
            End If
            ' neu: der Suchinhalt soll gespeichert werden (WA-Programme)
            If Not lsSuchbegriff.Equals(String.Empty) Then
                ALLG_SetzeBit(xtFehler(liIndex).sKz, 128, 1)
                xtFehler(liIndex).sText = lsSuchbegriff
            Else
                xtFehler(liIndex).sText = ""
            End If

            ' Counts by the exact kind value passed in, not by the stored code with its added
            ' bits.
            Select Case piFehlerart
                Case 3
                    ' 10/2015: 3=Hinweis (nicht auswertbar) wird nicht mehr gezählt.

                Case Fehlerart_Direktmeldung
                    xiFehlanz = xiFehlanz + 1

                Case Fehlerart_Datei
                    xiFehldat = xiFehldat + 1

                Case Fehlerart_Analyse
                    up = "S"

                Case Fehlerart_ErfassungErrorVorhanden
                    gtSpezDat.bErfErrVorhanden = True 'War ganz am Anfang dieser Funktion!

                Case Fehlerart_ErfassungHinweisbehandelt
                    xiAnzHinw = xiAnzHinw + 1
                    ' The hint dialog callback runs only when the form is loaded and the
                    ' KEIN_Dialog bit is clear in CSaftmerk.merkmal3.
                    If (Asc_C(CSaftmerk.merkmal3) And Markierung_csAftmerk_Merkmal3.KEIN_Dialog) = 0 AndAlso _
                        gtSchalter.bFormErfassungGeladen Then
                        Callbacks.Anzeige_ErfHinw.Invoke()
                    End If
            End Select
        End If
        csFehlerzeile = lError
    End Sub

    ''' <summary>
    ''' Frees every direct message. Masking with Wichtig first removes extra marker bits such as 64,
    ''' so marked direct messages are freed as well.
    ''' </summary>
    Public Sub ALLG_FEHL_Direktmeldungloeschen(ByRef piDummy As Int16)
        Dim lError As Int32 = csFehlerzeile
        csFehlerzeile = klModulID + 4

        Dim liIndex As Int16
        For liIndex = 1 To xiFehlges
            'Bug W104/b123, die Fehlerart 64 hatte dazugekommen
            If (Asc_C(xtFehler(liIndex).sKz) And Telbetra.Construction.Fehlerart.Wichtig) = Telbetra.Construction.Fehlerart.Direktmeldung Then
                xtFehler(liIndex).sKz = "F"c
                xtFehler(liIndex).iAnz = Aus
            End If
        Next liIndex
        csFehlerzeile = lError
    End Sub

    ''' <summary>
    ''' A positive piFehlerNr frees only hints with that number; 0 or a negative value frees all
    ''' hints. xiAnzHinw is then rebuilt from the hints that remain.
    ''' </summary>
    Public Sub ALLG_FEHL_HinweisLoeschen(ByRef piFehlerNr As Int16)
        Dim lError As Int32 = csFehlerzeile
        csFehlerzeile = klModulID + 5

        Dim liIndex As Int16
        ' w5552: Alle oder nur einen bestimmten Hinweis löschen.
        xiAnzHinw = Aus
        For liIndex = 1 To xiFehlges
            'Bug W104/b123, die Fehlerart 64 hatte dazugekommen
            If (Asc_C(xtFehler(liIndex).sKz) And Telbetra.Construction.Fehlerart.Wichtig) = Fehlerart.Hinweis Then
                If piFehlerNr > 0 Then
                    If xtFehler(liIndex).iFehlerNr = piFehlerNr Then
                        xtFehler(liIndex).sKz = "F"c
                    End If
                Else
                    xtFehler(liIndex).sKz = "F"c
                End If
                ' Only the hints that were not freed in this pass add to the new count.
                If xtFehler(liIndex).sKz <> "F" Then
                    xiAnzHinw = xiAnzHinw + 1
                End If
            End If
        Next liIndex
        csFehlerzeile = lError
    End Sub

    ''' <summary>
    ''' Returns True on the first analysis entry that passes every filter whose bit is set in
    ''' piBeding; a clear bit lets every entry through. With piBeding 0, any analysis entry gives
    ''' True. The error code filter compares iErrorKode with the same piFehlerNr argument that the
    ''' error number filter uses.
    ''' </summary>
    Public Function ALLG_FEHL_gesetzt(ByVal piBeding As Int32, ByVal piGruppe As Int32, ByVal piUgruppe As Int32, ByVal piStufe As Int32, ByVal piAnzId As Int32, ByVal piIdNr() As Int16, ByVal piFehlerNr As Int32) As Boolean

        ' BESCHREIBUNG: Prueft, ob fuer einabgefragtes Objekt in irgendeiner Weise ein Fehler vorliegt.
        '               Ermittelt, ob fuer eine bestimmte Gruppe, Ugruppe, Schaltschrank, Schalter oder
        '               Steuerung ein Fehler vorliegt. Hierbei soll die Bedingung festlegen, welches
        '               Objekt bzw. welcher Fehler dabei abgeprueft werden soll.
        '######################################################################
        Dim lError As Int32 = csFehlerzeile
        csFehlerzeile = klModulID + 6

        Dim liIndex, liGruppe, liUgruppe, liId As Int32
        ALLG_FEHL_gesetzt = False
        For liIndex = 1 To xiFehlges
            If (Asc_C(xtFehler(liIndex).sKz) And Telbetra.Construction.Fehlerart.Mask) = Telbetra.Construction.Fehlerart.Analyse Then

                ' The first character of the class number's string form is split into tens and
                ' ones. A byte of 35 gives group 3 and subgroup 5, and 49 gives group 4 and
                ' subgroup 9, which are the first bytes the FELD and GLAS helpers build.
                Dim lyKlasse As Byte = Asc_C(Left(GetString(xtFehler(liIndex).iKlassNr), 1))
                liGruppe = lyKlasse \ 10 ' ganzzahlige \-Division!
                liUgruppe = lyKlasse - (liGruppe * 10)

                If (piBeding And Telbetra.Construction.Fehler_Bedingung.KlAssenGruppe) = 0 _
                Or ((piBeding And Telbetra.Construction.Fehler_Bedingung.KlAssenGruppe) = Telbetra.Construction.Fehler_Bedingung.KlAssenGruppe _
                    And piGruppe = liGruppe) Then

                    If (piBeding And Telbetra.Construction.Fehler_Bedingung.KlAssenucntergruppe) = 0 _
                    Or ((piBeding And Telbetra.Construction.Fehler_Bedingung.KlAssenucntergruppe) = Telbetra.Construction.Fehler_Bedingung.KlAssenucntergruppe _
                        And piUgruppe = liUgruppe) Then

                        If (piBeding And Telbetra.Construction.Fehler_Bedingung.IdNummer) = Telbetra.Construction.Fehler_Bedingung.IdNummer Then
                            liId = xtFehler(liIndex).iIdNr
                            ' Maps the stored id to the level being asked about. At Stufe_PLV,
                            ' subgroups 5 and 7 use the first byte of the field's bldueb and 6
                            ' uses the second; glass subgroups first go through BSglas to the
                            ' field number and then through bldueb. At Stufe_Feld, glass ids
                            ' become their field number. Any case not listed keeps the stored id.
                            Select Case piStufe
                                ' Konvertierung der IDs bei Fehlern der Glasleistentypen
                                Case Stufe_PLV
                                    Select Case liUgruppe
                                        Case 5, 7
                                            liId = Asc_C(BSfeldueb(xtFehler(liIndex).iIdNr).bldueb(1))
                                        Case 6
                                            liId = Asc_C(BSfeldueb(xtFehler(liIndex).iIdNr).bldueb(2))
                                        Case Fehlerbereich.Verbundglas, Fehlerbereich.Float
                                            liId = BSglas(xtFehler(liIndex).iIdNr).feldnr
                                            liId = Asc_C(BSfeldueb(liId).bldueb(1))
                                    End Select
                                Case Stufe_Feld
                                    Select Case liUgruppe
                                        Case Fehlerbereich.Verbundglas, Fehlerbereich.Float
                                            liId = BSglas(xtFehler(liIndex).iIdNr).feldnr
                                        Case Else
                                    End Select
                                Case Stufe_Glas
                                    Select Case liUgruppe
                                        Case Fehlerbereich.Verbundglas, Fehlerbereich.Float
                                            liId = xtFehler(liIndex).iIdNr
                                    End Select
                            End Select
                        End If

                        ' liId is read only when the IdNummer bit is set; it was assigned in the
                        ' block above under that same bit.
                        If (piBeding And Telbetra.Construction.Fehler_Bedingung.IdNummer) = 0 _
                        Or ((piBeding And Telbetra.Construction.Fehler_Bedingung.IdNummer) = Telbetra.Construction.Fehler_Bedingung.IdNummer _
                            And ALLG_PruefeIdNr(liId, piAnzId, piIdNr)) Then

                            If (piBeding And Telbetra.Construction.Fehler_Bedingung.Fehlernummer) = 0 _
                            Or ((piBeding And Telbetra.Construction.Fehler_Bedingung.Fehlernummer) = Telbetra.Construction.Fehler_Bedingung.Fehlernummer _
                                And xtFehler(liIndex).iFehlerNr = piFehlerNr) Then

                                If (piBeding And Telbetra.Construction.Fehler_Bedingung.Fehlercode) = 0 _
                                Or ((piBeding And Telbetra.Construction.Fehler_Bedingung.Fehlercode) = Telbetra.Construction.Fehler_Bedingung.Fehlercode _
                                    And xtFehler(liIndex).iErrorKode = piFehlerNr) Then

                                    ALLG_FEHL_gesetzt = True
                                    Exit For
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Next liIndex
        csFehlerzeile = lError
    End Function

    ''' <summary>
    ''' Linear search of piIdNr(1) to piIdNr(piAnzId). Index 0 is never read, and a count of 0 or
    ''' less returns False.
    ''' </summary>
    Public Function ALLG_PruefeIdNr(ByVal piId As Int32, ByVal piAnzId As Int32, ByVal piIdNr() As Int16) As Boolean
        Dim lError As Int32 = csFehlerzeile
        csFehlerzeile = klModulID + 8
        ALLG_PruefeIdNr = False

        Dim liIndex As Int32
        For liIndex = 1 To piAnzId
            If piId = piIdNr(liIndex) Then
                ALLG_PruefeIdNr = True
                Exit For
            End If
        Next liIndex
        csFehlerzeile = lError
    End Function

    Public Function ALLG_FEHL_KlassNr(ByVal pyByte1 As Int32, ByVal pyByte2 As Int32) As Int16
        ' CByte throws an OverflowException for values outside 0 to 255.
        Return ALLG_FEHL_KlassNr(CByte(pyByte1), CByte(pyByte2))
    End Function

    Public Function ALLG_FEHL_KlassNr(ByVal pyByte1 As Byte, ByVal pyByte2 As Byte) As Int16
        'Bildet die entsprechende Klassennummer aus den beiden übergebenen Bytes.
        Dim lError As Int32 = csFehlerzeile
        csFehlerzeile = klModulID + 10

        ' The first byte holds group and subgroup as tens and ones, as ALLG_FEHL_gesetzt reads
        ' them; the second byte holds the error area.
        ALLG_FEHL_KlassNr = GetInt16(Chr(pyByte1) & Chr(pyByte2))
        csFehlerzeile = lError
    End Function

    ''' <summary>
    ''' Frame and sashes: index 1 gives first byte 35, index 2 gives 37, and any other index gives
    ''' 36, paired with piFehlerbereich. The result is returned through piKlassNr.
    ''' </summary>
    Public Sub ALLG_FEHL_KlassNr_FELD(ByRef piKlassNr As Int16, ByRef piIndex As Int16, ByRef piFehlerbereich As Int16)
        ' gewünschte Klassennummer für Glasfassdaten ermitteln.
        Dim lError As Int32 = csFehlerzeile
        csFehlerzeile = klModulID + 12

        Dim lyKlasse As Int16 = 30
        'mit index wird rahmen, fluegel 1 oder 2 unterschieden
        If piIndex = 1 Then
            lyKlasse = lyKlasse + 5
        ElseIf piIndex = 2 Then
            lyKlasse = lyKlasse + 7
        Else '0
            lyKlasse = lyKlasse + 6
        End If

        piKlassNr = GetInt16(Chr(lyKlasse) & Chr(piFehlerbereich))
        csFehlerzeile = lError
    End Sub


    Public Sub ALLG_FEHL_KlassNr_GLAS(ByRef piKlassNr As Int16, ByRef pbVerbund As Int16, ByRef piFehlerbereich As Int16)
        'gewünschte Klassennummer für Glasdaten ermitteln.
        Dim lError As Int32 = csFehlerzeile
        csFehlerzeile = klModulID + 14

        Dim lyKlasse As Int16 = 40
        ' Any nonzero pbVerbund counts as laminated glass and gives 49; zero gives 48.
        If pbVerbund Then
            lyKlasse = lyKlasse + 9
        Else
            lyKlasse = lyKlasse + 8 ' Einscheibensicherheitsglas
        End If

        piKlassNr = GetInt16(Chr(lyKlasse) & Chr(piFehlerbereich))

        csFehlerzeile = lError
    End Sub

    ''' <summary>
    ''' Frees analysis entries. Bit 1 of piBeding adds an inclusive class range, bit 2 an id and bit
    ''' 4 an error number; a clear bit does not filter. With piBeding 0, every analysis entry is
    ''' freed.
    ''' </summary>
    Public Sub ALLG_FEHL_loeschen(ByVal piBeding As Int32, ByVal piKlassNrVon As Int32, ByVal piKlassNrBis As Int32, ByVal piIdNr As Int32, ByVal piFehlerNr As Int32)
        Dim lError As Int32 = csFehlerzeile
        csFehlerzeile = klModulID + 16

        Dim liIndex As Int16
        For liIndex = 1 To xiFehlges
            If (Asc_C(xtFehler(liIndex).sKz) And Telbetra.Construction.Fehlerart.Mask) = Telbetra.Construction.Fehlerart.Analyse Then
                If ((piBeding And 1) = 1 And piKlassNrVon <= xtFehler(liIndex).iKlassNr And xtFehler(liIndex).iKlassNr <= piKlassNrBis) _
                   Or (piBeding And 1) = 0 Then
                    If ((piBeding And 2) = 2 And xtFehler(liIndex).iIdNr = piIdNr) _
                       Or (piBeding And 2) = 0 Then
                        If ((piBeding And 4) = 4 And xtFehler(liIndex).iFehlerNr = piFehlerNr) _
                           Or (piBeding And 4) = 0 Then
                            xtFehler(liIndex).sKz = "F"c
                        End If
                    End If
                End If
            End If
        Next liIndex
        csFehlerzeile = lError
    End Sub

    ''' <summary>
    ''' Sets glAbbruchFehler to -1 for listed error numbers and never resets it. The list for price
    ''' table calculation adds 3101 to 3103, 3171, 3203, 3204, 3222, 3309 and 5999. The GoTo jumps
    ''' only skip the rest of the Select, which ends anyway.
    ''' </summary>
    Public Sub ALLG_FEHL_PruefeFehlerNr(ByRef piFehlerNr As Int32)
        Dim lError As Int32 = csFehlerzeile
        csFehlerzeile = klModulID + 18
        If gbPreistabellenKalkulation Then
            Select Case piFehlerNr
                Case 3000, 3010, 3020, 3025, 3030 To 3033, 3035 To 3038, 3060, 3090
                    glAbbruchFehler = gcbOn
                    GoTo ALLG_FEHL_PruefeFehlerNr_exit
                Case 3100 To 3103, 3110, 3120, 3130, 3140, 3150, 3159, 3160, 3171
                    glAbbruchFehler = gcbOn
                    GoTo ALLG_FEHL_PruefeFehlerNr_exit
                Case 3203, 3204, 3214, 3220, 3222, 3230, 3300, 3302 To 3304, 3308, 3309
                    glAbbruchFehler = gcbOn
                Case 4000, 5999
                    glAbbruchFehler = gcbOn
            End Select
        Else
            Select Case piFehlerNr
                Case 3000, 3010, 3020, 3025, 3030 To 3033, 3035 To 3038, 3060, 3090
                    glAbbruchFehler = gcbOn
                    GoTo ALLG_FEHL_PruefeFehlerNr_exit
                Case 3100, 3110, 3120, 3130, 3140, 3150, 3159, 3160
                    glAbbruchFehler = gcbOn
                    GoTo ALLG_FEHL_PruefeFehlerNr_exit
                Case 3214, 3220, 3230, 3300, 3302 To 3304, 3308, 4000
                    glAbbruchFehler = gcbOn

            End Select
        End If

ALLG_FEHL_PruefeFehlerNr_exit:
        csFehlerzeile = lError
    End Sub

    ''' <summary>
    ''' Builds csanzeige from a value, an operator text and a compared value. For 12.345, "&lt;" and
    ''' 10, "12.345" has its "." at position 3, so Mid keeps 4 characters and the result is
    ''' "12.3&lt;10".
    ''' </summary>
    Public Sub ALLG_FuelleFehlerwerte(ByRef peWert As Single, ByRef psVgl As String, ByRef peVglWert As Single)
        Dim lError As Int32 = csFehlerzeile
        csFehlerzeile = klModulID + 20

        Dim lsKette As String = String.Empty

        'BUG W32, prüfe ob vor dem Ausgeben der Daten(das Auswerten) noch '?' vorhanden sind, diese mit dem Vergleichstext austauschen.
        ' 19.11.02, auch wenn hinten schon eine Zahl steht.
        If InStr(psVgl, "?") > 0 Then
            csanzeige = Left(psVgl, 1) & Mid(psVgl, 3)
        Else
            lsKette = CStr(peWert)
            ' Only a "." is searched. If CStr writes a comma under the current culture, all the
            ' digits are kept.
            Dim liPos As Int16 = InStr(lsKette, ".")
            If liPos > 0 Then
                lsKette = Mid(lsKette, 1, liPos + 1)
            End If
            csanzeige = lsKette & psVgl

            lsKette = CStr(peVglWert)
            liPos = InStr(lsKette, ".")
            If liPos > 0 Then
                lsKette = Mid(lsKette, 1, liPos + 1)
            End If
            csanzeige = csanzeige & lsKette
        End If
        csFehlerzeile = lError
    End Sub


    ''' <summary>
    ''' Only a transfer ExchangeException is handled: it is recorded as direct message 42, with the
    ''' full ex.ToString as search term, and the function returns True. Every other exception gives
    ''' False and records nothing.
    ''' </summary>
    Public Function ALLG_ExceptionBehandlung(ByVal ex As System.Exception, ByVal piKlassenNr As Int32) As Boolean
        ' Wenn piKlassenNr = 0, dann wird in ALLG_ExceptionBehandlung die Nummer automatisch festgelegt.
        Dim lbTransferException As Boolean
        Dim piKlasseNr As Int32 = piKlassenNr
        Dim piFehlerNr As Int32 = 42
        Dim psSuchbegriff As String = ex.ToString

        ALLG_ExceptionBehandlung = False

        ' A class of 0 becomes 410 in the capture program and 400 otherwise.
        If piKlasseNr = 0 Then
            If xiProgramm = Programm_Erfassung Then
                piKlasseNr = 410
            Else
                piKlasseNr = 400
            End If
        End If

        ' AndAlso makes sure the cast is done only after the type test succeeds.
        If TypeOf ex Is ExchangeException AndAlso CType(ex, ExchangeException).IsTransferException Then
            lbTransferException = True
        End If

        If lbTransferException Then
            ALLG_ExceptionBehandlung = True
            ' This call resolves to the overload with the optional Boolean. A direct message also
            ' passes the capture-program filter in ALLG_FEHL_aufnehmen.
            ALLG_FEHL_aufnehmen(Fehlerart_Direktmeldung, piKlasseNr, 0, psSuchbegriff, piFehlerNr, False)
            ' In batch mode the exception is thrown again after being recorded; otherwise the
            ' errors are evaluated at once with record type 0.
            If ALLG_IstBatchBetrieb() Then
                Throw ex
            Else
                Dim piDatensatzArt As Int16 = 0
                ALLG_FEHL_auswerten(piDatensatzArt)
            End If
        End If
    End Function

End Module
