' Supports working out an outer-dimension deduction with reference to the Holz inner dimension,
' and adapting the intermediate frames BS2zwbld after the outer dimension changes.
' MBRA_AluAussenBzglHolzInnen_Abzug_ZulFelder collects the adjacent fields of the current frame
' (BS2 data). When pbHolz is set, it keeps only the BS1 fields whose field number also appears
' among them, then derives a fiberglass-only flag and a correction value.
' MBRA_AluAussenBzglHolzInnen_Abzug_BreiteEinlegerBereich works on a candidate list of the same
' shape and picks one field's insert width. MBRA_ZwischenblendrahmenAnpassen builds one coordinate
' record per intermediate frame, gets each offset from MBRA_ZwischenblendrahmenAnpassen_Abzug,
' writes corrected outlines and arc radii back and reruns the frame routines;
' MBRA_ReparaturKopplungsfeld appends four coupling-field records per repair entry. Each routine
' saves the global csFehlerzeile, sets its own code and puts the saved value back at its normal
' end.
Imports System.Data.SqlTypes
Imports System.Reflection
Imports Telbetra.Construction.Text
Imports Telbetra.Construction.Types

Partial Public Module erf258

    ''' <summary>
    ''' Fills ptAnlFelder (1-based, slot 0 unused) with candidate fields for the side named by
    ''' piIdxA and, if pbHolz, by piIdxH, then sets pbNurFib and peKorrSoAlu from them. All ByRef
    ''' outputs are reset first, so with BS2z.iAnzAnlfBld = 0 the caller gets piAnz 0, pbNurFib
    ''' False, peKorrSoAlu 0 and an empty two-slot array.
    ''' </summary>
    Public Sub MBRA_AluAussenBzglHolzInnen_Abzug_ZulFelder(
        pbHolz As Boolean,
        piIdxA As Short,
        piIdxH As Short,
        ByRef piAnz As Short,
        ByRef ptAnlFelder() As AnliegendeFelderErf,
        Optional ByRef pbNurFib As Boolean = False,
        Optional ByRef peKorrSoAlu As Single = 0)

#If DEBUG Then
        Dim MeineMethode As MethodBase = MethodBase.GetCurrentMethod
#End If
        Dim iFehlerzeile As Integer
        ' Keeps the caller's marker so it can be restored at the end; csFehlerzeile is shared by
        ' all routines here.
        iFehlerzeile = csFehlerzeile
        csFehlerzeile = 6088084

        '+++VBP/Datum:  20111209
        '+++VBP/Vers:   V06.00.00.00
        '+++VBP/Zweck:  Flügel und ZulFelder bestimmen, die bei der Berechnung eines Abzugs bzgl.
        '+++VBP/Zweck:  der Anpassung eines Rundbogens herangezogen werden
        '+++VBP/Zweck:  (besondere Berücksichtigung von Flügel- oder Blendrahmenkopplungen sowie
        '+++VBP/Zweck:  Pfosten/Riegeln)

        Dim iDB As Short
        Dim iDF As Short
        Dim iAnzahl As Short
        Dim iDkopp As Short
        Dim iIdx As Short
        ' iFeldanzahl and iFeldanzahlT count the entries appended to tAnlFelder and ptAnlFeldT;
        ' both arrays grow by ReDim Preserve one slot per field and leave slot 0 unused.
        Dim iFeldanzahl As Short
        Dim iFeldanzahlT As Short
        Dim sIdxStda(2) As String
        Dim tAnlFelder(1) As AnliegendeFelderErf
        Dim ptAnlFeldT(1) As AnliegendeFelderErf
        Dim iStd As Short

        Initialize(sIdxStda, String.Empty)
        Initialize(tAnlFelder)
        Initialize(ptAnlFeldT)

        pbNurFib = False
        peKorrSoAlu = 0
        piAnz = 0
        ReDim ptAnlFelder(1)
        Initialize(ptAnlFelder)

        'Bezug auf Außenmaß gewählt bei gleichzeitigem Bezug auf Holzinnenmaß:
        'Außenmaß kann nur noch bzgl. Stahlrahmen gewählt werden --> ermittle zunächst Anliegende Felder
        'des Stahlrahmens (Alu) --> filtere aus den anliegenden Feldern des Stahlrahmens (Alu) solche
        'Felder heraus, bei denen auch das Holzfeld anliegt --> wähle bei mehreren Kandidaten denjenigen
        'aus, bei dem dem Alu-Korrekturzuschlag betragsmäßig größtmöglich ist

        'Ermittle die anliegenden Felder (aktueller Rahmen):
        If BS2z.iAnzAnlfBld > 0 Then
            ' Allowed kurs characters per post side: side 1 accepts frames with kurs 5, 6, 7 or 0,
            ' side 2 those with 1 to 4; slot 0 stays empty.
            sIdxStda(1) = "5670"
            sIdxStda(2) = "1234"

            ' An index above 1000 names a post: 1001 to 2000 is side 1 and above 2000 is side 2.
            ' For example, 2003 gives post 3 on side 2, while values up to 1000 are frame indices.
            If piIdxA > 1000 Then
                If piIdxA > 2000 Then
                    iDF = piIdxA - 2000
                    iDB = 2
                Else
                    iDF = piIdxA - 1000
                    iDB = 1
                End If
                ' Bit 4 of the post's kz selects the coupled case. Adjacency is then read from
                ' every frame that is not fz "F", whose snr equals 1000 + post number and whose
                ' kurs fits the side, instead of from the post's own table.
                If (Asc_C(BS2prs(iDF).kz) And 4) > 0 Then
                    iIdx = 1000 + iDF
                    For iDkopp = 1 To BS2z.bld
                        If BS2bld(iDkopp).fz <> "F" And InStr(sIdxStda(iDB), BS2bld(iDkopp).kurs) > 0 Then
                            If BS2bld(iDkopp).snr = iIdx Then
                                iAnzahl = BS2AnlfIdxBld(iDkopp).iAnzFeld
                                ' iDF is reused as the loop counter here and loses the post
                                ' number; iIdx already holds it, so the outer frame loop is
                                ' unaffected.
                                For iDF = 1 To iAnzahl
                                    iFeldanzahl += 1
                                    ReDim Preserve tAnlFelder(iFeldanzahl)
                                    Initialize(tAnlFelder)
                                    tAnlFelder(iFeldanzahl) =
                                        BS2AnlfBld(BS2AnlfIdxBld(iDkopp).iPtrDaten + iDF - 1).Clone
                                Next
                            End If
                        End If
                    Next
                Else
                    ' The post table holds two entries per post, one per side: post 3 side 2 reads
                    ' entry (3-1)*2+2 = 6. Its fields start at iPtrDaten and number iAnzFeld.
                    iAnzahl = BS2AnlfIdxPf((iDF - 1) * 2 + iDB).iAnzFeld
                    For iDkopp = 1 To iAnzahl
                        iFeldanzahl = iFeldanzahl + 1
                        ReDim Preserve tAnlFelder(iFeldanzahl)
                        Initialize(tAnlFelder)
                        tAnlFelder(iFeldanzahl) =
                            BS2AnlfPf(BS2AnlfIdxPf((iDF - 1) * 2 + iDB).iPtrDaten + iDkopp - 1).Clone
                    Next
                End If
            Else
                ' A frame index points straight into BS2AnlfIdxBld, whose iPtrDaten and iAnzFeld
                ' locate the frame's run of entries in BS2AnlfBld.
                iAnzahl = BS2AnlfIdxBld(piIdxA).iAnzFeld
                For iDF = 1 To iAnzahl
                    iFeldanzahl = iFeldanzahl + 1
                    ReDim Preserve tAnlFelder(iFeldanzahl)
                    Initialize(tAnlFelder)
                    tAnlFelder(iFeldanzahl) =
                        BS2AnlfBld(BS2AnlfIdxBld(piIdxA).iPtrDaten + iDF - 1).Clone
                Next
            End If

            'Ermittle die anliegenden Felder (Altdaten-Rahmen):
            If pbHolz Then
                ' Same decoding and lookup as above, but for piIdxH on the BS1 (Altdaten) tables,
                ' collected into ptAnlFeldT.
                If piIdxH > 1000 Then
                    If piIdxH > 2000 Then
                        iDF = piIdxH - 2000
                        iDB = 2
                    Else
                        iDF = piIdxH - 1000
                        iDB = 1
                    End If
                    If (Asc_C(BS1prs(iDF).kz) And 4) > 0 Then
                        iIdx = 1000 + iDF
                        For iDkopp = 1 To BS1z.bld
                            If BS1bld(iDkopp).fz <> "F" Then
                                If InStr(sIdxStda(iDB), BS1bld(iDkopp).kurs) > 0 Then
                                    If BS1bld(iDkopp).snr = iIdx Then
                                        iAnzahl = BS1AnlfIdxBld(iDkopp).iAnzFeld
                                        For iDF = 1 To iAnzahl
                                            iFeldanzahlT = iFeldanzahlT + 1

                                            ReDim Preserve ptAnlFeldT(iFeldanzahlT)
                                            Initialize(ptAnlFeldT)
                                            ptAnlFeldT(iFeldanzahlT) =
                                                BS1AnlfBld(BS1AnlfIdxBld(iDkopp).iPtrDaten + iDF - 1).Clone

                                        Next
                                    End If
                                End If
                            End If
                        Next
                    Else
                        iAnzahl = BS1AnlfIdxPf((iDF - 1) * 2 + iDB).iAnzFeld
                        For iDkopp = 1 To iAnzahl
                            iFeldanzahlT = iFeldanzahlT + 1
                            ReDim Preserve ptAnlFeldT(iFeldanzahlT)
                            Initialize(ptAnlFeldT)
                            ptAnlFeldT(iFeldanzahlT) =
                                BS1AnlfPf(BS1AnlfIdxPf((iDF - 1) * 2 + iDB).iPtrDaten + iDkopp - 1).Clone
                        Next
                    End If
                Else
                    iAnzahl = BS1AnlfIdxBld(piIdxH).iAnzFeld
                    For iDF = 1 To iAnzahl
                        iFeldanzahlT = iFeldanzahlT + 1
                        ReDim Preserve ptAnlFeldT(iFeldanzahlT)
                        Initialize(ptAnlFeldT)
                        ptAnlFeldT(iFeldanzahlT) =
                            BS1AnlfBld(BS1AnlfIdxBld(piIdxH).iPtrDaten + iDF - 1).Clone
                    Next
                End If


                'Filtere nun aus den anliegenden Feldern des Stahlrahmens solche heraus, bei denen 
                'auch das Holzfeld anliegt:
                For iDkopp = 1 To iFeldanzahlT
                    ' Keeps each Holz entry whose iFeldNr also occurs among the Alu entries, and
                    ' Exit For adds it once even if several Alu entries match. The stored copy is
                    ' the Holz entry, so iFeldSeite later indexes BS1felds. Example: Alu fields 4,
                    ' 7, 9 and Holz fields 7, 9, 12 give piAnz 2.
                    For iDF = 1 To iFeldanzahl
                        If ptAnlFeldT(iDkopp).iFeldNr = tAnlFelder(iDF).iFeldNr Then
                            piAnz += 1
                            ReDim Preserve ptAnlFelder(piAnz)
                            Initialize(ptAnlFelder)
                            ptAnlFelder(piAnz) = ptAnlFeldT(iDkopp).Clone
                            Exit For
                        End If
                    Next
                Next

            Else
                ' Without a Holz reference every Alu entry becomes a candidate unchanged.
                For iDF = 1 To iFeldanzahl
                    piAnz += 1
                    ReDim Preserve ptAnlFelder(piAnz)
                    Initialize(ptAnlFelder)
                    ptAnlFelder(piAnz) = tAnlFelder(iDF).Clone
                Next
            End If
        End If

        'Verarbeite nun die gefundenen Kandidaten (ptAnlFelder) weiter:
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        ' 1. Filtern reiner Fiberglasflügel (--> Nutzung von Alu-Zuschlag) falls vorhanden
        ' 2. Bestimmen Alu-Zuschlag
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++

        'Bestimme zunächst, ob reine Fiberglasflügel und entsprechende Alu-Zuschläge dazu vorhanden sind:
        If piAnz > 0 Then
            ' Starts from "all fiberglass" and a value of -10000 that any larger eKorrALu
            ' replaces; when pbHolz is False the -10000 is what the caller receives.
            pbNurFib = True
            peKorrSoAlu = -10000

            ' iDF now holds the bit-64 value a field must have to count: 64 while every candidate
            ' is fiberglass, 0 as soon as one is not.
            iDF = 64 'Flügel-Fib
            For iDkopp = 1 To piAnz
                If (Asc_C(BSfeldueb(ptAnlFelder(iDkopp).iFeldNr).hz) And 64) = 0 Then 'nicht fibGlas?
                    pbNurFib = False
                    iDF = 0 'Blech-Flügel
                    Exit For
                End If
            Next

            If pbHolz Then
                ' In a mixed list only the non-fiberglass candidates are used, while an
                ' all-fiberglass list uses every candidate. Fiberglass fields take standard iStdI
                ' of their BS1 field side and the others take iStdB.
                For iDkopp = 1 To piAnz
                    If (Asc_C(BSfeldueb(ptAnlFelder(iDkopp).iFeldNr).hz) And 64) = iDF Then

                        If iDF = 64 Then
                            iStd = BS1felds(ptAnlFelder(iDkopp).iFeldSeite).iStdI
                        Else
                            iStd = BS1felds(ptAnlFelder(iDkopp).iFeldSeite).iStdB
                        End If

                        'Bestimme den Korrekturzuschlag Alu bzgl. des Felds (maximaler Betrag eines
                        'negativen Wertes --> Worst Case):
                        If SSHbldi(iStd).eKorrALu > peKorrSoAlu Then
                            peKorrSoAlu = SSHbldi(iStd).eKorrALu
                        End If
                    End If
                Next
            End If
        End If

        csFehlerzeile = iFehlerzeile
    End Sub

    ''' <summary>
    ''' Returns the insert width of the field chosen among the piAnz candidates, or 0 if none
    ''' qualifies, and sets piFeldNr plus peKorrSoAlu (pbHolz) or peSoAlu (otherwise). Without
    ''' pbHolz, piFeldNr is also read: a candidate equal to its incoming value ends the search with
    ''' that field's width.
    ''' </summary>
    Public Function MBRA_AluAussenBzglHolzInnen_Abzug_BreiteEinlegerBereich(
        pbHolz As Boolean,
        piIdx As Short,
        ByRef piAnz As Short,
        ByRef ptAnlFelder() As AnliegendeFelderErf,
        ByRef BS0felds() As Tfeldseite,
        ByRef BS0fz As Tfzaehler,
        ByRef BS0bldfelds() As Tbldfeldseite,
        ByRef BS0bldfeldsteil() As Tbldfeldseiteteil,
        ByRef peSoAlu As Single,
        ByRef piFeldNr As Short,
        Optional ByRef peKorrSoAlu As Single = Nothing) As Single

        '+++VBP/Datum:  20100922
        '+++VBP/Vers:   V06.00.00.00
        '+++VBP/Zweck:  Belegung des Übergabewertes "plEinlBreiteKG_A_min"

#If DEBUG Then
        Dim MeineMethode As MethodBase = MethodBase.GetCurrentMethod
#End If
        Dim iFehlerzeile As Integer
        iFehlerzeile = csFehlerzeile
        csFehlerzeile = 6088086

        Dim iIndex As Short
        Dim iInd2 As Short
        Dim k As Short
        Dim iStdSnr As Short 'Stdartsnr.

        Dim lEinlPtr As Short
        Dim eEinlagerSoAlu As Single
        Dim o As Short

        Dim bBldEK0 As Boolean
        Dim lBldEK0 As Short

        Dim bEKtempChange As Boolean
        Dim eEinlBreiteKG_A_okt As Single

        Dim eEinlBreiteKG_A_min As Single
        Dim eEinlBreiteKG_A_max As Single

        ' The minimum starts above and the maximum below any width expected; eEinlBreiteKG_A_okt
        ' keeps its default 0 if no field is picked.
        eEinlBreiteKG_A_min = 100000
        eEinlBreiteKG_A_max = -100000

        bEKtempChange = False
        ' A single non-fiberglass candidate is enough to save gtSchalter.bBearbeitenBldEinleger in
        ' bBldEK0 and force it on for the whole loop; it is restored after the loop.
        For o = 1 To piAnz
            iIndex = ptAnlFelder(o).iFeldNr
            If (Asc_C(BSfeldueb(iIndex).hz) And 64) = 0 Then               'Blech-Flügel?
                bEKtempChange = True
                bBldEK0 = gtSchalter.bBearbeitenBldEinleger
                gtSchalter.bBearbeitenBldEinleger = True
                Exit For
            End If
        Next

        For o = 1 To piAnz
            iIndex = ptAnlFelder(o).iFeldNr
            iInd2 = ptAnlFelder(o).iFeldSeite

            ' Non-fiberglass fields are evaluated only when the switch was forced; in such a mixed
            ' list the fiberglass fields fail both this test and the one in the Else part and are
            ' skipped. The width is read from the frame-field-side record that
            ' MBBE_IdxBldfeldseite finds for the side's snr.
            If bEKtempChange And (Asc_C(BSfeldueb(iIndex).hz) And 64) = 0 Then   'alt: Blech-Flügel?

                iStdSnr = BS0felds(iInd2).snr

                lBldEK0 = MBBE_IdxBldfeldseite(iStdSnr, BS0fz, BS0bldfeldsteil, 0)
                ' With a Holz reference the smallest width wins and piFeldNr records its field.
                ' peKorrSoAlu then comes from standard iStdB of the first insert found in BS1
                ' data, and a pointer of 5000 or less leaves peKorrSoAlu unchanged.
                If pbHolz Then
                    If BS0bldfelds(lBldEK0).eEinlBr < eEinlBreiteKG_A_min Then
                        eEinlBreiteKG_A_okt = BS0bldfelds(lBldEK0).eEinlBr
                        eEinlBreiteKG_A_min = eEinlBreiteKG_A_okt
                        piFeldNr = iIndex

                        'Bestimme bei der Altdaten Holzrahmen-Version
                        'den korrespondieren Korrekturzuschlag (wird später ggf. weiter verwendet):

                        'Bestimme zunächst, ob an der logischen Einleger-Position ein Einleger vorhanden ist bzw.
                        'welches der erste Einleger ist:
                        lEinlPtr = ALLG_EINL_NaechsterEinleger(
                         False,
                         iIndex, iInd2,
                         0, 0,
                         BS1bld, BS1fz, BS1felds,
                         BS1einlf, BS1einl,
                         False)

                        'Einleger(außer 0-Lage bei vollfeld. Einleger) gefunden:
                        If lEinlPtr > 5000 Then
                            k = lEinlPtr - 5000
                            peKorrSoAlu = SSHbldi(BS1einl(k).iStdB).eKorrALu
                        End If
                    End If

                Else
                    eEinlagerSoAlu = 0

                    'Bestimme zunächst, ob an der logischen Einleger-Position ein Einleger vorhanden ist bzw.
                    'welches der "oberste" Einleger ist, um sich anschließend den zugehörigen Standard zu beziehen:
                    ALLG_SetzeBit(CSaftmerk.aktion2, 1, 1)
                    lEinlPtr = ALLG_EINL_ObersterEinleger(
                        False,
                        iIndex, iStdSnr,
                        0,
                        BS2fz.einlf + 1,
                        BS2bld, BS2felds,
                        BS2einlf, BS2einl,
                        False,
                        False,
                        0)
                    ALLG_SetzeBit(CSaftmerk.aktion2, 1, 0)

                    'Es existiert ein Einleger:
                    If lEinlPtr > 5000 Then
                        k = lEinlPtr - 5000

                        'Zusatzzuschlag des oberen Einlegers (achte dabei auf For TBA-Einleger
                        'vorhandene Stdartzuschlag) abziehen:
                        If (BS2einl(k).iChange And 16) > 0 Then
                            eEinlagerSoAlu = BS2einl(k).eSoAlu
                        Else
                            eEinlagerSoAlu =
                                SSKhpfakz(SSKhp(SSKhpv(BS2einl(k).stdptr).iPtrHP).iPtrFalzKz(1)).eSoAlu
                        End If
                    End If

                    'Setze eine entsprechende Breite:

                    'Fall 1: Feld ist das gesuchte Feld --> breche die Suche ab (Breite und Einlagerzuschlag)
                    '        sind bereits die Richtigen)
                    If piFeldNr = iIndex Then
                        If lEinlPtr > 5000 Then
                            peSoAlu = eEinlagerSoAlu
                        End If
                        eEinlBreiteKG_A_okt = BS0bldfelds(lBldEK0).eEinlBr

                        Exit For

                        'Fall 2: Feld ist nicht das gesuchte Feld. Sollte die Breite des Felds
                        '        der bisherigen maximalen entsprechen, dann ist der Einlagerzuschlag des
                        '        betrachteten Felds zu wählen (Worst Case-Überlegung):
                    Else
                        ' Example: widths 20 with surcharge 2 (net 18) and 19 without insert (net
                        ' 19) make the second field win, returning 19. peSoAlu is updated only
                        ' when an insert exists, so here it keeps its previous value.
                        If BS0bldfelds(lBldEK0).eEinlBr - eEinlagerSoAlu > eEinlBreiteKG_A_max Then

                            'Neuer Maximalwert
                            eEinlBreiteKG_A_max = BS0bldfelds(lBldEK0).eEinlBr - eEinlagerSoAlu
                            If lEinlPtr > 5000 Then
                                peSoAlu = eEinlagerSoAlu
                            End If
                            eEinlBreiteKG_A_okt = BS0bldfelds(lBldEK0).eEinlBr
                        End If
                    End If
                End If


            'Bestimme die Einlagerbreite (irrelevant bei Fibglas bzw. Glashalteleisten --> Kleinste (Worst
            'Case) Außenmaßbreite bestimmen):
            Else

                ' Reached only when every candidate is fiberglass, because bEKtempChange is False.
                ' The width comes from the field side's einlbr and the surcharge from eSoAluFib,
                ' with the same min/max and early-exit rules as the branch above.
                If bEKtempChange = False AndAlso (Asc_C(BSfeldueb(iIndex).hz) And 64) > 0 Then
                    If pbHolz Then
                        If BS0felds(iInd2).einlbr < eEinlBreiteKG_A_min Then

                            eEinlBreiteKG_A_okt = BS0felds(iInd2).einlbr
                            eEinlBreiteKG_A_min = eEinlBreiteKG_A_okt
                            piFeldNr = iIndex

                            'Bestimme bei der Altdaten Holzrahmen-Version
                            'den korrespondieren Korrekturzuschlag (wird später ggf. weiter verwendet):

                            'Bestimme zunächst, ob an der logischen Einleger-Position ein Einleger vorhanden ist bzw.
                            'welches der erste Einleger ist:
                            lEinlPtr = ALLG_EINL_NaechsterEinleger(
                             False,
                             iIndex, iInd2,
                             0, 0,
                             BS1bld, BS1fz, BS1felds,
                             BS1einlf, BS1einl,
                             False)

                            'Einleger(außer 0-Lage bei vollfeld. Einleger) gefunden:
                            If lEinlPtr > 5000 Then
                                k = lEinlPtr - 5000
                                peKorrSoAlu = SSHbldi(BS1einl(k).iStdB).eKorrALu
                            End If
                        End If


                    Else

                        eEinlagerSoAlu = 0

                        'Bestimme zunächst, ob an der logischen Einleger-Position ein Einleger vorhanden ist bzw.
                        'welches der "oberste" Einleger ist, um sich anschließend den zugehörigen Standard zu beziehen:
                        ALLG_SetzeBit(CSaftmerk.aktion2, 1, 1)
                        lEinlPtr = ALLG_EINL_ObersterEinleger(
                         False,
                         iIndex, iInd2,
                         0,
                         BS2fz.einlf + 1,
                         BS2bld, BS2felds,
                         BS2einlf, BS2einl,
                         True,
                         False,
                         0)
                        ALLG_SetzeBit(CSaftmerk.aktion2, 1, 0)

                        'Es existiert ein Einleger:
                        If lEinlPtr > 5000 Then
                            k = lEinlPtr - 5000

                            'Zusatzzuschlag des oberen Einlegers (achte dabei auf For TBA-Einleger
                            'vorhandene Stdartzuschlag) abziehen:
                            If (BS2einl(k).iChange And 16) > 0 Then
                                eEinlagerSoAlu = BS2einl(k).eSoAlu
                            Else
                                eEinlagerSoAlu =
                                    SSKhpfakz(SSKhp(SSKhpv(BS2einl(k).stdptr).iPtrHP).iPtrFalzKz(1)).eSoAluFib
                            End If
                        End If

                        'Setze eine entsprechende Breite:

                        'Fall 1: Feld ist das gesuchte Feld --> breche die Suche ab (Breite und Einlagerzuschlag)
                        '        sind bereits die Richtigen)
                        If piFeldNr = iIndex Then
                            If lEinlPtr > 5000 Then
                                peSoAlu = eEinlagerSoAlu
                            End If
                            eEinlBreiteKG_A_okt = BS0felds(iInd2).einlbr

                            Exit For

                            'Fall 2: Feld ist nicht das gesuchte Feld. Sollte die Breite des Felds
                            '        der bisherigen maximalen entsprechen, dann ist der Einlagerzuschlag des
                            '        betrachteten Felds zu wählen (Worst Case-Überlegung):
                        Else
                            If BS0felds(iInd2).einlbr - eEinlagerSoAlu > eEinlBreiteKG_A_max Then

                                'Neuer Maximalwert
                                eEinlBreiteKG_A_max = BS0felds(iInd2).einlbr - eEinlagerSoAlu
                                If lEinlPtr > 5000 Then
                                    peSoAlu = eEinlagerSoAlu
                                End If
                                eEinlBreiteKG_A_okt = BS0felds(iInd2).einlbr
                            End If
                        End If
                    End If
                End If
            End If
        Next

        ' The switch is restored only if this call changed it, so a caller's own setting survives.
        If bEKtempChange Then
            gtSchalter.bBearbeitenBldEinleger = bBldEK0     'Zurücksetzen
        End If

        MBRA_AluAussenBzglHolzInnen_Abzug_BreiteEinlegerBereich = eEinlBreiteKG_A_okt

        csFehlerzeile = iFehlerzeile

    End Function

    ''' <summary>
    ''' For each of the BS0kz.iKr repair entries, finds the first coupling overview with matching
    ''' pnr and gives it a fresh block of four coupling fields appended to BS0koppfeld. Entries with
    ''' no matching overview are skipped.
    ''' </summary>
    Public Sub MBRA_ReparaturKopplungsfeld(
        ByRef BS0kz As Tkpzaehler,
        ByRef BS0zwbld() As Tzwblendrahmen,
        ByRef BS0prs() As Tprs,
        ByRef BS0koppueb() As Tkopplungueberblick,
        ByRef BS0koppfeld() As Tkopplungfeld,
        ByRef BS0koppkopie() As Tkopplungkopie,
        ByRef BS0kopprep() As TkopplungReparatur)

        '+++VBP/Datum: 20100920
        '+++VBP/Vers:  V06.00.00.00
        '+++VBP/Zweck: Reparaturkopplung in Zwischenblendrahmen eintragen

#If DEBUG Then
        Dim MeineMethode As MethodBase = MethodBase.GetCurrentMethod
#End If
        Dim iFehlerzeile As Integer
        iFehlerzeile = csFehlerzeile

        csFehlerzeile = 6088088

        Dim i As Short
        Dim j As Short
        Dim iIndex As Short

        For i = 1 To BS0kz.iKr
            iIndex = 0
            For j = 1 To BS0kz.kpu
                If BS0koppueb(j).pnr = BS0kopprep(i).iPnr Then
                    iIndex = j
                    Exit For
                End If
            Next
            If iIndex > 0 Then
                ' Example: kpf 10 gives fptr 11, fields 11 to 14, and kpf becomes 14; the new
                ' block always starts after the current end.
                BS0koppueb(iIndex).fptr = BS0kz.kpf + 1
                BS0koppueb(iIndex).anzf = 4
                BS0kz.kpf = BS0kz.kpf + BS0koppueb(iIndex).anzf
                ReDim Preserve BS0koppfeld(BS0kz.kpf)
                Initialize(BS0koppfeld)
                ' The four fields go round the coupling: the repair coupling itself as pnr + 1000,
                ' neighbour iSnr(1), the coupling copy run backwards, then neighbour iSnr(0).
                BS0koppfeld(BS0koppueb(iIndex).fptr).snr = BS0kopprep(i).iPnr + 1000
                BS0koppfeld(BS0koppueb(iIndex).fptr).koord = BS0kopprep(i).tKoord.Clone
                BS0koppfeld(BS0koppueb(iIndex).fptr + 1).snr = BS0kopprep(i).iSnr(1)
                ' An snr above 1000 names post snr - 1000, whose koord is copied; otherwise it is
                ' an intermediate-frame index and that frame's outer outline is used.
                If BS0kopprep(i).iSnr(1) > 1000 Then
                    BS0koppfeld(BS0koppueb(iIndex).fptr + 1).koord =
                        BS0prs(BS0kopprep(i).iSnr(1) - 1000).koord.Clone
                Else
                    BS0koppfeld(BS0koppueb(iIndex).fptr + 1).koord =
                        BS0zwbld(BS0kopprep(i).iSnr(1)).aussen.Clone
                End If

                ' The copy number from MBPF_kopplungskopie is stored plus 1000. Start and end
                ' points of the repair coordinates are swapped so this side runs in the opposite
                ' direction.
                BS0koppfeld(BS0koppueb(iIndex).fptr + 2).snr =
                    1000 + MBPF_kopplungskopie(BS0kopprep(i).iPnr, BS0kz.kpk, BS0koppkopie)
                BS0koppfeld(BS0koppueb(iIndex).fptr + 2).koord.ax = BS0kopprep(i).tKoord.ex
                BS0koppfeld(BS0koppueb(iIndex).fptr + 2).koord.ay = BS0kopprep(i).tKoord.ey
                BS0koppfeld(BS0koppueb(iIndex).fptr + 2).koord.ex = BS0kopprep(i).tKoord.ax
                BS0koppfeld(BS0koppueb(iIndex).fptr + 2).koord.ey = BS0kopprep(i).tKoord.ay
                BS0koppfeld(BS0koppueb(iIndex).fptr + 3).snr = BS0kopprep(i).iSnr(0)
                If BS0kopprep(i).iSnr(0) > 1000 Then
                    BS0koppfeld(BS0koppueb(iIndex).fptr + 3).koord =
                        BS0prs(BS0kopprep(i).iSnr(0) - 1000).koord.Clone
                Else
                    BS0koppfeld(BS0koppueb(iIndex).fptr + 3).koord =
                        BS0zwbld(BS0kopprep(i).iSnr(0)).aussen.Clone
                End If
            End If
        Next

        csFehlerzeile = iFehlerzeile
    End Sub

    ''' <summary>
    ''' Recomputes the outer outlines of all intermediate frames after the outer dimension changed
    ''' and adjusts their arc radii by the offsets from MBRA_ZwischenblendrahmenAnpassen_Abzug.
    ''' </summary>
    Public Sub MBRA_ZwischenblendrahmenAnpassen()


        '+++VBP/Datum:  20101125
        '+++VBP/Vers:   V06.00.00.00
        '+++VBP/Zweck:  Nach Änderung des Außenmaßes im KG den Zwischenblendrahmen (falls verwendet)
        '+++VBP/Zweck:  an das neue Maß anpassen

#If DEBUG Then
        Dim MeineMethode As MethodBase = MethodBase.GetCurrentMethod
#End If
        Dim iFehlerzeile As Integer
        iFehlerzeile = csFehlerzeile

        csFehlerzeile = 6088090

        Dim i As Short
        Dim n As Short
        Dim tKoord() As koordinatenfeld
        Dim bKoppl As Boolean


        ' One record per intermediate frame in the same order, so tKoord(i) later matches
        ' BS2zwbld(i).
        ReDim tKoord(1)
        Initialize(tKoord)
        n = 0
        For i = 1 To BS2z.zwbld
            n += 1
            ReDim Preserve tKoord(n)
            Initialize(tKoord)
            tKoord(n).kz = StringTools.Chr(0)
            tKoord(n).koord = BS2zwbld(i).aussen.Clone
            tKoord(n).kurs = BS2zwbld(i).kurs
            tKoord(n).typ = BS2zwbld(i).typ
            tKoord(n).ptr = BS2zwbld(i).ptr
            tKoord(n).abzug = MBRA_ZwischenblendrahmenAnpassen_Abzug(i)
        Next
        ' bKoppl is passed to both coordinate routines and afterwards decides whether anything is
        ' written back or the frame routines run.
        ALLG_koord(n, tKoord, False, True, bKoppl)
        ALLG_koordkorrektur(n, tKoord, 1, False, True, bKoppl)

        If bKoppl = False Then
            ' Write-back needs no recorded errors and n still equal to the frame count after the
            ' two coordinate calls.
            If xiFehlanz = 0 AndAlso n = BS2z.zwbld Then
                For i = 1 To BS2z.zwbld
                    BS2zwbld(i).aussen = tKoord(i).berech.Clone
                    ' Sign rule shared with MBRA_ZwischenblendrahmenAnpassen_Abzug: type "a" adds
                    ' the offset, type "l" keeps its radius, and all others subtract it. Example:
                    ' a normal arc of radius 500 whose frame has radius 505 gets -5 and becomes
                    ' 505, while an "a" arc of 500 against 498 gets -2 and becomes 498.
                    If BS2zwbld(i).typ = "a" Then
                        BSbogen(BS2zwbld(i).ptr).radius = BSbogen(BS2zwbld(i).ptr).radius + tKoord(i).abzug
                    Else
                        If BS2zwbld(i).typ <> "l" Then
                            BSbogen(BS2zwbld(i).ptr).radius = BSbogen(BS2zwbld(i).ptr).radius - tKoord(i).abzug
                        End If
                    End If
                Next i
            End If

            'Zusammengeführt aus MBRA_Hauptroutine
            '-------------------------------------
            MBAD_blendrahmen(2, BS2z, BS2zwbld, BS2aufdf, BS2aufd, BS2iverb, BS2zkverb, BS2bldupd, True)

            ' CInt(2 ^ 7) is 128. Clearing the bit first means the test below sees it set only if
            ' MBZW_innen sets it, in which case MBZW_innenkorrektur is skipped.
            ALLG_SetzeBit(CSaftmerk.merkmal6, CInt(2 ^ 7), 0)

            MBZW_innen(BS2z.zwbld, BS2zwbld)

            If (Asc_C(CSaftmerk.merkmal6) And 128) = 0 _
            Then MBZW_innenkorrektur(BS2z.zwbld, BS2zwbld)
            '-------------------------------------
        End If

        csFehlerzeile = iFehlerzeile

    End Sub

    ''' <summary>
    ''' Returns the offset between intermediate frame piIdx and the frames it refers to. A deviation
    ''' in the dominant direction wins and is returned negated; otherwise the smallest deviation in
    ''' the other direction is returned, or 0 when no frame matched.
    ''' </summary>
    Public Function MBRA_ZwischenblendrahmenAnpassen_Abzug(piIdx As Short) As Single

#If DEBUG Then
        Dim MeineMethode As MethodBase = MethodBase.GetCurrentMethod
#End If
        Dim iFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6088092

        Dim i As Short

        Dim bKoppelung As Boolean
        Dim eDist As Single   '(orientierter) Abstand
        Dim iSnrBld As Short
        Dim lxBld As Single
        Dim lyBld As Single
        Dim fAbzug As Single
        ' Slot 0 tracks the smallest deviation in one direction, where 100000 means none yet; slot
        ' 1 tracks the largest in the other direction, starting at 0.
        Dim fXYAbzug() As Single = {100000, 0}

        'Bestimme die der gesuchten Geraden vorgeschaltete Blendrahmennummer
        'bzw. die Snr falls der betrachtete Blendrahmen selbst gereiht ist:
        If (Asc_C(BS2zwbld(piIdx).kz) And 16) > 0 Then
            bKoppelung = True
            For i = 1 To BSiz.idbp
                If BSidbp(i).bldnr = piIdx Then
                    iSnrBld = BSidbp(i).pnr + 1000
                    Exit For
                End If
            Next
        Else
            bKoppelung = False
            iSnrBld = piIdx
        End If

        For i = 1 To BS2z.bld
            If BS2bld(i).fz <> "F" Then
                If BS2bld(i).snr = iSnrBld Then
                    If (bKoppelung AndAlso BS2zwbld(piIdx).kurs = BS2bld(i).kurs) OrElse Not bKoppelung Then
                        Select Case BS2zwbld(piIdx).typ
                            ' For type "a" a smaller frame radius is the dominant direction, while
                            ' for the other arc types below a larger one is. Example: differences
                            ' -2 and -4 leave slot 1 at 4.
                            Case "a"
                                fAbzug = BSbogen(BS2bld(i).ptr).radius - BSbogen(BS2zwbld(piIdx).ptr).radius
                                Select Case fAbzug
                                    Case Is < 0
                                        If -fAbzug > fXYAbzug(1) Then
                                            fXYAbzug(1) = -fAbzug
                                        End If
                                    Case 0
                                        ' An exact radius match forces slot 0 to 0, so the result
                                        ' is 0 unless slot 1 is positive.
                                        fXYAbzug(0) = 0
                                    Case Is > 0
                                        If fAbzug < fXYAbzug(0) Then
                                            fXYAbzug(0) = fAbzug
                                        End If
                                End Select
                            Case "l"
                                ' For a line, the distance from the frame's start point to its
                                ' foot on the intermediate line is measured. Vonrechtsoderlinks
                                ' returns -1 for the right side, which feeds slot 1, and any other
                                ' side feeds slot 0; zero distance forces slot 0 to 0.
                                Lot(BS2zwbld(piIdx).aussen.ax, BS2zwbld(piIdx).aussen.ay,
                                    BS2zwbld(piIdx).aussen.ex, BS2zwbld(piIdx).aussen.ey,
                                    BS2bld(i).aussen.ax, BS2bld(i).aussen.ay, lxBld, lyBld)

                                eDist = AbstandAnachB(
                                    BS2bld(i).aussen.ax,
                                    BS2bld(i).aussen.ay,
                                    lxBld,
                                    lyBld)

                                If eDist > 0 Then

                                    Select Case Vonrechtsoderlinks("O", 0,
                                                                BS2zwbld(piIdx).aussen.ax,
                                                                BS2zwbld(piIdx).aussen.ay,
                                                                BS2zwbld(piIdx).aussen.ex,
                                                                BS2zwbld(piIdx).aussen.ey,
                                                                BS2bld(i).aussen.ax,
                                                                BS2bld(i).aussen.ay)
                                        Case -1   'Rechts
                                            If eDist > fXYAbzug(1) Then fXYAbzug(1) = eDist
                                        Case Else    'Links
                                            If eDist < fXYAbzug(0) Then fXYAbzug(0) = eDist
                                    End Select
                                Else
                                    fXYAbzug(0) = 0
                                End If

                            Case Else 'Normal oder Junktin
                                fAbzug = BSbogen(BS2bld(i).ptr).radius - BSbogen(BS2zwbld(piIdx).ptr).radius
                                Select Case fAbzug
                                    Case Is < 0
                                        If -fAbzug < fXYAbzug(0) Then
                                            fXYAbzug(0) = -fAbzug
                                        End If

                                    Case 0
                                        fXYAbzug(0) = 0
                                    Case Is > 0
                                        If fAbzug > fXYAbzug(1) Then
                                            fXYAbzug(1) = fAbzug
                                        End If
                                End Select
                        End Select
                    End If

                End If
            End If
        Next

        ' Example: slot 1 at 5 returns -5, slot 1 at 0 with slot 0 at 3 returns 3, and with
        ' nothing matched the result is 0.
        If fXYAbzug(1) > 0 Then
            MBRA_ZwischenblendrahmenAnpassen_Abzug = -fXYAbzug(1)
        ElseIf fXYAbzug(0) < 100000 Then
            MBRA_ZwischenblendrahmenAnpassen_Abzug = fXYAbzug(0)
        Else
            MBRA_ZwischenblendrahmenAnpassen_Abzug = 0
        End If

        csFehlerzeile = iFehlerzeile

    End Function

End Module
