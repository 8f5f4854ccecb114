' Works out the inserts (Einleger) that sit in the rebate sides of each field, for layer-1 data
' (BS1*) and layer-2 data (BS2*). MBFE_Gesamt drives the run. For each field side it calls
' MBFE_standard, which creates insert records from the rebate-system catalogues through
' MBFE_fuellen, and then MBFE_berechnen, which resets the field's side ring and fits each insert
' with MBFE_einzel. When a fit fails, the ring is restored from a MBFE_kopiefeldvonOriginal
' snapshot and the insert is dropped with MBFE_entfernen. After that come click areas, marking
' unfinished inserts with kz "F", variant indexes, copying widths across post sides and bending
' round-topped inserts in MBFE_EckigRund. Field sides form rings walked with Nachfolgerflg and
' Vorgaengerflg, and every routine saves Public50.csFehlerzeile, writes its own marker and puts
' the saved value back on each exit path it takes.
Imports Telbetra.Construction.Types
Imports Telbetra.Construction.Text.StringTools


''' <summary>
''' ###ModulNR 6097
''' </summary>
''' <remarks></remarks>
Public Module erf264

#Region " Publicvariablen Modulebene "

    ''' <summary>
    ''' Module number; the markers that the routines below write into csFehlerzeile share this 6097
    ''' prefix.
    ''' </summary>
    Private Const klModul As System.Int16 = 6097
    Private Const klModulID As System.Int32 = 6097000

#End Region


#Region " Methoden "


#Region " Private "

#End Region


#Region " Friend "

#End Region


#Region " Public "

    ''' <summary>
    '''###ModulNR 60976
    ''' </summary>
    ''' <param name="piFeldNr"></param>
    ''' <param name="piVerbund"></param>
    ''' <param name="piFeldIdx"></param>
    ''' <param name="BS0felds"></param>
    ''' <param name="BS0fz"></param>
    ''' <param name="BS0einlf"></param>
    ''' <param name="BS0einl"></param>
    ''' <param name="BS0z"></param>
    ''' <param name="BS0bld"></param>
    ''' <param name="BS0iverb"></param>
    ''' <remarks>
    ''' Holt die Zuordnung des zum aktuellen *feld gehorigen HolzEinlegers.
    ''' Legt ein Kopie von *feld an und prüft ob Einlegerbreite mit Rahmenbreite übereinstimmt 
    ''' Passt den Einleger auf die gefundene Rahmenbreite an.
    ''' </remarks>
    Public Sub MBFE_berechnen(ByVal piFeldNr As System.Int16, ByVal piVerbund As System.Int16, ByVal piFeldIdx As System.Int16, _
                              ByRef BS0felds() As Tfeldseite, ByRef BS0fz As Tfzaehler, _
                              ByRef BS0einlf() As System.Int16, ByRef BS0einl() As Teinleger, ByRef BS0z As Tzaehler, _
                              ByRef BS0bld() As Tblendrahmen, ByRef BS0iverb() As Tiverbindung)
        '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++/
        '+++ Procedure-Historie:       *feld = **BSfeldueb.fptr
        '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++/
        Dim mif_al_guel As Boolean
        '+++ Version 1.51 Zeile eingefügt
        Dim ilLast As System.Int32 = Public50.csFehlerzeile
        ' Saves the caller's marker in ilLast and records this routine's own marker; the marker is
        ' written back at the end, so after the call csFehlerzeile again holds the caller's value.
        Public50.csFehlerzeile = 6097002

        Dim ilob As System.Int16
        Dim ilfi, ili, ilElem As System.Int16
        Dim ilcheck_start As System.Int16
        Dim ilsnr, ilFeld As System.Int16
        Dim ilAnz, ilPrue As System.Int16
        Dim mzs_feldKz As String = ""
        Dim mzs_feldebene As String
        ' mia runs parallel to mtEinl: mia(n) is the index in BS0einl of the insert whose copy
        ' sits in mtEinl(n), so results land on the original record and not on the copy. Slot 0 of
        ' both lists is not used.
        Dim mia() As System.Int16
        Dim mtEinl(1) As Teinleger
        Utility.Initialize(mtEinl)

        Dim mpfBld() As Tfeldseite
        Dim iiix() As System.Int16
        Dim mpr_alob() As System.Single
        Dim mpr_alui() As System.Single
        Dim mr_abs, mr_x, mr_y As System.Single

        Dim xy, f As System.Single '*Vers 1.28 Zeil eingefügt

        mzs_feldebene = "" '*Vers 1.68 Init eingefügt

        ReDim mia(1)   '*Vers 1.30 Zeile eingefügt

        ' Both arrays are indexed by side number in BS0felds, so they are sized to the side count
        ' fseite. They are filled only in the wood/aluminium branch below and start at zero on
        ' every call.
        ReDim mpr_alob(BS0fz.fseite) 'Holzeinleger Ansichtsbreite oben '*Vers 1.28 Zeile eingefügt
        ReDim mpr_alui(BS0fz.fseite) 'Holzeinleger Ansichtsbreite unten '*Vers 1.28 Zeile eingefügt

        ' Bit 64 of the field's hz decides three things: which kz mask (129 or 1) is cleared in
        ' the reset loop, which mask MBFE_einzel sets later through pbFib, and whether the
        ' per-side shift block further down runs at all.
        mif_al_guel = (Asc_C(Public50.BSfeldueb(piFeldNr).hz) And 64) = 64                 '*Vers 1.28 Zeile eingefügt

        '*Vers 1.30 Zeilen eingefügt
        mzs_feldKz = CStr(Public50.BSfeldueb(piFeldNr).kz)

        ' The ring for side 1 or 2 of the field starts at fptr(piFeldIdx). If that side has bit 2
        ' of kz set, the walk starts one step further and that successor becomes the stop mark.
        ' Every later walk in this routine applies the same rule, so all of them stop at the same
        ' side.
        ilfi = Public50.BSfeldueb(piFeldNr).fptr(piFeldIdx)
        ili = ilfi
        If (Asc_C(BS0felds(ili).kz) And 2) = 2 Then                                 '*Vers 1.30 Zeilen eingefügt
            ili = Nachfolgerflg(ili, 2, BS0felds)
            ilfi = ili
        End If

        ' Reset pass over the whole ring. innen is rebuilt from einlg, the insert count and both
        ' width totals go back to 0, and the kz bit that MBFE_einzel sets on covered sides is
        ' cleared. Because of this, the fits below add widths onto a clean side and repeated runs
        ' do not stack on earlier results.
        Do
            BS0felds(ili).innen = BS0felds(ili).einlg.Clone()

            If (mif_al_guel = True) Then                                                '*Vers 1.30 Zeilen eingefügt
                Call ALLG_SetzeBit(BS0felds(ili).kz, 129, 0)
            Else
                Call ALLG_SetzeBit(BS0felds(ili).kz, 1, 0)
            End If

            BS0felds(ili).anzeinl = 0
            BS0felds(ili).einlbr = 0                                                    '*Vers 1.30 Zeile eingefügt
            BS0felds(ili).eEinlbrER = 0
            ili = Nachfolgerflg(ili, 2, BS0felds)

        Loop Until ili = ilfi

        ilElem = 0

        mzs_feldebene = CStr(Public50.BSfeldueb(piFeldNr).ebene) & CStr(Public50.BSfeldueb(piFeldNr).rang) '*Vers 1.68 Zeile eingefügt
        ' Collects this field's inserts. An index entry is taken only if it is non-zero, its
        ' record has kz bits 1 and 8 clear (&H9), it has the same ebene&rang as the field, and its
        ' &H80 bit equals piVerbund. MBFE_Gesamt passes 0 for the one-sided pass and 128 for the
        ' both-sided pass, so a record whose kz code has bit 128 set is taken only in the second
        ' pass.
        For ili = 1 To BS0fz.einlf
            '*Vers 1.32 Zeilen eingefügt
            If BS0einlf(ili) > 0 Then
                If (Asc_C(BS0einl(BS0einlf(ili)).kz) And &H9) = 0 Then
                    If mzs_feldebene = (CStr(BS0einl(BS0einlf(ili)).ebene) & CStr(BS0einl(BS0einlf(ili)).rang)) Then
                        If (Asc_C(BS0einl(BS0einlf(ili)).kz) And &H80) = piVerbund Then '*Vers 1.30 Zeile eingefügt
                            ilElem = ilElem + 1

                            ReDim Preserve mtEinl(ilElem)
                            Utility.Initialize(mtEinl)  '*Vers 1.32 Zeile eingefügt

                            ' The working copy supplies breite, stdptr, zwnr and the corners for
                            ' the matching below, while MBFE_einzel and the counters write into
                            ' BS0einl(mia(n)).
                            mtEinl(ilElem) = BS0einl(BS0einlf(ili)).Clone()
                            ReDim Preserve mia(ilElem)
                            mia(ilElem) = BS0einlf(ili)
                        End If
                    End If
                End If
            End If
        Next ili

        ' Per-side shift block. It runs only for wood or wood-aluminium material, on side 2, and
        ' when bit 64 is set. For each side it sums the view widths of the matched inserts into
        ' mpr_alui and takes one top value into mpr_alob. It then turns these into eVschU for
        ' every side of the ring, and MBFE_einzel adds eVschU into every offset it computes.
        If Public50.CSaftmerk.material.IsWoodOrWoodAluminum AndAlso piFeldIdx = 2 Then '&&*Vers 1.40 Block eingefügt

            If mif_al_guel = True Then

                For ilcheck_start = 1 To ilElem

                    ' Same start-side rule as above, so this walk ends where the reset loop ended.
                    ilob = ilfi
                    If (Asc_C(BS0felds(ilob).kz) And 2) = 2 Then
                        ilob = Nachfolgerflg(ilob, 2, BS0felds)
                        ilfi = ilob
                    End If

                    ilFeld = 0
                    Do
                        ' Side number used for matching. An urfelds snr above 1000 is taken as it
                        ' is, a value from 1 to 1000 is mapped through BS1bld(...).snr, and 0 or
                        ' less gives 0. Example: snr 1004 gives 1004, while snr 4 gives
                        ' BS1bld(4).snr. MBFE_fuellen uses the same rule when it writes zwnr, so
                        ' an insert finds the side it was created from.
                        If BSurfelds(BS0felds(ilob).snr).snr > 0 Then                       '*Vers 1.30 Zeilen eingefügt
                            If BSurfelds(BS0felds(ilob).snr).snr > 1000 Then
                                ilsnr = BSurfelds(BS0felds(ilob).snr).snr
                            Else
                                ilsnr = Public50.BS1bld(BSurfelds(BS0felds(ilob).snr).snr).snr
                            End If
                        Else
                            ilsnr = 0
                        End If

                        ' An insert belongs to a side when zwnr, anfecke and endecke all agree.
                        ' The first match in ring order wins, and ilFeld stays 0 when no side
                        ' matches.
                        If (mtEinl(ilcheck_start).zwnr = ilsnr) AndAlso (mtEinl(ilcheck_start).anfecke = BS0felds(ilob).anfecke) AndAlso (mtEinl(ilcheck_start).endecke = BS0felds(ilob).endecke) Then
                            ilFeld = ilob
                            Exit Do
                        End If

                        ilob = Nachfolgerflg(ilob, 2, BS0felds)
                    Loop Until ilob = ilfi

                    ' Only inserts with both a width and a catalogue pointer count. xy is the
                    ' negated coupling value, so breite 20 with eKpEkoppl 3 adds 17 to mpr_alui;
                    ' several inserts on one side add up.
                    If (ilFeld > 0) AndAlso ((mtEinl(ilcheck_start).breite > 0) And (mtEinl(ilcheck_start).stdptr > 0)) Then

                        xy = -SSKhpfakz(SSKhp(SSKhpv(mtEinl(ilcheck_start).stdptr).iPtrHP).iPtrFalzKz(2)).eKpEkoppl  '*Vers 2.23 Zeile eingefügt

                        mpr_alui(ilFeld) = mpr_alui(ilFeld) + mtEinl(ilcheck_start).breite + xy

                        ' Top value: when bit 16 of iChange is set, the insert's own eSoAlu is
                        ' used; otherwise the catalogue eSoAluFib of falz entry 1 is used. When
                        ' several inserts match one side, the last one overwrites the earlier
                        ' ones.
                        If (BS0einl(mia(ilcheck_start)).iChange And 16) > 0 Then '*Vers 1.78 If-Block eingefügt
                            mpr_alob(ilFeld) = BS0einl(mia(ilcheck_start)).eSoAlu
                        Else
                            mpr_alob(ilFeld) = SSKhpfakz(SSKhp(SSKhpv(BS0einl(mia(ilcheck_start)).stdptr).iPtrHP).iPtrFalzKz(1)).eSoAluFib
                        End If
                    End If

                Next ilcheck_start


                ilob = ilfi
                If (Asc_C(BS0felds(ilob).kz) And 2) = 2 Then
                    ilob = Nachfolgerflg(ilob, 2, BS0felds)
                    ilfi = ilob
                End If

                Do
                    ' A side gets a shift only when its layer-1 counterpart has an insert width
                    ' and the summed view width is positive; every other side is set to 0 further
                    ' down, so no old shift is left behind.
                    If (BS1felds(ilob).einlbr > 0) AndAlso (mpr_alui(ilob) > 0) Then

                        ' Straight side: Lot gives the foot of the BS0 einlg start point on the
                        ' BS1 einlg line, and mr_abs is the distance between the two. The sign
                        ' turns negative when Vonrechtsoderlinks reports -1, meaning the point
                        ' lies on the other side of the line.
                        If (BS0felds(ilob).typ = "l") Then
                            Lot(BS1felds(ilob).einlg.ax, BS1felds(ilob).einlg.ay, BS1felds(ilob).einlg.ex, BS1felds(ilob).einlg.ey, BS0felds(ilob).einlg.ax, BS0felds(ilob).einlg.ay, mr_x, mr_y)   '*** BS0felds einfügefeld auf BS1felds einlegerfeld machen(09.09.2014)
                            mr_abs = Math.Abs(AbstandAnachB(BS0felds(ilob).einlg.ax, BS0felds(ilob).einlg.ay, mr_x, mr_y))                                          '*** BS0felds einfügefeld auf BS1felds einlegerfeld machen(09.09.2014)
                            If Vonrechtsoderlinks("O", 0, BS1felds(ilob).einlg.ax, BS1felds(ilob).einlg.ay, BS1felds(ilob).einlg.ex, BS1felds(ilob).einlg.ey, BS0felds(ilob).einlg.ax, BS0felds(ilob).einlg.ay) = -1 Then '*** BS0felds einfügefeld auf BS1felds einlegerfeld machen(09.09.2014)
                                mr_abs = -mr_abs
                            End If
                        Else
                            ' Arc side: type "a" compares radius plus breite, other arcs compare
                            ' radius minus breite. The sign flips when the BS1 radius is the
                            ' larger one for "a", or the smaller one otherwise.
                            If (BS1felds(ilob).typ = "a") Then
                                mr_abs = Math.Abs((BSbogen(BS1felds(ilob).ptr).radius + BS1felds(ilob).breite) - (BSbogen(BS0felds(ilob).ptr).radius + BS0felds(ilob).breite))
                            Else
                                mr_abs = Math.Abs((BSbogen(BS1felds(ilob).ptr).radius - BS1felds(ilob).breite) - (BSbogen(BS0felds(ilob).ptr).radius - BS0felds(ilob).breite))
                            End If

                            If (BS1felds(ilob).typ = "a") Then
                                If (BSbogen(BS1felds(ilob).ptr).radius > BSbogen(BS0felds(ilob).ptr).radius) Then '*** Vorzeicheninvertierung korrigiert(09.09.2014)
                                    mr_abs = -mr_abs
                                End If
                            Else

                                If (BSbogen(BS1felds(ilob).ptr).radius < BSbogen(BS0felds(ilob).ptr).radius) Then '*** Vorzeicheninvertierung korrigiert(09.09.2014)
                                    mr_abs = -mr_abs
                                End If
                            End If
                        End If

                        ' Example: mr_abs 4, BS1 einlbr 20, mpr_alob 8, mpr_alui 22 gives eVschU =
                        ' -4 + 20 + 8 - 22 = 2.
                        BS0felds(ilob).eVschU = -mr_abs + BS1felds(ilob).einlbr + mpr_alob(ilob) - mpr_alui(ilob)
                    Else
                        BS0felds(ilob).eVschU = 0 '*Vers 2.82
                    End If

                    ilob = Nachfolgerflg(ilob, 2, BS0felds)
                Loop Until ilob = ilfi
            End If
        End If

        ' Fitting loop. Each collected insert is located again with the same match rule and fitted
        ' one at a time in collection order. The order matters: einlbr grows after each success,
        ' and MBFE_einzel offsets by the current einlbr, so a later insert on the same side sits
        ' further inside.
        For ili = 1 To ilElem

            ilob = ilfi
            If (Asc_C(BS0felds(ilob).kz) And 2) = 2 Then
                ilob = Nachfolgerflg(ilob, 2, BS0felds)
                ilfi = ilob
            End If

            ilFeld = 0
            Do
                If BSurfelds(BS0felds(ilob).snr).snr > 0 Then                       '*Vers 1.30 Zeilen eingefügt
                    If BSurfelds(BS0felds(ilob).snr).snr > 1000 Then
                        ilsnr = BSurfelds(BS0felds(ilob).snr).snr
                    Else
                        ilsnr = Public50.BS1bld(BSurfelds(BS0felds(ilob).snr).snr).snr
                    End If
                Else
                    ilsnr = 0
                End If

                If (mtEinl(ili).zwnr = ilsnr) AndAlso (mtEinl(ili).anfecke = BS0felds(ilob).anfecke) AndAlso (mtEinl(ili).endecke = BS0felds(ilob).endecke) Then
                    ilFeld = ilob
                    Exit Do
                End If

                ilob = Nachfolgerflg(ilob, 2, BS0felds)
            Loop Until ilob = ilfi

            ' An insert with no matching side is taken out of the index list and its record is
            ' marked "F".
            If ilFeld = 0 Then                                                          '*Vers 1.30 Zeilen eingefügt
                Call MBFE_entfernen(mia(ili), BS0fz.einlf, BS0einlf, BS0einl)
            Else
                ' The snapshot covers the whole ring, not just ilFeld, because MBFE_einzel also
                ' trims innen and sets kz bits on neighbouring sides. The arrays start at size 1
                ' and are grown by MBFE_kopiefeldvonOriginal.
                ReDim iiix(1)
                ReDim mpfBld(1)                                                         '*Vers 2.24 Zeile eingefügt
                Utility.Initialize(mpfBld)
                Call MBFE_kopiefeldvonOriginal(ilfi, ilAnz, iiix, mpfBld, BS0felds)     '*Vers 2.87 Aufruf geändert
                ' A missing width or catalogue pointer counts as failure (ilPrue = -1) without
                ' calling MBFE_einzel, so the insert is restored and dropped below.
                If (mtEinl(ili).breite = 0) Or (mtEinl(ili).stdptr = 0) Then '*+++ Version 1.58 If-Bedingung geändert
                    ilPrue = -1                                                         '*Vers 1.32 Aufruf geändert
                Else
                    ' Coupling source. With field kz H or U on side 1, or h on side 2, the wood
                    ' standard STDH_HoleEinstandKopplungEinleger is used; in every other case the
                    ' catalogue chain SSKhpv, SSKhp, SSKhpfakz falz 2 is used. This is the same
                    ' kz/side test MBFE_standard uses to pick the SSH catalogue. AndAlso binds
                    ' tighter than OrElse, so the test reads as two alternatives. Both sources
                    ' give xy as a negative coupling and f = breite + xy.
                    If (InStr("HU", UCase(mzs_feldKz)) > 0) AndAlso (piFeldIdx = 1) OrElse (mzs_feldKz = "h") AndAlso (piFeldIdx = 2) Then
                        xy = -STDH_HoleEinstandKopplungEinleger(mia(ili), BS0einl)   '*+++ Version 1.27 Zeile eingefügt
                        f = mtEinl(ili).breite + xy '*+++ Version 1.27 Zeile eingefügt
                    Else
                        xy = -SSKhpfakz(SSKhp(SSKhpv(mtEinl(ili).stdptr).iPtrHP).iPtrFalzKz(2)).eKpEkoppl  '*Vers 2.23 Zeile eingefügt
                        f = mtEinl(ili).breite + xy
                    End If
                    ' xy sets the offset of the outer corner line and f the offset of the inner
                    ' one. ilPrue must arrive as 0, because MBFE_einzel leaves it untouched on
                    ' success.
                    Call MBFE_einzel(mif_al_guel, f, xy, ilFeld, BS0felds, BS0einl(mia(ili)), BS0z, BS0iverb, ilPrue) '*Vers 1.32 Aufrufsequenz geändert
                End If
                ' On failure every ring side is restored from the snapshot and ilPrue is reset, so
                ' the next insert starts from a clean state. The insert itself is then dropped.
                If ilPrue <> 0 Then                                              '*** wenn prüfung fehlschlägt Original wiederhergestellen(09.09.2014)      '*Vers 1.44 Zeile eingefügt
                    Call MBFE_OriginalfeldnachKopie(ilAnz, iiix, mpfBld, BS0felds)     '*Vers 1.40 Aufrufsequenz geändert
                    ilPrue = 0                                                          '*Vers 1.44 Initialisierung eingefügt
                    Call MBFE_entfernen(mia(ili), BS0fz.einlf, BS0einlf, BS0einl)
                Else
                    ' On success the side counts the insert, iSchicht records its place in the
                    ' stack, and einlbr grows by f. Example: two inserts with f 17 and 12 give
                    ' einlbr 17 and then 29, with iSchicht 1 and 2. eEinlbrER follows einlbr so
                    ' later routines start from the plain value.
                    BS0felds(ilFeld).anzeinl = BS0felds(ilFeld).anzeinl + 1               '*Vers 1.40 Block eingefügt
                    BS0einl(mia(ili)).iSchicht = BS0felds(ilFeld).anzeinl
                    BS0felds(ilFeld).einlbr = BS0felds(ilFeld).einlbr + f
                    BS0felds(ilFeld).eEinlbrER = BS0felds(ilFeld).einlbr '*Vers 2.26 Zeile eingefügt

                    ' A new snapshot is taken so that a later failure rolls back only to the state
                    ' that already includes this success.
                    Call MBFE_kopiefeldvonOriginal(ilfi, ilAnz, iiix, mpfBld, BS0felds) '*Vers 1.33 Aufruf geändert
                End If
            End If
        Next ili
        Public50.csFehlerzeile = ilLast
    End Sub


    ''' <summary>
    '''###ModulNR 60977
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub MBFE_EckigRund()
        ' Bends inserts that have a round top (eStich > 0) onto their arc, using layer-1 data. For
        ' each such insert it gives the profile sides an inner arc, works out the resulting insert
        ' width, clips the inner edges of the neighbours to the arc and then moves the matching
        ' connection points of other inserts onto the arc.
        Dim ilLast As System.Int32 = Public50.csFehlerzeile
        Public50.csFehlerzeile = 6097003

        Dim ili, ili2, ili3, ilmi As System.Int16
        Dim mia(2, 2) As System.Int16
        Dim mx(2, 2), my(2, 2) As System.Single
        Dim mx_xs(2), my_xs(2) As System.Single
        Dim mr_abs, mr_x, mr_y As System.Single
        Dim miNr As System.Int16
        Dim miAnzEinl As System.Int16

        Dim msName As System.String
        Dim miErrNr As System.Int16

        Dim mif_MerkNeuZeichnen As Boolean
        Dim mifeldueb(Public50.BSz.feldueb) As Boolean
        Dim ilMerkFeldDer, ilMerkFeldEin As System.Int16
        Dim milfd As System.Int16
        Dim miAnzDimen, miAnzDaten As System.Int16
        Dim DatenEinlER() As DatenEckigRundEinleger

        ' The redraw switch is switched off for the whole run; both the error exit and the normal
        ' end put the saved value back.
        mif_MerkNeuZeichnen = gtSchalter.bBearbeitenBldEinleger : gtSchalter.bBearbeitenBldEinleger = False '*Vers 2.68

        miAnzEinl = BSz.iEinlER

        For ili = 1 To miAnzEinl


            If BSeinlER(ili).eStich > 0 Then

                '-- Einlesen Hilfspunkte Einlegerdaten
                msName = "E" & ili

                mr_x = 0 '-- "0"kennzeichnet Prüfung auf Mindestmaße 
                mr_y = 0 '**** 2.05
                ' A failed input check aborts the whole routine after recording error 400 with
                ' miErrNr. Round inserts handled earlier in the loop keep their changes.
                If EckigRundEingabeOk(msName, True, miErrNr, False, mr_x, mr_y) = False Then
                    Call ALLG_FEHL_aufnehmen(2, 400, 0, "", miErrNr, False)
                    gtSchalter.bBearbeitenBldEinleger = mif_MerkNeuZeichnen
                    Public50.csFehlerzeile = ilLast
                    Exit Sub
                End If

                ReDim DatenEinlER(1)
                Utility.Initialize(DatenEinlER)
                ' DatenEinlegerER returns miAnzDaten entries (1-based), each naming a field, a
                ' profile side and an insert index.
                Call DatenEinlegerER(ili, miAnzDaten, DatenEinlER)

                For miAnzDimen = 1 To miAnzDaten
                    ' Marks the field for update with the round insert number and yWoER 3,
                    ' remembers the field for the click-area pass below, and links the layer-1
                    ' insert through iNrER; the connection pass at the end relies on that link.
                    BSfeldupd(DatenEinlER(miAnzDimen).iFeld).iNrER = ili
                    BSfeldupd(DatenEinlER(miAnzDimen).iFeld).yWoER = 3

                    mifeldueb(DatenEinlER(miAnzDimen).iFeld) = True

                    BS1einl(DatenEinlER(miAnzDimen).iIdx).iNrER = ili

                    '-- Einlegerbreite ermitteln
                    mr_abs = AbstandAnachB(BSbogen(BSeinlER(ili).iBogPtr).mpx, BSbogen(BSeinlER(ili).iBogPtr).mpy, BS1felds(DatenEinlER(miAnzDimen).iProfil).aussen.ax, BS1felds(DatenEinlER(miAnzDimen).iProfil).aussen.ay)

                    '--Rahmenfeld innen
                    BS1felds(DatenEinlER(miAnzDimen).iProfil).sTypiER = "i"c
                    ' BOG_zeigerholen(0) returns a fresh arc slot. It receives a copy of the
                    ' insert's arc with the radius set to the centre-to-outer-corner distance.
                    ' With sTypiER "i" and iPtrI pointing at this slot, MBFE_klickbereich and
                    ' MBFE_einzel read the profile's inner edge as this arc.
                    BS1felds(DatenEinlER(miAnzDimen).iProfil).iPtrI = BOG_zeigerholen(0)
                    BSbogen(BS1felds(DatenEinlER(miAnzDimen).iProfil).iPtrI) = BSbogen(BSeinlER(ili).iBogPtr).Clone()
                    BSbogen(BS1felds(DatenEinlER(miAnzDimen).iProfil).iPtrI).radius = mr_abs

                    ' Insert width on the round part: distance minus profile width minus arc
                    ' radius. Example: distance 500, eBreiteER 60, radius 400 gives eEinlbrER 40.
                    BS1felds(DatenEinlER(miAnzDimen).iProfil).eEinlbrER = mr_abs - BS1felds(DatenEinlER(miAnzDimen).iProfil).eBreiteER - BSbogen(BSeinlER(ili).iBogPtr).radius

                    ' When the field has bit 64 of hz set, the urfelds side belonging to the
                    ' profile also gets its own arc at its outer-corner distance. Its eBreiteER
                    ' becomes that distance minus the insert width minus the arc radius, using the
                    ' eEinlbrER just computed.
                    If (Asc_C(BSfeldueb(DatenEinlER(miAnzDimen).iFeld).hz) And 64) = 64 Then
                        '--Sprosse
                        miNr = BS1felds(DatenEinlER(miAnzDimen).iProfil).snr

                        mr_abs = AbstandAnachB(BSbogen(BSeinlER(ili).iBogPtr).mpx, BSbogen(BSeinlER(ili).iBogPtr).mpy, BSurfelds(miNr).aussen.ax, BSurfelds(miNr).aussen.ay)

                        '-- Sprosse außen 
                        BSurfelds(miNr).sTypER = "i"c
                        BSurfelds(miNr).iPtrER = BOG_zeigerholen(0)
                        BSbogen(BSurfelds(miNr).iPtrER) = BSbogen(BSeinlER(ili).iBogPtr).Clone()
                        BSbogen(BSurfelds(miNr).iPtrER).radius = mr_abs
                        BSurfelds(miNr).eBreiteER = mr_abs - BS1felds(DatenEinlER(miAnzDimen).iProfil).eEinlbrER - BSbogen(BSeinlER(ili).iBogPtr).radius
                    End If

                    '--------------------------------------------------------------*
                    '-- Endecken Einlegerfeld anpassen mit Rahmenfeld innen --
                    '--------------------------------------------------------------*
                    milfd = Vorgaengerflg(DatenEinlER(miAnzDimen).iProfil, 4, BS1felds)

                    Call Schnittkreislinie(BS1felds(milfd).innen.ax, BS1felds(milfd).innen.ay, BS1felds(milfd).innen.ex, BS1felds(milfd).innen.ey, BSbogen(BSeinlER(ili).iBogPtr).mpx, BSbogen(BSeinlER(ili).iBogPtr).mpy, BSbogen(BSeinlER(ili).iBogPtr).radius, mx_xs(1), my_xs(1), mx_xs(2), my_xs(2), 1, 0, 0, 0, 0, False, 0.01)

                    If my_xs(1) > my_xs(2) Then
                        BS1felds(milfd).innen.ex = ALLG_Runden(mx_xs(1), 3)
                        BS1felds(milfd).innen.ey = ALLG_Runden(my_xs(1), 3)

                    Else
                        BS1felds(milfd).innen.ex = ALLG_Runden(mx_xs(2), 3)
                        BS1felds(milfd).innen.ey = ALLG_Runden(my_xs(2), 3)
                    End If

                    BS1felds(DatenEinlER(miAnzDimen).iProfil).innen.ax = BS1felds(milfd).innen.ex
                    BS1felds(DatenEinlER(miAnzDimen).iProfil).innen.ay = BS1felds(milfd).innen.ey

                    '--------------------------------------------------------------*
                    '-- Anfangsecken Einlegerfeld anpassen mit Rahmenfeld innen --
                    '--------------------------------------------------------------*

                    milfd = Nachfolgerflg(DatenEinlER(miAnzDimen).iProfil, 4, BS1felds)

                    Call Schnittkreislinie(BS1felds(milfd).innen.ax, BS1felds(milfd).innen.ay, BS1felds(milfd).innen.ex, BS1felds(milfd).innen.ey, BSbogen(BSeinlER(ili).iBogPtr).mpx, BSbogen(BSeinlER(ili).iBogPtr).mpy, BSbogen(BSeinlER(ili).iBogPtr).radius, mx_xs(1), my_xs(1), mx_xs(2), my_xs(2), 1, 0, 0, 0, 0, False, 0.01)

                    If my_xs(1) > my_xs(2) Then
                        BS1felds(milfd).innen.ax = ALLG_Runden(mx_xs(1), 3)
                        BS1felds(milfd).innen.ay = ALLG_Runden(my_xs(1), 3)

                    Else
                        BS1felds(milfd).innen.ax = ALLG_Runden(mx_xs(2), 3)
                        BS1felds(milfd).innen.ay = ALLG_Runden(my_xs(2), 3)
                    End If

                    BS1felds(DatenEinlER(miAnzDimen).iProfil).innen.ex = BS1felds(milfd).innen.ax
                    BS1felds(DatenEinlER(miAnzDimen).iProfil).innen.ey = BS1felds(milfd).innen.ay

                Next miAnzDimen
            End If
        Next ili

        '     bei der Feldzählung auch noch die Hilfsfelder beachten
        For ili = 1 To BSz.feldueb

            ' Only fields touched above get the bar check and a side-1 click-area rebuild.
            If mifeldueb(ili) = True Then
                Call AEIR_PruefeSprossenAusLichterKante(ili)
                Call MBFE_klickbereich(1, ili, BS1felds)
            End If
        Next ili


        ' Connection pass. For each insert linked to a round insert, its field and field side are
        ' located. Every later index entry then has both of its connections read; a connection
        ' whose first side number equals that field side has both of its points moved onto the
        ' round insert's arc.
        For ili = 1 To BS1fz.einlf

            If BS1einlf(ili) > 0 Then
                If (BS1einl(BS1einlf(ili)).iNrER > 0) Then

                    ilMerkFeldDer = ALLG_FeldAusEbeneRang(BS1einl(BS1einlf(ili)).ebene, BS1einl(BS1einlf(ili)).rang)

                    ilMerkFeldEin = ALLG_FeldseiteDesEinlegers(1, ilMerkFeldDer, False, BS1einl(BS1einlf(ili)).zwnr, CStr(BS1einl(BS1einlf(ili)).anfecke), CStr(BS1einl(BS1einlf(ili)).endecke), BS1felds)

                    For ili2 = ili + 1 To BS1fz.einlf

                        If BS1einlf(ili2) > 0 Then

                            For ili3 = 1 To 2

                                For ilmi = 1 To 2

                                    ' mx, my and mia are indexed (connection, point); connection 1
                                    ' and 2 are the two ends of the later insert, point 1 and 2
                                    ' its outer and inner corners.
                                    mx(ili3, ilmi) = BS1iverb(BS1einl(BS1einlf(ili2)).vbptr(ili3)).x(ilmi)
                                    my(ili3, ilmi) = BS1iverb(BS1einl(BS1einlf(ili2)).vbptr(ili3)).y(ilmi)
                                    mia(ili3, ilmi) = BS1iverb(BS1einl(BS1einlf(ili2)).vbptr(ili3)).tnr(ilmi)

                                Next ilmi

                            Next ili3

                            For ili3 = 1 To 2

                                If mia(ili3, 1) = ilMerkFeldEin Then

                                    For ilmi = 1 To 2

                                        ' The line runs from point ilmi of connection 1 to point
                                        ' ilmi of connection 2, so outer meets outer and inner
                                        ' meets inner. As above, the intersection with the larger
                                        ' y is taken and rounded to 3 decimals.
                                        Call Schnittkreislinie(mx(1, ilmi), my(1, ilmi), mx(2, ilmi), my(2, ilmi), BSbogen(BSeinlER(BS1einl(BS1einlf(ili)).iNrER).iBogPtr).mpx, BSbogen(BSeinlER(BS1einl(BS1einlf(ili)).iNrER).iBogPtr).mpy, BSbogen(BSeinlER(BS1einl(BS1einlf(ili)).iNrER).iBogPtr).radius, mx_xs(1), my_xs(1), mx_xs(2), my_xs(2), 1, 0, 0, 0, 0, False, 0.01)

                                        If my_xs(1) > my_xs(2) Then
                                            BS1iverb(BS1einl(BS1einlf(ili2)).vbptr(ili3)).x(ilmi) = ALLG_Runden(mx_xs(1), 3)
                                            BS1iverb(BS1einl(BS1einlf(ili2)).vbptr(ili3)).y(ilmi) = ALLG_Runden(my_xs(1), 3)
                                        Else
                                            BS1iverb(BS1einl(BS1einlf(ili2)).vbptr(ili3)).x(ilmi) = ALLG_Runden(mx_xs(2), 3)
                                            BS1iverb(BS1einl(BS1einlf(ili2)).vbptr(ili3)).y(ilmi) = ALLG_Runden(my_xs(2), 3)
                                        End If
                                    Next ilmi

                                    ' Only the first matching connection of a later insert is
                                    ' moved.
                                    Exit For

                                End If
                            Next ili3

                        End If
                    Next ili2

                End If
            End If
        Next ili

        gtSchalter.bBearbeitenBldEinleger = mif_MerkNeuZeichnen

        Public50.csFehlerzeile = ilLast
    End Sub

    ''' <summary>
    '''###ModulNR 60978
    ''' </summary>
    ''' <param name="pbFib"></param>
    ''' <param name="peAnsichtbreite"></param>
    ''' <param name="peEkoppl"></param>
    ''' <param name="piSnr"></param>
    ''' <param name="BS0felds"></param>
    ''' <param name="BS0einl"></param>
    ''' <param name="BS0z"></param>
    ''' <param name="BS0iverb"></param>
    ''' <param name="piFehler"></param>
    ''' <remarks>
    ''' außenecken der Fibs ermitteln und aktuelles Feld passend halten 
    ''' Für den Einleger die notwendigen Punkte von allen umliegenden Feldern ermitteln und evtl. Einleger anpassen.
    ''' </remarks>
    Public Sub MBFE_einzel(ByRef pbFib As Boolean, ByRef peAnsichtbreite As System.Single, ByRef peEkoppl As System.Single, _
                           ByRef piSnr As System.Int16, ByRef BS0felds() As Tfeldseite, _
                           ByRef BS0einl As Teinleger, _
                           ByRef BS0z As Tzaehler, ByRef BS0iverb() As Tiverbindung, _
                           ByRef piFehler As System.Int16)
        '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++/
        '+++ Procedure-Historie:
        '+++ Ermittelt die Feldnr vom Feld rechts neben dem Einleger und
        '+++ seiner (liegenden Fibs) und des Feldes links neben ... und ermittel die Außenecken der (ggf.mehrfachen) FLGFibs
        '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++/
        Dim ilLast As System.Int32 = Public50.csFehlerzeile
        ' Fits one insert on side piSnr. It finds the outer corner (mx(1)) and inner corner
        ' (mx(2)) against the predecessor and the same pair (mx_xs) against the successor, trims
        ' the neighbours' inner edges, sets the side's innen and writes one connection record per
        ' end. piFehler becomes 1 when the side has no distinct neighbour or the walk wraps round,
        ' -1 when an intersection or position check fails, and 2 when the new inner edge is
        ' reversed; on success it is left unchanged.
        Public50.csFehlerzeile = 6097004

        Dim ic, iti, ilOldPtr, ilNb As System.Int16
        Dim mia(2), ilI As System.Int16
        Dim mx_al(3), my_al(3), mx(2), my(2) As System.Single
        Dim mia_snr(2), mia_snrE(2) As System.Int16
        Dim mx_xs(2), my_xs(2) As System.Single
        Dim mif_InnenseitePrüf, mif_außenseiteprüf As Boolean
        Dim ilr As System.Int16 '*Vers 1.76 Zeile eingefügt
        Dim mtInnen As echtkoord = New echtkoord()
        Dim altecke As echtkoord = New echtkoord() '*Vers 1.76 Zeile eingefügt

        '---------------------------------------.
        '--- Vorgänger-/Nachfolgefeld testen ---!
        '---------------------------------------'
        iti = Nachfolgerflg(piSnr, 1, BS0felds)
        ' Neighbours are walked with mask 1. If either neighbour is piSnr itself, the ring has no
        ' other side to meet and result 1 is returned.
        ilOldPtr = Vorgaengerflg(piSnr, 1, BS0felds)

        '---------------------------------------------.
        '--- Einleger an sich schon vorhanden/fertig ---!
        '---------------------------------------------'
        If (iti = piSnr) Or (ilOldPtr = piSnr) Then
            piFehler = 1
            Public50.csFehlerzeile = ilLast
            Exit Sub
        End If

        '---------------------------------------------.
        '--- Nachbarfeld Vorgaenger/Nachfolgekorrekt------!
        '---------------------------------------------'
        '*Vers 1.10
        ic = Verschiebungsschnitt(" ", BS0felds(ilOldPtr).sTypiER, BS0felds(ilOldPtr).kurs, BS0felds(ilOldPtr).tAussenER, BS0felds(ilOldPtr).iPtrI, _
                                  BS0felds(ilOldPtr).eBreiteER + BS0felds(ilOldPtr).einlbr + BS0felds(ilOldPtr).eVschU, _
                                  BS0felds(piSnr).typ, BS0felds(piSnr).kurs, BS0felds(piSnr).aussen, BS0felds(piSnr).ptr, _
                                  BS0felds(piSnr).breite + BS0felds(piSnr).einlbr + peEkoppl + BS0felds(piSnr).eVschU, 0, _
                                  mx_al, my_al, ilI, mia)

        ' Verschiebungsschnitt offsets the predecessor's ER inner edge by eBreiteER + einlbr +
        ' eVschU and the insert side's outer edge by breite + einlbr + peEkoppl + eVschU, then
        ' intersects the two. ic = 1 means a point was found in mx_al(1). Offsetting by the
        ' coupling value alone gives the outer corner.
        If ic <> 1 Then
            piFehler = -1
            Public50.csFehlerzeile = ilLast
            Exit Sub
        Else

            ' Corners are rounded to 3 decimals; mia_snr records which side each corner lies on,
            ' and that is later stored in the connection record.
            mx(1) = ALLG_Runden(mx_al(1), 3)
            my(1) = ALLG_Runden(my_al(1), 3)
            mia_snr(1) = ilOldPtr

        End If

        ' The mask-2 successor of the predecessor is checked. When it is not piSnr, another side
        ' lies between them. The outer corner must then fall within the predecessor's inner edge
        ' extended to that side's start; otherwise the corner is recomputed against the in-between
        ' side and must fall within that side's innen.
        ilNb = Nachfolgerflg(ilOldPtr, 2, BS0felds)
        If ilNb = piSnr Then
            Public50.csFehlerzeile = ilLast
        Else

            ' äusserste Ecke ermitteln , an die Einlegerposition anpassen 
            '-- Außenecke Einleger ermitteln
            altecke = BS0felds(ilOldPtr).innen.Clone() '*Vers 1.44 Zeile hinzugefügt
            altecke.ex = BS0felds(ilNb).innen.ax '*Vers 1.44 Zeile eingefügt
            altecke.ey = BS0felds(ilNb).innen.ay '*Vers 1.44 Zeile eingefügt

            If (MBFE_inFLGseite(BS0felds(ilOldPtr).sTypER, BS0felds(ilOldPtr).ptr, altecke, mx(1), my(1))) = False Then   '*Vers 1.44 Aufrufsequenz geändert
                '-- Außenecke an Einlegerposition anpassen
                ic = Verschiebungsschnitt(" ", BS0felds(ilNb).sTypiER, BS0felds(ilNb).kurs, BS0felds(ilNb).tAussenER, BS0felds(ilNb).iPtrI, _
                                          BS0felds(ilNb).eBreiteER + BS0felds(ilNb).einlbr + BS0felds(ilNb).eVschU, _
                                          BS0felds(piSnr).typ, BS0felds(piSnr).kurs, BS0felds(piSnr).aussen, BS0felds(piSnr).ptr, _
                                          BS0felds(piSnr).breite + BS0felds(piSnr).einlbr + peEkoppl + BS0felds(piSnr).eVschU, _
                                          0, mx_al, my_al, ilI, mia)
                If ic = 1 Then

                    mx(1) = ALLG_Runden(mx_al(1), 3)
                    my(1) = ALLG_Runden(my_al(1), 3)
                    mia_snr(1) = ilNb

                Else
                    piFehler = -1
                    Public50.csFehlerzeile = ilLast
                    Exit Sub
                End If

                If (MBFE_inFLGseite(BS0felds(ilNb).sTypER, BS0felds(ilNb).ptr, BS0felds(ilNb).innen, mx(1), my(1))) = False Then '*Vers 1.44 Aufrufsequenz geändert
                    piFehler = -1
                    Public50.csFehlerzeile = ilLast
                    Exit Sub '-- Veschiebungsfehler
                End If
            End If
        End If

        ' Backward walk with the inner offset (breite + einlbr + view width). If the new corner,
        ' used as the predecessor's end, reverses that side's direction, the insert covers the
        ' whole side: its kz bit is set (mask 129 or 1, chosen by pbFib) and the walk moves one
        ' side further back. From the second round on, the corner must also lie on the side being
        ' tested. Otherwise the predecessor's innen end is trimmed to the corner and the new inner
        ' edge starts there.
        Do

            '-- Innenwerte übernehmen
            altecke = BS0felds(ilOldPtr).innen.Clone() '*Vers 1.44 Zeile hinzugefügt

            ic = Verschiebungsschnitt(" ", BS0felds(ilOldPtr).sTypiER, BS0felds(ilOldPtr).kurs, BS0felds(ilOldPtr).tAussenER, BS0felds(ilOldPtr).iPtrI, _
                                      BS0felds(ilOldPtr).eBreiteER + BS0felds(ilOldPtr).einlbr + BS0felds(ilOldPtr).eVschU, _
                                      BS0felds(piSnr).typ, BS0felds(piSnr).kurs, BS0felds(piSnr).aussen, BS0felds(piSnr).ptr, _
                                      BS0felds(piSnr).breite + BS0felds(piSnr).einlbr + peAnsichtbreite + BS0felds(piSnr).eVschU, _
                                      0, mx_al, my_al, ilI, mia)
            If ic = 1 Then

                mx(2) = ALLG_Runden(mx_al(1), 3)
                my(2) = ALLG_Runden(my_al(1), 3)
                mia_snr(2) = ilOldPtr
                altecke.ex = mx(2) '*Vers 1.44 Zeile eingefügt
                altecke.ey = my(2) '*Vers 1.44 Zeile eingefügt
            Else
                piFehler = -1
                Public50.csFehlerzeile = ilLast
                Exit Sub
            End If

            If mif_InnenseitePrüf = True Then

                If (MBFE_inFLGseite(BS0felds(ilOldPtr).sTypER, BS0felds(ilOldPtr).ptr, BS0felds(ilOldPtr).innen, mx(2), my(2))) = False Then '*Vers 1.44 Aufrufsequenz geändert
                    piFehler = -1
                    Public50.csFehlerzeile = ilLast
                    Exit Sub
                End If
            End If

            If Richtungumgekehrt(altecke, BS0felds(ilOldPtr).innen, 1) Then     '*Vers 1.44 Aufrufsequenz geändert
                mif_InnenseitePrüf = True
                If (pbFib = True) Then
                    Call ALLG_SetzeBit(BS0felds(ilOldPtr).kz, 129, 1)
                Else
                    Call ALLG_SetzeBit(BS0felds(ilOldPtr).kz, 1, 1)
                End If
                ilOldPtr = Vorgaengerflg(ilOldPtr, 1, BS0felds)
                ' Wrapping back to piSnr means the insert would cover every other side, which
                ' gives result 1.
                If ilOldPtr = piSnr Then
                    piFehler = 1
                    Public50.csFehlerzeile = ilLast
                    Exit Sub
                End If
            Else
                BS0felds(ilOldPtr).innen.ex = altecke.ex  '*Vers 1.44 Zeile eingefügt
                BS0felds(ilOldPtr).innen.ey = altecke.ey  '*Vers 1.44 Zeile eingefügt

                mtInnen.ax = altecke.ex
                mtInnen.ay = altecke.ey

                Exit Do

            End If
        Loop

        '---------------------------------------------.
        '--- Nachbarfeld Nachfolger               ------!
        '---------------------------------------------'
        ic = Verschiebungsschnitt(" ", BS0felds(piSnr).typ, BS0felds(piSnr).kurs, BS0felds(piSnr).aussen, BS0felds(piSnr).ptr, _
                                  BS0felds(piSnr).breite + BS0felds(piSnr).einlbr + peEkoppl + BS0felds(piSnr).eVschU, _
                                  BS0felds(iti).sTypiER, BS0felds(iti).kurs, BS0felds(iti).tAussenER, BS0felds(iti).iPtrI, _
                                  BS0felds(iti).eBreiteER + BS0felds(iti).einlbr + BS0felds(iti).eVschU, _
                                  0, mx_al, my_al, ilI, mia)
        ' Mirror of the predecessor step for the successor. The insert's outer line comes first
        ' and the successor's inner line second, giving the outer corner at the insert's end in
        ' mx_xs(1).
        If ic = 1 Then
            mx_xs(1) = ALLG_Runden(mx_al(1), 3)
            my_xs(1) = ALLG_Runden(my_al(1), 3)
            mia_snrE(1) = iti
        Else
            piFehler = -1
            Public50.csFehlerzeile = ilLast
            Exit Sub
        End If

        ' The in-between check here uses the mask-2 predecessor of the successor, and the extended
        ' edge runs from that side's end.
        ilNb = Vorgaengerflg(iti, 2, BS0felds)
        If ilNb = piSnr Then
            Public50.csFehlerzeile = ilLast
        Else
            '-- Außenecke Einleger ermitteln
            altecke = BS0felds(iti).innen.Clone()
            altecke.ax = BS0felds(ilNb).innen.ex
            altecke.ay = BS0felds(ilNb).innen.ey

            If (MBFE_inFLGseite(BS0felds(iti).sTypER, BS0felds(iti).ptr, altecke, mx_xs(1), my_xs(1))) = False Then
                '-- Außenecke an Einlegerposition anpassen
                ic = Verschiebungsschnitt(" ", BS0felds(piSnr).typ, BS0felds(piSnr).kurs, BS0felds(piSnr).aussen, BS0felds(piSnr).ptr, _
                                          BS0felds(piSnr).breite + BS0felds(piSnr).einlbr + peEkoppl + BS0felds(piSnr).eVschU, _
                                          BS0felds(ilNb).sTypiER, BS0felds(ilNb).kurs, BS0felds(ilNb).tAussenER, BS0felds(ilNb).iPtrI, _
                                          BS0felds(ilNb).eBreiteER + BS0felds(ilNb).einlbr + BS0felds(ilNb).eVschU, _
                                          0, mx_al, my_al, ilI, mia)
                If ic = 1 Then
                    mx_xs(1) = ALLG_Runden(mx_al(1), 3)
                    my_xs(1) = ALLG_Runden(my_al(1), 3)
                    mia_snrE(1) = ilNb
                Else
                    piFehler = -1
                    Public50.csFehlerzeile = ilLast
                    Exit Sub
                End If

                If (MBFE_inFLGseite(BS0felds(ilNb).sTypER, BS0felds(ilNb).ptr, BS0felds(ilNb).innen, mx_xs(1), my_xs(1))) = False Then
                    piFehler = -1
                    Public50.csFehlerzeile = ilLast
                    Exit Sub
                End If
            End If
        End If

        ' Forward walk, mirroring the backward one: covered successors get the kz bit, otherwise
        ' the successor's innen start is trimmed and the new inner edge ends there.
        Do

            '-- Innenwerte übernehmen
            altecke = BS0felds(iti).innen.Clone()

            ic = Verschiebungsschnitt(" ", BS0felds(piSnr).typ, BS0felds(piSnr).kurs, BS0felds(piSnr).aussen, BS0felds(piSnr).ptr, _
                                      BS0felds(piSnr).breite + BS0felds(piSnr).einlbr + peAnsichtbreite + BS0felds(piSnr).eVschU, _
                                      BS0felds(iti).sTypiER, BS0felds(iti).kurs, BS0felds(iti).tAussenER, BS0felds(iti).iPtrI, _
                                      BS0felds(iti).eBreiteER + BS0felds(iti).einlbr + BS0felds(iti).eVschU, _
                                      0, mx_al, my_al, ilI, mia)
            If ic = 1 Then
                mx_xs(2) = ALLG_Runden(mx_al(1), 3)
                my_xs(2) = ALLG_Runden(my_al(1), 3)
                mia_snrE(2) = iti
                altecke.ax = mx_xs(2)
                altecke.ay = my_xs(2)
            Else
                piFehler = -1
                Public50.csFehlerzeile = ilLast
                Exit Sub
            End If

            If mif_außenseiteprüf = True Then
                If (MBFE_inFLGseite(BS0felds(iti).sTypER, BS0felds(iti).ptr, BS0felds(iti).innen, mx_xs(2), my_xs(2))) = False Then
                    piFehler = -1
                    Public50.csFehlerzeile = ilLast
                    Exit Sub
                End If
            End If

            If Richtungumgekehrt(altecke, BS0felds(iti).innen, 1) Then
                mif_außenseiteprüf = True
                If (pbFib = True) Then
                    Call ALLG_SetzeBit(BS0felds(iti).kz, 129, 1)
                Else
                    Call ALLG_SetzeBit(BS0felds(iti).kz, 1, 1)
                End If
                iti = Nachfolgerflg(iti, 1, BS0felds)
                If iti = piSnr Then
                    piFehler = 1
                    Public50.csFehlerzeile = ilLast
                    Exit Sub
                End If
            Else
                BS0felds(iti).innen.ax = altecke.ax
                BS0felds(iti).innen.ay = altecke.ay

                mtInnen.ex = altecke.ax
                mtInnen.ey = altecke.ay

                Exit Do
            End If
        Loop

        ' The new inner edge must keep the direction of the side's current innen, otherwise result
        ' 2 is returned.
        If Richtungumgekehrt(mtInnen, BS0felds(piSnr).innen, 1) Then
            piFehler = 2
            Public50.csFehlerzeile = ilLast
            Exit Sub
        End If

        ' The outer corner line and the inner corner line must each run the same way as einlg; a
        ' reversed line means the two end corners have crossed over, which gives result -1.
        altecke.ax = mx(1)
        altecke.ay = my(1)
        altecke.ex = mx_xs(1)
        altecke.ey = my_xs(1)
        If Richtungumgekehrt(altecke, BS0felds(piSnr).einlg, 1) Then
            piFehler = -1
            Public50.csFehlerzeile = ilLast
            Exit Sub
        End If

        altecke.ax = mx(2)
        altecke.ay = my(2)
        altecke.ex = mx_xs(2)
        altecke.ey = my_xs(2)
        If Richtungumgekehrt(altecke, BS0felds(piSnr).einlg, 1) Then
            piFehler = -1
            Public50.csFehlerzeile = ilLast
            Exit Sub
        End If

        ' The insert side's innen is written only after all checks pass. The neighbours were
        ' already trimmed in the walks, which is why the caller restores from its snapshot on any
        ' non-zero result.
        BS0felds(piSnr).innen = mtInnen.Clone()

        '-----------------------------------------------------------------------.
        '--- Einlegerverbindungen eintragen JE UNVERÄNDERTER FALZSEITE!!!   ---!
        '-----------------------------------------------------------------------'

        '### 27.04.06 Zur Verhinderung von Eckverbindung Nr. 0 Beginn
        '### Werden alle Einträge aus der aktuellen Flg-Ecke 1 herausgelöscht

        If ((BS0einl.vbptr(1) > 0) And (UBound(BS0iverb) >= BS0einl.vbptr(1))) Then

            ' Before a new connection record is taken for end 1, the one already linked is marked
            ' "F" and unlinked. The bound check keeps a pointer beyond the array from being used.
            BS0iverb(BS0einl.vbptr(1)).kz = "F"c
            BS0einl.vbptr(1) = 0

        End If
        '### 27.04.06 Zur Verhinderung von Eckverbindung Nr. 0 Ende

        iti = SuchinType_BSiverb(BS0iverb, BS0z.iverb)
        ' SuchinType_BSiverb returning 0 means no slot was handed back, so the count grows and the
        ' array is extended; otherwise the returned slot is reset with TypeInit.
        If iti = 0 Then
            BS0z.iverb = BS0z.iverb + 1
            ReDim Preserve BS0iverb(BS0z.iverb)
            Utility.Initialize(BS0iverb)
            iti = BS0z.iverb
        Else
            TypeInit(iti, BS0iverb)
        End If
        BS0iverb(iti).kz = " "c
        ' Point 1 is the outer corner and point 2 the inner corner, each stored with the side it
        ' lies on.
        ilr = 1
        Do
            BS0iverb(iti).tnr(ilr) = mia_snr(ilr)
            BS0iverb(iti).x(ilr) = mx(ilr)
            BS0iverb(iti).y(ilr) = my(ilr)
            ilr = ilr + 1 '+++Vers 1.28 Zeile geändert
        Loop Until ilr > 2

        ' ptr holds the character code of the insert's corner pointer eck(1), and vbptr(1) links
        ' the insert to the record. MBFE_Gesamt later marks inserts that still have a zero link as
        ' "F".
        BS0iverb(iti).ptr = Asc_C(BS0einl.eck(1))
        BS0einl.vbptr(1) = iti

        '### 27.04.06 Zur Verhinderung von Eckverbindung Nr. 0 Beginn
        '### Werden alle Einträge aus der aktuellen Flg-Ecke 2 herausgelöscht

        If ((BS0einl.vbptr(2) > 0) And (UBound(BS0iverb) >= BS0einl.vbptr(2))) Then
            BS0iverb(BS0einl.vbptr(2)).kz = "F"c
            BS0einl.vbptr(2) = 0
        End If
        '### 27.04.06 Zur Verhinderung von Eckverbindung Nr. 0 Ende

        iti = SuchinType_BSiverb(BS0iverb, BS0z.iverb)
        If iti = 0 Then
            BS0z.iverb = BS0z.iverb + 1
            ReDim Preserve BS0iverb(BS0z.iverb)
            Utility.Initialize(BS0iverb)
            iti = BS0z.iverb
        Else
            TypeInit(iti, BS0iverb)
        End If
        BS0iverb(iti).kz = " "c
        ilr = 1
        Do
            BS0iverb(iti).tnr(ilr) = mia_snrE(ilr)
            BS0iverb(iti).x(ilr) = mx_xs(ilr)
            BS0iverb(iti).y(ilr) = my_xs(ilr)
            ilr = ilr + 1 '+++Vers 1.28 Zeile geändert
        Loop Until ilr > 2

        BS0iverb(iti).ptr = Asc_C(BS0einl.eck(2))
        BS0einl.vbptr(2) = iti
        ' The link to a round insert is cleared here; MBFE_EckigRund sets it again for inserts it
        ' bends.
        BS0einl.iNrER = 0
        Public50.csFehlerzeile = ilLast
    End Sub

    ''' <summary>
    '''###ModulNR 60979
    ''' </summary>
    ''' <param name="piIdx"></param>
    ''' <param name="BS0zeinlf"></param>
    ''' <param name="BS0einlf"></param>
    ''' <param name="BS0einl"></param>
    ''' <remarks>
    ''' Entfernt den Eintrag aus dem zugehörigen Einleger
    ''' </remarks>
    Public Sub MBFE_entfernen(ByRef piIdx As System.Int16, _
                              ByRef BS0zeinlf As System.Int16, ByRef BS0einlf() As System.Int16, _
                              ByRef BS0einl() As Teinleger)
        ' Compacts the index list in place, dropping every entry equal to piIdx and every zero
        ' entry. Example: entries 5,0,7,5,9 with piIdx 5 become 7,9 with count 2. Slots past the
        ' new count keep their old values, but all loops stop at the count.
        Dim ilLast As System.Int32 = Public50.csFehlerzeile
        Public50.csFehlerzeile = 6097006

        Dim ili As System.Int16
        Dim miAnzahl As System.Int16 = 0
        For ili = 1 To BS0zeinlf

            If (Not BS0einlf(ili) = piIdx) And (Not BS0einlf(ili) = 0) Then
                miAnzahl = miAnzahl + 1
                BS0einlf(miAnzahl) = BS0einlf(ili)
            End If
        Next ili
        BS0zeinlf = miAnzahl

        ' The record itself stays in BS0einl, marked "F"; MBFE_standard and the cleanup in
        ' MBFE_Gesamt skip records with that mark.
        BS0einl(piIdx).kz = "F"c '*** Kennung veändert(09.09.2014)
        Public50.csFehlerzeile = ilLast
    End Sub

    ''' <summary>
    '''###ModulNR 60980
    ''' </summary>
    ''' <param name="pbHolz"></param>
    ''' <param name="piVerbund"></param>
    ''' <param name="piStart"></param>
    ''' <param name="psSken"></param>
    ''' <param name="psRang"></param>
    ''' <param name="psEbene"></param>
    ''' <param name="peBreite"></param>
    ''' <param name="piQptr"></param>
    ''' <param name="psEckPtr1"></param>
    ''' <param name="psEckPtr2"></param>
    ''' <param name="BS0fz"></param>
    ''' <param name="BS0felds"></param>
    ''' <param name="BS0einlf"></param>
    ''' <param name="BS0einl"></param>
    ''' <param name="BS0bld"></param>
    ''' <remarks>
    ''' </remarks>
    Public Sub MBFE_fuellen(ByRef pbHolz As System.Boolean, ByRef piVerbund As System.Int16, ByVal piStart As System.Int16, _
                            ByRef psSken As System.String, ByVal psRang As System.String, ByVal psEbene As System.String, _
                            ByRef peBreite As System.Single, ByRef piQptr As System.Int16, _
                            ByRef psEckPtr1 As System.String, ByRef psEckPtr2 As System.String, _
                            ByRef BS0fz As Tfzaehler, _
                            ByRef BS0felds() As Tfeldseite, _
                            ByRef BS0einlf() As System.Int16, ByRef BS0einl() As Teinleger, _
                            ByRef BS0bld() As Tblendrahmen)
        ' Creates an insert record for every side of the ring whose ER type and course match
        ' psSken, and fills it with the catalogue width, pointer, corner pointers and the field's
        ' identity, so MBFE_berechnen can match it to its side later.
        Dim ilLast As System.Int32 = Public50.csFehlerzeile '*Vers 2.78
        Public50.csFehlerzeile = 6097008

        Dim il2, il, ilfeld, ilzeig, ila As System.Int16
        Dim mzs_kurs As String = ""
        Dim mia_Lage(2) As String '+++ Initialisieren
        Utility.Initialize(mia_Lage, String.Empty)

        ' The second pass over even (diagonal) courses runs only when gbStandardAufdEinlAufSchraeg
        ' is set.
        If (gbStandardAufdEinlAufSchraeg = True) Then                           '*2.46 neu
            ila = 2                                                             '*2.46 neu
        Else                                                                    '*2.46 neu
            ila = 1                                                             '*Vers 1.50 Zeile geändert
        End If

        ' Pass 1 accepts straight sides with courses 1, 3, 5 or 7, pass 2 those with even courses.
        ' The test is a substring search, so a side of type l with course 3 is found as "l3".
        mia_Lage(1) = "l1,l3,l5,l7" '+++Vers 1.28 Zeile geändert
        mia_Lage(2) = "l2,l4,l6,l0" '+++Vers 1.28 Zeile geändert


        For il2 = 1 To ila '*2.46 neu Zeile geändert
            '--- Startfeld der Falzsystem suchen ---! '
            ilfeld = piStart                                                        '*Vers 1.28 Zeilen eingefügt
            ' Same start-side rule as MBFE_berechnen. piStart is ByVal, so the moved start applies
            ' only inside this call.
            If (Asc_C(BS0felds(ilfeld).kz) And 2) = 2 Then
                ilfeld = Nachfolgerflg(ilfeld, 2, BS0felds)
                piStart = ilfeld
            End If

            Do
                If (InStr(mia_Lage(il2), CStr(BS0felds(ilfeld).sTypER) & CStr(BS0felds(ilfeld).kurs)) > 0) Then '*Vers 1.28 Zeile geändert

                    '-- Kurs für dieses Feld ermitteln
                    If il2 = 1 Then
                        mzs_kurs = CStr(BS0felds(ilfeld).kurs)
                    Else
                        ' In pass 2 the course is converted by ALLG_BestimmeLageKunst from the
                        ' side's outer geometry, which lets a diagonal side match an odd-course
                        ' psSken.
                        mzs_kurs = ALLG_BestimmeLageKunst(CStr(BS0felds(ilfeld).kurs), BS0felds(ilfeld).aussen, True)
                    End If

                    If (CStr(BS0felds(ilfeld).sTypER) & mzs_kurs = psSken) Then '+++ Version 1.50 Zeile geändert

                        '--- Einleger-Index suchen ---!
                        ilzeig = 0
                        ' Index slot: the first zero entry is reused, otherwise the list grows by
                        ' one.
                        For il = 1 To BS0fz.einlf
                            If BS0einlf(il) = 0 Then
                                ilzeig = il
                                Exit For
                            End If
                        Next il

                        '--- Einleger-Index eventuell erweitern ---!
                        If ilzeig = 0 Then
                            BS0fz.einlf = BS0fz.einlf + 1
                            ReDim Preserve BS0einlf(BS0fz.einlf)
                            ilzeig = BS0fz.einlf
                        End If

                        '--- Einleger-Daten zuweisen ---!
                        il = SuchinType_BSeinl(BS0einl, BS0fz.einl)
                        If il = 0 Then
                            BS0fz.einl = BS0fz.einl + 1
                            ReDim Preserve BS0einl(BS0fz.einl)
                            Utility.Initialize(BS0einl)
                            il = BS0fz.einl
                        Else
                            TypeInit(il, BS0einl)
                        End If

                        BS0einlf(ilzeig) = il
                        BS0einl(il).kz = Chr(32)


                        ' kz starts as a space and gets the piVerbund bits, so a record made in
                        ' the both-sided pass carries the &H80 bit that MBFE_berechnen and
                        ' MBFE_standard compare against.
                        Call ALLG_SetzeBit(BS0einl(il).kz, piVerbund, 1)

                        BS0einl(il).ebene = GetChar(psEbene) '*+++ From Vers 2.56 - psEbene, Nicht mehr psRang und psEbene zweimal
                        BS0einl(il).rang = GetChar(psRang)

                        ' zwnr follows the same side-number rule as the matching in
                        ' MBFE_berechnen: snr above 1000 directly, otherwise through BS1bld.
                        If (BSurfelds(BS0felds(ilfeld).snr).snr > 0) Then

                            If BSurfelds(BS0felds(ilfeld).snr).snr > 1000 Then
                                BS0einl(il).zwnr = BSurfelds(BS0felds(ilfeld).snr).snr
                            Else
                                BS0einl(il).zwnr = Public50.BS1bld(BSurfelds(BS0felds(ilfeld).snr).snr).snr     '*Vers 1.28 Zeile geändert
                            End If
                        Else
                            BS0einl(il).zwnr = 0
                        End If

                        BS0einl(il).anfecke = BS0felds(ilfeld).anfecke
                        BS0einl(il).endecke = BS0felds(ilfeld).endecke
                        BS0einl(il).breite = peBreite
                        BS0einl(il).stdptr = piQptr

                        ' Wood inserts also get standard values and a thickness from the SSHflgq
                        ' entry of the same catalogue pointer.
                        If (pbHolz = True) Then '*+++ Version 1.54 If-Block und Variable geändert
                            Call VARH_SetzeStandard_Einl(il, BS0einl)
                            BS0einl(il).eDicke = SSHflgq(piQptr).eDicke(1)
                        End If

                        BS0einl(il).eck(1) = psEckPtr1
                        BS0einl(il).eck(2) = psEckPtr2

                        ' For "l5" and "l7" the two corner pointers are swapped.
                        If InStr("l5,l7", psSken) > 0 Then '+++ Version 1.36 If-Block eingefügt
                            Swap(BS0einl(il).eck(1), BS0einl(il).eck(2))
                        End If

                    End If
                End If

                ilfeld = Nachfolgerflg(ilfeld, 2, BS0felds)

            Loop Until ilfeld = piStart
        Next il2
        Public50.csFehlerzeile = ilLast
    End Sub

    ''' <summary>
    '''###ModulNR 60981
    ''' </summary>
    ''' <param name="psEinstieg"></param>
    ''' <param name="piAnzind"></param>
    ''' <param name="piFlgIndex"></param>
    ''' <remarks></remarks>
    Public Sub MBFE_Gesamt(ByRef psEinstieg As String, ByRef piAnzind As System.Int16, ByRef piFlgIndex() As System.Int16)
        ' Runs the insert calculation for the fields listed in piFlgIndex. "I" in psEinstieg
        ' handles layer 1 and "i" handles layer 2. Per field side the order is: create records
        ' (MBFE_standard), fit them (MBFE_berechnen), then rebuild the click area, with the miter
        ' assignment once per layer after its loop.
        Dim ilLast As System.Int32 = Public50.csFehlerzeile
        Public50.csFehlerzeile = 6097010

        Dim il, ilfind As System.Int16
        Dim mil_direktfehler1 As Boolean = False
        Dim mil_direktfehler2 As Boolean
        Dim ilI, ila As System.Int16
        Dim mfz_i, mfz_j As System.Int16

        ' As MBRA_EckigRund for the frame: every field side starts with its plain values; the
        ' inserts (MBFE_fuellen) and the glass read these, MBFE_EckigRund bends them for a round top.
        For il = 1 To BS1fz.fseite
            BS1felds(il).sTypER = BS1felds(il).typ
            BS1felds(il).sTypiER = BS1felds(il).typ
            BS1felds(il).iPtrI = BS1felds(il).ptr
            BS1felds(il).eBreiteER = BS1felds(il).breite
            BS1felds(il).eEinlbrER = BS1felds(il).einlbr
            BS1felds(il).tAussenER = BS1felds(il).aussen.Clone
        Next
        If InStr(psEinstieg, "I") > 0 Then
            ilI = piAnzind
            For il = 1 To ilI

                ilfind = piFlgIndex(il)

                ' xbDirektfehler is reset for each field and read after each MBFE_berechnen. When
                ' it is set, the GoTo skips the click area and the field's second side, and bit 16
                ' of flgstatus is not cleared at the end.
                xbDirektfehler = False

                '-- kein RL/FIB -> nur linke Seite
                If (InStr(psEinstieg, "Y") = 0) And ((Asc_C(BSfeldueb(ilfind).jz) And 5) = 0) Then '## Klammer,ODER, Klammer eingefügt
                    mfz_j = 0
                    ila = 1 '*+++Vers 1.01

                    Call MBFE_standard(mfz_j, ila, BSfeldueb(ilfind).kz, BSfeldueb(ilfind).rang, BSfeldueb(ilfind).ebene, BSfeldueb(ilfind).fsys(1), BSfeldueb(ilfind).fptr(1), BS1felds, BS1fz, BS1einlf, BS1einl, BS1bld)
                    Call MBFE_berechnen(ilfind, 0, 1, BS1felds, BS1fz, BS1einlf, BS1einl, BS1z, BS1bld, BS1iverb)

                    If (xbDirektfehler) Then
                        mil_direktfehler1 = True
                        GoTo erfzmbfelend2
                    End If

                    ila = 1 '*+++ Schalter Laufindex Innen/Außen '-- innen
                    Call MBFE_klickbereich(ila, ilfind, BS1felds)
                End If

                '-- RL/FIB -> beide Seiten
                If (Asc_C(BSfeldueb(ilfind).kz) > 90) And ((Asc_C(BSfeldueb(ilfind).jz) And 10) = 0) Then '##2.42 Klammer BS1z.fz Klammer und Klammer eingefügt
                    mfz_i = 128
                    mfz_j = 2
                    Call MBFE_standard(mfz_i, mfz_j, BSfeldueb(ilfind).kz, BSfeldueb(ilfind).rang, BSfeldueb(ilfind).ebene, BSfeldueb(ilfind).fsys(2), BSfeldueb(ilfind).fptr(2), BS1felds, BS1fz, BS1einlf, BS1einl, BS1bld)
                    Call MBFE_berechnen(ilfind, 128, 2, BS1felds, BS1fz, BS1einlf, BS1einl, BS1z, BS1bld, BS1iverb)

                    If (xbDirektfehler) Then
                        mil_direktfehler1 = True
                        GoTo erfzmbfelend2
                    End If

                    mfz_j = 2
                    Call MBFE_klickbereich(mfz_j, ilfind, BS1felds)
                End If
erfzmbfelend2:  '+++
            Next il
            mfz_j = 1
            Call MBEL_ZuordnungGehrung(mfz_j, BS1bld, BS1fz, BS1felds, BS1einlf, BS1einl, BS1iverb, BS1einlgehr)                                        '*Vers 1.45 Aufrufsequenz geändert
        End If
        mil_direktfehler2 = False
        ' Layer 2 handles only fields with kz "U", on side 2 with the layer-1 frame data BS1bld.
        ' MBFE_standard then takes the catalogue branch with row 1, since "U" with piInd 2 fails
        ' the wood test.
        If InStr(psEinstieg, "i") > 0 Then
            ilI = piAnzind
            For il = 1 To ilI
                ilfind = piFlgIndex(il)
                xbDirektfehler = False
                If BSfeldueb(ilfind).kz = "U" Then                                                  '*Vers 1.69
                    mfz_j = 0
                    ila = 2 '*+++Vers 1.01

                    Call MBFE_standard(mfz_j, ila, BSfeldueb(ilfind).kz, BSfeldueb(ilfind).rang, BSfeldueb(ilfind).ebene, BSfeldueb(ilfind).fsys(2), BSfeldueb(ilfind).fptr(2), BS2felds, BS2fz, BS2einlf, BS2einl, BS1bld)                       '*Vers 1.35 2 statt 1
                    Call MBFE_berechnen(ilfind, 0, 2, BS2felds, BS2fz, BS2einlf, BS2einl, BS2z, BS1bld, BS2iverb)

                    If (xbDirektfehler = True) Then
                        mil_direktfehler2 = True
                        GoTo erfzmbfelend3
                    End If
                    ila = 2 '*+++Vers 1.45 Zeile eingefügt
                    Call MBFE_klickbereich(ila, ilfind, BS2felds)
                End If

erfzmbfelend3:    '+++
            Next il
            ila = 2                                                          '*+++Vers 1.45 Zeile eingefügt
            Call MBEL_ZuordnungGehrung(ila, BS2bld, BS2fz, BS2felds, BS2einlf, BS2einl, BS2iverb, BS2einlgehr)  '*Vers 1.50 Aufrufsequenz geändert '*Vers 2.69
        End If

        ' Bit 16 of flgstatus is cleared only when neither layer hit an error.
        If (mil_direktfehler1 = False) And (mil_direktfehler2 = False) Then '*Vers 1.27 Zeile eingefügt '*Vers 1.39 Zeile geändert '*Vers 2.39 Zeile geändert
            Call ALLG_SetzeBit(CSaftmerk.flgstatus, 16, 0) '*Vers 1.03 Zeile geändert
        End If


        '---------------------------------------------------------------------------------.
        '--- Nicht beendete Einlegerverbindungen löschen Schicht 1                       ---! '
        '---------------------------------------------------------------------------------'
        '   '*Vers 1.65, 1.66

        If (InStr(psEinstieg, "I") > 0) Then

            ' Cleanup of layer 1. An insert with kz bits 1 and 8 clear, not yet "F", and at least
            ' one zero corner link never got both connections from MBFE_einzel, so it is marked
            ' "F".
            ila = BS1fz.einlf
            For il = 1 To ila                                                                                       '*Vers 1.48 Block geändert

                If (BS1einlf(il) > 0) Then

                    If ((Asc_C(BS1einl(BS1einlf(il)).kz) And &H9) = 0) And                                          '+++ Version 1.65 If bedingung geändert 
                       ((BS1einl(BS1einlf(il)).kz) <> "F") And                                                      '+++ Version 1.06 Zeile hinzugefügt
                       ((BS1einl(BS1einlf(il)).vbptr(1) = 0) Or (BS1einl(BS1einlf(il)).vbptr(2) = 0)) Then          '+++ Version 1.65 If bedingung geändert 
                        BS1einl(BS1einlf(il)).kz = "F"c                                                             '+++ Version 1.65 If bedingung geändert 
                    End If

                End If

            Next il
        End If

        '---------------------------------------------------------------------------------.
        '--- Nicht beendete Einlegerverbindungen löschen Schicht 2                       ---! '
        '---------------------------------------------------------------------------------'
        '   '*Vers 1.65, 1.66
        If (InStr(psEinstieg, "i") > 0) Then
            ila = BS2fz.einlf
            For il = 1 To ila                                                                                       '*Vers 1.48 Block geändert

                If BS2einlf(il) > 0 Then

                    If ((Asc_C(BS2einl(BS2einlf(il)).kz) And &H9) = 0) And
                       ((BS2einl(BS2einlf(il)).kz) <> "F") And                                                      '+++ Version 1.06 Zeile hinzugefügt
                       ((BS2einl(BS2einlf(il)).vbptr(1) = 0) Or (BS2einl(BS2einlf(il)).vbptr(2) = 0)) Then              '+++ Version 1.65 If bedingung geändert
                        BS2einl(BS2einlf(il)).kz = "F"c                                                         '+++ Version 1.65 If bedingung geändert
                    End If

                End If
            Next il
        End If

        ' Finishing order: variant indexes, then the width copy across post sides, then
        ' MBFE_EckigRund last, so its arc-based ER widths are not overwritten by the plain values.
        If gtVarAllg.bVarianteAktiv Then
            Call MBFE_Gesamt_Variante()
        End If

        '-- Prüfen Einlegerbreite und Rückstellen ändern
        Call MBFE_PruefeEinlegerbreite()
        '-- Einleger eckig/rund ändern --
        Call MBFE_EckigRund()

        Public50.csFehlerzeile = ilLast
    End Sub

    ''' <summary>
    '''###ModulNR 60982
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub MBFE_Gesamt_Variante()
        ' Recomputes the three standard indexes iStdA, iStdI and iStdB of every layer-1 insert
        ' through VARH_IdxAenderung. Because iSchicht is one of the keys, it must run after
        ' MBFE_berechnen has numbered the stack.
        Dim ilLast As System.Int32 = Public50.csFehlerzeile
        Public50.csFehlerzeile = 6097012
        Dim ilI As System.Int16

        '*Variantenrückbildung
        For ilI = 1 To BS1fz.einlf                                                            '*Vers 1.20
            If BS1einlf(ilI) > 0 Then
                ' Selector 1, 2 or 4 picks the index kind. The key is zwnr, the corner codes,
                ' ebene, rang, iSchicht and the kz bits &H80 and &H1 passed as flags.
                BS1einl(BS1einlf(ilI)).iStdA = VARH_IdxAenderung(BS1einl(BS1einlf(ilI)).iStdA, 0, 1, "E", BS1einl(BS1einlf(ilI)).zwnr, _
                                                                                 Asc_C(BS1einl(BS1einlf(ilI)).anfecke), _
                                                                                 Asc_C(BS1einl(BS1einlf(ilI)).endecke), _
                                                                                 Asc_C(BS1einl(BS1einlf(ilI)).ebene), _
                                                                                 Asc_C(BS1einl(BS1einlf(ilI)).rang), _
                                                                                 BS1einl(BS1einlf(ilI)).iSchicht, _
                                                                                 (Asc_C(BS1einl(BS1einlf(ilI)).kz) And &H80) > 0, _
                                                                                 (Asc_C(BS1einl(BS1einlf(ilI)).kz) And &H1) > 0)

                BS1einl(BS1einlf(ilI)).iStdI = VARH_IdxAenderung(BS1einl(BS1einlf(ilI)).iStdI, 0, 2, "E", BS1einl(BS1einlf(ilI)).zwnr, _
                                                                                 Asc_C(BS1einl(BS1einlf(ilI)).anfecke), _
                                                                                 Asc_C(BS1einl(BS1einlf(ilI)).endecke), _
                                                                                 Asc_C(BS1einl(BS1einlf(ilI)).ebene), _
                                                                                 Asc_C(BS1einl(BS1einlf(ilI)).rang), _
                                                                                 BS1einl(BS1einlf(ilI)).iSchicht, _
                                                                                 (Asc_C(BS1einl(BS1einlf(ilI)).kz) And &H80) > 0, _
                                                                                 (Asc_C(BS1einl(BS1einlf(ilI)).kz) And &H1) > 0)
                BS1einl(BS1einlf(ilI)).iStdB = VARH_IdxAenderung(BS1einl(BS1einlf(ilI)).iStdB, 0, 4, "E", BS1einl(BS1einlf(ilI)).zwnr, _
                                                                                 Asc_C(BS1einl(BS1einlf(ilI)).anfecke), _
                                                                                 Asc_C(BS1einl(BS1einlf(ilI)).endecke), _
                                                                                 Asc_C(BS1einl(BS1einlf(ilI)).ebene), _
                                                                                 Asc_C(BS1einl(BS1einlf(ilI)).rang), _
                                                                                 BS1einl(BS1einlf(ilI)).iSchicht, _
                                                                                 (Asc_C(BS1einl(BS1einlf(ilI)).kz) And &H80) > 0, _
                                                                                 (Asc_C(BS1einl(BS1einlf(ilI)).kz) And &H1) > 0)
            End If
        Next ilI
        Public50.csFehlerzeile = ilLast
    End Sub

    ''' <summary>
    '''###ModulNR 60983
    ''' </summary>
    ''' <param name="psTyp">Feldtyp</param>
    ''' <param name="piBogPtr">Ptr auf BSbogen</param>
    ''' <param name="ptKoord">Feld/Sprossenkoordinaten</param>
    ''' <param name="peX">X-Punkt</param>
    ''' <param name="peY">Y-Punkt</param>
    ''' <returns>
    ''' False/True
    ''' </returns>
    ''' <remarks>
    ''' Prüft ob der Punkt auf der Feldseite  liegt
    ''' </remarks>
    Public Function MBFE_inFLGseite(ByVal psTyp As System.String, _
                                    ByRef piBogPtr As System.Int16, ByRef ptKoord As echtkoord, _
                                    ByRef peX As System.Single, ByRef peY As System.Single) As System.Boolean
        Dim ilLast As System.Int32 = Public50.csFehlerzeile
        Public50.csFehlerzeile = 6097014

        Dim mi As Boolean = False

        ' Straight side: the test checks only the coordinate range along the dominant axis. A
        ' vertical side (ax = ex) checks y, any other side checks x. Example: ax 0, ex 100, peX 50
        ' gives True whatever peY is.
        If psTyp = "l" Then

            If ptKoord.ax = ptKoord.ex Then
                If (Minimum(ptKoord.ay, ptKoord.ey) <= peY) And (peY <= Maximum(ptKoord.ay, ptKoord.ey)) Then
                    mi = True
                End If
            Else
                If (Minimum(ptKoord.ax, ptKoord.ex) <= peX) And (peX <= Maximum(ptKoord.ax, ptKoord.ex)) Then
                    mi = True

                End If
            End If

        Else '-- Bogen
            ' Arc side: PunktinBogen tests the point against the arc around BSbogen(piBogPtr)'s
            ' centre between the side's start and end points.
            If PunktinBogen("O", psTyp, BSbogen(piBogPtr).mpx, BSbogen(piBogPtr).mpy, ptKoord.ax, ptKoord.ay, ptKoord.ex, ptKoord.ey, peX, peY) Then
                mi = True
            End If
        End If

        MBFE_inFLGseite = mi
        Public50.csFehlerzeile = ilLast
    End Function

    ''' <summary>
    '''###ModulNR 60984
    ''' </summary>
    ''' <param name="piFeldIdx">1:links/2:rechts</param>
    ''' <param name="piFeldNr">Feldnr</param>
    ''' <param name="BS0felds">BS0felds</param>
    ''' <remarks></remarks>
    Public Sub MBFE_klickbereich(ByRef piFeldIdx As System.Int16, ByRef piFeldNr As System.Int16, _
                                 ByRef BS0felds() As Tfeldseite)
        Dim ilLast As System.Int32 = Public50.csFehlerzeile
        Public50.csFehlerzeile = 6097016

        Dim ili, ilii, ilf, ilj As System.Int16
        Dim mr_aussenkoord As echtkoord = New echtkoord()
        Dim mzs_kenn As String = ""
        Dim mzs_ges As String = ""
        ' Walk mask 7 for every walk in this routine; a start side with any of these kz bits set
        ' moves the start one step on.
        ilj = 7
        ilf = 0
        ' ilZ is sized by the field's side count anz, so the ring walked here must not have more
        ' sides than that.
        Dim ilZ(Public50.BSfeldueb(piFeldNr).anz) As System.Int16
        Dim iFeldmaxAnz As System.Int16 = 0
        Dim mkoord() As mausrechteck
        ReDim mkoord(1)
        Utility.Initialize(mkoord)

        ilii = Public50.BSfeldueb(piFeldNr).fptr(piFeldIdx)
        ili = ilii
        If ((Asc_C(BS0felds(ili).kz) And ilj) > 0) Then
            ili = Nachfolgerflg(ili, ilj, BS0felds)
            ilii = ili
        End If

        ' Collects the ring in walk order; ilf ends as the number of sides.
        Do
            ilf = ilf + 1
            ilZ(ilf) = ili
            ili = Nachfolgerflg(ili, ilj, BS0felds)
        Loop Until ili = ilii

        mzs_kenn = "" : mzs_ges = ""

        For ili = 1 To ilf
            mzs_kenn = mzs_kenn & CStr(BS0felds(ilZ(ili)).sTypiER.ToString) '*2.47
            mzs_ges = mzs_ges & CStr(BS0felds(ilZ(ili)).kurs.ToString) '*2.47
        Next


        ' Simple case: four straight sides whose courses in walk order are a rotation of 1,3,5,7.
        ' The search string "1357135" contains all four rotations; for example "3571" is found at
        ' position 3. The click area then runs from the inner start of the course-1 side to the
        ' inner start of the course-5 side.
        If (ilf = 4) And (mzs_kenn = "llll") And (InStr("1357135", mzs_ges) > 0) Then

            'Geht 4Seitig    
            For ili = 1 To ilf '*2.49
                If CStr(BS0felds(ilZ(ili)).kurs) = "1" Then
                    Public50.BSfeldueb(piFeldNr).klick(piFeldIdx).ax = BS0felds(ilZ(ili)).innen.ax
                    Public50.BSfeldueb(piFeldNr).klick(piFeldIdx).ay = BS0felds(ilZ(ili)).innen.ay

                ElseIf CStr(BS0felds(ilZ(ili)).kurs) = "5" Then
                    Public50.BSfeldueb(piFeldNr).klick(piFeldIdx).ex = BS0felds(ilZ(ili)).innen.ax
                    Public50.BSfeldueb(piFeldNr).klick(piFeldIdx).ey = BS0felds(ilZ(ili)).innen.ay
                End If

            Next

        Else  '*Neuabgrenzung 6seitige RL/FIBs 06/2003

            ' Any other shape: every side's ER inner type, course, inner coordinates and, for
            ' arcs, centre and radius are collected and GMR_mausrechteck builds the area from
            ' them.
            ili = Public50.BSfeldueb(piFeldNr).fptr(piFeldIdx)
            ilii = ili
            If (Asc_C(BS0felds(ili).kz) And ilj) > 0 Then
                ili = Nachfolgerflg(ili, ilj, BS0felds)
                ilii = ili
            End If

            Do
                iFeldmaxAnz = iFeldmaxAnz + 1 '+++
                ReDim Preserve mkoord(iFeldmaxAnz)
                Utility.Initialize(mkoord)
                mkoord(iFeldmaxAnz).ken = CStr(BS0felds(ili).sTypiER.ToString) & CStr(BS0felds(ili).kurs.ToString)

                mkoord(iFeldmaxAnz).koord.ax = BS0felds(ili).innen.ax
                mkoord(iFeldmaxAnz).koord.ay = BS0felds(ili).innen.ay
                mkoord(iFeldmaxAnz).koord.ex = BS0felds(ili).innen.ex
                mkoord(iFeldmaxAnz).koord.ey = BS0felds(ili).innen.ey

                ' The arc radius is widened by breite + einlbr for type "a" and narrowed by the
                ' same amount otherwise, so it follows the side's inner line after the inserts.
                If (BS0felds(ili).iPtrI > 0) Then
                    mkoord(iFeldmaxAnz).mpx = BSbogen(BS0felds(ili).iPtrI).mpx
                    mkoord(iFeldmaxAnz).mpy = BSbogen(BS0felds(ili).iPtrI).mpy
                    If (BS0felds(ili).typ = "a") Then
                        mkoord(iFeldmaxAnz).radius = BSbogen(BS0felds(ili).iPtrI).radius + BS0felds(ili).breite + BS0felds(ili).einlbr
                    Else
                        mkoord(iFeldmaxAnz).radius = BSbogen(BS0felds(ili).iPtrI).radius - BS0felds(ili).breite - BS0felds(ili).einlbr
                    End If
                End If
                '*
                ili = Nachfolgerflg(ili, ilj, BS0felds)

            Loop Until ili = ilii

            Call GMR_mausrechteck(iFeldmaxAnz, mkoord, 12, mr_aussenkoord)
            Public50.BSfeldueb(piFeldNr).klick(piFeldIdx) = mr_aussenkoord.Clone()

        End If

        Public50.csFehlerzeile = ilLast
    End Sub

    ''' <summary>
    '''###ModulNR 60985
    ''' </summary>
    ''' <param name="piStart">PTR Startfeld</param>
    ''' <param name="piAnz">Anzahl Fibs/RLs</param>
    ''' <param name="piIdx">Feldnr</param>
    ''' <param name="ptKopie">Rückgabe Array</param>
    ''' <param name="BS0felds">Feldtype</param>
    ''' <remarks></remarks>
    Public Sub MBFE_kopiefeldvonOriginal(ByVal piStart As System.Int16, ByRef piAnz As System.Int16, ByRef piIdx() As System.Int16, ByRef ptKopie() As Tfeldseite, _
                                         ByRef BS0felds() As Tfeldseite)
        Dim ilLast As System.Int32 = Public50.csFehlerzeile
        Public50.csFehlerzeile = 6097018
        Dim ilfeld As System.Int16

        ' Snapshot of the whole ring (mask 2), 1-based. piIdx(n) holds the side index and
        ' ptKopie(n) its copy. The ring must stay the same between snapshot and restore, because
        ' the restore writes back by these stored indices.
        piAnz = 0
        ilfeld = piStart
        '### 11.09.06 Blocksicherung Beginn
        If (Asc_C(BS0felds(ilfeld).kz) And 2) = 2 Then
            ilfeld = Nachfolgerflg(ilfeld, 2, BS0felds)
            ' piStart is ByVal, so the moved start does not reach the caller; a later snapshot
            ' from the same start applies the same rule again.
            piStart = ilfeld
        End If
        '### 11.09.06 Blocksicherung Ende

        Do
            piAnz = piAnz + 1
            ReDim Preserve piIdx(piAnz)
            ReDim Preserve ptKopie(piAnz)
            Utility.Initialize(ptKopie)
            piIdx(piAnz) = ilfeld
            ptKopie(piAnz) = BS0felds(ilfeld).Clone()
            ilfeld = Nachfolgerflg(ilfeld, 2, BS0felds)
        Loop Until ilfeld = piStart
        Public50.csFehlerzeile = ilLast
    End Sub

    ''' <summary>
    '''###ModulNR 60986
    ''' </summary>
    ''' <param name="piAnz">Anzahl Fibs/RL</param>
    ''' <param name="piIdx">gefundene Felder</param>
    ''' <param name="ptKopie">Rückgabe Array</param>
    ''' <param name="BS0felds">Feldtype</param>
    ''' <remarks></remarks>
    Public Sub MBFE_OriginalfeldnachKopie(ByRef piAnz As System.Int16, ByRef piIdx() As System.Int16, _
                                          ByRef ptKopie() As Tfeldseite, _
                                          ByRef BS0felds() As Tfeldseite)
        Dim ilLast As System.Int32 = Public50.csFehlerzeile
        Public50.csFehlerzeile = 6097020

        Dim ili As System.Int16
        ' Writes every saved side back at its recorded index, including innen, kz and widths
        ' changed in the meantime. Sides outside the snapshot are not touched.
        For ili = 1 To piAnz
            BS0felds(piIdx(ili)) = ptKopie(ili).Clone()
        Next ili
        Public50.csFehlerzeile = ilLast
    End Sub

    ''' <summary>
    '''###ModulNR 60987
    ''' </summary>
    ''' <param name="piVerbund">ERA/KO_Ebene</param>
    ''' <param name="piInd">Schicht1/2</param>
    ''' <param name="psKz">Feldkennung</param>
    ''' <param name="psRang">Rang</param>
    ''' <param name="psEbene">Ebene</param>
    ''' <param name="piSysPtr">Zeiger Falzsystem</param>
    ''' <param name="piStart">Startfeld Falzsystem</param>
    ''' <param name="BS0felds">BS0felds</param>
    ''' <param name="BS0fz">BS0fz</param>
    ''' <param name="BS0einlf">BS0einlf</param>
    ''' <param name="BS0einl">BS0einl</param>
    ''' <param name="BS0bld">BS0bld</param>
    ''' <remarks></remarks>
    Public Sub MBFE_standard(ByRef piVerbund As System.Int16, ByRef piInd As System.Int16, _
                             ByVal psKz As System.String, ByVal psRang As System.String, ByVal psEbene As System.String, _
                             ByRef piSysPtr As System.Int16, ByRef piStart As System.Int16, _
                             ByRef BS0felds() As Tfeldseite, _
                             ByRef BS0fz As Tfzaehler, _
                             ByRef BS0einlf() As System.Int16, ByRef BS0einl() As Teinleger, _
                             ByRef BS0bld() As Tblendrahmen)

        Dim ilLast As System.Int32 = Public50.csFehlerzeile
        Public50.csFehlerzeile = 6097022

        Dim ii, ik, ilj, il, ilr, ili As System.Int16
        Dim mif_einleger_da As Boolean
        Dim mzs_text As String = ""
        Dim mzs_lage As String = ""
        Dim mzs_geteilt As String = ""

        ' A field without a rebate system gets no inserts.
        If (piSysPtr = 0) Then
            Public50.csFehlerzeile = ilLast
            Exit Sub '-- Kein Falzsystem!
        End If

        '-------------------------------------------------'
        '--- Einleger zur Feldebene schon vorhanden? ---!
        '-------------------------------------------------'  

        mif_einleger_da = True

        mzs_text = psEbene & psRang

        ' Insert records are created only when none exist for this field level yet. A record
        ' counts if it has the same ebene&rang, is not "F", has kz bit 1 clear, and its &H80 bit
        ' equals piVerbund. The side-1 and side-2 passes therefore check each other's records
        ' separately.
        For ik = 1 To BS0fz.einl

            If (mzs_text = CStr(BS0einl(ik).ebene.ToString & CStr(BS0einl(ik).rang.ToString))) Then
                If ((CStr(BS0einl(ik).kz) <> "F") And ((Asc_C(BS0einl(ik).kz) And &H1) = 0)) AndAlso ((Asc_C(BS0einl(ik).kz) And &H80) = piVerbund) Then         '*1.45 Block neu
                    mif_einleger_da = False
                    Exit For
                End If
            End If
        Next ik

        '---------------------------------------
        '--- Nach Einleger-Kandidaten suchen ---!
        '---------------------------------------
        If mif_einleger_da = True Then
            '-------------------------------------------------'
            '--- Einleger zur Feldebene schon vorhanden! ---!
            '-------------------------------------------------'

            If ((InStr("HU", UCase(psKz)) > 0) And (piInd = 1)) Or ((psKz = "h") And (piInd = 2)) Then


                ' Wood branch: SSHflgs gives the start eptr and count anz of the system's entries
                ' in SSHeinls. Each entry's position ("H" plus lage) is turned into a side key,
                ' and one insert per matching side is created with the entry's width and pointer.
                ii = SSHflgs(piSysPtr).eptr
                ilj = SSHflgs(piSysPtr).anz
                For il = 1 To ilj

                    mzs_lage = "H" & CStr(SSHeinls(CInt(ii + il - 1)).lage.ToString)

                    mzs_geteilt = MBFE_zulKennungausLage(mzs_lage)

                    Call MBFE_fuellen(True, piVerbund, piStart, mzs_geteilt, _
                                      psRang, psEbene, SSHeinls(CInt(ii + il - 1)).breite, SSHeinls(CInt(ii + il - 1)).qptr, _
                                      " ", " ", BS0fz, BS0felds, BS0einlf, BS0einl, BS0bld)

                Next il
            Else  'psKZ = "u"
                ' Catalogue branch row: "U" and "u" always use row 1; any other kz uses row piInd.
                ' Example: kz "h" on side 1 fails the wood test and uses row 1 here.
                If UCase(psKz) = "U" Then
                    ilr = 1
                Else
                    ilr = piInd
                End If
                ' Only entries with yWas 1 in the row's range iFptr to iFptr + iFanz - 1 create
                ' inserts. The width comes from SSKhp through the entry's standard pointer, and
                ' the two corner pointers are the characters of yEckPtr.
                For ili = SSKfsysv(piSysPtr).iFptr(ilr) To SSKfsysv(piSysPtr).iFptr(ilr) + SSKfsysv(piSysPtr).iFanz(ilr) - 1

                    If SSKfsysp(ili).yWas = 1 Then
                        mzs_lage = "K" & CStr(SSKfsysp(ili).yLage)
                        mzs_geteilt = MBFE_zulKennungausLage(mzs_lage)

                        Call MBFE_fuellen(False, piVerbund, piStart, mzs_geteilt, _
                                          psRang, psEbene, SSKhp(SSKhpv(SSKfsysp(ili).iStdPtr).iPtrHP).eBreite, SSKfsysp(ili).iStdPtr, _
                                          CStr(Chr(SSKfsysp(ili).yEckPtr(1))), CStr(Chr(SSKfsysp(ili).yEckPtr(2))), BS0fz, BS0felds, BS0einlf, BS0einl, BS0bld)
                    End If

                Next ili

            End If

        End If

        '---------------------------.
        '--- Füllen beendet      ---!
        '---------------------------'
        Public50.csFehlerzeile = ilLast

    End Sub


    ''' <summary>
    '''###ModulNR 60988
    ''' </summary>
    ''' <param name="psLage">FSPTR Lage</param>
    ''' <remarks></remarks>
    Public Function MBFE_zulKennungausLage(ByRef psLage As System.String) As System.String
        Dim ilLast As System.Int32 = Public50.csFehlerzeile
        Public50.csFehlerzeile = 6097024
        Dim mzs_merk As String = ""

        ' Maps a catalogue position to the side key used by MBFE_fuellen. Example: "H1" and "K1"
        ' both give "l3", and "K4" gives "l5". Any other position gives an empty key.
        Select Case psLage
            Case "H1", "K1"
                mzs_merk = "l3"
            Case "H2", "K4"
                mzs_merk = "l5"
            Case "H3", "K2"
                mzs_merk = "l7"
            Case "H4", "K3"
                mzs_merk = "l1"
        End Select
        MBFE_zulKennungausLage = mzs_merk
        Public50.csFehlerzeile = ilLast
    End Function

    ''' <summary>
    '''###ModulNR 60989
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub MBFE_PruefeEinlegerbreite()
        Dim ilLast As System.Int32 = Public50.csFehlerzeile
        Public50.csFehlerzeile = 6097026

        Dim ili, il, ilsnr As System.Int16
        ' Lock flags per side, so a side already brought into line by a post side is not processed
        ' again. The array is sized to the larger of the layer-1 side count and the urfelds side
        ' count.
        Dim mifPfdSperre(Maximum(Public50.BS1fz.fseite, Public50.BSz.urfseite)) As Boolean

        For ili = 1 To Public50.BSz.feldueb '*Vers 1.28 Zeile geändert

            '-- mit Pfostenzugriff
            If (Asc_C(Public50.BSfeldueb(ili).hz) And 64) > 0 Then

                '-- Prüfen Pfostensonderfall
                ilsnr = Public50.BSfeldueb(ili).fptr(1)
                ' For fields with bit 64 of hz, the side ring starting at fptr(1) is walked
                ' through wptr. Each side with snr above 1000 and a positive ER insert width that
                ' is not yet locked becomes the reference for its post.
                If ilsnr > 0 Then
                    il = ilsnr
                    Do
                        If Not mifPfdSperre(il) Then '- noch nicht geprüft
                            If (BSurfelds(BS1felds(il).snr).snr > 1000) AndAlso (BS1felds(il).eEinlbrER > 0) Then
                                Call MBFE_PruefeEinlegerbreite_PfostenSonder(mifPfdSperre, ili, il)
                            End If
                        End If

                        il = BS1felds(il).wptr
                    Loop Until (il = ilsnr)
                End If
            End If
        Next ili

        Public50.csFehlerzeile = ilLast
    End Sub

    ''' <summary>
    '''###ModulNR 609891
    ''' </summary>
    ''' <param name="pbSperre">Array prüfung</param>
    ''' <param name="piFeldNr">Feldnr</param>
    ''' <param name="piIdx">Feldnr in MBFE_PruefeEinlegerbreite</param>
    ''' <remarks></remarks>
    Public Sub MBFE_PruefeEinlegerbreite_PfostenSonder(ByRef pbSperre() As Boolean, _
                                                       ByVal piFeldNr As System.Int16, ByVal piIdx As System.Int16)

        Dim ilLast As System.Int32 = Public50.csFehlerzeile
        Public50.csFehlerzeile = 6097028

        Dim ic, ib As System.Int16
        Dim miPfostenFeld(1) As System.Int16
        Dim iSnrSeite As System.Int16

        '-- Feldindex der Maulpfostenseite ermitteln
        ic = Public50.BSurfelds(Public50.BS1felds(piIdx).snr).snr - 1000
        ' ic is the post number without the 1000 offset. ALLG_AnliegendeFeldseite_Ident returns
        ' the count ib and, in miPfostenFeld, the sides lying against the post along the reference
        ' side's course and outline.
        Call ALLG_AnliegendeFeldseite_Ident(Public50.BS1felds(piIdx).kurs, ic, ib, miPfostenFeld, Public50.BS1felds(piIdx).aussen)

        If ib > 1 Then
            '-- Pfostensonderfeld-Index mußte ermittelt werden ?!!
            For ic = 2 To ib
                ' Entries 2 and onward are moved back into the snr range. Example: snr 1003 gives
                ' ic 3; returned entries 4 and 7 with ib 3 become 1004 and 1007.
                miPfostenFeld(ic) = 1000 + miPfostenFeld(ic)
            Next ic

            ' The field's ring is walked again with wptr. Each other post side that passes the
            ' check takes over the reference side's einlbr and eEinlbrER and is locked, so all
            ' matching sides on the post end up with the same insert width.
            iSnrSeite = Public50.BSfeldueb(piFeldNr).fptr(1)
            If (iSnrSeite > 0) Then
                ic = iSnrSeite
                Do
                    If ic <> piIdx Then
                        If Public50.BSurfelds(Public50.BS1felds(ic).snr).snr > 1000 Then
                            If MBFE_PruefeEinlegerbreite_PfostenSonder_SeiteUpdaten(ic, piIdx, ib, miPfostenFeld) Then
                                Public50.BS1felds(ic).einlbr = Public50.BS1felds(piIdx).einlbr
                                Public50.BS1felds(ic).eEinlbrER = Public50.BS1felds(piIdx).eEinlbrER '*Vers 2.26

                                pbSperre(ic) = True
                            End If
                        End If
                    End If

                    ic = Public50.BS1felds(ic).wptr
                Loop Until ic = iSnrSeite
            End If
        End If

        Public50.csFehlerzeile = ilLast
    End Sub

    ''' <summary>
    '''###ModulNR 609892
    ''' </summary>
    ''' <param name="piIdx">Feldindex</param>
    ''' <param name="piIdxVgl">Feldindex</param>
    ''' <param name="piAnz">Anzahl Pfosten</param>
    ''' <param name="piPfNr">Pfostennummer</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function MBFE_PruefeEinlegerbreite_PfostenSonder_SeiteUpdaten(ByVal piIdx As System.Int16, ByVal piIdxVgl As System.Int16, ByVal piAnz As System.Int16, ByRef piPfNr() As System.Int16) As System.Boolean

        Dim ilLast As System.Int32 = Public50.csFehlerzeile
        Public50.csFehlerzeile = 6097030

        Dim idx As System.Int16

        ' True only when both sides have the same course and the side's snr appears among entries
        ' 2 to piAnz of the list; entry 1 is never compared.
        MBFE_PruefeEinlegerbreite_PfostenSonder_SeiteUpdaten = False '*Vers 2.81 Zeile eingefügt

        If Public50.BS1felds(piIdx).kurs = Public50.BS1felds(piIdxVgl).kurs Then

            For idx = 2 To piAnz
                If Public50.BSurfelds(Public50.BS1felds(piIdx).snr).snr = piPfNr(idx) Then
                    MBFE_PruefeEinlegerbreite_PfostenSonder_SeiteUpdaten = True
                    Exit For
                End If
            Next idx

        End If

        Public50.csFehlerzeile = ilLast
    End Function
#End Region


#End Region

End Module
