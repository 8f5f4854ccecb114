' Applies digitizer replacement rules held in gtDiAa(0) to roller-shutter connection,
' operating-system and glazing-bar variant inputs, and copies fixed-size records from a byte
' buffer into the BS tables for additional profiles, element updates and connectors. The rule
' routines read per-index switches, flag bits and sVon/sNach strings along with bits of
' BSrollallg(1).iRolladenKz. They may rewrite the caller's ByRef value and record their effect in
' gtDiAa(0).iFlag bits. The buffer readers share one scheme: they copy ptDkopf.anzahl records of
' ptVkopf.lgtyp bytes each, starting at ptPkopf.zeiger, deserialise each record and advance the
' pointer. Each routine saves csFehlerzeile, sets its own code and restores the saved value on
' every exit.
Imports Telbetra.Construction.Types
Imports Telbetra.Construction.Utility
Imports Telbetra.Construction.Text

Partial Public Module Erf102

    '-----------------------------------------------------------------------------------------------
    '   Module        : Erf102
    '   Zweck         : Auswertung/Bearbeitung Daten aus Digitizer
    '
    '   Enthält folgende Programme   
    '-> KDIP_DiAa_AnsUnten
    '-> KDIP_DiAa_BedienSystem
    '-> KDIP_DiAa_SprossenVariante
    '-> KDIP_DiAa_LeistenOben
    '-> KDIP_WebShopInitialisierung
    '-> KDIP_fuelleZpProf
    '-> KDIP_FuelleElemUpd
    '-> KDIP_fuelleVerbinder
    '-> KDIP_fuelleVerbinder_Wechsel
    '-----------------------------------------------------------------------------------------------

    Public Sub KDIP_DiAa_AnsUnten(ByRef psAnschluss As String, ByRef pbAuswerten As Boolean)

        '---------------------------------------------------------------------------------
        '       Auswertung Rollanschluss unten
        '---------------------------------------------------------------------------------
        Dim iFehlerzeile As Integer = csFehlerzeile
        Dim ilf, ipar1 As Integer
        Dim ipar2() As Short
        Dim ipar3 As Short
        Dim blf As Boolean

        ' csFehlerzeile was saved in iFehlerzeile above and is overwritten with this routine's own
        ' code; it is put back before the routine ends, so the caller sees its own value again.
        csFehlerzeile = 6017100

        ' pbAuswerten tells the caller whether rule 19 fired; it is cleared first so every path
        ' that does not fire returns False.
        pbAuswerten = False
        blf = False

        ' Rule 19 applies only when its replace switch is on. The flag bits are tested in a fixed
        ' priority: 32 fires unconditionally, 8 needs the trimmed input to equal sVon(19), 4 needs
        ' bit 64 of iRolladenKz to be clear, and 1 needs both. Only the first set bit in that
        ' order counts; for example iFlag(19) = 5 takes the bit 4 branch and never compares the
        ' string, and 40 fires through bit 32 whatever the input is.
        If gtDiAa(0).bErsetze(19) Then          'Anschluss
            If (gtDiAa(0).iFlag(19) And 32) > 0 Then 'Originale ersetzen
                blf = True
            ElseIf (gtDiAa(0).iFlag(19) And 8) > 0 Then    'Bedingung StringVergleich
                ' Only the input is trimmed; sVon(19) is compared exactly as stored.
                If Trim(psAnschluss) = gtDiAa(0).sVon(19) Then
                    blf = True
                End If
            ElseIf (gtDiAa(0).iFlag(19) And 4) > 0 Then  'Bedingung False
                If (BSrollallg(1).iRolladenKz And 64) = 0 Then
                    blf = True
                End If
            ElseIf (gtDiAa(0).iFlag(19) And 1) > 0 Then    'Bed. Stringvergl. and False
                If (BSrollallg(1).iRolladenKz And 64) = 0 Then
                    If Trim(psAnschluss) = gtDiAa(0).sVon(19) Then
                        blf = True
                    End If
                End If
            End If

            If blf Then
                pbAuswerten = True
                gtDiAa(0).iFlag(17) = gtDiAa(0).iFlag(17) Or 256    'Rahmenhöhe lang
                psAnschluss = gtDiAa(0).sNach(19)

                ' Bit 64 of iRolladenKz is cleared when the new connection equals the trimmed
                ' rollanunten value and set otherwise; once set, it stops the bit 4 and bit 1
                ' branches from firing on a later call.
                If psAnschluss = Trim(CSaftmerk.rollanunten.Value) Then
                    BSrollallg(1).iRolladenKz = BSrollallg(1).iRolladenKz And Not 64
                Else
                    BSrollallg(1).iRolladenKz = BSrollallg(1).iRolladenKz Or 64
                End If

                ' ipar2 is recreated as six zeroed Short elements (0 to 5) before PRF_Setzen is
                ' called for area 7 with value 32.
                ReDim ipar2(5)
                ilf = 7                         'Bereich
                ipar1 = 32                      'Anschlag (unten)
                ipar3 = 0
                PRF_Setzen(CShort(ilf), ipar2, CShort(ipar1), ipar3, False)
            End If
        End If

        csFehlerzeile = iFehlerzeile
    End Sub
    ''' <summary>
    ''' Applies rule 22 to the operating-system value with the same flag priority as
    ''' KDIP_DiAa_AnsUnten (32, then 8, then 4, then 1), using bit 1024 of BSrollallg(1).iRolladenKz
    ''' as the condition bit.
    ''' </summary>
    Public Sub KDIP_DiAa_BedienSystem(ByRef psSystem As String, ByRef pbAuswerten As Boolean)

        Dim iFehlerzeile As Integer = csFehlerzeile
        Dim iz As Short
        Dim ilf, ipar1 As Integer
        Dim ipar2() As Short
        Dim ipar3 As Short
        Dim blf As Boolean

        csFehlerzeile = 6017102

        pbAuswerten = False
        blf = False

        If gtDiAa(0).bErsetze(22) Then          'Bedienseite
            If (gtDiAa(0).iFlag(22) And 32) > 0 Then 'Originale ersetzen
                blf = True
            ElseIf (gtDiAa(0).iFlag(22) And 8) > 0 Then    'Bedingung StringVergleich
                If Trim(psSystem) = gtDiAa(0).sVon(22) Then
                    blf = True
                End If
            ElseIf (gtDiAa(0).iFlag(22) And 4) > 0 Then  'Bedingung False
                If (BSrollallg(1).iRolladenKz And 1024) = 0 Then
                    blf = True
                End If
            ElseIf (gtDiAa(0).iFlag(22) And 1) > 0 Then    'Bed. Stringvergl. and False
                If (BSrollallg(1).iRolladenKz And 1024) = 0 Then
                    If Trim(psSystem) = gtDiAa(0).sVon(22) Then
                        blf = True
                    End If
                End If
            End If

            If blf Then
                pbAuswerten = True
                psSystem = gtDiAa(0).sNach(22)

                ' Bit 1024 is only set here and never cleared, and only when the replacement
                ' differs from the trimmed sBediensystem value; once set, it keeps the bit 4 and
                ' bit 1 branches from firing again.
                If psSystem <> Trim(CSaftmerk.sBediensystem.Value) Then
                    BSrollallg(1).iRolladenKz = BSrollallg(1).iRolladenKz Or 1024
                End If

                ' Each roller area whose iBedienGruppe equals BSrollz(1).iAnzBedien gets its
                ' identification from PRF_IdNr_Rolladenbereich, has value 256 reset through
                ' PRF_ZurueckSetzen in area 7 and value 128 set through PRF_Setzen; with iAnzBer =
                ' 0 the loop does nothing.
                For iz = 1 To BSrollz(1).iAnzBer
                    If BSrollber(iz).iBedienGruppe = BSrollz(1).iAnzBedien Then
                        ' ipar2 is recreated for every matching area, so each area starts from a
                        ' fresh six-element array.
                        ReDim ipar2(5)
                        PRF_IdNr_Rolladenbereich(iz, ipar2)
                        PRF_ZurueckSetzen(7, ipar2, 256)
                        ilf = 7
                        ipar1 = 128                      'Bedienseite
                        ipar3 = 0
                        PRF_Setzen(CShort(ilf), ipar2, CShort(ipar1), ipar3, False)
                    End If
                Next
            End If
        End If

        csFehlerzeile = iFehlerzeile
    End Sub
    ''' <summary>
    ''' Replaces the glazing-bar variant number piVarNr with the number in sNach of rule 8 or 9, but
    ''' only if the old and new variants have the same type code in the wood or plastic table.
    ''' pbHoleSystemKey tells the caller whether the chosen rule was switched on at all, even when
    ''' the type check then stops the replacement.
    ''' </summary>
    Public Sub KDIP_DiAa_SprossenVariante(ByVal pbHolz As Boolean, ByVal piIdx As Short, ByRef piVarNr As Short, ByVal piLage As Short, ByVal piTypEingabe As Short, Optional ByRef pbHoleSystemKey As Boolean = False)

        '-----------------------------------------------------------------------------------
        '   Zweck       : DiAa Auswertung Sprossen-Variante
        '-----------------------------------------------------------------------------------

        Dim iFehlerzeile As Integer = csFehlerzeile
        Dim ipZo0, ipZo1, iap2 As Short
        Dim sSvtyp0, sSvtyp1 As String
        Dim blf As Boolean
        Dim iDiAaInd As Short

        csFehlerzeile = 6017104

        sSvtyp0 = String.Empty
        sSvtyp1 = String.Empty

        pbHoleSystemKey = False

        ' Inputs 70 and 71 use rule 9 and input 500 uses rule 9 only for piLage = 1. Everything
        ' else uses rule 8, including input 500 with any other piLage.
        Select Case piTypEingabe
            Case 70, 71    'BS-Seiten -> Index 9
                iDiAaInd = 9
            Case 500    'Glaseingabe Biegeleisten
                If piLage = 1 Then
                    iDiAaInd = 9
                Else
                    iDiAaInd = 8
                End If
            Case Else       'restl. Eingabe
                iDiAaInd = 8
        End Select

        If gtDiAa(0).bErsetze(iDiAaInd) Then
            pbHoleSystemKey = True

            ' The target variant is parsed as a number from sNach; both the current and the target
            ' number are mapped through the standard tables to read their type codes.
            iap2 = StringTools.Val(gtDiAa(0).sNach(iDiAaInd))

            ' pbHolz selects the wood tables (STDH_sprossenvariante and SSHsprvar.typ); otherwise
            ' the plastic tables (STDK_Sprossenvariante and SSKsprvar.sTyp) are used.
            If pbHolz Then
                ipZo0 = STDH_sprossenvariante(piVarNr)
                sSvtyp0 = SSHsprvar(ipZo0).typ
                ipZo1 = STDH_sprossenvariante(iap2)
                sSvtyp1 = SSHsprvar(ipZo1).typ
            Else
                'Kunststoff
                ipZo0 = STDK_Sprossenvariante(piVarNr)
                sSvtyp0 = SSKsprvar(ipZo0).sTyp
                ipZo1 = STDK_Sprossenvariante(iap2)
                sSvtyp1 = SSKsprvar(ipZo1).sTyp
            End If

            ' Differing type codes end the routine before any flag test, leaving piVarNr unchanged
            ' while pbHoleSystemKey stays True.
            If sSvtyp0 <> sSvtyp1 Then
                '    GELB-Hinweis!
                csFehlerzeile = iFehlerzeile
                Exit Sub
            End If

            ' Only flag bits 32 (always) and 8 (numeric match of piVarNr with Val of sVon) are
            ' honoured here; bits 4 and 1, used by the roller routines, have no effect on this
            ' rule.
            blf = False
            If (gtDiAa(0).iFlag(iDiAaInd) And 32) > 0 Then 'Originale ersetzen
                blf = True
            ElseIf (gtDiAa(0).iFlag(iDiAaInd) And 8) > 0 Then    'Bedingung Stringvergleich
                If piVarNr = Val(gtDiAa(0).sVon(iDiAaInd)) Then
                    blf = True
                End If
            End If

            If blf Then

                ' On replacement, bit 128 is set both in merkmal11 and in the jz field of the user
                ' bar entry, and the entry is marked so its attachment piece is rebuilt.
                ALLG_SetzeBit(CSaftmerk.merkmal11, 128, 1)  'gelb-Meldung
                BSsprbenutzer(piIdx).bDeleteVstAufbau = True    'Vorsatzstück aufbauen
                piVarNr = iap2
                ALLG_SetzeBit(BSsprbenutzer(piIdx).daten.jz, 128, 1)   'neue Variante

                ' The bottom and top bits are both written into iFlag(8), whichever rule index was
                ' used. A type code of 3 sets only 512, 6 sets only 1024, and 5 appears in both
                ' strings, so it sets both.
                If InStr("12345", sSvtyp1) > 0 Then
                    gtDiAa(0).iFlag(8) = gtDiAa(0).iFlag(8) Or 512     'Sprossen unten
                End If
                If InStr("56", sSvtyp1) > 0 Then       'Sprossen oben
                    gtDiAa(0).iFlag(8) = gtDiAa(0).iFlag(8) Or 1024
                End If

            End If
        End If

        csFehlerzeile = iFehlerzeile
    End Sub
    ''' <summary>
    ''' Runs only when a roller system pointer exists and bit 128 of iFlag(17) is set. It then
    ''' updates or removes the unroll (kind 4) and flutter (kind 5) entries for each upper
    ''' connection whose SRSoben pointer is non-zero.
    ''' </summary>
    Public Sub KDIP_DiAa_LeistenOben()

        '-----------------------------------------------------------------------------------
        '   Zweck       : Daten kopieren BS zu BSR bei AzS Liftleisten oben
        '-----------------------------------------------------------------------------------

        Dim iFehlerzeile As Integer = csFehlerzeile
        Dim iz, irf1, irf2, irf3 As Short
        Dim iz1 As Short     'lokaler Counter

        csFehlerzeile = 6017106

        'Bedingungen prüfen
        If CSaftmerk.iPtrRolladensystem > 0 And (gtDiAa(0).iFlag(17) And 128) > 0 Then      'Bedingung Anzahl Abgänge oben > 0 erfüllt

            For iz = 1 To BSrollz(1).iAnzAnsO
                With BSrollansO(iz)
                    If .iPtrAnsOben > 0 Then
                        'Abrollfunktion
                        With SRSoben(.iPtrAnsOben)
                            If .iPtrAbroll > 0 Then
                                irf1 = 4    'Abrollfunktion
                                irf2 = 0
                                ' Entries are keyed by the connection's iZwNr plus 2000, so iZwNr
                                ' 3 addresses key 2003; the delete calls below build the same key
                                ' in the same argument position.
                                irf3 = BSrollansO(iz).iZwNr + 2000
                                MBRO_Sonstiges_Update(irf1, irf2, irf3, .iPtrAbroll, False)
                            Else
                                'Abroll gibt es nicht mehr
                                For iz1 = 1 To BSrollz(1).iAnzAnsO
                                    ' When the standard data has no unroll pointer, the entries of
                                    ' all upper connections are deleted, not only the current one,
                                    ' and their formula is reset to Chr(0) and their correction to
                                    ' zero. This repeats for every connection that reaches this
                                    ' branch.
                                    irf3 = 4    'Abroll
                                    irf2 = 0
                                    irf1 = BSrollansO(iz1).iZwNr + 2000
                                    MBRO_Sonstiges_Loeschen(irf3, irf2, irf1)
                                    BSrollansO(iz1).sFormelAb = Chr(0)
                                    BSrollansO(iz1).eKorrAb = 0
                                Next
                            End If

                            'Flatter
                            If .iPtrFlatter > 0 Then
                                ' Flutter is handled the same way as unroll, with kind 5 and the
                                ' sFormelFl and eKorrFl fields.
                                irf1 = 5    'Flatter
                                irf2 = 0
                                irf3 = BSrollansO(iz).iZwNr + 2000
                                MBRO_Sonstiges_Update(irf1, irf2, irf3, .iPtrFlatter, False)
                            Else
                                'Flatter gibt es nicht mehr
                                For iz1 = 1 To BSrollz(1).iAnzAnsO
                                    irf3 = 5    'Flatter
                                    irf2 = 0
                                    irf1 = BSrollansO(iz1).iZwNr + 2000
                                    MBRO_Sonstiges_Loeschen(irf3, irf2, irf1)
                                    BSrollansO(iz1).sFormelFl = Chr(0)
                                    BSrollansO(iz1).eKorrFl = 0
                                Next
                            End If
                        End With
                    End If
                End With
            Next
        End If

        csFehlerzeile = iFehlerzeile
    End Sub
    ''' <summary>
    ''' Resets the double-measure, frame-update, strip-insert and field-strip-update data of both
    ''' sides and the user glazing-bar list: counters go to zero and arrays are recreated with
    ''' bounds 0 to 1.
    ''' </summary>
    Public Sub KDIP_WebShopInitialisierung()

        '------------------------------------------------------------------------------
        '   Zweck       : Array für mehr Rahmen/Felder erstellen bei WebShop initialisieren
        '------------------------------------------------------------------------------

        Dim iFehlerzeile As Integer = csFehlerzeile

        csFehlerzeile = 6017108

        'für alle Seiten einmal...
        '----------------------------------------------------
        BS1z.AUFD = 0           'Doppelaufmaß
        BS1z.aufdf = 0
        ' The aufdf and einlf arrays are only redimensioned, while the arrays beside them are also
        ' passed to Initialize for their element type.
        ReDim BS1aufdf(1)
        ReDim BS1aufd(1)
        Initialize(Of Taufdopplung)(BS1aufd)

        BS1z.rahmupd = 0        'Rahmenupdate zu kleine Breite (im Bd)
        ReDim BS1bldupd(1)
        Initialize(Of Trahmenupdate)(BS1bldupd)

        BS1fz.einl = 0          'Leisteneinleger
        BS1fz.einlf = 0
        ReDim BS1einlf(1)
        ReDim BS1einl(1)
        Initialize(Of Teinleger)(BS1einl)

        BS1fz.feldsupd = 0      'Feldleistenupdate zu kleine Breite (im Bd)
        ReDim BS1feldsupd(1)
        Initialize(Of Trahmenupdate)(BS1feldsupd)

        'SEITE 2
        '----------------------------------------------------
        BS2z.AUFD = 0           'Doppelaufmaß
        ' Side 2 repeats the side 1 resets field for field on the BS2 counters and arrays.
        BS2z.aufdf = 0
        ReDim BS2aufdf(1)
        ReDim BS2aufd(1)
        Initialize(Of Taufdopplung)(BS2aufd)

        BS2z.rahmupd = 0        'Rahmenupdate zu kleine Breite (im Bd)
        ReDim BS2bldupd(1)
        Initialize(Of Trahmenupdate)(BS2bldupd)

        BS2fz.einl = 0          'Leisteneinleger
        BS2fz.einlf = 0
        ReDim BS2einlf(1)
        ReDim BS2einl(1)
        Initialize(Of Teinleger)(BS2einl)

        BS2fz.feldsupd = 0      'Feldleistenupdate zu kleine Breite (im Bd)
        ReDim BS2feldsupd(1)
        Initialize(Of Trahmenupdate)(BS2feldsupd)

        'allgemein
        '---------------------------------------------------
        BSz.sprben = 0          'Sprossenvorsatzstücke
        ' BSsprbenutzer is the list that KDIP_DiAa_SprossenVariante indexes with piIdx; right
        ' after this reset only indices 0 and 1 exist.
        ReDim BSsprbenutzer(1)
        Initialize(Of Tsprossebenutzer)(BSsprbenutzer)

        csFehlerzeile = iFehlerzeile
    End Sub

    '-----------------------------------------------------------------------------------------------

    Public Sub KDIP_fuelleZpProf(ByVal piDurchlauf As Short, ByRef BS0z As Tzaehler, ByRef BS0zpIdx() As TZusatzZumProfilIndex, ByRef BS0zpProf() As TZusatzZumProfil,
                     ByRef pyPuffer() As Byte, ByRef ptDkopf As datenheader, ByRef ptVkopf As variablenheader, ByRef ptPkopf As pufferheader)

        '------------------------------------------------------------------------------
        '   Zweck       : Daten mit UM nach BS übertragen (zp)
        '------------------------------------------------------------------------------
        Dim iFehlerzeile As Integer = csFehlerzeile
        Dim iz As Short
        Dim iBytezaehler As Integer
        Dim blfHolzsystem As Boolean

        csFehlerzeile = 6017110

        Dim pd27bstr As String = String.Empty
        Dim cProfArt As String = String.Empty
        Dim sProfNr As String = String.Empty

        ' Each record is read into the single-element UMzpR array and becomes one new BS0zpIdx
        ' entry, plus a BS0zpProf entry unless its profile kind is G.
        Dim UMzpR(0 To 0) As UMzusatzZumProfil

        Initialize(Of UMzusatzZumProfil)(UMzpR)

        blfHolzsystem = False
        ' Wood standard data is used only on the first pass (piDurchlauf = 1) of a wood or
        ' wood-aluminium system; any other pass or material looks profiles up in the plastic
        ' tables.
        If CSaftmerk.material.IsWoodOrWoodAluminum AndAlso piDurchlauf = 1 Then
            blfHolzsystem = True
        End If

        ' The work buffer has SizeOf + 1 bytes because VB array bounds are inclusive, while each
        ' copy takes ptVkopf.lgtyp bytes from the current buffer position.
        iBytezaehler = UMzpR(0).SizeOf
        For iz = 1 To ptDkopf.anzahl
            'Puffer einlesen
            ReDim UMzpR(0 To 0)
            Initialize(Of UMzusatzZumProfil)(UMzpR)
            Dim bytewerk = New Byte(0 To iBytezaehler) {}
            Buffer.BlockCopy(pyPuffer, ptPkopf.zeiger, bytewerk, 0, ptVkopf.lgtyp)
            UMzpR(0).Deserialize(bytewerk)
            'Zuordnung Puffer -> Datenzeile
            BS0z.iZpIdx += 1

            ' Both counters in BS0z belong to the caller, so records are appended after any
            ' entries already present, and each array grows by one element per record with
            ' Preserve.
            ReDim Preserve BS0zpIdx(0 To BS0z.iZpIdx)
            Initialize(Of TZusatzZumProfilIndex)(BS0zpIdx)

            BS0zpIdx(BS0z.iZpIdx).bBelegt = True
            cProfArt = StringTools.Chr(UMzpR(0).sProfArt)

            ' Glass profiles get the plain marker 10000 and no profile entry; the others get 10000
            ' plus their new BS0zpProf index, so the third such profile is stored as 10003.
            If cProfArt = "G" Then     'Glaszusatzprofil
                BS0zpIdx(BS0z.iZpIdx).iIdx = 1 * 10000     'Sonderkennung: Glaszuspro externe Eingabe
            Else
                BS0z.iZpProf += 1
                ReDim Preserve BS0zpProf(0 To BS0z.iZpProf)
                Initialize(Of TZusatzZumProfil)(BS0zpProf)
                BS0zpProf(BS0z.iZpProf).bBelegt = True
                BS0zpIdx(BS0z.iZpIdx).iIdx = 1 * 10000 + BS0z.iZpProf    'Sonderkennung: Zusatzprofil externe Eingabe
            End If

            BS0zpIdx(BS0z.iZpIdx).iWas = ALLG_ByteInInteger(1, UMzpR(0).iWas.y)
            ' The profile variant is read only for AluPlus material; other materials leave
            ' sProfilvariante untouched.
            If CSaftmerk.material.IsAluPlus Then
                ALLG_ByteInString(True, False, pd27bstr, 0, 0, UMzpR(0).sProfilVariante.y)
                BS0zpIdx(BS0z.iZpIdx).sProfilvariante = Trim(pd27bstr)
            End If

            ' A record with iWas > 0 starts a chain and copies its seven identifiers. A record
            ' with iWas = 0 links to the entry just before it; for example, entry 5 gets iZptr 4
            ' and entry 4 gets iWptr 5.
            If BS0zpIdx(BS0z.iZpIdx).iWas > 0 Then
                For c As Short = 0 To 6
                    BS0zpIdx(BS0z.iZpIdx).iId(c) = ALLG_ByteInInteger(1, UMzpR(0).iId(c).y)
                Next
                BS0zpIdx(BS0z.iZpIdx).iZptr = 0
                BS0zpIdx(BS0z.iZpIdx).iWptr = 0
            Else
                'Element-Zp
                BS0zpIdx(BS0z.iZpIdx).iZptr = BS0z.iZpIdx - 1
                BS0zpIdx(BS0z.iZpIdx - 1).iWptr = BS0z.iZpIdx
            End If

            ' Profile data is filled only for non-glass records, and always into the BS0zpProf
            ' entry created for this record in the same iteration.
            If cProfArt <> "G" Then
                ' pd27bstr is filled from sProfNr and then passed again with sProfilErw; the
                ' trimmed string left after both calls is the profile number used for the standard
                ' lookup.
                ALLG_ByteInString(pd27bstr, 0, 0, UMzpR(0).sProfNr.y)
                ALLG_ByteInString(True, True, pd27bstr, 0, 0, UMzpR(0).sProfilErw.y)
                sProfNr = Trim(pd27bstr)
                'std-Daten suchen
                If blfHolzsystem Then ' Holzsystem
                    BS0zpProf(BS0z.iZpProf).iStdPtr = STDH_zusatzprofil(cProfArt, sProfNr, 0)
                Else
                    BS0zpProf(BS0z.iZpProf).iStdPtr = STDK_Zusatzprofil(sProfNr, True)
                End If
                BS0zpProf(BS0z.iZpProf).eBreite = ALLG_ByteInSingle(1, UMzpR(0).eBreite.y)
                BS0zpProf(BS0z.iZpProf).eStaerke = ALLG_ByteInSingle(1, UMzpR(0).eStaerke.y)
                ALLG_ByteInString(True, False, pd27bstr, 0, 0, UMzpR(0).sFormel.y)
                BS0zpProf(BS0z.iZpProf).sFormel = Trim(pd27bstr)
                BS0zpProf(BS0z.iZpProf).yWinkel = UMzpR(0).yWinkel
                BS0zpProf(BS0z.iZpProf).yLage = UMzpR(0).yLage

                'wenn die Lieferart nicht geändert werden darf...
                If Publicg.gtDaten67.bErsetzeLieferArt(2) Then
                    BS0zpProf(BS0z.iZpProf).iLieferArt = CSaftmerk.iLieferArt(2)
                Else
                    BS0zpProf(BS0z.iZpProf).iLieferArt = ALLG_ByteInInteger(1, UMzpR(0).iLieferArt.y)
                End If
                BS0zpProf(BS0z.iZpProf).iOperator = ALLG_ByteInInteger(1, UMzpR(0).iOperator.y)
                ALLG_ByteInString(True, False, pd27bstr, 0, 0, UMzpR(0).sEigenKey.y)
                BS0zpProf(BS0z.iZpProf).sEigenKey = Trim(pd27bstr)
                ALLG_ByteInString(True, False, pd27bstr, 0, 0, UMzpR(0).sEigenWert.y)
                BS0zpProf(BS0z.iZpProf).sEigenWert = Trim(pd27bstr)
            End If

            ' The ByRef pointer advances by one record length per record, so the caller's buffer
            ' header ends just past the last record read.
            ptPkopf.zeiger += ptVkopf.lgtyp
        Next

        csFehlerzeile = iFehlerzeile
    End Sub

    ''' <summary>
    ''' Appends one element-update entry per buffer record to BS0elemupd, counting in the caller's
    ''' piAnz, and resolves each entry's frame system pointer.
    ''' </summary>
    Public Sub KDIP_FuelleElemUpd(ByVal piDurchlauf As Short, ByRef piAnz As Short, ByRef BS0elemupd() As TElementUpdate,
                     ByRef pyPuffer() As Byte, ByRef ptDkopf As datenheader, ByRef ptVkopf As variablenheader, ByRef ptPkopf As pufferheader)

        '------------------------------------------------------------------------------
        '   Zweck       : Daten mit UM nach BS übertragen (Element-Stammnahmeaktualisierung)
        '------------------------------------------------------------------------------
        Dim iFehlerzeile As Integer = csFehlerzeile
        Dim iz As Short
        Dim iBytezaehler As Integer
        Dim blfHolzsystem As Boolean

        csFehlerzeile = 6017112

        Dim pd13 As String = String.Empty
        Dim pd27bstr As String = String.Empty

        Dim UMelemupd(0 To 0) As UMelemupdate

        Initialize(Of UMelemupdate)(UMelemupd)

        blfHolzsystem = False
        If CSaftmerk.material.IsWoodOrWoodAluminum AndAlso piDurchlauf = 1 Then
            blfHolzsystem = True
        End If

        iBytezaehler = UMelemupd(0).SizeOf
        For iz = 1 To ptDkopf.anzahl
            'Puffer einlesen
            ReDim UMelemupd(0 To 0)
            Initialize(Of UMelemupdate)(UMelemupd)
            Dim bytewerk = New Byte(0 To iBytezaehler) {}
            Buffer.BlockCopy(pyPuffer, ptPkopf.zeiger, bytewerk, 0, ptVkopf.lgtyp)
            UMelemupd(0).Deserialize(bytewerk)

            piAnz += 1
            ReDim Preserve BS0elemupd(0 To piAnz)
            Initialize(Of TElementUpdate)(BS0elemupd)
            ' The four Von/Bis values are converted from single bytes to characters with
            ' StringTools.Chr.
            BS0elemupd(piAnz).iChByte = ALLG_ByteInInteger(1, UMelemupd(0).iChByte.y)
            BS0elemupd(piAnz).sWebVon = StringTools.Chr(UMelemupd(0).sWebVon)
            BS0elemupd(piAnz).sWebBis = StringTools.Chr(UMelemupd(0).sWebBis)
            BS0elemupd(piAnz).sSebVon = StringTools.Chr(UMelemupd(0).sSebVon)
            BS0elemupd(piAnz).sSebBis = StringTools.Chr(UMelemupd(0).sSebBis)

            ALLG_ByteInString(True, False, pd13, 0, 0, UMelemupd(0).sRahmensystem.y)
            pd13 = Trim(pd13)
            ALLG_ByteInString(True, False, pd27bstr, 0, 0, UMelemupd(0).sSystemVariante.y)
            If blfHolzsystem Then ' Holzsystem
                ' Bit 1 of iChByte decides the system. When it is clear, the entry keeps the
                ' currently loaded system index (SSHz or SSKz); when it is set, the system named
                ' in the record is looked up. For example, iChByte 3 triggers the lookup and
                ' iChByte 2 does not.
                If (BS0elemupd(piAnz).iChByte And 1) = 0 Then
                    BS0elemupd(piAnz).iPtrSys = SSHz.iIdxRsys
                Else
                    BS0elemupd(piAnz).iPtrSys = STDH_systemlesen(pd13, False, False)
                End If
            Else
                If (BS0elemupd(piAnz).iChByte And 1) = 0 Then
                    BS0elemupd(piAnz).iPtrSys = SSKz.iIdxRsys
                Else
                    ' The plastic lookup also takes the system variant read into pd27bstr; the
                    ' wood lookup uses only the name.
                    BS0elemupd(piAnz).iPtrSys = STDK_Rahmensystem(pd13, False, False, pd27bstr)
                End If
            End If

            ptPkopf.zeiger += ptVkopf.lgtyp
        Next

        csFehlerzeile = iFehlerzeile
    End Sub
    ''' <summary>
    ''' Copies connector records from the buffer into BSvbDaten and registers each one through
    ''' erf250.VBPR_ZuordnungIndex_Aufnehmen with its selection and nine identifiers.
    ''' </summary>
    Public Sub KDIP_fuelleVerbinder(ByRef pyPuffer() As Byte, ByRef ptDkopf As datenheader, ByRef ptVkopf As variablenheader, ByRef ptPkopf As pufferheader)

        '------------------------------------------------------------------------------
        '   Zweck       : Daten mit UM nach BS übertragen (Verbinder)
        '------------------------------------------------------------------------------
        Dim iFehlerzeile As Integer = csFehlerzeile
        ' p and pbyte1 hold the selection and identifiers of the previous record. They start at
        ' zero on each call, so the first record counts as a change unless all its values are
        ' zero.
        Dim iz, ipzo, ipvb, p, f, ilf, iap2, iz2 As Short

        csFehlerzeile = 6017114

        Dim bytc1(8) As Short
        Dim pbyte1(8) As Short
        Dim iBytezaehler As Integer
        Dim pd13 As String = String.Empty
        Dim pd27bstr As String = String.Empty

        Dim UMvb(0 To 0) As UMverbinder

        Initialize(Of UMverbinder)(UMvb)

        iBytezaehler = UMvb(0).SizeOf
        For iz = 1 To ptDkopf.anzahl
            'Puffer einlesen
            ReDim UMvb(0 To 0)
            Initialize(Of UMverbinder)(UMvb)
            Dim bytewerk = New Byte(0 To iBytezaehler) {}
            Buffer.BlockCopy(pyPuffer, ptPkopf.zeiger, bytewerk, 0, ptVkopf.lgtyp)
            UMvb(0).Deserialize(bytewerk)

            ' A connector profile index is fetched for every record before its data is decoded.
            ipvb = erf250.VBPR_HoleVerbinderProfil()
            f = ALLG_ByteInInteger(1, UMvb(0).iWas.y)
            For iz2 = 0 To 8
                bytc1(iz2) = ALLG_ByteInInteger(1, UMvb(0).iId(iz2).y)
            Next
            '  Zuordnung gilt für Glas und Holz
            If KDIP_fuelleVerbinder_Wechsel(f, bytc1, p, pbyte1) Then
                'Wechsel Verbinderart --> neue Seite
                iap2 = 0
                ' On a change, iap2 is reset to 0 and the current values become the comparison
                ' base for the next record; without a change, iap2 keeps the value it had after
                ' the previous record when it is passed on.
                p = f
                For iz2 = 0 To 8
                    pbyte1(iz2) = bytc1(iz2)
                Next
            End If

            erf250.VBPR_ZuordnungIndex_Aufnehmen(iap2, ipvb, f, bytc1)

            ALLG_ByteInString(True, False, pd13, 0, 0, UMvb(0).sVbVarProf.y)
            pd13 = Trim(pd13)
            ' yArt = 1 marks an external connector: its identifier is mapped to a standard code
            ' and the variant is looked up by profile name. A zero result marks the index entry as
            ' unused, and 20000 is added to its iIdx in either case.
            If UMvb(0).yArt = 1 Then    'externe Verbinderkennung suchen
                ALLG_ByteInString(True, False, pd27bstr, 0, 0, UMvb(0).sVbKz.y)
                pd27bstr = Trim(pd27bstr)
                ilf = STDK_VerbinderKz(pd27bstr)
                BSvbDaten(ipvb).iStdPtr = STDK_Verbindervariante(ilf, pd13)
                If BSvbDaten(ipvb).iStdPtr = 0 Then BSvbIdx(iap2).bBelegt = False      'Verbinder gelöscht
                BSvbIdx(iap2).iIdx += 20000     'Kennung externer Verbinder
            Else
                ' Other connectors are looked up by profile name and also take their position and
                ' length from the record.
                BSvbDaten(ipvb).iStdPtr = STDK_Verbinderprofil(pd13, True)
                ipzo = BSvbDaten(ipvb).iStdPtr
                BSvbDaten(ipvb).yLage = UMvb(0).yLage
                BSvbDaten(ipvb).elaengeWinkel = ALLG_ByteInSingle(1, UMvb(0).eLg.y)
            End If

            ptPkopf.zeiger += ptVkopf.lgtyp
        Next

        csFehlerzeile = iFehlerzeile
    End Sub
    ''' <summary>
    ''' Returns True when the current selection or any of the nine identifiers (0 to 8) differs from
    ''' the previous ones, and False only when all ten values match; both arrays need at least nine
    ''' elements.
    ''' </summary>
    Public Function KDIP_fuelleVerbinder_Wechsel(ByVal piWas As Short, ByRef piId() As Short, ByVal piWasV As Short, ByRef piIdV() As Short) As Boolean

        '------------------------------------------------------------------------------
        '   Zweck       : entscheiden ob "WechselVerbinder" geschrieben wird
        '------------------------------------------------------------------------------
        '   Übergabe    :   piWas   = aktuelle Verbinderselection lt UM
        '                   piId()  = aktuelle Verbindernummer lt UM
        '                   piWasV  = vorherige Verbinderselection lt UM
        '                   piIdV() = vorherige Verbindernummer lt UM
        '------------------------------------------------------------------------------
        Dim iFehlerzeile As Integer = csFehlerzeile
        Dim iz As Short

        csFehlerzeile = 6017116

        'Vorbelegung
        KDIP_fuelleVerbinder_Wechsel = True
        ' The result is preset to True, so each early exit reports a change.
        If piWas <> piWasV Then  'anderer Verbinder, Wechselverbinder schreiben
            csFehlerzeile = iFehlerzeile
            Exit Function
        End If
        For iz = 0 To 8
            If piId(iz) <> piIdV(iz) Then  'anderer Verbinder, Wechselverbinder schreiben
                csFehlerzeile = iFehlerzeile
                Exit Function
            End If
        Next
        'Wenn alles gleich ist, kein Wechselverbinder
        KDIP_fuelleVerbinder_Wechsel = False

        csFehlerzeile = iFehlerzeile
    End Function

End Module
