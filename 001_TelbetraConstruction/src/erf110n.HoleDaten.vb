' Reads tag-per-line records from the input behind EOF_C and Input_C and stores what they say in
' global tables. STDK_HoleDaten splits one line of the form <Tag>text</Tag> into tag name and
' text. The other two routines loop over lines, call it for each line, and act on the tag name
' until they reach their own closing tag or the end of input. STDK_Hauptprofil_Verwendung ORs
' usage flags and colour values into the current SSKhp entry. STDK_ListeAktiv matches search
' entries against the SSKzultestWas and SSKzultestWo tables and reports each one to
' STDK_ListeAktiv_Hinzu as allowed or not allowed. Each routine saves the global csFehlerzeile,
' sets its own value, and restores the old one before returning.
Imports Telbetra.Construction.Text
Imports Telbetra.Construction.Text.StringBuilderExtensions

Imports Telbetra.Framework.Internals
Imports Telbetra.Construction.Internals
Imports Gateways = Telbetra.Construction.Gateways
Imports Telbetra.Construction.Converter
Imports MEP = Telbetra.Construction.FileFormats.MepDocument
Partial Public Module erf110n
    ''' <summary>
    ''' Consumes lines up to the "/Verwendung" tag, and that tag is read too. With pbUeberlesen True
    ''' the block is only skipped. Otherwise each known tag sets one bit in SSKhp(SSKz.iHp).yVerw(n)
    ''' or one colour field of that entry. Unknown tags are ignored, and end of input ends the loop
    ''' just as the closing tag does.
    ''' </summary>
    Public Sub STDK_Hauptprofil_Verwendung(ByVal pbUeberlesen As Boolean)

        Dim sKopftext As String
        Dim sWas As String
        Dim sZeile As String

        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

        Const csFunktion As String = "STDK_Hauptprofil_Verwendung"
        Dim lFehlerzeile_alt As Integer
        ' The caller's csFehlerzeile is kept here and written back after the loop, so it is
        ' unchanged when this routine returns.
        lFehlerzeile_alt = csFehlerzeile
        csFehlerzeile = 6023149


        '***---

        sWas = ""
        sZeile = ""
        sKopftext = ""
        ' Input_C advances the shared input, so lines read here are gone for the caller. Stopping
        ' at the closing tag leaves the rest of the stream for the next reader.
        Do While Not EOF_C()

            'Zeile einlesen
            sZeile = Input_C()
            ' sWas receives the tag name, and a closing tag keeps its slash. sKopftext receives
            ' the text between the tags. Both are empty for a line without ">".
            STDK_HoleDaten(sZeile, sWas, sKopftext)

            If pbUeberlesen Then
                'MEP_Daten auslesen
                If sWas = "/Verwendung" Then
                    Exit Do
                End If
            Else
                'SSKhp_Daten auslesen
                Select Case sWas

                    ' Within each yVerw slot the side bits are left 1, top 2, right 4 and bottom
                    ' 8. Bits are only ORed in, never cleared, so flags already set on the entry
                    ' stay. Example: AufdL then AufdU leaves yVerw(1) = 1 Or 8 = 9.
                    Case "AufdL"            'Aufdopplung links
                        SSKhp(SSKz.iHp).yVerw(1) = SSKhp(SSKz.iHp).yVerw(1) Or &H1s
                    Case "AufdO"            'Aufdopplung oben
                        SSKhp(SSKz.iHp).yVerw(1) = SSKhp(SSKz.iHp).yVerw(1) Or &H2s
                    Case "AufdR"            'Aufdopplung rechts
                        SSKhp(SSKz.iHp).yVerw(1) = SSKhp(SSKz.iHp).yVerw(1) Or &H4s
                    Case "AufdU"            'Aufdopplung unten
                        SSKhp(SSKz.iHp).yVerw(1) = SSKhp(SSKz.iHp).yVerw(1) Or &H8s
                    Case "AufdBasis"         'Aufdopplung nur als Basis
                        SSKhp(SSKz.iHp).yVerw(1) = SSKhp(SSKz.iHp).yVerw(1) Or &H10s

                    Case "BldL"             'BlendDOPPLUNG links
                        SSKhp(SSKz.iHp).yVerw(2) = SSKhp(SSKz.iHp).yVerw(2) Or &H1s
                    Case "BldO"             'BlendDOPPLUNG oben
                        SSKhp(SSKz.iHp).yVerw(2) = SSKhp(SSKz.iHp).yVerw(2) Or &H2s
                    Case "BldR"             'BlendDOPPLUNG rechts
                        SSKhp(SSKz.iHp).yVerw(2) = SSKhp(SSKz.iHp).yVerw(2) Or &H4s
                    Case "BldU"             'BlendDOPPLUNG unten
                        SSKhp(SSKz.iHp).yVerw(2) = SSKhp(SSKz.iHp).yVerw(2) Or &H8s

                    Case "BldEinlL"             'BLENDeinleger links
                        SSKhp(SSKz.iHp).yVerw(3) = SSKhp(SSKz.iHp).yVerw(3) Or &H1s
                    Case "BldEinlO"             'BLENDeinleger oben
                        SSKhp(SSKz.iHp).yVerw(3) = SSKhp(SSKz.iHp).yVerw(3) Or &H2s
                    Case "BldEinlR"             'BLENDeinleger rechts
                        SSKhp(SSKz.iHp).yVerw(3) = SSKhp(SSKz.iHp).yVerw(3) Or &H4s
                    Case "BldEinlU"             'BLENDeinleger unten
                        SSKhp(SSKz.iHp).yVerw(3) = SSKhp(SSKz.iHp).yVerw(3) Or &H8s

                    Case "FibEinlL"             'Einleger für Blendrahmen links
                        SSKhp(SSKz.iHp).yVerw(4) = SSKhp(SSKz.iHp).yVerw(4) Or &H1s
                    Case "FibEinlO"             'Einleger für Blendrahmen oben
                        SSKhp(SSKz.iHp).yVerw(4) = SSKhp(SSKz.iHp).yVerw(4) Or &H2s
                    Case "FibEinlR"             'Einleger für Blendrahmen rechts
                        SSKhp(SSKz.iHp).yVerw(4) = SSKhp(SSKz.iHp).yVerw(4) Or &H4s
                    Case "FibEinlU"             'Einleger für Blendrahmen unten
                        SSKhp(SSKz.iHp).yVerw(4) = SSKhp(SSKz.iHp).yVerw(4) Or &H8s

                    Case "Flg1L"             'Flügelrahmen  links
                        SSKhp(SSKz.iHp).yVerw(5) = SSKhp(SSKz.iHp).yVerw(5) Or &H1s
                    Case "Flg1O"             'Flügelrahmen  oben
                        SSKhp(SSKz.iHp).yVerw(5) = SSKhp(SSKz.iHp).yVerw(5) Or &H2s
                    Case "Flg1R"             'Flügelrahmen  rechts
                        SSKhp(SSKz.iHp).yVerw(5) = SSKhp(SSKz.iHp).yVerw(5) Or &H4s
                    Case "Flg1U"             'Flügelrahmen  unten
                        SSKhp(SSKz.iHp).yVerw(5) = SSKhp(SSKz.iHp).yVerw(5) Or &H8s

                    Case "Flg2L"             'Flügelrahmen  links
                        SSKhp(SSKz.iHp).yVerw(6) = SSKhp(SSKz.iHp).yVerw(6) Or &H1s
                    Case "Flg2O"             'Flügelrahmen  oben
                        SSKhp(SSKz.iHp).yVerw(6) = SSKhp(SSKz.iHp).yVerw(6) Or &H2s
                    Case "Flg2R"             'Flügelrahmen  rechts
                        SSKhp(SSKz.iHp).yVerw(6) = SSKhp(SSKz.iHp).yVerw(6) Or &H4s
                    Case "Flg2U"             'Flügelrahmen  unten
                        SSKhp(SSKz.iHp).yVerw(6) = SSKhp(SSKz.iHp).yVerw(6) Or &H8s

                    Case "FlgEinlL"             'EINLEGER FÜR Flügelrahmen linkS
                        SSKhp(SSKz.iHp).yVerw(7) = SSKhp(SSKz.iHp).yVerw(7) Or &H1s
                    Case "FlgEinlO"             'EINLEGER FÜR Flügelrahmen obeN
                        SSKhp(SSKz.iHp).yVerw(7) = SSKhp(SSKz.iHp).yVerw(7) Or &H2s
                    Case "FlgEinlR"             'EINLEGER FÜR Flügelrahmen rechtS
                        SSKhp(SSKz.iHp).yVerw(7) = SSKhp(SSKz.iHp).yVerw(7) Or &H4s
                    Case "FlgEinlU"             'EINLEGER FÜR Flügelrahmen unteN
                        SSKhp(SSKz.iHp).yVerw(7) = SSKhp(SSKz.iHp).yVerw(7) Or &H8s

                    ' Kopp and Pfosten/Riegel use bits &H20 and &H40 instead of the side bits.
                    Case "KoppS"            'Kopphölzer senkrecht
                        SSKhp(SSKz.iHp).yVerw(8) = SSKhp(SSKz.iHp).yVerw(8) Or &H20s
                    Case "KoppW"            'Kopphölzer waagerecht
                        SSKhp(SSKz.iHp).yVerw(8) = SSKhp(SSKz.iHp).yVerw(8) Or &H40s

                    Case "Pfosten"          'PFOSTENPROFIL
                        SSKhp(SSKz.iHp).yVerw(9) = SSKhp(SSKz.iHp).yVerw(9) Or &H20s
                    Case "Riegel"           'RIEGELPROFIL
                        SSKhp(SSKz.iHp).yVerw(9) = SSKhp(SSKz.iHp).yVerw(9) Or &H40s

                    Case "SprosseTyp1"             'SPROSSENPROFIL - TYP1
                        SSKhp(SSKz.iHp).yVerw(10) = SSKhp(SSKz.iHp).yVerw(10) Or &H1s
                    Case "SprosseTyp2"             'SPROSSENPROFIL - TYP2
                        SSKhp(SSKz.iHp).yVerw(10) = SSKhp(SSKz.iHp).yVerw(10) Or &H2s
                    Case "SprosseTyp3"             'SPROSSENPROFIL - TYP3
                        SSKhp(SSKz.iHp).yVerw(10) = SSKhp(SSKz.iHp).yVerw(10) Or &H4s
                    Case "SprosseTyp4"             'SPROSSENPROFIL - TYP4
                        SSKhp(SSKz.iHp).yVerw(10) = SSKhp(SSKz.iHp).yVerw(10) Or &H8s
                    Case "SprosseTyp5"             'SPROSSENPROFIL - TYP5
                        SSKhp(SSKz.iHp).yVerw(10) = SSKhp(SSKz.iHp).yVerw(10) Or &H10s
                    Case "SprosseTyp6"             'SPROSSENPROFIL - TYP6
                        SSKhp(SSKz.iHp).yVerw(10) = SSKhp(SSKz.iHp).yVerw(10) Or &H20s

                    ' Slot 11 carries three flags: 1 and 2 for the Sprosse parts, and &H10 for
                    ' Stulp.
                    Case "SprRahmen"        'SPROSSENRAHMEN
                        SSKhp(SSKz.iHp).yVerw(11) = SSKhp(SSKz.iHp).yVerw(11) Or &H1s
                    Case "SprSteg"          'SPROSSENSTEG
                        SSKhp(SSKz.iHp).yVerw(11) = SSKhp(SSKz.iHp).yVerw(11) Or &H2s

                    Case "Stulp"            'Stulpgrundprofil
                        SSKhp(SSKz.iHp).yVerw(11) = SSKhp(SSKz.iHp).yVerw(11) Or &H10s

                    Case "BldSystem"
                        SSKhp(SSKz.iHp).yVerw(12) = SSKhp(SSKz.iHp).yVerw(12) Or &H1s      'BLENDrahmen vervollständigen
                    Case "FlgSystem"
                        SSKhp(SSKz.iHp).yVerw(12) = SSKhp(SSKz.iHp).yVerw(12) Or &H2s      'Flügelrahmen vervollständigen
                    Case "VbFlgSystem"
                        SSKhp(SSKz.iHp).yVerw(12) = SSKhp(SSKz.iHp).yVerw(12) Or &H4s      'VbFLÜGElrahmen vervollständigen
                    Case "FibSystem"
                        SSKhp(SSKz.iHp).yVerw(12) = SSKhp(SSKz.iHp).yVerw(12) Or &H8s      'EINLEGERprofil

                    Case "FarbKz"
                        ' The element text, converted by StringTools.Val, replaces the colour code
                        ' rather than being ORed in.
                        SSKhp(SSKz.iHp).yFarbKz = StringTools.Val(sKopftext)

                    Case "Farbzuordnung"
                        SSKhp(SSKz.iHp).yFarbzuordnung = StringTools.Val(sKopftext)

                    ' The closing tag ends the loop here. In skip mode the test above catches it
                    ' instead.
                    Case "/Verwendung"
                        Exit Do

                End Select
            End If
        Loop

        '***---||

        csFehlerzeile = lFehlerzeile_alt

    End Sub

    ''' <summary>
    ''' Splits a line shaped like &lt;Tag&gt;text&lt;/Tag&gt;. The tag runs from position 2 up to
    ''' the first "&gt;", so the line must start with "&lt;" and have no leading spaces. The text is
    ''' everything between that "&gt;" and the last "&lt;/", right-trimmed. Example: for
    ''' "&lt;FarbKz&gt;3&lt;/FarbKz&gt;", "&gt;" at 8 gives Mid(…, 2, 6) = "FarbKz", and "&lt;/" at
    ''' 10 gives Mid(…, 9, 1) = "3". For "&lt;/Verwendung&gt;" the tag is "/Verwendung" and the text
    ''' is empty.
    ''' </summary>
    Public Sub STDK_HoleDaten(ByRef psZeile As String, ByRef psWas As String, _
       ByRef psItem As String)


        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

        Const csFunktion As String = "STDK_HoleDaten"
        Dim lFehlerzeile_alt As Integer
        lFehlerzeile_alt = csFehlerzeile
        csFehlerzeile = 6023150

        '***---

        psWas = ""
        ' Both outputs are cleared first, so a line without ">" returns two empty strings instead
        ' of the previous line's values.
        psItem = ""

        Dim index As Integer

        'aktuellen Kopftext auslesen
        index = InStr(psZeile, ">")
        If index = 0 Then
            ' This early exit must restore csFehlerzeile itself because it skips the restore at
            ' the end.
            csFehlerzeile = lFehlerzeile_alt
            Exit Sub
        End If

        psWas = Mid(psZeile, 2, index - 2)

        'aktuellen Item-Datensatz ermitteln
        Dim index2 As Integer = InStrRev(psZeile, "</")
        ' For a line that is only "</Tag>", the last "</" lies before the first ">", so this test
        ' keeps the text empty.
        If index2 > index Then
            psItem = RTrim(Mid(psZeile, index + 1, index2 - index - 1))
        End If

        '***---||

        csFehlerzeile = lFehlerzeile_alt

    End Sub


    '------------------------------------------------------------------------------
    Public Sub STDK_ListeAktiv(ByRef pyWas As Byte, _
      ByRef piPtrWas As Short, Optional ByRef pbProfilAusSuchliste As Boolean = False, _
      Optional ByRef pbZulaessig As Boolean = True, Optional ByRef piFehler As Short = 0)

        ' Reads a list block up to "/ListeAktiv". Inside each Sucheintrag block, zul, zulDicht and
        ' zulVergl lines mark SSKzultestWo entries as allowed. At "/Sucheintrag" every unmarked,
        ' unlocked entry is reported as not allowed. The profile passed to STDK_ListeAktiv_Hinzu
        ' is the caller's pyWas/piPtrWas. When pbProfilAusSuchliste is True it is instead the one
        ' named by the block's Suchwert line.
        Dim lWo As Short
        Dim lWas As Short
        Dim sKopftext As String
        Dim sZeile As String
        Dim sItem As String
        Dim iPtrWas As Short
        Dim yWas As Byte

        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

        Const csFunktion As String = "STDK_ListeAktiv"
        Dim lFehlerzeile_alt As Integer
        lFehlerzeile_alt = csFehlerzeile
        csFehlerzeile = 6023152


        '***---

        sKopftext = ""
        sZeile = ""
        sItem = ""

        'bei Profilanlage über Suchliste Vorinitialisierung von pbZulaessig auf True
        If pbProfilAusSuchliste Then pbZulaessig = True

        ' Zeilen_erh marks, per SSKzultestWo index, whether the current search entry allowed it.
        ' It starts with only index 0, so zul lines and "/Sucheintrag" must follow a "Sucheintrag"
        ' line that sizes it.
        Dim Zeilen_erh(0 To 0) As Boolean

        Do While Not EOF_C()
            'Zeile einlesen
            sZeile = Input_C()
            STDK_HoleDaten(sZeile, sKopftext, sItem)

            'MEP_Daten auslesen
            Select Case sKopftext

                Case "Sucheintrag"
                    ' ReDim without Preserve clears all marks to False, so each search entry
                    ' starts with nothing allowed.
                    ReDim Zeilen_erh(0 To SSKz.iZultestWo)

                Case "Suchwert"
                    ' Only the first table entry whose sPruef equals the text is used. If none
                    ' matches, yWas and iPtrWas keep the previous entry's values, or zero before
                    ' any match.
                    For lWas = 1 To SSKz.iZultestWas
                        If SSKzultestWas(lWas).sPruef = sItem Then
                            iPtrWas = SSKzultestWas(lWas).iPtrWas
                            yWas = SSKzultestWas(lWas).yWas
                            Exit For
                        End If
                    Next

                Case "zul"
                    ' The three zul variants differ only in the check class they accept: yWo below
                    ' 5 here, exactly 5 for zulDicht and exactly 6 for zulVergl. Only the first
                    ' matching entry is marked per line.
                    For lWo = 1 To SSKz.iZultestWo
                        If (SSKzultestWo(lWo).sPruef = sItem) And SSKzultestWo(lWo).yWo < 5 Then
                            Zeilen_erh(lWo) = True
                            Dim lPtrWo = SSKzultestWo(lWo).iPtrWo
                            If pbProfilAusSuchliste Then
                                STDK_ListeAktiv_Hinzu(True, yWas, iPtrWas, lWo)
                            Else
                                STDK_ListeAktiv_Hinzu(True, pyWas, piPtrWas, lWo)
                            End If
                            Exit For
                        End If
                    Next

                Case "zulDicht"
                    For lWo = 1 To SSKz.iZultestWo
                        If (SSKzultestWo(lWo).sPruef = sItem) And (SSKzultestWo(lWo).yWo = 5) Then
                            Zeilen_erh(lWo) = True
                            If pbProfilAusSuchliste Then
                                STDK_ListeAktiv_Hinzu(True, yWas, iPtrWas, lWo)
                            Else
                                STDK_ListeAktiv_Hinzu(True, pyWas, piPtrWas, lWo)
                            End If
                            Exit For
                        End If
                    Next

                Case "zulVergl"
                    For lWo = 1 To SSKz.iZultestWo
                        If (SSKzultestWo(lWo).sPruef = sItem) And (SSKzultestWo(lWo).yWo = 6) Then
                            Zeilen_erh(lWo) = True
                            If pbProfilAusSuchliste Then
                                STDK_ListeAktiv_Hinzu(True, yWas, iPtrWas, lWo)
                            Else
                                STDK_ListeAktiv_Hinzu(True, pyWas, piPtrWas, lWo)
                            End If
                            Exit For
                        End If
                    Next

                Case "/Sucheintrag"
                    For lWo = 1 To SSKz.iZultestWo
                        ' Entries with bSperren set are skipped, so they are reported neither as
                        ' allowed nor as not allowed.
                        If (Zeilen_erh(lWo) = False) And (SSKzultestWo(lWo).bSperren = False) Then
                            If pbProfilAusSuchliste Then
                                STDK_ListeAktiv_Hinzu(False, yWas, iPtrWas, lWo)
                            Else
                                STDK_ListeAktiv_Hinzu(False, pyWas, piPtrWas, lWo)
                            End If
                            ' When several entries are left unmarked, piFehler keeps the code of
                            ' the last one in table order: 5106 for yWo 6, 5105 for yWo 5, and
                            ' 5102 otherwise. Example: unmarked entries with yWo 5 and then 2
                            ' leave 5102.
                            If pbProfilAusSuchliste Then
                                If SSKzultestWo(lWo).yWo = 6 Then
                                    piFehler = 5106
                                ElseIf SSKzultestWo(lWo).yWo = 5 Then
                                    piFehler = 5105
                                Else
                                    piFehler = 5102
                                End If
                                ' pbZulaessig is reset to True at the start and set False here
                                ' only in search-list mode. Otherwise the caller's value passes
                                ' through unchanged.
                                pbZulaessig = False
                            End If
                        End If
                    Next

                ' End of input also ends the loop, leaving the outputs as they were set so far.
                Case "/ListeAktiv"
                    Exit Do

            End Select
        Loop

        '***---||

        csFehlerzeile = lFehlerzeile_alt


    End Sub

End Module

