' Builds a tag-delimited text block of search values for one service number and returns it, either
' in psKkiAsString or as the content of the file psDatei. STDK_Service_Input reads its inputs from
' three places: the parameters, the module's shared selection state (CSaftmerk, gtDaten67) and the
' shared count and record tables (SSKz, SSAz, BSz and their arrays). piGlobal is a set of bit
' flags, and each set bit adds one tag. piServiceNr picks the service-specific blocks.
' STDK_Service_Input_DichtNr collects seal formula numbers for the flag 64 block.
' STDK_Service_Input_Suchwerte appends the coating and finish sub-blocks into the same
' StringBuilder, so its output lands in place inside whatever list tag the caller has just opened.
Imports System.Runtime.InteropServices
Imports System.Text
Imports Telbetra.Construction.Beschlaege
Imports Telbetra.Construction.Erfassung
Imports Telbetra.Construction.Gateways
Imports Telbetra.Framework.Interop.Win32
Imports Telbetra.Framework.Interop.Win32.Winuser
Imports Telbetra.Framework.Ipc
Imports Telbetra.Framework.Localization.Services

Partial Public Module erf110n
#Region "Constants"
#End Region

#Region "STDK_Service_Input()"

    ''' <summary><c>STDK_Service_Input()</c>, wird verwendet, um mögliche Suchdaten zu einer gegebenen Service-Nr.
    ''' zu ermitteln. Zurückgegeben wird das Ergebnis im übergebenen Parameter <paramref name="psKkiAsString"></paramref>
    ''' oder in der Datei <paramref name="psDatei"></paramref></summary>
    '''<param name="piServiceNr">ServiceNr, zu der Suchdaten angefordert werden sollen</param>
    '''<param name="piGlobal">Globalflag der ServiceNr, welches Auskunft über mögliche Suchdaten der Service gibt</param>
    Public Sub STDK_Service_Input(ByRef piServiceNr As Short, ByRef piGlobal As Integer, ByRef psVerbundBesTyp As String, ByRef psLage As String, ByRef psProfArt As String, ByRef piKenn As Short, ByRef piAnzPara As Short, ByRef psPara() As String, ByRef psDatei As String, ByRef psKkiAsString As String)
        ' Flag bit for a frame system taken from the caller: psPara(1) is written as Rahmensystem.
        ' Bit 256 writes the Rahmensystem tag from CSaftmerk.bldkunst instead, and if both bits
        ' are set the tag appears twice.
        Const KI_GLO_RAHMENSYSTEM_EIGEN As Integer = &H4000

        Dim iBldAnz As Short
        ' The shared csFehlerzeile marker is saved here, overwritten with this routine's own
        ' value, and restored at the end; the helper subs below follow the same pattern.
        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6023182

        Dim iUfListIdx As Integer

        Dim iBldIdx As Short
        Dim iBldIdx_E As Short
        Dim iFldIdx As Short
        Dim iFBldIdx As Short
        Dim iAnzPara As Short

        Dim bBesInListe As Boolean

        Dim sHersteller As String = String.Empty
        Dim sBesArt As String = String.Empty
        Dim sFSys As String = String.Empty
        Dim sKenn As String = String.Empty

        Dim iErrnr As Short
        Dim oFSStream As System.IO.StreamWriter
        Dim sBuf As New System.Text.StringBuilder(1024)

        ' iAnzPara is a local working count. It drops by one when the last parameter is used as
        ' the profile variant, and only the service 10 branch reads it; all other parameter loops
        ' run to piAnzPara.
        iAnzPara = piAnzPara

        'Protokollierung
        sBuf.Append("<ServiceNr>")
        sBuf.Append(piServiceNr)
        sBuf.AppendLine("</ServiceNr>")
        ' The language tag is written only for the listed service numbers; for any other number,
        ' gtDaten67.sSprache2 is not sent.
        Select Case piServiceNr
            Case 2, 3, 4, 5, 10,
                 11, 17, 39, 42, 49
                'Sprache auch hier übergeben
                sBuf.Append("<Sprache>")
                sBuf.Append(gtDaten67.sSprache2)
                sBuf.AppendLine("</Sprache>")
        End Select

        ' Profilgruppe goes out for every service except 50 and 56.
        If piServiceNr <> 50 And piServiceNr <> 56 Then
            sBuf.Append("<Profilgruppe>")
            sBuf.Append(CSaftmerk.sProfGrpK)
            sBuf.AppendLine("</Profilgruppe>")
        End If

        If piServiceNr = 104 Or piServiceNr = 36 Then
            sBuf.Append("<RollHersteller>")
            sBuf.Append(CSaftmerk.sHerstellerRollladen)
            sBuf.AppendLine("</RollHersteller>")
        End If

        ' Bit 4096 sends psVerbundBesTyp as Hersteller. When that bit is clear, the same value
        ' goes out later as Verbund, but only if it is non-empty, so it appears at most once.
        If (piGlobal And 4096) > 0 Then
            sBuf.Append("<Hersteller>")
            sBuf.Append(psVerbundBesTyp)
            sBuf.AppendLine("</Hersteller>")
        End If

        If (piGlobal And 1) > 0 Then
            sBuf.Append("<Dichtungssystem>")
            sBuf.Append(CSaftmerk.sDichtSys)
            sBuf.AppendLine("</Dichtungssystem>")
        End If

        If (piGlobal And 2) > 0 Then
            sBuf.Append("<Serie>")
            sBuf.Append(CSaftmerk.sSerie.TrimEnd())
            sBuf.AppendLine("</Serie>")
        End If

        If (piGlobal And 256) > 0 Then
            sBuf.Append("<Rahmensystem>")
            sBuf.Append(CSaftmerk.bldkunst)
            sBuf.AppendLine("</Rahmensystem>")
        End If

        ' KI_GLO_RAHMENSYSTEM_EIGEN reads psPara(1), so psPara must have at least index 1 whenever
        ' this bit is set.
        If (piGlobal And KI_GLO_RAHMENSYSTEM_EIGEN) > 0 Then
            sBuf.Append("<Rahmensystem>")
            sBuf.Append(psPara(1))
            sBuf.AppendLine("</Rahmensystem>")
        End If

        If (piGlobal And 4) > 0 Then
            sBuf.Append("<Beschlagsgruppe>")
            sBuf.Append(CSaftmerk.beschlag.Value.TrimEnd())
            sBuf.AppendLine("</Beschlagsgruppe>")
        End If

        If (piGlobal And 8) > 0 Then
            sBuf.Append("<VerglVariante>")
            sBuf.Append(CSaftmerk.sVglVar)
            sBuf.AppendLine("</VerglVariante>")
        End If

        ' The profile variant is always the last caller parameter. Example: with piAnzPara = 3,
        ' psPara(3) is written, as Systemvariante for services 2 and 3 and as Profilvariante
        ' otherwise, and iAnzPara becomes 2.
        If (piGlobal And kiGloProfilVariante) > 0 AndAlso piAnzPara > 0 Then
            If piServiceNr = 2 Or piServiceNr = 3 Then
                sBuf.Append("<Systemvariante>")
                sBuf.Append(psPara(piAnzPara))
                sBuf.AppendLine("</Systemvariante>")
            Else
                sBuf.Append("<Profilvariante>")
                sBuf.Append(psPara(piAnzPara))
                sBuf.AppendLine("</Profilvariante>")
            End If
            iAnzPara -= 1S
        End If

        ' Writes one Eigenschaft entry for each property record 1 to SSAz.iEigen; a count of 0
        ' yields an empty EigenschaftenListe.
        If (piGlobal And kiGloEigenschaften) > 0 Then
            sBuf.AppendLine("<EigenschaftenListe>")
            For iLauf As Short = 1 To SSAz.iEigen
                sBuf.AppendLine("<Eigenschaft>")
                sBuf.Append("<Kbez>")
                sBuf.Append(SSAeigen(iLauf).sKey)
                sBuf.AppendLine("</Kbez>")
                sBuf.Append("<Bez>")
                sBuf.Append(SSAeigen(iLauf).sBez)
                sBuf.AppendLine("</Bez>")
                sBuf.AppendLine("</Eigenschaft>")
            Next iLauf
            sBuf.AppendLine("</EigenschaftenListe>")
        End If

        ' The Verstaerkungs variant is suppressed for alu PLUS material even when bit 16 is set.
        If (piGlobal And 16) > 0 Then
            If Not CSaftmerk.material.IsAluPlus Then
                sBuf.Append("<VerstVariante>")
                sBuf.Append(CSaftmerk.sVstVar)
                sBuf.AppendLine("</VerstVariante>")
            End If
        End If

        If (piGlobal And 64) > 0 Then
            Dim laDichtNr(1) As Byte

            ' The helper re-dimensions laDichtNr through ByRef to hold exactly iBldAnz distinct
            ' numbers starting at index 1, so the initial size of 1 here does not matter.
            Call STDK_Service_Input_DichtNr(iBldAnz, laDichtNr)

            For iBldIdx = 1 To iBldAnz
                sBuf.Append("<DichtungsformelNr>")
                sBuf.Append(laDichtNr(iBldIdx))
                sBuf.AppendLine("</DichtungsformelNr>")
            Next iBldIdx
        End If

        If (piGlobal And 128) > 0 Then
            sBuf.AppendLine("<Rastertabelle>1</Rastertabelle>")
        End If

        If (piGlobal And 512) > 0 Then
            sBuf.AppendLine("<Aktiv>1</Aktiv>")
        End If

        ' piKenn values 1 to 11 map to fixed usage codes; any other value leaves sKenn empty, and
        ' an empty Verwendung tag is still written.
        If (piGlobal And 1024) > 0 Then
            Select Case piKenn
                Case 1
                    sKenn = "Aufd"
                Case 2
                    sKenn = "Bld"
                Case 3
                    sKenn = "BldEinl"
                Case 4
                    sKenn = "FibEinl"
                Case 5
                    sKenn = "Flg1"
                Case 6
                    sKenn = "Flg2"
                Case 7
                    sKenn = "FlgEinl"
                Case 8
                    sKenn = "Kopp"
                Case 9
                    sKenn = "PfRi"
                Case 10
                    sKenn = "Spr"
                Case 11
                    sKenn = "Stulp"
            End Select
            sBuf.Append("<Verwendung>")
            sBuf.Append(sKenn)
            sBuf.AppendLine("</Verwendung>")
        End If

        If (piGlobal And 2048) > 0 Then
            sBuf.Append("<Lage>")
            sBuf.Append(psLage)
            sBuf.AppendLine("</Lage>")
        End If

        If (piGlobal And &H20S) > 0 Then
            sBuf.Append("<ProfilArt>")
            sBuf.Append(psProfArt)
            sBuf.AppendLine("</ProfilArt>")
        End If

        If (piGlobal And 4096) = 0 Then
            If Len(psVerbundBesTyp) > 0 Then
                sBuf.Append("<Verbund>")
                sBuf.Append(psVerbundBesTyp)
                sBuf.AppendLine("</Verbund>")
            End If
        End If

        ' These alu PLUS blocks are added on top of the service-specific branch below, not instead
        ' of it.
        If CSaftmerk.material.IsAluPlus Then
            'alu PLUS Spezialsuche
            'Profilsuche zu ProfileigenschaftenID
            If piServiceNr = 9 Then
                sBuf.AppendLine("<SuchwerteListe>")
                For iBldIdx = 1 To SSKz.iHpVar
                    ' Only variant records with a negative iVarNr are listed; each one is paired
                    ' with the short name of its main profile through iPtrHP.
                    If SSKhpv(iBldIdx).iVarNr < 0 Then
                        sBuf.AppendLine("<Suchwerte>")
                        sBuf.Append("<Profil>")
                        sBuf.Append(SSKhp(SSKhpv(iBldIdx).iPtrHP).sKbez)
                        sBuf.AppendLine("</Profil>")
                        sBuf.Append("<Profilvariante>")
                        sBuf.Append(SSKhpv(iBldIdx).sKbez)
                        sBuf.AppendLine("</Profilvariante>")
                        sBuf.AppendLine("</Suchwerte>")
                    End If
                Next
                sBuf.AppendLine("</SuchwerteListe>")
            End If
            'Alu-Profile zu Beschlagsgruppe suchen
            If piServiceNr = 49 Then
                sBuf.AppendLine("<Suchliste>")
                ' Lists the short name of each connector profile reached through
                ' BSvbZumSet(i).iStdPtr, for entries 1 to BSz.iVbZumSet.
                For iBldIdx = 1 To BSz.iVbZumSet
                    sBuf.Append("<Suchwert>")
                    sBuf.Append(SSAverbprof(BSvbZumSet(iBldIdx).iStdPtr).sKbez)
                    sBuf.AppendLine("</Suchwert>")
                Next
                sBuf.AppendLine("</Suchliste>")
            End If
        End If
        ' Only one branch of this chain runs. The checks go in order: 43, then 17, then 45, then
        ' 40 with the finisher flag, then 10 with the finisher flag and at least one remaining
        ' parameter; every other case falls to the generic Suchwert loop.
        If piServiceNr = 43 Then
            'Verbinder über Technik oder Öffnungsart suchen
            'psPara(1), hier sind Technik-1 oder Öffnungsart-2 als Suchwerte drin
            sBuf.Append("<VerbinderKz>")
            ' The closing tag is built from two Append calls but ends up identical to a single
            ' closing tag.
            sBuf.Append(psPara(1))
            sBuf.Append("</VerbinderKz")
            sBuf.AppendLine(">")
        ElseIf piServiceNr = 17 Then
            'Aussenbeschichter setzen
            If (piGlobal And kiGloAusfNrBeschichter) > 0 Then
                ' The helper is called with index 0, so it reads SSAausf(0), and psPara(1) is
                ' written only as its AusfNr.
                sBuf.AppendLine("<SuchwerteListe>")
                'Aufruf NOCHMALS Sub-Task, um Beschichter und Ausfführung zu ermitteln
                Call STDK_Service_Input_Suchwerte(piServiceNr, psPara(1), 0, sBuf)
                sBuf.AppendLine("</SuchwerteListe>")
            Else
                'alte Version, für IGS Pflege
                For iBldIdx = 1 To piAnzPara
                    ' Parameters map by position: 1 is AusfNr, 2 is PaletteInnen and 3 is
                    ' PaletteAussen; positions above 3 are skipped silently.
                    Select Case iBldIdx
                        Case 1
                            sBuf.Append("<AusfNr>")
                            sBuf.Append(psPara(iBldIdx))
                            sBuf.Append("</AusfNr")
                            sBuf.AppendLine(">")
                        Case 2
                            sBuf.Append("<PaletteInnen>")
                            sBuf.Append(psPara(iBldIdx))
                            sBuf.Append("</PaletteInnen")
                            sBuf.AppendLine(">")
                        Case 3
                            sBuf.Append("<PaletteAussen>")
                            sBuf.Append(psPara(iBldIdx))
                            sBuf.Append("</PaletteAussen")
                            sBuf.AppendLine(">")
                    End Select
                Next iBldIdx
            End If
        ElseIf piServiceNr = 45 Then
            'Pdz1 und Pdz 2 Daten:
            'Kurzbezcode, Breite und Oberflaechendefinition
            For iBldIdx = 1 To piAnzPara
                ' Positions 1 to 4 become numbered Suchwert tags, and 5 to 10 carry the two Pdz
                ' rows (short name, width, flag); anything past 10 produces nothing. The
                ' SuchwerteListe for service 45 is added after this chain.
                Select Case iBldIdx
                    Case 1 To 4 'Suchwerte
                        sBuf.Append("<Suchwert")
                        sBuf.Append(iBldIdx)
                        sBuf.Append(">")
                        sBuf.Append(psPara(iBldIdx))
                        sBuf.Append("</Suchwert")
                        sBuf.Append(iBldIdx)
                        sBuf.AppendLine(">")
                    Case 5 '=>Paedazeile 1-Kurzbez.
                        sBuf.Append("<Pdz1Kurzbez>")
                        sBuf.Append(psPara(iBldIdx))
                        sBuf.Append("</Pdz1Kurzbez")
                        sBuf.AppendLine(">")
                    Case 6 'PadaBreite 1
                        sBuf.Append("<Pdz1Breite>")
                        sBuf.Append(psPara(iBldIdx))
                        sBuf.Append("</Pdz1Breite")
                        sBuf.AppendLine(">")
                    Case 7 'Pdz1 ist.in soll (d.h.Flag)
                        sBuf.Append("<Pdz1Flag>")
                        sBuf.Append(psPara(iBldIdx))
                        sBuf.Append("</Pdz1Flag")
                        sBuf.AppendLine(">")
                    Case 8 '=>Paedazeile 2-Kurzbez.
                        sBuf.Append("<Pdz2Kurzbez>")
                        sBuf.Append(psPara(iBldIdx))
                        sBuf.Append("</Pdz2Kurzbez")
                        sBuf.AppendLine(">")
                    Case 9 'PadaBreite 2
                        sBuf.Append("<Pdz2Breite>")
                        sBuf.Append(psPara(iBldIdx))
                        sBuf.Append("</Pdz2Breite")
                        sBuf.AppendLine(">")
                    Case 10 'Pdz2 ist.in soll (d.h.Flag)
                        sBuf.Append("<Pdz2Flag>")
                        sBuf.Append(psPara(iBldIdx))
                        sBuf.Append("</Pdz2Flag")
                        sBuf.AppendLine(">")
                End Select
            Next iBldIdx
        ElseIf (piGlobal And kiGloAusfNrBeschichter) > 0 And piServiceNr = 40 Then
            'Beschichter, Ausführung und Palette bekommen
            sBuf.AppendLine("<SuchwerteListe>")
            ' Service 40 passes an empty finish number; the helper leaves out both AusfNr and
            ' AusfVariante for this service anyway.
            Call STDK_Service_Input_Suchwerte(piServiceNr, "", 0, sBuf)
            sBuf.AppendLine("</SuchwerteListe>")
        ElseIf (piGlobal And kiGloAusfNrBeschichter) > 0 And iAnzPara > 0 And piServiceNr = 10 Then
            'Folien: Beschichter, Ausführung und Palette bekommen
            sBuf.AppendLine("<SuchwerteListe>")
            ' Each parameter gets its own Suchwerte block, built from SSAausf at the same index.
            ' Example: iAnzPara = 2 reads SSAausf(1) with psPara(1) and then SSAausf(2) with
            ' psPara(2).
            For iBldIdx = 1 To iAnzPara
                Call STDK_Service_Input_Suchwerte(piServiceNr, psPara(iBldIdx), iBldIdx, sBuf)
            Next
            sBuf.AppendLine("</SuchwerteListe>")
        Else
            'Sonderbehandlung Suche nach Rahmensystem und Flügelsystem, es nun nach Herstellername gesucht (sPara(1)="HERST")
            For iBldIdx = 1 To piAnzPara
                ' Bit 8192 takes priority over service 111, so each parameter goes out as
                ' Suchhersteller, whatever the service number is.
                If (piGlobal And 8192) > 0 Then
                    sBuf.Append("<Suchhersteller")
                    sBuf.Append(">")
                    sBuf.Append(psPara(iBldIdx))
                    sBuf.Append("</Suchhersteller")
                    sBuf.AppendLine(">")
                ElseIf piServiceNr = 111 Then
                    'Suchgruppe (Verbund) auf dicht Kennung nun mit Wildcards, eine CustomResolve wird durchgeführt.
                    sBuf.Append("<Suchwert>")
                    sBuf.Append(psPara(iBldIdx))
                    sBuf.AppendLine("</Suchwert>")
                Else
                    ' Default form: the tag name carries the position number, so psPara(2) is
                    ' written between Suchwert2 tags.
                    sBuf.Append("<Suchwert")
                    sBuf.Append(iBldIdx)
                    sBuf.Append(">")
                    sBuf.Append(psPara(iBldIdx))
                    sBuf.Append("</Suchwert")
                    sBuf.Append(iBldIdx)
                    sBuf.AppendLine(">")
                End If
            Next iBldIdx
        End If
        ' Service 45 also lists the rows of the current upper list, SSAz.iUfListe, after its Pdz
        ' data.
        If piServiceNr = 45 Then
            sBuf.AppendLine("<SuchwerteListe>")
            ' The rows are a contiguous range starting at lStart. Example: lStart = 7 and iAnz = 3
            ' visit rows 7, 8 and 9; iAnz = 0 visits none.
            For iUfListIdx = SSAlisteUf(SSAz.iUfListe).lStart To SSAlisteUf(SSAz.iUfListe).lStart + SSAlisteUf(SSAz.iUfListe).iAnz - 1
                sBuf.AppendLine("<Suchwerte>")
                sFSys = SSAzeileUf(iUfListIdx).iWas.ToString()
                sBuf.Append("<ProfilArt>")
                sBuf.Append(sFSys)
                sBuf.AppendLine("</ProfilArt>")
                ' The profile value depends on the row. If iWas = 10, the pointer itself is
                ' written as a number. A pointer above 5000 is offset into SSKevsys, so 5003 reads
                ' SSKevsys(3). Any other pointer indexes SSKhpv directly.
                If SSAzeileUf(iUfListIdx).iWas = 10 Then
                    sFSys = SSAzeileUf(iUfListIdx).iStdPtr.ToString()
                ElseIf SSAzeileUf(iUfListIdx).iStdPtr > 5000 Then
                    sFSys = SSKevsys(SSAzeileUf(iUfListIdx).iStdPtr - 5000).sKbez
                Else
                    sFSys = SSKhpv(SSAzeileUf(iUfListIdx).iStdPtr).sKbez
                End If
                sBuf.Append("<Profilwert>")
                sBuf.Append(sFSys)
                sBuf.AppendLine("</Profilwert>")
                ' The build-up number is written only for plastics material.
                If CSaftmerk.material.IsPlastics Then
                    sFSys = SSAzeileUf(iUfListIdx).iAufbauNr.ToString()
                    sBuf.Append("<Vstaufbau>")
                    sBuf.Append(sFSys)
                    sBuf.AppendLine("</Vstaufbau>")
                End If
                sBuf.AppendLine("</Suchwerte>")
            Next
            sBuf.AppendLine("</SuchwerteListe>")
        End If
        ' This and the following blocks do not depend on piServiceNr or piGlobal: they appear
        ' whenever their shared counts are non-zero. Entries flagged bSperren are skipped.
        If SSKz.iZultestWas > 0 Then
            sBuf.AppendLine("<Suchliste>")
            For iBldIdx = 1 To SSKz.iZultestWas
                If Not SSKzultestWas(iBldIdx).bSperren Then
                    sBuf.Append("<Suchwert>")
                    sBuf.Append(SSKzultestWas(iBldIdx).sPruef)
                    sBuf.AppendLine("</Suchwert>")
                End If
            Next
            sBuf.AppendLine("</Suchliste>")
        End If
        If SSKz.iZultestWo > 0 Then
            sBuf.AppendLine("<PruefListeAktiv>")
            Dim sTag As String = String.Empty
            For iBldIdx = 1 To SSKz.iZultestWo
                If Not SSKzultestWo(iBldIdx).bSperren Then
                    ' yWo picks the tag name, from Rahmensystem for 1 to VerglVariante for 6, and
                    ' the entry's sPruef value is written between the opening and closing forms of
                    ' that name.
                    Select Case SSKzultestWo(iBldIdx).yWo
                        Case 1
                            sTag = "Rahmensystem"
                        Case 2
                            sTag = "Fluegelsystem"
                        Case 3
                            sTag = "Koppsystem"
                        Case 4
                            sTag = "SprVariante"
                        Case 5
                            sTag = "Dichtsystem"
                        Case 6
                            sTag = "VerglVariante"
                    End Select
                    sBuf.Append("<")
                    sBuf.Append(sTag)
                    sBuf.Append(">")
                    sBuf.Append(SSKzultestWo(iBldIdx).sPruef)
                    sBuf.Append("</")
                    sBuf.Append(sTag)
                    sBuf.AppendLine(">")
                End If
            Next
            sBuf.AppendLine("</PruefListeAktiv>")
        End If
        ' Only the first record of SSKaktausfprof is used, even if the count is greater than 1.
        If SSKz.iAktAusfProf > 0 Then
            sBuf.AppendLine("<Suchblock>")
            sBuf.Append("<Profil>")
            sBuf.Append(SSKaktausfprof(1).sProfil)
            sBuf.AppendLine("</Profil>")
            If (piGlobal And kiGloProfilVariante) > 0 Then
                sBuf.Append("<Profilvariante>")
                sBuf.Append(SSKaktausfprof(1).sProfilVariante)
                sBuf.AppendLine("</Profilvariante>")
            End If
            sBuf.Append("<ProfilArt>")
            sBuf.Append(SSKaktausfprof(1).sProfArt)
            sBuf.AppendLine("</ProfilArt>")
            sBuf.Append("<FarbKz>")
            sBuf.Append(SSKaktausfprof(1).yFarbKz)
            sBuf.AppendLine("</FarbKz>")
            ' With the finisher flag set, the finish number is formatted with Str and LTrim, which
            ' removes the leading sign space, and passed to the helper with index 0. Without the
            ' flag it is written directly as AusfNr.
            If (piGlobal And kiGloAusfNrBeschichter) > 0 Then
                sBuf.AppendLine("<SuchwerteListe>")
                'Aufruf NOCHMALS Sub-Task, um Beschichter und Ausfführung zu ermitteln
                Call STDK_Service_Input_Suchwerte(piServiceNr, LTrim(Str(SSKaktausfprof(1).iAusfNr)), 0, sBuf)
                sBuf.AppendLine("</SuchwerteListe>")
            Else
                sBuf.Append("<AusfNr>")
                sBuf.Append(SSKaktausfprof(1).iAusfNr)
                sBuf.AppendLine("</AusfNr>")
                If piServiceNr = 18 Then
                    If Not CSaftmerk.material.IsAluPlus Then
                        sBuf.Append("<Dichtvar>")
                        sBuf.Append(SSKaktausfprof(1).iDichtVarNr)
                        sBuf.AppendLine("</Dichtvar>")

                        sBuf.Append("<PaletteA>")
                        sBuf.Append(SSKaktausfprof(1).sPaletteA)
                        sBuf.AppendLine("</PaletteA>")

                        sBuf.Append("<PaletteI>")
                        sBuf.Append(SSKaktausfprof(1).sPaletteI)
                        sBuf.AppendLine("</PaletteI>")

                        sBuf.Append("<StangenLg>")
                        ' CStr formats with the current culture, so the comma is replaced to give
                        ' a point decimal. Example: a length that formats as 6,5 is written as
                        ' 6.5; the price below is handled the same way.
                        sKenn = CStr(SSKaktausfprof(1).eStangenLg)
                        sKenn = Replace(sKenn, ",", ".", , , CompareMethod.Binary)
                        sBuf.Append(sKenn)
                        sBuf.AppendLine("</StangenLg>")

                        sBuf.Append("<BestellNr>")
                        ' The BestellNr tag is filled from the profile variant field of the same
                        ' record.
                        sBuf.Append(SSKaktausfprof(1).sProfilVariante)
                        sBuf.AppendLine("</BestellNr>")

                        sBuf.Append("<Merkmale>")
                        sBuf.Append(SSKaktausfprof(1).iFarbMerkmale)
                        sBuf.AppendLine("</Merkmale>")
                        sBuf.Append("<Einheit>")
                        sBuf.Append(SSKaktausfprof(1).yEinheit)
                        sBuf.AppendLine("</Einheit>")
                        sBuf.Append("<PreisBer>")
                        sBuf.Append(SSKaktausfprof(1).iPreisberechnung)
                        sBuf.AppendLine("</PreisBer>")
                        sBuf.Append("<PreisIN>")
                        sKenn = CStr(SSKaktausfprof(1).ePreis)
                        sKenn = Replace(sKenn, ",", ".", , , CompareMethod.Binary)
                        sBuf.Append(sKenn)
                        sBuf.AppendLine("</PreisIN>")
                        sBuf.Append("<PreisGRP>")
                        sBuf.Append(SSKaktausfprof(1).sPreisGrp)
                        sBuf.AppendLine("</PreisGRP>")
                    End If
                End If
            End If
            sBuf.AppendLine("</Suchblock>")
        End If
        ' Writes one block for each active seal variant 1 to SSKz.iAktDiVar. The profile short
        ' name is reached through gtDichtEA(i).iStdPtr into SSKdi.
        If piServiceNr = 23 And SSKz.iAktDiVar > 0 Then
            For iBldIdx = 1 To SSKz.iAktDiVar
                sBuf.AppendLine("<Suchblock>")
                sBuf.Append("<Profil>")
                sBuf.Append(SSKdi(gtDichtEA(iBldIdx).iStdPtr).sKbez)
                sBuf.AppendLine("</Profil>")
                sBuf.Append("<AusfNr>")
                sBuf.Append(gtDichtEA(iBldIdx).iAusfNr)
                sBuf.AppendLine("</AusfNr>")
                sBuf.AppendLine("</Suchblock>")
            Next
        End If
        ' Groups the updated field entries first by frame system, using the short name of the
        ' entry's first fsys, and then by fitting maker, listing the fitting types under each
        ' maker.
        If piServiceNr = 20 Then
            sBuf.AppendLine("<Blockliste>")
            ' Marks entries already written as part of an earlier group, so that the outer loop
            ' and later scans skip them. Indexing starts at 1, and the array is one slot longer
            ' than BSz.feldupd.
            Dim bFldIdx(BSz.feldupd + 1) As Boolean
            iBldIdx_E = 0
            ' Holds the fitting types already written; a later entry's type is written only if it
            ' does not match any entry 1 to iBldIdx_E.
            Dim lHersLeer(1) As String
            For iFldIdx = 1 To BSz.feldupd
                ' The BSfeldueb.Length check keeps the index inside BSfeldueb, and a bptr of 0
                ' means the entry has no fitting record to list.
                If Not bFldIdx(iFldIdx) And BSfeldupd(iFldIdx).bptr > 0 And BSfeldueb.Length > iFldIdx Then
                    sFSys = SSKfsysa(BSfeldueb(iFldIdx).fsys(1)).sKbez
                    sBuf.AppendLine("<BlockFlg>")
                    sBuf.Append("<FlgSys>")
                    sBuf.Append(sFSys)
                    sBuf.AppendLine("</FlgSys>")
                    iBldIdx = iFldIdx
                    ' Each pass writes one maker block for this frame system, starting with the
                    ' entry at iBldIdx. That entry's type is written without a duplicate check.
                    Do
                        sHersteller = Trim(BSbeschlag(BSfeldupd(iBldIdx).bptr).sBesTyp)
                        sBuf.AppendLine("<BlockHerst>")
                        sBuf.Append("<Herst>")
                        sBuf.Append(sHersteller)
                        sBuf.AppendLine("</Herst>")
                        sBesArt = Trim(BSbeschlag(BSfeldupd(iBldIdx).bptr).kbez.ToString())
                        sBuf.Append("<BesArt>")
                        sBuf.Append(sBesArt)
                        sBuf.AppendLine("</BesArt>")
                        iBldIdx_E += 1S
                        ReDim Preserve lHersLeer(iBldIdx_E)
                        Utility.Initialize(lHersLeer, String.Empty)
                        lHersLeer(iBldIdx_E) = sBesArt
                        ' Marks every later unmarked entry with the same frame system and the same
                        ' maker, and writes its type if it is not already listed.
                        For iFBldIdx = (iFldIdx + 1S) To BSz.feldupd
                            If (Not bFldIdx(iFBldIdx) And BSfeldupd(iFBldIdx).bptr > 0 And BSfeldueb.Length > iFBldIdx) _
                                AndAlso (sFSys = SSKfsysa(BSfeldueb(iFBldIdx).fsys(1)).sKbez _
                                And sHersteller = Trim(BSbeschlag(BSfeldupd(iFBldIdx).bptr).sBesTyp)) Then
                                bFldIdx(iFBldIdx) = True
                                sBesArt = Trim(BSbeschlag(BSfeldupd(iFBldIdx).bptr).kbez.ToString())
                                bBesInListe = True
                                For iErrnr = 1 To iBldIdx_E
                                    If lHersLeer(iErrnr) = sBesArt Then
                                        bBesInListe = False
                                        Exit For
                                    End If
                                Next iErrnr
                                If bBesInListe Then
                                    sBuf.Append("<BesArt>")
                                    sBuf.Append(sBesArt)
                                    sBuf.AppendLine("</BesArt>")
                                    iBldIdx_E += 1S
                                    ReDim Preserve lHersLeer(iBldIdx_E)
                                    Utility.Initialize(lHersLeer, String.Empty)
                                    lHersLeer(iBldIdx_E) = sBesArt
                                End If
                            End If
                        Next iFBldIdx
                        sBuf.AppendLine("</BlockHerst>")
                        ' Looks for the next unmarked later entry of the same frame system. The
                        ' scan above has just marked all entries of the current maker, so any hit
                        ' belongs to a different maker. The loop ends when iBldIdx stays 0.
                        iBldIdx = 0
                        For iFBldIdx = (iFldIdx + 1S) To BSz.feldupd
                            If (Not bFldIdx(iFBldIdx) And BSfeldupd(iFBldIdx).bptr > 0 And BSfeldueb.Length > iFBldIdx) _
                                AndAlso sFSys = SSKfsysa(BSfeldueb(iFBldIdx).fsys(1)).sKbez Then
                                iBldIdx = iFBldIdx
                                Exit For
                            End If
                        Next iFBldIdx
                    Loop While iBldIdx <> 0

                    sBuf.AppendLine("</BlockFlg>")
                End If
            Next iFldIdx
            sBuf.AppendLine("</Blockliste>")
        End If

        oFSStream = Nothing

        Try
            'Datenausgabe
            If String.IsNullOrEmpty(psDatei) Then
                ' With no file name, the text is returned in psKkiAsString. With a file name,
                ' psKkiAsString is left as it was.
                psKkiAsString = sBuf.ToString()
            Else
                ' Any existing file is removed, and the text is written in full with
                ' Defaults.Encoding, replacing the old content.
                If System.IO.File.Exists(psDatei) Then System.IO.File.Delete(psDatei)
                oFSStream = New System.IO.StreamWriter(psDatei, False, Defaults.Encoding)
                oFSStream.Write(sBuf.ToString())
                oFSStream.Flush()
            End If
        Finally
            ' The writer is closed in Finally, so the file handle is released even if writing
            ' throws.
            If oFSStream IsNot Nothing Then
                oFSStream.Close()
            End If
        End Try

        csFehlerzeile = iFehlerzeileAlt
    End Sub

    'Ermittelt die Dichtungsformelnummern des aktuellen Dichtungssystems
    Public Sub STDK_Service_Input_DichtNr(ByRef piAnz As Short, ByRef pyDichtNr() As Byte)
        ' Collects the distinct, non-zero seal formula numbers of the first seal system record,
        ' walking its 8 by 2 yFormelNr table row by row. It returns them at indexes 1 to piAnz of
        ' pyDichtNr. Example: the values 3, 0, 5, 3 give pyDichtNr(1) = 3, pyDichtNr(2) = 5 and
        ' piAnz = 2.
        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6023183

        Dim iFormelIdx As Short
        Dim iWertIdx As Short
        Dim bInListe As Boolean

        ' The count is reset on entry; if no value is above 0, piAnz stays 0 and pyDichtNr is not
        ' re-dimensioned.
        piAnz = 0
        For iFormelIdx = 1 To 8
            For iWertIdx = 1 To 2
                If SSKdichtsys(1).yFormelNr(iFormelIdx, iWertIdx) > 0 Then
                    'Wert Temporär wegspeichern, nur wenn noch nicht in der Liste vorhanden
                    bInListe = True
                    ' Compares the value against the numbers already collected, so a repeated
                    ' value is kept only once, at its first position.
                    For iLauf As Short = 1 To piAnz
                        If pyDichtNr(iLauf) = SSKdichtsys(1).yFormelNr(iFormelIdx, iWertIdx) Then
                            bInListe = False
                            Exit For
                        End If
                    Next
                    If bInListe Then
                        piAnz += 1S
                        ' Grows the caller's array by one slot while keeping the earlier values;
                        ' index 0 is never filled.
                        ReDim Preserve pyDichtNr(piAnz)
                        pyDichtNr(piAnz) = SSKdichtsys(1).yFormelNr(iFormelIdx, iWertIdx)
                    End If
                End If
            Next iWertIdx
        Next iFormelIdx

        csFehlerzeile = iFehlerzeileAlt
    End Sub

    ' Sucht die Suchwerte (Aussenbeschichter, Innenbeschichter, Aussenausführung, Innenausführung)
    Public Sub STDK_Service_Input_Suchwerte(ByVal piServiceNr As Short, ByVal psAusfNr As String, ByVal piIdx As Short, ByRef serviceInput As StringBuilder)
        ' piIdx gibt an, ob alle Suchwerte, oder nur einer zurück gegben werden soll.
        ' 0 = Sucharwete die mit Farbe zu tun haben, bei adjacentSearches werden alle
        '       mit Farbe zu tun habenden Sucharwerten zurück gegeben
        ' <> 0 ist ein Index bei adjacentSearches
        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        ' Appends one Suchwerte block, with outer and inner finish details, for the finish record
        ' SSAausf(piIdx). Element 0 of the per-side arrays holds the outer values and element 1
        ' the inner values.
        csFehlerzeile = 6023184

        serviceInput.AppendLine("<Suchwerte>")
        'Ausfnummer
        If piServiceNr <> 40 Then
            ' Service 40 leaves out both the finish number here and the AusfVariante tags below.
            serviceInput.Append("<AusfNr>")
            serviceInput.Append(psAusfNr)
            serviceInput.AppendLine("</AusfNr>")
        End If

        ' Bit 1 of iLage selects the outer side and bit 2 the inner side. A value of 3 writes both
        ' blocks, and 0 leaves an empty Suchwerte element.
        If (SSAausf(piIdx).iLage And 1) > 0 Then
            'Aussenausführung
            serviceInput.AppendLine("<Aussen>")
            'Beschichtungsart
            serviceInput.Append("<Beschichtungsart>")
            serviceInput.Append(SSAausf(piIdx).iBeschichtArt)
            serviceInput.AppendLine("</Beschichtungsart>")
            'Beschichter
            serviceInput.Append("<Beschichter>")
            ' Beschichtungsart is a single value shared by both sides, whereas the coater, variant
            ' and palette are read per side.
            serviceInput.Append(SSAausf(piIdx).sBeschichter(0))
            serviceInput.AppendLine("</Beschichter>")

            If piServiceNr <> 40 Then
                'Ausführungsnummer
                serviceInput.Append("<AusfVariante>")
                serviceInput.Append(SSAausf(piIdx).sAusfVariante(0))
                serviceInput.AppendLine("</AusfVariante>")
            End If

            'Palette
            serviceInput.Append("<AusfPalette>")
            serviceInput.Append(SSAausf(piIdx).sAusfPalette(0))
            serviceInput.AppendLine("</AusfPalette>")
            serviceInput.AppendLine("</Aussen>")
        End If

        If (SSAausf(piIdx).iLage And 2) > 0 Then
            'Innenausführung
            serviceInput.AppendLine("<Innen>")
            'Beschichtungsart
            serviceInput.Append("<Beschichtungsart>")
            serviceInput.Append(SSAausf(piIdx).iBeschichtArt)
            serviceInput.AppendLine("</Beschichtungsart>")
            'Beschichter
            serviceInput.Append("<Beschichter>")
            serviceInput.Append(SSAausf(piIdx).sBeschichter(1))
            serviceInput.AppendLine("</Beschichter>")
            If piServiceNr <> 40 Then
                'Ausführungsnummer
                serviceInput.Append("<AusfVariante>")
                serviceInput.Append(SSAausf(piIdx).sAusfVariante(1))
                serviceInput.AppendLine("</AusfVariante>")
            End If
            'Palette
            serviceInput.Append("<AusfPalette>")
            serviceInput.Append(SSAausf(piIdx).sAusfPalette(1))
            serviceInput.AppendLine("</AusfPalette>")
            serviceInput.AppendLine("</Innen>")
        End If

        ' The block is always closed, even when neither side was written.
        serviceInput.AppendLine("</Suchwerte>")

        csFehlerzeile = iFehlerzeileAlt
    End Sub

#End Region

End Module
