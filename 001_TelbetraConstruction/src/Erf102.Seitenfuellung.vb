Imports Telbetra.Construction.Interop
Imports Telbetra.Construction.Gateways
Imports Telbetra.Construction.Text
Imports Telbetra.Construction.Types

Partial Public Module Erf102

#Region " Methods "

#Region "KDIP_fuelleSeite"
    ''' <summary>
    ''' Appends one frame update to seiteupd per record in the input buffer, after the anzupd
    ''' entries already there; index 0 is never filled. Records are read back to back from
    ''' ptPkopf.zeiger, each ptVkopf.lgtyp bytes long. On return zeiger points past the last record,
    ''' so reading can continue from there. zeiger is an Int16, so that end offset must stay within
    ''' 32767. Missing mullion profiles are collected in BSfehlStulp, and sill tables are appended
    ''' to BSfbank.
    ''' </summary>
    Public Sub KDIP_fuelleSeite(ByRef piDurchlauf As Int16, ByRef pyPuffer() As Byte, ByRef ptDkopf As datenheader, ByRef ptVkopf As variablenheader, ByRef ptPkopf As pufferheader, ByRef anzupd As Int16, ByRef seiteupd() As Trahmenupdate, ByRef BS0zpfu As Short, ByRef BS0pfueb() As Tkopplungueberblick)
        '-------------------------------------------------------------------------------
        'Beschreibung: Einlesen der übergebenen Seitenfuellung aus
        '              Zeichnungseingabe (Zeichn_Info) in Sortiermatrix
        'Parameter..:  VP piDurchlauf        Seite, die gerade bearbeitet wird (1 od. 2)
        '                 pyPuffer           gerade zu bearbeitendes Puffersegment
        '                 ptDkopf            Datenkopf der Eingabe
        '                 ptVkopf            Variablenkopf der Eingabe
        '                 ptPkopf            Pufferkopf der Eingabe
        'RP anzupd           Anzahl der Rahmenupdates
        'VS seiteupd         Array für Rahmendaten pro Seite
        'R00 bis             Merker, ob Pfuehe uebergeben
        'ZZ: 750
        '-------------------------------------------------------------------------------
        'Stand: 07.03.06 ZeichnungsDLL
        'AEBasis                                                          07.133/134
        '                        Pruefung auf nicht vorhandene Profile
        '-------------------------------------------------------------------------------

        Dim iFehlerzeile As Integer = csFehlerzeile
        ' The caller's error-line code is saved and put back before every return, so after a
        ' nested call the caller's code is current again. An exception leaves this method's code
        ' set.
        csFehlerzeile = 6017040

        Dim i, j, l As Int16
        Dim fWerte(5) As Single
        Dim sProfil As String = String.Empty
        Dim sVariante As String = String.Empty


        '//Für die Aufnahmestruktur "upd" 
        Dim updatein(0) As UMrahmenupdate


        Initialize(updatein)
        '  initialisieren
        Dim ilg As Integer = updatein(0).SizeOf()
        'Laenge der Struktur Rahmenupdate
        For i = 1 To ptDkopf.anzahl
            ' Each pass gets a fresh record, so a field that is not in this segment does not keep
            ' the value from the previous record.
            ReDim updatein(0)
            Initialize(updatein)
            Dim by(ilg) As Byte
            ' lgtyp bytes are copied into a buffer of ilg + 1 bytes, so the record length in the
            ' header must not exceed ilg + 1 or the copy throws.
            Buffer.BlockCopy(pyPuffer, ptPkopf.zeiger, by, 0, ptVkopf.lgtyp)
            updatein(0).Deserialize(by)
            anzupd += 1S                'Anzahl der Seitenupdates hochzaehlen

            ReDim Preserve seiteupd(anzupd)
            Initialize(seiteupd)

            seiteupd(anzupd).typ = Chr(updatein(0).typ)
            seiteupd(anzupd).idnr1 = ToInt16(updatein(0).idnr1.y)
            seiteupd(anzupd).idnr2 = Chr(updatein(0).idnr2)
            seiteupd(anzupd).idnr3 = Chr(updatein(0).idnr3)
            seiteupd(anzupd).ebvon = Chr(updatein(0).ebvon)
            seiteupd(anzupd).ebbis = Chr(updatein(0).ebbis)

            seiteupd(anzupd).iChange = ToInt16(updatein(0).iChange.y)
            ' Bit &H1 of iChange carries the thickness, and &H80 and &H100 carry the two aluminium
            ' setting values. A field whose bit is clear keeps its initialised value.
            If (seiteupd(anzupd).iChange And &H1S) = &H1S Then
                seiteupd(anzupd).eDicke = ToSingle(updatein(0).eDicke.y)
            End If

            If (seiteupd(anzupd).iChange And &H80S) = &H80S Then
                seiteupd(anzupd).eEinstAlu(0) = ToSingle(updatein(0).eEinstAlu(0).y)
            End If

            If (seiteupd(anzupd).iChange And &H100S) = &H100S Then
                seiteupd(anzupd).eEinstAlu(1) = ToSingle(updatein(0).eEinstAlu(1).y)
            End If

            seiteupd(anzupd).chbyte = Chr(updatein(0).chbyte)
            ' chbyte is a bit set: 1 is the width, 2 to 32 are the pointers ptr(1) to ptr(5), and
            ' 64 is bldrunten. Example: chbyte 70 (64 + 4 + 2) sets ptr(1), ptr(2) and bldrunten.
            If (updatein(0).chbyte > 0) Then
                If (updatein(0).chbyte And 1) = 1 Then
                    'Rahmenbreite aus Bogendefinition uebernehmen
                    seiteupd(anzupd).breite = ToSingle(updatein(0).breite.y)
                End If

                ' For types D, J and U the pointer numbers are copied as given, and Math.Pow(2, j)
                ' tests bits 2, 4, 8, 16 and 32 for ptr(1) to ptr(5). All other types turn the
                ' text in the record into pointers through the lookups below.
                If InStr("DJU", seiteupd(anzupd).typ.ToString()) > 0 Then
                    'ZKU hat keine Zeiger
                    For j = 1S To 5S
                        If (Asc_C(seiteupd(anzupd).chbyte) And CInt(Math.Pow(2.0, CDbl(j)))) > 0S Then
                            Select Case j
                                Case 1S
                                    seiteupd(anzupd).ptr(j) = ToInt16(updatein(0).profnr.y)
                                Case 2S
                                    seiteupd(anzupd).ptr(j) = ToInt16(updatein(0).aprofnr.y)
                                Case 3S
                                    seiteupd(anzupd).ptr(j) = ToInt16(updatein(0).eckvbA.y)
                                Case 4S
                                    seiteupd(anzupd).ptr(j) = ToInt16(updatein(0).eckvbE.y)
                                Case 5S
                                    seiteupd(anzupd).ptr(j) = ToInt16(updatein(0).text.y)
                            End Select
                        End If
                    Next j      'naechstes Byte
                Else
                    'kein Bogen
                    If (updatein(0).chbyte And 2) = 2 Then
                        'Aenderung des Stulpes
                        ALLG_ByteInString(sProfil, 0, 0, updatein(0).profnr.y)
                        ALLG_ByteInString(True, True, sProfil, 0, 0, updatein(0).sProfilErw.y)

                        ' sVariante is filled only for AluPlus. For other materials it stays empty
                        ' for every record.
                        If CSaftmerk.material.IsAluPlus Then
                            ALLG_ByteInString(True, False, sVariante, 0, 0, updatein(0).sProfilVariante.y)
                        End If

                        Dim bError As Boolean = False
                        ' bError reports that no profile was found for the text. The position and
                        ' the trimmed profile number are then appended to BSfehlStulp, and ptr(1)
                        ' keeps whatever the lookup returned.
                        seiteupd(anzupd).ptr(1) = KDIP_zeigerProfil(piDurchlauf, Chr(updatein(0).typ), sProfil, Chr(updatein(0).kzprof), bError, sVariante)
                        If bError Then
                            BSz.iAnzFS += 1S
                            ReDim Preserve BSfehlStulp(BSz.iAnzFS)

                            Initialize(BSfehlStulp)
                            BSfehlStulp(BSz.iAnzFS).iPnr = seiteupd(anzupd).idnr1
                            BSfehlStulp(BSz.iAnzFS).sProfNr = RTrim(sProfil)
                        End If
                    End If
                    If (updatein(0).chbyte And 4) = 4 Then
                        ALLG_ByteInString(sProfil, 0, 0, updatein(0).aprofnr.y)
                        If Asc(CChar(seiteupd(anzupd).typ)) = Asc("K") Then
                            'Kasten mit Systemnummer (nicht mit STDH_Laengsprofil)
                            If gtDaten67.bErsetzeLieferArt(1) Then
                                seiteupd(anzupd).ptr(2) = CSaftmerk.iLieferArt(1)
                            Else
                                ' Val takes only the leading number, so "12AB" gives 12 and text
                                ' without a leading digit gives 0.
                                seiteupd(anzupd).ptr(2) = CShort(Val(sProfil))
                            End If
                        Else
                            seiteupd(anzupd).ptr(2) = STDH_Laengsprofil(21S, sProfil)
                        End If
                    End If
                    If (updatein(0).chbyte And 8) = 8 Then
                        '--------------Eckverbinder A ----------------
                        ALLG_ByteInString(sProfil, 0, 0, updatein(0).eckvbA.y)
                        'SW -> WS
                        sProfil = Replace(sProfil, "SW", "WS")
                        ' Any "SW" in the joint text has already been turned into "WS", so both
                        ' spellings resolve to the same connection. The same holds for the E joint
                        ' below.
                        seiteupd(anzupd).ptr(3) = KDIP_zeigerVerbindung(piDurchlauf, Chr(updatein(0).typ), Chr(updatein(0).kzeckA), sProfil)
                    End If
                    If (updatein(0).chbyte And 16) = 16 Then
                        '--------------Eckverbinder E ----------------
                        ALLG_ByteInString(sProfil, 0, 0, updatein(0).eckvbE.y)
                        'SW -> WS
                        sProfil = Replace(sProfil, "SW", "WS")
                        seiteupd(anzupd).ptr(4) = KDIP_zeigerVerbindung(piDurchlauf, Chr(updatein(0).typ), Chr(updatein(0).kzeckE), sProfil)
                    End If
                    If (updatein(0).chbyte And 32) = 32 Then
                        '-------------- STulpbemerkung -----------------
                        ALLG_ByteInString(sProfil, 0, 0, updatein(0).text.y)
                        seiteupd(anzupd).ptr(5) = KDIP_zeigerBemerkung(sProfil)
                    End If
                End If
                If (updatein(0).chbyte And 64) = 64 Then
                    seiteupd(anzupd).bldrunten = Chr(updatein(0).bldrunten)
                End If
            End If

            '--------------------------Segmentierung----------------------------
            seiteupd(anzupd).segm = ToInt16(updatein(0).segm.y)

            ' This is a character comparison: a zero byte or "0" means no sill, and any higher
            ' character passes. Where fbptr takes the code directly, Val gives 0 for a non-digit.
            If Chr(updatein(0).kzfb) > "0" Then
                '---------------------------Fensterbank----------------------------------
                If CSaftmerk.material.IsAluminumOrPlasticsOrAluPlus Or piDurchlauf = 2 Then
                    ' Here fbptr holds the sill code itself, not an index into BSfbank.
                    ' KDIP_RahmenaenderungenEntfernen uses the same material and pass test before
                    ' treating fbptr as an index.
                    seiteupd(anzupd).fbptr = CShort(Val(Chr(updatein(0).kzfb)))
                Else
                    'bei Holz,Stahl immer fuer Hinterkante (Eingabe wuerde dort stehen)
                    BSzfbank += 1S       'Fensterbanktafelanzahl hochzaehlen
                    ReDim Preserve BSfbank(BSzfbank)
                    Initialize(BSfbank)
                    ' werte and fWerte are 1-based, while fbwerte in the record is 0-based.
                    For j = 1S To 5S
                        BSfbank(BSzfbank).werte(j) = ToSingle(updatein(0).fbwerte(j - 1).y)
                        fWerte(j) = BSfbank(BSzfbank).werte(j)
                    Next j   'naechsten Wert
                    ALLG_ByteInString(sProfil, 0, 0, updatein(0).sVarNF.y)
                    BSfbank(BSzfbank).iPtrNF = STDH_Variantendaten_NutFalz(Trim(sProfil))
                    ' Groove data come from one of three sources, in this order: a nut/falz
                    ' variant found by name, explicit grooves in the record, or grooves derived
                    ' from the five sill values.
                    If BSfbank(BSzfbank).iPtrNF = 0S Then
                        BSfbank(BSzfbank).iAnzNF = ToInt16(updatein(0).iAnzNF.y)
                        If BSfbank(BSzfbank).iAnzNF > 0S Then
                            For j = 1S To BSfbank(BSzfbank).iAnzNF
                                BSfbank(BSzfbank).tNutFalz(j).yLage = updatein(0).tNF(j - 1S).yLage
                                BSfbank(BSzfbank).tNutFalz(j).yArt = updatein(0).tNF(j - 1S).yArt

                                For l = 1S To 3S
                                    BSfbank(BSzfbank).tNutFalz(j).eMass(l) = ToSingle(updatein(0).tNF(j - 1S).eMass(l - 1S).y)
                                Next l
                                ALLG_ByteInString(sProfil, 0, 0, updatein(0).tNF(j - 1S).sText.y)
                                BSfbank(BSzfbank).tNutFalz(j).sText = RTrim(sProfil)
                            Next j
                        Else
                            ' fWerte holds the same five values just copied into the table at
                            ' BSzfbank, which is the table that receives the derived grooves.
                            KDIP_fuelleSeite_UmsetzenNutFalz(fWerte)
                        End If
                    End If
                    seiteupd(anzupd).fbptr = BSzfbank
                End If
            End If
            '--------------------------------------------------------------------------
            ptPkopf.zeiger = CType(ptPkopf.zeiger + ptVkopf.lgtyp, Int16)
            'Zeiger auf naechstes Segment
        Next i

        csFehlerzeile = iFehlerzeile
    End Sub
#End Region

#Region "KDIP_fuelleSeite_UmsetzenNutFalz"
    ''' <summary>
    ''' Builds up to two grooves for the sill table at BSzfbank from five values. Values 1 to 3
    ''' describe the rear groove, and values 4 and 5 the bottom one. Grooves fill from slot 1, so
    ''' with only bottom values the bottom groove lands in slot 1. iAnzNF is always set, and it is 0
    ''' when all values are zero or below.
    ''' </summary>
    Public Sub KDIP_fuelleSeite_UmsetzenNutFalz(ByRef peFbWerte() As Single)
        'Übergabe der Mittelwerte und Kopieren in die Fensterbankwerte
        '------------------------------------------------------------------------------
        'Parameter:   vem  m(5)          Werte fuer das FbtPr
        '------------------------------------------------------------------------------
        'Stand: 20.05.94
        'Aenderung: 20.02.97   NF behandeln
        'FixHB AE#016 Nutfalzmaße hinterkante werden nicht gespiegelt April 2006
        '------------------------------------------------------------------------------

        Dim iFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6017042

        Dim j As Int16
        Dim i As Int16
        '-------------------------hinten--------------------------------- 
        If peFbWerte(1) > 0 Or peFbWerte(2) > 0 Or peFbWerte(3) > 0 Then
            'NF hinter
            i = 1S
            BSfbank(BSzfbank).tNutFalz(i).yLage = 1S
            For j = 1S To 3S
                BSfbank(BSzfbank).tNutFalz(i).eMass(j) = peFbWerte(j)
            Next j
            ' Example: values 10, 5, 3 give kind 1 because 3 is above 0 and below 10. Values 10,
            ' 5, 0 or 10, 5, 12 give kind 2.
            If peFbWerte(3) > 0 And peFbWerte(3) < peFbWerte(1) Then
                BSfbank(BSzfbank).tNutFalz(i).yArt = 1S
            Else
                BSfbank(BSzfbank).tNutFalz(i).yArt = 2S
            End If
        End If
        '--------------------------unten---------------------------------- 
        If peFbWerte(4) > 0 Or peFbWerte(5) > 0 Then
            'NF unten
            i += 1S
            BSfbank(BSzfbank).tNutFalz(i).yLage = 2S
            For j = 1S To 2S
                BSfbank(BSzfbank).tNutFalz(i).eMass(j) = peFbWerte(3 + j)
            Next j
            BSfbank(BSzfbank).tNutFalz(i).yArt = 2S
        End If
        '-----------------------------------------------------------------------
        BSfbank(BSzfbank).iAnzNF = i        'Anzahl der NF's

        csFehlerzeile = iFehlerzeile
    End Sub
#End Region

#Region "KDIP_LoescheRolladen"
    ''' <summary>
    ''' Resets the shutter to none. This covers index 1 of BSrollallg, the system pointer and change
    ''' flag in CSaftmerk, and the box marker on each of the anzprs profiles. BSrollber is left as
    ''' it is.
    ''' </summary>
    Public Sub KDIP_LoescheRolladen()
        '-------------------------------------------------------------------------------
        'Beschreibung: Loeschen des verbauten Rolladens alli
        'Parameter..:
        'ZZ: 100
        '-------------------------------------------------------------------------------
        'Stand: 08.10.91
        '-------------------------------------------------------------------------------

        Dim iFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6017044

        Dim i As Int16
        BSrollallg(1).iRolladenKz = 0
        CSaftmerk.iPtrRolladensystem = 0
        CSaftmerk.bRolladenAenderung = 0
        BSrollallg(1).iPtrKastenSystem = 0
        BSrollallg(1).iPtrKasten = 0
        'Rolladenkastenmerker loeschen
        For i = 1S To anzprs
            ALLG_SetzeBit(prstab(i).ident, 40, 0)
        Next i

        csFehlerzeile = iFehlerzeile
    End Sub
#End Region

#Region "KDIP_LufteingabeUeberschreiben"
    ''' <summary>
    ''' Rewrites the clearance entries of all btz grid fields from UMR_InitLuft. Bit 32 of vorrang
    ''' marks an entry to keep, and every field without it is overwritten at the end.
    ''' </summary>
    Public Sub KDIP_LufteingabeUeberschreiben()
        '-------------------------------------------------------------------------------
        'Beschreibung:Ueberschreiben der Lufteingabe auf d. naechste Raster ab entspr.
        '             Position, (verantwortlich fuer Erf10a und Erf10b
        'Parameter..:
        'ZZ: 100
        '-------------------------------------------------------------------------------
        'Stand: 13.06.00 Bauformen in Aluplus
        '       31.08.01 AE Basis  Aluplus01               07.813-821
        '       09.03.06 ZeichnungsDLL
        '-------------------------------------------------------------------------------

        Dim iFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6017046

        Dim sAltwert As String = String.Empty
        Dim i, j As Int16
        Dim bMontage As Boolean = CSaftmerk.material.IsAluminumOrPlasticsOrAluPlus
        'Montageloesung nur utzen wenn weiss und transporekt
        'RS 1Flgl vers. wird nicht waagerecht breitengespiegelt
        'Bei der Lufteingabe wird nur Rechtecke auf das naechste Raster tibernommen nicht
        'entsprechend des tatsaechlichen Vorhandenseins.

        'Da nicht die Laenge der Eingaben aus btz bestimmt wird

        '**** Aenderung 09.093 ****
        If CSanzl < btz Then
            ' vlutab only grows here and never shrinks, so it always has at least btz entries.
            CSanzl = btz
            ReDim Preserve vlutab(CSanzl)
            Initialize(vlutab)
        End If

        '************ UEBERSCHREIBEN DER LUFT OHNE SPIEGELN ****************
        If (Asc_C(CSaftmerk.merkmal3) And 2) = 2 Then
            ' With merkmal3 bit 2, mirroring is switched off. The keep mark is also cleared
            ' wherever bErsetzeLuft is set for the field's position, so those fields get
            ' recomputed.
            gtSchalter.bLuftAusGrdSpiegeln = False
            For i = 1S To btz
                j = UMR_LageLuft(i)
                If gtDaten67.bErsetzeLuft(j) Then
                    ALLG_SetzeBit(bldraster(i).vorrang, 32S, 0)
                End If
            Next i
        End If

        ' The swap is not undone in this method, so the swapped lichtzu values stay for later
        ' readers. Running the method twice with the switch on restores the original order. The
        ' swap must come before the UMR_InitLuft calls below.
        If gtSchalter.bLuftAusGrdSpiegeln Then
            'Initialisiere Luftmasse Grd durch wechseln
            'denn UMR_InitLuft geht immer von re.nach lnk und o.nach u
            Swap(CSaftmerk.lichtzu(3), CSaftmerk.lichtzu(4))
        End If
        'Wenn nur Aufdopplungen uebernommen werden wird die Lufteingabe immer aus den Positionsdaten
        'versorgt

        'UE.ErwMA18.400 
        If (Asc_C(CSaftmerk.merkmal7) And 64) = 0 Then
            ' Keep marks are set only when merkmal7 bit 64 is clear; otherwise the marks from
            ' earlier steps decide. With position data, only fields whose value differs are kept;
            ' without it, all fields are kept.
            If gtSchalter.bLuftAusPosGrd Then
                'es wurden Luftpositionsdaten uebergeben (immer feste Laenge=36 genaueste Prüfung)
                For i = 1S To btz
                    ' Val compares numbers, so "12" and "12.0" count as equal and do not keep the
                    ' entry.
                    If (Val(UMR_InitLuft(bMontage, i))) <> (Val(vlutab(i).eingabe)) Then
                        ALLG_SetzeBit(bldraster(i).vorrang, 32S, 1)
                    End If
                Next i
            Else
                For i = 1S To btz
                    ALLG_SetzeBit(bldraster(i).vorrang, 32S, 1)
                Next i   'OHNE LUFTänderung
            End If
        End If
        For i = 1S To btz
            'kein Montagemass
            If (Asc_C(bldraster(i).vorrang) And 32) = 0 Then
                vlutab(i).eingabe = UMR_InitLuft(bMontage, i)
            End If
        Next i

        csFehlerzeile = iFehlerzeile
    End Sub
#End Region

#Region "KDIP_MontagemassUpdaten"
    ''' <summary>
    ''' Works only when a shutter is built in. With merkmal7 bit 64 clear, it flags in iRolladenKz
    ''' which mounting dimensions must be offered again. With that bit set, no position data and a
    ''' matching material, it writes computed dimensions into BSrollber.
    ''' </summary>
    Public Sub KDIP_MontagemassUpdaten()
        '-------------------------------------------------------------------------------
        'Beschreibung:Montageloesung ist mit übergebenen Montagemass ueberschrieben.
        '             Hier wird fuer die ueberschriebene Loesung das richtige Montagemass
        '             mit dem Montagemass fuer die automatische Montageloesung verglichen
        '             und ggf. in das Update uebernommen.
        'Parameter..:VP: (keine)
        'ZZ: 200
        '-------------------------------------------------------------------------------
        'Stand: 13.05.96 wegen Beschlaege ohne Kasten und Montagemass
        'Stand: 09.03.06 ZeichnungsDLL
        '-------------------------------------------------------------------------------

        Dim iFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6017048

        Dim iAnsch, j As Int16
        Dim sMontage As Single
        Dim bMontage As Boolean = CSaftmerk.material.IsAluminumOrPlasticsOrAluPlus
        'Rolladen verbaut ?    
        If CSaftmerk.iPtrRolladensystem > 0 Then
            'Rolladen verbaut

            'Montagemass nicht uebergeben ?
            If (Asc_C(CSaftmerk.merkmal7) And 64) = 0 Then
                'Montagemass nicht uebergeben

                'Montagemasse generell berechnen ?
                'UE.ROL
                If CSaftmerk.sRolladenMassBasis = "0" Then
                    'Montagemasse neu rechnen, wenn die Berechnung z.B. auf Tiefe nicht 
                    'moeglich war
                    '---------------------------

                    'Montagemasse aus Positionsdaten
                    If gtSchalter.bMontagemassAusPosGrd Then
                        'aktuelles Maul Rolladen oben
                        j = 32S
                        ' The computed value is compared exactly with rollmasse(2). A difference
                        ' sets &H1010, the bottom check sets &H2010, and both together give
                        ' &H3010.
                        sMontage = MBRO_InitMontagemass(bMontage, j, 0)
                        If Not (sMontage = CSaftmerk.rollmasse(2)) Then
                            'Montagemass neu angeben
                            BSrollallg(1).iRolladenKz = BSrollallg(1).iRolladenKz Or &H1010S
                        End If

                        'aktuelles Maul, Rolladen unten  
                        j = 128S
                        sMontage = MBRO_InitMontagemass(bMontage, j, 0)
                        If Not (sMontage = CSaftmerk.rollmasse(3)) Then
                            'Montagemass neu angeben
                            BSrollallg(1).iRolladenKz = BSrollallg(1).iRolladenKz Or &H2010S
                        End If
                    Else
                        'Sonst Montagemass neu anbieten 
                        BSrollallg(1).iRolladenKz = BSrollallg(1).iRolladenKz Or &H3000S
                    End If
                End If

            ElseIf (Not (gtSchalter.bMontagemassAusPosGrd)) And bMontage Then
                'Montagemasse nur bei Beschlaegen 
                'berechnen
                If (BSrollallg(1).iRolladenKz And 4096S) = 0 Then
                    'uebergebene Montagemasse nicht beruecksichtigen
                    'Montagemass  fuer Automatikloesung berechnen

                    '------------------------------------------------------------------------**
                    'RI:14.30 - Sortieren der uebergebenen und berechneten Montagemasse  |**
                    '------------------------------------------------------------------------**
                    'fehlt Rollmasse oben ?
                    iAnsch = 0S
                    ' Reached only while bit &H1000 (4096) is clear, so a top dimension flagged by
                    ' &H1010 or &H3000 is not overwritten. iAnsch is reset to 0 before the call,
                    ' and a result of 0 means there is no BSrollber entry to update.
                    j = 32S
                    sMontage = MBRO_InitMontagemass(bMontage, j, iAnsch)
                    If iAnsch > 0S Then
                        'ueberschreibe Update-Montagemasse
                        BSrollber(iAnsch).eMasse(1) = sMontage
                    End If

                End If

                ' The bottom dimension works the same way with bit &H2000 (8192), which &H2010 and
                ' &H3000 set.
                If (BSrollallg(1).iRolladenKz And 8192S) = 0 Then
                    'uebergebene Montagemasse nicht beruecksichtigen
                    'fehlt Rollmasse unten ?
                    iAnsch = 0S
                    j = 128S
                    sMontage = MBRO_InitMontagemass(bMontage, j, iAnsch)
                    If iAnsch > 0S Then
                        'ueberschreibe Update-Montagemasse

                        BSrollber(iAnsch).eMasse(2) = sMontage
                    End If

                End If
            End If
        End If

        csFehlerzeile = iFehlerzeile
    End Sub
#End Region

#Region "KDIP_pruefeAufdVerbBisBld"
    ''' <summary>
    ''' For each doubling that is not a shadow gap, turns joint bits 8 and 16 of hz into a frame
    ''' update of type "M". sSeite is the running count of such doublings on the same side, and
    ''' sAufd is 1 or 2; both are passed as character codes. Example: the third doubling on side 2
    ''' gives Chr(3).
    ''' </summary>
    Public Sub KDIP_PruefeAufdVerbBisBld(ByRef BS0z As Types.Tzaehler, ByRef BS0aufdf() As Int16, ByRef BS0aufd() As Taufdopplung, ByRef BS0bldupd() As Trahmenupdate)
        '-------------------------------------------------------------------------------
        'Output:     EB  BS0z, BS0aufdf, BS0aufd         Aufdopplungsdaten
        '            VP  BS0bldupd                       Rahmenupdates
        'Beschreibung: Pruefe ob an den Verbindungsstellen eine Aufdopplung stattfindet
        'und die Verbindungsstelle im Profil anzeigt. Falls dem so ist, wird diese
        ' Position als Buschstab eingetragen, sonst -draufgelegt-
        'ZZ: 125
        '-------------------------------------------------------------------------------
        'Sonderzweig f. Stulp  FixABL  AE Basis Aluplus01         07.822
        'Stand: 16.07.08 BSzaufdf
        '-------------------------------------------------------------------------------

        Dim iFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6017050

        Dim j, i, iSeite As Int16
        '** BUG-Nr. 25514 **
        Dim sAufd, sSeite As String
        Dim iMaxSeite As Int16

        Dim AufdStep As Short() = New Int16(1) {}
        '** Ende der Aenderung **
        '  BSzAufdf              'Anzahl der aufgedoppelten Verbindungsstellen
        iMaxSeite = 1S
        For i = 1S To BS0z.aufdf
            If BS0aufdf(i) > 0S Then
                If (Asc_C(BS0aufd(BS0aufdf(i)).kz) And 8) <> 8 Then
                    'keine Schattenfuge
                    iSeite = BS0aufd(BS0aufdf(i)).snr
                    '** BUG-Nr. 25514 **
                    If iMaxSeite < iSeite Then
                        ReDim Preserve AufdStep(iSeite)
                        iMaxSeite = iSeite
                    End If
                    AufdStep(iSeite) += 1S
                    '** Ende der Aenderung **
                    For j = 1S To 2S
                        ' 2 ^ (j + 2) is 8 for j = 1 and 16 for j = 2.
                        If (Asc_C(BS0aufd(BS0aufdf(i)).hz) And 2 ^ (j + 2)) > 0S Then
                            'Verbindungsstelle
                            Dim BSaufdupd As New Datenausbldupdate
                            Dim BSaufduptemp As New Datenausbldupdate
                            ' The bit is cleared before the update is written, so a second call
                            ' does not write the same joint again.
                            ALLG_SetzeBit(BS0aufd(BS0aufdf(i)).hz, CInt(2S ^ (j + 2)), 0)
                            'Sonderzweig f. Stulp  FixABL  AE Basis Aluplus01         07.822
                            sSeite = Chr(AufdStep(iSeite))
                            sAufd = Chr(j)
                            BSaufdupd.breite = 0.0F
                            BSaufdupd.ptr(1) = 2
                            Rahmenaenderungupdate(BSaufduptemp, BSaufdupd, 7S, 3S, "M", iSeite, _
                                                             sSeite, sAufd, BS0z.rahmupd, BS0bldupd, 0)

                        End If
                    Next j
                End If
            End If
        Next i

        csFehlerzeile = iFehlerzeile
    End Sub
#End Region

#Region "KDIP_pruefeBogentab"
    ''' <summary>
    ''' Converts each arc radius from text to a binary Single. An "X" in the first position marks a
    ''' converted entry, so entries already carrying it are skipped and a repeat call changes
    ''' nothing.
    ''' </summary>
    Public Sub KDIP_pruefeBogentab(ByRef piDummy As Int16)
        '-------------------------------------------------------------------------------
        'Beschreibung: Pruefe und korrigiere Radius des Bogens
        'neu 1.00
        '-------------------------------------------------------------------------------
        'FixRadiusUeberl  AE Basis Aluplus01         07.837
        'Stand: 19.02.08 BSzbogentab
        '-------------------------------------------------------------------------------

        Dim iFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6017052

        'Radius der einzelnen Stege
        Dim i As Int16
        Dim st As String = String.Empty
        For i = 1S To CSanzb
            ALLG_ByteInString(False, False, st, 1S, 5S, bogentab(i).radius.y)
            If Microsoft.VisualBasic.Left(st, 1) <> "X" Then
                ALLG_StringInByte("X", 1S, 1S, bogentab(i).radius.y)
                ' Val reads the leading number of the five characters, so "1200 " gives 1200 and
                ' text without a number gives 0.
                ALLG_SingleInByte(CType(Val(st), Single), 2S, bogentab(i).radius.y)
            End If
        Next i

        csFehlerzeile = iFehlerzeile
    End Sub
#End Region

#Region "KDIP_RahmenaenderungenEntfernen"
    ''' <summary>
    ''' Doublings are always reset. Arc extra profiles, frame updates and extra profiles are reset
    ''' only when the merkmal6 bit for this pass is set. Released remarks and sill tables are marked
    ''' "F" rather than removed, so other indices into those arrays keep their positions.
    ''' </summary>
    Public Sub KDIP_RahmenaenderungenEntfernen(ByRef piDurchlauf As Int16, ByRef BS0z As Tzaehler, ByRef BS0aufdf() As Int16, ByRef BS0aufd() As Taufdopplung, ByRef BS0bldupd() As Trahmenupdate, ByRef BS0bzprof() As Tbldzusatzprofil, ByRef BS0zpIdx() As TZusatzZumProfilIndex, ByRef BS0zpProf() As TZusatzZumProfil)
        '-------------------------------------------------------------------------------
        'Beschreibung: Zuruecksetzten der aufgedoppelten Verbindungsstellen
        'PARM: EB  BS0z, BS0aufdf, BS0aufd           Aufdopplungsdaten
        '      EB  BS0sdim                           Seitengeometrieangaben aus Bogendef.
        '      EB  piDurchlauf                       Seitendurchlauf
        '      EB  BS0bldupd, BS0bzprof              Rahmen - Anderungen (neu) und Bemerk.
        '      EB  BS0zpIdx, BS0zpProf               Zusaetzliche Profile
        '-------------------------------------------------------------------------------
        '21.12.97                       Plastik-Kasten
        '-------------------------------------------------------------------------------
        '16.08.09                       F die bearbeiteten Daten 

        Dim iFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6017054

        Dim iMy, i As Int16
        Dim bListBSDel() As Boolean
        Dim BSrate() As Int16 = New Int16(2) {}

        If CSaftmerk.material.IsPlastics Then KIDP_AufbauNrLoeschen()

        Dim BS0aufd_OK As Boolean = True
        ' This matches KDIP_fuelleSeite: fbptr indexes BSfbank only for other materials in pass 1.
        ' Otherwise it holds the sill code and must not be used to free a table.
        If CSaftmerk.material.IsAluminumOrPlasticsOrAluPlus OrElse piDurchlauf = 2S Then BS0aufd_OK = False

        'schon geloeschte Rahmenupdates entfernen
        BSrate(1) = 1S
        BSrate(2) = 128S

        '--------------Aufdopplungen zurueck -------------
        For i = 1S To BS0z.aufdf
            If BS0aufdf(i) > 0S Then
                'neue und alte Bemerkungen loeschen
                If BS0aufd(BS0aufdf(i)).tptr > 0S Then
                    '  Bemerkung wieder freigeben
                    BSbemerkung(BS0aufd(BS0aufdf(i)).tptr).kz = "F"
                End If

                'fensterbank Austrittskante speichern
                If BS0aufd_OK AndAlso BS0aufd(BS0aufdf(i)).fbptr > 0S Then
                    '  Index wieder freigeben
                    BSfbank(BS0aufd(BS0aufdf(i)).fbptr).kz = "F"
                End If
            End If
        Next i
        ' The arrays are reset to two elements with their counts at 0, and this happens even when
        ' the method returns early below.
        BS0z.aufdf = 0S       'Aufdopplungen zurueck setzen
        ReDim BS0aufdf(1)
        BS0z.AUFD = 0S         'Aufdopplungseintragungen zurücksetzen
        ReDim BS0aufd(1)
        Initialize(BS0aufd)
        ' piDurchlauf is 1 or 2, so merkmal6 bit 1 governs the first pass and bit 2 the second.
        If (Asc_C(CSaftmerk.merkmal6) And piDurchlauf) = 0 Then
            csFehlerzeile = iFehlerzeile
            Exit Sub
        End If


        '-------------------Bogenzusatzprofile zurueck-------------------------
        BS0z.bzprof = 0S    'Anzahl Bogen-Zusatzprofile zürücksetzen
        ReDim BS0bzprof(1)
        Initialize(BS0bzprof)

        ' With no updates, bListBSDel has only index 0 and the compaction loop below does not run.
        ReDim bListBSDel(0)
        If BS0z.rahmupd > 0S Then
            ReDim bListBSDel(BS0z.rahmupd)
            For i = 1S To BS0z.rahmupd
                'Tafeldefinitionen
                If InStr("BPT", BS0bldupd(i).typ) > 0 Then
                    '--------------Bemerkung des Rahmens ---------------
                    If BS0bldupd(i).ptr(5) > 0S Then
                        '  Index wieder freigeben
                        BSbemerkung(BS0bldupd(i).ptr(5)).kz = "F"
                    End If
                    Select Case BS0bldupd(i).typ
                        Case "B"c '------------ Fuellung Bogen ------------

                            'neue und alte Fensterbanktafeln loeschen
                            If BS0aufd_OK And BS0bldupd(i).fbptr > 0S Then
                                '  Index wieder freigeben
                                BSfbank(BS0bldupd(i).fbptr).kz = "F"
                            End If

                            bListBSDel(i) = True

                        Case "T"c '------------ Fuellung Tafel ------------
                            bListBSDel(i) = True

                        ' Stulp updates are kept; only the chbyte bits in 231 are cleared.
                        Case "P"c '------------ Fuellung Stulp ------------
                            'Zusaetzliche Profile loeschen
                            '--------------Zusaetzliche StG -----------
                            ALLG_SetzeBit(BS0bldupd(i).chbyte, 231S, 0)
                    End Select
                End If
            Next i
        End If
        'loeschen der Update-Rahmendaten
        iMy = 0S
        ' Moves the kept updates forward in their order. Example: five updates with 2 and 4
        ' deleted leave 1, 3 and 5 as 1 to 3, with rahmupd 3. Entries above rahmupd stay in the
        ' array but are no longer counted.
        For i = 1S To BS0z.rahmupd
            If Not (bListBSDel(i)) Then
                iMy += 1S
                BS0bldupd(iMy) = BS0bldupd(i).Clone()
            End If
        Next i
        BS0z.rahmupd = iMy

        '--------------Zusaetzliche Profile -----------
        For i = 1S To BS0z.iZpIdx
            If BS0zpIdx(i).bBelegt Then
                Select Case BS0zpIdx(i).iWas
                    Case 1S To 7S, 21S, 22S
                        ' A copy of i is passed, so nothing the call does with its argument can
                        ' change the loop counter.
                        iMy = i
                        ZPPR_Loeschen(iMy, BS0zpIdx, BS0zpProf)
                End Select
            End If
        Next i

        csFehlerzeile = iFehlerzeile
    End Sub
#End Region

#End Region

End Module
