' Reads nested, tagged blocks of a construction data stream line by line and stores their values
' in shared global tables for composite components, connectors and finish records. Every reader
' loops over EOF_C/Input_C, splits each line with STDK_HoleDaten into a key and a value, and
' dispatches on the key. The block's closing key, or the end of input, ends the loop, and keys
' that no Case names are skipped. Sub-blocks are handed to further readers that consume their own
' lines from the same stream, so each reader has to be called right after its opening tag. Tables
' are 1-based, grow by ReDim Preserve, and link to each other by index, with 0 meaning no link
' yet.
Imports Telbetra.Construction.Utility
Imports Telbetra.Construction.Text.StringTools

Partial Public Module erf110n

    Public Sub STDK_Hauptprofil_Verbundkomponente()
        ' Saves the caller's error marker and sets this routine's own, so that an error raised
        ' while parsing can be placed. The marker is put back before returning, so an enclosing
        ' reader keeps its marker across nested calls.
        Dim iAlteFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6023340 ' VB6.18-0

        Dim i As Short
        Dim lIVbKomp As Short

        ' bFlag turns true once the Kbez names a component already in SSAvbkomp. From then on,
        ' that component's own fields are not overwritten.
        Dim bFlag As Boolean
        bFlag = False
        Dim bSuche As Boolean
        bSuche = False

        Dim sWack1 As String = String.Empty
        Dim sWack2 = String.Empty
        Dim lKbez As String = String.Empty

        While EOF_C() = False
            sWack2 = Input_C()
            STDK_HoleDaten(sWack2, sWack1, lKbez)
            ' With a known component, only Kbez and Lage lines are still handled. Any other key
            ' sets bSuche and is skipped, but the closing tag still ends the loop.
            If bFlag Then
                If sWack1 = "Kbez" OrElse sWack1 = "Lage" Then
                    bSuche = False
                Else
                    bSuche = True
                End If
            End If

            If bSuche Then
                If sWack1 = "/Verbundkomponente" Then Exit While
            Else

                Select Case sWack1
                    Case "Kbez"
                        ' Linear search by short code, so a matching code reuses the existing
                        ' component instead of adding a duplicate.
                        For i = 1 To SSAz.iVbKomp
                            If SSAvbkomp(i).sKbez = lKbez Then
                                lIVbKomp = i
                                bFlag = True
                                Exit For
                            End If
                        Next i
                        ' A new code gets a new slot at the end. The field cases below write to
                        ' SSAz.iVbKomp, which is this new last element, so they fill exactly this
                        ' component.
                        If Not bFlag Then
                            SSAz.iVbKomp = SSAz.iVbKomp + 1
                            ReDim Preserve SSAvbkomp(SSAz.iVbKomp)
                            Initialize(SSAvbkomp)
                            lIVbKomp = SSAz.iVbKomp
                            SSAvbkomp(SSAz.iVbKomp).sKbez = lKbez
                        End If

                        ' A link record is appended for every Kbez, whether the component is new
                        ' or reused, so one component can be shared by several main-profile
                        ' variants.
                        SSAz.iZuVbKomp = SSAz.iZuVbKomp + 1
                        ReDim Preserve SSAzuvbkomp(SSAz.iZuVbKomp)
                        Initialize(SSAzuvbkomp)
                        SSAzuvbkomp(SSAz.iZuVbKomp).iPtr = lIVbKomp

                        ' The current variant keeps the index of its first link plus a count. For
                        ' example, a first link at 5 and three Kbez lines give links 5, 6 and 7,
                        ' provided no other links are appended in between.
                        If SSKhpv(SSKz.iHpVar).iVbkompptr = 0 Then SSKhpv(SSKz.iHpVar).iVbkompptr = SSAz.iZuVbKomp
                        SSKhpv(SSKz.iHpVar).iVbkompanz = SSKhpv(SSKz.iHpVar).iVbkompanz + 1

                    Case "Lage"
                        ' Lage belongs to the link, not the component, and goes to the latest
                        ' link, so it must follow its Kbez line. Val reads the leading number and
                        ' gives 0 for text that is not numeric.
                        SSAzuvbkomp(SSAz.iZuVbKomp).iLage = Val(lKbez) ' VB6.18-0LL

                    Case "Bez"
                        SSAvbkomp(SSAz.iVbKomp).sBez = lKbez

                    Case "FarbKz"
                        SSAvbkomp(SSAz.iVbKomp).yFarbKz = Val(lKbez) ' VB6.18-0LL
                    Case "BestKode"
                        SSAvbkomp(SSAz.iVbKomp).sBestellkode = lKbez

                    Case "EanKode"
                        SSAvbkomp(SSAz.iVbKomp).sEankode = lKbez

                    Case "Drucktext1"
                        SSAvbkomp(SSAz.iVbKomp).sDruckText(0) = lKbez
                    Case "Drucktext2"
                        SSAvbkomp(SSAz.iVbKomp).sDruckText(1) = lKbez

                    Case "Breite"
                        ' Val always uses a period as decimal separator, so "12.5" gives 12.5
                        ' regardless of locale.
                        SSAvbkomp(SSAz.iVbKomp).eBreite = Val(lKbez)
                    Case "InnenBreite"
                        SSAvbkomp(SSAz.iVbKomp).eBrI = Val(lKbez)
                    Case "Dicke"
                        SSAvbkomp(SSAz.iVbKomp).eDicke = Val(lKbez)
                    Case "TechAbw"
                        SSAvbkomp(SSAz.iVbKomp).eTechAbw = Val(lKbez)
                    Case "MechAbw"
                        SSAvbkomp(SSAz.iVbKomp).eMechAbw = Val(lKbez)
                    Case "TechAbwBeschichtung"
                        ' eTechMechAbw holds three deviations by slot: 0 for coating, 1 for
                        ' anodising, and 2 for mechanical deviation with coating.
                        SSAvbkomp(SSAz.iVbKomp).eTechMechAbw(0) = Val(lKbez)
                    Case "TechAbwEloxal"
                        SSAvbkomp(SSAz.iVbKomp).eTechMechAbw(1) = Val(lKbez)
                    Case "MechAbwBeschichtung"
                        SSAvbkomp(SSAz.iVbKomp).eTechMechAbw(2) = Val(lKbez)

                    Case "Gewicht"
                        SSAvbkomp(SSAz.iVbKomp).eKgLfm = Val(lKbez)

                    Case "/Verbundkomponente"
                        Exit While

                End Select
            End If
        End While

        csFehlerzeile = iAlteFehlerzeile
    End Sub

    ''' <summary>
    ''' Reads a connector-data block for connector code psVbKz and attaches the matching connector
    ''' variant to main profile piPtrHp through iPtrVbKzVar.
    ''' </summary>
    Public Sub STDK_Hauptprofil_Masse_VerbinderDaten(ByVal psVbKz As String, ByVal piPtrHp As Short)
        Dim iAlteFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6023342 ' VB6.18-0

        Dim bFlag As Boolean
        bFlag = False
        Dim bFlagVar As Boolean
        bFlagVar = False
        Dim bSuche As Boolean

        Dim i As Short
        Dim iIVb As Short

        Dim iIVbVar As Short

        Dim sWack1 = String.Empty
        Dim sWack2 = String.Empty
        Dim sWack3 = String.Empty

        ' bFlag marks a connector that is already known. Its description and mitre count are then
        ' kept, and only variants and their data are read.
        For i = 1 To SSAz.iVb ' VB6.18-1LL
            If SSAverb(i).sKbez = psVbKz Then
                bFlag = True
                iIVb = i
                Exit For
            End If
        Next i

        ' The connector was not found, so a new one is appended. Later Bezeichnung and
        ' Gehrungsverbindungen lines write to SSAz.iVb, which is this new last entry.
        If iIVb = 0 Then
            SSAz.iVb = SSAz.iVb + 1
            ReDim Preserve SSAverb(SSAz.iVb)
            Initialize(SSAverb)
            SSAverb(SSAz.iVb).sKbez = psVbKz
            iIVb = SSAz.iVb
        End If

        While EOF_C() = False
            sWack2 = Input_C()
            STDK_HoleDaten(sWack2, sWack1, sWack3)
            bSuche = False
            ' bFlagVar, set when the variant already exists, skips everything up to the closing
            ' tag. This includes nested Verbinder blocks, whose lines are then read and ignored
            ' here.
            If bFlagVar Then
                bSuche = True
            Else
                If bFlag Then
                    If sWack1 = "Bezeichnung" OrElse sWack1 = "Gehrungsverbindungen" Then
                        bSuche = True
                    End If
                End If
            End If
            If bSuche = True Then
                If sWack1 = "/VerbinderDaten" Then Exit While
            Else
                Select Case sWack1
                    Case "Bezeichnung"
                        SSAverb(SSAz.iVb).sLangBez = sWack3
                    Case "Gehrungsverbindungen"
                        SSAverb(SSAz.iVb).iGehrung = Val(sWack3) ' VB6.18-0LL
                    Case "VariantenBez"
                        ' Nachsehen, ob in dieser Kopfposition der Name der Variante bereits vorhanden ist
                        For i = 1 To SSAz.iVbVar ' VB6.18-1LL
                            ' A variant counts as the same only if its name, connector index and
                            ' current SSAz.iAktEgBl all match. The same name can therefore exist
                            ' separately per connector and per iAktEgBl value.
                            If SSAverbvar(i).sKbezVar = sWack3 Then
                                If SSAverbvar(i).iPtrVb = iIVb Then
                                    If SSAverbvar(i).iPtrEgBl = SSAz.iAktEgBl Then
                                        bFlagVar = True
                                        iIVbVar = i
                                        Exit For
                                    End If
                                End If
                            End If
                        Next i

                        ' An unknown variant is appended. Verbinder blocks that follow add their
                        ' rows to SSAz.iVbVar, which is this entry, so VariantenBez must come
                        ' before them.
                        If bFlagVar = False Then
                            SSAz.iVbVar = SSAz.iVbVar + 1
                            iIVbVar = SSAz.iVbVar
                            ReDim Preserve SSAverbvar(SSAz.iVbVar)
                            Initialize(SSAverbvar)
                            SSAverbvar(SSAz.iVbVar).sKbezVar = sWack3
                            SSAverbvar(SSAz.iVbVar).iPtrVb = iIVb
                            SSAverbvar(SSAz.iVbVar).iPtrEgBl = SSAz.iAktEgBl
                        End If
                        ' This runs for both found and new variants, so the main profile points to
                        ' the variant named in this block.
                        SSKhp(piPtrHp).iPtrVbKzVar = iIVbVar
                    Case "Verbinder"
                        STDK_Hauptprofil_Masse_Verbinder()
                    Case "/VerbinderDaten"
                        Exit While
                End Select
            End If
        End While

        csFehlerzeile = iAlteFehlerzeile
    End Sub

    ''' <summary>
    ''' Reads one connector block into SSAverbdaten rows owned by the most recently appended
    ''' variant, SSAz.iVbVar.
    ''' </summary>
    Public Sub STDK_Hauptprofil_Masse_Verbinder()
        Dim iAlteFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6023344 ' VB6.18-0

        Dim sWack1 = String.Empty
        Dim sWack2 = String.Empty
        Dim sWack3 = String.Empty
        Dim sWack4 = String.Empty

        While EOF_C() = False
            sWack3 = Input_C()
            STDK_HoleDaten(sWack3, sWack2, sWack4)

            Select Case sWack2
                ' Each Profil line starts a new row. The variant records its first row index once
                ' and counts its rows, as the component links do. The profile name is kept for the
                ' later VerbinderProfil line.
                Case "Profil"
                    SSAz.iVbDaten = SSAz.iVbDaten + 1
                    ReDim Preserve SSAverbdaten(SSAz.iVbDaten)
                    Initialize(SSAverbdaten)
                    If SSAverbvar(SSAz.iVbVar).iPtrDaten = 0 Then SSAverbvar(SSAz.iVbVar).iPtrDaten = SSAz.iVbDaten
                    SSAverbvar(SSAz.iVbVar).iAnzDaten = SSAverbvar(SSAz.iVbVar).iAnzDaten + 1
                    sWack1 = sWack4

                Case "VerbinderProfil"
                    ' Resolves the remembered profile name to an index through
                    ' STDK_Verbinderprofil, so this line must follow its Profil line. All other
                    ' fields also go to the latest row.
                    SSAverbdaten(SSAz.iVbDaten).iPtrVerb = STDK_Verbinderprofil(sWack1, False)

                Case "Formel"
                    SSAverbdaten(SSAz.iVbDaten).sFormel = sWack4
                Case "Lage"
                    SSAverbdaten(SSAz.iVbDaten).iLage = Val(sWack4) ' VB6.18-0LL
                Case "Online"
                    SSAverbdaten(SSAz.iVbDaten).sOnline = sWack4

                Case "WinkelVon"
                    SSAverbdaten(SSAz.iVbDaten).eWinkelVon = Val(sWack4)
                Case "WinkelBis"
                    SSAverbdaten(SSAz.iVbDaten).eWinkelBis = Val(sWack4)
                Case "Laenge"
                    SSAverbdaten(SSAz.iVbDaten).eLaenge = Val(sWack4)
                Case "/Verbinder"
                    Exit While
            End Select
        End While

        csFehlerzeile = iAlteFehlerzeile
    End Sub

    ''' <summary>
    ''' Fills the profile-related fields of finish record piIdxAusf from a ProfilDaten block.
    ''' </summary>
    Public Sub STDK_Ausfuehrung_AusfBlock_ProfilDaten(ByVal piIdxAusf As Short)
        Dim iAlteFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6023346 ' VB6.18-0

        Dim sWack1 = String.Empty
        Dim sWack2 = String.Empty
        Dim sWack3 = String.Empty
        Dim sWack4 = String.Empty

        While EOF_C() = False
            sWack3 = Input_C()
            STDK_HoleDaten(sWack3, sWack2, sWack4)
            Select Case sWack2
                Case "AusfGrp"
                    SSKausf(piIdxAusf).sAusfGrp = sWack4
                Case "BestellcodeAusfGrp"
                    SSKausf(piIdxAusf).sBestellkode = sWack4
                Case "AusfGrpTechKenn"
                    SSKausf(piIdxAusf).iTechKenn = Val(sWack4) ' VB6.18-0LL
                Case "Trennkz"
                    SSKausf(piIdxAusf).sTrennKz = sWack4
                Case "Stangenliste"
                    ' Stangenliste is a nested block read by its own routine from the same stream.
                    STDK_Ausfuehrung_AusfBlock_StangenListe(piIdxAusf)
                Case "Verschnitt"
                    SSKausf(piIdxAusf).eVerschn = Val(sWack4)
                Case "Online"
                    SSKausf(piIdxAusf).sOnline = sWack4

                Case "VGT"
                    ' VGT only stores the table name. Verglasungstabelle then looks it up with
                    ' STDK_Verglasung, so VGT must come first.
                    sWack1 = sWack4
                Case "Verglasungstabelle"
                    SSKausf(piIdxAusf).iPtrVgTab = STDK_Verglasung(sWack1, False)
                Case "/ProfilDaten"
                    Exit While
            End Select
        End While

        csFehlerzeile = iAlteFehlerzeile
    End Sub

    ''' <summary>
    ''' Fills the per-layer texts of the finish record for layer piLage, which is the first index of
    ''' sAusfAttr, sAusfText, sRalTon and sDruckTextPal.
    ''' </summary>
    Public Sub STDK_Ausfuehrung_AusfBlock_Standard(ByVal piIdxAusf As Short, ByVal piLage As Short)
        Dim iAlteFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6023348 ' VB6.18-0

        Dim sWack1 = String.Empty
        Dim sWack2 = String.Empty
        Dim sWack3 = String.Empty

        While EOF_C() = False
            sWack2 = Input_C()
            STDK_HoleDaten(sWack2, sWack1, sWack3)
            Select Case sWack1
                Case "AusfAttribut"
                    SSKausf(piIdxAusf).sAusfAttr(piLage) = sWack3
                Case "Ausftext"
                    SSKausf(piIdxAusf).sAusfText(piLage) = sWack3
                Case "Farbcode"
                    SSKausf(piIdxAusf).sRalTon(piLage) = sWack3
                Case "Drucktext1"
                    ' Drucktext1 and Drucktext2 go to the second index, 0 and 1 respectively, for
                    ' the same layer.
                    SSKausf(piIdxAusf).sDruckTextPal(piLage, 0) = sWack3
                Case "Drucktext2"
                    SSKausf(piIdxAusf).sDruckTextPal(piLage, 1) = sWack3

                Case "PreisdatenProfil"
                    ' Price blocks share the same arrays: slot 0 holds profile prices and slot 1
                    ' holds surface prices.
                    STDK_Ausfuehrung_AusfBlock_Preisdaten(piIdxAusf, 0)
                Case "PreisdatenOberfl"
                    STDK_Ausfuehrung_AusfBlock_Preisdaten(piIdxAusf, 1)

                Case "BestellcodeOberfl"
                    SSKausf(piIdxAusf).sBestellkodeOberfl = sWack3
                Case "Stangenliste"
                    STDK_Ausfuehrung_AusfBlock_StangenListe(piIdxAusf)
                Case "/Standard"
                    Exit While
            End Select
        End While

        csFehlerzeile = iAlteFehlerzeile
    End Sub

    ''' <summary>
    ''' Fills slot piWas of the price arrays of finish record piIdxAusf.
    ''' </summary>
    Public Sub STDK_Ausfuehrung_AusfBlock_Preisdaten(ByVal piIdxAusf As Short, ByVal piWas As Short)
        Dim iAlteFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6023350 ' VB6.18-0

        Dim sWack1 = String.Empty
        Dim sWack2 = String.Empty
        Dim sWack3 = String.Empty

        While EOF_C() = False
            sWack2 = Input_C()
            STDK_HoleDaten(sWack2, sWack1, sWack3)
            Select Case sWack1
                Case "PreisGrp"
                    SSKausf(piIdxAusf).sPrGrp(piWas) = sWack3
                Case "Preis"
                    SSKausf(piIdxAusf).ePreis(piWas) = Val(sWack3)
                Case "Rabattgruppe"
                    SSKausf(piIdxAusf).sRabattGrp(piWas) = sWack3
                Case "Rabatt"
                    SSKausf(piIdxAusf).eRabatt(piWas) = Val(sWack3)

                Case "PreisGrpPrf"
                    SSKausf(piIdxAusf).sPrGrpPrf(piWas) = sWack3
                ' Either closing tag ends the loop, whichever block was opened, so one routine
                ' serves both price blocks.
                Case "/PreisdatenProfil", "/PreisdatenOberfl"
                    Exit While
            End Select
        End While

        csFehlerzeile = iAlteFehlerzeile
    End Sub

End Module
