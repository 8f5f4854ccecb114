' Works on intermediate blend frames (Zwischenblendrahmen) and their doublings. One function finds
' where a doubling sits beside a given frame, offset by its coupling distance toward a requested
' side. A procedure moves each frame's clearance outline (luft) by per-frame deductions into an
' outer outline (aussen), and a second procedure reconnects that outline where a frame came out
' reversed. The repair passes each frame's ptr, which MBAD_aussenausLuft fills for non-line
' frames, so it has to run after it on the same array. Each routine stamps np50.csFehlerzeile with
' klModulID plus its own offset and restores the caller's value before each return, and failed
' intersections are recorded as error 207 rather than raised.
Imports Telbetra.Construction.Framework

Imports Telbetra.Construction.ConDaten
Imports Telbetra.Construction.Utility
Imports Telbetra.Construction.Types
Imports Telbetra.Construction.Types.Positioning
Imports Telbetra.Construction.Text.StringTools

Imports Mat = System.Math

Imports ALLG = Telbetra.Construction.Schnittstelle_Allgemein
Imports BLEN = Telbetra.Construction.Schnittstelle_Blend

Imports np50 = Telbetra.Construction.Public50

Partial Public Module erf253
#Region "Konstanten und Module-Variablen"

    '-------------------------------------------------------------Erf25_3
    ' Konstanten und Module-Variablen
    Const klModul As Short = 6083  'Fehlernummer
    ''' <summary>
    ''' 6083 * 1000 = 6083000; the routines below add 2, 4, 6 and 8 to it for their own error-line
    ''' stamps.
    ''' </summary>
    Const klModulID As Integer = klModul * 1000 'Fehlernummer * 1000

#End Region


#Region "Funktionen und Prozeduren"

    ''' <summary>
    ''' Searches the doubling list for a doubling on frame piZwNr and returns in peX its position
    ''' shifted by the coupling distance toward side piLage, which must be 1 or 2 because it indexes
    ''' laX and forms Chr(3 - piLage). Returns True only when the frame-update lookup returns 8;
    ''' otherwise peX is left untouched and the result is False.
    ''' </summary>
    Public Function MBAD_AufdNebenKasten(ByRef piLage As Short, ByRef piZwNr As Short, ByRef peX As Single) As Boolean
        Const csFile As String = "erf253.mba"
        Dim errStamp As Integer = np50.csFehlerzeile
        np50.csFehlerzeile = klModulID + 2 'Zeilennummer zurückstellen

        'Lokale Variablennamen
        Dim lKat, lCnt, lNrAufd, lAufdFlz As Short
        Dim lXsysAufd As Single
        Dim laX(2) As Short
        Dim i As Short
        Dim lVar As Single
        Dim lMerktmpChr1 As String = String.Empty
        Dim lMerktmpChr2 As String = String.Empty
        Dim lMerktmpChr3 As String = String.Empty
        Dim lAufdNeben(2) As Aufdopplungsdaten
        Initialize(lAufdNeben)

        'Prozedur einschalten
        MBAD_AufdNebenKasten = False

        '1. Ist gesuchter Kasten Achse 1 oder Joch
        If piZwNr = 5001 Then
            ' With merkmal7 bit 8 set, frame numbers 5001 and 5003 also accept doublings on other
            ' frames whose kurs text appears in this string; for any other piZwNr the string stays
            ' empty and InStr never matches.
            lMerktmpChr3 = "1"
        Else
            If piZwNr = 5003 Then
                lMerktmpChr3 = "5"
            End If
        End If


        Dim lAufdZahl As Short = 0
        ' Direction factors: side 1 subtracts the coupling, side 2 adds it.
        laX(1) = -1 : laX(2) = 1
        ' Gives the opposite side for the update lookup: piLage 1 yields Chr(2), piLage 2 yields
        ' Chr(1).
        lMerktmpChr1 = Chr(3 - piLage)

        ' Entries with a zero index or with kz bit 8 set are skipped.
        For lCnt = 1 To BS1z.aufdf
            'Gibt es die Zeiger ??
            If BS1aufdf(lCnt) > 0 AndAlso (Asc_C(BS1aufd(BS1aufdf(lCnt)).kz) And 8) = 0 Then

                Dim lMerkbedingung As Boolean = False
                Dim lZwNr As Short = piZwNr

                If (Asc_C(np50.CSaftmerk.merkmal7) And 8) > 0 Then
                    If InStr(lMerktmpChr3, np50.BS1zwbld(BS1aufd(BS1aufdf(lCnt)).snr).kurs.ToString()) > 0 Then
                        lMerkbedingung = True
                        ' The lookup then uses the doubling's own frame number instead of piZwNr.
                        lZwNr = BS1aufd(BS1aufdf(lCnt)).snr
                    End If
                End If

                'ist es der richtige Kasten ?
                If BS1aufd(BS1aufdf(lCnt)).snr = piZwNr Or lMerkbedingung Then
                    Dim lZugriff As New Datenausbldupdate
                    ' Counts only matching doublings, so Chr(1), Chr(2), ... pass this doubling's
                    ' ordinal among the matches to the lookup.
                    lAufdZahl = lAufdZahl + 1
                    lMerktmpChr2 = Chr(lAufdZahl)
                    ' Reset so that a value of 8 can only come from the search below.
                    lZugriff.ptr(1) = 0

                    'Versuch über Rahmenupdate
                    Rahmenaenderungensuchen(lZugriff, 7, 2, -1, "M", lZwNr, lMerktmpChr2, lMerktmpChr1, 0, BS1z.rahmupd, BS1bldupd, False)

                    ' Any other result leaves this doubling unused and the scan moves on to the
                    ' next entry.
                    If lZugriff.ptr(1) = 8 Then
                        'Kastendaten aus Verbindung holen
                        UMRI_Aufdopplung_DatenAusVerbindung(True, BS1aufdf(lCnt), lAufdNeben, BS1aufd, BS1iverb, BS1zkverb)

                        'Kastenkoppelung bestimmen
                        If np50.CSaftmerk.material.IsWoodOrWoodAluminum Then
                            lXsysAufd = SSHaufdi(SSHaufd(BS1aufd(BS1aufdf(lCnt)).stdptr).iPtr).eKoppl
                        Else
                            ' Wood and wood-aluminum take the coupling from the wood table, other
                            ' materials from the falz table; e.g. with ePx(2) = 100 and a coupling
                            ' of 20, piLage 1 gives peX = 80 and piLage 2 gives 120.
                            lXsysAufd = SSKhpfakz(SSKhp(SSKhpv(BS1aufd(BS1aufdf(lCnt)).stdptr).iPtrHP).iPtrFalzKz(1)).eKpEkoppl
                        End If

                        'Kastenversatz auf die gewünschte Seite
                        peX = lAufdNeben(1).ePx(2) + laX(piLage) * lXsysAufd

                        'Rückgabewert
                        '--------------TRUE
                        MBAD_AufdNebenKasten = True


                        'Prozedur verlassen
                        Exit For
                    End If
                End If
            End If

            'Kasten nicht gefunden
            '--------------FALSE
        Next lCnt
        np50.csFehlerzeile = errStamp  'Zeilennummer zurückstellen
    End Function

    ''' <summary>
    ''' Builds each frame's outer outline from its clearance outline shifted by abzug(iCnt). Corners
    ''' come from intersecting each frame with its successor, and each non-line frame gets a new arc
    ''' entry with the adjusted radius.
    ''' </summary>
    Public Sub MBAD_aussenausLuft(ByRef abzug() As Single, ByRef BS0zzwbld As Short, ByRef BS0zwbld() As Tzwblendrahmen)
        Const csFile As String = "erf253.mba"
        Dim errStamp As Integer = np50.csFehlerzeile
        np50.csFehlerzeile = klModulID + 4 'Zeilennummer zurückstellen

        Dim iCnt As Short, Pcnt As Short, ipunkt1 As Short
        Dim laX(2) As Short
        Dim iptr As Short, ip As Short

        Dim Ax(3) As Single, Ay(3) As Single

        For iCnt = 1 To BS0zzwbld
            ' A single frame has no neighbor to meet, so corner computation is skipped; the arc
            ' step below still runs.
            If BS0zzwbld = 1 Then
                Exit For
            Else
                If (Asc_C(BS0zwbld(iCnt).kz) And 8) <> 8 Then
                    ' This frame's end and its successor's start share one corner.
                    Pcnt = Nachfolgerzwbld(iCnt, 8, BS0zwbld)

                    ' With both deductions zero the clearance corner is copied as it is, without
                    ' intersecting.
                    If abzug(iCnt) <> 0 Or abzug(Pcnt) <> 0 Then
                        ipunkt1 = Verschiebungsschnitt(" ", BS0zwbld(iCnt).typ, BS0zwbld(iCnt).kurs, BS0zwbld(iCnt).luft, BS0zwbld(iCnt).lptr, abzug(iCnt), BS0zwbld(Pcnt).typ, BS0zwbld(Pcnt).kurs, BS0zwbld(Pcnt).luft, BS0zwbld(Pcnt).lptr, abzug(Pcnt), 0, Ax, Ay, ip, laX)
                        ' Only the first intersection point is used, rounded to three decimals and
                        ' written to both frames.
                        Ax(1) = ALLG_Runden(Ax(1), 3)
                        Ay(1) = ALLG_Runden(Ay(1), 3)
                        ' Any count other than exactly one point is treated as failure, and the
                        ' procedure returns before any arc is allocated.
                        If ipunkt1 = 1 Then
                            BS0zwbld(iCnt).aussen.ex = Ax(1)
                            BS0zwbld(iCnt).aussen.ey = Ay(1)
                            BS0zwbld(Pcnt).aussen.ax = Ax(1)
                            BS0zwbld(Pcnt).aussen.ay = Ay(1)
                        Else
                            'Fehler:Zwischenblendrahmen konnten nicht ermittelt werden.
                            Erfz28.ALLG_FEHL_aufnehmen(2, 400, 0, String.Empty, 207)
                            np50.csFehlerzeile = errStamp  'Zeilennummer zurückstellen
                            Exit Sub
                        End If
                    Else
                        BS0zwbld(iCnt).aussen.ex = BS0zwbld(iCnt).luft.ex
                        BS0zwbld(iCnt).aussen.ey = BS0zwbld(iCnt).luft.ey
                        BS0zwbld(Pcnt).aussen.ax = BS0zwbld(Pcnt).luft.ax
                        BS0zwbld(Pcnt).aussen.ay = BS0zwbld(Pcnt).luft.ay
                    End If
                End If
            End If
        Next

        For iCnt = 1 To BS0zzwbld
            If (Asc_C(BS0zwbld(iCnt).kz) And 8) <> 8 Then
                If Not (BS0zwbld(iCnt).typ = "l") Then
                    ' A fresh entry keeps the clearance arc at lptr unchanged; the outer arc
                    ' copies its center, priority and flags.
                    iptr = BOG_zeigerholen()
                    BS0zwbld(iCnt).ptr = iptr
                    BSbogen(iptr).mpx = BSbogen(BS0zwbld(iCnt).lptr).mpx
                    BSbogen(iptr).mpy = BSbogen(BS0zwbld(iCnt).lptr).mpy
                    BSbogen(iptr).vorrang = BSbogen(BS0zwbld(iCnt).lptr).vorrang
                    BSbogen(iptr).kz = BSbogen(BS0zwbld(iCnt).lptr).kz
                    If BS0zwbld(iCnt).typ = "a" Then
                        ' Type a grows the radius and other arc types shrink it; e.g. radius 500
                        ' with abzug 20 becomes 520 or 480.
                        BSbogen(iptr).radius = BSbogen(BS0zwbld(iCnt).lptr).radius + abzug(iCnt)
                    Else
                        BSbogen(iptr).radius = BSbogen(BS0zwbld(iCnt).lptr).radius - abzug(iCnt)
                    End If
                    ' With achsmass set the deduction is dropped and the clearance radius is kept.
                    If np50.CSaftmerk.achsmass Then BSbogen(iptr).radius = BSbogen(BS0zwbld(iCnt).lptr).radius
                    ' The error is recorded, but the loop continues and the entry keeps the
                    ' negative radius.
                    If BSbogen(iptr).radius < 0 Then 'Fehler:Zwischenblendrahmen konnten nicht ermittelt werden.
                        Erfz28.ALLG_FEHL_aufnehmen(2, 400, 0, String.Empty, 207)
                    End If
                End If
            End If
        Next iCnt
        np50.csFehlerzeile = errStamp  'Zeilennummer zurückstellen

    End Sub

    ''' <summary>
    ''' Repeats full scans over the frames until one pass finds no frame whose outer outline runs
    ''' opposite to its clearance outline. Each such frame is flagged through ALLG_SetzeBit, and its
    ''' predecessor and successor are intersected directly so the reversed frame is bridged.
    ''' </summary>
    Public Sub MBAD_aussenausLuftkorrektur(ByRef BS0zzwbld As Short, ByRef BS0zwbld() As Tzwblendrahmen)
        'Prozedur zum Korrigieren des Aussenmasses bei Zwischenblendrahmen, die bei negativem Ergebnis
        'die Position vertauschen (nur bei sog. "Komfort-Zwischenblend-Zaehlung")
        Const csFile As String = "erf253.mba"
        Dim errStamp As Integer = np50.csFehlerzeile
        np50.csFehlerzeile = klModulID + 6 'Zeilennummer zurückstellen

        Dim iCnt As Short, iLoop As Short, Pcnt As Short, ipunkt1 As Short
        Dim lSuch As Boolean
        Dim ip As Short
        Dim laX(2) As Short
        Dim Ax(3) As Single, Ay(3) As Single

        ' With one frame there are no neighbors to reconnect.
        If BS0zzwbld = 1 Then
            np50.csFehlerzeile = errStamp  'Zeilennummer zurückstellen
            Exit Sub
        End If
        ' Each correction restarts the scan from frame 1, because it moves the predecessor's and
        ' successor's outlines; the loop ends only after a pass with no reversal.
        Do
            lSuch = True
            For iCnt = 1 To BS0zzwbld
                ' Frames whose kz has mask 2 set are not checked.
                If (Asc_C(BS0zwbld(iCnt).kz) And 2) <> 2 Then
                    If Richtungumgekehrt(BS0zwbld(iCnt).luft, BS0zwbld(iCnt).aussen, 1) = True Then
                        lSuch = False
                        ALLG_SetzeBit(BS0zwbld(iCnt).kz, 3, 1)
                        Pcnt = Nachfolgerzwbld(iCnt, 2, BS0zwbld)
                        iLoop = Vorgaengerzwbld(iCnt, 2, BS0zwbld)
                        ' Intersects the neighbors' outer outlines with zero offset, using the arc
                        ' entries in ptr.
                        ipunkt1 = Verschiebungsschnitt(" ", BS0zwbld(iLoop).typ, BS0zwbld(iLoop).kurs, BS0zwbld(iLoop).aussen, BS0zwbld(iLoop).ptr, 0, BS0zwbld(Pcnt).typ, BS0zwbld(Pcnt).kurs, BS0zwbld(Pcnt).aussen, BS0zwbld(Pcnt).ptr, 0, 0, Ax, Ay, ip, laX)
                        If ipunkt1 = 1 Then
                            BS0zwbld(iLoop).aussen.ex = Ax(1)
                            BS0zwbld(iLoop).aussen.ey = Ay(1)
                            BS0zwbld(Pcnt).aussen.ax = Ax(1)
                            BS0zwbld(Pcnt).aussen.ay = Ay(1)
                            ' Leaves the For with lSuch False, so the Do scans again.
                            Exit For
                        Else
                            'Fehler:Zwischenblendrahmen konnten nicht ermittelt werden.
                            Erfz28.ALLG_FEHL_aufnehmen(2, 400, 0, String.Empty, 207)
                            np50.csFehlerzeile = errStamp  'Zeilennummer zurückstellen
                            Exit Sub
                        End If
                    End If
                End If
            Next iCnt
        Loop Until lSuch = True
        np50.csFehlerzeile = errStamp  'Zeilennummer zurückstellen

    End Sub

    ''' <summary>
    ''' Returns the outer profile index stored for side lage in the current system's blend entry.
    ''' Val turns lage into the index: "2" selects aptr(2), while empty or non-numeric text gives 0.
    ''' </summary>
    Public Function MBAD_Aussenprofil(ByRef lage As String) As Short
        Const csFile As String = "erf253.mba"
        Dim errStamp As Integer = np50.csFehlerzeile
        np50.csFehlerzeile = klModulID + 8 'Zeilennummer zurückstellen

        MBAD_Aussenprofil = SSHblds(SSHz.iIdxRsys).aptr(CInt(Val(lage)))

        np50.csFehlerzeile = errStamp  'Zeilennummer zurückstellen
    End Function

#End Region


End Module
