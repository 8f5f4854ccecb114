' Holds geometric checks for cutting aluminium profiles against wall, frame and coupling geometry.
' One routine reconciles the left and right neighbour numbers at both ends of a coupling line.
' Another decides whether an aluminium piece ends on wood at both its predecessor and its
' successor. A third tests whether a point lies inside an element's outline. The last walks an
' element's frame ring and swaps the profile of horizontally coupled pieces, using the frame
' system's profile list. Each routine writes its own ID into the shared Public50.csFehlerzeile
' field on entry and puts the saved value back before leaving.
Imports System
Imports System.Math
Imports Telbetra.Construction.Konstante
Imports Telbetra.Construction.Types
Imports TelbeTra.Framework.ApplicationServices
Imports Telbetra.Construction.Gateways

Imports Telbetra.Construction.Status
Imports Telbetra.Construction.Services


 
Partial Public Module erf258
    ''' <summary>
    ''' Aluprofilschnitt: Prüfung auf Stirnseiten
    ''' 07.09.99
    ''' </summary>
    Public Sub MBRA_Kopplungslinien_PruefeStirnseiten(piIdx As Short, ByRef BS0zwbld As Telbetra.Construction.Types.Tzwblendrahmen(), BS0koppkoord As Telbetra.Construction.Types.Tkopplungkoordinaten())

        ' Saves the caller's value of the shared error-line field and marks this routine as
        ' current; the saved value is restored at the end.
        Const C_OWNERROUTINE_ID = 6088094 : Dim clErrorSave = Public50.csFehlerzeile : Public50.csFehlerzeile = C_OWNERROUTINE_ID

        '---------------------------------------------------------------------------------------------------------------------

        Dim ax, ay As Single
        Dim i, x, nachbn As Short


        '-------------------------------------------------
        For i = 1 To 2


            ' End i is 1 for the start and 2 for the end of the coupling line; an end is only
            ' worked on while its left and right neighbour numbers still differ.
            If BS0koppkoord(piIdx).lsnr(i) <> BS0koppkoord(piIdx).rsnr(i) Then 'Sinnvoll nur bei Kopplungslinie

                '-------------------------------------------------------
                'LINKS: Prüfung, ob Nachbarwand die Sprosse schneidet
                Dim bGefunden As Boolean = True
                ' The left neighbour is tried first; the right side is only examined when the left
                ' test does not hit.
                nachbn = BS0koppkoord(piIdx).lsnr(i)


                '18.08.04: Stirnseiten nur auf Stirnseiten von Wanden - nicht von Sprossen..... Sonst flüchtet sich die Sprosse in die Wandecke und 
                '       wird dabei gekürzt
                If nachbn < 1000 Then 'Stirnseite der BS0zwbld abfragen

                    ' The left neighbour is tested against the right side's point: the start point
                    ' ax/ay for end 1, the end point ex/ey for end 2.
                    If i = 1 Then
                        ax = BS0koppkoord(piIdx).rkoord.ax : ay = BS0koppkoord(piIdx).rkoord.ay
                    Else
                        ax = BS0koppkoord(piIdx).rkoord.ex : ay = BS0koppkoord(piIdx).rkoord.ey
                    End If

                    ' Type "l" is handled as a straight edge via PunktinStrecke on the outer edge;
                    ' any other type goes to PunktinBogenNeu, with the arc centre taken from
                    ' BSbogen at the neighbour's ptr.
                    If BS0zwbld(nachbn).typ = "l" Then

                        '13.05.2005: "strenger Punkt in Strecke" übernommen 
                        If PunktinStrecke(BS0zwbld(nachbn).aussen.ax, BS0zwbld(nachbn).aussen.ay, BS0zwbld(nachbn).aussen.ex, BS0zwbld(nachbn).aussen.ey, ax, ay, False, 0, False) Then
                            ' On a hit the right side takes the left number, and bGefunden = False
                            ' skips the right check. Example: lsnr(1) = 5, rsnr(1) = 7, and the
                            ' right start point lies on wall 5's outer edge, so rsnr(1) becomes 5.
                            BS0koppkoord(piIdx).rsnr(i) = BS0koppkoord(piIdx).lsnr(i)
                            bGefunden = False
                        End If

                    ElseIf PunktinBogenNeu("O", BS0zwbld(nachbn).typ, BSbogen(BS0zwbld(nachbn).ptr).mpx, BSbogen(BS0zwbld(nachbn).ptr).mpy, BS0zwbld(nachbn).aussen.ax, BS0zwbld(nachbn).aussen.ay, BS0zwbld(nachbn).aussen.ex, BS0zwbld(nachbn).aussen.ey, ax, ay) = True Then
                        BS0koppkoord(piIdx).rsnr(i) = BS0koppkoord(piIdx).lsnr(i)
                        bGefunden = False
                    End If

                End If
                ' Mirrors the left check: the right neighbour is tested against the left side's
                ' point from lkoord, and on a hit lsnr takes the right number.
                If bGefunden Then
                    '--------------------------------------------------------
                    'RECHTS: Prüfung, ob Nachbarwand die Sprosse schneidet
                    nachbn = BS0koppkoord(piIdx).rsnr(i)

                    '18.08.04: Stirnseiten nur auf Stirnseiten von Wanden - nicht von Sprossen
                    If nachbn < 1000 Then 'Stirnseite der BS0zwbld abfragen

                        If i = 1 Then
                            ax = BS0koppkoord(piIdx).lkoord.ax : ay = BS0koppkoord(piIdx).lkoord.ay
                        Else
                            ax = BS0koppkoord(piIdx).lkoord.ex : ay = BS0koppkoord(piIdx).lkoord.ey
                        End If

                        If BS0zwbld(nachbn).typ = "l" Then
                            '13.05.2005: "strenger Punkt in Strecke" übernommen 
                            If PunktinStrecke(BS0zwbld(nachbn).aussen.ax, BS0zwbld(nachbn).aussen.ay, BS0zwbld(nachbn).aussen.ex, BS0zwbld(nachbn).aussen.ey, ax, ay, False, 0, False) Then
                                BS0koppkoord(piIdx).lsnr(i) = BS0koppkoord(piIdx).rsnr(i)
                            End If

                        ElseIf PunktinBogenNeu("O", BS0zwbld(nachbn).typ, BSbogen(BS0zwbld(nachbn).ptr).mpx, BSbogen(BS0zwbld(nachbn).ptr).mpy, BS0zwbld(nachbn).aussen.ax, BS0zwbld(nachbn).aussen.ay, BS0zwbld(nachbn).aussen.ex, BS0zwbld(nachbn).aussen.ey, ax, ay) = True Then
                            BS0koppkoord(piIdx).lsnr(i) = BS0koppkoord(piIdx).rsnr(i)
                        End If
                    End If
                End If
            End If
        Next i


        '---------------------------------------------------------------------------------------------------------------------

        Public50.csFehlerzeile = clErrorSave

    End Sub 'MBRA_Kopplungslinien_PruefeStirnseiten()

    ''' <summary>
    ''' Aluprofilschnitt: Geht der Alu bis auf die Holzkante oder knickt er ab?
    ''' Vorher AlleNachfolgerVorhanden lassen. -> Rahmenupdate muss gespeichert sein
    ''' 23.09.1999
    ''' </summary>
    Public Function MBRA_AluAussenBzglHolzInnen_PruefeNachfolger(piIdx As Short) As Boolean

        Const C_OWNERROUTINE_ID = 6088096 : Dim clErrorSave = Public50.csFehlerzeile : Public50.csFehlerzeile = C_OWNERROUTINE_ID

        '---------------------------------------------------------------------------------------------------------------------


        Dim i, j, FBnr, psnr, lsnr, spbldptr(1), gefanz, HolznachbP, AlunachbP, AluPfptr, nachbarbld As Short
        Dim holzgefunden As Boolean, Alukurs As String = ""
        Dim Rauptupd As New Datenausbldupdate


        '08.02.2007: Längenmäßigtes Aufspicken Aluprofil in Holzanschluss --> der ist in Ordnung! (sonst kommen sich die Verrohrungen in die Quere)
        '               Einfach zurückgeben, dass alles OK ist.
        MBRA_AluAussenBzglHolzInnen_PruefeNachfolger = False
        ' Pieces whose snr exceeds 1000 leave at once with the result False, without any check.
        If BS2bld(piIdx).snr > 1000 Then GoTo EndeUnAusgaenge
        '08.02.2007: Ende

        gefanz = 0
        ' Collects every BS1bld piece with the same profile number that is not marked fz "F"; the
        ' direction rule depends on the piece type.
        lsnr = BS2bld(piIdx).snr
        'Holzteil suchen
        If BS2bld(piIdx).typ = "l" Then
            ' For a straight piece only pieces with an identical kurs are collected.
            For FBnr = 1 To BS1z.bld
                If BS1bld(FBnr).fz <> "F" Then
                    If BS1bld(FBnr).snr = lsnr Then
                        If BS1bld(FBnr).kurs = BS2bld(piIdx).kurs Then
                            gefanz = gefanz + 1
                            ' spbldptr grows by one per find; index 0 stays unused and entries 1
                            ' to gefanz hold BS1bld indices.
                            ReDim Preserve spbldptr(gefanz)
                            spbldptr(gefanz) = FBnr
                        End If
                    End If
                End If
            Next FBnr
        Else
            ' The accepted kurs values wrap around the cycle 0 to 7: odd directions accept one
            ' neighbour each side, and even directions accept two. For example, "4" accepts 2 to 6
            ' and "0" accepts 6, 7, 0, 1, 2. Any other kurs leaves Alukurs empty, so InStr gives 0
            ' and nothing is collected.
            Select Case BS2bld(piIdx).kurs
                Case "1" : Alukurs = "012"
                Case "2" : Alukurs = "01234"
                Case "3" : Alukurs = "234"
                Case "4" : Alukurs = "23456"
                Case "5" : Alukurs = "456"
                Case "6" : Alukurs = "45670"
                Case "7" : Alukurs = "670"
                Case "0" : Alukurs = "67012"
            End Select
            For FBnr = 1 To BS1z.bld
                If BS1bld(FBnr).fz <> "F" Then
                    If BS1bld(FBnr).snr = lsnr Then
                        If InStr(Alukurs, BS1bld(FBnr).kurs) > 0 Then
                            gefanz = gefanz + 1
                            ReDim Preserve spbldptr(gefanz)
                            spbldptr(gefanz) = FBnr
                        End If
                    End If
                End If
            Next FBnr
        End If

        ' With zero or one piece found the loop is skipped and the function returns True.
        If gefanz > 1 Then 'nur wenn mehrere gefunden wursden sa. u. sp. fangen u prüfen
            For i = 1 To gefanz
                'VORGÄNGER
                psnr = 0
                ' When both bits 2 and 4 of kz's character code are set, the predecessor comes
                ' from connection record vbptr(1). Otherwise the predecessor piece is used, but
                ' only if its snr exceeds 1000. Numbers above 1000 are reduced by 1000 to a
                ' profile index.
                If (Asc_C(BS1bld(spbldptr(i)).kz) And 6) = 6 Then
                    psnr = Abs(BS1zverb(BS1bld(spbldptr(i)).vbptr(1)).snr)



                    '# jetz auch für Alu. wenn gleiches Holzteil davor liegt
                    If psnr > 1000 Then psnr = psnr - 1000
                Else
                    nachbarbld = Vorgaengerbld(spbldptr(i), 1, BS1bld)
                    If BS1bld(nachbarbld).snr > 1000 Then psnr = BS1bld(nachbarbld).snr - 1000
                End If
                If psnr > 0 Then
                    holzgefunden = False
                    '22.10.1998: Stirnanschluss auch OK.
                    If (Asc_C(BS2prs(psnr).kz) And 4) > 0 Then
                        holzgefunden = True
                    Else
                        ' Picks the end of the wood profile's koord nearer to this piece's inner
                        ' start point: 1 for its start, 2 for its end.
                        If AbstandAnachB(BS1bld(spbldptr(i)).innen.ax, BS1bld(spbldptr(i)).innen.ay, BS1prs(psnr).koord.ax, BS1prs(psnr).koord.ay) < AbstandAnachB(BS1bld(spbldptr(i)).innen.ax, BS1bld(spbldptr(i)).innen.ay, BS1prs(psnr).koord.ex, BS1prs(psnr).koord.ey) Then
                            HolznachbP = 1
                        Else
                            HolznachbP = 2
                        End If

                        ' Searches the frame updates for that profile with code 8 or 16 (8 *
                        ' HolznachbP); the matching slot is then ptr(3) or ptr(4), i.e. ptr(2 +
                        ' HolznachbP).
                        Rahmenaenderungensuchen(Rauptupd, 1, 8 * HolznachbP, -1, "P", psnr, " ", " ", 0, BS2z.rahmupd, BS2bldupd, False, False)

                        ' Wood counts as found only if that slot is set and its corner-joint text
                        ' starts with "SD".
                        If ((Rauptupd.ptr(2 + HolznachbP) > 0) AndAlso Left(STDK_Eckverb_Get(Rauptupd.ptr(2 + HolznachbP), 1), 2) = "SD") Then holzgefunden = True
                    End If
                    ' The first neighbour that fails ends the function with the result False.
                    If holzgefunden = False Then
                        csFehlerzeile = clErrorSave
                        Exit Function
                    End If
                End If


                'NACHFOLGER

                psnr = 0
                ' The successor check mirrors the predecessor check, using bits 8 and 16 (value
                ' 24), vbptr(2), Nachfolgerbld and the inner end point ex/ey.
                If (Asc_C(BS1bld(spbldptr(i)).kz) And 24) = 24 Then
                    psnr = Abs(BS1zverb(BS1bld(spbldptr(i)).vbptr(2)).snr)
                    If psnr > 1000 Then psnr = psnr - 1000
                Else
                    nachbarbld = Nachfolgerbld(spbldptr(i), 1, BS1bld)
                    If BS1bld(nachbarbld).snr > 1000 Then psnr = BS1bld(nachbarbld).snr - 1000
                End If
                If psnr > 0 Then
                    holzgefunden = False
                    '22.10.1998: Stirnanschluss auch OK.
                    If (Asc_C(BS2prs(psnr).kz) And 4) > 0 Then
                        holzgefunden = True
                    Else
                        If AbstandAnachB(BS1bld(spbldptr(i)).innen.ex, BS1bld(spbldptr(i)).innen.ey, BS1prs(psnr).koord.ax, BS1prs(psnr).koord.ay) < AbstandAnachB(BS1bld(spbldptr(i)).innen.ex, BS1bld(spbldptr(i)).innen.ey, BS1prs(psnr).koord.ex, BS1prs(psnr).koord.ey) Then
                            HolznachbP = 1
                        Else
                            HolznachbP = 2
                        End If

                        Rahmenaenderungensuchen(Rauptupd, 1, 8 * HolznachbP, -1, "P", psnr, " ", " ", 0, BS2z.rahmupd, BS2bldupd, False, False)

                        If ((Rauptupd.ptr(2 + HolznachbP) > 0) AndAlso Left(STDK_Eckverb_Get(Rauptupd.ptr(2 + HolznachbP), 1), 2) = "SD") Then holzgefunden = True
                    End If
                    If holzgefunden = False Then
                        csFehlerzeile = clErrorSave
                        Exit Function
                    End If
                End If
            Next i
        End If
        ' Reached only when every collected piece passed both neighbour checks, or when fewer than
        ' two were found.
        MBRA_AluAussenBzglHolzInnen_PruefeNachfolger = True
EndeUnAusgaenge:
        '---------------------------------------------------------------------------------------------------------------------
        Public50.csFehlerzeile = clErrorSave
    End Function


    ''' <summary>
    ''' Abgleich Rahmensystem PR in KS-FE
    ''' Prüfung, ob Punkt im Holz (z.B. Mittelleiste) liegt (analog zu PunktinKante) - Variante, wo nur Aluteile betrachtet werden
    ''' 26.08.2003
    ''' </summary>
    Public Function MBRA_AbgleichRahmensystemPR_InnerhalbElement(peX As Single, peY As Single, piElemNr As Short, ByRef BS0bld As Types.Tblendrahmen(), ByRef BS0bldueb As Types.Tbldueberblick()) As Boolean

        Const C_OWNERROUTINE_ID = 6088098 : Dim clErrorSave = Public50.csFehlerzeile : Public50.csFehlerzeile = C_OWNERROUTINE_ID

        '---------------------------------------------------------------------------------------------------------------------

        Dim x As Short
        Dim koord As New echtkoord


        '-----------------------------------------------------------------
        'Grundpunkte bestimmen
        MBRA_AbgleichRahmensystemPR_InnerhalbElement = False


        With BS0bldueb(piElemNr)
            ' GRZ_blendrahmen fills koord with the element's corner coordinates ax/ay and ex/ey
            ' for mode "A".
            GRZ_blendrahmen(.ptr, koord, BS0bld, "A", " ", 0, 0, 0, False)
        End With

        ' The four calls walk the rectangle's edges in one rotational order: ax,ay to ax,ey to
        ' ex,ey to ex,ay and back. The point counts as inside only if every edge returns 1; a
        ' different result on any one edge leaves the result False.
        If Vonrechtsoderlinks("O", 0, koord.ax, koord.ay, koord.ax, koord.ey, peX, peY) = 1 Then
            If Vonrechtsoderlinks("O", 0, koord.ax, koord.ey, koord.ex, koord.ey, peX, peY) = 1 Then
                If Vonrechtsoderlinks("O", 0, koord.ex, koord.ey, koord.ex, koord.ay, peX, peY) = 1 Then
                    If Vonrechtsoderlinks("O", 0, koord.ex, koord.ay, koord.ax, koord.ay, peX, peY) = 1 Then
                        MBRA_AbgleichRahmensystemPR_InnerhalbElement = True 'Punkt gehört zu eigenem Element
                    End If
                End If
            End If
        End If

        '---------------------------------------------------------------------------------------------------------------------
        Public50.csFehlerzeile = clErrorSave
    End Function

    ''' <summary>
    ''' Walks the frame pieces of overview element piIdxUeb. For a piece coupled to a profile with
    ''' position 1 or 2, it replaces stdptr and breite with a profile from the element's frame
    ''' system, but only when the coupling's stack shows yWoher 1 on the relevant side.
    ''' </summary>
    Public Sub MBRA_WaagerechteKopplung(piIdxUeb As Short, ByRef BS0bld As Telbetra.Construction.Types.Tblendrahmen(), ByRef BS0bldueb As Telbetra.Construction.Types.Tbldueberblick(), ByRef BS0kz As Telbetra.Construction.Types.Tkpzaehler, ByRef BS0koppueb As Telbetra.Construction.Types.Tkopplungueberblick())

        Const C_OWNERROUTINE_ID = 6088100 : Dim clErrorSave = Public50.csFehlerzeile : Public50.csFehlerzeile = C_OWNERROUTINE_ID

        '---------------------------------------------------------------------------------------------------------------------

        Dim bldptr, vorbld, i As Short
        Dim bldptr1 As Short
        Dim i0, i1 As Short
        Dim ix, iy As Byte
        Dim hosys, iZugefuegt As Short
        Dim weiter, Linkssymmetrie As Boolean
        Dim stdptr As Short


        '--------------------------------
        'Blendrahmen des geclicktens Elements suchen
        vorbld = BS0bldueb(piIdxUeb).ptr
        bldptr = vorbld

        ' If bit 1 of kz's character code is set, the walk starts at the successor piece, which
        ' also becomes the stop marker of the loop.
        If (Asc_C(BS0bld(bldptr).kz) And 1) = 1 Then
            'Falls eingespeichert wurde Quelle anklicken geht soll er bitte Symmetrieelement kopplen.
            bldptr = Nachfolgerbld(bldptr, 1, BS0bld)
            vorbld = bldptr
        End If


        ' Visits each piece via Nachfolgerbld until it is back at vorbld, so the successor chain
        ' must close into a ring for the loop to end.
        Do
            If BS0bld(bldptr).snr > 1000 Then
                '----------------------------------------------------------------------------------------------------
                hosys = CShort(Text.StringTools.Val(ALLG_BestimmeLageKunst(BS0bld(bldptr).kurs, BS0bld(bldptr).aussen, False)))
                If hosys = 1 OrElse hosys = 2 Then
                    Linkssymmetrie = False
                    i = BS0bld(bldptr).snr - 1000
                    ' Only the first coupling overview entry whose pnr equals the profile number
                    ' decides.
                    For i1 = 1 To BS0kz.kpu
                        If BS0koppueb(i1).pnr = i Then
                            stdptr = BS0koppueb(i1).sptr
                            If hosys = 1 Then
                                ' Position 1 checks the last stack entry (iAnz), and position 2
                                ' checks the first one.
                                If SSKevsys(stdptr).tStk(SSKevsys(stdptr).iAnz).yWoher = 1 Then
                                    Linkssymmetrie = True
                                End If
                            Else
                                If SSKevsys(stdptr).tStk(1).yWoher = 1 Then
                                    Linkssymmetrie = True
                                End If
                            End If
                            Exit For 'mit erstem Fund muss auch sehr gut gefunden sein
                        End If
                    Next i1

                    '----------------------------------------------------------------------------------------------------
                    If Linkssymmetrie Then 'Nur wenn in Sturz/Sohle eine Riegelsymmetrie verlegt wird, darf ich den Alu/Kunst ins Holz legen.
                        weiter = False
                        ' ALLG_LinksOben chooses the yLage pair: 2 as primary and 4 as fallback
                        ' when true, otherwise 1 and 3.
                        If ALLG_LinksOben(BS0bld(bldptr).kurs.ToString, BS0bld(bldptr).aussen, 0, False) Then
                            ix = 2 : iy = 4
                        Else
                            ix = 1 : iy = 3
                        End If

                        ' The first profile in the range iProfV to iProfB with yLage = ix and yWas
                        ' 0 decides. If it carries bBeiRiegelKopplungNehmen it is taken directly;
                        ' otherwise weiter starts the fallback search. If nothing matches, the
                        ' piece stays unchanged.
                        For iZugefuegt = SSKrsysv(BS0bldueb(piIdxUeb).iPtrSys).iProfV To SSKrsysv(BS0bldueb(piIdxUeb).iPtrSys).iProfB
                            'RahmenSYSTEM durchlaufen!
                            If SSKrsysp(iZugefuegt).yLage = ix And SSKrsysp(iZugefuegt).yWas = 0 Then
                                'gefunden
                                If SSKrsysp(iZugefuegt).bBeiRiegelKopplungNehmen = True Then
                                    'Knick übernehmen, aber längenmäßig auf die Stärke des Holzteiles anpassen.
                                    BS0bld(bldptr).stdptr = SSKrsysp(iZugefuegt).iStdPtr
                                    ' The width is read through SSKhpv's iPtrHP into SSKhp's
                                    ' eBreite.
                                    BS0bld(bldptr).breite = SSKhp(SSKhpv(SSKrsysp(iZugefuegt).iStdPtr).iPtrHP).eBreite

                                    Exit For 'iZugefuegt =
                                Else
                                    weiter = True
                                    Exit For 'iZugefuegt =
                                End If
                            End If
                        Next iZugefuegt
                        If weiter Then

                            ' The fallback takes the first profile with yLage = iy and yWas 0,
                            ' without checking the coupling flag.
                            For iZugefuegt = SSKrsysv(BS0bldueb(piIdxUeb).iPtrSys).iProfV To SSKrsysv(BS0bldueb(piIdxUeb).iPtrSys).iProfB
                                'RahmenSYSTEM durchlaufen!
                                If SSKrsysp(iZugefuegt).yLage = iy And SSKrsysp(iZugefuegt).yWas = 0 Then
                                    BS0bld(bldptr).stdptr = SSKrsysp(iZugefuegt).iStdPtr
                                    BS0bld(bldptr).breite = SSKhp(SSKhpv(SSKrsysp(iZugefuegt).iStdPtr).iPtrHP).eBreite

                                    Exit For 'iZugefuegt =
                                End If
                            Next iZugefuegt
                        End If
                    End If
                End If
            End If
            ' Advances along the ring; the loop condition compares against the start piece.
            bldptr = Nachfolgerbld(bldptr, 1, BS0bld)

        Loop While bldptr <> vorbld
        '---------------------------------------------------------------------------------------------------------------------
        Public50.csFehlerzeile = clErrorSave
    End Sub 'MBRA_WaagerechteKopplung()

End Module
