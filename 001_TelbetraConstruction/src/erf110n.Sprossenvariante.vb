' Reads configuration sections line by line from the shared erfz99 input stream into the Public50
' globals. Each reader takes one line at a time and splits it with STDK_HoleDaten into a name and
' a value. It stores the names it recognizes and returns at its closing tag, so the caller
' continues from the next line. STDK_Sprossenvariante reuses a cached SSKsprvar entry or opens a
' service and appends a new entry. It passes the nested sections to the Allg and Profil readers,
' which write into that last entry. Each routine sets its own csFehlerzeile code on entry and
' restores the caller's code before every exit.
Option Strict Off
Option Explicit On

Imports Telbetra.Construction.Primitives
Imports Telbetra.Construction.Types

Partial Public Module erf110n

    ' SSK DATEN VOREINSTELLUNGEN (n=6), siehe auch STDK_SpezSysDaten
    Public Sub STDK_Speziell_Vorbelegung_Sonstiges()

        ' Keeps the caller's error-location code so the restore at the end can hand it back;
        ' 6023208 marks this reader while it runs.
        Dim csAltFehlerzeile As Integer : csAltFehlerzeile = Public50.csFehlerzeile
        Public50.csFehlerzeile = 6023208

        Dim csName As String = String.Empty
        Dim csZeile As String = String.Empty
        Dim csValue As String = String.Empty

        ' Reads until "/Sonstiges" or the end of the stream; unknown names are skipped, and all
        ' values go into SSKvorbeleg(1).
        Do Until erfz99.EOF_C()
            csZeile = erfz99.Input_C()

            STDK_HoleDaten(csZeile, csName, csValue)

            Select Case csName

            '  Allgemeine Einstellungen
            Case "Grenzwinkel"
                ' Numeric settings are parsed with Val; Boolean settings below are True only for
                ' the exact text "1", so "0", "true" or an empty value give False.
                Public50.SSKvorbeleg(1).eGrzwinkelGehrung = Text.StringTools.Val(csValue)
            Case "ZuschnittLg"
                Public50.SSKvorbeleg(1).yKsZuschnitt = Text.StringTools.Val(csValue)
            Case "Restbreite"
                Public50.SSKvorbeleg(1).eMinRestBr = Text.StringTools.Val(csValue)
            Case "Stangenlaenge"
                Public50.SSKvorbeleg(1).yIdxStLg = Text.StringTools.Val(csValue)
            Case "FlgEinstKorrEbene"
                Public50.SSKvorbeleg(1).bFlgEinstAngleichen = (csValue = "1")
            Case "FlgEinstKorrBeschlag"
                Public50.SSKvorbeleg(1).bBesEinstAngleichen = (csValue = "1")
            Case "MitStulpBreite"
                Public50.SSKvorbeleg(1).bStulpBeschlagsFalzNeu = (csValue = "1")
            Case "MeldungDichtvar"
                Public50.SSKvorbeleg(1).bMeldungDichtVar = (csValue = "1")
            Case "ProfilstaerkenKontrolle"
                Public50.SSKvorbeleg(1).bProfilDickenKontrolle = (csValue = "1")
            Case "UfUeberProfil"
                Public50.SSKvorbeleg(1).bUfUeberProfil = (csValue = "1")
            Case "AuswUfAufdopplungKopplung"
                Public50.SSKvorbeleg(1).bUfAufdKoppAuswerten = (csValue = "1")

            Case "/Sonstiges"
                Exit Do

            End Select
        Loop

        Public50.csFehlerzeile = csAltFehlerzeile

    End Sub

    ' SSK DATEN VOREINSTELLUNGEN (n=6), siehe auch STDK_SpezSysDaten
    Public Sub STDK_Speziell_Vorbelegung_Verstaerken()

        Dim csAltFehlerzeile As Integer : csAltFehlerzeile = Public50.csFehlerzeile
        Public50.csFehlerzeile = 6023210

        Dim csName As String = String.Empty
        Dim csZeile As String = String.Empty
        Dim csValue As String = String.Empty

        ' Either "/Verstaerken" or "/Statik" ends this reader, so a Statik closing tag also stops
        ' it.
        Do Until erfz99.EOF_C()
            csZeile = erfz99.Input_C()

            STDK_HoleDaten(csZeile, csName, csValue)

            Select Case csName

            ' BEREICH VERSTAERKEN
            Case "BldAnKopp" : Public50.SSKvorbeleg(1).bBldAnKoppVerstaerken = (csValue = "1")
            Case "PfRiAnBld" : Public50.SSKvorbeleg(1).bPfRiVerstaerktBld = (csValue = "1")
            Case "PfRiAnPfRi" : Public50.SSKvorbeleg(1).bPfRiVerstaerktPfRi = (csValue = "1")
            Case "SprAnBld" : Public50.SSKvorbeleg(1).bSprVerstaerktBld = (csValue = "1")
            Case "SprAnPfRi" : Public50.SSKvorbeleg(1).bSprVerstaerktPfRi = (csValue = "1")
            Case "SprAnFlg" : Public50.SSKvorbeleg(1).bSprVerstaerktFlg = (csValue = "1")
            Case "WindLastAktiv" : Public50.SSKvorbeleg(1).bWindlastAktiv = (csValue = "1")
            Case "AuflageAbstand" : Public50.SSKvorbeleg(1).eAuflageAbstand = Text.StringTools.Val(csValue)
            Case "Durchbiegung" : Public50.SSKvorbeleg(1).eDurchbiegung = Text.StringTools.Val(csValue)
            Case "MaxDurchbiegung" : Public50.SSKvorbeleg(1).eMaxDurchbiegung = Text.StringTools.Val(csValue)
            Case "AnpassungFlgVst" : Public50.SSKvorbeleg(1).yFlgVstAusw = Text.StringTools.Val(csValue)
            Case "FaktorPfRi"
                Public50.SSKvorbeleg(1).eFaktorPfRi = Text.StringTools.Val(csValue)
                ' A factor that parses to 0 is replaced by 1, so "0" stores 1 while "1.5" stays
                ' 1.5; FaktorStp below follows the same rule.
                If Public50.SSKvorbeleg(1).eFaktorPfRi = 0 Then
                    Public50.SSKvorbeleg(1).eFaktorPfRi = 1
                End If
            Case "FaktorStp"
                Public50.SSKvorbeleg(1).eFaktorStlp = Text.StringTools.Val(csValue)
                If Public50.SSKvorbeleg(1).eFaktorStlp = 0 Then
                    Public50.SSKvorbeleg(1).eFaktorStlp = 1
                End If
            Case "KeineGlaslastBer" : Public50.SSKvorbeleg(1).bKeineIyBerechnungBeiFlgGrDia = (csValue = "1")
            Case "KeineIyBerechFib" : Public50.SSKvorbeleg(1).bKeineIyBerechnungBeiBldUnten = (csValue = "1")

            Case "WindlastBerechnung"
                ' The Windzone reader continues from the current stream position, and this loop
                ' resumes with whatever line it leaves next.
                STDK_Speziell_Vorbelegung_Verstaerken_Windzone()

            ' BEREICH VERSTAERKEN
            Case "/Verstaerken" : Exit Do

            ' BEREICH STATIK
            Case "/Statik" : Exit Do

            End Select

        Loop

        Public50.csFehlerzeile = csAltFehlerzeile

    End Sub

    ' SSK DATEN SPROSSENVARIANTENWAHL
    ' SCHNITTSTELLE ZUR UMGEBUNG (ZU SPALTEN ODER NEUANLEGEN EINER SPROSSENVARIANTE)
    Public Function STDK_Sprossenvariante(ByRef piVarNr As Short) As Short

        Dim csAltFehlerzeile As Integer : csAltFehlerzeile = Public50.csFehlerzeile
        Public50.csFehlerzeile = 6023212

        Dim i As Short
        Dim iRc As Short, iProgToCall As Integer
        Dim csLog As String = String.Empty
        Dim csSatz As String = String.Empty
        Dim csName As String = String.Empty
        Dim csZeile As String = String.Empty
        Dim csValue As String = String.Empty
        Dim iStkLagerProd As Short
        Dim iNeueVariante As Short
        Dim pcRahmenFls As Boolean

        ' Zero is the failure result, returned for a negative number, a failed service open, or a
        ' variant the service reports as missing.
        STDK_Sprossenvariante = 0

        If piVarNr < 0 Then
            Public50.csFehlerzeile = csAltFehlerzeile
            Exit Function
        End If

        ' SCHLEIFE UEBER ALLE VARIANTEN: SUCHE SPRVAR
        For i = 1 To Public50.SSKz.iSprVar
            If Public50.SSKsprvar(i).iVarNr = piVarNr Then
                If Public50.SSKsprvar(i).sSerie = Public50.CSaftmerk.sSerie Then
                    ' IST BEREITS, FERTIG
                    If Public50.SSKsprvar(i).iPtrEgBl = Public50.SSAz.iAktEgBl Then
                        STDK_Sprossenvariante = i
                        Public50.csFehlerzeile = csAltFehlerzeile
                        Exit Function
                    End If
                End If
            End If
        Next i

        ' The service program number depends only on whether the current material is AluPlus.
        If Public50.CSaftmerk.material.IsAluPlus Then
            iProgToCall = 131083
        Else
            iProgToCall = 75        ' wieder auf 75 geändert
        End If

        Dim saParameter(0 To 1) As String
        Call Utility.Initialize(saParameter, String.Empty)

        ' STDK_ParameterHinzu receives the variant number as text together with iStkLagerProd and
        ' the parameter array that are passed on to STDK_Service_Open.
        STDK_ParameterHinzu(CStr(piVarNr), iStkLagerProd, saParameter)

        Call STDK_Service_Open(5, iProgToCall, String.Empty, iStkLagerProd, saParameter, csLog, iRc, 0, "", "")

        ' A nonzero iRc logs error 12 for the variant and returns 0 without reading any lines.
        If iRc <> 0 Then

            Call Erfz28.ALLG_FEHL_aufnehmen(2, 1003, 12, CStr(piVarNr), iRc, False)
            Public50.csFehlerzeile = csAltFehlerzeile
            Exit Function
        End If

        Do Until erfz99.EOF_C()

            csZeile = erfz99.Input_C()

            ' After pcRahmenFls is set, the remaining lines are still read up to the end of the
            ' stream but ignored, so nothing is stored for a missing variant.
            If Not pcRahmenFls Then

                STDK_HoleDaten(csZeile, csName, csValue)

                Select Case csName

                ' BEREICH BEKANNT ?
                Case "Exist"
                    ' "0" logs code 104 unless bKeineMeldung is set; with xiProgramm 1 and
                    ' xbLesenPos, a second entry of kind 4 is logged.
                    If csValue = "0" Then

                        If Not gtSchalter.bKeineMeldung Then
                            Call Erfz28.ALLG_FEHL_aufnehmen(2, 1003, 12, CStr(piVarNr), 104, False)
                            If xiProgramm = 1 And xbLesenPos Then
                                Call Erfz28.ALLG_FEHL_aufnehmen(4, 1003, 12, CStr(piVarNr), 104, False)
                            End If

                        End If
                        pcRahmenFls = True

                    Else

                        ' VARIANTE IST IN ORDNUNG: ANLEGEN
                        Public50.SSKz.iSprVar += 1
                        ReDim Preserve Public50.SSKsprvar(Public50.SSKz.iSprVar)
                        Call Utility.Initialize(Public50.SSKsprvar)

                        Public50.SSKsprvar(Public50.SSKz.iSprVar).sSerie = Public50.CSaftmerk.sSerie
                        Public50.SSKsprvar(Public50.SSKz.iSprVar).iPtrEgBl = Public50.SSAz.iAktEgBl

                        STDK_Sprossenvariante = Public50.SSKz.iSprVar
                        iNeueVariante = Public50.SSKz.iSprVar
                        mtAutoZulSys.iPtrWo = iNeueVariante
                        mtAutoZulSys.yWo = 4
                    End If

                ' The section readers write to SSKsprvar(SSKz.iSprVar), the last entry, so they
                ' depend on "Exist" having appended it earlier in the stream.
                Case "Allg"
                    Call STDK_Sprossenvariante_Allg()

                Case "Sprosse"
                    ' Slot 1 is Sprosse and slot 2 Innen; Steg and Rahmen both use slot 3 and are
                    ' told apart only by the pbRahmen and pbSteg flags.
                    Call STDK_Sprossenvariante_Profil(False, 1, False)

                Case "Innen"
                    Call STDK_Sprossenvariante_Profil(False, 2, False)

                Case "Steg"
                    Call STDK_Sprossenvariante_Profil(False, 3, True)

                Case "Rahmen"
                    Call STDK_Sprossenvariante_Profil(True, 3, False)

                Case "GlasProfil"
                    If gbGlasProdukt = True Then
                        ' In glass-product mode a numeric value of at most two characters, such as
                        ' "7", goes through FLLG_ServiceGlasSprossenMapping, and other text is
                        ' trimmed and looked up as a system name; otherwise the number is used
                        ' directly.
                        If csValue.Length <= 2 AndAlso Text.StringTools.Val(csValue) > 0 Then
                            Public50.SSKsprvar(Public50.SSKz.iSprVar).iWiener = Erf706.FLLG_ServiceGlasSprossenMapping(Text.StringTools.Val(csValue), 0)
                        Else
                            Public50.SSKsprvar(Public50.SSKz.iSprVar).iWiener = Erf706.FLLG_ServiceGlasGetSystemSprosse(Trim(csValue))
                        End If
                    Else
                        Public50.SSKsprvar(Public50.SSKz.iSprVar).iWiener = Text.StringTools.Val(csValue)
                    End If
                    ' eMass is derived from the resolved iWiener; an "EinstRahmen" line in a
                    ' profile section also writes eMass, so the later line wins.
                    Public50.SSKsprvar(Public50.SSKz.iSprVar).eMass = Erf706.FLLG_HoleBreiteWiener(Public50.SSKsprvar(Public50.SSKz.iSprVar).iWiener, "")

                Case "ListeAktiv"
                    ' The list is activated for iNeueVariante, which stays 0 if "Exist" has not
                    ' yet appended an entry.
                    STDK_ListeAktiv(8, iNeueVariante, False, True, 0)

                End Select

            End If

        Loop

        ' The service is closed only after the whole stream has been consumed, and the assembly
        ' profiles are then read.
        Call STDK_Service_Close(csLog)

        Call STDK_BaugruppenprofileLesen()
        Public50.csFehlerzeile = csAltFehlerzeile

    End Function

    Public Sub STDK_Sprossenvariante_Allg()

        Dim csAltFehlerzeile As Integer : csAltFehlerzeile = Public50.csFehlerzeile
        Public50.csFehlerzeile = 6023214

        Dim csName As String = String.Empty
        Dim csZeile As String = String.Empty
        Dim csValue As String = String.Empty

        ' Reads until "/Allg", storing each value in the entry most recently appended by
        ' STDK_Sprossenvariante.
        Do Until erfz99.EOF_C()
            csZeile = erfz99.Input_C()

            STDK_HoleDaten(csZeile, csName, csValue)

            Select Case csName

            Case "Aktiv"
                ' AKTIVE VARIANTEN FAELLT WEG..
                If csValue = "0" Then
                    If (xiProgramm = 1) And ((erfz25.Asc_C(Public50.CSaftmerk.gstatus) And 1) = 0) Then
                    End If
                End If

            Case "Nr"
                Public50.SSKsprvar(Public50.SSKz.iSprVar).iVarNr = Text.StringTools.Val(csValue)

            Case "Bez"
                Public50.SSKsprvar(Public50.SSKz.iSprVar).sBez = csValue

            Case "Online"
                Public50.SSKsprvar(Public50.SSKz.iSprVar).sOnline = csValue

            Case "Drucktext1"
                ' Drucktext1 and Drucktext2 fill indexes 0 and 1 of sDruckText.
                Public50.SSKsprvar(Public50.SSKz.iSprVar).sDruckText(0) = csValue

            Case "Drucktext2"
                Public50.SSKsprvar(Public50.SSKz.iSprVar).sDruckText(1) = csValue

            Case "Typ"
                ' Typ keeps the single character that GetChar returns from the value.
                Public50.SSKsprvar(Public50.SSKz.iSprVar).sTyp = Text.StringTools.GetChar(csValue)

            Case "Lage"
                ' Lage is stored as 3 minus the number, so "1" gives 2, "2" gives 1 and "0" gives
                ' 3.
                Public50.SSKsprvar(Public50.SSKz.iSprVar).yLage = 3 - Text.StringTools.Val(csValue)

            Case "/Allg"
                Exit Do

            End Select

        Loop

        Public50.csFehlerzeile = csAltFehlerzeile

    End Sub

    ''' <summary>
    ''' Reads one profile section and writes the resolved main profile into slot piIdx of the last
    ''' SSKsprvar entry.
    ''' </summary>
    Public Sub STDK_Sprossenvariante_Profil(ByRef pbRahmen As Boolean, ByRef piIdx As Short, Optional ByRef pbSteg As Boolean = False)

        Dim csAltFehlerzeile As Integer : csAltFehlerzeile = Public50.csFehlerzeile
        Public50.csFehlerzeile = 6023216

        Dim csName As String = String.Empty
        Dim csZeile As String = String.Empty
        Dim csValue As String = String.Empty
        Dim csProfil As String = String.Empty
        Dim csProfilvariante As String = String.Empty
        ' Starts at 0 on each call, so the first Anschlusszeile in a section is numbered 1, the
        ' second 2.
        Dim iAnschlusszeile As Short

        Do Until erfz99.EOF_C()
            csZeile = erfz99.Input_C()

            STDK_HoleDaten(csZeile, csName, csValue)

            Select Case csName

            Case "Profil"
                ' Profil and Profilvariante are only buffered here; they must appear before
                ' "HauptProfil", which resolves them, or it resolves empty strings.
                csProfil = csValue

            Case "Profilvariante"
                csProfilvariante = csValue

            Case "HauptProfil"
                ' The Steg check runs only when pbSteg is set and the pointer is positive, because
                ' And and AndAlso share precedence and AndAlso short-circuits; only then is SSKhp
                ' read through SSKhpv to test yFarbKz 1.
                Public50.SSKsprvar(Public50.SSKz.iSprVar).iStdPtr(piIdx) = STDK_Hauptprofil(csProfil, False, csProfilvariante)

                ' Sprossen dürfen keine Glasleisten verwenden (HK 692267)
                If pbSteg = True And
                   Public50.SSKsprvar(Public50.SSKz.iSprVar).iStdPtr(piIdx) > 0 AndAlso Public50.SSKhp(Public50.SSKhpv(Public50.SSKsprvar(Public50.SSKz.iSprVar).iStdPtr(piIdx)).iPtrHP).yFarbKz = 1 Then
                    ' With xiProgramm 1 the error is logged with code 6008 and, when xbLesenPos is
                    ' set or csanzeige is not empty, also with kind 4; otherwise code 410 is
                    ' logged and evaluated at once.
                    If xiProgramm = 1 Then
                        Call Erfz28.ALLG_FEHL_aufnehmen(2, 6008, 12, csProfil, 1010, False)
                        If xbLesenPos Or csanzeige > "" Then
                            Call Erfz28.ALLG_FEHL_aufnehmen(4, 6008, 12, csProfil, 1010, False)
                        End If
                    Else
                        Call Erfz28.ALLG_FEHL_aufnehmen(2, 410, 0, csProfil, 1010, False)
                        Call erfz04.ALLG_FEHL_auswerten(0)
                    End If
                End If
                ' The pointer is added to the automatic list even when the Steg check above has
                ' logged an error.
                Call STDK_AutoZulInSystem_Hinzu(1, Public50.SSKsprvar(Public50.SSKz.iSprVar).iStdPtr(piIdx))

            Case "Anschlusszeile"

                ' BEREICH ANSCHLUSSZEILE
                iAnschlusszeile += 1
                ' Each Anschlusszeile gets its running number within this section together with
                ' the pbRahmen flag and slot.
                Call STDK_Sprossenvariante_Profil_Anschlusszeile(pbRahmen, iAnschlusszeile, piIdx)

            Case "EinstRahmen"
                Public50.SSKsprvar(Public50.SSKz.iSprVar).eMass = Text.StringTools.Val(csValue)

            ' Any of the four closing tags ends the section, regardless of which profile kind was
            ' opened.
            Case "/Sprosse"                ' bzw. Typ "/" Sprosse
                Exit Do
            Case "/Innen"
                Exit Do
            Case "/Steg"
                Exit Do
            Case "/Rahmen"
                Exit Do

            End Select

        Loop

        Public50.csFehlerzeile = csAltFehlerzeile

    End Sub

End Module
