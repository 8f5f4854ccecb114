Imports Telbetra.Construction.Types

'***************************************************************************
'* MODUL: mzvsti.bas (überarbeitete Originalversion aus Klaestron560)      *
'* INHALT: Standarddatenerzeugung in Array                                 *
'***************************************************************************


''' <summary>
'''Rahmen-Upr in Array line1,line2 Innenansicht
''' </summary>
''' <remarks>siehe CAL_ProfilDaten, CAL_INI_Datei_Lesen</remarks>
Partial Module erf290


    ''' <summary>
    '''Stoff rechts/links in Array
    ''' </summary>
    ''' <param name="piIdx">Blendrahmen-Nr.</param>
    ''' <remarks>
    ''' Aufgerufen von:
    ''' <para>- NC_Programmrumpf</para>
    ''' <para>- VSTA_Profildaten_Profil_Daten_Erstellen</para>
    ''' Aufrufe von:
    ''' <para>- Vorgaengerbld</para>
    ''' <para>- Nachfolgerbld</para>
    ''' <para>- STDK_FalzBld</para>
    ''' <para>- STDK_FalzPfosten</para>
    ''' <para>- Vonrechtsoderlinks</para>
    ''' </remarks>
    Public Sub VSTI_ProfilDaten_Zugabe_Bld_Daten(piIdx As Short)
        ' The caller's error line code is saved, replaced by this routine's own code while it
        ' runs, and restored at the end.
        Dim liFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6037106

        Dim liI As Short
        Dim liBldIdx As Short
        Dim liCase As Short
        Dim liTmp As Short
        Dim lsEckvbTmp As String

        Dim liSys(2) As Short
        Dim liPrsIdx As Short

        Const ERSTE_LAGE As Short = 1

        Const cnB1 As Short = 1
        Dim liaBitMaske(2) As Short

        lsEckvbTmp = String.Empty

        ' Only element 0 is used, and its slots liI - 1 hold the start and the end. Every call
        ' redimensions it, so the previous profile's values are gone and must be read before the
        ' next call.
        ReDim mtZugabeLg(0)
        Initialize(mtZugabeLg)

        ' Innenverbindung
        liaBitMaske(1) = 6   ' 6   ist der Wert für Lage 1 (0000 0110) AND Rahmen_x_eck(x)
        liaBitMaske(2) = 24  '24   ist der Wert für Lage 2 (0001 1000) AND Rahmen_x_eck(x)

        For liI = 1 To 2
            ' Layer 1 tests bits 2 and 4 and layer 2 tests bits 8 and 16, so 4 can only occur for
            ' layer 1 and 16 only for layer 2. When both bits are set (6 or 24) the neighbour
            ' comes from BS1zverb. A single low bit (2 or 8) falls into Case Else and records
            ' nothing.
            liCase = Asc_C(BS1bld(piIdx).kz) And liaBitMaske(liI)
            liBldIdx = BS1bld(piIdx).vbptr(liI)
            Select Case liCase
                ' Eckverbindung mit Blendrahmenverbindung 
                ' Eckverbindung am Füllungsrahmen FF, FL, LF, LL, FFR, FLR, LFR, LLR ** Kz 4 **
                ' Kreuzpunkt Lage 1 und Lage 2
                Case 0, 4, 16
                    lsEckvbTmp = Left(gtSpezDat.sEckvb(liI), 2)
                    Select Case Left(gtSpezDat.sEckvb(liI), 2)
                        ' GS, GK and SD ends take no allowance from a neighbouring frame.
                        Case "GS", "GK", "SD"
                        Case Else
                            ' The start end (layer 1) uses the preceding frame and the end (layer
                            ' 2) the following one.
                            If liI = ERSTE_LAGE Then
                                liTmp = Vorgaengerbld(piIdx, cnB1, BS1bld)
                            Else
                                liTmp = Nachfolgerbld(piIdx, cnB1, BS1bld)
                            End If

                            ' Für Kombination 'SZ aP2E' die gefundene Blendrahmen-Nr. merken
                            If lsEckvbTmp = "SZ" Then
                                mtZugabeLg(0).eGP(liI - cnB1) = BS1bld(liTmp).breite
                            End If
                            'Falzbreite
                            mtZugabeLg(0).eGF(liI - cnB1) = STDK_FalzBld(liTmp, 0, 0, BS1bld(liTmp).stdptr, mtZugabeLg(0).eFF(liI - cnB1), BS1bld, BS1prs)
                    End Select

                    ' Eckverbindung mit Blendrahmen_Pfosten_Riegel 
                    ' Eckverbindung am Füllungsrahmen FF, FL, LF, LL, FFR, FLR, LFR, LLR ** Kz 3 **
                    ' Kreuzpunkt Lage 1 und Lage 2 mit Pfosten_Riegel Kz_x(xptr)
                    ' Kreuzpunkt Lage 1 und Lage 2 mit Blendrahmen x_verb(x).knr
                    ' Kreuzpunkt Lage 1 am Pfosten_Riegel x_verb(x).knr
                Case 6, 24
                    ' snr names the neighbour in two ways. A negative value or one above 1000
                    ' names a mullion or transom profile, and anything from 0 to 1000 names a
                    ' frame. For example, -7 and 1007 both give profile 7 with liTmp 1007, while
                    ' 12 stays frame 12.
                    If BS1zverb(liBldIdx).snr < 0 Then
                        liPrsIdx = Math.Abs(BS1zverb(liBldIdx).snr)
                        liTmp = 1000 + liPrsIdx
                    Else
                        If BS1zverb(liBldIdx).snr > 1000 Then
                            liPrsIdx = BS1zverb(liBldIdx).snr - 1000
                            liTmp = BS1zverb(liBldIdx).snr
                        Else
                            liTmp = BS1zverb(liBldIdx).snr  ' Blendrahmen Profil am Füllungsrahmen-Eck
                        End If
                    End If

                    If liTmp > 1000 Then
                        ' Above 5000 the system pointers of both layers are fetched into liSys
                        ' first. They are read only in the matching branches below.
                        If BS1prs(liPrsIdx).stdptr > 5000 Then
                            ALLG_PRS_KUNST_SystemStdPtrLR(liPrsIdx, BS1z, BS1pfueb, BS1pfteil, liSys, 0, 0, 0)
                        End If

                        ' This is the midpoint of the frame's inner line. The neighbour's side
                        ' relative to it picks the layer: -1 gives layer 1 and anything else layer
                        ' 2.
                        Dim achx As Single = (BS1bld(piIdx).innen.ax + BS1bld(piIdx).innen.ex) / 2
                        Dim achy As Single = (BS1bld(piIdx).innen.ay + BS1bld(piIdx).innen.ey) / 2
                        'Breitenzugabe
                        mtZugabeLg(0).eGP(liI - cnB1) = BS1prs(liPrsIdx).breite

                        If Vonrechtsoderlinks("O", 0, BS1prs(liPrsIdx).koord.ax, BS1prs(liPrsIdx).koord.ay, BS1prs(liPrsIdx).koord.ex, BS1prs(liPrsIdx).koord.ey, achx, achy) = -1 Then
                            If BS1prs(liPrsIdx).stdptr > 5000 Then
                                'Falzbreite
                                mtZugabeLg(0).eGF(liI - cnB1) = STDK_FalzBld(0, liPrsIdx, ERSTE_LAGE, liSys(ERSTE_LAGE), 0, BS1bld, BS1prs)
                            Else
                                'Falzbreite
                                mtZugabeLg(0).eGF(liI - cnB1) = STDK_FalzPfosten(liPrsIdx, ERSTE_LAGE, BS1prs(liPrsIdx).stdptr, mtZugabeLg(0).eGF(liI - cnB1), BS1prs)
                            End If
                        Else
                            If BS1prs(liPrsIdx).stdptr > 5000 Then
                                'Falzbreite
                                mtZugabeLg(0).eGF(liI - cnB1) = STDK_FalzBld(0, liPrsIdx, 2, liSys(2), 0, BS1bld, BS1prs)
                            Else
                                'Falzbreite
                                mtZugabeLg(0).eGF(liI - cnB1) = STDK_FalzPfosten(liPrsIdx, 2, BS1prs(liPrsIdx).stdptr, mtZugabeLg(0).eGF(liI - cnB1), BS1prs)
                            End If
                        End If
                    Else
                        'Breitenzugabe
                        mtZugabeLg(0).eGP(liI - cnB1) = BS1bld(liTmp).breite
                        'Falzbreite
                        mtZugabeLg(0).eGF(liI - cnB1) = STDK_FalzBld(liTmp, 0, 0, BS1bld(liTmp).stdptr, mtZugabeLg(0).eFF(liI - cnB1), BS1bld, BS1prs)
                    End If
                Case Else

            End Select
        Next liI

        csFehlerzeile = liFehlerzeile
    End Sub

    ''' <summary>
    '''Pfosten/Riegel Formeln einlesen
    ''' </summary>
    ''' <param name="piIdx">Pfosten, Riegel, dchse-Nr.</param>
    ''' <remarks>
    ''' Aufgerufen von:
    ''' <para>- CAM_Programmrumpf</para>
    ''' <para>- VSTA_Profildaten_Profil_Daten_Erstellen</para>
    '''  Aufrufe von :
    ''' <para>- VERB_Getauscht</para>
    ''' <para>- STDK_Eckverb_Get</para>
    ''' <para>STDK_HauptprofilFormel</para>
    ''' </remarks>
    Public Sub VSTI_ProfilDaten_Zugabe_PfRie_FormelnLesen(piIdx As Short)
        Dim liFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6037108

        Dim liI As Short
        Dim lsEckvb As String = String.Empty        '1. etcEcken, 2. Wanddicken
        Dim liPrsPtr As Short               'Pointer auf Pfosten_Riegel/Dachsparren
        Dim liPrsStdPtr As Short
        Dim liVerbPtr As Short              'Pointer auf x_verb
        Dim liCase As Short
        Dim liSys As Short
        Dim liaBitMaske(2) As Short '1 = Pfosten_Riegel 2 = Dachsparren
        Dim lbVerb As Boolean  'true wenn Verbinder ausgetauscht wurde

        ' Erste und zweite Lage      Std.PrsProfil

        'Innenverbindung
        liaBitMaske(1) = 3   '3 ist der Wert für Lage x (0000 0011) AND Rahmen_x_eck(x)
        liaBitMaske(2) = 12  '12 ist der Wert für Lage x (0000 1100) AND Rahmen_x_eck(x)

        For liI = 1 To 2
            lsEckvb = ""

            ' Both slots are cleared for each layer, so nothing from the previous profile or the
            ' other layer is left there when the formula lookup runs.
            gtSpezDat.iIdxf(liI) = 0
            gtSpezDat.iEckVbTyp(liI) = 0      'nicht definiert

            liVerbPtr = BS1prs(piIdx).vbptr(liI)

            liCase = Asc_C(BS1prs(piIdx).hz) And liaBitMaske(liI)

            Select Case liCase
                Case 0
                    ' Eckverbindung mit Blendrahmenverbindung 
                    ' Eckverbindung am Füllungsrahmen FF, FL, LF, LL, FFR, FLR, LFR, LLR (Kz = x)
                    liPrsPtr = BS1iverb(liVerbPtr).ptr
                    If liPrsPtr > 0 Then
                        'Eckverbindung holen;     (.Eckverb,Seite)
                        lsEckvb = VERB_Getauscht(STDK_Eckverb_Get(liPrsPtr, 1))
                        ' Bit 4 applies to layer 1 and bit 8 to layer 2, so for example GS becomes
                        ' GSV.
                        If ((Asc_C(BS1prs(piIdx).jz) And 4 * liI) > 0) Then 'Verbinder gegengleich
                            lsEckvb &= "V"
                        End If
                    Else
                        'Keine Eckverbindung definiert dh. nichts machen
                    End If
                Case Else
                    ' Values 1 (layer 1) and 4 (layer 2) take the connection from BS1averb. Every
                    ' other non-zero value (2, 3, 8, 12) takes it from BS1akverb, and bit 128 of
                    ' its kz marks a swapped connector.
                    If liCase = 1 Or liCase = 4 Then
                        ' Eckverbindung mit Blendrahmenverbindung am Blendrahmen
                        ' Pfosten/Riegel am Blendrahmen(.Kz 1; .lage 2), (.Kz 4;  Fixpunkt 1 )
                        liPrsPtr = BS1averb(liVerbPtr).ptr
                        lbVerb = (Asc_C(BS1averb(liVerbPtr).kz) And 128) > 0
                    Else
                        liPrsPtr = BS1akverb(liVerbPtr).ptr
                        lbVerb = (Asc_C(BS1akverb(liVerbPtr).kz) And 128) > 0
                    End If

                    '
                    ' Eckverbindung mit Blendrahmenverbindung
                    ' Pfosten/Riegel am Blendrahmen
                    'Eckverbindung holen; (.Eckverb,Seite)
                    If (liI = 1 AndAlso (Asc_C(BS1prs(piIdx).kz) And 8) = 8) _
                    OrElse (liI = 2 AndAlso (Asc_C(BS1prs(piIdx).kz) And 16) = 16) Then
                        ' BI Prs in Lage 1 und Nase in Lage 1 
                        liSys = 1
                    Else
                        ' The check above gives choice 1 for bit 8 in layer 1 or bit 16 in layer
                        ' 2. This swapped pair gives choice 2.
                        If (liI = 1 AndAlso (Asc_C(BS1prs(piIdx).kz) And 16) = 16) _
                        OrElse (liI = 2 AndAlso (Asc_C(BS1prs(piIdx).kz) And 8) = 8) Then
                            ' BI Prs in Lage 1 und Nase in Lage 2
                            liSys = 2
                        Else
                            Dim liHz As Short = VSTI_ProfilDaten_Zugabe_PfRie_FormelnLesen_LageSonder(piIdx, liVerbPtr)
                            ' LageSonder returns this profile's position (1 or 2) in the special
                            ' profile's pnr pair, or 0 when none is found. liSys then becomes 2, 1
                            ' or 3.
                            liSys = 3 - liHz
                        End If
                    End If

                    ' AndAlso binds tighter than OrElse. Side 1 is read when layer choice 2 meets
                    ' a swapped connector or choice 1 an unswapped one. Every other combination,
                    ' including liSys 3, reads side 2.
                    If liSys = 2 AndAlso lbVerb <> False OrElse liSys = 1 AndAlso lbVerb = False Then
                        lsEckvb = STDK_Eckverb_Get(liPrsPtr, 1)
                    Else
                        lsEckvb = STDK_Eckverb_Get(liPrsPtr, 2)
                    End If
                    ' Bit 1 applies to layer 1 and bit 2 to layer 2.
                    If (Asc_C(BS1prs(piIdx).iz) And liI) > 0 Then  'Eck-Verb. gegengleich
                        lsEckvb &= "F"
                    End If
            End Select

            '
            ' IdxPtr im Array spezdat speichern für den späteren Zugriff in funktion VEDAT_HPDaten
            '
            If BS1prs(piIdx).stdptr > 5000 Then
                ' For stdptr above 5000 the standard pointer comes through BS1pfteil from the
                ' first BS1pfueb entry whose pnr is this profile.
                For liZaehler As Short = 1 To BS1z.pfu
                    If BS1pfueb(liZaehler).pnr = piIdx Then
                        liPrsStdPtr = BS1pfteil(BS1pfueb(liZaehler).tptr).stdptr
                        Exit For
                    End If
                Next
            Else
                liPrsStdPtr = BS1prs(piIdx).stdptr
            End If
            ' The corner code stored after this lookup in gtSpezDat.sEckvb is what
            ' VSTI_ProfilDaten_Zugabe_PfRie_Daten classifies the ends by, so this routine has to
            ' run first for the same profile.
            STDK_HauptprofilFormel(SSKhp(SSKhpv(liPrsStdPtr).iPtrHP).iPtrFormel, lsEckvb, True, SSKhp(SSKhpv(liPrsStdPtr).iPtrHP).sKbez, gtSpezDat.iIdxf(liI), gtSpezDat.iEckVbTyp(liI), gtSpezDat.iIdxAns(liI), 0, 0, 0, 0, "")

            'sEckVb einmal für qsEckvb und einmla für gtSpezDat.sEckvb
            gtSpezDat.sEckvb(liI) = lsEckvb

        Next liI

        csFehlerzeile = liFehlerzeile
    End Sub


    ''' <summary>
    '''Pfosten/Riegel Lagesonder ermitteln
    ''' </summary>
    ''' <remarks>
    ''' Aufgerufen von:
    ''' <para>- VSTI_ProfilDaten_Zugabe_PfRie_FormelnLesen</para>
    ''' </remarks>
    Public Function VSTI_ProfilDaten_Zugabe_PfRie_FormelnLesen_LageSonder(piIdx As Short, piVptr As Short) As Short
        Dim liI As Short
        Dim liK As Short

        Dim liRueck As Short = 0

        Dim liFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6037110

        ' The first special profile on this connection that lists the profile wins.
        For liI = 1 To BSzsondprs
            If BSsondprs(liI).vbptr = piVptr Then
                For liK = 1 To 2
                    If BSsondprs(liI).pnr(liK) = piIdx Then
                        liRueck = liK
                        ' The code is restored before the early return too, so the caller gets its
                        ' code back on either path.
                        csFehlerzeile = liFehlerzeile
                        Return liRueck
                    End If
                Next liK
            End If
        Next liI

        csFehlerzeile = liFehlerzeile
        Return liRueck
    End Function

    ''' <summary>
    '''Pfosten/Riegel in Array
    ''' </summary>
    ''' <param name="piIdx">Pfosten, Riegel, dchse-Nr.</param>
    ''' <remarks>
    ''' Aufgerufen von:
    ''' <para>- CAM_Programmrumpf</para>
    ''' <para>- VSTA_Profildaten_Profil_Daten_Erstellen</para>
    ''' <para>- VSTI_ProfilDaten_Zugabe_Flg_Daten</para>
    ''' <para>- VSTA_Profildaten_Profil_Daten_Erstellen</para>
    ''' Aufrufe von:
    ''' <para>- STDK_Eckverb_Get</para>
    ''' <para>- STDK_FalzBld</para>
    ''' <para>- STDK_FalzPfosten</para>
    ''' <para>- Vonrechtsoderlinks</para>
    ''' </remarks>
    Public Sub VSTI_ProfilDaten_Zugabe_PfRie_Daten(piIdx As Short)
        Dim liFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6037112

        Dim liI As Short             ' Laufvariable
        Dim liK As Short
        Dim liCase As Short          ' SelectOption
        Dim liVerbPtr As Short       ' Pointer auf .averb

        Dim liSys(2) As Short
        Dim liPrsIdx As Short      ' Pfosten_Riegel- bzw. Blendrahmen-Pointer
        Dim liSonderIdx As Short
        Const cnPrs1 As Short = 1  'Pfosten, Riegel, Dachsparren

        Dim liaBitMaske(2) As Short '1 = Blendrahmen, 2 = Pfosten_Riegel
        Dim naSonderSys(2) As Short

        Dim lgBreite As Single
        Dim lgf As Single
        Dim lgp As Single

        ReDim mtZugabeLg(0)
        Initialize(mtZugabeLg)

        'Bitmaske: Innenverbindung
        liaBitMaske(1) = 3   '3   ist der Wert für Lage 1 (0000 0011) AND Rahmen_x_eck(x)
        liaBitMaske(2) = 12  '12  ist der Wert für Lage 2 (0000 1100) AND Rahmen_x_eck(x)

        For liI = 1 To 2

            liCase = Asc_C(BS1prs(piIdx).hz) And liaBitMaske(liI)
            liVerbPtr = BS1prs(piIdx).vbptr(liI)

            'Nicht definierte Eckverbindung bedeutet:
            'Bei Innenverbindungen normale BIR oder Standartverbindungen des Dachsparren
            Select Case Left$(gtSpezDat.sEckvb(liI), 2)
                ' Ends whose corner code starts with GS, GK, SD or WS take no allowance.
                Case "GS", "GK", "SD", "WS"
                Case Else
                    ' Only an inner connection, with no bit of this layer's mask set, gets
                    ' allowances here.
                    If liCase = 0 Then
                        'nur wenn keine Festigungsnut
                        If Left$(gtSpezDat.sEckvb(liI), 2) = "KS" Then
                            mtZugabeLg(0).eEP(liI - cnPrs1) = BS1prs(piIdx).breite
                        End If

                        naSonderSys(1) = BS1iverb(liVerbPtr).tnr(1)
                        naSonderSys(2) = BS1iverb(liVerbPtr).tnr(2)

                        'Sonderfall
                        If (naSonderSys(1) = naSonderSys(2)) Then
                            liSonderIdx = 1
                        Else
                            liSonderIdx = 2    'für mehrere StdPrs am Sonder-Prs
                        End If

                        For liK = 1 To liSonderIdx
                            ' Above 1000 means profile number plus 1000, so 1004 is profile 4.
                            ' Anything else is a frame number.
                            If naSonderSys(liK) > 1000 Then  'Sonderfall
                                liPrsIdx = naSonderSys(liK) - 1000

                                If BS1prs(liPrsIdx).stdptr > 5000 Then
                                    ALLG_PRS_KUNST_SystemStdPtrLR(liPrsIdx, BS1z, BS1pfueb, BS1pfteil, liSys, 0, 0, 0)
                                End If

                                'Breitenzugabe
                                lgBreite = BS1prs(liPrsIdx).breite

                                ' The side is judged against the midpoint of this profile's own
                                ' line. A result of -1 reads the layer 1 rebate, and anything else
                                ' reads layer 2.
                                Dim achx As Single = (BS1prs(piIdx).koord.ax + BS1prs(piIdx).koord.ex) / 2
                                Dim achy As Single = (BS1prs(piIdx).koord.ay + BS1prs(piIdx).koord.ey) / 2

                                If Vonrechtsoderlinks("O", 0, BS1prs(liPrsIdx).koord.ax, BS1prs(liPrsIdx).koord.ay, BS1prs(liPrsIdx).koord.ex, BS1prs(liPrsIdx).koord.ey, achx, achy) = -1 Then
                                    If BS1prs(liPrsIdx).stdptr > 5000 Then
                                        'Falzbreite
                                        lgf = STDK_FalzBld(0, liPrsIdx, 1, liSys(1), 0, BS1bld, BS1prs)
                                    Else
                                        'Falzbreite
                                        lgf = STDK_FalzPfosten(liPrsIdx, 1, BS1prs(liPrsIdx).stdptr, lgp, BS1prs)
                                    End If
                                Else
                                    If BS1prs(liPrsIdx).stdptr > 5000 Then
                                        'Falzbreite
                                        lgf = STDK_FalzBld(0, liPrsIdx, 2, liSys(2), 0, BS1bld, BS1prs)
                                    Else
                                        'Falzbreite
                                        lgf = STDK_FalzPfosten(liPrsIdx, 2, BS1prs(liPrsIdx).stdptr, lgp, BS1prs)
                                    End If

                                End If
                            Else
                                'Breitenzugabe
                                liPrsIdx = naSonderSys(liK)
                                lgBreite = BS1bld(liPrsIdx).breite

                                'Falzbreite
                                lgf = STDK_FalzBld(liPrsIdx, 0, 0, BS1bld(liPrsIdx).stdptr, lgp, BS1bld, BS1prs)
                            End If

                            'für Sonder-Prs(z.Bsp Reihenhaus) 2 Prs möglich
                            'weicheren der beiden Profile nehmen
                            If lgBreite > mtZugabeLg(0).eGP(liI - cnPrs1) Then
                                mtZugabeLg(0).eGP(liI - cnPrs1) = lgBreite
                            End If
                            If lgf > mtZugabeLg(0).eGF(liI - cnPrs1) Then
                                mtZugabeLg(0).eGF(liI - cnPrs1) = lgf
                            End If
                            If lgp > mtZugabeLg(0).eFF(liI - cnPrs1) Then
                                mtZugabeLg(0).eFF(liI - cnPrs1) = lgp
                            End If
                        Next liK
                    End If
                End Select
        Next liI

        csFehlerzeile = liFehlerzeile
    End Sub

    ''' <summary>
    '''Flügel Formeln einlesen
    ''' </summary>
    ''' <param name="piIdx">Fügel-Nr.</param>
    ''' <remarks>
    ''' Aufgerufen von:
    ''' <para>- CAM_Programmrumpf</para>
    ''' <para>- VSTA_Profildaten_Profil_Daten_Erstellen</para>
    ''' Aufrufe von:
    ''' <para>- VERB_Getauscht</para>
    ''' <para>- STDK_Eckverb_Get</para>
    ''' <para>- STDK_HauptprofilFormel</para>
    ''' </remarks>
    Public Sub VSTI_ProfilDaten_Zugabe_Flg_FormelnLesen(piIdx As Short)
        Dim liFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6037114

        Dim liI As Short
        Dim lsEckvb As String = String.Empty       '1. etcEcken, 2. Wanddicken
        Dim liPrsPtr As Short              'Pointer auf Flügel
        Dim liFlgStdPtr As Short
        Dim liCase As Short
        Dim liVerbtr As Short              'Pointer auf Verbinder
        Dim liaBitMaske(2) As Short '8 = x_verb(y).knr, 16 = plfv(z).prsnr
        Dim lbVerb As Boolean  'true wenn Verbinder ausgetauscht wurde

        ' Innenverbindung x_verb( ).knr und pfenster( ).prsnr 
        ' nur am Flügel

        liaBitMaske(1) = 8
        liaBitMaske(2) = 16

        For liI = 1 To 2
            lsEckvb = ""

            ' For these Short slots Nothing means 0.
            gtSpezDat.iIdxf(liI) = Nothing
            gtSpezDat.iEckVbTyp(liI) = Nothing     'nicht definiert!
            liVerbtr = BS1felds(piIdx).vbptr(liI)
            ' Mask 8 for layer 1 and 16 for layer 2 leave only 0 or the mask value, so Case 0, 8,
            ' 16 always matches.
            liCase = (Asc_C(BS1felds(piIdx).kz) And liaBitMaske(liI))
            Select Case liCase
                Case 0, 8, 16
                    ' A clear bit takes the connection from BS1averb and a set bit from BS1akverb.
                    ' Bit 128 of its kz marks a swapped connector.
                    If liCase = 0 Then
                        liPrsPtr = BS1averb(liVerbtr).ptr
                        lbVerb = (Asc_C(BS1averb(liVerbtr).kz) And 128) <> 0
                    Else
                        liPrsPtr = BS1akverb(liVerbtr).ptr
                        lbVerb = (Asc_C(BS1akverb(liVerbtr).kz) And 128) <> 0
                    End If

                    If liPrsPtr > 0 Then

                        ' Side 1 is read for layer 1 unswapped or layer 2 swapped, and side 2
                        ' otherwise.
                        If (liI = 2 AndAlso lbVerb <> False OrElse liI = 1 AndAlso lbVerb = False) Then
                            lsEckvb = VERB_Getauscht(STDK_Eckverb_Get(liPrsPtr, 1))
                        Else
                            lsEckvb = VERB_Getauscht(STDK_Eckverb_Get(liPrsPtr, 2))
                        End If

                        ' The F suffix goes only on an exact GS or GK, tested after
                        ' VERB_Getauscht. Bit 1 applies to layer 1 and bit 2 to layer 2.
                        If lsEckvb = "GS" OrElse lsEckvb = "GK" Then   'BI-Richtung 
                            If (Asc_C(BS1felds(piIdx).hz) And liI) > 0 Then  'Eck-Verb. gegengleich / dim. Uterschied Bld/Flg
                                lsEckvb &= "F"
                            End If
                        End If
                    End If
            End Select
            '
            'IdxPtr im Array spezdat speichern für den späteren Zugriff in funktion
            'VEDAT_HPDaten
            '
            liFlgStdPtr = BS1felds(piIdx).stdptr
            STDK_HauptprofilFormel(SSKhp(SSKhpv(liFlgStdPtr).iPtrHP).iPtrFormel, lsEckvb, True, SSKhp(SSKhpv(liFlgStdPtr).iPtrHP).sKbez, gtSpezDat.iIdxf(liI), gtSpezDat.iEckVbTyp(liI), gtSpezDat.iIdxAns(liI), 0, 0, 0, 0, "")

            'sEckVb einmal für qsEckvb und einmla für gtSpezDat.sEckvb
            gtSpezDat.sEckvb(liI) = lsEckvb
        Next liI

        csFehlerzeile = liFehlerzeile
    End Sub

    ''' <summary>
    '''Flügel Listeninhalt-Daten in Array
    ''' </summary>
    ''' <param name="piIdx">Flügel-Nr.</param>
    ''' <remarks>
    ''' Aufgerufen von:
    ''' <para>- CAM_Programmrumpf</para>
    ''' <para>- VSTA_Profildaten_Profil_Daten_Erstellen</para>
    ''' Aufrufe von:
    ''' <para>- ScanArray</para>
    ''' <para>- Vorgaengerflg</para>
    ''' <para>- Nachfolgerflg</para>
    ''' <para>- VERB_Getauscht</para>
    ''' </remarks>
    Public Sub VSTI_ProfilDaten_Zugabe_Flg_Daten(piIdx As Short)
        Dim liFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6037116

        Dim liI As Short            ' Laufvariable
        Dim liCase As Short         ' SelectOption
        Dim liFlgIdx As Short       ' Flügel-Pointer auf .vbptrX
        Const cnFlg1 As Short = 1  'Flügel 1., 2.
        Dim liaBitMaske(2) As Short '8 = x_verb(y).knr, 16 = plfv(z).prsnr
        '
        Dim lsEckvb As String = String.Empty       'Eckverbindung für Blendrahmen, Flügel

        ReDim mtZugabeLg(0)
        Initialize(mtZugabeLg)

        liaBitMaske(1) = 8
        liaBitMaske(2) = 16

        'Innenverbindung x_verb( ).knr und pfenster( ).prsnr 
        'nur am Flügel

        For liI = 1 To 2
            ' As in the formula routine, this mask always yields 0, 8 or 16, so the outer Case
            ' always matches.
            liCase = Asc_C(BS1felds(piIdx).kz) And liaBitMaske(liI)
            liFlgIdx = BS1felds(piIdx).vbptr(liI)
            Select Case liCase
                ' Stdk. des Flügelprofil an der Gehrung
                Case 0, 8, 16
                    ' Only the first two characters are kept, so any code starting with SZ counts
                    ' as SZ below.
                    lsEckvb = Left$(gtSpezDat.sEckvb(liI), 2)
                    Select Case lsEckvb
                        Case "GS", "GK", "SD"

                        Case Else
                            ' The start end looks at the preceding sash and the end at the
                            ' following one.
                            If liI = 1 Then
                                liFlgIdx = Vorgaengerflg(piIdx, 2, BS1felds)
                            Else
                                liFlgIdx = Nachfolgerflg(piIdx, 2, BS1felds, False)
                            End If

                            'Für Kombination 'SZ aP2E' die gefundene Flügel-Nr. merken
                            If lsEckvb = "SZ" Then
                                mtZugabeLg(0).eGP(liI - cnFlg1) = BS1felds(liFlgIdx).breite
                            End If

                            ' Both rebate values come from the first rebate entry of the
                            ' neighbouring sash's main profile.
                            mtZugabeLg(0).eGF(liI - cnFlg1) = SSKhpfakz(SSKhp(SSKhpv(BS1felds(liFlgIdx).stdptr).iPtrHP).iPtrFalzKz(1)).eVgFalz
                            mtZugabeLg(0).eFF(liI - cnFlg1) = SSKhpfakz(SSKhp(SSKhpv(BS1felds(liFlgIdx).stdptr).iPtrHP).iPtrFalzKz(1)).eVgFalzFormel
                    End Select  'Case ^lsEckvb
            End Select
        Next liI

        csFehlerzeile = liFehlerzeile
    End Sub


    ''' <summary>
    '''Einlegteile Formeln einlesen
    ''' </summary>
    ''' <param name="piIdx">Einlegteile, Vorsetzer-Nr.</param>
    ''' <param name="BS0einl">Einlegteile</param>
    ''' <remarks>
    ''' Aufgerufen von:
    ''' <para>- CAM_Programmrumpf</para>
    ''' <para>- VSTA_Profildaten_Profil_Daten_Erstellen</para>
    ''' <para>- VSTA_Profildaten_FG_Daten_Vorsetzer_Eckverbindung_FÜllung_BLd_Riegel </para>
    ''' Aufrufe von:
    ''' <para>- VERB_Getauscht</para>
    ''' <para>- STDK_Eckverb_Get</para>
    ''' <para>- STDK_HauptprofilFormel</para>
    ''' </remarks>
    Public Sub VSTI_ProfilDaten_Zugabe_Einl_FormelnLesen(piIdx As Short, ByRef BS0einl() As teinleger)
        Dim liFehlerzeile As Integer = csFehlerzeile
        csFehlerzeile = 6037118

        Dim liI As Short
        Dim lsEckvb As String = String.Empty        '1. etcEcken, 2. Wanddicken

        Dim liEinlStdPtr As Short
        Dim liCase As Short

        ' Innenverbindung
        ' eck(2)

        For liI = 1 To 2
            lsEckvb = ""

            gtSpezDat.iIdxf(liI) = Nothing
            gtSpezDat.iEckVbTyp(liI) = Nothing      'nicht definiert

            ' The character code of eck is itself the connection pointer, and 0 skips the lookup.
            ' Inserted profiles always read side 1.
            liCase = Asc_C(BS0einl(piIdx).eck(liI))  'Eckverbindung holen      (.Eckverb,Seite)

            If liCase > 0 Then
                ' Eckverbindung am Füllungsrahmen/Flügel 

                lsEckvb = VERB_Getauscht(STDK_Eckverb_Get(liCase, 1))

                If lsEckvb = "GS" Or lsEckvb = "GK" Then
                    ' Bit 2 applies to layer 1 and bit 4 to layer 2. Only GS and GK get the F
                    ' suffix.
                    If (Asc_C(BS0einl(piIdx).kz) And liI * 2) > 0 Then  'Eck-Verb. gegengleich
                        lsEckvb &= "F"
                    End If
                End If
            Else
                ' Einlegteil am Füllungsrahmen -> Eckverbindung in x_verb() FF, FL, LF, LL
                ' Nicht definierte Eckverbindung imme PBR
            End If

            '
            'IdxPtr im Array spezdat speichern für den späteren Zugriff in funktion
            'VEDAT_HPDaten
            '
            liEinlStdPtr = BS0einl(piIdx).stdptr
            STDK_HauptprofilFormel(SSKhp(SSKhpv(liEinlStdPtr).iPtrHP).iPtrFormel, lsEckvb, True, SSKhp(SSKhpv(liEinlStdPtr).iPtrHP).sKbez, gtSpezDat.iIdxf(liI), gtSpezDat.iEckVbTyp(liI), gtSpezDat.iIdxAns(liI), 0, 0, 0, 0, "")

            'sEckVb einmal für lsEckVb und einmla für gtSpezDat.sEckvb
            gtSpezDat.sEckvb(liI) = lsEckvb
        Next liI

        csFehlerzeile = liFehlerzeile
    End Sub

End Module
