Imports Telbetra.Construction.Types

Partial Public Module erf050

    ''' <summary>
    ''' Plausibilitätsprüfungen nach den Kennbuchstaben in psPruefungen:
    ''' A Fertigbreiten min/max, B Profildicken, 2 Kreuzverband-Bestückungsgruppen (Aufdopplungen
    ''' und Einleger), C Flügelsysteme im Blendrahmen, D Aufdopplungen, E Einzeltypen,
    ''' F Beschlag/Sprossen im Flügel, G Dichtung/Verglasung, H Einleger HD/HZ, J Sprossen im
    ''' Flügel (Holz: aufgeklebte Sprossen), K Bestückungsgruppen im Pfostensystem und Falz am
    ''' Bockpfosten, L Falzwechsel, M Verstärkungsvarianten und Wechselteile, S Pfostenbreiten.
    ''' piDurchlauf 0 prüft das Material und bei Holz-Alu auch die Alu-Schale, sonst nur diesen
    ''' Durchlauf.
    ''' </summary>
    Public Sub PLSB_Ablauf(ByVal piDurchlauf As Short, ByVal psPruefungen As String)
        Dim iFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6015200

        Dim iVon As Short = If(piDurchlauf = 0, 1S, piDurchlauf)
        Dim iBis As Short = If(piDurchlauf = 0, If(CSaftmerk.material.IsWoodAluminum, 2S, 1S), piDurchlauf)
        Dim i As Short
        Dim d As Short

        For i = 1 To CShort(Len(psPruefungen))
            Select Case Mid(psPruefungen, i, 1)
                Case "A"
                    ' The finished widths are checked against the wood cross sections (SSHbldq).
                    If CSaftmerk.material.IsWoodOrWoodAluminum Then PLSB_FertigbreiteMinMax()
                Case "B"
                    For d = iVon To iBis
                        If d = 1 Then
                            PLSB_ProfilDickenKontrolle(d, BS1z, BS1bldueb, BS1zwbld, BS1aufdf, BS1aufd, BS1bld, BS1zwnb, BS1prs, BS1fz, BS1bldfelds, BS1felds,
                                                       BS1einlf, BS1einl, BS1einlgehr, BS1averb, BS1akverb, BS1zverb, BS1iverb, BS1zkverb, BS1pfueb, BS1pfteil,
                                                       BS1kz, BS1koppueb, BS1koppteil, BS1koppkoord, BS1koppkopie)
                        Else
                            PLSB_ProfilDickenKontrolle(d, BS2z, BS2bldueb, BS2zwbld, BS2aufdf, BS2aufd, BS2bld, BS2zwnb, BS2prs, BS2fz, BS2bldfelds, BS2felds,
                                                       BS2einlf, BS2einl, BS2einlgehr, BS2averb, BS2akverb, BS2zverb, BS2iverb, BS2zkverb, BS2pfueb, BS2pfteil,
                                                       BS2kz, BS2koppueb, BS2koppteil, BS2koppkoord, BS2koppkopie)
                        End If
                    Next d
                Case "2"
                    PLSB_AUFD_PruefeBGrp()
                    PLSB_EINL_BGrp()
                Case "C"
                    For d = iVon To iBis
                        PLSB_ZulSTDK_FlgInBld(d, If(d = 1, BS1bldueb, BS2bldueb))
                    Next d
                Case "D"
                    For d = iVon To iBis
                        If d = 1 Then
                            PLSB_ZulSTDK_Aufd(d, BS1z, BS1aufdf, BS1aufd, BS1bldueb, BS1bld, BS1zwbld)
                        Else
                            PLSB_ZulSTDK_Aufd(d, BS2z, BS2aufdf, BS2aufd, BS2bldueb, BS2bld, BS2zwbld)
                        End If
                    Next d
                Case "E"
                    PLSB_Einzeltypen()
                Case "F"
                    PLSB_ZulSTDK_Flg_BesSpr(psPruefungen)
                Case "G"
                    For d = iVon To iBis
                        PLSB_ZulSTDK_Flg_DichtVergl(d)
                    Next d
                Case "H"
                    PLSB_EINL_HDHZ()
                Case "J"
                    ' Checks the bars' aluminium variants (SSHsprvar) in the alu shell's sash systems (fsys(2)): with that pass only.
                    If iBis = 2 Then PLSB_ZulSTDK_Flg_SprU()
                    If CSaftmerk.material.IsWoodOrWoodAluminum Then PLSB_PruefeAufgeklebteSprossen(True)
                Case "K"
                    For d = iVon To iBis
                        If d = 1 Then
                            PLSB_PruefeBgrpInPfostensystem(d, BS1z, BS1prs, BS1pfueb, BS1pfteil)
                        Else
                            PLSB_PruefeBgrpInPfostensystem(d, BS2z, BS2prs, BS2pfueb, BS2pfteil)
                        End If
                    Next d
                    PLSB_FalzKz2PktBockpfosten()
                Case "L"
                    PLSB_Falzwechsel()
                Case "M"
                    PLSB_VstVar()
                    PLSB_WechselteilePruefen()
                Case "S"
                    PLSB_PfostenBreitenU()
            End Select
        Next i

        csFehlerzeile = iFehlerzeile
    End Sub

    ''' <summary>
    ''' Prüfungen der Verglasung: Füllungsstärken gegen die Glasleisten-Grenzen und, wo
    ''' vorgesehen, die Fertigfüllungen.
    ''' </summary>
    Public Sub PLSB_Verglasung()
        Dim iFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6015202

        PLSB_FuellungsStaerkenMinMax()
        If PLSB_PruefeObFertigFuellungPruefen() Then PLSB_FertigFuellungPruefen()

        csFehlerzeile = iFehlerzeile
    End Sub

    ''' <summary>
    ''' Liest die Verbindung am Ende piLage der Aufdopplung piIdx: psVerb ist die Bezeichnung der
    ''' Eckverbindung; pbFoundInZkverb sagt, dass sie als Kreuzverbindung (BS0zkverb, kz-Bit 1
    ''' bzw. 128) statt als innenliegende Verbindung (BS0iverb) gespeichert ist.
    ''' </summary>
    Public Sub PLSB_AUFD_PruefeGehrung_DatenAusVerb(ByVal piIdx As Short, ByVal piLage As Short, ByRef pbFoundInZkverb As Boolean, ByVal piWas As Short,
                                                    ByRef psVerb As String, ByRef BS0aufd() As Taufdopplung, ByRef BS0iverb() As Tiverbindung,
                                                    ByRef BS0zkverb() As Tzkverbindung)
        pbFoundInZkverb = False
        psVerb = String.Empty
        Dim iPtr As Short = BS0aufd(piIdx).vbptr(piLage)
        If iPtr <= 0 Then Exit Sub

        Dim iBit As Integer = If(piLage = 1, 1, 128)
        If (Asc_C(BS0aufd(piIdx).kz) And iBit) = 0 Then
            psVerb = Trim(erf110n.STDK_Eckverb_Get(BS0iverb(iPtr).ptr, 1))
        Else
            pbFoundInZkverb = True
            psVerb = Trim(erf110n.STDK_Eckverb_Get(BS0zkverb(iPtr).ptr, 1))
        End If
    End Sub

    ''' <summary>
    ''' Liest die Verbindung am Ende piLage des Einlegers piIdx (innenliegende Verbindung):
    ''' psVerb ist die Bezeichnung der Eckverbindung; Einleger haben keine Kreuzverbindung.
    ''' pbVerbund: Verbundbetrieb (die Verbindung ist dieselbe).
    ''' </summary>
    Public Sub PLSB_EINL_PruefeGehrung_DatenAusVerb(ByVal piIdx As Short, ByVal piLage As Short, ByRef pbFoundInZkverb As Boolean, ByVal pbVerbund As Boolean,
                                                    ByVal piWas As Short, ByRef psVerb As String, ByRef BS0einl() As Teinleger, ByRef BS0iverb() As Tiverbindung)
        pbFoundInZkverb = False
        psVerb = String.Empty
        Dim iPtr As Short = BS0einl(piIdx).vbptr(piLage)
        If iPtr <= 0 Then Exit Sub
        psVerb = Trim(erf110n.STDK_Eckverb_Get(BS0iverb(iPtr).ptr, 1))
    End Sub

End Module
