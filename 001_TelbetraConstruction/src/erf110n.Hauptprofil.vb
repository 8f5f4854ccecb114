' Reads blocks of key/value lines from the text stream behind erfz99.EOF_C and erfz99.Input_C into
' global arrays, splitting each line with STDK_HoleDaten. STDK_GrdAusfDaten_AusfDaten fills the
' entry SSKausfGrd(SSKz.iAusfGrd) up to "/AusfDaten", and drops it again if an earlier entry
' matches. STDK_Hauptprofil first looks for a profile variant already loaded for the active
' SSAz.iAktEgBl and can ask a service for the data first. It then reads up to "/HauptProfil",
' appending to SSKhp and SSKhpv and handing each section to a helper that reads on from the same
' stream. Both routines set their own csFehlerzeile code and put back the caller's value on each
' normal exit.
Imports System.ServiceModel
Imports Telbetra.Construction.Text
Imports Telbetra.Construction.Gateways.Services
Imports Telbetra.Construction.Gateways

Partial Module erf110n

#Region "STDK_GrdAusfDaten_AusfDaten"
    ''' <summary>
    ''' The caller must already have set SSKz.iAusfGrd to the slot being filled, because every key
    ''' writes straight into that slot. Reading stops at "/AusfDaten" or at the end of the stream.
    ''' If the stream ends first, the duplicate check is never applied.
    ''' </summary>
    Public Sub STDK_GrdAusfDaten_AusfDaten()


        '-> Standard
        '      /Stammdaten/GrdAusfDaten/AusfDaten
        Dim LoI1 As Short
        ' Once set, it stays True for the rest of the block, so any duplicate found anywhere in
        ' the block drops the whole entry at "/AusfDaten".
        Dim LbDopDa As Boolean
        ' Defaults to 0 (outside) until an "Aussen" or "Innen" line comes. It is passed to the
        ' Standard and Sonder/Fremd helpers, so those lines must follow the side marker they
        ' belong to.
        Dim siAusrichtung As Short 'Aussen=0 Innen=1 usw.
        ' Starts at 0, so an "RGB" line read before any "Aussen"/"Innen" writes to colour slot 0.
        ' "Aussen" selects 2 and "Innen" selects 1, the same slots that "RGBaussen" and "RGBinnen"
        ' use.
        Dim iDesign As Short

        ' The previous error-line code is saved here and restored after the loop, so the caller
        ' sees its own value again.
        Dim liAlteFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6023139

        Dim LsZeile As String = String.Empty 'laufende Zeile
        Dim VarName As String = String.Empty 'links von = 
        Dim Variablei As String = String.Empty 'rechts von =

        ' The loop also ends when the stream runs out before the closing key.
        Do While (erfz99.EOF_C() = False)

            LsZeile = erfz99.Input_C()
            STDK_HoleDaten(LsZeile, VarName, Variablei)

            Select Case VarName
                Case "Nr"
                    ' Val returns 0 for non-numeric text. CShort raises an overflow exception for
                    ' values outside the Short range.
                    SSKausfGrd(SSKz.iAusfGrd).iAusfNr = CShort(Val(Variablei)) '14.3.05 CShort
                    ' Without AluPlus, two entries count as duplicates when their numbers alone
                    ' match, and the check runs as soon as "Nr" is read.
                    If Not CSaftmerk.material.IsAluPlus Then
                        ' Only earlier slots 1 to iAusfGrd-1 are compared. For the first entry
                        ' (iAusfGrd = 1) the loop does not run.
                        For LoI1 = 1 To (SSKz.iAusfGrd - 1)
                            If SSKausfGrd(SSKz.iAusfGrd).iAusfNr = _
                             SSKausfGrd(LoI1).iAusfNr Then
                                LbDopDa = True
                                Exit For
                            End If
                        Next
                    End If
                Case "Beschichtungsart"
                    SSKausfGrd(SSKz.iAusfGrd).iBeschichtArt = CShort(Val(Variablei))
                Case "BeschichterA"
                    SSKausfGrd(SSKz.iAusfGrd).sBeschichter(0) = Variablei
                Case "BeschichterI"
                    SSKausfGrd(SSKz.iAusfGrd).sBeschichter(1) = Variablei
                Case "AusfVarianteA"
                    SSKausfGrd(SSKz.iAusfGrd).sAusfVar(0) = Variablei
                Case "AusfVarianteI"
                    SSKausfGrd(SSKz.iAusfGrd).sAusfVar(1) = Variablei
                Case "AusfPaletteA"
                    SSKausfGrd(SSKz.iAusfGrd).sAusfPal(0) = Variablei
                Case "AusfPaletteI"
                    SSKausfGrd(SSKz.iAusfGrd).sAusfPal(1) = Variablei
                    ' With AluPlus, the check runs only on "AusfPaletteI". It compares number,
                    ' coating type, both coaters, both variants and both palettes, so those keys
                    ' must already have been read by then.
                    If CSaftmerk.material.IsAluPlus Then
                        For LoI1 = 1 To (SSKz.iAusfGrd - 1)
                            If SSKausfGrd(SSKz.iAusfGrd).iAusfNr = SSKausfGrd(LoI1).iAusfNr AndAlso
                             SSKausfGrd(SSKz.iAusfGrd).iBeschichtArt = SSKausfGrd(LoI1).iBeschichtArt AndAlso
                             SSKausfGrd(SSKz.iAusfGrd).sBeschichter(0) = SSKausfGrd(LoI1).sBeschichter(0) AndAlso
                             SSKausfGrd(SSKz.iAusfGrd).sBeschichter(1) = SSKausfGrd(LoI1).sBeschichter(1) AndAlso
                             SSKausfGrd(SSKz.iAusfGrd).sAusfVar(0) = SSKausfGrd(LoI1).sAusfVar(0) AndAlso
                             SSKausfGrd(SSKz.iAusfGrd).sAusfVar(1) = SSKausfGrd(LoI1).sAusfVar(1) AndAlso
                             SSKausfGrd(SSKz.iAusfGrd).sAusfPal(0) = SSKausfGrd(LoI1).sAusfPal(0) AndAlso
                             SSKausfGrd(SSKz.iAusfGrd).sAusfPal(1) = SSKausfGrd(LoI1).sAusfPal(1) Then
                                LbDopDa = True
                                Exit For
                            End If
                        Next
                    End If
                Case "Aussen"
                    siAusrichtung = 0
                    iDesign = 2
                Case "Innen"
                    siAusrichtung = 1
                    iDesign = 1
                Case "RGB"
                    ' The text is split on dashes into three Short values in columns 1 to 3. For
                    ' example "255-128-0" gives iRGB(iDesign,1)=255, iRGB(iDesign,2)=128 and
                    ' iRGB(iDesign,3)=0. A value with a dash must have at least three parts,
                    ' because arr(2) is read.
                    If InStr(Variablei, "-") > 0 Then
                        Dim arr As String() = Split(Variablei, "-")
                        For LoI1 = 0 To 2
                            SSKausfGrd(SSKz.iAusfGrd).iRGB(iDesign, LoI1 + 1) = CShort(Val(arr(LoI1)))
                        Next
                        ' The flag marks that this colour slot holds values read from the file. A
                        ' value without a dash leaves both the colour and the flag unchanged.
                        SSKausfGrd(SSKz.iAusfGrd).bRGBda(iDesign) = True
                    End If
                Case "Standard"
                    ' The helper gets the side from the most recent "Aussen"/"Innen" line, or 0 if
                    ' none came yet.
                    STDK_GrdAusfDaten_AusfDaten_Standard(siAusrichtung)
                Case "Sonder", "Fremd"
                    STDK_GrdAusfDaten_AusfDaten_Beschichter(siAusrichtung)
                Case "AusfGrp"
                    SSKausfGrd(SSKz.iAusfGrd).sAusfGrp = Variablei
                Case "AusfGrpBez"
                    SSKausfGrd(SSKz.iAusfGrd).sAusfGrpBez = Variablei
                Case "AusfGrpTechKenn"
                    SSKausfGrd(SSKz.iAusfGrd).iTechKenn = CShort(Val(Variablei))
                Case "Trennkz"
                    SSKausfGrd(SSKz.iAusfGrd).sTrennKz = Variablei
                Case "PreisGrp"
                    SSKausfGrd(SSKz.iAusfGrd).sPrGrp = Variablei
                Case "PreisGrpBez"
                    SSKausfGrd(SSKz.iAusfGrd).sPrGrpBez = Variablei
                Case "PreisGrpPrf"
                    SSKausfGrd(SSKz.iAusfGrd).sPrGrpPrf = Variablei
                Case "PreisGrpPrfBez"
                    SSKausfGrd(SSKz.iAusfGrd).sPrGrpPrfBez = Variablei
                Case "AusfGrundkoerper"
                    SSKausfGrd(SSKz.iAusfGrd).sGrdKoerper = Variablei
                Case "AusfGrundkoerperAttribut"
                    SSKausfGrd(SSKz.iAusfGrd).sGrdKoerperAttr = Variablei
                Case "RaltonGrundkoerper"
                    SSKausfGrd(SSKz.iAusfGrd).sGrdKoerperRalton = Variablei
                Case "AusfAussen"
                    SSKausfGrd(SSKz.iAusfGrd).sAusfAussen = Variablei
                Case "DrucktextAussen1"
                    SSKausfGrd(SSKz.iAusfGrd).sDruckTextAussen(0) = Variablei
                Case "DrucktextAussen2"
                    SSKausfGrd(SSKz.iAusfGrd).sDruckTextAussen(1) = Variablei
                Case "AusfAussenAttribut"
                    SSKausfGrd(SSKz.iAusfGrd).sAusfAussenAttr = Variablei
                ' Same parsing as "RGB", but always into slot 2 (outside), whatever iDesign
                ' currently holds.
                Case "RGBaussen"
                    If InStr(Variablei, "-") > 0 Then
                        Dim arr As String() = Split(Variablei, "-")
                        For LoI1 = 0 To 2
                            SSKausfGrd(SSKz.iAusfGrd).iRGB(2, LoI1 + 1) = CShort(Val(arr(LoI1)))
                        Next
                        SSKausfGrd(SSKz.iAusfGrd).bRGBda(2) = True
                    End If
                Case "AusfInnen"
                    SSKausfGrd(SSKz.iAusfGrd).sAusfInnen = Variablei
                Case "DrucktextInnen1"
                    SSKausfGrd(SSKz.iAusfGrd).sDruckTextInnen(0) = Variablei
                Case "DrucktextInnen2"
                    SSKausfGrd(SSKz.iAusfGrd).sDruckTextInnen(1) = Variablei
                Case "AusfInnenAttribut"
                    SSKausfGrd(SSKz.iAusfGrd).sAusfInnenAttr = Variablei
                ' Same parsing, always into slot 1 (inside).
                Case "RGBinnen"
                    If InStr(Variablei, "-") > 0 Then
                        Dim arr As String() = Split(Variablei, "-")
                        For LoI1 = 0 To 2
                            SSKausfGrd(SSKz.iAusfGrd).iRGB(1, LoI1 + 1) = CShort(Val(arr(LoI1)))
                        Next
                        SSKausfGrd(SSKz.iAusfGrd).bRGBda(1) = True
                    End If
                Case "NrGedreht"
                    ' Parsed like "Nr" but stored separately. It is not part of the duplicate
                    ' check.
                    SSKausfGrd(SSKz.iAusfGrd).iAusfNrG = CShort(Val(Variablei)) '14.3.05 CShort

                ' Decrementing the counter drops the duplicate, so the next block overwrites this
                ' slot.
                Case "/AusfDaten"
                    If LbDopDa Then SSKz.iAusfGrd = SSKz.iAusfGrd - 1
                    Exit Do
            End Select

        Loop

        ' Puts back the error-line code saved on entry.
        csFehlerzeile = liAlteFehlerzeile

    End Sub
#End Region

#Region "Hauptprofil"

    '### Historie "STDK_Hauptprofil" ########################################
    '- 30.10.95         Neu
    '- 17.11.95         AC, AD lb zu iHp, ... geändert
    '- 29.11.95         Nachbehtg.->STDK_Z3_Vorb.
    '- 25.01.96         ListeAktiv
    '- 14.01.97         DE, DF, DG, Zulauf
    '- 22.04.98         iPtrHP -> iPtrEgBl
    '- 27.07.98         Keine Fehlerausgabe bei Status 4 (defektes Profil)
    '- 03.09.98         Löschen aus Erfz80.Initialisierung nach xeck180.PROFILLESEN verlegt
    '- 03.08.98         Fehler-Setzen
    '- 16.01.00         Service-Schnittstelle.
    '                   Break, Funktionswert, Profilvariante
    '- 20.06.00         Bibliotheks-Profilnamen entfernt (RelNr 1002)
    '- 14.11.00         Bugfix: Bei einer Profil+Variantenkombination, die durch eine
    '                   Kopie (xeck124.PROFILKOPIE) entstand, wurde die Prüfung auf
    '                   Variantenstatus nicht durchgeführt.
    '- 07.02.01         RELNR 1118:Variantenstatus entfernt, NACHBEARB-Zeile übergehen
    '############################################################################
    '#### Status:  ?  Stand: 20.06.00  109-System  VB5.0  DB ?  WinErfasser 32-Bit
    '############################################################################
    '###Funk-Modul
    Public Function STDK_Hauptprofil(ByRef psProf As String,
                                     Optional ByRef pbServiceAufruf As Boolean = False,
                                     Optional ByVal psVariante As String = "") As Short

        '-> Standard
        '      FUNKTION: Einlesen HP-Daten des abgespeicherten Profils
        '                <- hp,hpv sowie Defw-Reccr aufgebaut
        Dim LsZeile As String = String.Empty
        ' The return value is an index into SSKhpv, or an error count. It is 0 when nothing was
        ' loaded: on a service error, or when the file marks the profile as not existing. It is
        ' the existing index when the variant was already read for this SSAz.iAktEgBl. It is
        ' liIndAnz from STDK_Hauptprofil_Allg when that is positive, and otherwise the index of
        ' the newly appended variant. psProf is ByRef and may be replaced by a stored profile
        ' name.
        Dim liProfPtr As Short
        Dim LiVariPtr As Short
        Dim LiProfVarPtr As Short
        Dim LsParameterText As String = String.Empty
        Dim LsParameter() As String
        Dim liPara As Short
        Dim LsArc_Recnr As Integer
        Dim liAnzPara As Short
        Dim lbAktive_ProfilVariante_gefunden As Boolean
        Dim lbProfil_gefunden As Boolean
        Dim LsVarName As String = String.Empty
        Dim LsVariable As String = String.Empty
        Dim liIndPtr As Short
        Dim liIndAnz As Short
        Dim liRetWert As Short

        ' Every Return below first restores this saved error-line code.
        Dim liAlteFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6023140

        '-- Funktionswert vorbelegen
        liRetWert = 0

        '-- Kein Profil angegeben, dann gilt Hauptprofil
        psVariante = Trim(psVariante)
        ' An empty variant name means the main profile's own name, except when
        ' gtDaten67.bEigenschaftenChange is set. In that case it stays empty.
        If (psVariante = "") AndAlso (gtDaten67.bEigenschaftenChange = False) Then psVariante = psProf

        '-- Sonderbehandlung, falls Profil mehrfach getestet wird
        For LiProfVarPtr = 1 To SSKz.iHpVar
            ' Names are compared without regard to case, and only entries of the active
            ' SSAz.iAktEgBl count. A match makes the read loop below skip the block up to
            ' "/HauptProfil" instead of loading it again.
            If (UCase(SSKhpv(LiProfVarPtr).sKbez) = UCase(psVariante)) AndAlso
             (SSKhpv(LiProfVarPtr).iPtrEgBl = SSAz.iAktEgBl) Then
                liRetWert = LiProfVarPtr

                ' For a service call an already loaded variant is returned at once, without
                ' opening the service or touching the stream.
                If pbServiceAufruf Then
                    '-- Bei Service intern die Prüfung nicht durchführen
                    csFehlerzeile = liAlteFehlerzeile
                    Return liRetWert
                End If

                lbAktive_ProfilVariante_gefunden = True
                Exit For
            End If
        Next

        ' LiVariPtr stays 0 when no main profile matches. That makes "Exist" append a new SSKhp
        ' entry later.
        For LiProfVarPtr = 1 To SSKz.iHp
            If (UCase(SSKhp(LiProfVarPtr).sKbez) = UCase(psProf)) AndAlso
             (SSKhp(LiProfVarPtr).iPtrEgBl = SSAz.iAktEgBl) Then
                LiVariPtr = LiProfVarPtr
                lbProfil_gefunden = True
                Exit For
            End If
        Next

        ' The service is asked only here, and only after both lookups. The service data is then
        ' read by the same loop below.
        If pbServiceAufruf Then
            '-- Programmaufruf via Service

            '****************************************************************************
            '-- Service-Anforderung bilden

            '-- Parameter
            ReDim LsParameter(1)

            Utility.Initialize(LsParameter, String.Empty)

            ' The profile name is always the first parameter. With AluPlus the variant follows as
            ' a second one, and the record number changes with it.
            STDK_ParameterHinzu(psProf, liPara, LsParameter)

            If CSaftmerk.material.IsAluPlus Then
                '-- Parameter mit Variante
                STDK_ParameterHinzu(psVariante, liPara, LsParameter)
                '-- Recordnummer
                LsArc_Recnr = 163851
            Else
                '-- Recordnummer
                LsArc_Recnr = 75
                '75~Profil~6~Hauptprofil~
            End If

            '-- Anforderung an Service senden, Antwort empfangen und zerlegen
            STDK_Service_Open(11, LsArc_Recnr, String.Empty, liPara, LsParameter, LsParameterText, liAnzPara, 0, "", "")

            ' A nonzero liAnzPara after the call is treated as an error code. It is recorded as
            ' error type 2, and also as type 4 when xiProgramm is 1 and xbLesenPos is set. The
            ' function then returns 0 without reading anything.
            If liAnzPara <> 0 Then
                '-- Fehlermeldung ausgeben
                ALLG_FEHL_aufnehmen(2, 2001, 12, psVariante, liAnzPara, False)
                If (xiProgramm = 1) And xbLesenPos Then
                    ALLG_FEHL_aufnehmen(4, 2001, 12, psVariante, liAnzPara, False)
                End If
                csFehlerzeile = liAlteFehlerzeile
                Return liRetWert
            End If

            '****************************************************************************

        End If

        '----------------------------------------------------------------------------
        ' Datei APROF.TXT Lesen (Text Profildefinitionen)
        '----------------------------------------------------------------------------
        Do While erfz99.EOF_C() = False
            LsZeile = erfz99.Input_C()
            STDK_HoleDaten(LsZeile, LsVarName, LsVariable)
            ' When the variant is already loaded, all lines up to "/HauptProfil" are consumed
            ' unread, so the stream ends up past this block.
            If lbAktive_ProfilVariante_gefunden Then
                '-- aktives Profil ist bereits gefunden
                If LsVarName = "/HauptProfil" Then Exit Do
            Else
                Select Case LsVarName
                    '-- Kenner, daß Profil benötigt wird, definiert
                    Case "Exist"
                        ' "0" means the profile does not exist. Unless
                        ' gtSchalter.bKeinFehlerBeiStatus4 suppresses it, error 104 is recorded.
                        ' The found flag is then set so the rest of the block is skipped, and the
                        ' return value stays 0.
                        If LsVariable = "0" Then
                            If Not gtSchalter.bKeinFehlerBeiStatus4 Then
                                ALLG_FEHL_aufnehmen(2, 2001, 12, psVariante, 104, False)
                                If (xiProgramm = 1) And (xbLesenPos Or (psVariante > String.Empty)) Then
                                    ALLG_FEHL_aufnehmen(4, 2001, 12, psVariante, 104, False)
                                End If
                            End If
                            lbAktive_ProfilVariante_gefunden = True
                        Else
                            ' A new main-profile entry is appended only when the lookup above
                            ' found none. Only in that case is liProfPtr set, which "ListeAktiv"
                            ' uses later.
                            If (LiVariPtr = 0) Then

                                SSKz.iHp += 1
                                ReDim Preserve SSKhp(SSKz.iHp)
                                Utility.Initialize(SSKhp)
                                SSKhp(SSKz.iHp).iPtrEgBl = SSAz.iAktEgBl

                                '-- Aktueller Zeiger auf das Hauptprofils, der gegebenfalls
                                '   später zurückgespult wird.
                                LiVariPtr = SSKz.iHp
                                '-- Aktueller Zeiger auf das Profil
                                liProfPtr = SSKz.iHp
                            End If
                        End If
                    Case "Allg"
                        '###################################################################
                        '-- Profilvariante schon zugeordnet ?
                        'Ja, suchen wir solange #
                        'wenn nein müssen wir Profilvariante zuordnen.
                        '###################################################################
                        SSKz.iHpVar += 1
                        ReDim Preserve SSKhpv(SSKz.iHpVar)
                        Utility.Initialize(SSKhpv)
                        SSKhpv(SSKz.iHpVar).iPtrHP = LiVariPtr
                        SSKhpv(SSKz.iHpVar).iVarNr = -1
                        SSKhpv(SSKz.iHpVar).sKbez = psVariante
                        SSKhpv(SSKz.iHpVar).iPtrEgBl = SSAz.iAktEgBl

                        ' The helper reads the "Allg" section and returns liIndPtr and liIndAnz
                        ' through its ByRef arguments.
                        STDK_Hauptprofil_Allg(liIndPtr, liIndAnz, lbProfil_gefunden)

                        ' A positive liIndAnz ends the function with that count and closes the
                        ' service if it was opened. The variant appended just before stays in
                        ' SSKhpv.
                        If liIndAnz > 0 Then
                            liRetWert = liIndAnz
                            If pbServiceAufruf Then
                                STDK_Service_Close(LsParameterText)
                            End If
                            csFehlerzeile = liAlteFehlerzeile
                            Return liRetWert
                        Else
                            '-- Profilvariante (neu) ist aktiv.
                            '   Alternative Profilvariante kann nicht genommen werden!
                            liRetWert = SSKz.iHpVar

                            ' A positive liIndPtr points the variant at another main profile, and
                            ' psProf is renamed to that profile's stored name.
                            If liIndPtr > 0 Then
                                LiVariPtr = liIndPtr
                                lbProfil_gefunden = True

                                '-- Name korrigieren
                                psProf = SSKhp(liIndPtr).sKbez
                                SSKhpv(SSKz.iHpVar).iPtrHP = LiVariPtr
                            Else
                                psProf = SSKhp(LiVariPtr).sKbez
                            End If
                        End If

                    Case "Verwendung"
                        STDK_Hauptprofil_Verwendung(lbProfil_gefunden)

                    Case "Masse"
                        STDK_Hauptprofil_Masse(lbProfil_gefunden, LiVariPtr)

                    Case "Zusatzprofile"
                        ' The sections "Zusatzprofile" and "Zeiten" store their pointer/count
                        ' pairs in the last appended variant.
                        STDK_ZusatzprofileZumProfil(SSKhpv(SSKz.iHpVar).iZptr, SSKhpv(SSKz.iHpVar).iZanz)

                    Case "Zeiten"
                        STDK_Zeiten(SSKhpv(SSKz.iHpVar).iTptr, SSKhpv(SSKz.iHpVar).iTanz)

                    Case "Aufbau"
                        ' The "Aufbau" section goes into the last appended SSKhp entry (SSKz.iHp),
                        ' not into LiVariPtr.
                        STDK_VerstaerkungsAufbau(SSKhp(SSKz.iHp).iVptr, SSKhp(SSKz.iHp).iVanz)

                    Case "ListeAktiv"
                        ' liProfPtr is nonzero only when this call appended a new main profile in
                        ' "Exist".
                        STDK_ListeAktiv(1, liProfPtr, False, True, 0)
                    Case "/HauptProfil"
                        Exit Do
                End Select
            End If
        Loop

        '****************************************************************************
        If pbServiceAufruf Then
            '-- Dateien schließen und LD-Puffer für Profile neu laden
            STDK_Service_Close(LsParameterText)
            ' After the service files are closed, the assembly-group profiles are read again so
            ' the buffer includes the new data.
            STDK_BaugruppenprofileLesen()
        End If
        '****************************************************************************

        csFehlerzeile = liAlteFehlerzeile

        ' The function returns 0 if the block ended without any "Allg" or "Exist" line that
        ' changes the result.
        Return liRetWert

    End Function
#End Region

End Module
