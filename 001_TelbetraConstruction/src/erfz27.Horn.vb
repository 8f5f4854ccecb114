' Helper routines for the window and door configurator, working on shared global tables: frame and
' sash profile rings (BS1bld, BS1felds), field overviews (BSfeldueb, BSfeldupd), glass records and
' update records. Sash and frame elements form circular chains that the routines walk from a start
' pointer back to itself, either through Nachfolgerflg/Vorgaengerflg or through the wptr link.
' HornFeldGrenzen calls Hornlaenge for each sash profile to widen a field's Y limits for wood
' material. UwWert combines frame Uf, glass Ug and edge values into an area-weighted Uw value.
' Every routine saves csFehlerzeile, sets its own constant and restores the saved value before
' each exit.
Option Explicit On

Imports System.Math
Imports Telbetra.Construction.Text
Imports Telbetra.Construction.Types

Partial Module erfz27
    '/**********************************************************************************************/
    '/*                                                                                            */
    '/*      MODULNAME       erfz27                                                                */
    '/*                                                                                            */
    '/*      DATUM           25.05.1993                                                            */
    '/*                                                                                            */
    '/*      PROGRAMM-       Online-Konfigurator                                                   */
    '/*      BESCHREIBUNG:                                                                         */
    '/*                      Allg. Unterprogramme, DLL                                             */
    '/*                                                                                            */
    '/*      UPROG-NAMEN:                                                                          */
    '/*                      B41_B43                                                               */
    '/*                      EH_SatzZuruecksetzen                                                  */
    '/*                      HornFeldGrenzen                                                       */
    '/*                      IdNr_Fliegengitter                                                    */
    '/*                      IdNr_jalousie                                                         */
    '/*                      SEGM_anzseg                                                           */
    '/*                      U_SaetzeLoeschen                                                      */
    '/*                      UwWert                                                                */
    '/*                      ZeigerJpgSkizze                                                       */
    '/*                                                                                            */
    '/**********************************************************************************************/

    '01.01.92 Funktion  : AEIR_ZweiSegmenteFlg
    '             Prüfung, ob Türfeld zwei oder mehr Segmente hat
    ' Aufruf: AEIR_ZweiSegmenteFlg(piFeldIdx, piFeldNr)
    Function AEIR_ZweiSegmenteFlg(ByRef piFeldIdx As Short, ByRef piFeldNr As Short) As Boolean
        ' Returns False when the field's yWoER is not 2. Otherwise it takes the field's sides, and
        ' only the first or last field of the group is tested. A 45° helper line from the outer
        ' corner must cut that side's einlg segment at least 10 units away from both of its ends.
        Dim iAnz As Short
        Dim eSchnittX As Single
        Dim eSchnittY As Single

        ' Saving the caller's value and restoring it on every exit path keeps csFehlerzeile
        ' pointing at the caller once this routine returns; an early Exit that skipped the restore
        ' would leave this routine's constant behind.
        Const csThisProc As Integer = 6217098
        Dim csvor_Proc As Integer = csFehlerzeile
        csFehlerzeile = csThisProc

        Dim iPtr As Short
        Dim iNrER As Short
        Dim tHilfslinie As New echtkoord
        Dim tEinlauf As New echtkoord
        Dim iSeitenPtr(1) As Short
        Dim iFeldNrn(1) As Short

        If BSfeldupd(piFeldNr).yWoER <> 2 Then
            AEIR_ZweiSegmenteFlg = False
            csFehlerzeile = csvor_Proc
            Exit Function
        End If

        iNrER = BSfeldupd(piFeldNr).iNrER
        ' The result is preset to True. With fewer than two sides it is returned unchanged,
        ' without any geometric test.
        AEIR_ZweiSegmenteFlg = True
        EckigRundEingabeOk_ZutrFeldseiten(piFeldIdx, iAnz, iSeitenPtr, False, iNrER)
        If iAnz < 2 Then
            csFehlerzeile = csvor_Proc
            Exit Function
        End If

        ' The same call with True fills field numbers instead of side pointers, so iFeldNrn(n) and
        ' iSeitenPtr(n) are used as describing the same position n.
        EckigRundEingabeOk_ZutrFeldseiten(piFeldIdx, iAnz, iFeldNrn, True, iNrER)
        ' For the first field the helper line starts at the outer line's start point and runs
        ' +100/-100. For the last field it starts at the end point and runs -100/-100, so both
        ' lines point diagonally inward.
        If piFeldNr = iFeldNrn(1) Then
            iPtr = iSeitenPtr(1)
            tHilfslinie.ax = BS1felds(iSeitenPtr(1)).aussen.ax
            tHilfslinie.ay = BS1felds(iSeitenPtr(1)).aussen.ay
            tHilfslinie.ex = tHilfslinie.ax + 100
            tHilfslinie.ey = tHilfslinie.ay - 100
        ElseIf piFeldNr = iFeldNrn(iAnz) Then
            iPtr = iSeitenPtr(iAnz)
            tHilfslinie.ax = BS1felds(iSeitenPtr(iAnz)).aussen.ex
            tHilfslinie.ay = BS1felds(iSeitenPtr(iAnz)).aussen.ey
            tHilfslinie.ex = tHilfslinie.ax - 100
            tHilfslinie.ey = tHilfslinie.ay - 100
        Else
            ' A field that is neither first nor last in the group is not treated as a two-segment
            ' field.
            AEIR_ZweiSegmenteFlg = False
            csFehlerzeile = csvor_Proc
            Exit Function
        End If

        ' Working on a clone keeps the einlg coordinates of BS1felds unchanged while the
        ' intersection is computed.
        tEinlauf = BS1felds(iPtr).einlg.Clone()
        Schnittlinielinie(tHilfslinie.ax, tHilfslinie.ay, tHilfslinie.ex, tHilfslinie.ey, tEinlauf.ax, tEinlauf.ay, tEinlauf.ex, tEinlauf.ey, eSchnittX, eSchnittY, False)
        If PunktinStrecke(tEinlauf.ax, tEinlauf.ay, tEinlauf.ex, tEinlauf.ey, eSchnittX, eSchnittY, False, 0, False) Then
            ' Example: einlg from (0,0) to (200,0) cut at x=5 is within 10 of the start, so the
            ' result is False; a cut at x=100 keeps True.
            If AbstandAnachB(tEinlauf.ax, tEinlauf.ay, eSchnittX, eSchnittY) < 10 Or AbstandAnachB(tEinlauf.ex, tEinlauf.ey, eSchnittX, eSchnittY) < 10 Then
                AEIR_ZweiSegmenteFlg = False
            End If
        Else
            AEIR_ZweiSegmenteFlg = False
        End If
        csFehlerzeile = csvor_Proc
    End Function

    '28.04.93 FUnktion : UwWert 
    'Aufruf : erfz02 - Überprüfung des   UW-WERTES 
    'Ablauf : Berechnung des UW-WERTES  
    '         W/(qm.k)
    '         Für Holzfenster gelten gesonderte Bestimmung für Uf-Werte
    'UwWert = ( (Ufenst*Afenst) + (Ug*Ag) + L*w ) / Agesamt 

    '-----------------------------------Unterprogramme ---------------------------------------------

    Sub B41_B43(ByRef peBermodAllg As Single())

        ' Counts every frame and every sash without a horn into peBermodAllg(41..43). The category
        ' is 1 when all ring elements have sTypER "l" and none has kurs 2, 4, 6 or 0; it is 2 when
        ' all are "l" but such a kurs occurs; it is 3 when any element is not "l".
        Dim hptr As Short
        Dim blptr As Short
        Dim iMoelzg As Short
        Dim k As Short
        Dim iFert As Short

        Const csThisProc As Integer = 6217104
        Dim csvor_Proc As Integer = csFehlerzeile
        csFehlerzeile = csThisProc

        Dim tmpBS1zb_anz As Short = BS1z.bldueb
        For k = 1 To tmpBS1zb_anz
            ' Parts for which ALLG_Teilfertigung_Setzen reports a non-zero iFert are not counted.
            ALLG_Teilfertigung_Setzen(1, 2, 2, k, iFert, 0, 0, 0)
            If iFert = 0 Then
                iMoelzg = 1
                blptr = BS1bldueb(k).ptr
                hptr = blptr
                Do
                    'Blendrahmendaten
                    If BS1bld(hptr).sTypER <> "l" Then
                        ' Category 3 outranks the others, so the scan stops at the first element
                        ' that is not "l".
                        iMoelzg = 3
                        Exit Do
                    End If
                    ' Category 2 is only a provisional result; the loop keeps going because a
                    ' later element may still raise it to 3.
                    If InStr("2460", BS1bld(hptr).kurs) > 0 Then
                        iMoelzg = 2
                    End If
                    ' wptr links the frame elements in a ring, and the loop ends when it arrives
                    ' back at the starting pointer.
                    hptr = BS1bld(hptr).wptr
                Loop While hptr <> blptr
                ' Example: a ring with only "l" elements and one kurs "4" gives iMoelzg 2, which
                ' adds 1 to peBermodAllg(42).
                peBermodAllg(40 + iMoelzg) = peBermodAllg(40 + iMoelzg) + 1
            End If
        Next k

        Dim tmpBSz_feldueb As Short = BSz.feldueb
        For k = 1 To tmpBSz_feldueb
            ' Bit 64 of hz marks a horn field; such sashes are left out of the count.
            If (Asc_C(BSfeldueb(k).hz) And 64) = 0 Then ' kein Horn
                ALLG_Teilfertigung_Setzen(1, 2, 3, k, iFert, 0, 0, 0)
                If iFert = 0 Then
                    iMoelzg = 1
                    blptr = BSfeldueb(k).fptr(1)
                    hptr = blptr
                    ' If the first sash element carries kz bit 4, the start moves one step on, and
                    ' that successor then becomes the loop's stop point.
                    If (Asc_C(BS1felds(hptr).kz) And 4) = 4 Then
                        hptr = Nachfolgerflg(hptr, 4, BS1felds, False)
                        blptr = hptr
                    End If
                    Do
                        'Fluegelprofil
                        If BS1felds(hptr).sTypER <> "l" Then
                            iMoelzg = 3
                            Exit Do
                        End If
                        If InStr("2460", BS1felds(hptr).kurs) > 0 Then
                            iMoelzg = 2
                        End If
                        hptr = Nachfolgerflg(hptr, 4, BS1felds, False)
                    Loop While hptr <> blptr
                    peBermodAllg(40 + iMoelzg) = peBermodAllg(40 + iMoelzg) + 1
                End If
            End If
        Next k
        csFehlerzeile = csvor_Proc

    End Sub
    '16.08.95
    ' Aufruf: EH_SatzZuruecksetzen
    ' Ablauf: Löschen von UC-Sätzen im Fertigungsfeld, falls Einzelhornzu-sammenhang  besteht
    ' INPUT:  csTyp       : Satztyp
    '       : piZwNr      : Zwischengrossnummer
    '       : psIdNr2     : ID-Nummer
    '       : piAnz       : Zeiger-Endwert der Schleife
    '       : psIdNr3     : ID-Nr. der E-Verbindung
    'Wirkung auf: p:DBzaehler.cksatz
    ' 17.07.98 Löschen ohne EH-Prüfung
    Sub EH_SatzZuruecksetzen(ByVal psTyp As String, ByVal piZwNr As Short, ByVal psIdNr2 As String, ByVal psIdNr3 As String, ByVal piAnz As Short, ByRef BS0bldupd As Trahmenupdate())

        ' Clears chbyte on update records 1..piAnz that match type and idnr1. For type "E", idnr2
        ' and idnr3 must also match; other types ignore them.
        Dim j As Short
        Dim k As Short

        Const csThisProc As Integer = 6217102
        Dim csvor_Proc As Integer = csFehlerzeile
        csFehlerzeile = csThisProc

        ' k acts as a bitmask: bit 1 requires idnr2 to match and bit 2 requires idnr3 to match. It
        ' stays 0 for every type except "E".
        If psTyp = "E" Then
            k = 3
        End If
        For j = 1 To piAnz
            If BS0bldupd(j).typ = psTyp And BS0bldupd(j).idnr1 = piZwNr Then
                If ((k And 1) = 1 And BS0bldupd(j).idnr2 = psIdNr2) Or ((k And 1) = 0) Then
                    If ((k And 2) = 2 And BS0bldupd(j).idnr3 = psIdNr3) Or ((k And 2) = 0) Then
                        ' Setting chbyte to character 0 resets the record in place; it stays in
                        ' the array and the record count is not changed.
                        BS0bldupd(j).chbyte = StringTools.Chr(0)
                    End If
                End If
            End If
        Next j
        csFehlerzeile = csvor_Proc

    End Sub

    Sub IdNr_Jalousie(ByRef piIdx As Short, ByRef piIdNr As Short())

        Const csThisProc As Integer = 6217104
        Dim csvor_Proc As Integer = csFehlerzeile
        csFehlerzeile = csThisProc

        ' Both outputs start at 0, so an iVermBasis other than 0, 1 or 2 returns zeros.
        piIdNr(1) = 0
        piIdNr(2) = 0
        Select Case BSbereichJ(piIdx).iVermBasis
            Case 0
                ' The first two iIdNr entries are passed as characters to ALLG_FeldAusEbeneRang to
                ' obtain a field number. With basis 0 the third entry is also returned as the
                ' second id.
                piIdNr(1) = ALLG_FeldAusEbeneRang(StringTools.Chr(BSbereichJ(piIdx).iIdNr(0)), StringTools.Chr(BSbereichJ(piIdx).iIdNr(1)))
                piIdNr(2) = BSbereichJ(piIdx).iIdNr(2)
            Case 1, 2
                piIdNr(1) = ALLG_FeldAusEbeneRang(StringTools.Chr(BSbereichJ(piIdx).iIdNr(0)), StringTools.Chr(BSbereichJ(piIdx).iIdNr(1)))
        End Select
        csFehlerzeile = csvor_Proc

    End Sub

    Sub IdNr_Fliegengitter(ByRef piIdx As Short, ByRef piIdNr As Short())

        Const csThisProc As Integer = 6217106
        Dim csvor_Proc As Integer = csFehlerzeile
        csFehlerzeile = csThisProc

        ' For basis 0, searches frame fields 1..BSz.iBldfeld for the first whose four-part id
        ' equals the stored iIdNr(0..3). piIdNr(1) stays 0 if none matches.
        Dim i As Short
        Dim j As Short
        Dim iIdNrBld(3) As Short
        piIdNr(1) = 0
        Dim bGleich As Boolean
        Select Case BSbereichF(piIdx).iVermBasis
            Case 0
                For i = 1 To BSz.iBldfeld
                    Fliegengitter_IdNr_BldFeld(i, iIdNrBld)
                    bGleich = True
                    For j = 0 To 3
                        If BSbereichF(piIdx).iIdNr(j) <> iIdNrBld(j) Then
                            bGleich = False
                            Exit For
                        End If
                    Next j
                    If bGleich Then
                        piIdNr(1) = i
                        Exit For
                    End If
                Next i
            Case 1
                ' For basis 1 the field number comes directly from the stored level and rank
                ' characters, without a search.
                piIdNr(1) = ALLG_FeldAusEbeneRang(StringTools.Chr(BSbereichF(piIdx).iIdNr(0)), StringTools.Chr(BSbereichF(piIdx).iIdNr(1)))
        End Select
        csFehlerzeile = csvor_Proc

    End Sub

    Function Hornlaenge(ByVal pbHolz As Boolean, ByVal piFeldNr As Short, ByVal piIdx As Short, ByVal piLage As Short, Optional ByRef piEckPtr As Short = 0) As Single

        Const csThisProc As Integer = 6217108
        Dim csvor_Proc As Integer = csFehlerzeile
        csFehlerzeile = csThisProc

        Dim iNachbar As Short
        Dim iSeite As Short
        Dim iVbPtr As Short
        Dim iEckPtr As Short
        Dim bFlg2 As Boolean
        Dim bFlg1 As Boolean
        Dim bUrfeld As Boolean
        Dim bLage1 As Boolean
        Dim bLage2 As Boolean
        Dim sTypKurs As String = ""

        ' The result stays 0 unless pbHolz is set, the profile is l1 or l5, and a suitable
        ' neighbour with a corner connection of type "3" or "4" is found. In that case the horn
        ' length comes from SSHfeckvb, and piEckPtr receives the corner pointer.
        Hornlaenge = 0
        If pbHolz Then
            sTypKurs = BS1felds(piIdx).typ & BS1felds(piIdx).kurs
            ' Only hz values whose low three bits are 5, 6 or 7 let the field flags
            ' fflg(1)/fflg(2) take effect.
            If (Asc_C(BSfeldueb(piFeldNr).hz) And 7) > 4 Then
                If Asc_C(BSfeldueb(piFeldNr).fflg(1)) > 0 Then
                    bFlg1 = True
                End If
                If Asc_C(BSfeldueb(piFeldNr).fflg(2)) > 0 Then
                    bFlg2 = True
                End If
            End If

            ' For l1, flag 2 with position 1 looks at the predecessor on side 1. Flag 1 with
            ' position 2 looks at the successor on side 2.
            If sTypKurs = "l1" Then
                If bFlg2 Or bFlg1 Then
                    If bFlg2 And piLage = 1 Then
                        iNachbar = Vorgaengerflg(piIdx, 2, BS1felds)
                        iSeite = 1
                        bLage1 = True
                    ElseIf bFlg1 And piLage = 2 Then
                        iNachbar = Nachfolgerflg(piIdx, 2, BS1felds, False)
                        iSeite = 2
                        bLage2 = True
                    End If
                ElseIf piLage = 1 Then
                    ' Without field flags, l1 at position 1 uses its predecessor only when that
                    ' neighbour's original field has snr above 1000; otherwise iNachbar is reset
                    ' to 0 and no horn is returned.
                    iNachbar = Vorgaengerflg(piIdx, 2, BS1felds)
                    iSeite = 1
                    If BSurfelds(BS1felds(iNachbar).snr).snr > 1000 Then
                        bUrfeld = True
                    Else
                        iNachbar = 0
                    End If
                End If
            ElseIf sTypKurs = "l5" Then
                ' l5 mirrors l1: flag 2 with position 1 uses the successor on side 2, flag 1 with
                ' position 2 uses the predecessor on side 1, and the unflagged case needs position
                ' 2.
                If bFlg2 Or bFlg1 Then
                    If bFlg2 And piLage = 1 Then
                        iNachbar = Nachfolgerflg(piIdx, 2, BS1felds, False)
                        iSeite = 2
                        bLage1 = True
                    ElseIf bFlg1 And piLage = 2 Then
                        iNachbar = Vorgaengerflg(piIdx, 2, BS1felds)
                        iSeite = 1
                        bLage2 = True
                    End If
                ElseIf piLage = 2 Then
                    iNachbar = Nachfolgerflg(piIdx, 2, BS1felds, False)
                    iSeite = 2
                    If BSurfelds(BS1felds(iNachbar).snr).snr > 1000 Then
                        bUrfeld = True
                    Else
                        iNachbar = 0
                    End If
                End If
            End If

            ' The neighbour's kz bit 8 (side 1) or 16 (side 2) must be clear for the neighbour to
            ' be considered.
            If iNachbar > 0 AndAlso (Asc_C(BS1felds(iNachbar).kz) And (8 * iSeite)) = 0 Then
                sTypKurs = BS1felds(iNachbar).typ & BS1felds(iNachbar).kurs
                ' The neighbour has to be l7 for position 1 or the original-field case, and l3 for
                ' position 2.
                If (sTypKurs = "l7" And bLage1) Or (sTypKurs = "l3" And bLage2) Or (sTypKurs = "l7" And bUrfeld) Then
                    iVbPtr = BS1felds(piIdx).vbptr(iSeite)
                    If iVbPtr > 0 Then
                        iEckPtr = BS1averb(iVbPtr).ptr
                        If iEckPtr > 0 Then
                            ' Only corner types "3" and "4" carry a horn length; any other type
                            ' leaves the result at 0.
                            Select Case SSHfeckvb(iEckPtr).typ
                                Case "3"c, "4"c
                                    Hornlaenge = SSHfeckvb(iEckPtr).eHornLg
                                    piEckPtr = iEckPtr
                            End Select
                        End If
                    End If
                End If
            End If
        End If
        csFehlerzeile = csvor_Proc

    End Function

    '21.09.93 Aufruf: HornFeldGrenzen()
    '-------------------------------------------------------------------------------------------
    'Funktion : Einrücken der Feldgrenzen um Horn-Laenge
    '          nur Holzbearbeitung
    'Input:    piFeldnr,ptMinmax
    'Output:   ptMinmax
    '--------------------------------------
    'Globale DB-Felder :  BSfeldueb.fptr
    '                     BS1felds.vbptr,averb.typ,averb.ptr,averb.lage,averb.feck.laenge,feck.bstrtyp,.typ 
    Sub HornFeldGrenzen(ByVal piFeldNr As Short, ByRef ptMinmax As echtkoord)

        ' Walks the field's sash ring and keeps, separately for position 1 and position 2, the
        ' largest horn length of any l1 or l5 profile. It then moves the field's Y limits outward
        ' by those maxima. Non-wood material leaves ptMinmax unchanged.
        Dim hptr As Short
        Dim blptr As Short
        Dim hlg As Single
        Dim hornlg(2) As Single
        Dim hpIdNrVb(2) As Short

        Const csThisProc As Integer = 6217112
        Dim csvor_Proc As Integer = csFehlerzeile
        csFehlerzeile = csThisProc
        If CSaftmerk.material.IsWoodOrWoodAluminum Then
            ' hpIdNrVb maps position 1 to hornlg(1) and position 2 to hornlg(2).
            hpIdNrVb(1) = 1 : hpIdNrVb(2) = 2

            blptr = BSfeldueb(piFeldNr).fptr(1)
            If blptr > 0 Then

                hptr = blptr
                ' The start is moved past an element with kz bit 4, in the same way as in B41_B43.
                If (Asc_C(BS1felds(hptr).kz) And 4) = 4 Then
                    hptr = Nachfolgerflg(hptr, 4, BS1felds, False)
                    blptr = hptr
                End If
                Do
                    'Fluegelprofil
                    If InStr("l1,l5", BS1felds(hptr).typ & BS1felds(hptr).kurs) > 0 Then

                        ' hornlg starts at 0, so only positive horn lengths change the limits.
                        hlg = Hornlaenge(True, piFeldNr, hptr, 1)
                        If hlg > hornlg(hpIdNrVb(1)) Then hornlg(hpIdNrVb(1)) = hlg

                        hlg = Hornlaenge(True, piFeldNr, hptr, 2)
                        If hlg > hornlg(hpIdNrVb(2)) Then hornlg(hpIdNrVb(2)) = hlg

                    End If
                    hptr = Nachfolgerflg(hptr, 4, BS1felds, False)
                Loop While hptr <> blptr

                ' Example: maxima 40 (position 1) and 25 (position 2) turn ay=0, ey=1200 into
                ' ay=-40, ey=1225.
                ptMinmax.ay -= hornlg(1)
                ptMinmax.ey += hornlg(2)

            End If
        End If
        csFehlerzeile = csvor_Proc

    End Sub

    'Uwert=(uf*af+ug*ag+w*l)/apaket
    Function UwWert(ByRef peUwWert2NK As Single) As Single

        ' Computes Uw = (frame term + Σ(Ug·Ag + psi·L)) / total area. peUwWert2NK receives the
        ' value at two decimals; the return value has one decimal from 1 upward and two decimals
        ' below 1. The result is 0 whenever a required Uf or glass value is 0.
        Dim gptr As Short
        Dim gptrsave As Short
        Dim lptr As Short 'Pointer auf Element der lambdaliste
        Dim elafl As Short 'Nr des aktuellen Zwischengrosses
        Dim agaes As Single
        Dim svg As Single
        Dim uft As Single
        Dim uglas As Single
        Dim uglasgb As Single
        Dim alw As Single
        Dim lglas As Single
        Dim je As Boolean 'true, falls erster Eintrag in der Datei
        Dim apak As Single
        Dim hUfProfil As Boolean
        Dim pUwWert2NK As Single
        Dim usprflg As Single

        Const csThisProc As Integer = 6217100
        Dim csvor_Proc As Integer = csFehlerzeile
        csFehlerzeile = csThisProc


        Dim pe2Blendrahmen As New echtkoord

        ' For wood, Uf is the frame system value plus the wood species surcharge dUf.
        If CSaftmerk.material.IsWoodOrWoodAluminum Then 'da Allg_Check1() fkt hier nicht aufgerufen wird ( qm 1.46)
            hUfProfil = False
            uft = SSHblds(SSHz.iIdxRsys).eUfWert + SSMholzart(CSaftmerk.iHolzArt(0)).dUf
        Else
            ' For other materials, Uf comes either from the profile calculation or from
            ' STDK_UfWert, falling back to the system table when that returns 0.
            hUfProfil = SSKvorbeleg(1).bUfUeberProfil
            If hUfProfil Then
                uft = UfWertProfil(usprflg)
            Else
                uft = STDK_UfWert()
                If uft = 0 Then
                    uft = SSKrsysa(SSKrsysv(SSKz.iIdxRsys).iPtrAllg).eUfWert
                End If
            End If
        End If
        'groessten Blendrahmen suchen und seine Flaeche berechnen
        If (Asc_C(CSaftmerk.merkmal5) And 64) > 0 And CSaftmerk.bldr = 4 Then 'Türstock
            ' For a door frame, the area is the product of two table values divided by 1,000,000;
            ' for example, 1000 and 2100 give 2.1.
            apak = vbldrutab(1).wert * vbldrutab(2).wert / 1000000
        Else
            ' Otherwise GRZ_fenster returns the largest frame's area in apak. Mode "B" is used
            ' only when Uf comes from the profile and coupling evaluation is off.
            If CSaftmerk.material.IsWoodOrWoodAluminum Then
                GRZ_fenster(1, BS1z.zwbld, BS1zwbld, pe2Blendrahmen, "A", "Q", apak, 0, 0, False)
            ElseIf (Not hUfProfil) OrElse (SSKvorbeleg(1).bUfAufdKoppAuswerten) Then
                GRZ_fenster(1, BS1z.zwbld, BS1zwbld, pe2Blendrahmen, "A", "Q", apak, 0, 0, False)
            Else
                GRZ_fenster(1, BS1z.zwbld, BS1zwbld, pe2Blendrahmen, "B", "Q", apak, 0, 0, False)
            End If
        End If
        ' When no Uf value is available, the whole calculation is skipped and 0 is returned.
        If uft = 0 Then 'Uf-Wert nicht vorhanden
            UwWert = 0
        Else
            je = True
            svg = 0
            ' Glass panes of each field form a ring through BSglas.wptr starting at gptr(1);
            ' fields with gptr 0 have no glass.
            For elafl = 1 To BSz.feldueb
                gptr = BSfeldueb(elafl).gptr(1)
                gptrsave = gptr
                If gptr > 0 Then
                    Do
                        ' GRZ_glas delivers the pane area in alw and its edge length in lglas.
                        ' Pane areas add up in agaes, which is later subtracted from apak to get
                        ' the frame area.
                        Call GRZ_glas(gptr, pe2Blendrahmen, "Q", alw, lglas, 0, True, False)
                        agaes += alw
                        Call FLLG_HoleUwWertDaten(elafl, BSglasupd(gptr).fuptr, uglas, uglasgb, lptr)
                        ' A missing Ug, or a missing edge value while lptr is not 1, aborts with 0
                        ' instead of returning a partial Uw.
                        If uglas = 0 OrElse (uglasgb = 0 AndAlso lptr <> 1) Then
                            UwWert = 0
                            csFehlerzeile = csvor_Proc
                            Exit Function
                        End If
                        ' svg accumulates Ug·Ag + psi·L over all panes.
                        svg = svg + uglas * alw + uglasgb * lglas
                        'Ausgabe-Auswertung für Übertragung aus TI und WP (qm 1.46)
                        If gbUfwerteProfilInDatei Then
                            ' The first call receives je True, which marks the first entry written
                            ' to the file.
                            AUSW_UfProfilDatei_Glaswerte(je, elafl, gptr, alw, lglas, uglas, uglasgb, svg)
                            je = False
                        End If
                        gptr = BSglas(gptr).wptr
                    Loop While gptr <> gptrsave
                End If
            Next elafl

            ' In the profile case uft is added unweighted, so it is used as the frame's complete
            ' contribution; otherwise uft is weighted by the frame area apak - agaes.
            If hUfProfil Then
                pUwWert2NK = (uft + svg) / apak
            Else
                ' Example: uft 1.2, apak 2.0, agaes 1.5, svg 1.8 gives (1.2·0.5 + 1.8)/2.0 = 1.2.
                pUwWert2NK = (uft * (apak - agaes) + svg) / apak
            End If
            ' A value of 0.87 keeps its two decimals, while values of 1 or more are reduced to one
            ' decimal for the returned result.
            peUwWert2NK = ALLG_Runden(pUwWert2NK, 2) 'auf 2 Ntsst gerundet
            'Runden auf 1 NK
            If pUwWert2NK < 1 Then
                'keine Rundung auf 1NK, falls kleiner 1
                pUwWert2NK = peUwWert2NK
            Else
                pUwWert2NK = ALLG_Runden(pUwWert2NK, 1)
            End If

            ' The output file receives the one-decimal result together with the inputs used to
            ' compute it.
            If gbUfwerteProfilInDatei Then
                AUSW_UfProfilDatei_UwWert(hUfProfil, apak, agaes, uft, svg, pUwWert2NK)
            End If
            UwWert = pUwWert2NK
        End If
        csFehlerzeile = csvor_Proc
    End Function

    '26.08.92
    'Aufruf: B44 : STÜCKLISTE - Ausgabe/Arbeitsvorbereitung 
    'Ablauf: Berechnung der Anzahl an Segmenten von Türfeldern und vom UW-Schiene für eine Türanlage
    ' OUT  :  SEGM_anzseg= Nr der Segmente bei Türfeldern 
    Function SEGM_anzseg(ByVal peRadiusAussen As Single, ByVal peRadiusInnen As Single, ByVal peMaxBreite As Single, _
                        ByVal peSchnittBreite As Single, ByVal peOfw As Single) As Short
        ' Finds the smallest segment count whose depth Ra - Ri·cos(ofw/2/n) fits into the maximum
        ' width minus two cut widths. More than 99 segments returns -1.
        Dim piAnz As Short
        Dim pe2SchnittBreite As Single
        Dim pfw As Double

        Const csThisProc As Integer = 6217110
        Dim csvor_Proc As Integer = csFehlerzeile
        csFehlerzeile = csThisProc

        ' Example: width 300 and cut width 10 leave 280.
        pe2SchnittBreite = peMaxBreite - 2 * peSchnittBreite
        Do
            piAnz += 1
            If piAnz > 99 Then SEGM_anzseg = -1 : csFehlerzeile = csvor_Proc : Exit Function
            ' The angle is converted to radians. With ofw 90, Ra 1000 and Ri 900: n=1 gives
            ' 1000-636.4=363.6, which is above 280; n=2 gives 1000-831.5=168.5, so the count is 2.
            pfw = peOfw / 2 / piAnz * 3.141593 / 180
        Loop Until CSng(peRadiusAussen - peRadiusInnen * Cos(pfw)) <= pe2SchnittBreite
        'Segmentanzahl gerade, dann +1 falls abgebügelt wird
        If piAnz Mod 2 = 0 AndAlso (Asc_C(CSaftmerk.merkmal3) And 8) = 8 Then
            ' With merkmal3 bit 8 set, an even count such as 2 becomes 3.
            piAnz += 1
        End If
        SEGM_anzseg = piAnz
        csFehlerzeile = csvor_Proc
    End Function

    Sub U_SaetzeLoeschen(ByVal piZwnr As Short, ByVal BS0z As Tzaehler, ByVal BS0bldupd As Trahmenupdate())

        Const csThisProc As Integer = 6217114
        Dim csvor_Proc As Integer = csFehlerzeile
        csFehlerzeile = csThisProc

        ' Removes every "U" update record whose idnr1 divided by 100 (integer division) equals
        ' piZwnr, for example idnr1 1203 for piZwnr 12. The remaining records are shifted down in
        ' their original order.
        Dim i As Short
        Dim n As Short
        Dim bLoeschen(1) As Boolean

        If BS0z.rahmupd > 0 Then
            ' The flag array is sized to the record count, so indices 1..rahmupd are valid in the
            ' second loop.
            ReDim bLoeschen(BS0z.rahmupd)
            For i = 1 To BS0z.rahmupd
                If BS0bldupd(i).typ = "U" And BS0bldupd(i).idnr1 \ 100 = piZwnr Then
                    bLoeschen(i) = True
                End If
            Next i
        End If
        ' n is the write position; each kept record is copied down to n, closing the gaps left by
        ' deleted records.
        n = 0
        For i = 1 To BS0z.rahmupd
            If Not bLoeschen(i) Then
                n += 1
                BS0bldupd(n) = BS0bldupd(i)
            End If
        Next i
        ' The record count becomes the number of records kept.
        BS0z.rahmupd = n
        csFehlerzeile = csvor_Proc

    End Sub

    '20.07.99 Funktion:  ZeigerJpgSkizze
    ' Aufruf: Satzprogramme
    ' Ablauf: Bestimmung des Ptr.jpg-Zeigers für Vorgang
    'INPUT: piIdx    : Zeiger auf aktuelles Element (absolut)
    'OUTPUT: ZeigerJpgSkizze
    'GLOBALE DB-FELDER: Jpg
    Function ZeigerJpgSkizze(ByVal piIdx As Short) As Short
        ' Returns how many entries from 1 to piIdx have a sketch, meaning a non-null array whose
        ' first value is positive. That count is used as the element's sketch pointer; for
        ' example, sketches at 1 and 3 with piIdx 3 give 2.
        Dim i As Short
        Dim n As Short

        Const csThisProc As Integer = 6217116
        Dim csvor_Proc As Integer = csFehlerzeile
        csFehlerzeile = csThisProc

        n = 0
        For i = 1 To piIdx
            If BSjpg(i) IsNot Nothing AndAlso BSjpg(i)(0) > 0 Then
                n += 1
            End If
        Next i
        ZeigerJpgSkizze = n
        csFehlerzeile = csvor_Proc
    End Function

    'Funtion : ALLG_TuerblattKonflikt
    '	        Die Funktion pr"uft, ob es bei einem Feldflügel einen Konflikt
    '           mittels Wlandg entstehen kann oder entstanden ist.
    'Aufruf  : erf17.frm -> FunktionsAuswertung04()
    'Ablauf  : > Pr"ufung, ob Feld Teil des Wandges."udert wurde, Fkt wird erst beendet, wenn
    '            erste Pruefung greift 
    '          > Pr"ufung, ob Feldfügel Teil des Türwandlers ist, liefert False, wenn kein
    '            Problem vorliegt !
    'Übergabe: Feldnummer
    'Globale DB-Felder:  BSfeldupd(1,2).fuptr,BSfeldueb.fptr
    'R"uckgabe: False, wenn beide Tests erfolglos sind
    Function ALLG_TuerblattKonflikt(ByVal piFeldNr As Short, ByRef piFehler As Short) As Boolean

        ' Checks a field's door leaf against its glass and its license. It returns True with
        ' piFehler 8192 or 8191 on a conflict, and otherwise adjusts the sash and glass fuptr
        ' values and returns False.
        Dim hi As Short
        Const csThisProc As Integer = 6217117
        Dim csvor_Proc As Integer = csFehlerzeile
        csFehlerzeile = csThisProc

        'Prüfung auf Wandlung
        ALLG_TuerblattKonflikt = False
        ' A full leaf whose first glass has a door filling is always a conflict, whatever the
        ' license allows.
        If BSfeldupd(piFeldNr).bVollblatt AndAlso BSglasupd(BSfeldueb(piFeldNr).gptr(1)).bHatTuerFuellung Then
            piFehler = 8192
            ALLG_TuerblattKonflikt = True
            csFehlerzeile = csvor_Proc
        ElseIf BSfeldupd(piFeldNr).bVollblatt AndAlso Not Telbetra.Framework.SingletonBase(Of LicenseData, Lazy(Of LicenseData)).Instance.DoorLeafFrame Then
            If BSfeldueb(piFeldNr).bHatSprossen Then
                ' Fehler: Aufteilung durch Küpos nicht möglich
                piFehler = 8191
                ALLG_TuerblattKonflikt = True
            Else

                For hi = 1 To 2
                    'Wenn kein Vollblatt: Flügel- und Glasblätter löschen
                    BSfeldupd(piFeldNr).fuptr(hi) = 0
                    If BSfeldueb(piFeldNr).gptr(hi) > 0 Then BSglasupd(BSfeldueb(piFeldNr).gptr(hi)).fuptr = 0
                Next

            End If
        Else
            ' In all other cases, empty sash and glass pointers for sides 1 and 2 are set to the
            ' side number; pointers that are already set keep their values.
            For hi = 1 To 2
                'Flügel- und Glasblatt auf 1 setzen, wenn Feld verglast bzw. Flügel vorhanden ist
                If BSfeldupd(piFeldNr).fuptr(hi) = 0 Then BSfeldupd(piFeldNr).fuptr(hi) = hi
                If BSfeldueb(piFeldNr).gptr(hi) > 0 Then
                    If BSglasupd(BSfeldueb(piFeldNr).gptr(hi)).fuptr = 0 Then BSglasupd(BSfeldueb(piFeldNr).gptr(hi)).fuptr = hi
                End If
            Next
        End If
        csFehlerzeile = csvor_Proc

    End Function
End Module
