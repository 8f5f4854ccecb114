' Parses nested blocks of a keyed text input into module-level arrays. Each routine reads lines
' with Input_C until EOF_C or its own closing tag, splits each line with STDK_HoleDaten and
' dispatches on the key in lsKlartext. Execution blocks fill an SSKausf entry and descend into
' price group lists, price groups and price designs, which append to SSAausfvar, SSAprgliste,
' SSAprgrp and SSAprges, with the counts kept in SSAz. A parent is linked to its children by a
' start pointer plus a count, so the nested routines must run in input order while the parent is
' the last entry appended. Variants already read are skipped, and known price groups are reused
' rather than stored again.
Option Strict Off
Option Explicit On

Imports Telbetra.Construction.erf110b
Imports Telbetra.Construction.erf110c
Imports Telbetra.Construction.Public14
Imports Telbetra.Construction.Public47
Imports Telbetra.Construction.Public50
Imports Telbetra.Construction.Text

Partial Module erf110n
	
    '##ModelId=3BF378110290
    Public Sub STDK_Ausfuehrung_AusfBlock_Sonder(piIdxAusf As Short, piLage As Short)
        '-----------------------------------------------------------------------
        '- Funktion: - Verarbeitung der Sonderdatensätze
        '- Parameter:
        '  I Short piIdxAusf, piLage
        '- Rückgabe:
        '-----------------------------------------------------------------------

        Dim liHFehlerzeile As Integer

        ' Working buffers for one input line: the raw text, the key that the Select Case tests and
        ' the value stored into the fields.
        Dim lsKlartext As String
        Dim lsInput As String
        Dim lsWert As String

        ' Saves the caller's csFehlerzeile so it can be put back at the end; in between, this
        ' routine's own marker value is current for anything that reports through csFehlerzeile.
        liHFehlerzeile = csFehlerzeile
        csFehlerzeile = 6023352

        lsKlartext = ""
        lsWert = ""

        ' Reads until the closing "/Sonder" tag or the end of input. Keys not listed in the Select
        ' Case match no branch, so those lines are consumed and ignored.
        Do While Not EOF_C()
            lsInput = Input_C
            Call STDK_HoleDaten(lsInput, lsKlartext, lsWert)

            Select Case lsKlartext
                Case "Eloxal"                       '- Wert
                    ' Only the exact value "1" gives True; "0", an empty value or any other text
                    ' gives False. The index is piLage - 1, so the call from
                    ' STDK_Ausfuehrung_AusfBlock_Verbundkomponente with piLage = 1 writes
                    ' bEloxal(0).
                    SSKausf(piIdxAusf).bEloxal(piLage - 1) = CBool(lsWert = "1")
                ' The order code is stored at index piLage itself, so piLage = 1 lands in
                ' sBestellkodeVar(1), unlike the offsets used for bEloxal and sPrGrpPrf.
                Case "BestellcodeVar"
                    '      freieVariablenwerte[piIdex_Variable_Wert]
                    SSKausf(piIdxAusf).sBestellkodeVar(piLage) = lsWert
                ' The second argument selects which price data is read: 0 here for the profile and
                ' 1 in the "PreisdatenOberfl" branch for the surface.
                Case "PreisdatenProfil"
                    '------------------------------------------------------------------
                    '- Lesen PreisDaten einer Ausführung
                    '------------------------------------------------------------------
                    Call STDK_Ausfuehrung_AusfBlock_Preisdaten(piIdxAusf, 0)

                Case "PreisdatenOberfl"
                    '------------------------------------------------------------------
                    '- Lesen PreisDaten der Oberfläche einer Ausführung
                    '------------------------------------------------------------------
                    Call STDK_Ausfuehrung_AusfBlock_Preisdaten(piIdxAusf, 1)

                ' The surface order code has no layer index, so a later Sonder or Fremd block for
                ' the same entry overwrites it.
                Case "BestellcodeOberfl"
                    '      freieVariablenwerte[piIdx_Oberfl_Kode]
                    SSKausf(piIdxAusf).sBestellkodeOberfl = lsWert
                ' The profile price group is stored at piLage + 1, so piLage = 1 writes
                ' sPrGrpPrf(2).
                Case "PreisGrpPrf"
                    '      freieVariablenwerte[piIdx_PrGrp_Profil]
                    SSKausf(piIdxAusf).sPrGrpPrf(piLage + 1) = lsWert
                ' The list routine reads up to its own "/PreisgruppenListe" tag, so the lines of
                ' the list never reach this Select Case.
                Case "PreisgruppenListe"
                    '------------------------------------------------------------------
                    '- Lesen der Preisgruppenliste
                    '------------------------------------------------------------------
                    Call STDK_Ausfuehrung_AusfBlock_BeschichterPrGrpListe(piIdxAusf, piLage)
                Case "Stangenliste"
                    Call STDK_Ausfuehrung_AusfBlock_StangenListe(piIdxAusf)
                ' Only this tag ends the block normally; if input runs out first, the loop also
                ' stops and the record is left as far as it was read.
                Case "/Sonder"
                    '------------------------------------------------------------------
                    '- Ende des Sonderdatensatzes
                    '------------------------------------------------------------------
                    Exit Do
            End Select

        Loop

        ' Restored after the loop on both exits, the closing tag and end of input.
        csFehlerzeile = liHFehlerzeile

    End Sub

    '##ModelId=3BF37811026A
    Public Sub STDK_Ausfuehrung_AusfBlock_BeschichterPrGrpListe(piIdxAusf As Short, piLage As Short)
        '-----------------------------------------------------------------------
        '- Funktion: - Verarbeitung der Preisgruppenliste
        '- Parameter:
        '  I Short piIdxAusf   : Index der Ausführung
        '  I Short piLage      : Lage (Aussen: 0, Innen: 1)
        '- Rückgabe:
        '  R -
        '-----------------------------------------------------------------------
        'Notes:
        'Es gibt die Varianten „Preisgrupe Beschichter“ bzw. „Preisgrupe“
        'Eine Preisgruppe bzw. ein Beschichter kann mehreren Varinaten zugewiesen sein. Deshalb wird zunächst
        'geprüft ob überhaupt ein anderer als der leere Beschichter für Aussen, Innen vorhadnen ist. Ein leerer
        'Beschichter kann z.B. bei der Standardvariante vorkommen.
        'Es muß jedoch für jede folgende Ausführung die Preispgruppenliste jeweils erneut eingelesen werden,
        'da das Einlesen bis zu einem mal bis zur Preisgruppe erfolgt ist selbst bei vorgängiger Identität

        Dim liHFehlerzeile As Integer

        Dim lsKlartext As String
        Dim lsInput As String
        Dim lsWert As String

        Dim lsHVar As String
        Dim lsHPal As String
        Dim lsHBeschichter As String

        ' Same save and set of csFehlerzeile as in the other routines, restored when the list has
        ' been read.
        liHFehlerzeile = csFehlerzeile
        csFehlerzeile = 6023354

        Dim lbUeberlesen As Boolean

        lsKlartext = ""
        lsWert = ""
        lsHBeschichter = ""
        lsHVar = ""
        lsHPal = ""

        '------------------------------------------------------------------
        '- Aufruf Vorbelegung: Beschichter, Variante, Palette zuweisen
        '------------------------------------------------------------------

        If piLage = 1 Then
            ' Layer 1 takes the coater, variant and palette from slot 0, and any other piLage
            ' value takes slot 1. Called with piLage = 1 from the Verbundkomponente path, this
            ' reads sBeschichter(0), sAusfVar(0) and sAusfPal(0).
            lsHBeschichter = SSKausf(piIdxAusf).sBeschichter(0)
            lsHVar = SSKausf(piIdxAusf).sAusfVar(0)
            lsHPal = SSKausf(piIdxAusf).sAusfPal(0)
        Else
            lsHBeschichter = SSKausf(piIdxAusf).sBeschichter(1)
            lsHVar = SSKausf(piIdxAusf).sAusfVar(1)
            lsHPal = SSKausf(piIdxAusf).sAusfPal(1)
        End If


        '------------------------------------------------------------------
        '- Prüfen, ob Ausführungsvariante bereits bekannt ! 
        '------------------------------------------------------------------
        lbUeberlesen = STDK_Ausfuehrung_UeberlesenAusfVariante(lsHBeschichter, _
                                                               lsHVar, _
                                                               lsHPal)

        ' A combination seen for the first time gets a new SSAausfvar entry, appended at index
        ' SSAz.iAusfVar after the increment. The lookup scans from 1, so slot 0 of the array is
        ' never compared. iAnzPrg starts at 0 so that the first price group sets the start
        ' pointer.
        If Not lbUeberlesen Then

            SSAz.iAusfVar = SSAz.iAusfVar + 1
            ' ReDim Preserve keeps the earlier entries and makes the upper bound equal the new
            ' count. For example, with 3 variants the array grows to bounds 0..4 and the new entry
            ' is index 4.
            ReDim Preserve SSAausfvar(SSAz.iAusfVar)
            Utility.Initialize(SSAausfvar)
            SSAausfvar(SSAz.iAusfVar).sBeschichter = lsHBeschichter
            SSAausfvar(SSAz.iAusfVar).sVariante = lsHVar
            SSAausfvar(SSAz.iAusfVar).sPalette = lsHPal
            SSAausfvar(SSAz.iAusfVar).iAnzPrg = 0

        End If

        ' Reads until "/PreisgruppenListe". Each list must be read through to its end tag even
        ' when its data is not needed, so that the next block starts at the right line.
        While Not EOF_C()

            lsInput = Input_C
            Call STDK_HoleDaten(lsInput, lsKlartext, lsWert)

            ' For a known combination, all lines up to the end tag are discarded, including nested
            ' Preisgruppe blocks and their content.
            If lbUeberlesen Then
                If lsKlartext = "/PreisgruppenListe" Then
                    Exit While
                End If
            Else
                Select Case lsKlartext
                    ' Each price group is appended under SSAz.iAusfVar, which is the variant just
                    ' created above, because nothing else appends a variant between here and the
                    ' end tag.
                    Case "Preisgruppe"
                        '----------------------------------------------------------
                        '- Preisgruppe verarbeiten
                        '----------------------------------------------------------
                        Call STDK_Ausfuehrung_AusfBlock_BeschichterPrGrp(lsHBeschichter)

                    Case "/PreisgruppenListe"

                        Exit While

                End Select
            End If
        End While

        csFehlerzeile = liHFehlerzeile

    End Sub

    '##ModelId=3BF37811030D
    Public Sub STDK_Ausfuehrung_AusfBlock_BeschichterPrGrp(psBeschichter As String)
        '-----------------------------------------------------------------------
        '- Funktion: - Verarbeitung der Preisgruppe
        '- Parameter:
        '  I String psBeschichter   : Beschichter
        '- Rückgabe:
        '- Notes    : Die Preisgruppe hat bereits ihren Schlüssel nur noch
        '             die Gültigkeit für die Variante/Palette wird ergänzt
        '-----------------------------------------------------------------------
        Dim liHFehlerzeile As Integer

        Dim lsKlartext As String
        Dim lsInput As String
        Dim lsWert As String

        ' Holds the SSAprgrp index of this price group: either an existing match from the lookup
        ' or the new entry's index.
        Dim liIdxPrgrpListe As Short
        ' Set once the price group is found to exist already; its price designs are then not read
        ' again, but the list entry still points to the existing group.
        Dim lbNurGueltigkeit As Boolean

        Dim lsBeschichterPrGrp As String

        liHFehlerzeile = csFehlerzeile
        csFehlerzeile = 6023356

        lbNurGueltigkeit = False
        liIdxPrgrpListe = 0

        lsKlartext = ""
        lsWert = ""
        lsBeschichterPrGrp = ""

        '------------------------------------------------------------------
        '- Neuer Satz in der Preisgruppenliste
        '------------------------------------------------------------------
        SSAz.iPrListe = SSAz.iPrListe + 1
        ' Every Preisgruppe block adds one SSAprgliste entry, even when the price group itself is
        ' reused, because the list entry records validity for the current variant.
        ReDim Preserve SSAprgliste(SSAz.iPrListe)
        Utility.Initialize(SSAprgliste)
        '------------------------------------------------------------------
        '- Pointer in die Preisgruppenliste setzen 
        '------------------------------------------------------------------
        If SSAausfvar(SSAz.iAusfVar).iAnzPrg = 0 Then
            SSAausfvar(SSAz.iAusfVar).iPtrPrg = SSAz.iPrListe
        End If

        SSAausfvar(SSAz.iAusfVar).iAnzPrg = SSAausfvar(SSAz.iAusfVar).iAnzPrg + 1

        While Not EOF_C()

            lsInput = Input_C
            Call STDK_HoleDaten(lsInput, lsKlartext, lsWert)

            Select Case lsKlartext
                ' The price group key is combined with the coater passed in from the list; only
                ' the pair (psBeschichter, value) is looked up, so the same group name under a
                ' different coater becomes a separate entry.
                Case "PreisGrp"
                    lsBeschichterPrGrp = lsWert

                    liIdxPrgrpListe = STDK_Ausfuehrung_IdxBeschichterPrGrp(psBeschichter, lsBeschichterPrGrp)

                    ' The lookup returns 0 when nothing matches and otherwise the first matching
                    ' index from 1 upward, so a positive value means the group is already stored.
                    If liIdxPrgrpListe > 0 Then
                        lbNurGueltigkeit = True
                    Else
                        ' A new group starts with iAnzPG = 0, so the first price design read for
                        ' it sets its start pointer.
                        SSAz.iPrGrp = SSAz.iPrGrp + 1
                        ReDim Preserve SSAprgrp(SSAz.iPrGrp)
                        Utility.Initialize(SSAprgrp)
                        SSAprgrp(SSAz.iPrGrp).sBeschichter = psBeschichter
                        SSAprgrp(SSAz.iPrGrp).sPreisGruppe = lsBeschichterPrGrp
                        SSAprgrp(SSAz.iPrGrp).iAnzPG = 0
                        liIdxPrgrpListe = SSAz.iPrGrp
                    End If

                    ' The list entry points to the price group whether it was found or newly
                    ' created. Without a "PreisGrp" line the pointer is not set here.
                    SSAprgliste(SSAz.iPrListe).iPtrPG = liIdxPrgrpListe

                Case "Rabattgruppe"
                    SSAprgliste(SSAz.iPrListe).sRabattGrp = lsWert

                Case "Rabatt"
                    ' Discount values pass through StringTools.Val; a value that cannot be read
                    ' gives whatever that conversion yields.
                    SSAprgliste(SSAz.iPrListe).eRabatt = StringTools.Val(lsWert)

                ' STDK_Ausfuehrung_AusfBlock_BeschichterPrGrpDaten attaches the design to
                ' SSAprgrp(SSAz.iPrGrp), the last group appended. The "PreisGrp" line must
                ' therefore come before "Preisgestaltung" in the block; otherwise the design would
                ' be counted under whatever group was appended last.
                Case "Preisgestaltung"
                    ' When the group is reused, the design lines are still consumed by this loop.
                    ' None of their keys match a case here, and "/Preisgestaltung" does not
                    ' either, so they are read past without effect.
                    If Not lbNurGueltigkeit Then
                        STDK_Ausfuehrung_AusfBlock_BeschichterPrGrpDaten()
                    End If

                ' Ends one price group; the list loop in the caller then continues with the next
                ' "Preisgruppe" or its end tag.
                Case "/Preisgruppe"
                    Exit While

            End Select
        End While

        csFehlerzeile = liHFehlerzeile

    End Sub

    '##ModelId=3BF37811032F
    Public Sub STDK_Ausfuehrung_AusfBlock_BeschichterPrGrpDaten()
        '-----------------------------------------------------------------------
        '- Funktion: - Verarbeitung der Preisgestaltung innerhalb der Preisgruppe
        '- Parameter: -
        '- Rückgabe:
        '-----------------------------------------------------------------------
        'Notes:
        'Für den Beschichter und eine Preisgruppe können mehrere Preisgestaltungen vorliegen.
        '
        '------------------------------------------------------------------

        Dim liHFehlerzeile As Integer

        Dim lsKlartext As String
        Dim lsInput As String
        Dim lsWert As String

        liHFehlerzeile = csFehlerzeile
        csFehlerzeile = 6023358

        lsKlartext = ""
        lsWert = ""

        ' Appends a price design entry and links it to the last price group. The first design sets
        ' iPtrPG and each design adds one to iAnzPG. For example, with iPrGes at 7 and a new
        ' group, the designs get 8, 9 and so on, with iPtrPG = 8.
        SSAz.iPrGes = SSAz.iPrGes + 1

        ReDim Preserve SSAprges(SSAz.iPrGes)

        Utility.Initialize(SSAprges)

        If SSAprgrp(SSAz.iPrGrp).iAnzPG = 0 Then
            SSAprgrp(SSAz.iPrGrp).iPtrPG = SSAz.iPrGes
        End If

        SSAprgrp(SSAz.iPrGrp).iAnzPG = SSAprgrp(SSAz.iPrGrp).iAnzPG + 1

        ' Reads the fields of one design until "/Preisgestaltung". Numeric fields go through
        ' StringTools.Val, and text fields are stored as read.
        While Not EOF_C()
            lsInput = Input_C
            Call STDK_HoleDaten(lsInput, lsKlartext, lsWert)

            Select Case lsKlartext
                Case "Preisbasis"
                    SSAprges(SSAz.iPrGes).iPreisbasis = StringTools.Val(lsWert)
                Case "Preisbez"
                    SSAprges(SSAz.iPrGes).sBez = lsWert
                Case "AbwicklungFl"
                    SSAprges(SSAz.iPrGes).iAbwicklFl = StringTools.Val(lsWert)
                Case "Mindestabwicklung"
                    SSAprges(SSAz.iPrGes).eMinAbwickl = StringTools.Val(lsWert)
                Case "Mindestlaenge"
                    SSAprges(SSAz.iPrGes).eMinLg = StringTools.Val(lsWert)
                ' Both keys fill the same price field, so if a design contains both, the one read
                ' later wins.
                Case "PreisQm", "PreisJeM"
                    SSAprges(SSAz.iPrGes).dPreis = StringTools.Val(lsWert)
                Case "ZuschlagBisLg"
                    SSAprges(SSAz.iPrGes).eZusBisLg = StringTools.Val(lsWert)
                Case "ZuschlagBisLgProz"
                    SSAprges(SSAz.iPrGes).eZusBisLgProz = StringTools.Val(lsWert)
                Case "ZuschlagBisQm"
                    SSAprges(SSAz.iPrGes).eZusBisQm = StringTools.Val(lsWert)
                Case "ZuschlagBisQmProz"
                    SSAprges(SSAz.iPrGes).eZusBisQmProz = StringTools.Val(lsWert)
                Case "/Preisgestaltung"
                    'fertig
                    Exit While

            End Select

        End While

        csFehlerzeile = liHFehlerzeile
    End Sub

    '##ModelId=3BF378120016
    Public Function STDK_Ausfuehrung_UeberlesenAusfVariante(psBeschichter As String, psAusfVariante As String, psAusfPalette As String) As Boolean
        '-----------------------------------------------------------------------
        '- Funktion:  Prüfen, ob die Ausführungsvariante bereits gelesen ist
        '  I Strin psBeschichter
        '  I String psAusfVariante
        '  I String psAusfPalette
        '- Rückgabe: Boolean
        '-----------------------------------------------------------------------
        Dim liHFehlerzeile As Integer
        Dim liIdxVariante As Short

        liHFehlerzeile = csFehlerzeile
        csFehlerzeile = 6023360

        ' Starts as False, so an empty variant table (SSAz.iAusfVar = 0) skips the loop and
        ' reports the combination as new.
        STDK_Ausfuehrung_UeberlesenAusfVariante = False

        ' Linear scan over entries 1..SSAz.iAusfVar; all three strings must be equal for a match,
        ' and the scan stops at the first one.
        For liIdxVariante = 1 To SSAz.iAusfVar Step 1
            If SSAausfvar(liIdxVariante).sBeschichter = psBeschichter Then
                If SSAausfvar(liIdxVariante).sPalette = psAusfPalette Then
                    If SSAausfvar(liIdxVariante).sVariante = psAusfVariante Then
                        STDK_Ausfuehrung_UeberlesenAusfVariante = True
                        Exit For
                    End If
                End If
            End If
        Next liIdxVariante

        csFehlerzeile = liHFehlerzeile

    End Function

    '##ModelId=3BF378120032
    Public Function STDK_Ausfuehrung_IdxBeschichterPrGrp(psBeschichter As String, psPrGrp As String) As Short
        '-----------------------------------------------------------------------
        '- Funktion:  Ermittlung Index für Beschichter, Preisgruppe
        '  I Strin psBeschichter
        '  I String psPrGrp
        '- Rückgabe: Short
        '-----------------------------------------------------------------------
        Dim liHFehlerzeile As Integer
        Dim liIdxPrGrp As Short

        liHFehlerzeile = csFehlerzeile
        csFehlerzeile = 6023362

        ' 0 means no match; valid indices start at 1, so 0 cannot be confused with a found entry.
        STDK_Ausfuehrung_IdxBeschichterPrGrp = 0

        ' First match on both coater and price group wins; checking both fields keeps equal group
        ' names under different coaters apart.
        For liIdxPrGrp = 1 To SSAz.iPrGrp Step 1
            If SSAprgrp(liIdxPrGrp).sBeschichter = psBeschichter Then
                If SSAprgrp(liIdxPrGrp).sPreisGruppe = psPrGrp Then
                    STDK_Ausfuehrung_IdxBeschichterPrGrp = liIdxPrGrp
                    Exit For

                End If
            End If

        Next liIdxPrGrp

        csFehlerzeile = liHFehlerzeile

    End Function

    '##ModelId=3BF37812003F
    Public Sub STDK_Ausfuehrung_AusfBlock_Fremd(piIdxAusf As Short, piLage As Short)
        '-----------------------------------------------------------------------
        '- Funktion: - Verarbeitung der Fremdteildatensätze (Erstanlage)
        '- Parameter:
        '- Rückgabe: -
        '-----------------------------------------------------------------------

        Dim liHFehlerzeile As Integer

        Dim lsKlartext As String
        Dim lsInput As String
        Dim lsWert As String

        liHFehlerzeile = csFehlerzeile
        csFehlerzeile = 6023364

        lsKlartext = ""
        lsWert = ""

        ' Same dispatch as the Sonder block, but with no "PreisdatenOberfl" branch: a surface
        ' price key inside a Fremd block is ignored. The loop ends at "/Fremd".
        Do While Not EOF_C()
            lsInput = Input_C
            Call STDK_HoleDaten(lsInput, lsKlartext, lsWert)

            Select Case lsKlartext
                Case "Eloxal"                       '- Wert
                    ' Only "1" gives True, and the layer offset piLage - 1 applies as in the
                    ' Sonder block.
                    SSKausf(piIdxAusf).bEloxal(piLage - 1) = CBool(lsWert = "1")
                Case "BestellcodeVar"
                    '      freieVariablenwerte[piIdex_Variable_Wert]
                    SSKausf(piIdxAusf).sBestellkodeVar(piLage) = lsWert
                Case "PreisdatenProfil"
                    '------------------------------------------------------------------
                    '- Lesen PreisDaten einer Ausführung
                    '------------------------------------------------------------------
                    Call STDK_Ausfuehrung_AusfBlock_Preisdaten(piIdxAusf, 0)

                Case "BestellcodeOberfl"
                    '      freieVariablenwerte[piIdx_Oberfl_Kode]
                    SSKausf(piIdxAusf).sBestellkodeOberfl = lsWert
                ' Stored at piLage + 1, the same offset the Sonder block uses.
                Case "PreisGrpPrf"
                    '      freieVariablenwerte[piIdx_PrGrp_Profil]
                    SSKausf(piIdxAusf).sPrGrpPrf(piLage + 1) = lsWert
                Case "PreisgruppenListe"
                    '------------------------------------------------------------------
                    '- Lesen der Preisgruppenliste
                    '------------------------------------------------------------------
                    Call STDK_Ausfuehrung_AusfBlock_BeschichterPrGrpListe(piIdxAusf, piLage)
                Case "Stangenliste"
                    Call STDK_Ausfuehrung_AusfBlock_StangenListe(piIdxAusf)
                Case "/Fremd"
                    '------------------------------------------------------------------
                    '- Ende des Fremdteildatensatzes
                    '------------------------------------------------------------------
                    Exit Do
            End Select

        Loop

        csFehlerzeile = liHFehlerzeile

    End Sub

    '##ModelId=3BF37812008C
    Public Sub STDK_Ausfuehrung_AusfBlock_Verbundkomponente(piAusfNr As Short, piIdxVar As Short)
        '-----------------------------------------------------------------------
        '- Funktion: - Prüfungen der Ausführung
        '- Parameter:
        '  I  Short piAusfNr    : AusführungsNummer des TKS
        '  I  Short piIdxVar    : Index angebundene Vbk
        '- Rückgabe:
        '-----------------------------------------------------------------------
        'NOTES:
        'es wird sofort der AusfNr geprüft, es ist z.B. nicht erlaubt, daß zwei Ausführungen
        'eines Profils untere schiedliche Ausführungen aufweisen. Es räd sonst zu Überlappungen
        'bei einer Angebotsanlage.

        Dim liHFehlerzeile As Integer
        Dim liHAusfNr As Short

        Dim liHAz As Short
        Dim liHPtrVbk As Short
        Dim liHPtrAusfProf As Short

        Dim liHIdx_Vbk_Max As Short

        ' Passed to STDK_IdxZuGeordneteVerbundKomponente together with liHIdx_Vbk_Max; the linking
        ' step below reads its entries from index 2 up to liHIdx_Vbk_Max.
        Dim liPtrVbkToUpdate(1) As Short

        Dim lsKlartext As String
        Dim lsInput As String
        Dim lsWert As String
        ' Set when the execution number already exists for this composite component; the rest of
        ' the block is then read up to "/Verbundkomponente" and discarded.
        Dim lbUeberlesen As Boolean

        liHFehlerzeile = csFehlerzeile
        csFehlerzeile = 6023366

        lsKlartext = ""
        lsWert = ""
        lbUeberlesen = False

        While Not EOF_C()

            lsInput = Input_C
            Call STDK_HoleDaten(lsInput, lsKlartext, lsWert)

            If lbUeberlesen Then
                If lsKlartext = "/Verbundkomponente" Then
                    Exit While
                End If
            Else
                Select Case lsKlartext
                    ' The "Kbez" line drives everything that follows: it finds the composite
                    ' component entry and creates the execution entry that later blocks fill.
                    Case "Kbez"    'Nur zur Info
                        '------------------------------------------------------------------
                        '- Zugeordnete Verbundkomponente speichern
                        '------------------------------------------------------------------
                        liHPtrVbk = STDK_IdxZuGeordneteVerbundKomponente(piIdxVar, lsWert, liHIdx_Vbk_Max, liPtrVbkToUpdate)

                        '------------------------------------------------------------------
                        '- Ausführung der Verbundkomponente zuordnen
                        '------------------------------------------------------------------
                        liHPtrAusfProf = STDK_IdxAusfuehrungProfil_Suche(SSAzuvbkomp(liHPtrVbk).iPtrAusf, piAusfNr)
                        If liHPtrAusfProf > 0 Then
                            lbUeberlesen = True
                        Else

                            '----------------------------------------------------------
                            '- Erstzuordnung der AusfNr zu SSAzuvbkomp(liHPtrAusfProf) und eventuelle Folgeeinträge
                            '----------------------------------------------------------
                            SSKz.iAusf = SSKz.iAusf + 1
                            ReDim Preserve SSKausf(SSKz.iAusf)
                            Utility.Initialize(SSKausf)

                            SSKausf(SSKz.iAusf).iAusfNr = piAusfNr

                            SSKausf(SSKz.iAusf).iBeschichtArt = SSAausf(0).iBeschichtArt
                            SSKausf(SSKz.iAusf).sBeschichter(0) = SSAausf(0).sBeschichter(0)
                            SSKausf(SSKz.iAusf).sBeschichter(1) = SSAausf(0).sBeschichter(1)
                            SSKausf(SSKz.iAusf).sAusfPal(0) = SSAausf(0).sAusfPalette(0)
                            SSKausf(SSKz.iAusf).sAusfPal(1) = SSAausf(0).sAusfPalette(1)
                            SSKausf(SSKz.iAusf).sAusfVar(0) = SSAausf(0).sAusfVariante(0)
                            SSKausf(SSKz.iAusf).sAusfVar(1) = SSAausf(0).sAusfVariante(1)

                            '----------------------------------------------------------
                            '- Verkettung der Ausführungen zum Profil
                            '----------------------------------------------------------
                            liHPtrAusfProf = SSAzuvbkomp(liHPtrVbk).iPtrAusf
                            If liHPtrAusfProf > 0 Then
                                Do
                                    If SSKausf(liHPtrAusfProf).iPtrAusf = 0 Then Exit Do
                                    liHPtrAusfProf = SSKausf(liHPtrAusfProf).iPtrAusf
                                Loop
                            End If

                            ' With an empty chain (head 0), the new entry becomes the head of this
                            ' component and of each component listed in liPtrVbkToUpdate from
                            ' index 2 to liHIdx_Vbk_Max. Otherwise the new entry is appended after
                            ' the tail.
                            If liHPtrAusfProf = 0 Then
                                SSAzuvbkomp(liHPtrVbk).iPtrAusf = SSKz.iAusf
                                For liHAz = 2 To liHIdx_Vbk_Max
                                    SSAzuvbkomp(liPtrVbkToUpdate(liHAz)).iPtrAusf = SSKz.iAusf
                                Next liHAz
                            Else
                                SSKausf(liHPtrAusfProf).iPtrAusf = SSKz.iAusf
                            End If

                            ' Keeps the index of the new SSKausf entry for the Standard, Sonder
                            ' and Fremd blocks below. It is 0 until a "Kbez" line has created an
                            ' entry, so "Kbez" has to come first in the block.
                            liHAusfNr = SSKz.iAusf
                        End If

                    Case "Standard"
                        '------------------------------------------------------------------
                        '- Lesen Daten einer Standardausführung
                        '------------------------------------------------------------------
                        Call STDK_Ausfuehrung_AusfBlock_Standard(liHAusfNr, 1)

                    Case "Sonder"
                        '------------------------------------------------------------------
                        '- Lesen Daten einer Sonderausführung
                        '------------------------------------------------------------------
                        Call STDK_Ausfuehrung_AusfBlock_Sonder(liHAusfNr, 1)

                    Case "Fremd"
                        '------------------------------------------------------------------
                        '- Lesen Daten einer Fremdausführung
                        '------------------------------------------------------------------
                        Call STDK_Ausfuehrung_AusfBlock_Fremd(liHAusfNr, 1)

                    Case "/Verbundkomponente"
                        '------------------------------------------------------------------
                        '- Ende des Verbundkomponentendatensatzes
                        '------------------------------------------------------------------
                        Exit While
                End Select
            End If
        End While

        csFehlerzeile = liHFehlerzeile

    End Sub

    '##ModelId=3BF378120197
    Public Sub STDK_GrdAusfDaten_AusfDaten_Standard(piLage As Short)
        '--------------------------------------------------------------------------
        '- Funktion: Lesen eigene Stammdaten: Standardsatz
        '- Parameter: piLage %
        '- Rückgabe:  -
        '--------------------------------------------------------------------------

        Dim liHFehlerzeile As Integer

        Dim lsKlartext As String
        Dim lsInput As String
        Dim lsWert As String

        liHFehlerzeile = csFehlerzeile
        csFehlerzeile = 6023368

        lsKlartext = ""
        lsWert = ""

        ' Writes into the current base record SSKausfGrd(SSKz.iAusfGrd), so the caller must have
        ' created that entry before calling. The loop ends at "/Standard".
        While Not EOF_C()
            lsInput = Input_C
            Call STDK_HoleDaten(lsInput, lsKlartext, lsWert)

            Select Case lsKlartext
                Case "AusfAttribut"
                    ' piLage 0 fills the outer-layer fields, and any other value fills the
                    ' inner-layer fields.
                    If piLage = 0 Then
                        SSKausfGrd(SSKz.iAusfGrd).sAusfAussenAttr = lsWert
                    Else
                        SSKausfGrd(SSKz.iAusfGrd).sAusfInnenAttr = lsWert
                    End If
                Case "Drucktext1"
                    If piLage = 0 Then
                        SSKausfGrd(SSKz.iAusfGrd).sDruckTextAussen(0) = lsWert
                    Else
                        SSKausfGrd(SSKz.iAusfGrd).sDruckTextInnen(0) = lsWert
                    End If
                Case "Drucktext2"
                    If piLage = 0 Then
                        SSKausfGrd(SSKz.iAusfGrd).sDruckTextAussen(1) = lsWert
                    Else
                        SSKausfGrd(SSKz.iAusfGrd).sDruckTextInnen(1) = lsWert
                    End If

                ' The two price group fields have no layer split, so when a Standard block is read
                ' for each layer, the values from the later call remain.
                Case "PreisGrpPrf"
                    SSKausfGrd(SSKz.iAusfGrd).sPrGrpPrf = lsWert

                Case "PreisGrpOberflPrf"
                    SSKausfGrd(SSKz.iAusfGrd).sPrGrpPrfOberfl = lsWert

                    '------------------------------------------------------------------
                    '- Ende des Standardsatzes ?
                    '------------------------------------------------------------------
                Case "/Standard"
                    Exit While

            End Select

        End While

        csFehlerzeile = liHFehlerzeile

    End Sub

End Module
