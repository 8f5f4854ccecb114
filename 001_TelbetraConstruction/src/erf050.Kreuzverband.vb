' Checks the construction data for conditions that are reported through the shared error list:
' fold-change marks on ring elements and profiles, and, in subdivision and infill entries,
' main-position formulas whose Verbund text matches the one read for the entry and whose BP entry
' starts with "G". Each routine saves the shared csFehlerzeile, sets its own value while it runs
' and restores it on every exit path. Each check first clears its error class with
' ALLG_FEHL_loeschen and then adds errors with ALLG_FEHL_aufnehmen, so results from an earlier run
' are removed even when the check exits early. PLSB_EINL_BGrp calls PLSB_EINL_PruefeBGrp once for
' each field in BSfeldueb, and a second time for the Verbund part of fields that have one.
Option Strict Off
Option Explicit On

Imports Telbetra.Construction.Framework
Imports Telbetra.Construction.Framework.Base
Imports Telbetra.Construction.Framework.PI45_FirmenDat
Imports Telbetra.Construction.Gateways.PI_ArbeitbuchGateway
Imports Telbetra.Construction.Gateways.PI_AussenMasseGateway
Imports Telbetra.Framework.Caching
Imports Telbetra.Framework.Data

Partial Module erf050

    '^A+ **********************************************************************
    Public Sub PLSB_Falzwechsel()
        '*--------------------------------------------------------------------------*
        '* Prg_ID: PR050_14
        '* Sub-Prg-Aufruf: PR050_XX
        '*--------------------------------------------------------------------------*
        Dim ebene As Short, rang As Short
        Dim f As Short, flag As Short
        Dim klno As Short
        Dim bld_g2 As Short

        Dim iSaveFehlerzeile As Integer
        Dim szFehlerTextInFeld As String

        iSaveFehlerzeile = csFehlerzeile
        csFehlerzeile = 6015088

        szFehlerTextInFeld = String.Empty

        klno = ALLG_FEHL_KlassNr(23, 6)
        ' Old 5038 entries are cleared before the user's bStatusFalzwechsel switch is checked, so
        ' switching the check off also removes earlier results.
        ALLG_FEHL_loeschen(5, klno, klno, 0, 5038)

        If Not Publicg.gtBenutzer.bStatusFalzwechsel Then
            csFehlerzeile = iSaveFehlerzeile
            Exit Sub
        End If

        ' Each BS1bldueb entry points at the start of a ring of BS1bld elements that are linked by
        ' Nachfolgerbld; if the start has kz bit 1 set, the walk begins at its successor, and that
        ' successor also becomes the stop mark.
        For f = 1 To BS1z.bldueb
            bld_g2 = BS1bldueb(f).ptr
            ebene = bld_g2
            If (Asc_C(BS1bld(ebene).kz) And 1) = 1 Then
                flag = 1
                ebene = Nachfolgerbld(ebene, flag, BS1bld)
                bld_g2 = ebene
            End If
            ' The loop visits each element of the ring and stops when Nachfolgerbld comes back to
            ' bld_g2; flag is set to 1 again before every call.
            Do
                ' An element is reported only when kz bit 64 is clear, stdptr is below 1000 and
                ' bit 2 of its iFalzwechsel entry is set; its ring index is passed as the error
                ' position.
                If (Asc_C(BS1bld(ebene).kz) And 64) = 0 Then
                    If BS1bld(ebene).stdptr < 1000 Then
                        If (BS1AnlfIdxBld(ebene).iFalzwechsel And 2) > 0 Then
                            ALLG_FEHL_aufnehmen(1, klno, ebene, "", 5038, False)
                        End If
                    End If
                End If
                flag = 1
                ebene = Nachfolgerbld(ebene, flag, BS1bld)
            Loop Until ebene = bld_g2
        Next

        ' In the second pass only profiles are checked whose kz has none of the bits 1, 4 or 32
        ' set, which together make mask 37.
        For ebene = 1 To BS1z.PRS
            If (Asc_C(BS1prs(ebene).kz) And 37) = 0 Then
                ' The marker text is reset for each profile, and Mid overwrites single characters
                ' without changing its length, so an unchanged " / " means no rank has the mark.
                szFehlerTextInFeld = " / "
                For rang = 1 To 2
                    ' BS1AnlfIdxPf holds two entries per profile: for ebene 3, rang 1 reads index
                    ' 5 and rang 2 reads index 6.
                    If (BS1AnlfIdxPf((ebene - 1) * 2 + rang).iFalzwechsel And 2) > 0 Then ' Falzwechselkennzeichen
                        ' Rang 1 writes position 1 and rang 2 writes position 3, which gives "-/
                        ' ", " /-" or "-/-".
                        Mid(szFehlerTextInFeld, (rang - 1) * 2 + 1, 1) = "-"
                    End If
                Next
                If szFehlerTextInFeld <> " / " Then
                    ' Profile errors are recorded at 1000 plus the profile index, and the marker
                    ' text shows which ranks are affected.
                    ALLG_FEHL_aufnehmen(1, klno, 1000 + ebene, szFehlerTextInFeld, 5038, False)
                End If
            End If
        Next

        '^A S+
        csFehlerzeile = iSaveFehlerzeile
    End Sub

    '^A+ **********************************************************************
    Public Sub PLSB_AUFD_PruefeBGrp()
        '/*-------------------------------------------------------------------
        '* Prüft Rahmenaufteilung auf Bestückungsgruppe die als
        '* Kreuzverband-Bestückungsgruppe definiert ist.
        '*
        '*-------------------------------------------------------------------
        Dim c As Short, f As Short, i As Short

        Dim iSaveFehlerzeile As Integer

        Dim iBpPtr As Short

        Dim iHP As Short

        Dim iIV1 As Short
        Dim bFoundInZkverb As Boolean

        Dim szErrorText As String

        Dim iKlassNr As Short
        Dim iFeldTypeNr As Short

        iSaveFehlerzeile = csFehlerzeile
        csFehlerzeile = 6015090


        iFeldTypeNr = 3
        ' Field type 3 gives the class argument 23; old 8090 entries are cleared before the
        ' emptiness test below.
        iKlassNr = ALLG_FEHL_KlassNr(20 + iFeldTypeNr, 13)
        ALLG_FEHL_loeschen(5, iKlassNr, iKlassNr, 0, 8090)

        If (BS1z.AUFD = 0 Or BS1z.aufdf = 0) Then
            csFehlerzeile = iSaveFehlerzeile
            Exit Sub
        End If

        szErrorText = String.Empty
        For c = 1 To BS1z.aufdf
            'Stand 21.06.99
            If BS1aufdf(c) > 0 Then
                ' Only entries with kz bit 8 clear whose standard position has at least one BP are
                ' scanned.
                If (Asc_C(BS1aufd(BS1aufdf(c)).kz) And 8) = 0 AndAlso SSKhpv(BS1aufd(BS1aufdf(c)).stdptr).iBpanz > 0 Then
                    For f = 1 To 2
                        '---------------------------------------------------------------
                        '-Lesen der Daten aus Verbundnummerfeld
                        PLSB_AUFD_PruefeGehrung_DatenAusVerb(BS1aufdf(c), f, bFoundInZkverb, 0, szErrorText, BS1aufd, BS1iverb, BS1zkverb)
                        ' The BP scan runs only when the reader found no match in BS1zkverb.
                        If bFoundInZkverb = False Then
                            'Schleife über alle BP's der übergebenen HP
                            For i = 1 To SSKhpv(BS1aufd(BS1aufdf(c)).stdptr).iBpanz
                                ' The BPs of one position lie next to each other from iBpptr:
                                ' iBpptr 40 with iBpanz 3 visits 40, 41 and 42, and the formula
                                ' entries follow the same pattern from iPtrFormel.
                                iBpPtr = SSKhpv(BS1aufd(BS1aufdf(c)).stdptr).iBpptr + (i - 1)
                                For iIV1 = 1 To SSKbp(iBpPtr).iAnzFormel
                                    iHP = SSKbp(iBpPtr).iPtrFormel + iIV1 - 1
                                    If SSKbpf(iHP).sVerbGP = szErrorText Then
                                        ' A hit needs the same sVerbGP text and a "G" as the first
                                        ' character of either sVerbBp(0,0) or sVerbBp(0,1).
                                        If (Left(SSKbpf(iHP).sVerbBp(0, 0), 1) = "G") Or (Left(SSKbpf(iHP).sVerbBp(0, 1), 1) = "G") Then
                                            ' The first hit records a single 8090 entry at
                                            ' position 0 and ends the whole check, so at most one
                                            ' such error is added per call.
                                            ALLG_FEHL_aufnehmen(1, iKlassNr, 0, "", 8090, False)
                                            csFehlerzeile = iSaveFehlerzeile
                                            Exit Sub
                                        End If
                                    End If
                                Next iIV1
                            Next i
                        End If
                    Next f
                End If
            End If
        Next c
        csFehlerzeile = iSaveFehlerzeile

        '^A S+
    End Sub

    '^A+ **********************************************************************
    Public Sub PLSB_EINL_BGrp()
        '/*-------------------------------------------------------------------
        '* Prüft Einteilung auf Bestückungsgruppe die als
        '* Kreuzverband-Bestückungsgruppe definiert ist.
        '*
        '*-------------------------------------------------------------------
        Dim c As Short
        Dim bistVerbund As Boolean

        Dim iSaveFehlerzeile As Integer

        iSaveFehlerzeile = csFehlerzeile
        csFehlerzeile = 6015092

        For c = 1 To BSz.feldueb
            ' bistVerbund is passed ByRef, so it is set again before each call rather than carried
            ' over from the previous field.
            bistVerbund = False
            PLSB_EINL_PruefeBGrp(c, bistVerbund)
            'Verbundteil auch prüfen.
            If Asc_C(BSfeldueb(c).kz) > 90 Then ' VERBUND!
                bistVerbund = True
                PLSB_EINL_PruefeBGrp(c, bistVerbund)
            End If

        Next c
        csFehlerzeile = iSaveFehlerzeile
    End Sub

    '^A+ **********************************************************************
    Public Sub PLSB_EINL_PruefeBGrp(ByRef piFeldNr As Short, ByRef pbVerbund As Boolean)
        '/*-------------------------------------------------------------------
        '* Prüft Einteilung auf Bestückungsgruppe die als
        '* Kreuzverband-Bestückungsgruppe definiert ist.
        '*
        '*-------------------------------------------------------------------
        Dim c As Short, f As Short, i As Short

        Dim iSaveFehlerzeile As Integer

        Dim iBpPtr As Short

        Dim iHP As Short
        Dim iIV1 As Short
        Dim bFoundInZkverb As Boolean

        Dim szErrorText As String
        Dim iKlassNr As Short
        Dim iFeldTypeNr As Short

        Dim szEbeneRang As String

        Dim iVerbundMaske As Short

        iSaveFehlerzeile = csFehlerzeile
        csFehlerzeile = 6015094

        szErrorText = String.Empty
        szEbeneRang = String.Empty

        ' pbVerbund selects both the error class, with field type 7 or 5 giving the class argument
        ' 37 or 35, and the kz mask that picks the entries.
        If pbVerbund Then
            iFeldTypeNr = 7
            iVerbundMaske = 128
        Else
            iFeldTypeNr = 5
            iVerbundMaske = 0
        End If

        iKlassNr = ALLG_FEHL_KlassNr(30 + iFeldTypeNr, 59)
        ' Clearing is limited to this class and piFeldNr, so the normal part and the Verbund part
        ' of each field keep separate 8091 results.
        ALLG_FEHL_loeschen(7, iKlassNr, iKlassNr, piFeldNr, 8091)

        If (BS1fz.einl = 0 Or BS1fz.einlf = 0) Then
            csFehlerzeile = iSaveFehlerzeile
            Exit Sub
        End If

        ' The key joins ebene and rang as text, so ebene 2 with rang 1 gives "21"; only einl
        ' entries that produce the same text are checked.
        szEbeneRang = CStr(BSfeldueb(piFeldNr).ebene) & CStr(BSfeldueb(piFeldNr).rang)
        For c = 1 To BS1fz.einlf
            'Stand 06.03.97  neue Verbund-KZ.
            'Stand 21.06.99
            If BS1einlf(c) > 0 Then
                'Stand 06.03.97  neue Verbund-KZ.
                If szEbeneRang = CStr(BS1einl(BS1einlf(c)).ebene) & CStr(BS1einl(BS1einlf(c)).rang) Then
                    ' With mask 0 only entries with kz bit 128 clear qualify, and with mask 128
                    ' only entries with that bit set.
                    If (Asc_C(BS1einl(BS1einlf(c)).kz) And 128) = iVerbundMaske Then
                        If SSKhpv(BS1einl(BS1einlf(c)).stdptr).iBpanz > 0 Then
                            For f = 1 To 2
                                '---------------------------------------------------------------
                                '-Lesen der Daten aus Verbundnummerfeld
                                PLSB_EINL_PruefeGehrung_DatenAusVerb(BS1einlf(c), f, bFoundInZkverb, False, 0, szErrorText, BS1einl, BS1iverb)
                                If bFoundInZkverb = False Then
                                    'Schleife über alle BP's der übergebenen HP
                                    For i = 1 To SSKhpv(BS1einl(BS1einlf(c)).stdptr).iBpanz
                                        iBpPtr = SSKhpv(BS1einl(BS1einlf(c)).stdptr).iBpptr + (i - 1)

                                        'HP's eines SSKbp
                                        For iIV1 = 1 To SSKbp(iBpPtr).iAnzFormel
                                            iHP = SSKbp(iBpPtr).iPtrFormel + iIV1 - 1
                                            If SSKbpf(iHP).sVerbGP = szErrorText Then
                                                '^A+ --------Bestückungsgruppe der Hauptposition auch als Kreuzverbandgruppe definiert
                                                If (Left(SSKbpf(iHP).sVerbBp(0, 0), 1) = "G") Or (Left(SSKbpf(iHP).sVerbBp(0, 1), 1) = "G") Then
                                                    ' The error is recorded at position 0, not at
                                                    ' piFeldNr, and the first hit ends the check for
                                                    ' this field part.
                                                    ALLG_FEHL_aufnehmen(1, iKlassNr, 0, "", 8091, False)
                                                    csFehlerzeile = iSaveFehlerzeile
                                                    Exit Sub
                                                End If
                                            End If
                                        Next iIV1
                                    Next i

                                End If
                            Next f
                        End If
                    End If
                End If
            End If
        Next c
        csFehlerzeile = iSaveFehlerzeile

        '^A S+
    End Sub

End Module
