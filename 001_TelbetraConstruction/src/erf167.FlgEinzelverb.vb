' Plans where a sash field (piN) meets a reference field (piK) at a corner connection (piBitwert
' 0, table BS0averb) or a cross connection (piBitwert 8 or 16, table BS0akverb). It takes a
' connection type digit from the entry's ptr in SSHfeckvb or SSKeckvb, or directly from psEckPtr,
' and joins it with a one-character flag from bit 128 of the entry's kz to form a two-character
' key. Each key selects a fixed sequence of SKO_verblinie and SKO_IAANS_Flgverbindung calls that
' share tVBpunkt, ptGesamt, peUmdreh and ptPkopf. The global csFehlerzeile is set to 6050030 on
' entry and restored on each of the four exit paths.
Imports Telbetra.Construction.Types
Imports Telbetra.Construction.Text

Partial Public Module erf167
    '******************************************************************************************'
    '*** Prozedur SKO_flgeinzelverb
    '******************************************************************************************'
    '
    '*** optimierte Schnittkörperberechnung: Einzelflügel- oder Gehrungsverbindung bestimmen
    '*** und positionieren
    '
    '*** Parameter : pbFluegelSichtbar : bestimmt, ob Flügelvorschrift abgefragt wird
    '                piInd            : Indikator, ob Feld polufstb (piInd = 1) oder
    '                                   pmontfst (piInd = 2) bearbeitet wird
    '                psKz             : Schlüsselbegriff allg. Kz oder HSchK deren Planung
    '                                   geplant werden soll
    '                piK              : Ind. des Feldes, auf das andere bezogen wird
    '                piN              : Ind. des neuen Feldes
    '                psEckPtr         : Spezifizierung der zu planenden Eckverbindung
    '                piVbptr          : Eckverbindungszeiger bzw. --index
    '                piBitwert        : Art der Verbindung (0 = Eckverbindung,
    '                                   8 / 16 = Kreuzverbindung)
    '
    '                ptGesamt         : Transformationsstruktur (in und out)
    '                peUmdreh         : Umdrehrichtung der Transformation
    '                ptPkopf          : Prototypenkopf / Verbindungszeiger werden retour
    '                                   gegeben und kumulativ allozierter Speicher wird
    '                                   in dieser Struktur gespeichert
    '                BS0felds()      : Felddaten des Artikels
    '                BS0averb()      : Artikel-Eckverbindungen
    '                BS0akverb()     : Artikel-Kreuzverbindungen
    '
    '*** Rufe          : SKO_IAANS_Flgverbindung, SKO_verblinie, Asc_C, UCase
    '
    '******************************************************************************************'
    '*
    Public Sub SKO_flgeinzelverb(ByRef pbFluegelSichtbar As Boolean, ByRef piInd As Short, ByVal psKz As String, ByRef piK As Short, ByRef piN As Short,
                                 ByRef psEckPtr As String, ByRef piVbptr As Short, ByRef piBitwert As Short, ByRef ptGesamt As echtkoord, ByRef peUmdreh As Single,
                                 ByRef ptPkopf As pufferheader, ByRef BS0felds() As Tfeldseite, ByRef BS0averb() As Taverbindung, ByRef BS0akverb() As Takverbindung)
        '
        Dim iBezugKnr As Short
        ' The caller's csFehlerzeile is saved so that the three early Exit Sub branches and the
        ' normal end can all put it back after this routine has marked itself.
        Dim iFehlerzeileAlt As Integer = csFehlerzeile
        csFehlerzeile = 6050030
        '
        Dim tVBpunkt As New echtkoord
        ' sFlwlk holds the connection type digit and sHzuwachs the flag taken from bit 128 of kz;
        ' their concatenation is the key of both Select blocks below.
        Dim sHzuwachs As FixedString = New FixedString(1)
        Dim sFlwlk As FixedString = New FixedString(1)
        '
        Dim iVRh1 As Short
        Dim iVRNRalt As Short
        Dim iVRalt As Short
        Dim iKVKnr As Short
        ' True when bit 32 of the cross connection's kz is clear; it chooses between the two point
        ' sequences of the cross "51"/"40" case.
        Dim bKVbakverb As Boolean
        ' Stays True unless bit 16 of a cross connection's kz is set; only the cross branches read
        ' it, to add the extra -iVzN lines.
        Dim bDrucken As Boolean
        ' True when bit 64 of the cross connection's kz is clear; it chooses between the two point
        ' sequences of the cross "41"/"50" case.
        Dim bUnsichtbarKreuz As Boolean
        Dim sflInteg As Boolean
        ' Extension lengths passed with the lines of field piK (eHvL) and field piN (eFvL); they
        ' start at the field widths and drop to 0 when kz bit 16 is set.
        Dim eHvL As Single
        Dim eFvL As Single
        '
        Dim iVzN As Short
        Dim iVzK As Short
        Dim iVzKh As Short
        '
        If Asc_C(psKz) > 90 And piInd = 2 Then
            iVzK = 22058
            iVzKh = 22008
        Else
            iVzK = (piInd - 1) * 10000 + 2058       'Verbindungszeiger Eckverbindung
            iVzKh = (piInd - 1) * 10000 + 2008      'Verbindungszeiger Kreuzverbindung
        End If
        ' Sits 20 above the corner pointer, e.g. 2078 for piInd = 1 or 22078 in the lowercase
        ' field-2 case; it is passed negated to the additional lines of cross connections.
        iVzN = iVzK + 20                            'Verbindungszeiger Verbindungspunkte
        '
        sflInteg = InStr("HU", StringTools.UCase(psKz)) <> 0 And piInd = 1 Or psKz = "h" And piInd = 2
        '
        iVRNRalt = 1
        iVRalt = 3
        iVRh1 = 4
        eHvL = BS0felds(piK).breite
        eFvL = BS0felds(piN).breite
        bDrucken = True
        '
        Select Case piBitwert
            Case 0      '*** Einzelverbindung

                '*** Festlegung Ecke und Ermittlung des Algorithmus

                If psEckPtr = "0" Then
                    ' A ptr of 0 means no corner connection is stored at this index, so nothing is
                    ' planned.
                    If BS0averb(piVbptr).ptr = 0 Then
                        csFehlerzeile = iFehlerzeileAlt
                        Exit Sub
                    End If

                    If sflInteg Then
                        sFlwlk = SSHfeckvb(BS0averb(piVbptr).ptr).typ
                    Else
                        sFlwlk = SSKeckvb(BS0averb(piVbptr).ptr).sTyp
                        ' Only for SSKeckvb entries 12 and 13 are types 5 and 4 remapped to 2 and
                        ' 3. They then run through the two-profile branches "2x"/"3x" instead of
                        ' the branches "4x"/"5x", which draw only one field.
                        If BS0averb(piVbptr).ptr = 12 OrElse BS0averb(piVbptr).ptr = 13 Then
                            If sFlwlk = "5" Then
                                sFlwlk = "2"
                            ElseIf sFlwlk = "4" Then
                                sFlwlk = "3"
                            End If
                        End If
                    End If
                Else
                    sFlwlk = psEckPtr
                End If

                ' erlaubt is a bit mask of permitted types, with type n on bit 2^(n-1), and 0
                ' permits every type. Example: type "3" tests bit value 4, so erlaubt = 5 passes
                ' (5 And 4 = 4) while erlaubt = 3 aborts (3 And 4 = 0). Only corner connections
                ' are checked.
                If BS0averb(piVbptr).erlaubt <> 0 And (BS0averb(piVbptr).erlaubt And CLng(2 ^ (StringTools.Val(sFlwlk.Value) - 1))) = 0 Then
                    csFehlerzeile = iFehlerzeileAlt
                    Exit Sub
                End If

                '*** allg.Kz. sichtbar/zu ? und sonstige Kzn

                If (Asc_C(BS0averb(piVbptr).kz) And 16) > 0 Then
                    iVRNRalt = 2
                    iVRalt = 4
                    iVRh1 = 3
                    eHvL = 0                    ' keine Verlängerung
                    eFvL = 0
                End If

                ' The paired case labels show the effect of bit 128: type 2 with the bit ("21") is
                ' handled like type 3 without it ("30"), and likewise 3 with 2 and 4 with 5, while
                ' type 1 ignores the bit.
                sHzuwachs = StringTools.GetString((Asc_C(BS0averb(piVbptr).kz) And 128) <> 0)

                ' A type digit outside 1 to 5 matches no case and produces no output.
                Select Case sFlwlk.Value & sHzuwachs.Value
                    Case "10", "11"
                        ' With bit 32 set, the bisector runs from stored corner point 5 to point 1
                        ' and piK is the reference. Otherwise SKO_flgeinzelverb_KorrekteGehrung is
                        ' called for the point and reference, with 0 in place of a cross field
                        ' number.
                        If (Asc_C(BS0averb(piVbptr).kz) And 32) > 0 Then              'Ecke in der Vorschrift sichtbar
                            tVBpunkt.ax = BS0averb(piVbptr).x(5)                  ' Bestimmung Winkelhalbierende
                            tVBpunkt.ay = BS0averb(piVbptr).y(5)                  ' aus der Gehrungsecke
                            tVBpunkt.ex = BS0averb(piVbptr).x(1)
                            tVBpunkt.ey = BS0averb(piVbptr).y(1)
                            iBezugKnr = piK                                         'hier bewußt piK als Bezugsfeldnr
                        Else
                            Call SKO_flgeinzelverb_KorrekteGehrung(sflInteg, piK, piN, 0, tVBpunkt, iBezugKnr, BS0felds)
                        End If

                        'Gehrungsanteile
                        Call SKO_IAANS_Flgverbindung(pbFluegelSichtbar, sflInteg, 1, iBezugKnr, "l", 0, tVBpunkt, 0, 1, iVzKh, ptGesamt, peUmdreh, ptPkopf, BS0felds)
                        ' This second miter entry always passes True for visibility and uses piK
                        ' with the corner pointer iVzK. The entry before it uses the caller's
                        ' flag, the reference field and the cross pointer iVzKh. Both use profile
                        ' "l", pointer 0 and no extension.
                        Call SKO_IAANS_Flgverbindung(True, sflInteg, 1, piK, "l", 0, tVBpunkt, 0, 1, iVzK, ptGesamt, peUmdreh, ptPkopf, BS0felds)
                        Exit Select

                    Case "21", "30"
                        ' piN is handled first: its line from iVRNRalt to iVRalt with extension
                        ' eFvL and code 1, then its connection with piK as reference and index 1.
                        ' Afterwards come piK's line to iVRh1 with code 14 and its connection with
                        ' piN and index 2.
                        Call SKO_verblinie(iVRNRalt, iVRalt, BS0felds(piN).typ, BS0felds(piN).ptr, tVBpunkt, eFvL,
                                           BS0averb(piVbptr).x, BS0averb(piVbptr).y, ptGesamt, peUmdreh, ptPkopf, 1, iVzK)              'Flügel

                        Call SKO_IAANS_Flgverbindung(pbFluegelSichtbar, sflInteg, 1, piK, BS0felds(piN).typ, BS0felds(piN).ptr,
                                                     tVBpunkt, eFvL, 1, iVzKh, ptGesamt, peUmdreh, ptPkopf, BS0felds)  '1 Druckpunkt Flügel

                        Call SKO_verblinie(iVRNRalt, iVRh1, BS0felds(piK).typ, BS0felds(piK).ptr, tVBpunkt, eHvL,
                                           BS0averb(piVbptr).x, BS0averb(piVbptr).y, ptGesamt, peUmdreh, ptPkopf, 14, iVzK)    ' Verbindung Halbrahmen/Mittelleiste

                        Call SKO_IAANS_Flgverbindung(pbFluegelSichtbar, sflInteg, 2, piN, BS0felds(piK).typ, BS0felds(piK).ptr,
                                                     tVBpunkt, eHvL, 14, iVzKh, ptGesamt, peUmdreh, ptPkopf, BS0felds)  '2Dp Halbrahmen/Mittelleiste

                        Exit Select

                    Case "31", "20"
                        ' This is the same four-call pattern with the fields in the opposite
                        ' order: piK comes first and takes code 1, and piN follows with code 14.
                        Call SKO_verblinie(iVRNRalt, iVRh1, BS0felds(piK).typ, BS0felds(piK).ptr, tVBpunkt, eHvL,
                                           BS0averb(piVbptr).x, BS0averb(piVbptr).y, ptGesamt, peUmdreh, ptPkopf, 1, iVzK)
                        Call SKO_IAANS_Flgverbindung(pbFluegelSichtbar, sflInteg, 2, piN, BS0felds(piK).typ, BS0felds(piK).ptr,
                                                     tVBpunkt, eHvL, 1, iVzKh, ptGesamt, peUmdreh, ptPkopf, BS0felds)

                        Call SKO_verblinie(iVRNRalt, iVRalt, BS0felds(piN).typ, BS0felds(piN).ptr, tVBpunkt, eFvL,
                                           BS0averb(piVbptr).x, BS0averb(piVbptr).y, ptGesamt, peUmdreh, ptPkopf, 14, iVzK)
                        Call SKO_IAANS_Flgverbindung(pbFluegelSichtbar, sflInteg, 1, piK, BS0felds(piN).typ, BS0felds(piN).ptr,
                                                     tVBpunkt, eFvL, 14, iVzKh, ptGesamt, peUmdreh, ptPkopf, BS0felds)     'Flügel
                        Exit Select

                    Case "41", "50"
                        ' One-profile case: only piK's line and connection are emitted and piN
                        ' gets nothing; the "51"/"40" case below does the reverse.
                        Call SKO_verblinie(iVRNRalt, iVRh1, BS0felds(piK).typ, BS0felds(piK).ptr, tVBpunkt, eHvL,
                                           BS0averb(piVbptr).x, BS0averb(piVbptr).y, ptGesamt, peUmdreh, ptPkopf, 1, iVzK)  'HRahmen
                        Call SKO_IAANS_Flgverbindung(pbFluegelSichtbar, sflInteg, 2, piN, BS0felds(piK).typ, BS0felds(piK).ptr,
                                                     tVBpunkt, eHvL, 1, iVzKh, ptGesamt, peUmdreh, ptPkopf, BS0felds)
                        Exit Select

                    Case "51", "40"
                        Call SKO_verblinie(iVRNRalt, iVRalt, BS0felds(piN).typ, BS0felds(piN).ptr, tVBpunkt, eFvL,
                                           BS0averb(piVbptr).x, BS0averb(piVbptr).y, ptGesamt, peUmdreh, ptPkopf, 1, iVzK)    'Flügel
                        Call SKO_IAANS_Flgverbindung(pbFluegelSichtbar, sflInteg, 1, piK, BS0felds(piN).typ, BS0felds(piN).ptr,
                                                     tVBpunkt, eFvL, 1, iVzKh, ptGesamt, peUmdreh, ptPkopf, BS0felds)  'Flügel
                        Exit Select

                End Select
                '*******************************************************************'

            Case 8, 16      '*** Kreuzverbindung

                '*** Kreuzverbindung vorhanden ?

                If BS0akverb(piVbptr).ptr = 0 Then
                    csFehlerzeile = iFehlerzeileAlt
                    Exit Sub
                End If

                '*** allg.Kz. sichtbar/zu ? und sonstige Kzn

                If (Asc_C(BS0akverb(piVbptr).kz) And 16) > 0 Then
                    iVRNRalt = 2
                    iVRalt = 4
                    iVRh1 = 3
                    eHvL = 0                    ' keine Verlängerung
                    eFvL = 0
                    bDrucken = False
                End If

                '*** Festlegung Ecke und Ermittlung des Algorithmus

                If psEckPtr = "0" Then
                    If sflInteg Then
                        sFlwlk = SSHfeckvb(BS0akverb(piVbptr).ptr).typ
                    Else
                        sFlwlk = SSKeckvb(BS0akverb(piVbptr).ptr).sTyp
                    End If
                Else
                    sFlwlk = psEckPtr
                End If

                sHzuwachs = StringTools.GetString((Asc_C(BS0akverb(piVbptr).kz) And 128) <> 0)

                ' Bits 32 and 64 mean something different here than in the corner branch: a clear
                ' bit selects one of the two point sequences in the "51"/"40" and "41"/"50" cases.
                bKVbakverb = (Asc_C(BS0akverb(piVbptr).kz) And 32) = 0
                bUnsichtbarKreuz = (Asc_C(BS0akverb(piVbptr).kz) And 64) = 0

                ' knr indexes the crossing field in BS0felds. Its aussen coordinates start the
                ' additional lines, and in the alternative sequences its own typ and ptr are
                ' drawn.
                iKVKnr = BS0akverb(piVbptr).knr
                Select Case sFlwlk.Value & sHzuwachs.Value
                    Case "10", "11"
                        ' The cross miter has no bit-32 shortcut: the point always comes through
                        ' SKO_flgeinzelverb_KorrekteGehrung, which receives iKVKnr as the cross
                        ' field.
                        Call SKO_flgeinzelverb_KorrekteGehrung(sflInteg, piK, piN, iKVKnr, tVBpunkt, iBezugKnr, BS0felds)
                        'Gehrungsanteile

                        Call SKO_IAANS_Flgverbindung(pbFluegelSichtbar, sflInteg, 1, iBezugKnr, "l", 0, tVBpunkt, 0, 1, iVzKh, ptGesamt, peUmdreh, ptPkopf, BS0felds)
                        Call SKO_IAANS_Flgverbindung(True, sflInteg, 1, piK, "l", 0, tVBpunkt, 0, 1, iVzK, ptGesamt, peUmdreh, ptPkopf, BS0felds)
                        Exit Select

                    Case "21", "30"
                        Call SKO_verblinie(iVRNRalt, iVRalt, BS0felds(piN).typ, BS0felds(piN).ptr, tVBpunkt, eFvL,
                                           BS0akverb(piVbptr).x, BS0akverb(piVbptr).y, ptGesamt, peUmdreh, ptPkopf, 1, iVzK)      'Flügel 1
                        Call SKO_IAANS_Flgverbindung(pbFluegelSichtbar, sflInteg, 1, piK, BS0felds(piN).typ, BS0felds(piN).ptr,
                                                     tVBpunkt, eFvL, 1, iVzKh, ptGesamt, peUmdreh, ptPkopf, BS0felds)

                        Call SKO_verblinie(iVRNRalt, iVRh1, BS0felds(piK).typ, BS0felds(piK).ptr, tVBpunkt, eHvL,
                                           BS0akverb(piVbptr).x, BS0akverb(piVbptr).y, ptGesamt, peUmdreh, ptPkopf, 14, iVzK)       'HRahmen
                        Call SKO_IAANS_Flgverbindung(pbFluegelSichtbar, sflInteg, 2, piN, BS0felds(piK).typ, BS0felds(piK).ptr,
                                                     tVBpunkt, eHvL, 14, iVzKh, ptGesamt, peUmdreh, ptPkopf, BS0felds)
                        ' Only when bit 16 is clear: two extra lines from the crossing field's
                        ' outer coordinates with length 0 and pointer -iVzN, points 2 to 8 on
                        ' piN's profile and 7 to 2 on piK's.
                        If bDrucken Then
                            Call SKO_verblinie(2, 8, BS0felds(piN).typ, BS0felds(piN).ptr, BS0felds(BS0akverb(piVbptr).knr).aussen, 0, BS0akverb(piVbptr).x, BS0akverb(piVbptr).y, ptGesamt, peUmdreh, ptPkopf, 1, -iVzN)        'unsichtbar BG-Linie 1. Kreuzverbindung
                            Call SKO_verblinie(7, 2, BS0felds(piK).typ, BS0felds(piK).ptr, BS0felds(BS0akverb(piVbptr).knr).aussen, 0, BS0akverb(piVbptr).x, BS0akverb(piVbptr).y, ptGesamt, peUmdreh, ptPkopf, 1, -iVzN)        'unsichtbar BG-Linie 2. Kreuzverbindung
                        End If
                        Exit Select

                    Case "31", "20"
                        Call SKO_verblinie(iVRNRalt, iVRh1, BS0felds(piK).typ, BS0felds(piK).ptr, tVBpunkt, eHvL,
                                           BS0akverb(piVbptr).x, BS0akverb(piVbptr).y, ptGesamt, peUmdreh, ptPkopf, 1, iVzK)    'HRahmen
                        Call SKO_IAANS_Flgverbindung(pbFluegelSichtbar, sflInteg, 2, piN, BS0felds(piK).typ, BS0felds(piK).ptr,
                                                     tVBpunkt, eHvL, 1, iVzKh, ptGesamt, peUmdreh, ptPkopf, BS0felds)

                        Call SKO_verblinie(iVRNRalt, iVRalt, BS0felds(piN).typ, BS0felds(piN).ptr, tVBpunkt, eFvL,
                                           BS0akverb(piVbptr).x, BS0akverb(piVbptr).y, ptGesamt, peUmdreh, ptPkopf, 14, iVzK)      'Flügel 1
                        Call SKO_IAANS_Flgverbindung(pbFluegelSichtbar, sflInteg, 1, piK, BS0felds(piN).typ, BS0felds(piN).ptr,
                                                     tVBpunkt, eFvL, 14, iVzKh, ptGesamt, peUmdreh, ptPkopf, BS0felds)
                        ' These are the same two extra lines as in the "21"/"30" case, added after
                        ' the reversed main sequence.
                        If bDrucken Then
                            Call SKO_verblinie(2, 8, BS0felds(piN).typ, BS0felds(piN).ptr, BS0felds(BS0akverb(piVbptr).knr).aussen, 0, BS0akverb(piVbptr).x, BS0akverb(piVbptr).y, ptGesamt, peUmdreh, ptPkopf, 1, -iVzN)        'unsichtbar BG-Linie 1. Kreuzverbindung
                            Call SKO_verblinie(7, 2, BS0felds(piK).typ, BS0felds(piK).ptr, BS0felds(BS0akverb(piVbptr).knr).aussen, 0, BS0akverb(piVbptr).x, BS0akverb(piVbptr).y, ptGesamt, peUmdreh, ptPkopf, 1, -iVzN)        'unsichtbar BG-Linie 2. Kreuzverbindung
                        End If
                        Exit Select

                    Case "41", "50"
                        If bDrucken Then
                            If bUnsichtbarKreuz Then
                                Call SKO_verblinie(1, 6, BS0felds(piK).typ, BS0felds(piK).ptr, tVBpunkt, BS0felds(piK).breite,
                                                   BS0akverb(piVbptr).x, BS0akverb(piVbptr).y, ptGesamt, peUmdreh, ptPkopf, 1, iVzK)
                                ' eHvL still equals piK's width here, because bDrucken True
                                ' implies bit 16 was clear.
                                Call SKO_IAANS_Flgverbindung(pbFluegelSichtbar, sflInteg, 2, piN, BS0felds(piK).typ, BS0felds(piK).ptr,
                                                             tVBpunkt, eHvL, 1, iVzKh, ptGesamt, peUmdreh, ptPkopf, BS0felds)
                                Call SKO_verblinie(6, 4, BS0felds(piK).typ, BS0felds(piK).ptr, tVBpunkt, BS0felds(piK).breite,
                                                   BS0akverb(piVbptr).x, BS0akverb(piVbptr).y, ptGesamt, peUmdreh, ptPkopf, 1, -iVzN)
                                Call SKO_verblinie(4, 8, BS0felds(piN).typ, BS0felds(piN).ptr, BS0felds(BS0akverb(piVbptr).knr).aussen, 0, BS0akverb(piVbptr).x, BS0akverb(piVbptr).y,
                                                   ptGesamt, peUmdreh, ptPkopf, 1, -iVzN) 'sichtbare BG-Linien Falzrelevanz Mitte
                                ' Exit Select leaves the key Select, so the alternative sequence
                                ' below is skipped.
                                Exit Select
                            End If

                            Call SKO_verblinie(1, 4, BS0felds(piK).typ, BS0felds(piK).ptr, tVBpunkt, BS0felds(piK).breite,
                                               BS0akverb(piVbptr).x, BS0akverb(piVbptr).y, ptGesamt, peUmdreh, ptPkopf, 1, iVzK)    'neuer HRaum
                            Call SKO_IAANS_Flgverbindung(pbFluegelSichtbar, sflInteg, 2, piN, BS0felds(piK).typ, BS0felds(piK).ptr,
                                                         tVBpunkt, eHvL, 1, iVzKh, ptGesamt, peUmdreh, ptPkopf, BS0felds)
                            Call SKO_verblinie(4, 6, BS0felds(piK).typ, BS0felds(piK).ptr, tVBpunkt, BS0felds(piK).breite,
                                               BS0akverb(piVbptr).x, BS0akverb(piVbptr).y, ptGesamt, peUmdreh, ptPkopf, 1, -iVzN)
                            'unsichtbar BG-Linien neuer Halbrahmen
                            Call SKO_verblinie(8, 6, BS0felds(iKVKnr).typ, BS0felds(iKVKnr).ptr, BS0felds(BS0akverb(piVbptr).knr).aussen, 0, BS0akverb(piVbptr).x, BS0akverb(piVbptr).y,
                                               ptGesamt, peUmdreh, ptPkopf, 1, -iVzN)
                            Exit Select
                        End If

                        Call SKO_verblinie(iVRNRalt, iVRh1, BS0felds(piK).typ, BS0felds(piK).ptr, tVBpunkt, eHvL,
                                           BS0akverb(piVbptr).x, BS0akverb(piVbptr).y, ptGesamt, peUmdreh, ptPkopf, 14, iVzK)
                        Call SKO_IAANS_Flgverbindung(pbFluegelSichtbar, sflInteg, 2, piN, BS0felds(piK).typ, BS0felds(piK).ptr,
                                                     tVBpunkt, eHvL, 14, iVzKh, ptGesamt, peUmdreh, ptPkopf, BS0felds)
                        Exit Select

                    Case "51", "40"
                        If bDrucken Then
                            If bKVbakverb Then
                                Call SKO_verblinie(5, 1, BS0felds(piN).typ, BS0felds(piN).ptr, tVBpunkt, BS0felds(piN).breite, BS0akverb(piVbptr).x, BS0akverb(piVbptr).y,
                                                   ptGesamt, peUmdreh, ptPkopf, 1, iVzK)
                                Call SKO_IAANS_Flgverbindung(pbFluegelSichtbar, sflInteg, 1, piK, BS0felds(piN).typ, BS0felds(piN).ptr, tVBpunkt, eFvL, 1, iVzKh, ptGesamt, peUmdreh, ptPkopf, BS0felds)
                                Call SKO_verblinie(3, 5, BS0felds(piN).typ, BS0felds(piN).ptr, tVBpunkt, BS0felds(piN).breite, BS0akverb(piVbptr).x, BS0akverb(piVbptr).y, ptGesamt, peUmdreh, ptPkopf, 1, -iVzN)
                                Call SKO_verblinie(7, 3, BS0felds(piK).typ, BS0felds(piK).ptr, BS0felds(BS0akverb(piVbptr).knr).aussen, 0, BS0akverb(piVbptr).x, BS0akverb(piVbptr).y, ptGesamt, peUmdreh, ptPkopf, 1, -iVzN)
                            Else
                                Call SKO_verblinie(3, 1, BS0felds(piN).typ, BS0felds(piN).ptr, tVBpunkt, BS0felds(piN).breite,
                                                   BS0akverb(piVbptr).x, BS0akverb(piVbptr).y, ptGesamt, peUmdreh, ptPkopf, 1, iVzK)    'neuer Flügel
                                Call SKO_IAANS_Flgverbindung(pbFluegelSichtbar, sflInteg, 1, piK, BS0felds(piN).typ, BS0felds(piN).ptr,
                                                             tVBpunkt, eFvL, 1, iVzKh, ptGesamt, peUmdreh, ptPkopf, BS0felds)               'Flügel 1. Druckpunkt
                                Call SKO_verblinie(5, 3, BS0felds(piN).typ, BS0felds(piN).ptr, tVBpunkt, BS0felds(piN).breite,
                                                   BS0akverb(piVbptr).x, BS0akverb(piVbptr).y, ptGesamt, peUmdreh, ptPkopf, 1, -iVzN)
                                'unsichtbar BG-Linien neuer Flügel
                                Call SKO_verblinie(5, 7, BS0felds(iKVKnr).typ, BS0felds(iKVKnr).ptr, BS0felds(BS0akverb(piVbptr).knr).aussen, 0, BS0akverb(piVbptr).x, BS0akverb(piVbptr).y,
                                                   ptGesamt, peUmdreh, ptPkopf, 1, -iVzN)
                            End If
                        Else
                            Call SKO_verblinie(iVRNRalt, iVRalt, BS0felds(piN).typ, BS0felds(piN).ptr, tVBpunkt, eFvL,
                                               BS0akverb(piVbptr).x, BS0akverb(piVbptr).y, ptGesamt, peUmdreh, ptPkopf, 14, iVzK)
                            Call SKO_IAANS_Flgverbindung(pbFluegelSichtbar, sflInteg, 1, piK, BS0felds(piN).typ, BS0felds(piN).ptr,
                                                         tVBpunkt, eFvL, 14, iVzKh, ptGesamt, peUmdreh, ptPkopf, BS0felds)
                        End If
                        Exit Select

                End Select
                '********************************************************************'
        End Select
        '
        '*******************************************************************************'
        csFehlerzeile = iFehlerzeileAlt
    End Sub

End Module
